' Works out how much of one wall's face or volume is taken by other elements that cross it.
' CalcSubLen walks the crossing walls and decides, for each overlap, whether this wall gives way
' there. If it does, it either adds the covered face-line length to its returned total or adds
' overlap area times shared height to the caller's volume. It also records the ids it handled in
' the caller's collections. GetWallAverGirderBoardPlyByEntity reads the colSubVolPole ids that
' CalcSubLen records, then returns the area-weighted average thickness of slabs and main beams
' over the wall face. IsExistAreaGraphy keeps that average from counting one excluded area twice.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports CADLib

Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns the total length of covered face-line pieces to deduct from this wall. It adds
    ''' partial or pole-blocked overlaps to reVol as area times shared height instead, and it never
    ''' resets reVol. The colWallAreaObj, colSubVolPole and col3DCheckId collections grow across the
    ''' loop.
    ''' </summary>
    Private Function CalcSubLen(ByVal wall As Autodesk.Revit.DB.Element, ByVal wallObj As CADLib.GraphicsBlock, _
    ByVal wallObj1 As CADLib.GraphicsBlock, ByVal wallObj2 As CADLib.GraphicsBlock, _
    ByVal curAreaObj As CADLib.GraphicsBlock, ByVal colCrossWall As Collection, _
    ByVal poleObjs() As CADLib.GraphicsBlock, ByRef colWallAreaObj As Collection, _
    ByRef colSubVolPole As Collection, ByRef reVol As Double, ByRef col3DCheckId As Collection) As Double
        ' With no crossing walls nothing is deducted, and reVol and the id collections are left as
        ' they came in.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0
        ' The collection is both read (OrderAreaGraphysByElevation1) and appended to further down,
        ' so it must exist before the loop.
        If colWallAreaObj Is Nothing Then colWallAreaObj = New Collection
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0
        ' Absolute top and bottom of this wall; they bound the overlap height with each crossing
        ' wall and the clipped range used in the pole case.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)

        Dim wallLine As CADLib.PointDouble = Nothing
        Dim wallEle As CADLib.PointDouble = Nothing
        ' Centreline endpoints of this wall, used to detect a shared end with the other wall and
        ' to test whether this wall's ends sit on the other wall's outline.
        MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall).GetBegEndPoint(wallLine, wallEle)
        Dim cpThick As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        ' H1 is compared with the overlap height to tell partial-height overlaps from full ones,
        ' and with H2 when deciding which wall gives way.
        Dim H1 As Integer = GetWallHeight(m_doc, wall)  '墙体高度
        Dim Judgement As New Judgement
        ' Outlines of crossing walls already processed; a later overlap area that lies over one of
        ' them is handled like an overlap with a pole.
        Dim areaGraphyArr() As CADLib.GraphicsBlock = Nothing
        Dim sumLen As Double = 0
        For Each wall2Obj As Autodesk.Revit.DB.Element In colCrossWall
            ' Skips the wall itself and any element that is not a wall.
            If wall2Obj.Id.IntegerValue <> wall.Id.IntegerValue AndAlso TypeOf wall2Obj Is Autodesk.Revit.DB.Wall Then
                Dim upHeight As Integer = 0
                Dim downHeight As Integer = 0
                ' These heights are Integers, so the shared height produced by IsCross below is
                ' whole-numbered as well.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wall2Obj, upHeight, downHeight)
                Dim cpThick2 As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall2Obj)
                Dim height As Integer = 0
                ' IsCross yields the shared vertical height in height; walls whose height ranges
                ' do not meet are ignored.
                If IsCross(wallUpHeight, wallDownHeight, upHeight, downHeight, height) Then
                    Dim H2 As Integer = GetWallHeight(m_doc, wall2Obj)  '墙体高度
                    Dim wall2Line As CADLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall2Obj)
                    If wall2Line IsNot Nothing Then
                        Dim line2Pt1 As CADLib.PointDouble
                        Dim line2Pt2 As CADLib.PointDouble
                        wall2Line.GetBegEndPoint(line2Pt1, line2Pt2)

                        Dim wall2Obj2 As CADLib.GraphicsBlock = GetWallGraphy(wall2Obj) '获取相交墙体Graphy对象
                        ' Without an outline for the other wall no overlap can be computed, so it
                        ' is skipped.
                        If wall2Obj2 Is Nothing Then Continue For

                        ' Start with wallObj as the covered face line; if the other wall's outline
                        ' does not overlay it and GetWallSideObj returns exactly two items, try
                        ' wallObj1 then wallObj2. When neither overlays, wallObj stays.
                        Dim overWallObj As CADLib.GraphicsBlock = wallObj '获取被遮罩的墙线
                        If Not OverlayClass.IsOverGraphy1(wall2Obj2, wallObj) Then
                            Dim cols As Collection = GetWallSideObj(wall2Obj, False)
                            If cols IsNot Nothing AndAlso cols.Count = 2 Then
                                If OverlayClass.IsOverGraphy1(wall2Obj2, wallObj1) Then
                                    overWallObj = wallObj1
                                ElseIf OverlayClass.IsOverGraphy1(wall2Obj2, wallObj2) Then
                                    overWallObj = wallObj2
                                End If
                            End If
                        End If

                        '遮罩墙面线
                        Dim overObjArr() As CADLib.GraphicsBlock = Nothing
                        ' overObjArr receives the pieces of the chosen face line that lie under
                        ' the other wall; their lengths are what may be added to sumLen.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, overWallObj, wall2Obj2, overObjArr)
                        If overObjArr IsNot Nothing Then
                            Dim bIsJHYS As Boolean = False
                            ' bIsJHYS is set when either end of this centreline coincides with
                            ' either end of the other, meaning the two walls meet end to end.
                            If ComponentMath.IsSamePoint(wallLine, line2Pt1) OrElse ComponentMath.IsSamePoint(wallLine, line2Pt2) OrElse _
                            ComponentMath.IsSamePoint(wallEle, line2Pt1) OrElse ComponentMath.IsSamePoint(wallEle, line2Pt2) Then
                                bIsJHYS = True
                            End If
                            Dim isBiggerWall As Boolean = IsBigger(wall, wall2Obj, False)
                            Dim beOnWallExist As Boolean = False
                            Dim onWallExist As Boolean = False

                            ' An end of the other wall lying on the current area's path sets both
                            ' flags; one that only passes LayerObjectClass.IsVisible against the
                            ' area sets onWallExist alone.
                            If OverlayClass.IsOnObjPath(curAreaObj, line2Pt1) OrElse OverlayClass.IsOnObjPath(curAreaObj, line2Pt2) Then
                                beOnWallExist = True
                                onWallExist = True
                            ElseIf LayerObjectClass.IsVisible(curAreaObj, line2Pt1) OrElse LayerObjectClass.IsVisible(curAreaObj, line2Pt2) Then
                                onWallExist = True
                            End If

                            Dim beOnWall2Exist As Boolean = False
                            Dim onWall2Exist As Boolean = False
                            ' Mirror test with the walls swapped: note that here the on-path case
                            ' sets both flags, while the IsVisible case sets only beOnWall2Exist.
                            If OverlayClass.IsOnObjPath(wall2Obj2, wallLine) OrElse OverlayClass.IsOnObjPath(wall2Obj2, wallEle) Then
                                onWall2Exist = True
                                beOnWall2Exist = True
                            ElseIf LayerObjectClass.IsVisible(wall2Obj2, wallLine) OrElse LayerObjectClass.IsVisible(wall2Obj2, wallEle) Then
                                beOnWall2Exist = True
                            End If

                            Dim bIsSameType As Boolean = Judgement.IsSameTypeWall(m_doc, wall2Obj, wall)
                            Dim bIsWall1WallSub As Boolean = True
                            ' Stays True only when both side lines, wallObj1 and wallObj2, pass
                            ' IsLineOverAreaGraphy against the other wall's outline. In the
                            ' full-height case this routes the deduction to length instead of
                            ' volume.
                            If Not OverlayClass.IsLineOverAreaGraphy(wallObj1, wall2Obj2) OrElse Not OverlayClass.IsLineOverAreaGraphy(wallObj2, wall2Obj2) Then
                                bIsWall1WallSub = False
                            End If

                            Dim curAreaObjs() As CADLib.GraphicsBlock = Nothing
                            ' Overlap between the current area and the other wall; with none,
                            ' nothing is deducted and the other wall is not added to
                            ' areaGraphyArr.
                            OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, curAreaObj, wall2Obj2, curAreaObjs)
                            If curAreaObjs IsNot Nothing AndAlso curAreaObjs.Length <> 0 Then
                                Dim areaGraphyCol As New Collection
                                ' One WallOverClass is built per covered line piece, pairing it
                                ' with an overlap area and that area's relevant edges.
                                For Each ObjAreaObj As CADLib.GraphicsBlock In overObjArr
                                    Dim wallOverObj As New WallOverClass '自定义的传递数据类
                                    wallOverObj.overLine = ObjAreaObj
                                    ' Only the first overlap area is paired with each piece,
                                    ' because the loop ends with Exit For after one pass.
                                    For Each objAreaObj2 As CADLib.GraphicsBlock In curAreaObjs
                                        wallOverObj.overArea = objAreaObj2

                                        For Each parConObj As CADLib.GraphicsBlock In CType(objAreaObj2, CADLib.UnionBlock).data
                                            ' Keeps the area's boundary segments that run parallel
                                            ' to the covered face line and lie on the current
                                            ' area's path, growing overSideLine by one slot each
                                            ' time.
                                            If LayerObjectClass.IsParallelObj(parConObj, overWallObj) AndAlso OverlayClass.IsOnObjPath(curAreaObj, parConObj) Then
                                                If wallOverObj.overSideLine Is Nothing Then
                                                    ReDim wallOverObj.overSideLine(0)
                                                Else
                                                    ReDim Preserve wallOverObj.overSideLine(wallOverObj.overSideLine.Length)
                                                End If
                                                wallOverObj.overSideLine(wallOverObj.overSideLine.Length - 1) = parConObj
                                            End If
                                        Next
                                        Exit For
                                    Next
                                    areaGraphyCol.Add(wallOverObj, , , )
                                Next
                                If areaGraphyCol.Count <> 0 Then
                                    For Each wallOverObject As WallOverClass In areaGraphyCol
                                        Dim overLine As CADLib.GraphicsBlock = wallOverObject.overLine
                                        Dim overArea As CADLib.GraphicsBlock = wallOverObject.overArea
                                        Dim isInPole As Boolean = False
                                        ' An overlap that lies over a pole, or over a crossing
                                        ' wall handled earlier in this call, is treated as blocked
                                        ' and goes to the volume branch below.
                                        If Not poleObjs Is Nothing Then
                                            For nPoleInd As Integer = 0 To poleObjs.Length - 1
                                                If OverlayClass.IsOverGraphy(poleObjs(nPoleInd), overArea) Then
                                                    isInPole = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If Not areaGraphyArr Is Nothing Then
                                            For nPoleInd As Integer = 0 To areaGraphyArr.Length - 1
                                                If OverlayClass.IsOverGraphy(areaGraphyArr(nPoleInd), overArea) Then
                                                    isInPole = True
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        Dim len As Double = overLine.CalcLen
                                        ' overObj records the other wall's outline, id and height
                                        ' range; it is kept in colWallAreaObj only when this wall
                                        ' gives way, so later pole overlaps can subtract it.
                                        Dim overObj As New CptLib.OverObjClass
                                        overObj.obj = wall2Obj2
                                        overObj.id = wall2Obj.Id.IntegerValue
                                        overObj.upHeight = upHeight
                                        overObj.downHeight = downHeight
                                        Dim isExFoot As Boolean = False
                                        '多加一些条件判断
                                        If bIsJHYS Then
                                            If bIsSameType Then
                                                If H2 > H1 Then
                                                    isExFoot = True
                                                End If
                                            Else
                                                isExFoot = True
                                            End If
                                        ElseIf LayerObjectClass.IsParallelObj(overWallObj, wall2Line) Then
                                            If bIsSameType Then
                                                If cpThick < cpThick2 Then
                                                    isExFoot = True
                                                ElseIf Math.Abs(cpThick - cpThick2) < 0.00001 Then
                                                    If H1 < H2 Then
                                                        isExFoot = True
                                                    ElseIf Math.Abs(H1 - H2) < 0.00001 AndAlso curEle.Id.IntegerValue < wall2Obj.Id.IntegerValue Then
                                                        isExFoot = True
                                                    End If
                                                End If
                                            Else
                                                isExFoot = True
                                            End If
                                        ElseIf Not beOnWall2Exist AndAlso Not onWallExist Then
                                            If bIsSameType Then
                                                If cpThick < cpThick2 Then
                                                    isExFoot = True
                                                ElseIf Math.Abs(cpThick - cpThick2) < 0.00001 Then
                                                    If H1 < H2 Then
                                                        isExFoot = True
                                                    ElseIf Math.Abs(H1 - H2) < 0.00001 Then
                                                        If isBiggerWall Then
                                                            isExFoot = True
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                isExFoot = True
                                            End If
                                        ElseIf beOnWall2Exist AndAlso Not onWallExist Then
                                            If bIsSameType Then
                                                If H1 <= H2 Then
                                                    isExFoot = True
                                                End If
                                            Else
                                                isExFoot = True
                                            End If
                                        ElseIf onWallExist AndAlso Not beOnWall2Exist Then
                                            If bIsSameType Then
                                                If H1 < H2 Then
                                                    isExFoot = True
                                                End If
                                            Else
                                                isExFoot = True
                                            End If
                                        ElseIf Not onWall2Exist AndAlso beOnWallExist Then
                                            If bIsSameType Then
                                                If H1 <= H2 Then
                                                    isExFoot = True
                                                End If
                                            Else
                                                isExFoot = True
                                            End If
                                        ElseIf onWall2Exist Then
                                            If beOnWallExist Then
                                                If bIsSameType Then
                                                    If cpThick < cpThick2 Then
                                                        isExFoot = True
                                                    ElseIf Math.Abs(cpThick - cpThick2) < 0.00001 Then
                                                        If H1 < H2 Then
                                                            isExFoot = True
                                                        ElseIf Math.Abs(H1 - H2) < 0.00001 Then
                                                            If isBiggerWall Then
                                                                isExFoot = True
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    isExFoot = True
                                                End If
                                            End If
                                        End If

                                        If isExFoot Then
                                            ' Blocked overlap: add area times shared height, then
                                            ' subtract overlaps already recorded in colWallAreaObj
                                            ' whose range crosses the clipped range, so shared
                                            ' volume is not counted twice. For example, 40000 ×
                                            ' 3000 is added and an earlier 10000 area sharing 1000
                                            ' removes 10000 × 1000.
                                            If isInPole Then
                                                Dim areaObjArea As Double = 0
                                                If Not overArea Is Nothing Then areaObjArea = overArea.CalcArea
                                                reVol = reVol + areaObjArea * height

                                                Dim overObjWalls As Collection = OrderAreaGraphysByElevation1(colWallAreaObj)
                                                If Not overObjWalls Is Nothing AndAlso overObjWalls.Count > 0 Then
                                                    Dim curOverArea As New CptLib.OverObjClass
                                                    curOverArea.obj = overArea
                                                    ' Clipped range is the part common to both walls:
                                                    ' the lower of the two tops and the higher of the
                                                    ' two bottoms.
                                                    curOverArea.upHeight = Math.Min(wallUpHeight, upHeight)
                                                    curOverArea.downHeight = Math.Max(wallDownHeight, downHeight)
                                                    curOverArea.id = wall2Obj.Id.IntegerValue
                                                    For Each overAreaCol As Collection In overObjWalls
                                                        Dim overAreaWithoutRepeat As Collection = Nothing

                                                        GetOverObjWithoutRepeat(curOverArea, overAreaCol, overAreaWithoutRepeat)

                                                        If Not overAreaWithoutRepeat Is Nothing AndAlso overAreaWithoutRepeat.Count > 0 Then
                                                            For Each exCurOverArea As CptLib.OverObjClass In overAreaWithoutRepeat
                                                                ' Recorded entries with id 0 carry no element and
                                                                ' are not subtracted.
                                                                If IsDBNull(exCurOverArea.id) OrElse exCurOverArea.id = 0 Then Continue For
                                                                Dim exCurHeight As Integer = 0
                                                                If IsCross(curOverArea.upHeight, curOverArea.downHeight, exCurOverArea.upHeight, exCurOverArea.downHeight, exCurHeight) Then
                                                                    reVol = reVol - exCurOverArea.obj.CalcArea * exCurHeight
                                                                End If
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                                ' Ids in colSubVolPole mark walls whose volume was
                                                ' deducted here; GetWallAverGirderBoardPlyByEntity
                                                ' skips their areas for that reason.
                                                If Not colSubVolPole.Contains(wall2Obj.Id.IntegerValue) Then
                                                    colSubVolPole.Add(wall2Obj.Id.IntegerValue, wall2Obj.Id.IntegerValue, , )
                                                End If
                                            Else
                                                Dim areaObjArea As Double = 0
                                                If Not overArea Is Nothing Then areaObjArea = overArea.CalcArea
                                                ' When the shared height is below this wall's
                                                ' height, the overlap is taken as volume; with H1 =
                                                ' 3000 and height = 1200 the area is multiplied by
                                                ' 1200.
                                                If height < H1 Then
                                                    reVol = reVol + areaObjArea * height
                                                    If Not colSubVolPole.Contains(wall2Obj.Id.IntegerValue) Then
                                                        colSubVolPole.Add(wall2Obj.Id.IntegerValue, wall2Obj.Id.IntegerValue, , )
                                                    End If
                                                Else
                                                    ' Full-height overlap: deduct the covered length
                                                    ' when both side lines are covered. If the other
                                                    ' wall's end is only inside the area, not on its
                                                    ' path, take volume. Otherwise take length.
                                                    If bIsWall1WallSub Then
                                                        sumLen += len
                                                    ElseIf Not beOnWallExist AndAlso onWallExist Then
                                                        reVol = reVol + areaObjArea * height
                                                        If Not colSubVolPole.Contains(wall2Obj.Id.IntegerValue) Then
                                                            colSubVolPole.Add(wall2Obj.Id.IntegerValue, wall2Obj.Id.IntegerValue, , )
                                                        End If
                                                    Else
                                                        sumLen += len
                                                    End If

                                                End If
                                            End If
                                            ' Keyed by the id as a string so each crossing wall is
                                            ' listed once for the 3D check.
                                            If Not col3DCheckId.Contains(wall2Obj.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(wall2Obj.Id.IntegerValue, wall2Obj.Id.IntegerValue.ToString, , )
                                            End If
                                            colWallAreaObj.Add(overObj, , , )
                                        End If
                                    Next

                                    ' The other wall's outline is appended only after all its
                                    ' pieces are handled, so it affects only later crossing walls.
                                    If areaGraphyArr Is Nothing Then
                                        ReDim areaGraphyArr(0)
                                    Else
                                        ReDim Preserve areaGraphyArr(areaGraphyArr.Length)
                                    End If
                                    areaGraphyArr(areaGraphyArr.Length - 1) = wall2Obj2

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Only the length total is returned; volume and id bookkeeping reach the caller through
        ' the ByRef arguments.
        Return sumLen
    End Function

    '获取墙面附属相交梁板的平均厚度
    Private Function GetWallAverGirderBoardPlyByEntity(ByVal wall As Autodesk.Revit.DB.Element, _
    ByVal wallAreaGraphy As CADLib.GraphicsBlock, ByVal xs As Double, _
    ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection, _
    ByVal colSubVolPole As Collection, ByVal poleWallGirderAreaParam As Collection, _
    ByRef girderFormula As String, ByRef col3DCheckId As Collection) As Double
        ' sumPly sums area × thickness for slabs and main beams together, and boardSumPly for
        ' slabs alone; each becomes an average by dividing by the usable wall area.
        Dim sumPly As Double = 0
        Dim girderSumPly As Double = 0
        Dim boardSumPly As Double = 0
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)

        Dim vColLineArea As Collection = Nothing
        ' GetLevelAreaGraphy returns the areas scanned for additions and fills vColLineArea
        ' through ByRef with the areas scanned for subtractions in the second pass.
        Dim vColLineArea1 As Collection = GetLevelAreaGraphy(wall, xs, wallAreaGraphy, poleWallGirderAreaParam, colCrossGirder, colCrossFloor, vColLineArea)
        Dim vColLineArea2 As Collection = OrderAreaGraphysByElevation1(vColLineArea1)
        Dim girderSubAreaSum As Double = 0  '求出所有梁板遮罩部分
        Dim colExistAreaGraphy As New Collection
        If Not vColLineArea2 Is Nothing AndAlso vColLineArea2.Count > 0 Then
            ' The wall's own outline and height range are the reference against which
            ' GetOverObjWithoutRepeat drops repeated overlaps.
            Dim curGirderOverArea As New CptLib.OverObjClass
            curGirderOverArea.obj = wallAreaGraphy
            curGirderOverArea.upHeight = wallUpHeight
            curGirderOverArea.downHeight = wallDownHeight
            curGirderOverArea.id = wall.Id.IntegerValue
            Dim Judgement As New Judgement
            For Each areaGraphyCol As Collection In vColLineArea2
                If areaGraphyCol.Count = 0 Then Continue For
                Dim overAreaWithoutRepeat As Collection = Nothing
                GetOverObjWithoutRepeat(curGirderOverArea, areaGraphyCol, overAreaWithoutRepeat)
                If Not overAreaWithoutRepeat Is Nothing AndAlso overAreaWithoutRepeat.Count > 0 Then
                    For ind As Integer = 1 To overAreaWithoutRepeat.Count
                        Dim exCurOverArea As CptLib.OverObjClass = overAreaWithoutRepeat(ind)
                        If IsDBNull(exCurOverArea.id) OrElse exCurOverArea.id = 0 Then Continue For
                        ' An empty class name means the element is not classified, and the entry
                        ' is skipped by the condition below.
                        Dim strClassName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(exCurOverArea.id)), m_doc, PubConvertClass.Convert1.GetString(4326))
                        Dim exCurHeight As Integer = 0
                        If IsCross(wallUpHeight, wallDownHeight, exCurOverArea.upHeight, exCurOverArea.downHeight, exCurHeight) AndAlso _
                        strClassName <> "" Then
                            If Judgement.IsXJB(strClassName) Then
                                ' When the slab element spans more than 1000 vertically, its type
                                ' thickness replaces the shared height; a slab spanning 3000 with
                                ' a type thickness of 120 contributes area × 120.
                                If Math.Abs(exCurOverArea.upHeight - exCurOverArea.downHeight) > 1000 Then
                                    exCurHeight = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(exCurOverArea.id)))
                                End If

                                Dim areaObjArea As Double = exCurOverArea.obj.CalcArea * exCurHeight
                                sumPly += areaObjArea
                                boardSumPly += areaObjArea
                                If Not col3DCheckId.Contains(exCurOverArea.id.ToString) Then col3DCheckId.Add(exCurOverArea.id, exCurOverArea.id.ToString, , )
                            ElseIf Judgement.IsMainGirder(strClassName) Then '主梁
                                Dim areaObjArea As Double = exCurOverArea.obj.CalcArea * exCurHeight
                                sumPly += areaObjArea
                                girderSumPly += areaObjArea
                                If Not col3DCheckId.Contains(exCurOverArea.id.ToString) Then col3DCheckId.Add(exCurOverArea.id, exCurOverArea.id.ToString, , )
                            Else '非梁板遮罩 矮墙
                                ' Elements that are neither slab nor main beam only shrink the
                                ' denominator, each distinct area once. An id already in
                                ' colSubVolPole is skipped because CalcSubLen deducted its volume.
                                If Not IsExistAreaGraphy(exCurOverArea.obj, colExistAreaGraphy) Then
                                    If Not colSubVolPole.Contains(exCurOverArea.id) Then '如果已经挖过体积，就不再计算柱面积了
                                        girderSubAreaSum += exCurOverArea.obj.CalcArea
                                        colExistAreaGraphy.Add(exCurOverArea.obj, , , )
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        Dim vColLineArea3 As Collection = OrderAreaGraphysByElevation1(vColLineArea)
        If Not vColLineArea3 Is Nothing AndAlso vColLineArea3.Count > 0 Then
            Dim curGirderOverArea As New CptLib.OverObjClass
            curGirderOverArea.obj = wallAreaGraphy
            curGirderOverArea.upHeight = wallUpHeight
            curGirderOverArea.downHeight = wallDownHeight
            curGirderOverArea.id = wall.Id.IntegerValue
            For Each areaGraphyCol As Collection In vColLineArea3
                If areaGraphyCol.Count = 0 Then Continue For
                Dim overAreaWithoutRepeat As Collection = Nothing
                GetOverObjWithoutRepeat(curGirderOverArea, areaGraphyCol, overAreaWithoutRepeat)
                If Not overAreaWithoutRepeat Is Nothing AndAlso overAreaWithoutRepeat.Count > 0 Then
                    For ind As Integer = 1 To overAreaWithoutRepeat.Count
                        Dim exCurOverArea As CptLib.OverObjClass = overAreaWithoutRepeat(ind)
                        ' This pass considers only elements whose class name equals the name given
                        ' by GetString(3796), and removes their area × thickness from both sums.
                        If IsDBNull(exCurOverArea.id) OrElse exCurOverArea.id = 0 OrElse _
                        Not MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(exCurOverArea.id)), m_doc, PubConvertClass.Convert1.GetString(4326)) = PubConvertClass.Convert1.GetString(3796) Then Continue For
                        Dim exCurHeight As Integer = 0
                        If IsCross(wallUpHeight, wallDownHeight, exCurOverArea.upHeight, exCurOverArea.downHeight, exCurHeight) Then
                            ' Same thickness rule as the first pass: a vertical span over 1000
                            ' uses the slab type thickness.
                            If Math.Abs(exCurOverArea.upHeight - exCurOverArea.downHeight) > 1000 Then
                                exCurHeight = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(exCurOverArea.id)))
                            End If
                            Dim areaObjArea As Double = exCurOverArea.obj.CalcArea * exCurHeight
                            sumPly -= areaObjArea
                            boardSumPly -= areaObjArea
                        End If

                    Next
                End If
            Next
        End If
        Dim wallArea As Double = 0  '墙总面积
        Dim girderAverPly As Double = 0  '梁平均厚度
        Dim boardAverPly As Double = 0  '板平均厚度
        wallArea = wallAreaGraphy.CalcArea
        ' Usable area is the wall area minus excluded areas. If it is not positive, both averages
        ' stay 0. For example, area 10,000,000 minus 1,000,000 leaves 9,000,000, and sumPly
        ' 440,000,000 gives 48.89.
        If wallArea - girderSubAreaSum > 0 Then
            girderAverPly = sumPly / (wallArea - girderSubAreaSum)
            ' Only the combined average is clamped at 0; the slab average may still be negative
            ' after the subtraction pass.
            If girderAverPly < 0 Then girderAverPly = 0
            boardAverPly = boardSumPly / (wallArea - girderSubAreaSum)
        End If

        ' The beam share is the combined average minus the slab average; both figures are divided
        ' by 1000 before formatting.
        girderFormula = "板(" & CTDbl(boardAverPly / 1000) & "+梁(" & CTDbl((girderAverPly - boardAverPly) / 1000)
        ' Returns the combined slab-and-beam average, not the beam-only figure.
        Return girderAverPly
    End Function
    '确定求相交梁板时，面积是否重复
    Private Function IsExistAreaGraphy(ByVal curAreaGraphy As CADLib.GraphicsBlock, ByVal colExistAreaGraphy As Collection) As Boolean
        ' Reports whether the area overlays any area already counted, per IsOverGraphy1; with
        ' nothing recorded yet it returns False, so the first area is always counted.
        If colExistAreaGraphy Is Nothing OrElse colExistAreaGraphy.Count = 0 Then Return False
        For Each entAreaGraphy As CADLib.GraphicsBlock In colExistAreaGraphy
            If OverlayClass.IsOverGraphy1(curAreaGraphy, entAreaGraphy) Then Return True
        Next
        Return False
    End Function
End Class
