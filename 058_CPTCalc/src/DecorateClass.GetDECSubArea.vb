' Two measurements of overlap between a decoration element and the elements that cross it. Both
' follow the same path. First the crossing collections are split against a base solid into add and
' deduct solid lists. Then a planar face gets a local axis system and is flattened into 2D area
' graphics. Each graphic is paired with those lists under a numeric priority, and GetModuleOverObj
' resolves the overlaps into pieces whose areas are summed. Results leave only through ByRef
' arguments, and GetDECSubArea adds to the totals it is given instead of resetting them.
Imports Autodesk.Revit.DB
Imports CptLib
Imports MTJClass

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Priorities 1 to 7 stand for pole, girder, board, MCD, QQ, TJX and stair, and each feeds its
    ''' matching ByRef area. col3DCheckId must already exist, since ids are added to it without a
    ''' null check.
    ''' </summary>
    Private Sub GetDECSubArea(ByVal nqmDeco As Element, ByVal wqmSolid As Solid, ByVal lineGraphy As CadLib.GraphicsBlock, ByVal isDedGirderEnd As Boolean, ByVal isDedGirder As Boolean, ByVal curFace As Face,
                           ByVal colCrossPole As Collection, ByVal colCrossGirder As Collection, ByVal colCrossBoard As Collection, ByVal colCrossMCD As Collection, ByVal colCrossQQ As Collection,
                           ByVal colCrossTJX As Collection, ByVal colCrossStair As Collection,
                           ByRef poleArea As Double, ByRef girderArea As Double, ByRef boardArea As Double, ByRef mcdArea As Double,
                           ByRef qqArea As Double, ByRef tjxArea As Double, ByRef stairArea As Double,
                           ByRef col3DCheckId As Collection)
        ' With no face the method returns and leaves every total as the caller passed it.
        If curFace Is Nothing Then Exit Sub
        Dim deoAdd As New List(Of SolidInfo)
        Dim deoDed As New List(Of SolidInfo) '吊顶扣减
        Dim deoAddGirder As New List(Of SolidInfo) '梁扣减
        Dim deoDedGirder As New List(Of SolidInfo) '梁扣减
        Dim deoAddBoard As New List(Of SolidInfo) '板扣减
        Dim deoDedBoard As New List(Of SolidInfo) '板扣减
        Dim deoAddMCD As New List(Of SolidInfo), deoDedMCD As New List(Of SolidInfo)
        Dim deoAddQQ As New List(Of SolidInfo), deoDedQQ As New List(Of SolidInfo)
        Dim deoAddTJX As New List(Of SolidInfo), deoDedTJX As New List(Of SolidInfo)
        Dim deoAddStair As New List(Of SolidInfo), deoDedStair As New List(Of SolidInfo)
        ' All seven splitting calls below share this solid and the same diffBasicSolid collection.
        Dim deoSolidDed As Solid = wqmSolid
        Dim diffBasicSolid As New Collection
        GetInterAndDiffSolid(deoSolidDed, colCrossPole, deoAdd, deoDed, diffBasicSolid, False)
        ' Only the girder split also gets the line graphics and the two girder-end and girder
        ' flags.
        GetInterAndDiffSolidL(deoSolidDed, colCrossGirder, lineGraphy, isDedGirderEnd, isDedGirder, deoAddGirder, deoDedGirder, diffBasicSolid, False)
        GetInterAndDiffSolid(deoSolidDed, colCrossBoard, deoAddBoard, deoDedBoard, diffBasicSolid, False)
        MyBase.GetInterAndDiffSolidMCD(deoSolidDed, colCrossMCD, deoAddMCD, deoDedMCD, diffBasicSolid, False)
        GetInterAndDiffSolid(deoSolidDed, colCrossQQ, deoAddQQ, deoDedQQ, diffBasicSolid, False)
        GetInterAndDiffSolid(deoSolidDed, colCrossTJX, deoAddTJX, deoDedTJX, diffBasicSolid, False)
        GetInterAndDiffSolidStair(deoSolidDed, colCrossStair, deoAddStair, deoDedStair, diffBasicSolid, False)
        ' yRef and xRef are never passed to GetRelativeCoordinate, so axis3D always receives 0 for
        ' both.
        Dim pt0 As Line, yAxis As Line, pt0XYZ As XYZ, yAxisXYZ As XYZ, xyRef As XYZ, yRef As Double = 0, xRef As Double = 0
        Dim xyzRef As String = "XY" '圆柱面展开 '圆柱面展开用逆时针还是顺时针！！！************经验证，都可以
        Dim axis3D As New AxisInformation
        '获取顶面局部坐标
        If TypeOf curFace Is PlanarFace Then
            Dim isZFace = False
            ' The normal is sampled at UV (0.5, 0.5). A Z component within PRECISION of +1 or -1
            ' marks a horizontal face. For example, a downward normal (0,0,-1) gives |-1+1| = 0.
            ' Horizontal faces are flattened without the local axis.
            If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isZFace = True
            End If
            ' If no local coordinate system can be built, nothing is added to any total.
            If CalcGeometry3D.GetRelativeCoordinate(curFace, pt0, yAxis, pt0XYZ, yAxisXYZ, xyRef, xyzRef) = True Then
                axis3D.axisX = pt0 : axis3D.axisY = yAxis
                axis3D.originPt = pt0XYZ : axis3D.vectorX = yAxisXYZ : axis3D.vectorY = xyRef
                axis3D.yRef = yRef : axis3D.xRef = xRef : axis3D.xyzRef = xyzRef
                Dim areaGraphy() As GraphicsWithHole = Nothing
                If isZFace = True Then
                    '转换为局部面积图形
                    CalcTransform.TransformFaceToAreaGraphy(curFace, areaGraphy)
                Else
                    '转换为局部面积图形
                    CalcTransform.TransformFaceToAreaGraphy(curFace, axis3D, areaGraphy)
                End If
                If Not areaGraphy Is Nothing Then
                    For Each areaGra In areaGraphy
                        Dim basicObjOverCol As List(Of BasicOverObjClass1) = Nothing
                        ' Pole, MCD, QQ, TJX and stair pass both a deduct and an add list. Girder
                        ' (2) and board (3) pass only their deduct list. All seven append to the
                        ' same basicObjOverCol.
                        GetAreaGraphyParam(areaGra, curFace, isZFace, deoDed, deoAdd, axis3D, 1, basicObjOverCol)
                        GetAreaGraphyParam(areaGra, curFace, isZFace, deoDedGirder, axis3D, 2, basicObjOverCol)
                        GetAreaGraphyParam(areaGra, curFace, isZFace, deoDedBoard, axis3D, 3, basicObjOverCol)
                        GetAreaGraphyParam(areaGra, curFace, isZFace, deoDedMCD, deoAddMCD, axis3D, 4, basicObjOverCol)
                        GetAreaGraphyParam(areaGra, curFace, isZFace, deoDedQQ, deoAddQQ, axis3D, 5, basicObjOverCol)
                        GetAreaGraphyParam(areaGra, curFace, isZFace, deoDedTJX, deoAddTJX, axis3D, 6, basicObjOverCol)
                        GetAreaGraphyParam(areaGra, curFace, isZFace, deoDedStair, deoAddStair, axis3D, 7, basicObjOverCol)
                        ' A graphic that no crossing element touches contributes nothing.
                        If basicObjOverCol Is Nothing OrElse basicObjOverCol.Count = 0 Then Continue For
                        ' The face graphic itself enters as the priority-0 base. The overlapping
                        ' objects are resolved against it.
                        Dim moduleOB As New BasicOverObjClass1 '墙体
                        moduleOB.priority = 0
                        moduleOB.obj = areaGra
                        Dim lastBasicBObj As List(Of BasicOverObjClass) = Nothing
                        GetModuleOverObj(moduleOB, basicObjOverCol, lastBasicBObj)
                        If lastBasicBObj Is Nothing OrElse lastBasicBObj.Count = 0 Then Continue For
                        '保存到属性上
                        For Each basicObjF In lastBasicBObj
                            ' The area is divided by 1000 twice. For example, a piece whose
                            ' CalcArea is 2,500,000 adds 2.5 to its total.
                            Dim basicArea As Double = basicObjF.obj.CalcArea / 1000 / 1000
                            ' A piece with a priority outside 1 to 7 adds no area, but its id is
                            ' still recorded below.
                            Select Case basicObjF.priority
                                Case 1
                                    poleArea = poleArea + basicArea
                                Case 2 '梁底
                                    girderArea = girderArea + basicArea
                                Case 3 '板底
                                    boardArea = boardArea + basicArea
                                Case 4
                                    mcdArea = mcdArea + basicArea
                                Case 5
                                    qqArea = qqArea + basicArea
                                Case 6
                                    tjxArea = tjxArea + basicArea
                                Case 7
                                    stairArea = stairArea + basicArea
                            End Select
                            '三维验证绘图单元
                            If Not col3DCheckId.Contains(basicObjF.id.ToString) Then
                                col3DCheckId.Add(basicObjF.id, basicObjF.id.ToString)
                            End If
                        Next
                    Next

                Else
                    ' If the face yields no area graphics, the method ends without adding
                    ' anything.
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the MCD overlap of the first side face that has any. The result is in CalcArea's own
    ''' units, with no division by 1000.
    ''' </summary>
    Private Sub GetWMQJMCDArea(ByVal nqmDeco As Element, ByVal colCrossMCD As Collection, ByRef mcdArea As Double)
        ' An empty or null collection returns before the reset below, so mcdArea keeps the
        ' caller's value.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Exit Sub
        ' From here on, mcdArea starts at 0. It stays 0 if no solid or no overlapping face is
        ' found.
        mcdArea = 0
        Dim basicSolid As Solid = CalcGeometry3D.ExtraSolid(nqmDeco)
        If basicSolid Is Nothing Then Exit Sub
        ' Interior side faces come first, then exterior ones. Because the loop stops at the first
        ' face with a nonzero area, this order decides which face is measured.
        Dim curSide As List(Of Reference) = HostObjectUtils.GetSideFaces(nqmDeco, ShellLayerType.Interior)
        curSide.AddRange(HostObjectUtils.GetSideFaces(nqmDeco, ShellLayerType.Exterior))
        Dim diffBasicSolid As Solid = basicSolid '基础体
        Dim diffBasicCol2 As New Collection, deoAdd As New Collection, deoDed As New Collection
        ' Unlike GetDECSubArea, the add and deduct results here are Collections, and only the MCD
        ' split is made.
        MyBase.GetInterAndDiffSolidMCD(diffBasicSolid, colCrossMCD, deoAdd, deoDed, diffBasicCol2, False)
        Dim pt0 As Line, yAxis As Line, pt0XYZ As XYZ, yAxisXYZ As XYZ, xyRef As XYZ, yRef As Double = 0, xRef As Double = 0
        Dim xyzRef As String = "XY" '圆柱面展开 '圆柱面展开用逆时针还是顺时针！！！************经验证，都可以
        Dim axis3D As New AxisInformation
        For Each curRef In curSide
            Dim curArea As Double = 0
            ' A reference that does not resolve to a face is skipped.
            Dim curFace As Face = nqmDeco.GetGeometryObjectFromReference(curRef)
            If curFace Is Nothing Then Continue For
            If TypeOf curFace Is PlanarFace Then
                Dim isZFace = False
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isZFace = True
                End If
                ' A face without a usable local coordinate system is skipped rather than ending
                ' the method.
                If CalcGeometry3D.GetRelativeCoordinate(curFace, pt0, yAxis, pt0XYZ, yAxisXYZ, xyRef, xyzRef) = False Then Continue For
                axis3D.axisX = pt0 : axis3D.axisY = yAxis
                axis3D.originPt = pt0XYZ : axis3D.vectorX = yAxisXYZ : axis3D.vectorY = xyRef
                axis3D.yRef = yRef : axis3D.xRef = xRef : axis3D.xyzRef = xyzRef
                Dim areaGraphy() As GraphicsWithHole = Nothing
                If isZFace = True Then
                    '转换为局部面积图形
                    CalcTransform.TransformFaceToAreaGraphy(curFace, areaGraphy)
                Else
                    CalcTransform.TransformFaceToAreaGraphy(curFace, axis3D, areaGraphy)
                End If
                ' Graphics are flattened as in GetDECSubArea, using the local axis only for
                ' non-horizontal faces.
                If areaGraphy Is Nothing Then Continue For
                For Each areaGra In areaGraphy
                    Dim basicObjOverCol As List(Of BasicOverObjClass1) = Nothing
                    ' Only priority 1 is used here. It carries the MCD deduct and add sets.
                    GetAreaGraphyParam(areaGra, curFace, isZFace, deoDed, deoAdd, axis3D, 1, basicObjOverCol)
                    If basicObjOverCol Is Nothing OrElse basicObjOverCol.Count = 0 Then Continue For
                    Dim moduleOB As New BasicOverObjClass1 '墙体
                    moduleOB.priority = 0
                    moduleOB.obj = areaGra
                    Dim lastBasicBObj As List(Of BasicOverObjClass) = Nothing
                    GetModuleOverObj(moduleOB, basicObjOverCol, lastBasicBObj)
                    If lastBasicBObj Is Nothing OrElse lastBasicBObj.Count = 0 Then Continue For
                    '保存到属性上
                    For Each basicObjF In lastBasicBObj
                        Dim basicArea As Double = basicObjF.obj.CalcArea()
                        ' Pieces of any other priority are ignored for this face's sum.
                        If basicObjF.priority = 1 Then curArea += basicArea
                    Next
                Next
            End If
            ' The first nonzero face replaces mcdArea instead of adding to it. If the interior
            ' face gives 3,000,000 and the exterior face would also give 3,000,000, the result is
            ' 3,000,000, not 6,000,000.
            If curArea <> 0 Then
                mcdArea = curArea
                Exit For
            End If
        Next
    End Sub
End Class
