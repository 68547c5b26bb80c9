' Computes quantity results for a linear Revit element: its length, a groove length against
' crossing walls, and a side-face area. Revit's internal feet are converted to millimetres, and
' those to metres or square metres. Calc sets position values, creates the Walls list, fills it
' with nearby walls, generic models, base walls and roofs found by a box search, then runs
' CalcLine. CalcLine builds one CalcResult per name from GetClassnameCount and picks the measure
' by that name. The results are stored in a keyed Collection and, when the list/quota rule is on,
' passed to the inherited matching routines.
Imports System.Math
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib.OverlayClass

''' <summary>
''' Overrides Calc and InitIntersectComponent of BaseGraphy and keeps the crossing elements in Walls
''' between those calls.
''' </summary>
Public Class LineClass : Inherits BaseGraphy

    Public Shared MFno As Integer = 936

    ''' <summary>
    ''' 存放需要求相贯线的实体
    ''' </summary>
    ''' <remarks></remarks>
    Private Walls As List(Of Element)

    ''' <summary>
    ''' 计算
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calc()

        '获取高度 单位：毫米
        SetPosValue(True)
        '求所有相交构件
        InitIntersectComponent()
        '获取相交构件
        GetAllLineInterElems(curEle.Document, curEle)
        ' CalcLine reads Walls in its KB branch, so it has to run after GetAllLineInterElems has
        ' filled the list.
        CalcLine()
    End Sub

    ''' <summary>
    ''' 初始化相交构件
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitIntersectComponent()
        ' A new list per call keeps elements found for a previous element out of this one;
        ' GetAllLineInterElems adds to it, so this must run first or Add would hit Nothing.
        Walls = New List(Of Element)
    End Sub

    ''' <summary>
    ''' 计算面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcLine()
        '获得长度
        Dim len As Double = GetLineComponentLength(curEle)
        '定额名称数量
        Dim docName As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' Results are keyed by name; Collection.Add raises an error on a key already present, so a
        ' name repeated in docName would fail here.
        Dim resStack As New Collection

        '获得类型名称
        Dim cptType As String = MemoryProperDataClass.CurType
        Dim specParam As String = String.Empty

        ' code starts empty and is handed to AddCharacteristic and AddAnnotation; whatever it
        ' holds afterwards becomes the characteristic shared by every result below.
        Dim code As String = ""
        AddCharacteristic(curEle, code)
        AddAnnotation(curEle, code)

        For Each docNameObj As String In docName
            Dim calcRes As New CalcResult With {
                .characteristic = code,
                .remark = GetRemark(curEle, curValue.cptClass, docNameObj)
            }
            Select Case docNameObj
                Case QMC
                    If PubModule.IsUserDefineRule Then
                        ' Millimetres to metres: a length of 3048 mm gives 3.048.
                        calcRes.formula = CTDbl(len / 1000)
                        calcRes.result = len / 1000
                    End If
                    ' A non-positive result is cleared to an empty formula and zero, and this also
                    ' applies when the rule flag is off and result keeps the value it started
                    ' with.
                    If calcRes.result <= 0 Then
                        calcRes.formula = ""
                        calcRes.result = 0
                    End If
                    resStack.Add(calcRes, docNameObj)
                Case KB
                    '计算开槽
                    Dim areaGraphy As GraphicsBlock = Nothing
                    ' areaGraphy is expected to be filled here; when it stays Nothing, the result
                    ' is still added but gets no formula or value in this branch.
                    MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, curEle, areaGraphy)
                    If areaGraphy IsNot Nothing Then
                        ' Walls holds the crossing elements gathered in Calc.
                        Dim kc As Double = GetWallWeltLength(areaGraphy, Walls)
                        If PubModule.IsUserDefineRule Then
                            calcRes.formula = CTDbl(kc / 1000)
                            calcRes.result = kc / 1000
                        End If
                    End If
                    resStack.Add(calcRes, docNameObj)
                Case GTDBMJJ
                    Dim len2 As Double = 0
                    len2 = GetLineComponentFace(curEle)
                    If PubModule.IsUserDefineRule Then
                        ' Square millimetres to square metres: 92903.04 mm² gives about 0.0929.
                        calcRes.formula = CTDbl(len2 / 1000 / 1000)
                        calcRes.result = len2 / 1000 / 1000
                    End If
                    resStack.Add(calcRes, docNameObj)
                Case Else
                    ' Names that match no case get zero but are not added to resStack, so none of
                    ' the steps below sees them.
                    calcRes.formula = ""
                    calcRes.result = 0
            End Select
        Next

        '判断是否计算室内定额
        If PubModule.isQDDERule Then
            ' These steps run in this order and each works on the same resStack.
            GetParamResult()
            '获取自定义定额结果
            GetItemResult(resStack, Mode.ZDYDE)
            '获取自定义清单
            GetItemResult(resStack, Mode.ZDYQD)
            '清单匹配
            GetQDResult(resStack, resStack)
            '处理企业定额
            GetEnterpriseResult(resStack)
        End If


    End Sub

    ''' <summary>
    ''' 线构件面积(mm2)
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLineComponentFace(ByVal elem As Element) As Double
        Dim faceArea As Double = 0
        '扣减遮挡的实体
        Dim unionSolid As Solid = Nothing
        ' Solids of the current element at Fine detail are merged into one; when no union comes
        ' back the area is 0.
        unionSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If unionSolid Is Nothing Then Return 0

        If TypeOf elem.Location Is LocationPoint Then
            '不判断端面
            For Each pointFace As Face In unionSolid.Faces
                ' A face whose normal at the middle of its parameter range has almost no Z part is
                ' vertical, so top and bottom faces are dropped; 304.8 squared turns square feet
                ' into mm², e.g. 1 sq ft gives 92903.04 mm².
                If Abs(pointFace.ComputeNormal(New UV(0.5, 0.5)).Z) <= PRECISION Then
                    faceArea += pointFace.Area * 304.8 * 304.8
                End If
            Next
            Return faceArea
        End If

        Dim sideFaces As New List(Of Face)
        '族系统
        If TypeOf elem Is FamilyInstance AndAlso elem.Location IsNot Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
            '可能带角度
            GetFamilyWallFcae(elem, unionSolid, sideFaces)
        ElseIf TypeOf elem Is Wall Then
            ' Elements that are neither a curve-located family instance nor a Wall leave sideFaces
            ' empty, so the area is 0.
            GetWallFcae(elem, unionSolid, sideFaces)
        End If

        If sideFaces IsNot Nothing Then
            For Each objFace As Face In sideFaces
                faceArea += objFace.Area * 304.8 * 304.8
            Next
        End If
        Return faceArea
    End Function

    ''' <summary>
    ''' 指定一个面和墙的中线方向,得到一个面上的所有侧面
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="solid"></param>
    ''' <param name="sideFaces"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetWallFcae(ByVal elem As Element, solid As Solid, ByRef sideFaces As List(Of Face))
        If solid Is Nothing Then
            Return False
        End If
        ' The cast requires the wall to have a LocationCurve.
        Dim wallLine = CType(elem.Location, LocationCurve).Curve  '墙的中线

        ' The list is replaced by the library's wall side faces, and the planar faces picked below
        ' are appended to it.
        sideFaces = CalcGeometry3D.GetWallSideFaces1(elem)
        Dim normal As XYZ

        If TypeOf wallLine Is Line Then '是直墙
            '获取墙中线方向
            Dim wall_dir = CType(wallLine, Line).Direction
            normal = wall_dir.CrossProduct(XYZ.BasisZ).Normalize
            For Each f As Face In solid.Faces  '包含遮挡面
                If TypeOf f Is PlanarFace Then
                    Dim f_normal = f.ComputeNormal(New UV(0.5, 0.5))
                    ' Under 45° from +Z picks upward faces and over 145° picks downward ones; e.g.
                    ' normal (0,0,1) is 0° and is kept, while (1,0,0) is 90° and is not added.
                    If f_normal.AngleTo(XYZ.BasisZ).ToDeg < 45 Then
                        sideFaces.Add(f)
                    ElseIf f_normal.AngleTo(XYZ.BasisZ).ToDeg > 145 Then  '方向相反时
                        sideFaces.Add(f)
                    End If

                End If
            Next
        Else
            ' Curved walls use the same up/down filter as straight ones.
            For Each f As Face In solid.Faces  '包含遮挡面
                If TypeOf f Is PlanarFace Then
                    Dim f_normal = f.ComputeNormal(New UV(0.5, 0.5))
                    If f_normal.AngleTo(XYZ.BasisZ).ToDeg < 45 Then
                        sideFaces.Add(f)
                    ElseIf f_normal.AngleTo(XYZ.BasisZ).ToDeg > 145 Then  '方向相反时
                        sideFaces.Add(f)
                    End If
                End If
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' 获取族体的所有侧边面
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="solid"></param>
    ''' <param name="Faces"></param>
    ''' <remarks></remarks>
    Sub GetFamilyWallFcae(ByVal elem As Element, solid As Solid, ByRef Faces As List(Of Face))
        If solid Is Nothing Then Exit Sub
        Dim dirLine As Curve = Nothing '定义方向

        If TypeOf elem.Location Is LocationCurve Then
            dirLine = TryCast(elem.Location, LocationCurve).Curve
        Else '获取造型元素的方向
            Dim planarFace1 As PlanarFace = Nothing
            Dim planarFace2 As PlanarFace = Nothing
            '实体都是矩形面时
            For Each fc As Face In solid.Faces
                If TypeOf fc Is PlanarFace Then
                    If planarFace1 Is Nothing Then
                        planarFace1 = fc
                        Continue For
                    ElseIf planarFace1.Area > fc.Area Then
                        planarFace2 = planarFace1
                        planarFace1 = fc
                        Continue For
                    End If
                    If planarFace2 Is Nothing Then
                        planarFace2 = fc
                    ElseIf planarFace2.Area > fc.Area Then
                        planarFace2 = fc
                    End If
                End If
            Next
            ' The direction runs between the centres of the two smallest faces, so at least two
            ' planar faces are needed.
            Dim pt1 As XYZ = planarFace1.Evaluate(New UV(0.5, 0.5))
            Dim pt2 As XYZ = planarFace2.Evaluate(New UV(0.5, 0.5))
            dirLine = Line.CreateBound(pt1, pt2) '同一方向面的中点
        End If
        Dim sp As XYZ = dirLine.GetEndPoint(0)
        Dim ep As XYZ = dirLine.GetEndPoint(1)

        For Each objFc As Face In solid.Faces
            If TypeOf objFc Is PlanarFace Then
                Dim objNor As XYZ = CType(objFc, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
                If TypeOf dirLine Is Line Then
                    ' A normal perpendicular to the direction line marks a lateral face, and end
                    ' faces fail this test; when dirLine is not a Line, no planar face is added.
                    If Abs(objNor.DotProduct(CType(dirLine, Line).Direction)) < PRECISION Then
                        Faces.Add(objFc)
                    End If
                End If
            Else
                ' Every non-planar face is counted without a direction test.
                Faces.Add(objFc)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 线构件长度(mm)
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <remarks></remarks>
    Private Function GetLineComponentLength(ByVal elem As Element) As Double
        Dim len As Double = 0
        If elem.Location IsNot Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
            Dim crv As Curve = CType(elem.Location, LocationCurve).Curve
            ' Feet to millimetres: a 10 ft curve gives 3048 mm.
            Return crv.Length * 304.8
        ElseIf TypeOf elem Is Architecture.Railing Then
            '栏杆直接平方扶手长度
            Dim crvs As List(Of Curve) = CType(elem, Architecture.Railing).GetPath
            ' A missing or empty railing path gives length 0.
            If crvs Is Nothing OrElse crvs.Count <= 0 Then Return 0

            For Each crv As Curve In crvs
                len += crv.Length * 304.8
            Next
            Return len
        ElseIf elem.Category.Id.IntegerValue = -2001330 Then
            '扣减遮挡的实体
            Dim unionSolid As Solid = Nothing
            unionSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            ' The bounding box limits are relative to its transform, so the origin Z is added to
            ' both; e.g. Min 0, Max 10, origin 2 gives (12 − 2) × 304.8 = 3048 mm.
            Dim maxZ As Double = unionSolid.GetBoundingBox.Max.Z + unionSolid.GetBoundingBox.Transform.Origin.Z
            Dim minZ As Double = unionSolid.GetBoundingBox.Min.Z + unionSolid.GetBoundingBox.Transform.Origin.Z
            Return (maxZ - minZ) * 304.8
        Else
            '扣减遮挡的实体
            Dim unionSolid As Solid = Nothing
            unionSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))

            Dim s = unionSolid

            Dim manyCurve As List(Of Curve)
            Dim manyCurve1 As New List(Of Curve)
            ' The length is the sum of the mid-line curves derived from the merged solid.
            manyCurve = GetMidLine2(s, manyCurve1)
            For Each line1 As Curve In manyCurve
                len += line1.Length * 304.8
            Next
        End If
        Return len
    End Function

    ''' <summary>
    ''' 计算内外墙面槽 实体模型
    ''' </summary>
    ''' <param name="areaGraphics">面跟相交的墙</param>
    ''' <remarks></remarks>
    Private Function GetWallWeltLength(ByVal areaGraphics As GraphicsBlock, ByVal crossWalls As List(Of Element)) As Double
        Dim absudH As Double = 0
        Dim absudB As Double = 0
        ' The absolute top and bottom heights of the current element are read once and converted
        ' with CInt, which rounds to the nearest integer, for the overlap test below.
        MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, curEle, absudH, absudB)

        Dim areaSignals As Collection = TransAreaobjToLineObj(areaGraphics)
        ' With no line objects from the area graphics there is nothing to measure, so the result
        ' is 0.
        If areaSignals Is Nothing OrElse areaSignals.Count = 0 Then Return 0

        '找出墙与各线条相交的部位 首先求相交的墙
        '如果没有相交墙 直接计算长度
        Dim cptWidth As Double = 0

        For Each areaObj As GraphicsBlock In areaSignals
            Dim tempLines As List(Of OverObjClass) =
                GetLineGraphicsWidthWall(curEle, areaObj, crossWalls)
            ' Pieces whose areas do not overlap any crossing wall add nothing.
            If tempLines.Count = 0 Then Continue For

            Dim resStack As List(Of OverObjClass) = Nothing
            ' GetOrderObjParamWithoutRepeat orders the pieces and drops repeats, so an overlap
            ' shared by two walls is counted once.
            GetOrderObjParamWithoutRepeat(areaObj, tempLines, resStack)

            If resStack Is Nothing OrElse resStack.Count <= 0 Then Continue For
            For Each objRes As OverObjClass In resStack
                ' Pieces built by GetLineGraphicsWidthWall carry the wall's element id, and
                ' entries with id 0 are skipped.
                If objRes.id = 0 Then Continue For
                Dim isCrass As Integer = 0
                ' A piece's CalcLen counts only when the element's height range crosses the height
                ' range stored for that wall.
                If IsCross(CInt(absudH), CInt(absudB), objRes.upHeight, objRes.downHeight, isCrass) Then
                    '获得宽度 长度信息
                    cptWidth += objRes.obj.CalcLen
                End If
            Next
        Next

        Return cptWidth
    End Function

    ''' <summary>
    ''' 获取面构件面所穿的墙信息
    ''' </summary>
    ''' <param name="host">构件</param>
    ''' <param name="lineGraphics">线条信息 代表除去竖向管集外的面体图元</param>
    ''' <param name="CrossWalls">相交墙实体集合</param>
    ''' <returns>系数类图元列表</returns>
    ''' <remarks></remarks>
    Private Function GetLineGraphicsWidthWall(ByVal host As Element, ByVal lineGraphics As GraphicsBlock, ByVal CrossWalls As List(Of Element)) As List(Of OverObjClass)
        Dim resStack As New List(Of OverObjClass)
        Dim absudH As Double = 0
        Dim absudB As Double = 0
        MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, host, absudH, absudB)
        '获取相交的面跟相交墙的面图元
        If CrossWalls Is Nothing OrElse CrossWalls.Count <= 0 Then Return resStack
        For Each cWall As Element In CrossWalls
            ' Only Wall instances are used here; generic models and roofs collected into Walls
            ' fail this test.
            If TypeOf cWall Is Wall Then
                '将墙的基面信息获取
                Dim wallUpH As Integer = 0
                Dim wallDownH As Integer = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(cWall.Document, cWall, wallUpH, wallDownH)

                '判断墙是否跟线条相交
                Dim isCross As Integer = 0
                ' Walls whose height range does not cross the element's are skipped before their
                ' graphics are built.
                If BaseGraphy.IsCross(CInt(absudH), CInt(absudB), wallUpH, wallDownH, isCross) Then
                    '获取墙体图元
                    Dim cWallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(cWall)
                    If cWallGraphy Is Nothing Then Continue For

                    '求墙与面构件的交接图元
                    Dim crossObjGraphy As GraphicsBlock() = Nothing
                    ' crossObjGraphy receives the overlap pieces between the element's line
                    ' graphics and the wall graphics, or stays Nothing when they do not overlap.
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphics, cWallGraphy, crossObjGraphy)
                    If crossObjGraphy Is Nothing Then Continue For

                    '添加到数据集
                    For Each crossObj As GraphicsBlock In crossObjGraphy
                        Dim addClass As New OverObjClass
                        addClass.obj = crossObj
                        addClass.upHeight = wallUpH
                        addClass.downHeight = wallDownH
                        ' The wall's heights and id travel with each piece for the later height
                        ' check and the id filter in GetWallWeltLength.
                        addClass.id = cWall.Id.IntegerValue
                        resStack.Add(addClass)
                    Next
                End If
            End If
        Next
        Return resStack
    End Function

#Region "Private"

    ''' <summary>
    ''' 扣除设备四周的实体 获得相交范围内的的构件集合
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="lineElem"></param>
    ''' <remarks></remarks>
    Private Sub GetAllLineInterElems(doc As Document, lineElem As Element)
        ' Elements found in the box around lineElem; a Nothing result leaves Walls empty.
        Dim tempeElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, lineElem, False, False, False)
        If tempeElems Is Nothing Then Exit Sub
        '剔除自己
        For Each sameElem As Element In tempeElems
            ' Ids are compared so that the element does not count as crossing itself.
            If sameElem.Id.IntegerValue = lineElem.Id.IntegerValue Then Continue For

            Dim className As String = MemoryProperDataClass.GetComponentClassName(sameElem, sameElem.Document)
            ' Only wall, generic model, base wall and roof class names are kept.
            If className = CPT_WALL OrElse className = CPT_GENERICMODEL OrElse className = CPT_BASEWALL OrElse className = CPT_ROOF Then
                Walls.Add(sameElem)
            End If
        Next
    End Sub

#End Region

End Class
