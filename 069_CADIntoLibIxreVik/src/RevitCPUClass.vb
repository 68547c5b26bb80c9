' Gathers the Revit-side helpers used when CAD drawings are turned into a Revit model. They query
' families, types and elements by category, name and the 构件类型 property, and fit plan view ranges
' around elements. They also turn elements and curves into CAD GraphicsBlock shapes scaled from
' feet to millimetres, pick unused type names and numbers, colour elements and materials, and load
' families from an RFA folder beside the assembly. The delete helpers take freshly created
' elements, exclude them from the search, and delete older elements of the same kind that overlap
' them. Most methods change the document without opening a transaction, so callers must already
' hold one; SetElemColor and SetMaterialColor open and commit their own, so they must be called
' when no other transaction is open.
#Region "Imports"

Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Document
Imports CadLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports RevitCXConversionLib
Imports RevitLibIxreVik
Imports RebarChange

#End Region

''' <summary>
''' The class declares no fields of its own. Shared members that take no document argument read
''' m_doc, PubModule.m_doc or FuncIxreVik.PubModule.doc, none of which is a field of this class, so
''' those must point at the intended document before such members are called.
''' </summary>
Public Class RevitCPUClass

    ''' <summary>
    ''' 修改实例的起点终点的‘起点标高偏移’、‘终点标高偏移’参数值为0
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetInstanceLevelParameter(id As ElementId) As Boolean
        ' Only a null id returns False. Any other id is looked up in m_doc and converted with
        ' CType, so it must refer to a FamilyInstance or the conversion throws instead of
        ' returning False.
        If id Is Nothing Then
            Return False
        End If
        Dim fs As FamilyInstance = CType(m_doc.GetElement(id), FamilyInstance)
        ' Both offsets are written through whatever parameter RevitVersionClass.GetElemParameter
        ' resolves by that name, so the instance must carry both parameters. Zero is the same
        ' value in any length unit. Parameter.Set changes the document, so a transaction must be
        ' open.
        RevitVersionClass.GetElemParameter(fs, "起点标高偏移").Set(0)
        RevitVersionClass.GetElemParameter(fs, "终点标高偏移").Set(0)
        Return True
    End Function

    ''' <summary>
    ''' 获取与当前图元相连接的其他图元
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="curElem"></param>
    ''' <param name="blc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCurrJoinedElement(ByVal m_doc As Document, ByVal curElem As Element, blc As BuiltInCategory) As List(Of Element)
        ' Revit is asked for every element geometrically joined to curElem, and only those whose
        ' category converts to blc are kept. The result is always a new list, empty when nothing
        ' is joined or nothing matches.
        Dim ids As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(m_doc, curElem)
        Dim joined = New List(Of Element)
        If Not ids Is Nothing Then

            For Each id As ElementId In ids
                Dim cat As Category = m_doc.GetElement(id).Category
                ' The category id's integer value is cast to BuiltInCategory so it can be compared
                ' directly with blc. A joined element must have a category, because Category.Id is
                ' read without a check.
                Dim builtinCat As BuiltInCategory = CType(cat.Id.IntegerValue, BuiltInCategory)
                If builtinCat = blc Then
                    joined.Add(m_doc.GetElement(id))
                End If

            Next

        End If
        Return joined
    End Function

    ''' <summary>
    ''' 获取周围无附加值参照图元相交的其他图元（例：柱族）
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetIntersectElementWithoutExpend(ByVal m_doc As Document, ByVal elem As Element, elemType As [Type], category As BuiltInCategory) As List(Of Element)
        ' The box is measured in the element's owner view. For a model element the owner view id
        ' resolves to no view, so vdown is Nothing and BoundingBox then gives the element's
        ' model-space box.
        Dim vdown As View = CType(m_doc.GetElement(elem.OwnerViewId), View)
        Dim bounding As BoundingBoxXYZ = elem.BoundingBox(vdown)
        ' Callers get Nothing, not an empty list, when the element has no bounding box, so they
        ' must test for Nothing before iterating.
        If bounding Is Nothing Then
            Return Nothing
        End If

        ' The box grows by 0.0164 feet on each side, including Z. That is 5/304.8, which is 5 mm
        ' in Revit's internal feet, so elements that only touch or nearly touch the element still
        ' pass the intersects filter.
        Dim outlinemin As New XYZ(bounding.Min.X - 0.016404199475065617, bounding.Min.Y - 0.016404199475065617, bounding.Min.Z - 0.016404199475065617)
        Dim outlinemax As New XYZ(bounding.Max.X + 0.016404199475065617, bounding.Max.Y + 0.016404199475065617, bounding.Max.Z + 0.016404199475065617)
        Dim myOutLn As New Outline(outlinemin, outlinemax)
        Dim filter As New BoundingBoxIntersectsFilter(myOutLn)
        Dim baseCollector As New FilteredElementCollector(m_doc)
        ' The queried element is excluded so it can never appear in its own result list.
        Dim excludeIds = New List(Of ElementId)
        excludeIds.Add(elem.Id)
        baseCollector.Excluding(excludeIds)
        ' Each candidate must pass all three narrowings at once: the requested class, the
        ' requested category, and an overlap with the grown box.
        Dim elfilterList As List(Of Element) = baseCollector.OfClass(elemType).OfCategory(category).WherePasses(filter).ToList()
        ' A fresh collector is used because the first one is already narrowed to elemType and the
        ' category. When elem is of elemType it cannot turn up here, since this collector gathers
        ' the other class.
        Dim extraCollector As New FilteredElementCollector(m_doc)
        ' The pairing works on the type's short Name. A Wall query also returns overlapping
        ' structural framing instances, and a FamilyInstance query also returns overlapping walls.
        ' Any other type gets no extra elements.
        If elemType.Name = "Wall" Then
            elfilterList.AddRange(extraCollector.OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(filter).ToList())
        ElseIf elemType.Name = "FamilyInstance" Then
            elfilterList.AddRange(extraCollector.OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).WherePasses(filter).ToList())
        End If
        Return elfilterList
    End Function

    ''' <summary>
    ''' 找出顶面轮廓与线在XY平面上至少有两个交点的楼板
    ''' </summary>
    ''' <param name="elemList">相交的楼板</param>
    ''' <returns></returns>
    Private Function CurveFindFloorss(ByRef elemList As List(Of Element), gline As Line) As List(Of Element)
        '转到XY平面上
        Dim _sp1 = New XYZ(gline.GetEndPoint(0).X, gline.GetEndPoint(0).Y, 0)
        ' Both ends of gline are dropped to Z = 0 so every crossing test runs in plan. gline must
        ' not be vertical or shorter than Revit's minimum line length once flattened, since
        ' Line.CreateBound rejects that.
        Dim _ep1 = New XYZ(gline.GetEndPoint(1).X, gline.GetEndPoint(1).Y, 0)
        Dim _tgline = Line.CreateBound(_sp1, _ep1)
        Dim outlist As New List(Of Element)
        For Each elem As Element In elemList

            ' The options request references, and GetPlanarFaceFromGeometryObject picks the planar
            ' face. GetFaceCurve then supplies that face's largest-area edge loop, so holes in a
            ' slab are not counted as crossings.
            Dim tgDim_op As New Options
            tgDim_op.ComputeReferences = True
            Dim tgGeom As GeometryElement = elem.Geometry(tgDim_op)
            Dim comparFace As Face = RevitGeometryLib.GeometryGraphy.GetPlanarFaceFromGeometryObject(tgGeom)
            Dim pointlist As List(Of XYZ) = New List(Of XYZ)
            For Each crv As Curve In GetFaceCurve(comparFace)
                ' Edges shorter than Module1.Precision2 are skipped before they are flattened into
                ' lines.
                If crv.Length < RevitLibIxreVik.Module1.Precision2 Then
                    Continue For
                End If
                Dim curveArr As IntersectionResultArray = New IntersectionResultArray()
                Dim _sp2 = New XYZ(crv.GetEndPoint(0).X, crv.GetEndPoint(0).Y, 0)
                Dim _ep2 = New XYZ(crv.GetEndPoint(1).X, crv.GetEndPoint(1).Y, 0)
                ' Each edge is flattened and replaced by the straight chord between its two
                ' endpoints, so an arc edge is tested as its chord.
                Dim _tgcurve = Line.CreateBound(_sp2, _ep2)
                ' Intersect reports into curveArr, which can come back Nothing for a miss or an
                ' overlap; the check below skips it in that case.
                _tgcurve.Intersect(_tgline, curveArr)
                Dim curveResults As XYZ
                If Not curveArr Is Nothing Then
                    For i As Integer = 0 To curveArr.Size - 1
                        curveResults = curveArr(i).XYZPoint
                        pointlist.Add(curveResults)
                    Next
                Else
                End If
            Next
            ' At least two crossing points means the line crosses the slab outline twice in plan,
            ' for example entering on one side and leaving on the other. A line that starts inside
            ' the slab and leaves once gives one point and is rejected. Points are counted per
            ' edge, so a line through a corner vertex can collect two points from the two edges
            ' that meet there.
            If pointlist.Count >= 2 Then
                outlist.Add(elem)
            End If
        Next
        Return outlist
    End Function

    ''' <summary>
    ''' The loop with the largest positive area is returned as a CurveArray. Each loop's area is
    ''' measured through a CAD GraphicsBlock made from its edges.
    ''' </summary>
    Private Function GetFaceCurve(face As Face) As CurveArray
        Dim square As Double = 0
        ' Starting with EdgeLoops(0) means that a face whose loops all fail conversion, or all
        ' have zero area, still returns its first loop rather than Nothing.
        Dim comparLoop As EdgeArray = face.EdgeLoops(0)
        For Each loop1 As EdgeArray In face.EdgeLoops

            ' Loops that cannot be turned into a line/arc collection, or then into a
            ' GraphicsBlock, are passed over and never become the result.
            Dim objlist As Microsoft.VisualBasic.Collection = ComponentFunctionLib.PublicClass.TransformEdgeArrayToLineArcCollection(CType(loop1, EdgeArray))

            If objlist Is Nothing OrElse objlist.Count = 0 Then
                Continue For
            End If
            Dim obj As GraphicsBlock = Nothing
            Graphics2D.GetGraphyByObjCol(objlist, obj)

            If obj Is Nothing Then
                Continue For
            End If
            ' A strict greater-than keeps the earlier loop when two areas are equal. Because
            ' square starts at 0, a loop must have positive area to replace the default first
            ' loop.
            If obj.CalcArea() > square Then
                comparLoop = loop1
                '取面积最大的环
                square = obj.CalcArea()
            End If
        Next
        Return ComponentFunctionLib.PublicClass.TransformEdgeArrayToCurveArray(CType(comparLoop, EdgeArray))
    End Function

    ''' <summary>
    ''' 判定是否是斜楼板
    ''' </summary>
    ''' <param name="elelist">相交的楼板</param>
    ''' <returns></returns>
    Private Function isslope(m_doc As Document, elelist As List(Of Element)) As Boolean
        ' The first floor's top face normal is the reference. The function returns True only when
        ' every later floor's top normal is parallel to it, so all flat floors, or all sloped in
        ' the same plane direction, give True. elelist must be non-empty and every top face must
        ' be a PlanarFace, because FaceNormal is read from the TryCast result without a check.
        Dim fac As Autodesk.Revit.DB.Face = RevitGeometryLib.GeometryGraphy.GetFloorTopPlanarFace(m_doc.Application, elelist(0))
        Dim pla = TryCast(fac, Autodesk.Revit.DB.PlanarFace)
        Dim nom As XYZ = pla.FaceNormal
        For i As Integer = 1 To elelist.Count - 1
            Dim fac1 As Autodesk.Revit.DB.Face = RevitGeometryLib.GeometryGraphy.GetFloorTopPlanarFace(m_doc.Application, elelist(i))
            Dim pla1 = TryCast(fac1, Autodesk.Revit.DB.PlanarFace)
            Dim nompla As XYZ = pla1.FaceNormal
            ' A zero cross product also accepts opposite normals, so one top face pointing up and
            ' one pointing down still count as parallel. IsAlmostEqualTo applies Revit's default
            ' tolerance.
            If Not nompla.CrossProduct(nom).IsAlmostEqualTo(New XYZ(0, 0, 0)) Then
                Return False
            End If
        Next
        ' With a single floor the loop never runs, so the result is True.
        Return True
    End Function

    ''' <summary>
    ''' The active plan view's range is widened so that gjsl fits inside it. If its lowest point is
    ''' at or under the bottom plane, the bottom and depth planes are lowered just beneath it. If
    ''' its highest point is at or above the top clip, the top clip and cut plane are raised to it.
    ''' The active view must be a ViewPlan, and a transaction must be open, because SetViewRange
    ''' changes the view.
    ''' </summary>
    Public Sub CheckCutPlane(m_doc As Document, floorlist As List(Of Element), gjsl As FamilyInstance, Optional center As XYZ = Nothing)

        If gjsl IsNot Nothing Then

            Dim curView As ViewPlan = TryCast(m_doc.ActiveView, ViewPlan)
            Dim viewrang As PlanViewRange = curView.GetViewRange()
            Dim pqm As Double = 0
            Dim bootom As Double = 0
            Dim fcm As Double = 0
            Dim tpm As Double = 0
            ' downlev equals ElementId.InvalidElementId and is used below to recognise a plane
            ' whose level id is invalid.
            Dim downlev As New ElementId(-1)
            '找到本身的基圆值
            Dim lc As Curve = GeometryGraphy.GetLocationCurve(gjsl)
            ' fcm receives the higher endpoint Z and tpm the lower one; for example, a curve from
            ' Z 10 to Z 12 gives fcm 12 and tpm 10. Without a location curve both fall back to
            ' center.Z, so center must be supplied for point-based instances.
            If lc IsNot Nothing Then
                If lc.GetEndPoint(0).Z > lc.GetEndPoint(1).Z Then
                    fcm = lc.GetEndPoint(0).Z
                    tpm = lc.GetEndPoint(1).Z
                Else
                    fcm = lc.GetEndPoint(1).Z
                    tpm = lc.GetEndPoint(0).Z
                End If
            Else
                fcm = center.Z
                tpm = center.Z
            End If

            Dim lev As Level = Nothing
            Dim levelelv As Double = 0
            ' Nothing is adjusted unless the top clip plane has a level. The bottom adjustment
            ' additionally needs a valid bottom level.
            If Not viewrang.GetLevelId(PlanViewPlane.TopClipPlane) Is Nothing AndAlso
                viewrang.GetLevelId(PlanViewPlane.TopClipPlane) <> downlev Then
                If viewrang.GetLevelId(PlanViewPlane.BottomClipPlane) <> downlev Then
                    lev = CType(m_doc.GetElement(viewrang.GetLevelId(PlanViewPlane.BottomClipPlane)), Level)
                    If lev Is Nothing Then
                        Return
                    End If
                    levelelv = lev.Elevation
                    ' bootom is the absolute height of the bottom clip plane: its level's
                    ' elevation plus the plane's offset.
                    bootom = levelelv + viewrang.GetOffset(PlanViewPlane.BottomClipPlane)
                    '判定切线在底部
                    If Math.Round(tpm, 5) <= Math.Round(bootom, 5) Then
                        ' The comparison rounds both values to 5 decimals, so an end lying exactly
                        ' on the bottom plane counts as touching it. Bottom and view depth are
                        ' then both set to tpm − level − 0.00328 feet (1/304.8, i.e. 1 mm), which
                        ' puts them just under the element. For example, with the level at 0 and
                        ' tpm at 10 the new offset is about 9.99672.
                        viewrang.SetOffset(PlanViewPlane.BottomClipPlane, tpm - (levelelv + 0.0032808398950131233))
                        viewrang.SetOffset(PlanViewPlane.ViewDepthPlane, tpm - (levelelv + 0.0032808398950131233))
                        curView.SetViewRange(viewrang)
                    End If
                End If
                ' The top check runs whether or not the bottom branch ran. It reads the top clip
                ' level from the range object, which may already carry the new bottom values.
                lev = CType(m_doc.GetElement(viewrang.GetLevelId(PlanViewPlane.TopClipPlane)), Level)
                If lev Is Nothing Then
                    Return
                End If
                levelelv = lev.Elevation
                pqm = levelelv + viewrang.GetOffset(PlanViewPlane.TopClipPlane)
                '判定切线在顶部
                If Math.Round(fcm, 5) >= Math.Round(pqm, 5) Then
                    ' After the same 5-decimal comparison, the top clip goes 0.00328 feet (1 mm)
                    ' above fcm and the cut plane exactly to fcm. Both offsets are measured from
                    ' the top clip level's elevation.
                    viewrang.SetOffset(PlanViewPlane.TopClipPlane, fcm - (levelelv - 0.0032808398950131233))
                    viewrang.SetOffset(PlanViewPlane.CutPlane, fcm - (levelelv))
                    ' GetViewRange hands out a separate PlanViewRange object, so changes reach the
                    ' view only when it is written back with SetViewRange.
                    curView.SetViewRange(viewrang)
                End If
            End If


        End If

    End Sub

    ''' <summary>
    ''' pqm receives the absolute cut plane height (level elevation plus offset). Bottom receives
    ''' the distance from the cut plane down to the bottom clip plane, plus 1; for example, a cut at
    ''' 4 and a bottom at 0 give Bottom = 5. Bottom is 500 when the bottom plane's level id is
    ''' invalid or its level cannot be found. The active view must be a ViewPlan whose cut plane
    ''' level exists.
    ''' </summary>
    Private Sub GetPqmAndBottom(m_doc As Document, ByRef pqm As Double, ByRef Bottom As Double)
        Dim downlev As New ElementId(-1)
        Dim curView As ViewPlan = TryCast(m_doc.ActiveView, ViewPlan)
        Dim viewrang As PlanViewRange = curView.GetViewRange()
        Dim lev As Autodesk.Revit.DB.Level = CType(m_doc.GetElement(viewrang.GetLevelId(PlanViewPlane.CutPlane)), Autodesk.Revit.DB.Level)
        pqm = lev.Elevation + viewrang.GetOffset(PlanViewPlane.CutPlane)
        If viewrang.GetLevelId(PlanViewPlane.BottomClipPlane) <> downlev Then
            lev = CType(m_doc.GetElement(viewrang.GetLevelId(PlanViewPlane.BottomClipPlane)), Autodesk.Revit.DB.Level)
            If lev Is Nothing Then
                Bottom = 500
            Else
                Bottom = pqm - (lev.Elevation + viewrang.GetOffset(PlanViewPlane.BottomClipPlane)) + 1

            End If
        Else
            Bottom = 500
        End If
    End Sub

    ''' <summary>
    ''' 复制类型，名字重复就不创建
    ''' </summary>
    ''' <param name="typeColl"></param>
    ''' <param name="duplicateType"></param>
    ''' <param name="newType"></param>
    ''' <param name="name"></param>
    ''' <param name="num">用于辨别名字序号</param>
    ''' <param name="dimension">用于辨别量纲</param>
    Public Shared Sub ElementTypeDuplicate(typeColl As Microsoft.VisualBasic.Collection, duplicateType As ElementType, ByRef newType As ElementType, name As String,
                                    Optional num As Integer = 0, Optional dimension As String = "")
        ' The candidate name is the bare name when num is 0, and otherwise name, then num, then
        ' dimension. For example, name "C" with num 2 and dimension "mm" gives "C2mm".
        Dim newName As String = name
        If Not num = 0 Then
            newName = name & num & dimension
        End If
        ' The first item of the 1-based Collection is the fallback source type, so typeColl must
        ' not be empty.
        Dim model As ElementType = CType(typeColl.Item(1), ElementType)
        Dim judge As Boolean = True
        ' Collection.Contains tests keys, so typeColl must be keyed by type name, and VB
        ' Collection keys compare case-insensitively. On a clash the method recurses with num + 1
        ' and this frame creates nothing. For example, if "C" is taken and "C1" is free, the
        ' recursion duplicates "C1" into newType.
        If typeColl.Contains(newName) Then
            judge = False
            num += 1
            ElementTypeDuplicate(typeColl, duplicateType, newType, name, num, dimension)
        End If
        '不存在该类型
        If judge Then
            ' When no source type is given, the first type in the collection is copied instead.
            If duplicateType Is Nothing Then
                duplicateType = model
            End If
            Try
                ' Any failure of Duplicate, whatever its cause, is rethrown as an
                ' ArgumentException carrying the duplicate-name message. Duplicate changes the
                ' document, so a transaction must be open.
                newType = duplicateType.Duplicate(newName)
            Catch ex As Exception
                Throw New ArgumentException("类型创建失败，有重名")
            End Try
        End If
    End Sub
    ''' <summary>
    '''     图元转换成Cad对象
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <returns></returns>
    Public Shared Function GetObjByEle(ele As Element) As GraphicsBlock
        ' The FamilySymbol is resolved first. A type element is used as is, an instance
        ' contributes its type through m_doc, and any other element leaves symbol Nothing.
        Dim symbol As FamilySymbol = Nothing
        If TypeOf ele Is FamilySymbol Then
            symbol = CType(ele, FamilySymbol)
        ElseIf TypeOf ele Is FamilyInstance Then
            symbol = CType(m_doc.GetElement(ele.GetTypeId()), FamilySymbol)
        End If

        Dim block As GraphicsBlock = Nothing
        ' The 构件类型 property value is mapped to a class name, and that name chooses the converter.
        ' A name containing 梁 gets the girder section outline of the symbol, a name containing 基础
        ' gets GetBaseObj on the symbol, and anything else is converted from the element itself.
        ' The 梁 test comes first, so a name holding both, such as 基础梁, takes the girder path.
        Dim cptType As String = SqlDbOperating.DBOperationClass.GetCptClassName(RevitDBOClass.GetPropertyValue(ele, "构件类型", m_doc))
        If cptType.Contains("梁") Then
            block = Graphics2D.GetGirderSectionAreaGraphy(m_doc, symbol)
        Else
            If cptType.Contains("基础") Then
                block = GetBaseObj(m_doc, symbol)
            Else
                Graphics2D.GetGraphy(m_doc, m_doc.Application, ele, block)
            End If
        End If
        Return block
    End Function
    ''' <summary>
    '''     .得到轮廓
    ''' </summary>
    ''' <param name="elm"></param>
    Public Shared Function GetBaseObj(m_doc As Document, elm As Element) As GraphicsBlock
        Dim objColl As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
        Dim elemOption As Options = New Options()
        elemOption.ComputeReferences = True

        ' Options with ComputeReferences are used for both branches; the FamilyInstance branch
        ' differs only in the cast before Geometry is read.
        Dim elemGeometry As GeometryElement
        If TypeOf elm Is FamilyInstance Then
            elemGeometry = (TryCast(elm, FamilyInstance)).Geometry(elemOption)
        Else
            elemGeometry = elm.Geometry(elemOption)
        End If


        If elemGeometry Is Nothing Then
            Return Nothing
        End If
        Dim tmpGeoObj As GeometryObject = Nothing
        For Each tmpGeoObj In elemGeometry

            If TypeOf tmpGeoObj Is GeometryInstance Then
                Dim tgGeomIns As GeometryInstance = CType(tmpGeoObj, GeometryInstance)
                Exit For
            End If
        Next


        tmpGeoObj = Nothing
        Dim sFace As Face = Nothing
        Dim bFace As Face = Nothing
        Dim ptSort As List(Of XYZ)
        ' The search looks for two planar faces. sFace is the first face whose normal at UV (0.5,
        ' 0.5) runs along X, and bFace is the first along Y. Solids directly in the geometry and
        ' solids inside instance symbol geometry are both searched.
        For Each tmpGeoObj In elemGeometry

            If TypeOf tmpGeoObj Is Solid Then
                Dim solidTmp As Solid = TryCast(tmpGeoObj, Solid)
                If solidTmp Is Nothing Then
                    Continue For
                End If
                Dim faceIter As FaceArrayIterator = solidTmp.Faces.ForwardIterator()
                While faceIter.MoveNext()
                    Dim nFace As Face = TryCast(faceIter.Current, Face)
                    If nFace Is Nothing Then
                        Continue While
                    End If

                    If Not TypeOf nFace Is PlanarFace Then
                        Continue While
                    End If
                    ' The X test accepts a normal component of exactly ±1, or one within 0.1 of
                    ' +1. A face with nx = −0.95 therefore fails the X test and moves on to the Y
                    ' test, which uses the same rule on ny.
                    If Math.Abs(nFace.ComputeNormal(New UV(0.5, 0.5)).X) = 1 OrElse Math.Abs(nFace.ComputeNormal(New UV(0.5, 0.5)).X - 1) < 0.1 Then
                        '法线沿x方向的面
                        If sFace Is Nothing Then
                            sFace = nFace
                        End If

                    ElseIf Math.Abs(nFace.ComputeNormal(New UV(0.5, 0.5)).Y) = 1 OrElse Math.Abs(nFace.ComputeNormal(New UV(0.5, 0.5)).Y - 1) < 0.1 Then
                        If bFace Is Nothing Then
                            bFace = nFace
                        End If

                    End If

                    ' Once both faces are found, the face loop and then the geometry loop stop, so
                    ' later solids are never examined.
                    If sFace IsNot Nothing AndAlso bFace IsNot Nothing Then
                        Exit While
                    End If
                End While
                If sFace IsNot Nothing AndAlso bFace IsNot Nothing Then
                    Exit For
                End If

            ElseIf TypeOf tmpGeoObj Is GeometryInstance Then
                ' SymbolGeometry is expressed in the family's own coordinates rather than the
                ' instance's placed position, so outlines taken from it do not include the
                ' instance's location or rotation.
                Dim geomIter As IEnumerator = (CType(tmpGeoObj, GeometryInstance)).SymbolGeometry.GetEnumerator()
                While geomIter.MoveNext()
                    Dim geomObj As GeometryObject = CType(geomIter.Current, GeometryObject)
                    Dim solidTmp As Solid = TryCast(geomIter.Current, Solid)
                    If solidTmp Is Nothing Then
                        Continue While
                    End If
                    Dim faceIter As FaceArrayIterator = solidTmp.Faces.ForwardIterator()
                    While faceIter.MoveNext()
                        Dim nFace As Face = TryCast(faceIter.Current, Face)
                        If nFace Is Nothing Then
                            Continue While
                        End If

                        If Not TypeOf nFace Is PlanarFace Then
                            Continue While
                        End If
                        If Math.Abs(nFace.ComputeNormal(New UV(0.5, 0.5)).X) = 1 OrElse Math.Abs(nFace.ComputeNormal(New UV(0.5, 0.5)).X - 1) < 0.1 Then
                            '法线沿x方向的面
                            If sFace Is Nothing Then
                                sFace = nFace
                            End If

                        ElseIf Math.Abs(nFace.ComputeNormal(New UV(0.5, 0.5)).Y) = 1 OrElse Math.Abs(nFace.ComputeNormal(New UV(0.5, 0.5)).Y - 1) < 0.1 Then
                            If bFace Is Nothing Then
                                bFace = nFace
                            End If

                        End If

                        If sFace IsNot Nothing AndAlso bFace IsNot Nothing Then
                            Exit While
                        End If
                    End While
                    If sFace IsNot Nothing AndAlso bFace IsNot Nothing Then
                        Exit For
                    End If
                End While
            End If

        Next
        ptSort = New List(Of XYZ)
        ptSort.Add(New XYZ(Int32.MaxValue, 0, 0))
        ' Only the smaller of the two faces is used. If the X-facing face is larger, the Y-facing
        ' face is projected to XZ; otherwise the X-facing face is projected to YZ. For example,
        ' areas 2.0 (X) and 1.5 (Y) select the Y face. Coordinates stay in feet.
        If sFace IsNot Nothing And bFace IsNot Nothing Then
            If sFace.Area > bFace.Area Then

                ' Triangulate's mesh vertices are used as polygon points in the mesh's own vertex
                ' order. Vertices is converted to List(Of XYZ) with CType.
                ptSort = CType(bFace.Triangulate().Vertices, List(Of XYZ))
                ' The VB upper bound makes the array one slot longer than the vertex count, and
                ' that last slot is set to the first point to close the outline. For example, 4
                ' vertices give 5 points.
                Dim pts(ptSort.Count) As PointDouble
                For ptsIndex As Integer = 0 To ptSort.Count - 1
                    pts(ptsIndex) = TransformGraphy.XZToPointDouble(ptSort(ptsIndex))
                Next
                pts(pts.Length - 1) = pts(0)
                Return LayerObjectClass.ConstructGraphy1(pts)
            Else
                ptSort = CType(sFace.Triangulate().Vertices, List(Of XYZ))
                Dim pts(ptSort.Count) As PointDouble
                For ptsIndex As Integer = 0 To ptSort.Count - 1
                    pts(ptsIndex) = TransformGraphy.YZToPointDouble(ptSort(ptsIndex))
                Next
                pts(pts.Length - 1) = pts(0)
                Return LayerObjectClass.ConstructGraphy1(pts)
            End If
        End If
        ' Nothing comes back when either the X-facing or the Y-facing planar face was not found.
        Return Nothing
    End Function

#Region "11月15日定"

    ''' <summary>
    '''     获取参数集合
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <returns></returns>
    Public Shared Function GetParameterDic(ele As Element) As Dictionary(Of String, Object)
        ' The map goes from parameter name to a display value for every parameter of ele. When
        ' several parameters share a name, only the first one seen is kept.
        Dim dic As New Dictionary(Of String, Object)
        For Each para As Parameter In ele.Parameters
            Dim pName As String
            Dim pVal As Object
            Try
                pName = para.Definition.Name
                ' The value is read from whichever parameter GetElemParameter finds by that name.
                ' With duplicate names this can be a different Parameter from para.
                Dim p As Parameter = RevitVersionClass.GetElemParameter(ele, pName)
                ' String parameters give their raw text, and all others give AsValueString, the
                ' unit-formatted display text. Numbers therefore arrive as strings, not doubles.
                If p.StorageType = StorageType.String Then
                    pVal = p.AsString
                Else
                    pVal = p.AsValueString
                End If
            Catch ex As Exception
                ' When reading fails, the exception message is stored as the value, so the name
                ' still appears in the map.
                pName = para.Definition.Name
                pVal = ex.Message.ToString()
            End Try

            If Not dic.ContainsKey(pName) Then
                dic.Add(pName, pVal)
            End If

        Next
        Return dic
    End Function

    ''' <summary>
    '''     将以英尺为单位的Cad图形缩放为以毫米为单位的图形
    ''' </summary>
    ''' <param name="obj"></param>
    Public Shared Sub TrangeGraph(ByRef obj As GraphicsBlock)
        ' A PolyLineBlock is rebuilt from only its begin and end points, each multiplied by 304.8
        ' to go from feet to millimetres. For example, (1, 2) becomes (304.8, 609.6). Any vertices
        ' in between are not carried into the new block.
        If TypeOf obj Is PolyLineBlock Then

            Dim polyLine As PolyLineBlock = CType(obj, PolyLineBlock)
            Dim beg As PointDouble
            Dim endd As PointDouble
            polyLine.GetBegEndPoint(beg, endd)
            beg = New PointDouble(beg.X * 304.8, beg.Y * 304.8)
            endd = New PointDouble(endd.X * 304.8, endd.Y * 304.8)

            obj = LayerObjectClass.ConstructGraphy(beg, endd)
        Else
            ' A UnionBlock is scaled part by part through recursion and rebuilt from the scaled
            ' parts with no arcs. Each part must come back as a PolyLineBlock for the CType to
            ' succeed. Any other block type is left unchanged.
            If TypeOf obj Is UnionBlock Then

                Dim tmpBlock As UnionBlock = CType(obj, UnionBlock)
                Dim plArray(tmpBlock.data.Count - 1) As PolyLineBlock
                Dim i As Integer = 0
                For Each tmpGraphy As GraphicsBlock In tmpBlock.data

                    ' The recursive call replaces tmpGraphy, and that scaled block, not the
                    ' original part, is what goes into plArray.
                    TrangeGraph(tmpGraphy)
                    plArray(i) = CType(tmpGraphy, PolyLineBlock)
                    i += 1
                Next
                obj = LayerObjectClass.ConstructGraphy(plArray, CType(Nothing, ArcBlock()))
            End If
        End If
    End Sub

#End Region

#Region "Line"


    ''' <summary>
    '''     根据结构相对应的边缘线转换成在cad可画的线
    ''' </summary>
    ''' <param name="line">线</param>
    ''' <returns>返回结构相应的线</returns>
    Public Shared Function TransLine(line As Curve) As RebarChange.LineType
        ' Only the curve's two endpoints are used, projected to XY. An arc therefore becomes its
        ' chord, and Z is dropped.
        Dim beg As XYZ = line.GetEndPoint(0)
        Dim ends As XYZ = line.GetEndPoint(1)


        Dim pts(1) As PointDouble
        pts(0) = TransformGraphy.XYToPointDouble(beg)
        pts(1) = TransformGraphy.XYToPointDouble(ends)
        ' Pt1, Pt2 and Angle are all taken from pts after PtOrder has run, so the ordering PtOrder
        ' applies also decides the direction the angle is measured along.
        OrderClass.PtOrder(pts)

        Dim tmpL As New RebarChange.LineType
        tmpL.Pt1 = pts(0)
        tmpL.Pt2 = pts(1)
        tmpL.Angle = ComponentMath.GetLineAngle(pts(0), pts(1))
        Return tmpL
    End Function

    ''' <summary>
    ''' 筛选掉包含目标符号的字符
    ''' </summary>
    ''' <param name="retext">原文本</param>
    ''' <param name="para">目标字符</param>
    Public Shared Sub FilterContainStr(ByRef retext As String, para As String)
        ' Each character of para is put into a regex character class and removed from retext.
        ' The backslash, closing bracket, caret and dash are escaped so they stay literal inside the class.
        para = para.Replace("\", "\\").Replace("]", "\]").Replace("^", "\^").Replace("-", "\-")
        ' para must hold at least one character, since an empty class "[]" is not a valid .NET
        ' pattern. Example: para "a-c" becomes the class [a\-c], which removes only a, - and c,
        ' not the range a to c.
        Dim r As New System.Text.RegularExpressions.Regex("[" & para & "]")
        ' Every occurrence is removed. For example, retext "1-2-3" with para "-" becomes "123".
        retext = r.Replace(retext, "")
    End Sub
#End Region


    ''' <summary>
    ''' 保存项目文件
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function SaveProject(m_doc As Autodesk.Revit.DB.Document) As Boolean
        Dim _saveFileDialog As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()

        ' The dialog offers .rvt project files and .rte template files, with 项目1 as the starting
        ' name.
        _saveFileDialog.FileName = "项目1"
        _saveFileDialog.Filter = "项目文件(*.rvt)|*.rvt|样板文件(*.rte)|*.rte"

        Dim result As System.Windows.Forms.DialogResult = _saveFileDialog.ShowDialog()

        If result = System.Windows.Forms.DialogResult.OK Then
            Try
                Dim filePathName As String = _saveFileDialog.FileName

                ' A ".rvt" extension is added when the chosen name ends with neither ".rvt" nor ".rte".
                If Not filePathName.EndsWith(".rvt") AndAlso Not filePathName.EndsWith(".rte") Then
                    filePathName = filePathName & ".rvt"
                End If

                ' Any SaveAs exception is swallowed and reported as False, the same result as a
                ' cancelled dialog, so callers cannot tell a failed save from a cancel.
                m_doc.SaveAs(filePathName)
            Catch ex As Exception
                Return False
            End Try

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 获取族类型对象
    ''' </summary>
    ''' <param name="m_doc">项目文档</param>
    ''' <param name="familyName">族名称</param>
    ''' <param name="category">族类别</param>
    ''' <returns>族类型对象集合</returns>
    Public Shared Function GetTypeElem(ByVal m_doc As Document, ByVal familyName As String, ByVal category As BuiltInCategory) As List(Of Element)
        ' Every FamilySymbol of the category whose type name contains 默认 is kept.
        ' GetTypeMaxDefaultNum numbers from this list.
        Dim allElems As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(category).ToElements()
        Dim elems As New List(Of Element)
        For Each elem As Element In allElems
            If elem.Name.Contains("默认") Then
                elems.Add(elem)
            End If
        Next
        Return elems
    End Function


#Region "获取项目中族类型"

    ''' <summary>
    ''' 获取族类型对象
    ''' </summary>
    ''' <param name="m_doc">项目文档</param>
    ''' <param name="familyName">族名称</param>
    ''' <param name="category">族类别</param>
    ''' <returns>族类型对象集合</returns>
    Public Shared Function GetFamilyElem(ByVal m_doc As Document, ByVal familyName As String, ByVal category As BuiltInCategory) As List(Of FamilySymbol)
        ' Every FamilySymbol of the category is returned, typed as FamilySymbol through the loop
        ' variable's cast. GetFamilyMaxDefaultNum reads their family names.
        Dim allElems As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(category).ToElements()
        Dim elems As New List(Of FamilySymbol)
        For Each elem As FamilySymbol In allElems
            elems.Add(elem)
        Next
        Return elems
    End Function
#End Region
#Region "获得类型最大发个数"
    ''' <summary>
    ''' 获得类型最大的个数（已加到导出gj构件时把数进行加一,负数区分）
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="familyName"></param>
    ''' <returns></returns>
    Public Shared Function GetTypeMaxDefaultNum(ByVal m_doc As Document, ByVal familyName As String, ByVal catagory As BuiltInCategory) As Integer
        ' strRegex strips a trailing size suffix such as "(300x600)", "(300X600)" or "(300×600)".
        ' doubleRegex finds the first signed number in the name and is used to reject names
        ' holding a decimal. strNumRegex takes the run of digits at the very end of the name.
        Dim strRegex As New Regex("\(\d*(x|X|×)\d*\)$")
        Dim doubleRegex As New Regex("(\-?\d+(\.\d+)?)")
        Dim strNumRegex As New Regex("\d*$")
        ' Only types whose names contain 默认 are scanned, since they come from GetTypeElem.
        Dim typeElems As List(Of Element) = GetTypeElem(m_doc, familyName, catagory)
        Dim nums As New List(Of Integer)
        For Each typeElem As Element In typeElems
            ' Examples: "默认3(200x400)" becomes "默认3" and contributes 3. "默认2.5" is skipped because
            ' its first number contains a decimal point. "默认" is skipped because it does not end
            ' in digits.
            Dim str As String = strRegex.Replace(typeElem.Name, "").Trim()
            Dim dou As String = doubleRegex.Match(str).Value
            If dou.Contains(".") Then
                Continue For
            End If
            Dim numStr As String = strNumRegex.Match(str).Value
            If numStr = "" Then
                Continue For
            End If
            ' CInt drops leading zeros, so "默认03" contributes 3.
            Dim num As Integer = CInt(numStr)
            nums.Add(num)
        Next
        ' With no numbered 默认 types, numbering starts at 1.
        If nums.Count = 0 Then
            Return 1
        End If
        ' The sorted list is walked with index as the next expected number. A match whose
        ' successor differs advances index, a repeated value is passed over, a 0 in the first
        ' position is passed over, and any other mismatch returns index at once. Examples: {1,3}
        ' gives 2, {2,3} gives 1, {0,1,2} gives 3, {1,1,2} gives 3.
        nums.Sort()
        Dim index As Integer = 1
        For i As Integer = 0 To nums.Count - 1
            ' OrElse short-circuits, so nums(i + 1) is read only when i is not the last position.
            If nums(i) = index Then
                If nums.Count - 1 = i OrElse nums(i + 1) = index Then
                    Continue For
                Else
                    index += 1
                End If
            Else
                If i = 0 AndAlso nums(0) = 0 Then
                    Continue For
                End If
                Return index
            End If
        Next
        ' This is reached when the walk found no gap. For example, {1,2,3} returns 4 and {1,1}
        ' returns 2.
        Return nums(nums.Count - 1) + 1
    End Function

    ''' <summary>
    ''' 获得族类型中最大的个数（已加到导出gj构件时把数进行加一,负数区分）
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="familyName"></param>
    ''' <returns></returns>
    Public Shared Function GetFamilyMaxDefaultNum(ByVal m_doc As Document, ByVal familyName As String, ByVal catagory As BuiltInCategory) As Integer
        ' The numbering rule is the same as in GetTypeMaxDefaultNum, but it reads family names
        ' instead of type names, and it reads every FamilySymbol of the category, not only the 默认
        ' ones.
        Dim strRegex As New Regex("\(\d*(x|X|×)\d*\)$")
        Dim doubleRegex As New Regex("(\-?\d+(\.\d+)?)")
        Dim strNumRegex As New Regex("\d*$")
        Dim familyElems As List(Of FamilySymbol) = GetFamilyElem(m_doc, familyName, catagory)
        Dim nums As New List(Of Integer)
        For Each familyElem As FamilySymbol In familyElems
            ' A family with several types contributes its number once per type. The repeat
            ' handling in the walk below passes over these, so {1,1,1,2} still gives 3.
            Dim str As String = strRegex.Replace(familyElem.Family.Name, "").Trim()
            Dim dou As String = doubleRegex.Match(str).Value
            If dou.Contains(".") Then
                Continue For
            End If
            Dim numStr As String = strNumRegex.Match(str).Value
            If numStr = "" Then
                Continue For
            End If
            Dim num As Integer = CInt(numStr)
            nums.Add(num)
        Next

        If nums.Count = 0 Then
            Return 1
        End If
        nums.Sort()
        Dim index As Integer = 1
        For i As Integer = 0 To nums.Count - 1

            If nums(i) = index Then
                If nums.Count - 1 = i OrElse nums(i + 1) = index Then
                    Continue For
                Else
                    index += 1
                End If
            Else
                If i = 0 AndAlso nums(0) = 0 Then
                    Continue For
                End If
                Return index
            End If
        Next
        Return nums(nums.Count - 1) + 1
    End Function
#End Region

#Region "显示隐藏"


    ''' <summary>
    '''     隐藏
    ''' </summary>
    ''' <param name="elms"></param>
    Public Shared Sub HideElems(m_doc As Document, elms As List(Of Element))
        ' The ids are gathered and hidden in one call on the active view. HideElements changes the
        ' view, so a transaction must be open.
        Dim ids As ICollection(Of ElementId) = New List(Of ElementId)()
        For Each elem As Element In elms
            ids.Add(elem.Id)
        Next
        m_doc.ActiveView.HideElements(ids)
    End Sub

    ''' <summary>
    '''     显示
    ''' </summary>
    ''' <param name="elms"></param>
    Public Shared Sub ShowElems(m_doc As Document, elms As List(Of Element))
        ' This mirrors HideElems. Unhiding acts on the active view, so that view must be the one
        ' the elements were hidden in.
        Dim ids As ICollection(Of ElementId) = New List(Of ElementId)()
        For Each elem As Element In elms
            ids.Add(elem.Id)
        Next
        m_doc.ActiveView.UnhideElements(ids)
    End Sub

#End Region

    ''' <summary>
    ''' 获取族的集合
    ''' </summary>
    ''' <param name="names">需要获取的族的名称数组集合</param>
    ''' <returns></returns>
    Public Shared Function GetFloorPointElemCol(ByVal m_doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                            ByVal names As String()) As Microsoft.VisualBasic.Collection
        ' The result is a Collection keyed by type name. Each value is an inner Collection of
        ' ElemData records for point-placed instances on the active view's floor level, and every
        ' type name containing 默认 shares the single key "默认".
        Dim elemCol As New Microsoft.VisualBasic.Collection
        ' GetFloorLevel maps the active view's GenLevel to its floor level. When that gives
        ' Nothing, a message box reports it and an empty collection is returned.
        Dim floorLev As Level = GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If floorLev Is Nothing Then
            MsgBox("当前标高找不到")
            Return elemCol
        End If
        For Each name As String In names

            Dim elems As IList(Of Element) = GetRevitElementClass.GetElementByClassName(m_doc, name, floorLev)
            ' The loop variable casts every element returned for a class name to FamilyInstance,
            ' so that lookup must return family instances only.
            For Each elem As FamilyInstance In elems

                Dim elemName As String = elem.Name
                Dim itemData As New ElemData
                itemData.TypeId = elem.GetTypeId().IntegerValue
                itemData.Id = elem.Id.IntegerValue
                Dim lp As XYZ = RevitGeometryLib.GeometryGraphy.GetLocationPoint(elem)
                ' InsertObj holds the location point's XY as a PointDouble, which
                ' IsContainsElemCol later compares within a tolerance of 4. angle is the rotation
                ' converted from radians to degrees, so π/2 becomes 90.
                itemData.InsertObj = TransformGraphy.XYToPointDouble(lp)
                itemData.angle = ComponentFunctionLib.GeometryClass.GetElementRotateAngle(elem) * (180 / Math.PI)
                If elemName.Contains("默认") Then
                    elemName = "默认"
                End If
                ' VB Collection keys compare case-insensitively, so type names that differ only in
                ' case share one group.
                If elemCol.Contains(elemName) Then
                    Dim elemsCol As Microsoft.VisualBasic.Collection = CType(elemCol(elemName), Microsoft.VisualBasic.Collection)
                    elemsCol.Add(itemData)
                Else
                    Dim elemsCol As New Microsoft.VisualBasic.Collection
                    elemsCol.Add(itemData)
                    elemCol.Add(elemsCol, elemName)
                End If

            Next
        Next
        Return elemCol

    End Function

    ''' <summary>
    ''' 获取族的集合
    ''' </summary>
    ''' <param name="names">需要获取的族的名称数组集合</param>
    ''' <returns></returns>
    Public Shared Function GetFloorLineElemCol(ByVal m_doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                            ByVal names As String()) As Microsoft.VisualBasic.Collection
        ' The grouping is the same as in GetFloorPointElemCol. Here InsertObj is the GraphicsBlock
        ' built from each instance's location curve, and floorLev is passed straight to the
        ' element lookup.
        Dim elemCol As New Microsoft.VisualBasic.Collection

        Dim floorLev As Level = GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        For Each name As String In names

            Dim elems As IList(Of Element) = GetRevitElementClass.GetElementByClassName(m_doc, name, floorLev)
            ' Empty results are skipped, and so are results whose first element is not a
            ' FamilyInstance. Only that first element is tested; the loop below still casts every
            ' element to FamilyInstance.
            If elems.Count <= 0 OrElse Not TypeOf elems(0) Is FamilyInstance Then
                Continue For
            End If
            For Each elem As FamilyInstance In elems

                Dim elemName As String = elem.Name
                Dim itemData As New ElemData
                itemData.TypeId = elem.GetTypeId().IntegerValue
                itemData.Id = elem.Id.IntegerValue
                Dim lc As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem)

                Dim ptdou As GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByElem(lc)

                itemData.InsertObj = ptdou
                itemData.angle = ComponentFunctionLib.GeometryClass.GetElementRotateAngle(elem) * (180 / Math.PI)
                If elemName.Contains("默认") Then
                    elemName = "默认"
                End If
                If elemCol.Contains(elemName) Then
                    Dim elemsCol As Microsoft.VisualBasic.Collection = CType(elemCol(elemName), Microsoft.VisualBasic.Collection)
                    elemsCol.Add(itemData)
                Else
                    Dim elemsCol As New Microsoft.VisualBasic.Collection
                    elemsCol.Add(itemData)
                    elemCol.Add(elemsCol, elemName)
                End If

            Next
        Next
        Return elemCol

    End Function
    ''' <summary>
    ''' 判断插入点的集合里面是否已经有了这个图元
    ''' </summary>
    ''' <param name="elemCol">插入点集合</param>
    ''' <param name="type">判断的族类型</param>
    ''' <param name="insertObj">插入的图元或者点</param>
    ''' <returns></returns>
    Shared Function IsContainsElemCol(ByVal elemCol As Microsoft.VisualBasic.Collection, ByVal type As FamilySymbol,
                                      ByVal insertObj As Object, ByVal angle As Double) As Boolean
        ' The function checks whether an element with the same insertion is already in a
        ' collection built by GetFloorPointElemCol or GetFloorLineElemCol. An empty collection
        ' returns False at once.
        If elemCol.Count = 0 Then
            Return False
        End If
        Dim marktype As String = type.Name
        '如果默认的话，需要只判断位置，不需要判断类型

        If marktype.Contains("默认") Then
            ' Names containing 默认 are mapped to the same shared key the builders use, so every
            ' default type is compared as one group.
            marktype = "默认"
        End If

        ' When the type has no group, every group is searched, but only point insertions are
        ' compared there. A GraphicsBlock candidate can never match in this branch.
        If Not elemCol.Contains(marktype) Then
            '如果不包含这个类型，那么再遍历所有的类型
            For Each col As Microsoft.VisualBasic.Collection In elemCol
                For Each data As ElemData In col
                    '判断是否是同一个点
                    If TypeOf insertObj Is PointDouble AndAlso TypeOf data.InsertObj Is PointDouble Then

                        If IsSamePoint(CType(insertObj, PointDouble), CType(data.InsertObj, PointDouble)) Then
                            Return True
                        End If

                    End If
                Next
            Next
            Return False
        End If

        '如果包含的话，再判断是否在集合中有这个标记

        Dim elemscol As Microsoft.VisualBasic.Collection = CType(elemCol(marktype), Microsoft.VisualBasic.Collection)
        ' The group's first record decides which comparison applies, so each group is expected to
        ' hold only points or only graphics blocks.
        Dim firstdata As ElemData = CType(elemscol.Item(1), ElemData)
        '判断图元的插入信息，有两种方式，一种是通过插入点计算，有的是通过图，判断是否相同
        If TypeOf insertObj Is PointDouble AndAlso TypeOf firstdata.InsertObj Is PointDouble Then
            '插入点
            For Each data As ElemData In elemscol
                ' Points match through IsSamePoint, which allows up to 4 units of difference on X
                ' and on Y.
                If IsSamePoint(CType(insertObj, PointDouble), CType(data.InsertObj, PointDouble)) Then
                    Return True
                End If
            Next

        ElseIf TypeOf insertObj Is GraphicsBlock AndAlso TypeOf firstdata.InsertObj Is GraphicsBlock Then
            '插入的图形
            For Each data As ElemData In elemscol
                ' Graphics blocks match when LayerObjectClass.IsSameGraphy reports the stored
                ' block and the candidate as the same.
                If LayerObjectClass.IsSameGraphy(CType(data.InsertObj, GraphicsBlock), CType(insertObj, GraphicsBlock)) Then
                    Return True
                End If
            Next

        End If
        ' A mismatch of kinds, such as a point checked against a group of blocks, also falls
        ' through to False.
        Return False
    End Function

    ''' <summary>
    ''' The tolerance is a square, not a distance: each coordinate may differ by at most 4. So (0,0)
    ''' and (4,4) match although they are about 5.66 apart, while (0,0) and (4.1,0) do not.
    ''' </summary>
    Shared Function IsSamePoint(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Boolean
        If Math.Abs(pt1.X - pt2.X) <= 4 And Math.Abs(pt1.Y - pt2.Y) <= 4 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' This overload scans every group and every record without using the type's group key.
    ''' Polylines are compared through their first two points with ComponentMath.IsLineOnLine, and
    ''' arcs through IsSameArcObj. Other pairings never match.
    ''' </summary>
    Shared Function IsContainsElemCol(ByVal elemCol As Microsoft.VisualBasic.Collection, ByVal type As FamilySymbol, ByVal insertObj As Object) As Boolean
        For Each col As Microsoft.VisualBasic.Collection In elemCol
            For Each data As ElemData In col
                If TypeOf insertObj Is PolyLineBlock AndAlso TypeOf data.InsertObj Is PolyLineBlock Then

                    Dim newobj As PolyLineBlock = CType(data.InsertObj, PolyLineBlock)
                    Dim oldobj As PolyLineBlock = CType(insertObj, PolyLineBlock)
                    ' newobj is the stored record and oldobj the candidate. Only ps(0) and ps(1)
                    ' of each take part, so later polyline vertices are ignored.
                    If ComponentMath.IsLineOnLine(newobj.ps(0), newobj.ps(1), oldobj.ps(0), oldobj.ps(1)) Then
                        Return True
                    End If

                ElseIf TypeOf insertObj Is ArcBlock AndAlso TypeOf data.InsertObj Is ArcBlock Then
                    Dim newArc As ArcBlock = CType(data.InsertObj, ArcBlock)
                    Dim oldArc As ArcBlock = CType(insertObj, ArcBlock)
                    If IsSameArcObj(newArc, oldArc) Then
                        Return True
                    End If
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Each arc's centre and radius are derived from its bounding rectangle DblMbr.
    ''' ComponentMath.IsArcOnArc then compares the centres, radii and start and end angles of the
    ''' two arcs.
    ''' </summary>
    Public Shared Function IsSameArcObj(obj1 As ArcBlock, obj2 As ArcBlock) As Boolean

        Dim newArc As ArcBlock = obj1
        Dim oldArc As ArcBlock = obj2

        Dim midPt As PointDouble = ComponentMath.GetOriginPtByMbr(newArc.DblMbr)
        Dim Radus As Double = ComponentMath.GetRadiusByMbr(newArc.DblMbr)
        Dim startAng As Double = newArc.StartAng
        Dim endAng As Double = newArc.EndAng

        Dim midPt2 As PointDouble = ComponentMath.GetOriginPtByMbr(oldArc.DblMbr)
        Dim Radus2 As Double = ComponentMath.GetRadiusByMbr(oldArc.DblMbr)
        Dim startAng2 As Double = oldArc.StartAng
        Dim endAng2 As Double = oldArc.EndAng

        If ComponentMath.IsArcOnArc(midPt, Radus, startAng, endAng, midPt2, Radus2, startAng2, endAng2) Then
            Return True
        End If


        Return False
    End Function
#Region "10月19日修改"

    ''' <summary>
    '''     得到所有地面
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <returns>返回所有地面集合</returns>
    Public Shared Function GetFloorLeves(ByVal m_doc As Document) As List(Of Level)
        ' The whole job is delegated to RevitFloorClass.GetFloorLevels.
        Return RevitFloorClass.GetFloorLevels(m_doc)
    End Function

    ''' <summary>
    '''     获取地面
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="level"></param>
    ''' <returns>返回该标高上的地面</returns>
    Public Shared Function GetFloorLevel(ByVal m_doc As Document, level As Level) As Level
        ' A null level, such as the GenLevel of a view without a level, returns Nothing without
        ' calling RevitFloorClass.
        If level Is Nothing Then
            Return Nothing
        End If
        Return RevitFloorClass.GetFloorLevel(m_doc, level)
    End Function

    ''' <summary>
    ''' 获得上一楼层标高
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="level"></param>
    ''' <returns></returns>
    Public Shared Function GetLastFloorLevel(ByVal m_doc As Document, level As Level) As Level
        ' The whole job is delegated to RevitFloorClass.GetLastFloorLevel.
        Return RevitFloorClass.GetLastFloorLevel(m_doc, level)
    End Function

    ''' <summary>
    ''' 获得下一楼层标高
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="level"></param>
    ''' <returns></returns>
    Public Shared Function GetNextFloorLevel(ByVal m_doc As Document, level As Level) As Level
        ' The whole job is delegated to RevitFloorClass.GetNextFloorLevel.
        Return RevitFloorClass.GetNextFloorLevel(m_doc, level)
    End Function
#End Region

#Region "10月19日定"

    ''' <summary>
    '''     设置视图剖切线
    ''' </summary>
    ''' <param name="style"></param>
    ''' <param name="Offset"></param>
    ''' <param name="TopClip"></param>
    Public Shared Sub SetViewPlan(style As Integer, Offset As Double, Optional TopClip As Double = 0)
        ' This acts on m_doc.ActiveView, which must be a plan view, since its range is read
        ' through ViewPlan. Parameters and the range are changed, so a transaction must be open.
        Dim curView As View = m_doc.ActiveView
        ' Detail level and discipline are written only when the view does not report them as
        ' read-only. style is written as the raw integer of the detail level.
        If Not curView.Parameter(BuiltInParameter.VIEW_DETAIL_LEVEL).IsReadOnly Then
            curView.Parameter(BuiltInParameter.VIEW_DETAIL_LEVEL).Set(style)
        End If

        If Not curView.Parameter(BuiltInParameter.VIEW_DISCIPLINE).IsReadOnly Then
            curView.Parameter(BuiltInParameter.VIEW_DISCIPLINE).Set(3)
        End If
        Dim planView As ViewPlan = TryCast(curView, ViewPlan)
        '设置剖切面
        Dim rang As PlanViewRange = planView.GetViewRange()
        ' A TopClip of 0 means "use Offset", so for example Offset 4 with TopClip 0 puts both the
        ' top clip and the cut plane at 4. A top clip offset of exactly 0 cannot be requested
        ' through this argument.
        If TopClip <> 0 Then
            rang.SetOffset(PlanViewPlane.TopClipPlane, TopClip)
        Else
            rang.SetOffset(PlanViewPlane.TopClipPlane, Offset)
        End If
        rang.SetOffset(PlanViewPlane.CutPlane, Offset)
        ' Bottom and view depth are both put at offset 0, which is their own level's elevation.
        ' Offset must therefore not be negative, or the cut plane would sit below the bottom
        ' plane.
        rang.SetOffset(PlanViewPlane.BottomClipPlane, 0)
        rang.SetOffset(PlanViewPlane.ViewDepthPlane, 0)
        ' The range takes effect only when it is written back, and Revit accepts it only if the
        ' planes stay in top, cut, bottom, depth order.
        planView.SetViewRange(rang)
    End Sub

    ''' <summary>
    '''     设置视图开始前剖面和结束后剖面
    ''' </summary>
    ''' <param name="style"></param>
    ''' <param name="TopClip"></param>
    ''' <param name="Offset"></param>
    ''' <param name="Depth"></param>
    Public Shared Sub SetViewPlanAndDepthPlane(style As Integer, TopClip As Double, Offset As Double, Optional Depth As Double = 0)
        Dim curView As View = m_doc.ActiveView
        If Not curView.Parameter(BuiltInParameter.VIEW_DETAIL_LEVEL).IsReadOnly Then
            curView.Parameter(BuiltInParameter.VIEW_DETAIL_LEVEL).Set(style)
        End If

        If Not curView.Parameter(BuiltInParameter.VIEW_DISCIPLINE).IsReadOnly Then
            curView.Parameter(BuiltInParameter.VIEW_DISCIPLINE).Set(3)
        End If
        Dim planView As ViewPlan = TryCast(curView, ViewPlan)
        '设置剖切面
        Dim rang As PlanViewRange = planView.GetViewRange()
        ' If TopClip lies below Depth, the method returns before SetViewRange is called, so the
        ' range is left unchanged. Detail level and discipline have already been written by then.
        rang.SetOffset(PlanViewPlane.TopClipPlane, TopClip)
        If TopClip < Depth Then
            Return
        End If
        ' The cut plane is capped at the top clip. For example, Offset 5 with TopClip 4 puts the
        ' cut plane at 4.
        If Offset > TopClip Then
            rang.SetOffset(PlanViewPlane.CutPlane, TopClip)
        Else
            rang.SetOffset(PlanViewPlane.CutPlane, Offset)
        End If
        ' A negative Depth lowers both bottom and view depth to it; for example, −1 puts both one
        ' foot below their levels. A zero or positive Depth leaves both at offset 0.
        If Depth < 0 Then
            rang.SetOffset(PlanViewPlane.ViewDepthPlane, Depth)
            rang.SetOffset(PlanViewPlane.BottomClipPlane, Depth)
        Else
            rang.SetOffset(PlanViewPlane.BottomClipPlane, 0)
            rang.SetOffset(PlanViewPlane.ViewDepthPlane, 0)
        End If
        planView.SetViewRange(rang)
    End Sub

    ''' <summary>
    '''     获取范围内的梁
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="column"></param>
    ''' <param name="elementList"></param>
    ''' <param name="Range"></param>
    Public Shared Function GetBeamsOrWall(ByVal m_doc As Document, ByVal column As Element, ByVal elementList As List(Of Element),
                                          ByVal V3D As View3D, Optional ByVal Range As Double = 0.164042,
                                          Optional ByVal type As String = "") As List(Of IList(Of Element))
        ' The result holds at most one inner list: the nearby walls, the nearby beams, or both
        ' together, depending on type. Any other type value returns an empty outer list.
        Dim result As New List(Of IList(Of Element))
        ' These arrays hold the 构件类型 values that count as beams and as walls.
        Dim girder As String() = {"框架梁", "独立梁", "次梁", "连梁", "基础梁"}
        Dim wallTypes As String() = {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙", "间壁墙", "栏板"}
        Dim WallAndBeam As String() = {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙", "间壁墙", "栏板", "框架梁", "独立梁", "次梁", "连梁", "基础梁"}

        ' The column's box in V3D grows by Range in X and Y only, so the height stays the column's
        ' own. The default 0.164042 feet is 50/304.8, i.e. 50 mm.
        Dim bounding As BoundingBoxXYZ = column.BoundingBox(V3D)
        Dim ran As New XYZ(Range, Range, Range)
        bounding.Min = New XYZ(bounding.Min.X - ran.X, bounding.Min.Y - ran.Y, bounding.Min.Z)
        bounding.Max = New XYZ(bounding.Max.X + ran.X, bounding.Max.Y + ran.Y, bounding.Max.Z)
        Dim inter As New BoundingBoxIntersectsFilter(New Outline(bounding.Min, bounding.Max))

        ' An element passes when its box either intersects or lies inside the grown outline.
        Dim bin As New BoundingBoxIsInsideFilter(New Outline(bounding.Min, bounding.Max))
        Dim orfilter As New LogicalOrFilter(inter, bin)

        Dim selfIds As New List(Of ElementId)
        selfIds.Add(column.Id)

        ' The collector is built on these ids, so only elements of elementList can ever be
        ' returned, minus the column itself.
        Dim exclist As New List(Of ElementId)
        For Each elem As Element In elementList
            exclist.Add(elem.Id)
        Next
        If type = "Wall" Then
            Dim walllist As IList(Of Element) = New FilteredElementCollector(m_doc, exclist).WherePasses(orfilter).Excluding(selfIds).ToElements()
            Dim lastwall As New List(Of Element)
            For Each ele As Element In walllist
                Dim cptparastr As String = RevitDBOClass.GetProperValue(ele, m_doc, "构件类型")
                ' Walls must also share the column's LevelId, compared as strings. The Beam and
                ' WallAndBeam branches apply no level test.
                If wallTypes.Contains(cptparastr) AndAlso ele.LevelId.ToString = column.LevelId.ToString Then
                    lastwall.Add(ele)
                End If
            Next
            result.Add(lastwall)
            Return result
        ElseIf type = "Beam" Then
            Dim beamlist As IList(Of Element) = New FilteredElementCollector(m_doc, exclist).WherePasses(orfilter).Excluding(selfIds).ToElements()
            Dim lastBeams As New List(Of Element)
            For Each ele As Element In beamlist
                Dim cptparastr As String = RevitDBOClass.GetProperValue(ele, m_doc, "构件类型")
                If girder.Contains(cptparastr) Then
                    lastBeams.Add(ele)
                End If
            Next
            result.Add(lastBeams)
            Return result
        ElseIf type = "WallAndBeam" Then
            Dim walllist As IList(Of Element) = New FilteredElementCollector(m_doc, exclist).WherePasses(orfilter).Excluding(selfIds).ToElements()
            Dim lastwall As New List(Of Element)
            For Each ele As Element In walllist
                Dim cptparastr As String = RevitDBOClass.GetProperValue(ele, m_doc, "构件类型")
                ' In WallAndBeam mode walls and beams go into one inner list together.
                If wallTypes.Contains(cptparastr) OrElse girder.Contains(cptparastr) Then
                    lastwall.Add(ele)
                End If
            Next
            result.Add(lastwall)
            Return result

        End If
        Return result
    End Function

    ''' <summary>
    '''     梁或墙相贯到柱
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="ListBeams"></param>
    ''' <param name="column"></param>
    ''' <param name="range"></param>
    ''' <remarks></remarks>
    Public Shared Sub BeamOrWallToColumn(m_doc As Document, ListBeams As List(Of IList(Of Element)), column As Element, range As Double)
        ' The method makes straight beams or walls that stop short of each other near a column
        ' meet at a point over the column. For each pair in an inner list, it finds where their
        ' flattened and extended axes meet, checks that the point lies over the column's bottom
        ' face, and rebuilds each axis that does not yet reach the point. Location curves change,
        ' so a transaction must be open.
        Dim nLevel As Level = RevitFloorClass.GetNextFloorLevel(m_doc, CType(m_doc.GetElement(column.LevelId), Level))
        Dim NlevelId As Integer = -1
        If nLevel IsNot Nothing Then
            NlevelId = nLevel.Id.IntegerValue
        End If
        If ListBeams Is Nothing Then
            Return
        End If
        For i As Integer = 0 To ListBeams.Count - 1
            Dim eles As IList(Of Element) = ListBeams(i)
            For j As Integer = 0 To eles.Count - 1
                Dim ele As Element = eles(j)
                Dim ellevid As ElementId = Nothing
                If TypeOf ele Is Wall Then
                    ellevid = ele.LevelId
                Else
                    ellevid = ele.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId
                End If
                '取得第一个梁轴线
                Dim baseBeamline As Curve = (CType(ele.Location, LocationCurve)).Curve
                ' Each element must have a LocationCurve. A base axis shorter than 0.000656 feet
                ' (0.2 mm), or one that is not a straight Line, is skipped.
                If baseBeamline.Length < 0.0006561679790026247 Then
                    Continue For
                End If
                If TypeOf baseBeamline IsNot Line Then
                    Continue For
                End If
                ' Each pair is visited once: base j is tried against every later element k. The
                ' Exit For at the end stops the search for base j after its first pair that passed
                ' the column check.
                For k As Integer = (j + 1) To eles.Count - 1
                    Dim comElem As Element = eles(k)
                    Dim comeleLevid As ElementId = Nothing
                    If TypeOf comElem Is Wall Then
                        comeleLevid = comElem.LevelId
                    Else
                        comeleLevid = comElem.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId
                    End If
                    '取得第二个梁
                    Dim comBeamline As Curve = (CType(comElem.Location, LocationCurve)).Curve
                    ' A pair is skipped when either end of the base axis is already within 0.003
                    ' feet of the other axis, which means the two already meet.
                    If comBeamline.Distance(baseBeamline.GetEndPoint(0)) < 0.003 OrElse
                        comBeamline.Distance(baseBeamline.GetEndPoint(1)) < 0.003 Then
                        Continue For
                    End If
                    '两轴线只能是直线
                    If TypeOf comBeamline IsNot Line OrElse TypeOf baseBeamline IsNot Line Then
                        Continue For
                    End If
                    '两轴线已经相交的不做处理
                    Dim interresult As IntersectionResultArray = Nothing
                    ' Axes that already intersect in 3D are left as they are.
                    GeometryCalculation.GetCurveIntersection(baseBeamline, comBeamline, interresult)
                    If interresult IsNot Nothing AndAlso interresult.Size > 0 Then
                        Continue For
                    End If
                    ' Both axes are projected onto the horizontal plane through the origin, so
                    ' everything from here on works in plan at Z = 0.
                    Dim pl As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, 0))
                    '获取两个墙投影在标高面上的线
                    Dim curcurve As Curve = RevitGeometryClass.CurveToPlane(baseBeamline, pl)
                    Dim barcurcurve As Curve = RevitGeometryClass.CurveToPlane(comBeamline, pl)
                    If curcurve Is Nothing OrElse barcurcurve Is Nothing Then
                        Continue For
                    End If
                    '延长线段
                    Dim newwallcur As Curve = GeometryOperation.ExtendCurve(curcurve, range + 6.5, 2, -9999)
                    ' Both projected axes are extended by range + 6.5 feet so that ends lying well
                    ' apart can still be brought to a crossing.
                    Dim newbarcur As Curve = GeometryOperation.ExtendCurve(barcurcurve, range + 6.5, 2, -9999)

                    ' The comparison result decides the collinear case when the extended lines
                    ' return no crossing point.
                    Dim tm As SetComparisonResult = GeometryCalculation.GetCurveIntersection(newwallcur, newbarcur, interresult)
                    Dim pt As XYZ = Nothing
                    If interresult Is Nothing Then
                        ' Equal means overlapping collinear axes. The meeting point is then the
                        ' midpoint of the endpoint of each axis that lies nearer to the column's
                        ' location point.
                        If tm = SetComparisonResult.Equal Then
                            Dim basepoint As XYZ = GeometryGraphy.GetLocationPoint(column)
                            basepoint = New XYZ(basepoint.X, basepoint.Y, 0)
                            Dim baseLinevec As XYZ = newwallcur.GetEndPoint(1) - newwallcur.GetEndPoint(0)
                            Dim baseBarVec As XYZ = newbarcur.GetEndPoint(1) - newbarcur.GetEndPoint(0)
                            Dim basepointvec As XYZ = newwallcur.GetEndPoint(1) - basepoint
                            Dim CurbasepointVec As XYZ = newbarcur.GetEndPoint(1) - basepoint
                            Dim baseCur As XYZ = XYZ.Zero
                            Dim curcur As XYZ = XYZ.Zero
                            baseCur = curcurve.GetEndPoint(0)
                            curcur = barcurcurve.GetEndPoint(0)
                            ' If CreateLine gives Nothing for any of the four end-to-end pairs of
                            ' the two projected axes, this pair is skipped.
                            If RevitLibIxreVik.CreateDetailElement.CreateLine(barcurcurve.GetEndPoint(0), curcurve.GetEndPoint(0)) Is Nothing OrElse
                                RevitLibIxreVik.CreateDetailElement.CreateLine(barcurcurve.GetEndPoint(0), curcurve.GetEndPoint(1)) Is Nothing OrElse
                                RevitLibIxreVik.CreateDetailElement.CreateLine(barcurcurve.GetEndPoint(1), curcurve.GetEndPoint(0)) Is Nothing OrElse
                                RevitLibIxreVik.CreateDetailElement.CreateLine(barcurcurve.GetEndPoint(1), curcurve.GetEndPoint(1)) Is Nothing Then
                                Continue For
                            End If
                            ' l1 to l4 are distances from each projected endpoint to the column
                            ' point. A distance whose CreateLine gave Nothing stays 0, which makes
                            ' that endpoint count as the nearer one.
                            Dim l1 As Double = 0, l2 As Double = 0, l3 As Double = 0, l4 As Double = 0
                            If RevitLibIxreVik.CreateDetailElement.CreateLine(curcurve.GetEndPoint(0), basepoint) IsNot Nothing Then
                                l1 = RevitLibIxreVik.CreateDetailElement.CreateLine(curcurve.GetEndPoint(0), basepoint).Length
                            End If
                            If RevitLibIxreVik.CreateDetailElement.CreateLine(curcurve.GetEndPoint(1), basepoint) IsNot Nothing Then
                                l2 = RevitLibIxreVik.CreateDetailElement.CreateLine(curcurve.GetEndPoint(1), basepoint).Length
                            End If
                            If RevitLibIxreVik.CreateDetailElement.CreateLine(barcurcurve.GetEndPoint(0), basepoint) IsNot Nothing Then
                                l3 = RevitLibIxreVik.CreateDetailElement.CreateLine(barcurcurve.GetEndPoint(0), basepoint).Length
                            End If
                            If RevitLibIxreVik.CreateDetailElement.CreateLine(barcurcurve.GetEndPoint(1), basepoint) IsNot Nothing Then
                                l4 = RevitLibIxreVik.CreateDetailElement.CreateLine(barcurcurve.GetEndPoint(1), basepoint).Length
                            End If
                            '取靠近柱的端点
                            If l1 > l2 Then
                                baseCur = curcurve.GetEndPoint(1)
                            End If
                            If l3 > l4 Then
                                curcur = barcurcurve.GetEndPoint(1)
                            End If
                            ' Example: a base axis from (0,0) to (10,0), another from (12,0) to
                            ' (20,0), and a column at (11,0). The nearer ends are (10,0) and
                            ' (12,0), so pt is (11,0).
                            pt = (baseCur + curcur) / 2

                        ElseIf tm = SetComparisonResult.Disjoint Then
                            ' Disjoint, or any other comparison result, gives no meeting point,
                            ' and the pair is skipped.
                            Continue For
                        Else
                            Continue For
                        End If
                    Else
                        ' For crossing lines, the first intersection of the extended axes is the
                        ' meeting point.
                        pt = interresult(0).XYZPoint
                    End If
                    '获取到交叉点
                    If pt Is Nothing Then
                        Continue For
                    End If
                    ' The column's first bottom planar face is the target. A pair is skipped when
                    ' the column has no bottom face.
                    Dim Facelist As List(Of PlanarFace) = GeometryGraphy.GetBottomFaceFromInstance(m_doc, m_doc.Application, column)
                    If Facelist.Count = 0 Then
                        Continue For
                    End If
                    Dim xface As PlanarFace = Facelist(0)
                    ' A vertical line running 10 feet below to 10 feet above the face's origin
                    ' height through pt tests whether pt lies over the column in plan. A disjoint
                    ' result skips the pair.
                    Dim xline As Line = RevitLibIxreVik.CreateDetailElement.CreateLine(New XYZ(pt.X, pt.Y, xface.Origin.Z - 10), New XYZ(pt.X, pt.Y, xface.Origin.Z + 10))
                    If xface.Intersect(xline) = SetComparisonResult.Disjoint Then
                        Continue For
                    End If
                    '梁延伸失败，墙执行偏移,梁只允许延伸，不允许偏移
                    Dim bwextend As Boolean = False
                    Dim bwoffset As Boolean = False
                    ' These flags record whether pt already lies on each unextended projected
                    ' axis. Only an axis that does not yet reach pt is rebuilt.
                    bwextend = ComponentFunctionLib.GeometryMath.PtOnCurve_2D(pt, curcurve)
                    bwoffset = ComponentFunctionLib.GeometryMath.PtOnCurve_2D(pt, barcurcurve)

                    ' pt is mapped onto each original 3D axis by ChangePtOnCurve, and GetNewCurve
                    ' then builds that element's new location curve from it.
                    Dim basenewpt As XYZ = ComponentFunctionLib.GeometryMath.ChangePtOnCurve(pt, baseBeamline)
                    Dim sencondnewpt As XYZ = ComponentFunctionLib.GeometryMath.ChangePtOnCurve(pt, comBeamline)

                    Dim basecuoff As Curve = RevitGeometryClass.GetNewCurve(basenewpt, baseBeamline)
                    Dim barcuroff As Curve = RevitGeometryClass.GetNewCurve(sencondnewpt, comBeamline)

                    If Not bwextend AndAlso basecuoff IsNot Nothing Then
                        CType(ele.Location, LocationCurve).Curve = basecuoff
                    End If
                    If Not bwoffset AndAlso barcuroff IsNot Nothing Then
                        ' The second element changes only when its new curve is longer than its
                        ' current one by more than 0.00263 feet, so it can grow but never shrink.
                        ' The base element's new curve has no length condition.
                        If barcuroff.Length > (CType(comElem.Location, LocationCurve)).Curve.Length + 0.00263 Then
                            CType(comElem.Location, LocationCurve).Curve = barcuroff
                        End If
                    End If
                    ' This is reached after the first pair that passed the column check, whether
                    ' or not a curve was changed, so each base element is paired with at most one
                    ' partner.
                    Exit For
                Next
            Next
        Next
    End Sub

    ''' <summary>
    '''     设置图元和材质颜色
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="Color"></param>
    Public Shared Sub SetElemColor(elem As Element, Color As Autodesk.Revit.DB.Color)
        ' elem's projection and cut fill in the active view are overridden with a solid pattern
        ' and the given colour, inside a transaction the method opens itself. It must be called
        ' while no other transaction is open on m_doc.
        If elem Is Nothing Then
            Return
        End If
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_doc)
        collector.OfClass(GetType(FillPatternElement))
        ' pattern is the first fill pattern element whose pattern is a solid fill, and it supplies
        ' the projection fill. First throws if the document has no such pattern.
        Dim pattern As FillPatternElement = TryCast(collector.First(Function(f As Element) (TryCast(f, FillPatternElement)).GetFillPattern().IsSolidFill), FillPatternElement)
        Dim ogs As New OverrideGraphicSettings()
        Dim eId As New ElementId(-1)
        ' eId is the first fill pattern whose name contains 实体填充, and it is used for the cut fill.
        ' It stays the invalid id −1 when no name matches.
        Dim patternList As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FillPatternElement)).ToElements().ToList()
        For i As Integer = 0 To patternList.Count - 1
            If patternList(i).Name.Contains("实体填充") Then
                eId = patternList(i).Id
                Exit For
            End If
        Next

        Dim trans As New Transaction(m_doc, "修改图元颜色")
        Try

            trans.Start()
            ' The element's current overrides are read first, so its other overridden settings are
            ' kept.
            ogs = m_doc.ActiveView.GetElementOverrides(elem.Id)
            RevitVersionClass.SetProjectionFillPatternId(ogs, pattern.Id)
            RevitVersionClass.SetProjectionFillColor(ogs, Color)
            RevitVersionClass.SetCutFillPatternId(ogs, eId)
            RevitVersionClass.SetCutFillColor(ogs, Color)
            m_doc.ActiveView.SetElementOverrides(elem.Id, ogs)
        Catch ex As Exception

        Finally
            ' Errors inside the block are swallowed and Commit still runs in Finally, so whatever
            ' overrides were set before an error are kept.
            trans.Commit()
        End Try
    End Sub
    ''' <summary>
    ''' The overrides are the same as SetElemColor's, but no transaction is opened, so callers must
    ''' already hold one. Exceptions propagate to the caller.
    ''' </summary>
    Public Shared Sub SetElemColorNoneTransaction(elem As Element, Color As Autodesk.Revit.DB.Color)
        If elem Is Nothing Then
            Return
        End If
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_doc)
        collector.OfClass(GetType(FillPatternElement))
        Dim pattern As FillPatternElement = TryCast(collector.First(Function(f As Element) (TryCast(f, FillPatternElement)).GetFillPattern().IsSolidFill), FillPatternElement)
        Dim eId As New ElementId(-1)
        Dim patternList As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FillPatternElement)).ToElements().ToList()
        Dim ogs As OverrideGraphicSettings
        For i As Integer = 0 To patternList.Count - 1
            If patternList(i).Name.Contains("实体填充") Then
                eId = patternList(i).Id
                Exit For
            End If
        Next
        ogs = New OverrideGraphicSettings()
        ogs = m_doc.ActiveView.GetElementOverrides(elem.Id)
        RevitVersionClass.SetProjectionFillPatternId(ogs, pattern.Id)
        RevitVersionClass.SetProjectionFillColor(ogs, Color)
        RevitVersionClass.SetCutFillPatternId(ogs, eId)
        RevitVersionClass.SetCutFillColor(ogs, Color)
        m_doc.ActiveView.SetElementOverrides(elem.Id, ogs)
    End Sub
    ''' <summary>
    ''' 设置三维视图中图元的颜色
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="Color"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetThreeViewColorNonTransaction(elem As Element, Color As Autodesk.Revit.DB.Color)
        ' The same solid-fill colour overrides are applied to every 3D view named {三维} or 三维,
        ' without opening a transaction. Fill patterns come from m_doc and views from
        ' FuncIxreVik.PubModule.doc, so both must be the same document for the ids to apply.
        If elem Is Nothing Then
            Return
        End If
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_doc)
        collector.OfClass(GetType(FillPatternElement))
        Dim pattern As FillPatternElement = TryCast(collector.First(Function(f As Element) (TryCast(f, FillPatternElement)).GetFillPattern().IsSolidFill), FillPatternElement)
        Dim eId As New ElementId(-1)
        Dim patternList As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FillPatternElement)).ToElements().ToList()
        For i As Integer = 0 To patternList.Count - 1
            If patternList(i).Name.Contains("实体填充") Then
                eId = patternList(i).Id
                Exit For
            End If
        Next
        '获取三维
        Dim v3d As View = Nothing
        Dim newcollector As IList(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(View)).ToElements()
        For Each ele As Element In newcollector
            Dim newview As View = TryCast(ele, View)
            ' An exception raised for one view is swallowed, and the loop goes on to the next
            ' view.
            If newview IsNot Nothing AndAlso newview.ViewType = ViewType.ThreeD AndAlso (newview.Name = "{三维}" OrElse newview.Name = "三维") Then
                Try
                    v3d = newview

                    Dim ogs As New OverrideGraphicSettings()
                    ogs = v3d.GetElementOverrides(elem.Id)
                    RevitVersionClass.SetProjectionFillPatternId(ogs, pattern.Id)
                    RevitVersionClass.SetProjectionFillColor(ogs, Color)
                    RevitVersionClass.SetCutFillPatternId(ogs, eId)
                    RevitVersionClass.SetCutFillColor(ogs, Color)
                    v3d.SetElementOverrides(elem.Id, ogs)
                Catch ex As Exception

                End Try
            End If
        Next

    End Sub

    ''' <summary>
    '''     根据类别修改材质颜色
    ''' </summary>
    ''' <param name="ClassName"></param>
    ''' <param name="elem"></param>
    ''' <param name="Color"></param>
    Public Shared Sub SetMaterialColor(ClassName As String, elem As Element, Color As Autodesk.Revit.DB.Color)

        ' A material named "CX" plus ClassName is found or created, its colour is set, and it is
        ' assigned to elem's material parameter, all inside one transaction the method opens
        ' itself.
        Dim fillElements As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(Material)).ToElements()

        Dim tranp As New Transaction(m_doc, "修改材质颜色")
        Try

            tranp.Start()
            Dim mat As Material = Nothing
            For Each ele As Element In fillElements
                ' If several materials carry that exact name, the last one in the collector is
                ' used.
                If ele.Name = "CX" & ClassName Then
                    mat = CType(ele, Material)
                End If
            Next
            If mat Is Nothing Then
                ' A new material is created only when no material has that exact name.
                Dim id As ElementId = Material.Create(m_doc, "CX" & ClassName)
                mat = CType(m_doc.GetElement(id), Material)
            End If


            ' The colour is set on the material itself, so every element using this material shows
            ' the new colour, not only elem.
            mat.Color = New Autodesk.Revit.DB.Color(Color.Red, Color.Green, Color.Blue)

            ' The branch is chosen by the runtime class name. For a type whose own material
            ' parameter is missing or holds −1, the material is set on every instance of that
            ' type, provided the first instance has the parameter; otherwise the type's parameter
            ' is set. Other classes only get the material colour.
            Select Case elem.[GetType]().Name
                Case "FamilySymbol"
                    If elem.Parameter(BuiltInParameter.MATERIAL_ID_PARAM) Is Nothing OrElse elem.Parameter(BuiltInParameter.MATERIAL_ID_PARAM).AsElementId.IntegerValue = -1 Then
                        Dim lisElem As IList(Of Element) = GetRevitElementClass.GetElementByTypeId(m_doc, elem.Id)
                        If lisElem.Count > 0 AndAlso Not lisElem(0).Parameter(BuiltInParameter.MATERIAL_ID_PARAM) Is Nothing Then
                            For Each itemElem As Element In lisElem
                                itemElem.Parameter(BuiltInParameter.MATERIAL_ID_PARAM).Set(mat.Id)
                            Next
                        End If
                    Else
                        elem.Parameter(BuiltInParameter.MATERIAL_ID_PARAM).Set(mat.Id)
                    End If
                Case "FamilyInstance"
                    ' An instance must have a material parameter. Errors are swallowed, and the
                    ' transaction still commits in Finally, so the material and its colour are
                    ' kept.
                    elem.Parameter(BuiltInParameter.MATERIAL_ID_PARAM).Set(mat.Id)
            End Select

        Catch ex As Exception

        Finally
            tranp.Commit()
        End Try
    End Sub

    ''' <summary>
    '''     获取项目文档的所有族,不包含系统族、内建族，包含标准族
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetPojectFamily() As List(Of String)
        ' The name of every Family element in m_doc is returned, and the list is empty when there
        ' are none.
        Dim collector As New FilteredElementCollector(m_doc)
        collector.OfClass(GetType(Family))


        Dim ilist As IList(Of Element) = collector.ToElements()
        Dim listdata As New List(Of String)
        If ilist Is Nothing OrElse ilist.Count = 0 Then
            Return listdata
        End If
        For Each ele As Element In ilist
            Dim fam As Family = CType(ele, Family)

            listdata.Add(fam.Name)

        Next

        Return listdata
    End Function

    ''' <summary>
    '''     获取项目文档的所有族的族类型，不包含系统族、内建族，包含标准族
    '''     如果族的类型未加载，不获取
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetPojectFamilySymbol() As Dictionary(Of String, FamilySymbol)
        ' Each family name maps to one of its symbols, normally the first the collector yields.
        ' For 天方地圆 - 角度 - 法兰 only the type 镀锌钢板-30 度 is accepted, and for 矩形变径管 - 角度 - 法兰 only 30
        ' 度, so those two families are missing from the map when that type is absent.
        Dim collector As New FilteredElementCollector(m_doc)
        collector.OfClass(GetType(FamilySymbol))


        Dim ilist As IList(Of Element) = collector.ToElements()
        Dim dicdata As New Dictionary(Of String, FamilySymbol)
        If ilist Is Nothing OrElse ilist.Count = 0 Then
            Return dicdata
        End If
        For Each ele As Element In ilist
            Dim symbol As FamilySymbol = CType(ele, FamilySymbol)

            ' Once a family name is in the map, later symbols of that family are ignored.
            If Not dicdata.ContainsKey(symbol.FamilyName) Then
                If symbol.FamilyName = "天方地圆 - 角度 - 法兰" Then
                    If symbol.Name = "镀锌钢板-30 度" Then
                        dicdata.Add(symbol.FamilyName, symbol)
                    End If
                ElseIf symbol.FamilyName = "矩形变径管 - 角度 - 法兰" Then
                    If symbol.Name = "30 度" Then
                        dicdata.Add(symbol.FamilyName, symbol)
                    End If
                Else
                    dicdata.Add(symbol.FamilyName, symbol)
                End If

            End If


        Next

        Return dicdata
    End Function

    ''' <summary>
    '''     按照层次目录获取列表的RFA文件
    ''' </summary>
    ''' <param name="SysAPIObj">系统接口</param>
    ''' <param name="Parentid"></param>
    ''' <returns></returns>
    Public Shared Sub LoadInfo(SysAPIObj As FENLALIO.UcSysAPI, Parentid As String, ByRef FamilyCol As Microsoft.VisualBasic.Collection)
        '--获取系统接口
        Dim filePage As FENLALIO.Model.FilePage = SysAPIObj.GetFileDirectoryList("", Parentid, 1, 20)
        ' A Nothing page ends the method with FamilyCol unchanged. Otherwise only the entries of
        ' this single returned page are examined.
        If filePage Is Nothing Then
            Return
        End If
        '列出指定路径的文件
        For idx As Integer = 0 To filePage.FileList.Count - 1
            Dim filedata As FENLALIO.Model.FileAndDirectoryInfo = filePage.FileList(idx)
            ' Only entries of type File with the exact extension .rfa are added, keyed by file
            ' name with ".rfa" removed; for example, 梁.rfa gets the key 梁. Collection.Add throws
            ' on a key already present, and keys compare case-insensitively.
            If filedata.FileType = "File" Then
                If filedata.FileExtension = ".rfa" Then
                    FamilyCol.Add(filedata, filedata.FileName.Replace(".rfa", ""))
                End If

            End If
        Next
    End Sub

    ''' <summary>
    '''     加载族
    ''' </summary>
    ''' <param name="familyNameLsit">名称集合</param>
    Public Shared Function LoadFamily(familyNameLsit As List(Of String), loadFamilys As String(), FileName As String) As Family
        ' For each requested name missing from familyNameLsit, GetFamily tries a load. The method
        ' returns the result of the last such attempt, which is Nothing if that attempt failed or
        ' if every name was already present.
        Dim ptFamily As Family = Nothing
        '如果加载的族指定名称不存在，则加载
        For Each loadFamilyName As String In loadFamilys
            If Not familyNameLsit.Contains(loadFamilyName) Then
                ptFamily = GetFamily(FileName, loadFamilyName)
            End If
        Next
        Return ptFamily
    End Function

    ''' <summary>
    '''     获取制定族的类型集合
    ''' </summary>
    ''' <param name="familyName">族名称</param>
    ''' <returns>返回获取到的类型集合</returns>
    Public Shared Function GetElemType(familyName As String) As Dictionary(Of String, Element)
        ' The method throws when no family of that name is found. Otherwise each type name maps to
        ' its FamilySymbol; Dictionary.Add throws on a repeated name, and the loop casts every
        ' returned element to FamilySymbol.
        Dim ptfamily As Family = RevitLibIxreVik.CreateDetailElement.GetFamily(m_doc, familyName)
        If ptfamily Is Nothing Then
            Dim msg As String = "根据'" & familyName & "'找不到对应的族类型"
            Throw New Exception(msg)
        End If

        Dim ptList As List(Of Element) = RevitVersionClass.GetFamilySymbols(ptfamily)
        Dim dic As New Dictionary(Of String, Element)
        For Each symbol As FamilySymbol In ptList
            dic.Add(symbol.Name, symbol)
        Next
        Return dic
    End Function

    ''' <summary>
    ''' Wall types whose family name parameter is 基本墙 are gathered, keyed by type name, with the
    ''' first of any duplicate names kept. The types are read from FuncIxreVik.PubModule.doc.
    ''' </summary>
    Public Shared Function GetWallType() As Dictionary(Of String, Element)
        Dim dic As New Dictionary(Of String, Element)

        Dim collector As FilteredElementCollector = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(WallType))

        For Each ele As Element In collector.ToElements
            Dim curType As WallType = CType(ele, WallType)
            If curType.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基本墙" Then
                If Not dic.ContainsKey(curType.Name) Then
                    dic.Add(curType.Name, curType)
                End If

            End If
        Next
        Return dic

    End Function
    ''' <summary>
    ''' Floor types whose family name parameter is 楼板 are gathered, keyed by type name, with the
    ''' first of any duplicate names kept. The types are read from FuncIxreVik.PubModule.doc.
    ''' </summary>
    Public Shared Function GetFloorType() As Dictionary(Of String, Element)
        Dim dic As New Dictionary(Of String, Element)

        Dim collector As FilteredElementCollector = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(FloorType))

        For Each ele As Element In collector.ToElements
            Dim curType As FloorType = CType(ele, FloorType)
            If curType.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "楼板" Then
                If Not dic.ContainsKey(curType.Name) Then
                    dic.Add(curType.Name, curType)
                End If

            End If
        Next
        Return dic

    End Function
    ''' <summary>
    ''' 获取族的实例集合
    ''' </summary>
    Public Shared Sub GetMCDTypeData(ByRef dataDic As Dictionary(Of String, Element), category As BuiltInCategory)
        ' One FamilySymbol per base name is added to dataDic, where the base name is the text
        ' before the last ASCII "(". For example, "门(900x2100)" becomes "门". The first symbol seen
        ' for a base name wins, and keys already present in dataDic are kept.
        Dim eList As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(category).ToElements()
        For Each ele As FamilySymbol In eList

            Dim findType As FamilySymbol = Nothing
            Dim typeName As String = ele.Name
            If typeName.Contains("(") Then
                Dim ind As Integer = typeName.LastIndexOf("("c)
                typeName = typeName.Substring(0, ind)
            End If
            If Not dataDic.ContainsKey(typeName) Then
                findType = ele
                dataDic.Add(typeName, findType)
            End If
        Next
    End Sub

    Public Shared Function GetFamily(FileName As String, familyName As String) As Family
        Dim ptFamily As Family = Nothing

        If ptFamily Is Nothing Then
            Dim fileName1 As String = ""

            ' The path is built from the assembly folder, then RFA, then the running Revit version
            ' number, then an optional sub-folder named by FileName, then familyName.rfa. For
            ' example, FileName "Beams" and familyName "KL" give ...\RFA\<version>\Beams\KL.rfa.
            If FileName = "" Then
                fileName1 = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) &
                    "\RFA\" & m_doc.Application.VersionNumber & "\" & familyName & ".rfa"
            Else
                fileName1 = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) &
                    "\RFA\" & m_doc.Application.VersionNumber & "\" & FileName & "\" & familyName & ".rfa"
            End If


            ' When Dir finds no normal file at that path, Nothing is returned without trying to
            ' load.
            If Microsoft.VisualBasic.FileSystem.Dir(fileName1, FileAttribute.Normal) = "" Then
                Return Nothing
            End If

            ' Document.LoadFamily hands the loaded family back through ptFamily. It changes the
            ' document, so a transaction must be open.
            m_doc.LoadFamily(fileName1, ptFamily)
        End If
        Return ptFamily
    End Function

    ''' <summary>
    '''     获取楼板平面下边缘标高，单位为mm
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="floor"></param>
    ''' <returns></returns>
    Public Shared Function GetFloorBotLevel(ByVal m_doc As Document, ByVal floor As Element) As Double
        ' The lowest endpoint Z of the edges returned for the floor is converted from feet to
        ' millimetres and tidied by ChangeType. The start value of 9999 feet means an empty edge
        ' array returns 9999 × 304.8 = 3047695.2.
        Dim elee As EdgeArray = GeometryGraphy.GetTopOrBottomEdgeArrFromInstance(m_doc, m_doc.Application, floor, -1)
        Dim minZ As Double = 9999
        For Each ee As Edge In elee
            minZ = Math.Min(ee.AsCurve.GetEndPoint(0).Z, minZ)
            minZ = Math.Min(ee.AsCurve.GetEndPoint(1).Z, minZ)
        Next
        minZ = ChangeType(minZ * 304.8)
        Return minZ
    End Function

    ''' <summary>
    '''     获取构件厚度
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="elem">构件</param>
    ''' <returns>返回厚度值，单位mm</returns>
    Public Shared Function GetFloorH(ByVal m_doc As Document, ByVal elem As Element) As Double
        Dim backData As Parameter = Nothing
        ' Elements in the two categories with ids −2000032 and −2001300 read the floor thickness
        ' parameter, and walls read their width. Any other category, or a missing parameter, gives
        ' 0.
        If elem.Category.Id.IntegerValue = -2000032 OrElse elem.Category.Id.IntegerValue = -2001300 Then
            backData = elem.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM)
        ElseIf elem.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Walls) Then

            backData = elem.Parameter(BuiltInParameter.WALL_ATTR_WIDTH_PARAM)
        End If
        Dim h As Double = 0.0
        If Not backData Is Nothing Then
            ' The value is converted from feet to millimetres. For example, a thickness stored as
            ' 200/304.8 feet returns 200.
            h = ChangeType(backData.AsDouble() * 304.8)
        End If
        Return h
    End Function

    ''' <summary>
    '''     .获取精度
    ''' </summary>
    ''' <param name="d">值</param>
    ''' <returns>返回值域</returns>
    Public Shared Function ChangeType(d As Double) As Double
        ' Values within 0.00001 of a whole number are snapped to it, and the result is then
        ' rounded to 2 decimals. The fractional part is tested through its string form, so
        ' snapping is tried only when that text has more than 5 characters. Int floors, so
        ' −3.0000001 has a fraction of 0.9999999 and becomes −3.
        If Len(CStr(d - Int(d))) > 5 Then
            If CDbl(CStr(d - Int(d))) > 0.99999 Then
                d = Int(d) + 1
            Else
                If CDbl(CStr(d - Int(d))) < 0.00001 Then
                    d = Int(d)
                End If
            End If
        End If
        d = Math.Round(d, 2)
        Return d
    End Function


    ''' <summary>
    ''' 获取顶层标高,根据圈柱的范围来判定，只要当前标高在各个楼板中有一个包含就可以了
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="classname"></param>
    ''' <param name="listLevels">
    ''' 圈柱中包含下面的及标高
    ''' 如果下匹配的楼层标高不在这里圈的，则不执行，不考虑自己下夹一个紧的情况</param>
    ''' <returns></returns>
    Public Shared Function GetFloorLevel(ByVal m_doc As Document, ByVal classname As String, Optional listLevels As List(Of Element) = Nothing) As Level
        ' Among the floors whose ids are in classname's ids for the active view and whose level
        ' lies at or below the view's cut height, the highest level is returned. With no such
        ' floor, the active view's GenLevel is returned. The id lookup is converted with CType, so
        ' it must return a List(Of ElementId).
        Dim select_lines As List(Of ElementId) = CType(GetRevitElementClass.GetElementIdByClassName(m_doc, classname, m_doc.ActiveView), List(Of ElementId))
        Dim seleIntArr As New List(Of Integer)
        For Each el As ElementId In select_lines
            seleIntArr.Add(el.IntegerValue)
        Next
        '获取所有楼板
        Dim listFloor As List(Of Element) = (New FilteredElementCollector(m_doc).OfClass(GetType(Autodesk.Revit.DB.Floor))).ToList()
        '获取所有标高
        Dim listlev As List(Of Element) = (New FilteredElementCollector(m_doc).OfClass(GetType(Autodesk.Revit.DB.Level))).ToList()
        Dim curView As ViewPlan = TryCast(m_doc.ActiveView, ViewPlan)
        Dim rang As PlanViewRange = curView.GetViewRange()
        Dim baseLev As Level = CType(m_doc.GetElement(rang.GetLevelId(PlanViewPlane.CutPlane)), Level)
        ' The cut height is the cut plane level's elevation plus the plane's offset, rounded to 5
        ' decimals to match the rounded floor level elevations below. The active view must be a
        ' ViewPlan.
        Dim baseNum As Double = Math.Round(baseLev.Elevation + rang.GetOffset(PlanViewPlane.CutPlane), 5)
        '小于当前标高的楼层
        Dim ListLessLev As New List(Of ElementId)
        For Each fl As Element In listFloor
            Dim lev As Level = CType(m_doc.GetElement(fl.LevelId), Level)
            ' Example: with a cut height of 13.12 feet, floors on levels at 0 and 13.12 qualify,
            ' while a floor on a level at 26.25 does not.
            If Math.Round(lev.Elevation, 5) <= baseNum Then
                ListLessLev.Add(fl.Id)
            End If
        Next
        '符合条件的楼层
        Dim EnableList As New List(Of ElementId)
        For Each id As ElementId In ListLessLev
            ' Only floors whose ids are among classname's ids go on to the next step.
            If seleIntArr.Contains(id.IntegerValue) Then
                EnableList.Add(id)
            End If
        Next
        '如果没有得到对应的楼板标高，则返回当前标高作为默认的底层标高
        If EnableList.Count = 0 Then
            Return m_doc.ActiveView.GenLevel
        End If
        Dim nLev As Level = CType(m_doc.GetElement(m_doc.GetElement(EnableList.First()).LevelId), Level)
        For Each floorId As ElementId In EnableList
            Dim ff As Level = CType(m_doc.GetElement(m_doc.GetElement(floorId).LevelId), Level)
            ' The highest elevation wins; for example, floors on levels at 0 and 3.5 give the 3.5
            ' level. With ties, the later floor's level is kept.
            If ff.Elevation >= nLev.Elevation Then
                nLev = ff
            End If
        Next
        Return nLev
    End Function

    ''' <summary>
    '''     得到实体使用分析
    ''' </summary>
    ''' <param name="elemList"></param>
    Public Shared Sub SetModelAnalysis(elemList As List(Of Element))
        ' ELEM_SOLID_USAGE_TYPE is set to 0 on each valid element that has the parameter. A
        ' Nothing or empty list does nothing, and a transaction must be open for the Set calls.
        If elemList Is Nothing OrElse elemList.Count = 0 Then
            Return
        End If
        For Each ele As Element In elemList
            If Not ele.IsValidObject Then
                Continue For
            End If
            Dim solidPar As Parameter = ele.Parameter(BuiltInParameter.ELEM_SOLID_USAGE_TYPE)
            If solidPar Is Nothing Then
                Continue For
            End If
            solidPar.[Set](0)
        Next
    End Sub

    ''' <summary>
    '''     删除相交的图元实例
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="elemList"></param>
    ''' <param name="Range">删除的范围</param>
    Public Shared Function DeleteInstanceByIntersects(ByVal m_doc As Document, ByVal elemList As List(Of Element), ByVal Range As Double) As Boolean
        ' The method deletes older elements that heavily overlap a listed element. A candidate
        ' must share the first list element's class and category, and the listed element's 构件类型
        ' value and level. Its largest solid must intersect the listed element's largest solid by
        ' at least half the smaller of the two volumes. Candidates are indexed in a quad tree by
        ' their active-view boxes, so each listed element is compared only with the candidates the
        ' tree returns for it.
        If elemList Is Nothing OrElse elemList.Count = 0 Then
            Return True
        End If

        ' All valid list elements are excluded from the candidates, so new elements never delete
        ' one another.
        Dim excludeList As New List(Of ElementId)
        For Each e As Element In elemList
            If Not e.IsValidObject OrElse excludeList.Contains(e.Id) Then
                Continue For
            End If
            excludeList.Add(e.Id)
        Next
        ' Class and category come from the first list element only, so elemList should hold one
        ' kind of element, and that element must have a category.
        Dim intfamilyList As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass((DirectCast(elemList.First, Element)).[GetType]()).OfCategory(CType(DirectCast(elemList.First, Element).Category.Id.IntegerValue, BuiltInCategory)).Excluding(excludeList).ToElements()

        If intfamilyList Is Nothing OrElse intfamilyList.Count = 0 Then
            Return True
        End If
        Dim dic As New Dictionary(Of Integer, Element)
        '第一步将空间放到四叉树上
        Dim quadTree As New QuadTreeClass()
        quadTree.tem = 5000
        quadTree.MinLen = 10000
        For i As Integer = 0 To intfamilyList.Count - 1

            Dim ele As Element = intfamilyList(i)

            Dim bou As BoundingBoxXYZ = ele.BoundingBox(m_doc.ActiveView)
            If bou Is Nothing Then
                Continue For
            End If

            Dim mbr As MBRDoubleVar = RevitTransCadGraphy.GetMbrByBoundingBox(bou)
            Dim tmpGraphy As GraphicsBlock = CADCommGraphyClass.GetUnionGraphyByMbr(mbr)
            ' The candidate's index in intfamilyList is its key in both the quad tree and dic, so
            ' any key the tree returns maps straight back to the element. Candidates without a box
            ' in the active view are in neither.
            quadTree.InsertObj(i, tmpGraphy)

            dic.Add(i, ele)
        Next
        ' The snapshot is taken before any deletion. If it is empty, the outer loop ends at once.
        Dim cadObjDic As Dictionary(Of Integer, GraphicsBlock) = quadTree.GetAllGraphy()

        Dim opt As New Options()
        opt.ComputeReferences = True
        For Each curElem As Element In elemList

            If cadObjDic.Count = 0 Then
                Exit For
            End If
            Dim propertyValue As String = RevitDBOClass.GetProperValue(curElem, m_doc, "构件类型")

            Dim eleBou As BoundingBoxXYZ = curElem.BoundingBox(m_doc.ActiveView)
            If eleBou Is Nothing Then
                Continue For
            End If
            Dim lev As Level = RevitFloorClass.GetElemLevel(m_doc, curElem)
            Dim curGeo As GeometryElement = curElem.Geometry(opt)
            Dim curSolid As Solid = Nothing
            ' GetMaxVolumeSolid picks the largest solid in the element's geometry. A listed
            ' element without a solid is skipped.
            GeometryGraphy.GetMaxVolumeSolid(curGeo, curSolid)

            If curSolid Is Nothing Then
                Continue For
            End If
            Dim curMbr As MBRDoubleVar = RevitTransCadGraphy.GetMbrByBoundingBox(eleBou)
            Dim objCur As GraphicsBlock = CADCommGraphyClass.GetUnionGraphyByMbr(curMbr)
            ' The tree lookup for the listed element's box may return the same key more than once,
            ' hence Distinct.
            Dim nums As List(Of Integer) = quadTree.GetIdListByMBR(curMbr)
            If nums Is Nothing OrElse nums.Count = 0 Then
                Continue For
            End If
            nums = nums.Distinct().ToList()
            For j As Integer = nums.Count - 1 To 0 Step -1
                Dim num As Integer = nums(j)
                Dim f As Element = Nothing
                ' A key removed by an earlier deletion is no longer in dic and is skipped, so no
                ' element is deleted twice.
                If Not dic.TryGetValue(num, f) Then
                    Continue For
                End If
                Dim flev As Level = RevitFloorClass.GetElemLevel(m_doc, f)
                Dim otherprotyValue As String = RevitDBOClass.GetProperValue(f, m_doc, "构件类型")
                If propertyValue = otherprotyValue AndAlso lev.Id.IntegerValue = flev.Id.IntegerValue Then
                    Dim otherGeo As GeometryElement = f.Geometry(opt)
                    Dim otherSolid As Solid = Nothing
                    GeometryGraphy.GetMaxVolumeSolid(otherGeo, otherSolid)
                    If otherSolid Is Nothing Then
                        Continue For
                    End If
                    Dim intSolid As Solid = GeometryCalculation.GetIntersectSolid(curElem, f)
                    ' Example: with solids of 2.0 and 3.0 cubic feet, an intersection of 1.0 or
                    ' more deletes the candidate.
                    If intSolid IsNot Nothing AndAlso intSolid.Volume >= Math.Min(curSolid.Volume, otherSolid.Volume) * 0.5 Then
                        ' The candidate is removed from dic and from the quad tree as well as from
                        ' the document, so later listed elements cannot find it again.
                        m_doc.Delete(f.Id)
                        dic.Remove(num)
                        quadTree.DeleteObj(num)
                    End If
                End If
            Next
        Next
        Return True
    End Function


    ''' <summary>
    ''' The method deletes older elements that overlap a listed element in plan. A candidate must
    ''' share the listed element's class, category, 构件类型 value and level. Both elements are turned
    ''' into 2D strips from their location graphics and widths in millimetres, and a candidate is
    ''' deleted when the overlap covers at least 90% of either strip. When both have location
    ''' curves, they must also be parallel.
    ''' </summary>
    Public Shared Function DeleteInstanceByIntersectsToCurve(m_doc As Document, elemList As List(Of Element), V3D As View3D, Range As Double, Optional tip As Boolean = False) As Boolean
        If V3D Is Nothing OrElse elemList Is Nothing OrElse elemList.Count = 0 Then
            Return True
        End If

        Dim excludeList As New List(Of ElementId)
        For Each e As Element In elemList
            If Not e.IsValidObject OrElse excludeList.Contains(e.Id) Then
                Continue For
            End If
            excludeList.Add(e.Id)
        Next

        Dim opt As New Options()
        opt.ComputeReferences = True
        opt.View = V3D
        For Each curElem As Element In elemList
            If Not curElem.IsValidObject Then
                Continue For
            End If
            ' Candidates come from the listed element's unexpanded V3D box; a box that touches it
            ' or lies inside it passes.
            Dim bou As BoundingBoxXYZ = curElem.BoundingBox(V3D)
            Dim filterIntersect As New BoundingBoxIntersectsFilter(New Outline(bou.Min, bou.Max))
            Dim filterinside As New BoundingBoxIsInsideFilter(New Outline(bou.Min, bou.Max))
            Dim filter As New LogicalOrFilter(filterIntersect, filterinside)
            Dim cptType As String = RevitDBOClass.GetProperValue(curElem, m_doc, "构件类型")
            Dim intElems As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass((curElem).[GetType]()).OfCategory(CType(curElem.Category.Id.IntegerValue, BuiltInCategory)).WherePasses(filter).Excluding(excludeList).ToElements()
            Dim baseG As GraphicsBlock = Nothing
            Dim baseW As Double
            Dim baseH As Double
            ' Family instances use their location graphics and the width from
            ' GetBeamDimensionSize, and walls use their location curve and Wall.Width. Any other
            ' class leaves baseG Nothing and baseW 0.
            If TypeOf curElem Is FamilyInstance Then
                baseG = Graphics2D.GetLocationGraphy(m_doc, PubModule.m_app, curElem)
                GeometryGraphy.GetBeamDimensionSize(m_doc, curElem, baseW, baseH)
            ElseIf TypeOf curElem Is Wall Then
                Dim baseCur As Curve = GeometryGraphy.GetLocationCurve(curElem)
                baseG = RevitTransCadGraphy.GetLineOrArc_Curev(baseCur)
                baseW = CType(curElem, Wall).Width
            End If
            ' The width becomes whole millimetres before the strip is built; for example, 0.984
            ' feet × 304.8 rounds to 300.
            Dim unionE As GraphicsBlock = CADCommGraphyClass.GetAreaObj(baseG, CInt(baseW * 304.8))
            ' The prompt appears when the first listed element with any candidates is reached,
            ' before any deletion has happened. Cancel returns False and ends the whole pass. Any
            ' other answer clears tip, so the question is not asked again.
            If tip Then
                If intElems.Count > 0 Then
                    Dim msgForm As New MsgBoxFrm()
                    msgForm.init("是否覆盖已有构件")
                    msgForm.TopMost = True
                    ' The dialog is shown with the current process's main window as its owner.
                    Dim currentProcess As Process = Process.GetCurrentProcess()
                    Dim mainWindowHandle As IntPtr = currentProcess.MainWindowHandle
                    msgForm.ShowDialog(System.Windows.Forms.Control.FromHandle(mainWindowHandle))
                    If msgForm.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                        Return False
                    Else
                        tip = False
                    End If
                End If
            End If
            For i As Integer = intElems.Count - 1 To 0 Step -1
                Dim ele As Element = intElems(i)
                ' Candidates already deleted earlier in this pass are skipped by the IsValidObject
                ' check.
                If Not ele.IsValidObject Then
                    Continue For
                End If
                Dim otherProperty As String = RevitDBOClass.GetProperValue(ele, m_doc, "构件类型")

                If cptType = otherProperty AndAlso curElem.LevelId.ToString = ele.LevelId.ToString Then
                    If TypeOf ele.Location Is LocationCurve AndAlso TypeOf curElem.Location Is LocationCurve Then
                        Dim curve1 As Curve = DirectCast(curElem.Location, LocationCurve).Curve
                        Dim curve2 As Curve = DirectCast(ele.Location, LocationCurve).Curve
                        If Not RevitGeometryLib.GeometryCalculation.IsParallelLine(curve1, curve2) Then
                            Continue For
                        End If
                    End If
                    Dim unions As UnionBlock() = Nothing
                    Dim baseGr As GraphicsBlock = Nothing
                    If TypeOf ele Is FamilyInstance Then
                        baseGr = Graphics2D.GetLocationGraphy(m_doc, PubModule.m_app, ele)
                        ' baseW now holds the candidate's width. unionE was built before this, so
                        ' the listed element's strip is unaffected.
                        GeometryGraphy.GetBeamDimensionSize(m_doc, ele, baseW, baseH)
                    ElseIf TypeOf ele Is Wall Then
                        Dim baseCur As Curve = GeometryGraphy.GetLocationCurve(ele)
                        baseGr = RevitTransCadGraphy.GetLineOrArc_Curev(baseCur)
                        baseW = CType(ele, Wall).Width
                    End If
                    Dim unionC As GraphicsBlock = CADCommGraphyClass.GetAreaObj(baseGr, CInt(baseW * 304.8))
                    ' GetOverGraphy writes the overlap pieces into unions. No pieces means no
                    ' deletion.
                    OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, unionE, unionC, unions)
                    If unions Is Nothing OrElse unions.Length = 0 Then
                        Continue For
                    End If
                    Dim maxArea As Double = Math.Max(unionE.CalcArea(), unionC.CalcArea())
                    If maxArea = 0 Then
                        Continue For
                    End If
                    Dim allArea As Double = 0.0
                    For indexunion As Integer = 0 To unions.Length - 1
                        Dim part As UnionBlock = unions(indexunion)
                        allArea += part.CalcArea()
                    Next
                    ' Example: strip areas of 10 and 12 with an overlap of 9.5 give 9.5/10 = 0.95,
                    ' so the candidate is deleted even though it covers only about 79% of the
                    ' other strip.
                    If allArea / unionE.CalcArea() < 0.9 AndAlso allArea / unionC.CalcArea() < 0.9 Then
                        Continue For
                    End If
                    m_doc.Delete(ele.Id)
                End If
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' This variant compares 3D solids from V3D geometry instead of 2D strips. The prompt, and the
    ''' filter on class, category, 构件类型, level and parallel location curves, are the same as in
    ''' DeleteInstanceByIntersectsToCurve. A candidate is deleted when the solids' intersection
    ''' reaches half the smaller of the two largest-solid volumes.
    ''' </summary>
    Public Shared Function DeleteInstanceByIntersects(m_doc As Document, elemList As List(Of Element), V3D As View3D, Range As Double, Optional tip As Boolean = False) As Boolean
        If V3D Is Nothing OrElse elemList Is Nothing OrElse elemList.Count = 0 Then
            Return True
        End If

        Dim excludeList As New List(Of ElementId)
        For Each e As Element In elemList
            If Not e.IsValidObject OrElse excludeList.Contains(e.Id) Then
                Continue For
            End If
            excludeList.Add(e.Id)
        Next

        Dim opt As New Options()
        opt.ComputeReferences = True
        opt.View = V3D
        For Each curElem As Element In elemList
            Dim bou As BoundingBoxXYZ = curElem.BoundingBox(V3D)
            Dim filterIntersect As New BoundingBoxIntersectsFilter(New Outline(bou.Min, bou.Max))
            Dim filterinside As New BoundingBoxIsInsideFilter(New Outline(bou.Min, bou.Max))
            Dim filter As New LogicalOrFilter(filterIntersect, filterinside)
            Dim cptType As String = RevitDBOClass.GetProperValue(curElem, m_doc, "构件类型")
            Dim intElems As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass((curElem).[GetType]()).OfCategory(CType(curElem.Category.Id.IntegerValue, BuiltInCategory)).WherePasses(filter).Excluding(excludeList).ToElements()
            If tip Then
                If intElems.Count > 0 Then
                    Dim msgForm As New MsgBoxFrm()
                    msgForm.init("是否覆盖已有构件")
                    msgForm.TopMost = True
                    Dim currentProcess As Process = Process.GetCurrentProcess()
                    Dim mainWindowHandle As IntPtr = currentProcess.MainWindowHandle
                    msgForm.ShowDialog(System.Windows.Forms.Control.FromHandle(mainWindowHandle))
                    If msgForm.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                        Return False
                    Else
                        tip = False
                    End If
                End If
            End If
            ' The prompt has already been shown at this point, so the user can be asked even when
            ' no candidate ends up deleted.
            Dim sol As GeometryElement = curElem.Geometry(opt)
            Dim mainsolid As Solid = Nothing
            GeometryGraphy.GetMaxVolumeSolid(sol, mainsolid)
            If mainsolid Is Nothing Then
                Continue For
            End If
            For i As Integer = intElems.Count - 1 To 0 Step -1
                Dim ele As Element = intElems(i)

                Dim otherProperty As String = RevitDBOClass.GetProperValue(ele, m_doc, "构件类型")

                If cptType = otherProperty AndAlso curElem.LevelId.ToString = ele.LevelId.ToString Then
                    If TypeOf ele.Location Is LocationCurve AndAlso TypeOf curElem.Location Is LocationCurve Then
                        Dim curve1 As Curve = Nothing
                        Dim curve2 As Curve = Nothing
                        curve1 = DirectCast(curElem.Location, LocationCurve).Curve
                        curve2 = DirectCast(ele.Location, LocationCurve).Curve
                        ' Parallelism is required only when both elements have location curves;
                        ' point-placed elements go straight to the volume test.
                        If Not RevitGeometryLib.GeometryCalculation.IsParallelLine(curve1, curve2) Then
                            Continue For
                        End If
                    End If
                    Dim element2 As GeometryElement = ele.Geometry(opt)
                    Dim solCur As Solid = Nothing
                    GeometryGraphy.GetMaxVolumeSolid(element2, solCur)
                    If solCur Is Nothing Then
                        Continue For
                    End If
                    Dim intSolid As Solid = GeometryCalculation.GetIntersectSolid(curElem, ele)
                    If intSolid IsNot Nothing AndAlso intSolid.Volume >= Math.Min(mainsolid.Volume, solCur.Volume) * 0.5 Then
                        m_doc.Delete(ele.Id)

                    End If

                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    '''     删除相交的AZ图元实例
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="elemList"></param>
    ''' <param name="Range">删除的范围</param>
    Public Shared Sub DeleteAZInstanceByIntersects(ByVal m_doc As Document, ByVal elemList As List(Of MEPCurve), V3D As View3D, ByVal Range As Double)
        ' For MEP curves, the method deletes older curves of the same class and category whose
        ' location curve lies on a listed curve. Each deleted curve must share the listed curve's
        ' level, and family instances found as owners of its connectors are deleted with it. The
        ' search box is grown by Range in X and Y only.
        If V3D Is Nothing OrElse elemList Is Nothing OrElse elemList.Count = 0 Then
            Return
        End If

        Dim excludeList As New List(Of ElementId)
        For Each e As Element In elemList
            If Not e.IsValidObject OrElse excludeList.Contains(e.Id) Then
                Continue For
            End If
            excludeList.Add(e.Id)
        Next
        For Each curElem As MEPCurve In elemList
            Dim baseline As Curve = Nothing
            ' An element whose location is not a LocationCurve throws on the cast; the handler
            ' catches this and the element is skipped.
            Try
                baseline = DirectCast(curElem.Location, LocationCurve).Curve
            Catch ex As Exception

            End Try

            If baseline Is Nothing Then
                Continue For
            End If
            Dim bou As BoundingBoxXYZ = curElem.BoundingBox(V3D)
            Dim ran As New XYZ(Range, Range, Range)
            bou.Min = New XYZ(bou.Min.X - ran.X, bou.Min.Y - ran.Y, bou.Min.Z)
            bou.Max = New XYZ(bou.Max.X + ran.X, bou.Max.Y + ran.Y, bou.Max.Z)
            Dim filterIntersect As New BoundingBoxIntersectsFilter(New Outline(bou.Min, bou.Max))
            Dim filterinside As New BoundingBoxIsInsideFilter(New Outline(bou.Min, bou.Max))
            Dim filter As New LogicalOrFilter(filterIntersect, filterinside)
            Dim intElems As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass((curElem).[GetType]()).OfCategory(CType(curElem.Category.Id.IntegerValue, BuiltInCategory)).WherePasses(filter).Excluding(excludeList).ToElements()

            For i As Integer = intElems.Count - 1 To 0 Step -1
                Dim ele As Element = intElems(i)
                Dim crv As Curve = Nothing
                Try
                    crv = DirectCast(ele.Location, LocationCurve).Curve
                Catch ex As Exception

                End Try

                If crv Is Nothing OrElse ele.Id = curElem.Id Then
                    Continue For
                End If
                '如果两个曲线重合，则删除
                If RevitGeometryLib.GeometryCalculation.CurveOnCurve(crv, baseline, False) Then
                    ' The connectors are collected before the curve is deleted, so their owners
                    ' can still be reached afterwards.
                    Dim conneList As List(Of Connector) = AZFMCommMethod.GetConnectors(CType(ele, MEPCurve))
                    Try
                        If curElem.LevelId.ToString = ele.LevelId.ToString Then
                            m_doc.Delete(ele.Id)
                        ' Connectors are visited from the end of the list, and any that are no
                        ' longer valid are skipped. Errors from these deletions are swallowed by
                        ' the surrounding Try.
                        For indexj As Integer = conneList.Count - 1 To 0 Step -1
                            Dim con As Connector = conneList(indexj)
                            If Not con.IsValidObject Then
                                Continue For
                            End If
                            ' Fittings owning a connector are deleted together with the
                            ' curve itself.
                            If TypeOf con.Owner Is FamilyInstance Then
                                m_doc.Delete(con.Owner.Id)
                            End If
                        Next
                        End If
                    Catch ex As Exception

                    End Try

                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' 删除相交的直线类图元实例(梁，主次筋，墙，MEP等)
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="elemList"></param>
    ''' <param name="Range">删除的范围</param>
    Public Shared Function DeleteLineElemtByIntersects(ByVal m_doc As Document, ByVal elemList As List(Of Element), ByVal V3D As View3D, ByVal Range As Double) As Boolean
        ' The method deletes older curve-based elements of the same class, category, 构件类型 value
        ' and level whose location curve coincides with a listed element's. A quad tree built from
        ' the candidates' 2D line or arc graphics limits how many pairs are compared.
        If V3D Is Nothing OrElse elemList Is Nothing OrElse elemList.Count = 0 Then
            Return True
        End If

        Dim excludeList As New List(Of ElementId)
        For Each e As Element In elemList
            If Not e.IsValidObject OrElse excludeList.Contains(e.Id) Then
                Continue For
            End If
            excludeList.Add(e.Id)
        Next
        Dim intfamilyList As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass((DirectCast(elemList.First, Element)).[GetType]()).OfCategory(CType(DirectCast(elemList.First, Element).Category.Id.IntegerValue, BuiltInCategory)).Excluding(excludeList).ToElements()

        If intfamilyList Is Nothing OrElse intfamilyList.Count = 0 Then
            Return True
        End If
        Dim dic As New Dictionary(Of Integer, Element)
        '第一步将空间放到四叉树上
        Dim quadTree As New QuadTreeClass()
        quadTree.tem = 5000
        quadTree.MinLen = 10000
        For i As Integer = 0 To intfamilyList.Count - 1

            Dim ele As Element = intfamilyList(i)

            ' Candidates without a LocationCurve never enter the tree or dic.
            If Not TypeOf ele.Location Is LocationCurve Then
                Continue For
            End If
            Dim crv As Curve = DirectCast(ele.Location, LocationCurve).Curve

            Dim tmpGraphy As GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(crv)
            quadTree.InsertObj(i, tmpGraphy)

            dic.Add(i, ele)
        Next
        Dim cadObjDic As Dictionary(Of Integer, GraphicsBlock) = quadTree.GetAllGraphy()

        Dim opt As New Options()
        opt.ComputeReferences = True
        For Each curElem As Element In elemList

            If cadObjDic.Count = 0 Then
                Exit For
            End If
            If Not TypeOf curElem.Location Is LocationCurve Then
                Continue For
            End If
            Dim propertyValue As String = RevitDBOClass.GetProperValue(curElem, m_doc, "构件类型")


            Dim curve1 As Curve = DirectCast(curElem.Location, LocationCurve).Curve

            Dim tmpGraphy As GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(curve1)

            ' The listed element's own 2D extent is the box used to query the tree.
            Dim curMbr As MBRDoubleVar = CADCommGraphyClass.GetGraphyMBR(tmpGraphy)

            Dim nums As List(Of Integer) = quadTree.GetIdListByMBR(curMbr)
            If nums Is Nothing OrElse nums.Count = 0 Then
                Continue For
            End If
            nums = nums.Distinct().ToList()
            For j As Integer = nums.Count - 1 To 0 Step -1
                Dim num As Integer = nums(j)
                Dim f As Element = Nothing
                If Not dic.TryGetValue(num, f) Then
                    Continue For
                End If
                If Not TypeOf f.Location Is LocationCurve Then
                    Continue For
                End If
                Dim curve2 As Curve = DirectCast(f.Location, LocationCurve).Curve

                Dim otherprotyValue As String = RevitDBOClass.GetProperValue(f, m_doc, "构件类型")
                If propertyValue = otherprotyValue AndAlso curElem.LevelId.ToString = f.LevelId.ToString Then

                    ' Coincidence is decided by GeometryCalculation.CurveOnCurve. On a match the
                    ' candidate is removed from the document, dic and the tree, so no later listed
                    ' element finds it again.
                    If RevitGeometryLib.GeometryCalculation.CurveOnCurve(curve1, curve2, False) Then
                        m_doc.Delete(f.Id)
                        dic.Remove(num)
                        quadTree.DeleteObj(num)
                    End If

                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' 删除与给定轴网重叠的其他轴网
    ''' </summary>
    ''' <param name="elemList"></param>
    Public Shared Sub DeleteLineByOver(elemList As List(Of Element))
        ' The method deletes older grids that lie on one of the given grids. The active view must
        ' have a level that RevitFloorClass maps to a floor level, because that level's Id is
        ' read.
        Dim curLevel As Level = RevitFloorClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim filterLev As New ElementLevelFilter(curLevel.Id)
        Dim collector As New FilteredElementCollector(m_doc)
        collector.OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid))
        ' The candidates are every grid not in elemList, copied into a List so that deleted grids
        ' can be removed from it.
        Dim elems As List(Of Element) = collector.Where(Function(x As Element) (elemList.Exists(Function(k As Element) k.Id = x.Id)) = False).ToList()


        For Each etemp As Element In elemList
            If Not etemp.IsValidObject Then
                Continue For
            End If
            Dim l1 As Curve = Nothing
            Dim tmpgrid As Grid = TryCast(etemp, Grid)
            If tmpgrid IsNot Nothing Then
                l1 = tmpgrid.Curve
            End If
            If l1 Is Nothing Then
                Continue For
            End If
            For Each e As Grid In elems
                If Not e.IsValidObject Then
                    Continue For
                End If
                Dim l2 As Curve = e.Curve
                ' A grid is deleted only when it is parallel and equal to the given grid per
                ' IsParallelAndEqualLine and also lies on it per CurveOnCurve.
                If RevitGeometryLib.GeometryCalculation.IsParallelAndEqualLine(l1, l2) Then
                    If RevitGeometryLib.GeometryCalculation.CurveOnCurve(l1, l2, False) Then
                        '重合
                        m_doc.Delete(e.Id)
                        ' Removing e from elems while iterating elems works only because Exit For
                        ' follows straight away. At most one grid is deleted per given grid.
                        elems.Remove(e)
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub


    ''' <summary>
    '''     去除警告或报错窗体
    ''' </summary>
    ''' <param name="transaction"></param>
    ''' <param name="m_doc"></param>
    Public Shared Sub NoShowErrorOrWarning(ByRef transaction As Transaction, ByVal m_doc As Document)
        ' The failure handling options are copied out, changed and written back, and they govern
        ' that transaction's next Commit or RollBack, so this must be called before either. Forced
        ' modal handling is switched off, and failures are cleared after a rollback.
        Dim failureOptions As FailureHandlingOptions = transaction.GetFailureHandlingOptions()
        failureOptions.SetForcedModalHandling(False)
        failureOptions.SetClearAfterRollback(True)
        transaction.SetFailureHandlingOptions(failureOptions)
    End Sub


    ''' <summary>
    '''     解锁图元
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="elems"></param>
    Public Shared Sub UnjoinAllGeometry(m_doc As Document, elems As List(Of Element), V3D As View3D)
        ' Nothing happens when V3D is Nothing. Otherwise each element is unjoined through
        ' RevitVersionClass.UnjoinGeometry, and a failure on one element moves on to the next.
        If V3D Is Nothing Then
            Return
        End If

        For Each e As Element In elems
            Try
                RevitLibIxreVik.RevitVersionClass.UnjoinGeometry(m_doc, e, False)
            Catch ex As Exception
                Continue For
            End Try
        Next
    End Sub

    ''' <summary>
    '''     检查当前视图为平面视图，不是则弹窗选择楼层平面
    ''' </summary>
    ''' <param name="uiapp"></param>
    ''' <param name="m_doc"></param>
    ''' <returns>返回是否有可用的平面视图</returns>
    Public Shared Function CheckViewPlan(uiapp As UIApplication, m_doc As Document) As Boolean
        '检查当前视图是否为平面
        Dim planView As ViewPlan = TryCast(m_doc.ActiveView, ViewPlan)
        ' Returns True at once for a floor plan or structural plan. Any other active view, plan or
        ' not, opens SelectFloorForm, and the result is True only when the form closes with OK.
        If planView Is Nothing Then
            Dim f As New FuncIxreVik.SelectFloorForm()
            f.init(uiapp)
            f.ShowDialog()

            If f.DialogResult = System.Windows.Forms.DialogResult.OK Then
                Return True
            Else
                Return False
            End If
        Else
            Dim viewt As ViewFamilyType = TryCast(m_doc.GetElement(planView.GetTypeId), ViewFamilyType)
            ' The view family is compared through its enum name, so only FloorPlan and
            ' StructuralPlan pass.
            If viewt.ViewFamily.ToString <> "FloorPlan" AndAlso viewt.ViewFamily.ToString <> "StructuralPlan" Then
                Dim sf As New FuncIxreVik.SelectFloorForm()
                sf.init(uiapp)
                sf.ShowDialog()

                If sf.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    Return True
                Else
                    Return False

                End If

            Else
                Return True

            End If
        End If
    End Function

    ''' <summary>
    '''     复制类型，前提是视图中有这个类型,这个类型不能为系统族类型
    ''' </summary>
    ''' <param name="typeDic">记录有所有的视图类型</param>
    ''' <param name="duplicateType">要复制的类型对象</param>
    ''' <param name="newType"></param>
    ''' <param name="name"></param>
    ''' <param name="num">用于辨别名字序号</param>
    ''' <param name="dimension">用于辨别量纲</param>
    Public Shared Sub ElementTypeDuplicate(typeDic As Dictionary(Of String, ElementType), duplicateType As ElementType, ByRef newType As ElementType, name As String, Optional num As Integer = 0, Optional dimension As String = "")
        ' The naming rule is the same as in the Collection overload. Dictionary keys are compared
        ' case-sensitively here, so names that differ only in case count as different.
        Dim newName As String = name
        If Not num = 0 Then
            newName = name & num & dimension
        End If
        ' The first value in the dictionary is the fallback source type. It is read on every call,
        ' so typeDic must not be empty.
        Dim model As ElementType = typeDic.Values.First()
        Dim judge As Boolean = True
        If typeDic.ContainsKey(newName) Then
            judge = False
            num += 1
            ' Example: with "Wall" and "Wall1" both taken, two recursions follow and the new type
            ' is named "Wall2".
            ElementTypeDuplicate(typeDic, duplicateType, newType, name, num, dimension)
        End If
        '不存在该类型
        If judge Then
            If duplicateType Is Nothing Then
                duplicateType = model
            End If
            Try
                newType = duplicateType.Duplicate(newName)
            Catch ex As Exception
                Throw New ArgumentException("类型创建失败，有重名")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 设置族属性中的构件类型属性，如果没有就新增，类型一样就不设置，不一样覆盖掉重以
    ''' </summary>
    ''' <param name="ele">图元类型对象</param>
    ''' <param name="type">构件类型名称</param>
    Public Shared Sub SetCptTypeProperty(ByVal ele As Element, ByVal type As String)
        ' The 构件类型 value is written to ele through extensible storage, read and written through
        ' PubModule.m_doc. An empty type does nothing, an equal stored value is left alone, and a
        ' different stored value is replaced after ClearProperty has cleared the element's stored
        ' properties.
        If String.IsNullOrEmpty(type) Then
            Return
        End If
        Dim typeName As String = RevitDBOClass.GetPropertyValue(ele, "构件类型", PubModule.m_doc)
        If Not String.IsNullOrWhiteSpace(typeName) Then
            If typeName = type Then
                Return
            Else


                RevitDBOClass.ClearProperty(ele)
            End If
        End If

        ' A new entity built for type by RevitDBOClass.GetEntity is attached. This changes the
        ' element, so a transaction must be open.
        Dim newentity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitDBOClass.GetEntity(type, PubModule.m_doc, Nothing, "")

        RevitDBOClass.AddProperty(ele, newentity)
    End Sub
    ''' <summary>
    ''' The decision is the same as in the overload above. type is only compared with the stored
    ''' value, and the caller's entity is attached as given.
    ''' </summary>
    Public Shared Sub SetCptTypeProperty(ByVal ele As Element, ByVal type As String, ByVal entity As Autodesk.Revit.DB.ExtensibleStorage.Entity)
        If String.IsNullOrEmpty(type) Then
            Return
        End If
        Dim typeName As String = RevitDBOClass.GetPropertyValue(ele, "构件类型", PubModule.m_doc)
        If Not String.IsNullOrWhiteSpace(typeName) Then
            If typeName = type Then
                Return
            Else


                RevitDBOClass.ClearProperty(ele)
            End If
        End If


        RevitDBOClass.AddProperty(ele, entity)
    End Sub

    ''' <summary>
    ''' 强制修改族属性中的构件类型属性，先清除所有属性
    ''' </summary>
    ''' <param name="ele">图元类型对象</param>
    ''' <param name="type">构件类型名称</param>
    Public Shared Sub SetCptClearTypeProperty(ByVal ele As Element, ByVal type As String)
        ' Unlike SetCptTypeProperty, this always clears and rewrites, even when the stored value
        ' already equals type. Only an empty type is skipped.
        If String.IsNullOrEmpty(type) Then
            Return
        End If
        RevitDBOClass.ClearProperty(ele)

        Dim newentity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitDBOClass.GetEntity(type, PubModule.m_doc, Nothing, "")
        RevitDBOClass.AddProperty(ele, newentity)

    End Sub

#End Region

End Class
