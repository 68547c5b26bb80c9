' Classifies Revit elements for the quantity calculation, mostly by reading a component class name
' stored under the field named by s_componetType and testing it against fixed literals or the
' shared name arrays. Nearly every check comes as a pair: the Document/Element overload looks the
' class name up through MemoryProperDataClass.GetComponentClassName and hands it to the String
' overload, which returns False on Nothing or empty and otherwise compares exactly. Group checks
' such as IsLinearElem, IsAreaElem, IsWall and IsFoundation are OR-combinations of the single
' checks, so one class name can satisfy several groups. A few methods test geometry instead: the
' API type filter, the project base point box, curve end heights and a volume comparison for 构造柱
' columns. Revit geometry is in feet, and 304.8 converts feet to millimetres wherever the two are
' mixed.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports ElevationLib
Imports Graphics2DLib

''' <summary>
''' Holds no instance state; every method depends only on its arguments and the shared arrays, so
''' one instance can serve any number of calls in any order.
''' </summary>
Public Class Judgement

    ''' <summary>
    ''' Key passed to GetComponentClassName by every element overload, so changing it redirects all
    ''' class-name checks at once; as a public mutable Shared field, any assignment affects every
    ''' later call.
    ''' </summary>
    Public Shared s_componetType As String = "因子体分类" '内存数据因子体分类字段的名称
    ''' <summary>
    ''' Names accepted by IsLineDecorate; it also holds the single names tested by IsNQM and IsWQM,
    ''' so those elements pass both checks.
    ''' </summary>
    Public Shared s_lineDecoNames As String() = {"女儿墙", "墙面", "压顶", "排水沟", "女儿墙竖筋", "女儿墙斜筋", "女儿墙拉结筋", "女儿墙保温条"}
    ''' <summary>
    ''' Names accepted by IsBasics; matching is exact, so "板" and "现浇板" are separate entries and
    ''' neither matches the other.
    ''' </summary>
    Public Shared s_basicsNames As String() = {"独立承台", "筏板", "地梁", "梁", "墙", "板", "框架柱", "构造柱", "空间柱", "现浇板"}
    ''' <summary>
    ''' Wider list used by IsMainGirder and, through it, by IsLinearElem; besides beam names it
    ''' holds 墙, 板, 垫层 and 栏板, so IsMainGirder is True for those too.
    ''' </summary>
    Public Shared s_Girders As String() = {"地梁", "墙", "梁", "板", "垫层", "栏板"}
    ''' <summary>
    ''' Three-name subset of s_Girders used only by IsGirder; a renamed beam class has to be changed
    ''' in both arrays to keep the two checks in step.
    ''' </summary>
    Public Shared Girder As String() = {"地梁", "墙", "梁"}

    '判断模型元素种类是否属于计算范围
    Public Function IsAppointType(ByVal elem As Element) As Boolean
        ' Full runtime type name, used below for exact string matches that, unlike TypeOf, do not
        ' accept subclasses.
        Dim typename As String = elem.GetType().ToString()
        ' True for any element of the listed API types; the three string tests match only when the
        ' runtime type is exactly TextElement, CurveElement or FamilySymbol, not a derived type.
        If (TypeOf elem Is AreaTag) OrElse (TypeOf elem Is Autodesk.Revit.DB.View) OrElse (TypeOf elem Is ModelLine) OrElse (TypeOf elem Is IndependentTag) OrElse (TypeOf elem Is RoomTag) OrElse (TypeOf elem Is Grid) OrElse (TypeOf elem Is Opening) OrElse (TypeOf elem Is BrowserOrganization) OrElse (TypeOf elem Is DetailLine) OrElse (TypeOf elem Is DetailArc) OrElse (TypeOf elem Is ReferencePlane) OrElse (TypeOf elem Is Dimension) OrElse (TypeOf elem Is ImportInstance) OrElse (TypeOf elem Is ElevationMarker) OrElse (TypeOf elem Is Rebar) OrElse (TypeOf elem Is Level) OrElse (TypeOf elem Is ModelText) OrElse (TypeOf elem Is BeamSystem) OrElse (TypeOf elem Is SpotDimension) OrElse (TypeOf elem Is RevisionCloud) OrElse (TypeOf elem Is ReferencePoint) OrElse (typename = "Autodesk.Revit.DB.TextElement") OrElse (typename = "Autodesk.Revit.DB.CurveElement") OrElse (typename = "Autodesk.Revit.DB.FamilySymbol") OrElse (TypeOf elem Is CurtainGridLine) OrElse (TypeOf elem Is TextNote) OrElse (TypeOf elem Is Mullion) OrElse (TypeOf elem Is TopographySurface) OrElse (TypeOf elem Is RevitLinkInstance) OrElse (TypeOf elem Is Autodesk.Revit.DB.Extrusion) OrElse (TypeOf elem Is BasePoint) Then
            Return True
        ElseIf TypeOf elem Is Autodesk.Revit.DB.ElementType Then
            Return True
        ElseIf TypeOf elem Is Element Then '主要用于考虑板钢筋
            Dim categoryname As String
            Dim bic As BuiltInCategory
            Dim cate As Category = elem.Category
            If cate IsNot Nothing Then
                ' Turns the category id into its BuiltInCategory name; for a category with no enum
                ' member ToString yields the number, which matches neither literal.
                bic = CType(cate.Id.IntegerValue, BuiltInCategory)
                categoryname = bic.ToString()
                If categoryname = "OST_Rebar" OrElse categoryname = "OST_Coupler" Then
                    Return True
                End If
            End If
        End If

        ' Everything else, including categorized elements other than rebar and couplers, returns
        ' False.
        Return False
    End Function
    ''' <summary>
    '''  判断是否有基点偏移,如果有基点偏移则将基地标高进行处理
    '''  因为Revit平台高程点 是指相对绝对标高的绝对高程
    '''  即视当前立面的标高即为绝对标高
    ''' </summary>
    Public Function IsBasePointOffset(ByVal doc As Document, ByRef BasePointMinZ As Double) As Boolean
        ' Collects project base points; only the first one found is examined.
        Dim lstPoint As List(Of Element) = CType(New FilteredElementCollector(doc).OfClass(GetType(BasePoint)).OfCategory(BuiltInCategory.OST_ProjectBasePoint).ToElements(), List(Of Element))
        ' With no base point, BasePointMinZ keeps whatever the caller passed in; the same holds
        ' for the two early returns below.
        If lstPoint Is Nothing OrElse lstPoint.Count = 0 Then
            Return False
        End If
        Dim basePt As BasePoint = CType(lstPoint.Item(0), BasePoint)
        If basePt Is Nothing Then
            Return False
        End If
        ' The bounding box is taken in the base point's owner view.
        Dim boundingCube As BoundingBoxXYZ = basePt.BoundingBox(CType(doc.GetElement(basePt.OwnerViewId), Autodesk.Revit.DB.View))
        If boundingCube Is Nothing Then
            Return False
        End If
        Dim minXYZ As XYZ = boundingCube.Min
        Dim maxXYZ As XYZ = boundingCube.Max
        ' Written before the offset test, so the caller receives the minimum Z in millimetres even
        ' when the method then returns False; e.g. Min.Z = 1.0 ft gives 304.8.
        BasePointMinZ = minXYZ.Z * 304.8
        ' A corner not almost at the origin counts as an offset; only a box with both corners at
        ' (0,0,0) returns False.
        If minXYZ.IsAlmostEqualTo(XYZ.Zero) = False OrElse maxXYZ.IsAlmostEqualTo(XYZ.Zero) = False Then
            Return True
        End If
        Return False
    End Function
    '判断元素是否是斜的
    Public Function IsSlantCurve(ByVal elem As Element) As Boolean
        ' Elements placed by a point, or with no location, are never slanted.
        If TypeOf elem.Location Is LocationCurve Then
            Dim curve As Curve = CType(elem.Location, LocationCurve).Curve
            Dim startZ As Double = curve.GetEndPoint(0).Z
            Dim endZ As Double = curve.GetEndPoint(1).Z
            ' Tolerance is 0.001 ft (about 0.3 mm): ends at Z = 0 and 0.0005 ft count as level, Z
            ' = 0 and 0.01 ft as slanted. Only the two ends are compared, so an arc that rises and
            ' returns to its start height counts as level.
            If (Math.Abs(endZ - startZ) < 0.001) Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
    '判断是否是线型元素
    Public Function IsLinearElem(ByVal doc As Document, ByVal elem As Element) As Boolean
        ' Resolves the class name once and reuses the string test, so the nine sub-checks cost no
        ' further lookups.
        Dim className As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsLinearElem(className)
    End Function
    '判断是否是线型元素
    Public Function IsLinearElem(ByVal classname As String) As Boolean
        ' Groups overlap: 栏板 passes both IsMainGirder and IsLB, and 垫层 passes both IsMainGirder
        ' and IsCT. Each sub-check rejects Nothing, so a missing class name gives False.
        If IsMainGirder(classname) OrElse IsQWall(classname) OrElse IsTWall(classname) OrElse IsMWall(classname) OrElse IsQFGirder(classname) OrElse IsCT(classname) OrElse IsJBQ(classname) OrElse IsLB(classname) OrElse IsZJC(classname) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Accepts 独立承台, the four IsPole names, 楼地面, 内墙面, 现浇板, 房间石材 and 吊顶; none of these is also
    ''' accepted by IsLinearElem, so the two groups are disjoint.
    ''' </summary>
    Public Function IsAreaElem(ByVal classname As String) As Boolean
        If IsDLJC(classname) OrElse IsPole(classname) OrElse IsAreaDecorate(classname) OrElse IsXJB(classname) OrElse IsFBJC(classname) OrElse IsTP(classname) Then
            Return True
        Else
            Return False
        End If
    End Function
    '判断两墙是否相同类型
    Public Function IsSameTypeWall(ByVal doc As Document, ByVal wall1 As Element, ByVal wall2 As Element) As Boolean
        ' Both walls must fall in the same group; e.g. 砌体墙 and 全高砌体墙 match, 砌体墙 and 混凝土墙 do not.
        ' Each check re-reads both class names, so up to eight lookups run before False.
        If IsQWall(doc, wall1) AndAlso IsQWall(doc, wall2) Then
            Return True
        ElseIf IsTWall(doc, wall1) AndAlso IsTWall(doc, wall2) Then
            Return True
        ElseIf IsMWall(doc, wall1) AndAlso IsMWall(doc, wall2) Then
            Return True
        ElseIf IsJBQ(doc, wall1) AndAlso IsJBQ(doc, wall2) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Decides whether a 构造柱 column's solid differs from a straight prism built on its type's
    ''' bottom outline, returning True when the volumes disagree beyond the tolerance.
    ''' </summary>
    Public Function IsGZZMYC(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As Boolean
        If Not IsGZZ(doc, elem) Then Return False

        ' The bottom outline comes from the column's type element, not from the instance.
        Dim graphy As GraphicsBlock = Graphics2D.GetPoleBottomAreaGraphy(doc, app, doc.GetElement(elem.GetTypeId()))
        If graphy Is Nothing Then Return False  '柱子没有底面视图
        ' Length in millimetres; zero is taken as no value and replaced by the bounding-box height
        ' below.
        Dim leng As Double = DimensionSize.GetSlantedColumnHeight(elem)  '获取柱子长度
        Dim volum2 As Double
        If leng = 0 Then
            Dim max As XYZ = New XYZ
            Dim min As XYZ = New XYZ
            CalcGeometry3D.GetBoundingBoxMaxMin(doc, elem, max, min)
            ' Vertical extent in feet converted to millimetres, e.g. Max.Z − Min.Z = 10 ft gives
            ' 3048.
            leng = Math.Abs(max.Z - min.Z) * 304.8
        End If
        volum2 = graphy.CalcArea() * leng
        Dim sds As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If sds Is Nothing Then Return False
        ' Dividing by 304.8 three times turns cubic millimetres into cubic feet, the unit of Revit
        ' solid volumes, so the outline area is used as square millimetres. Example: 240 × 240 =
        ' 57,600 mm² over 3000 mm gives 172,800,000 mm³ ≈ 6.1024 ft³; a solid more than 0.0002 ft³
        ' away from that returns True.
        If Math.Abs(CalcGeometry3D.GetTotalVolume(sds) - (volum2 / 304.8 / 304.8 / 304.8)) > 0.0002 Then '不等于做一下偏差范围
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same decision with the outline supplied by the caller; a Nothing outline returns False
    ''' before any lookup, and the prism area here comes from the element's own bottom face.
    ''' </summary>
    Public Function IsGZZMYC(ByVal doc As Document, ByVal elem As Element, ByVal graphy As GraphicsBlock) As Boolean
        If graphy Is Nothing Then Return False  '柱子没有底面视图
        If Not IsGZZ(doc, elem) Then Return False
        Dim myDB As Double = 0
        ' Curve-driven columns use the curve length converted to millimetres; others read their
        ' height from the stored component data.
        If elem.Location IsNot Nothing AndAlso (TypeOf elem.Location Is LocationCurve) Then
            myDB = CType(elem.Location, LocationCurve).Curve.Length * 304.8
        Else
            MemoryProperDataClass.GetComponentHeight(doc, elem, myDB)
        End If
        Dim sds As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If sds Is Nothing Then Return False
        Dim svolue As Double = CalcGeometry3D.GetTotalVolume(sds)
        Dim graph As Face = CalcGeometry3D.GetBottomFace(elem, False)
        ' Face.Area is in square feet, so volum is in ft²·mm.
        Dim volum As Double = graph.Area * myDB
        ' Scaling the solid volume (ft³) by 304.8 gives the same ft²·mm unit. Example: a 0.62 ft²
        ' face over 3000 mm gives 1860; a solid of 1860 / 304.8 ≈ 6.10236 ft³ matches and returns
        ' False, while one 0.001 ft³ larger differs by about 0.3 and returns True.
        If Math.Abs(svolue * 304.8 - volum) > 0.002 Then '不等于做一下偏差范围
            Return True
        Else
            Return False
        End If
    End Function

    '判断是否是墙（全高砌体，围墙，砌体墙）
    Public Function IsWall(ByVal doc As Document, ByVal elem As Element) As Boolean
        ' One class-name lookup, then the string test.
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsWall(classname)
    End Function
    Public Function IsWall(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Only the four wall groups count; the three IsYZWall names and the IsZM name are not
        ' walls here.
        If IsQWall(classname) OrElse IsTWall(classname) OrElse IsMWall(classname) OrElse IsJBQ(classname) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsYZWall(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsYZWall(classname)
    End Function
    Public Function IsYZWall(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' The three literals here appear in no other check in this class.
        If classname = "圆柱墙" OrElse classname = "内圆弧墙" OrElse classname = "外圆弧墙" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsQWall(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsQWall(classname)
    End Function
    Public Function IsQWall(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Comparison is exact and case-sensitive, so a stored name with extra spaces fails every
        ' literal check.
        If classname = "砌体墙" OrElse classname = "全高砌体墙" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsTWall(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsTWall(classname)
    End Function
    Public Function IsTWall(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Three names share this group, so IsSameTypeWall treats 围墙 and 柱间墙 as the same type.
        If classname = "混凝土墙" OrElse classname = "围墙" OrElse classname = "柱间墙" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsMWall(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsMWall(classname)
    End Function
    Public Function IsMWall(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Single-name group, also part of IsWall, IsLinearElem and IsSameTypeWall.
        If classname = "幕墙" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsJBQ(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsJBQ(classname)
    End Function
    Public Function IsJBQ(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Single-name group, also part of IsWall, IsLinearElem and IsSameTypeWall.
        If classname = "挡土墙" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsLB(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsLB(classname)
    End Function
    Public Function IsLB(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' 栏板 is also in s_Girders, so IsMainGirder returns True for it as well.
        If classname = "栏板" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsZJC(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsZJC(classname)
    End Function
    Public Function IsZJC(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of IsLinearElem only.
        If classname = "装饰层" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsPole(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsPole(classname)
    End Function
    Public Function IsPole(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Superset of IsGZZ, IsKJZ and IsQZ; 短肢柱 has no single check of its own.
        If classname = "框架柱" OrElse classname = "构造柱" OrElse classname = "空间柱" OrElse classname = "短肢柱" Then
            Return True
        Else
            Return False
        End If
    End Function
    '判断是否是钢筋砼柱
    Public Function IsGZZ(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsGZZ(classname)
    End Function
    Public Function IsGZZ(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Gate for both IsGZZMYC overloads; other column names never reach the volume test.
        If classname = "构造柱" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsKJZ(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsKJZ(classname)
    End Function
    Public Function IsKJZ(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Also accepted by IsPole and listed in s_basicsNames.
        If classname = "框架柱" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsQZ(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsQZ(classname)
    End Function
    Public Function IsQZ(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Also accepted by IsPole and listed in s_basicsNames.
        If classname = "空间柱" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsIrregularWindow(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsIrregularWindow(classname)
    End Function
    Public Function IsIrregularWindow(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Accepts the window and the door literal alike.
        If classname = "异形窗洞" OrElse classname = "异形门洞" Then
            Return True
        End If
        Return False
    End Function

    Public Function IsMCD(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsMCD(classname)
    End Function
    Public Function IsMCD(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Three literals; this check is not part of any group check in this class.
        If classname = "门槛石" OrElse classname = "平开门" OrElse classname = "推拉门" Then
            Return True
        End If
        Return False
    End Function

    Public Function IsLineDecorate(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsLineDecorate(classname)
    End Function
    Public Function IsLineDecorate(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' ArrayList.Contains uses ordinary string equality, so matching is exact; the list is
        ' rebuilt from the shared array on each call, so edits to s_lineDecoNames take effect at
        ' once.
        Dim arrayList As ArrayList = New ArrayList(s_lineDecoNames)
        If arrayList.Contains(classname) Then
            Return True
        End If
        Return False
    End Function
    Public Function IsAreaDecorate(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsAreaDecorate(classname)
    End Function
    Public Function IsAreaDecorate(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' 楼地面 is also tested alone by IsLDM; both names feed IsAreaElem.
        If classname = "楼地面" OrElse classname = "内墙面" Then
            Return True
        End If
        Return False
    End Function

    Public Function IsBasics(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsBasics(classname)
    End Function
    Public Function IsBasics(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Same exact-match lookup as IsLineDecorate, over s_basicsNames.
        Dim arrayList As ArrayList = New ArrayList(s_basicsNames)
        If arrayList.Contains(classname) Then
            Return True
        End If
        Return False
    End Function

    Public Function IsTP(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsTP(classname)
    End Function
    Public Function IsTP(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of IsAreaElem; IsDLZM uses a different literal, so neither accepts the other's
        ' name.
        If classname = "吊顶" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsLDM(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsLDM(classname)
    End Function
    Public Function IsLDM(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        If classname = "楼地面" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsNQM(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsNQM(classname)
    End Function
    Public Function IsNQM(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Also listed in s_lineDecoNames, so IsLineDecorate accepts it too.
        If classname = "女儿墙" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsWQM(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsWQM(classname)
    End Function
    Public Function IsWQM(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Also listed in s_lineDecoNames, so IsLineDecorate accepts it too.
        If classname = "墙面" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsDLZM(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsDLZM(classname)
    End Function
    Public Function IsDLZM(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Not part of IsAreaElem, unlike IsTP.
        If classname = "吊顶装饰" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsCT(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsCT(classname)
    End Function
    Public Function IsCT(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' 垫层 is also in s_Girders, so IsLinearElem is True for it by two routes.
        If classname = "垫层" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsQFGirder(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsQFGirder(classname)
    End Function
    Public Function IsQFGirder(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' 地梁 overlaps s_Girders and Girder; 构造基础梁 is also IsFL; all three feed IsLinearElem.
        If classname = "地梁" OrElse classname = "构造基础梁" OrElse classname = "条形基础梁" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsXJB(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsXJB(classname)
    End Function
    Public Function IsXJB(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of IsAreaElem and listed in s_basicsNames.
        If classname = "现浇板" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsFL(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsFL(classname)
    End Function
    Public Function IsFL(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Single-name subset of IsQFGirder.
        If classname = "构造基础梁" Then
            Return True
        End If
        Return False
    End Function
    '判断是否是主要梁
    Public Function IsMainGirder(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsMainGirder(classname)
    End Function
    Public Function IsMainGirder(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Uses the wider s_Girders list; e.g. 板 returns True here but False from IsGirder.
        Dim arrayList As ArrayList = New ArrayList(s_Girders)
        If arrayList.Contains(classname) Then
            Return True
        End If
        Return False
    End Function
    '判断是否是梁
    Public Function IsGirder(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsGirder(classname)
    End Function
    Public Function IsGirder(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Uses only the three-name Girder array.
        Dim arrayList As ArrayList = New ArrayList(Girder)
        If arrayList.Contains(classname) Then
            Return True
        End If
        Return False
    End Function
    Public Function IsLL(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsLL(classname)
    End Function
    Public Function IsLL(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' 板 is in s_Girders and s_basicsNames but not in Girder.
        If classname = "板" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsHJD(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsHJD(classname)
    End Function
    Public Function IsHJD(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Two literals; not part of any group check here.
        If classname = "现浇雨罩" OrElse classname = "预制雨罩" Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' With no As clause the return type is Object, so callers of both overloads receive a boxed
    ''' Boolean.
    ''' </summary>
    Public Function IsJKKW(ByVal doc As Document, ByVal elem As Element)
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsJKKW(classname)
    End Function
    Public Function IsJKKW(ByVal classname As String)
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        If classname = "空调孔洞" Then
            Return True
        End If
        Return False
    End Function

    Public Function IsJSJ(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsJSJ(classname)
    End Function
    Public Function IsJSJ(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of IsFoundation.
        If classname = "集水井" Then
            Return True
        End If
        Return False
    End Function

    Public Function IsLG(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsLG(classname)
    End Function
    Public Function IsLG(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Not included in IsPole, so it falls outside the column group.
        If classname = "罗马柱" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsFBJC(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsFBJC(classname)
    End Function
    Public Function IsFBJC(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of both IsAreaElem and IsFoundation.
        If classname = "房间石材" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsStair(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsStair(classname)
    End Function
    Public Function IsStair(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Exact match on the whole stored name.
        If classname = "楼梯" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsStairRun(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsStairRun(classname)
    End Function
    Public Function IsStairRun(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Exact literal, parentheses included; full-width brackets in the stored name would not
        ' match.
        If classname = "分布筋(梯梁)" Then
            Return True
        End If
        Return False
    End Function
    '判断是否是条形基础
    Public Function IsTXJC(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsTXJC(classname)
    End Function
    Public Function IsTXJC(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of IsFoundation; the related 条形基础梁 name is handled by IsQFGirder instead.
        If classname = "条形基础" Then
            Return True
        End If
        Return False
    End Function
    '判断是否是筏板
    Public Function IsJCL(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsJCL(classname)
    End Function
    Public Function IsJCL(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Also listed in s_basicsNames and part of IsFoundation.
        If classname = "筏板" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsDLJC(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsDLJC(classname)
    End Function
    Public Function IsDLJC(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of IsAreaElem and IsFoundation, and listed in s_basicsNames.
        If classname = "独立承台" Then
            Return True
        End If
        Return False
    End Function
    '判断是否是筑底
    Public Function IsZD(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsZD(classname)
    End Function
    Public Function IsZD(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of IsFoundation.
        If classname = "筑底" Then
            Return True
        End If
        Return False
    End Function
    '判断是否是桩承台
    Public Function IsSBJC(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsSBJC(classname)
    End Function
    Public Function IsSBJC(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Part of IsFoundation.
        If classname = "桩承台" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsFoundation(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsFoundation(classname)
    End Function
    Public Function IsFoundation(ByVal classname As String) As Boolean
        ' Seven single checks, each rejecting Nothing, so no guard is needed; order changes only
        ' how many comparisons run before the first match.
        If IsFBJC(classname) OrElse IsDLJC(classname) OrElse IsZD(classname) OrElse IsJCL(classname) OrElse IsJSJ(classname) OrElse IsSBJC(classname) OrElse IsTXJC(classname) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsZM(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, doc, Judgement.s_componetType)
        Return IsZM(classname)
    End Function
    Public Function IsZM(ByVal classname As String) As Boolean
        If classname Is Nothing OrElse classname.Length = 0 Then Return False
        ' Not included in IsWall or IsSameTypeWall, so this name never counts as a wall there.
        If classname = "砖墙" Then
            Return True
        End If
        Return False
    End Function
End Class
