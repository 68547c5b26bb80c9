' Works out which parts of boards and walls fall inside paired regions, and how much crossing wall
' and pole length lies along a member's midline. GetHJDBoardObj and GetHJDWallObj walk a
' collection of pairs: an area element followed by the board or wall it belongs to. For each pair
' they overlay the element's plan graphics with the area and fill parallel ByRef arrays with the
' overlap pieces. They also collect the element faces that GetNeedDedctionFace1 derives against
' the pair's solid. CalcPoleLen and CalcWallLen add up lengths of crossing poles and walls and
' record each counted element id in the caller's col3DCheckId. All four methods read the shared
' m_doc, and some also read m_app, CurGraphy and rstName.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Creation
Imports CadLib
Imports GraphicsMathLib.ComponentMath
Imports CptLib.OverObjClass

Imports CPTCalc.PubModule
Imports ElevationLib
Imports BaseControlLib
Imports CPTCalc.DataModule
Imports UIFramework
Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Odd items of arrBoardHJD (1-based) are area elements and each following even item is its
    ''' board. BoardObjs and boardElems stay parallel: entry k holds one overlap piece and the board
    ''' it came from. The four scalar outputs are overwritten for every pair that yields overlap, so
    ''' they end up holding the values from the last such pair.
    ''' </summary>
    Private Sub GetHJDBoardObj(ByVal arrBoardHJD As Collection, _
        ByRef BoardObjs() As GraphicsBlock, ByRef boardElems() As Element, _
        ByRef boardTQD As Integer, ByRef boardKSDJ As Integer, ByRef boardMsx As Boolean, ByRef boardHnttype As String, ByRef boardModuleFaceArr As FaceArray)
        ' Both arrays are cleared on every call, even when the input turns out empty, so a caller
        ' never sees pieces left over from a previous run.
        BoardObjs = Nothing
        boardElems = Nothing

        ' On an empty or null collection the method returns before boardModuleFaceArr is
        ' reassigned, so that argument keeps whatever the caller passed in.
        If arrBoardHJD Is Nothing OrElse arrBoardHJD.Count = 0 Then
            Exit Sub
        End If
        boardModuleFaceArr = New FaceArray
        ' Step 2 visits only the area item of each pair. An odd Count would make arrBoardHJD(i +
        ' 1) index past the end on the last step.
        For i As Integer = 1 To arrBoardHJD.Count Step 2
            Dim boardSlabBottomSolid As Solid = Nothing
            Dim areaGraphy As GraphicsBlock = Nothing
            ' For a filled region, the deduction solid is the part of the board that lies between
            ' the board's own absolute heights. Dividing by 304.8 treats those heights as
            ' millimetres and converts them to Revit's internal feet, so 3000 becomes about 9.84.
            If TypeOf arrBoardHJD(i) Is FilledRegion Then
                Dim fillHeightStart As Double = 0
                Dim fillHeightEnd As Double = 0
                Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, arrBoardHJD(i + 1), fillHeightStart, fillHeightEnd)
                Dim hjdSlabSolid As Solid = GetHJDSolid(arrBoardHJD(i), fillHeightStart / 304.8, fillHeightEnd / 304.8)
                boardSlabBottomSolid = GetIntersectSolid(GetSolid(arrBoardHJD(i + 1), ViewDetailLevel.Medium), hjdSlabSolid)
                ' The area graphic for a filled region is taken from the shared CurGraphy instead
                ' of being computed from the element.
                areaGraphy = CurGraphy
            Else
                ' Any area element other than a filled region supplies its own geometry as the
                ' solid and its own area graphic.
                boardSlabBottomSolid = GetSolid(arrBoardHJD(i), ViewDetailLevel.Medium)

                Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, arrBoardHJD(i), areaGraphy)
            End If

            ' A DirectShape can produce several area graphics. Each one is overlaid separately
            ' with the board's bottom area, and every overlap piece is appended.
            If TypeOf arrBoardHJD(i) Is DirectShape Then
                Dim colCurGraphy As Collection = GetDirectShapeHJDAreaObj(arrBoardHJD(i))
                For Each areaGraphy In colCurGraphy
                    Dim BoardbottomObj As GraphicsBlock = GetBoardBottomAreaObj(arrBoardHJD(i + 1))
                    If BoardbottomObj IsNot Nothing Then
                        Dim objBoardArr() As GraphicsBlock = Nothing
                        Call GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, BoardbottomObj, areaGraphy, objBoardArr)
                        If objBoardArr IsNot Nothing Then
                            For n As Integer = 0 To objBoardArr.Length - 1
                                ' The arrays grow by one slot per piece. The first piece creates
                                ' length 1, and later pieces resize to Length + 1 and fill index
                                ' Length - 1. For example, three pieces from one pair leave both
                                ' arrays at length 3, with the same board in all three boardElems
                                ' slots.
                                If BoardObjs Is Nothing Then
                                    ReDim BoardObjs(0)
                                    ReDim boardElems(0)
                                Else
                                    ReDim Preserve BoardObjs(BoardObjs.Length)
                                    ReDim Preserve boardElems(boardElems.Length)
                                End If
                                BoardObjs(BoardObjs.Length - 1) = objBoardArr(n)
                                boardElems(boardElems.Length - 1) = arrBoardHJD(i + 1)
                            Next

                            Dim boardMaterial1 As String = String.Empty
                            ' GetTQD and IsMs run only when overlap was found, so a board without
                            ' overlap leaves the scalar outputs unchanged.
                            Call GetTQD(arrBoardHJD(i + 1), String.Empty, boardTQD, boardKSDJ, boardMaterial1, boardHnttype)
                            boardMsx = IsMs(boardMaterial1)
                        End If
                    End If
                Next
            Else
                ' Pairs with no area graphic, no board bottom area or no overlap are skipped
                ' entirely, and that includes the face collection at the end of the loop.
                If (areaGraphy Is Nothing) = True Then
                    Continue For
                End If
                Dim BoardbottomObj As GraphicsBlock = GetBoardBottomAreaObj(arrBoardHJD(i + 1))

                If BoardbottomObj Is Nothing Then
                    Continue For
                End If

                Dim objBoardArr() As GraphicsBlock = Nothing
                Call GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, BoardbottomObj, areaGraphy, objBoardArr)

                If objBoardArr Is Nothing Then
                    Continue For
                End If

                For n As Integer = 0 To objBoardArr.Length - 1
                    If BoardObjs Is Nothing Then
                        ReDim BoardObjs(0)
                        ReDim boardElems(0)
                    Else
                        ReDim Preserve BoardObjs(BoardObjs.Length)
                        ReDim Preserve boardElems(boardElems.Length)
                    End If
                    BoardObjs(BoardObjs.Length - 1) = objBoardArr(n)
                    boardElems(boardElems.Length - 1) = arrBoardHJD(i + 1)
                Next

                Dim boardMaterial As String = String.Empty
                Call GetTQD(arrBoardHJD(i + 1), String.Empty, boardTQD, boardKSDJ, boardMaterial, boardHnttype)
                boardMsx = IsMs(boardMaterial)
            End If

            ' Each bottom face of the board is passed to GetNeedDedctionFace1 together with the
            ' solid built above, and every face it returns is appended to boardModuleFaceArr.
            Dim curBoardFaceList As List(Of Face) = CalcGeometry3D.GetHostObjectBottomListFace(arrBoardHJD(i + 1))
            For Each curboardface As Face In curBoardFaceList
                For Each curModuleFace As Face In GetNeedDedctionFace1(curboardface, boardSlabBottomSolid)
                    boardModuleFaceArr.Append(curModuleFace)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' This uses the same pair layout as GetHJDBoardObj, but here the even item is a wall. The four
    ''' arrays grow by exactly one slot per accepted wall, not per piece, and only the first overlap
    ''' piece of each line is kept. So index k of WallObjs, Wallobjs1, WallObjs2 and walls always
    ''' refers to the same wall.
    ''' </summary>
    Private Sub GetHJDWallObj(ByVal arrTwallHJD As Collection, _
       ByRef WallObjs() As GraphicsBlock, ByRef Wallobjs1() As GraphicsBlock, _
       ByRef WallObjs2() As GraphicsBlock, ByRef walls() As Element, _
       ByRef wallTQD As Integer, ByRef wallKSDJ As Integer, ByRef wallMsx As Boolean, ByRef wallHnttype As String, ByRef wallModuleFaceArr As FaceArray)
        ' Only WallObjs and walls are cleared here. The growth step below sizes all four arrays
        ' from their own current lengths.
        WallObjs = Nothing
        walls = Nothing


        If arrTwallHJD Is Nothing OrElse arrTwallHJD.Count = 0 Then
            Exit Sub
        End If
        wallModuleFaceArr = New FaceArray
        For i As Integer = 1 To arrTwallHJD.Count Step 2
            Dim wallBottomSolid As Solid = Nothing
            Dim areaGraphy As GraphicsBlock = Nothing
            ' Filled regions take their deduction solid from the wall cut between the wall's
            ' absolute heights, converted from millimetres to feet. Other area elements use their
            ' own solid.
            If TypeOf arrTwallHJD(i) Is FilledRegion Then
                Dim fillHeightStart As Double = 0
                Dim fillHeightEnd As Double = 0
                Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, arrTwallHJD(i + 1), fillHeightStart, fillHeightEnd)
                Dim hjdSlabSolid As Solid = GetHJDSolid(arrTwallHJD(i), fillHeightStart / 304.8, fillHeightEnd / 304.8)
                wallBottomSolid = GetIntersectSolid(GetSolid(arrTwallHJD(i + 1), ViewDetailLevel.Medium), hjdSlabSolid)
                areaGraphy = CurGraphy
            Else
                wallBottomSolid = GetSolid(arrTwallHJD(i), ViewDetailLevel.Medium)

                Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, arrTwallHJD(i), areaGraphy)
            End If
            If areaGraphy Is Nothing Then
                Continue For
            End If
            ' The wall is overlaid as a line, not as an area, so the overlap pieces are line
            ' segments inside the area graphic.
            Dim wallBottomLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, arrTwallHJD(i + 1))


            Dim objWallArr() As GraphicsBlock = Nothing
            Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallBottomLine, areaGraphy, objWallArr)

            ' Walls with no overlap, or without exactly two side lines from GetWallSideObj, are
            ' dropped before any array grows. Because of this, every stored entry has both side
            ' overlays computed.
            If objWallArr Is Nothing Then
                Continue For
            End If

            Dim colWallSide As Collection = GetWallSideObj(arrTwallHJD(i + 1), False) '墙双侧抹灰的线 
            Dim objWallsides1() As GraphicsBlock = Nothing
            Dim objWallsides2() As GraphicsBlock = Nothing
            If colWallSide IsNot Nothing AndAlso colWallSide.Count = 2 Then
                ' wallBottomLine is reused to hold each side line in turn. Its first value is no
                ' longer needed after objWallArr has been computed.
                wallBottomLine = colWallSide(1)
                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallBottomLine, areaGraphy, objWallsides1)
                wallBottomLine = colWallSide(2)
                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallBottomLine, areaGraphy, objWallsides2)

            Else
                Continue For
            End If
            If WallObjs Is Nothing Then
                ReDim WallObjs(0)
                ReDim Wallobjs1(0)
                ReDim WallObjs2(0)
                ReDim walls(0)
            Else
                ReDim Preserve WallObjs(WallObjs.Length)
                ReDim Preserve Wallobjs1(Wallobjs1.Length)
                ReDim Preserve WallObjs2(WallObjs2.Length)
                ReDim Preserve walls(walls.Length)
            End If
            If objWallArr IsNot Nothing Then

                WallObjs(WallObjs.Length - 1) = objWallArr(0)
            Else
                WallObjs(WallObjs.Length - 1) = Nothing

            End If
            ' A side line that does not reach into the area leaves a Nothing entry. This keeps the
            ' side arrays aligned with walls rather than shortening them.
            If objWallsides1 IsNot Nothing Then
                Wallobjs1(Wallobjs1.Length - 1) = objWallsides1(0)
            Else
                Wallobjs1(Wallobjs1.Length - 1) = Nothing
            End If
            If objWallsides2 IsNot Nothing Then
                WallObjs2(WallObjs2.Length - 1) = objWallsides2(0)
            Else
                WallObjs2(WallObjs2.Length - 1) = Nothing
            End If
            walls(walls.Length - 1) = arrTwallHJD(i + 1)
            Dim wallMaterial1 As String = String.Empty
            ' As with boards, the scalar outputs take the values of the last wall that was
            ' accepted.
            Call GetTQD(arrTwallHJD(i + 1), String.Empty, wallTQD, wallKSDJ, wallMaterial1, wallHnttype)
            wallMsx = IsMs(wallMaterial1)

            ' The side faces of every accepted wall are filtered against wallBottomSolid and
            ' accumulated in wallModuleFaceArr.
            Dim colCurFaces As Collection = CalcGeometry3D.GetWallSideFaces(arrTwallHJD(i + 1))
            For Each curFace As Face In colCurFaces
                For Each curModuleFace As Face In GetNeedDedctionFace1(curFace, wallBottomSolid)
                    wallModuleFaceArr.Append(curModuleFace)
                Next
            Next
        Next


    End Sub
    ''' <summary>
    ''' Returns the integer total of GetPoleLen over the poles that cross the girder midline. Each
    ''' pole with a nonzero length appends its point graphic to PoleObj, adds its id to col3DCheckId
    ''' and adds an OverObjClass entry to objParam. PoleObj is extended, not reset, so pieces from
    ''' earlier calls are kept.
    ''' </summary>
    Private Function CalcPoleLen(ByVal colCrossKQPole As Collection, ByVal girderElem As Element, ByVal griderMidLine As GraphicsBlock, ByRef PoleObj() As GraphicsBlock, ByRef objParam As Collection, ByRef col3DCheckId As Collection) As Integer
        Dim polelenSum As Integer = 0
        If colCrossKQPole Is Nothing OrElse colCrossKQPole.Count = 0 Then
            Return 0
        End If

        Dim judge As New Judgement
        For Each pole As Element In colCrossKQPole
            ' Poles for which IsGZZ is true contribute nothing and are not recorded.
            If judge.IsGZZ(PubModule.m_doc, pole) = True Then
                Continue For
            End If
            Dim polehStart As Integer = 0
            Dim polehEnd As Integer = 0

            ' The pole's absolute heights are fetched only so they can be stored in the
            ' OverObjClass entry below.
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, pole, polehStart, polehEnd)
            Dim polePointObj As GraphicsBlock = Nothing
            Dim PoleLen As Integer = GetPoleLen(pole, griderMidLine, polePointObj)
            ' A zero length means the pole does not count. Such poles add no length, graphic, id
            ' or OverObjClass entry.
            If PoleLen <> 0 Then
                polelenSum = polelenSum + PoleLen
                If PoleObj Is Nothing Then
                    ReDim PoleObj(0)
                Else
                    ReDim Preserve PoleObj(PoleObj.Length)
                End If
                PoleObj(PoleObj.Length - 1) = polePointObj
                ' The id string is used as the Collection key. The Contains check avoids the
                ' ArgumentException that VB Collection.Add throws on a duplicate key when a pole
                ' is met again.
                If col3DCheckId.Contains(pole.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                End If
                Dim sParam As New CptLib.OverObjClass
                sParam.obj = polePointObj
                sParam.id = pole.Id.IntegerValue
                ' The start height goes to upHeight and the end height to downHeight.
                sParam.upHeight = polehStart
                sParam.downHeight = polehEnd
                objParam.Add(sParam)
            End If
        Next

        Return polelenSum

    End Function

    ''' <summary>
    ''' 计算墙长度
    ''' </summary>
    ''' <param name="colCrossWall">相交的墙集合</param>
    ''' <param name="wall">墙图元</param>
    ''' <param name="wallMidLine">墙中线</param>
    ''' <param name="PoleObjs">柱子集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcWallLen(ByVal colCrossWall As Collection, ByVal wall As Element, ByVal wallMidLine As GraphicsBlock, ByVal PoleObjs() As GraphicsBlock, ByRef col3DCheckId As Collection) As Double
        Dim wallLenSum As Double = 0
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Return 0
        End If
        Dim judge As New Judgement
        Dim wall_hStart As Integer = 0
        Dim wall_hEnd As Integer = 0
        ' This wall's height range is read once and compared with every cross wall through
        ' IsCross.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wall_hStart, wall_hEnd)

        Dim wallLen As Double = 0
        Dim wallMidRect As GraphicsBlock = GetWallMidlineObj(wall)
        Dim wallGraphy As GraphicsBlock = GetWallGraphy(wall)

        Dim wallType As String = MemoryProperDataClass.GetComponentClassName(wall, m_doc, rstName)
        Dim hmidRectStart As CadLib.PointDouble = Nothing
        Dim hmidRectEnd As CadLib.PointDouble = Nothing
        ' The end points of this wall's mid rectangle are used below to tell whether the two walls
        ' share an end, or whether one wall ends inside the other.
        wallMidRect.GetBegEndPoint(hmidRectStart, hmidRectEnd)

        For Each crossWall As Element In colCrossWall
            ' The wall itself may appear in colCrossWall and is skipped by id.
            If crossWall.Id.IntegerValue <> wall.Id.IntegerValue Then
                Dim crosswall_hStart As Integer = 0
                Dim crosswall_hEnd As Integer = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, crossWall, crosswall_hStart, crosswall_hEnd)
                Dim crossHeight As Integer = 0
                If IsCross(wall_hStart, wall_hEnd, crosswall_hStart, crosswall_hEnd, crossHeight) = False Then
                    Continue For
                End If
                Dim crossWallGraphy As GraphicsBlock = GetWallGraphy(crossWall)
                If crossWallGraphy Is Nothing Then
                    Continue For
                End If

                Dim objCrossWallArr() As GraphicsBlock = Nothing
                ' The pieces are the parts of this wall's midline that fall inside the cross
                ' wall's graphic. Each piece is measured on its own.
                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallMidLine, crossWallGraphy, objCrossWallArr)
                If objCrossWallArr Is Nothing Then
                    Continue For
                End If

                For Each objCrossWall As GraphicsBlock In objCrossWallArr
                    Dim crosswallindex As Integer = 0
                    Dim crosswallsubLen As Double = 0
                    If PoleObjs IsNot Nothing Then


                        ' A VB For loop that runs to completion leaves crosswallindex at
                        ' PoleObjs.Length. Exit For leaves it lower, and the check after the loop
                        ' relies on that difference.
                        For crosswallindex = 0 To PoleObjs.Length - 1
                            ' A piece that lies fully inside any pole is skipped entirely. Partial
                            ' intersections found before that pole have already been added to
                            ' crosswallsubLen, but they are discarded because the piece is
                            ' skipped.
                            If GraphicsMathLib.LayerObjectClass.IsFullContain(PoleObjs(crosswallindex), objCrossWall) = True Then
                                Exit For
                            End If
                            '不完全包含  只是相交
                            Dim colIntersection As New Collection
                            ' LineArea returns the clipped segment as four coordinates (x1, y1,
                            ' x2, y2). Its length is added to the deduction for this piece.
                            If GraphicsMathLib.ComponentMath.LineArea(objCrossWall, PoleObjs(crosswallindex), colIntersection) Then
                                crosswallsubLen += MathClass.CalcDistance(CDbl(colIntersection.Item(1)), CDbl(colIntersection.Item(2)), CDbl(colIntersection.Item(3)), CDbl(colIntersection.Item(4)))
                            End If


                        Next

                        If crosswallindex < PoleObjs.Length Then
                            Continue For
                        End If
                    End If
                    ' For example, a 600 piece with 200 of it inside a pole counts as 400. A piece
                    ' whose poles cover its whole length, or more, counts as nothing.
                    wallLen = objCrossWall.CalcLen
                    '假如这个墙的长度 <=0那么该墙不计算（因为这个墙已经被柱子包含）
                    If wallLen - crosswallsubLen <= 0 Then
                        Continue For
                    End If
                    ' CInt rounds half to even, so 400.5 becomes 400 and 401.5 becomes 402.
                    wallLen = CInt(wallLen - crosswallsubLen)
                    Dim crosswallMidRect As GraphicsBlock = GetWallMidlineObj(crossWall)
                    Dim hmidRectCStart As CadLib.PointDouble = Nothing
                    Dim hmidRectCEnd As CadLib.PointDouble = Nothing
                    crosswallMidRect.GetBegEndPoint(hmidRectCStart, hmidRectCEnd)


                    Dim crosswallType As String = MemoryProperDataClass.GetComponentClassName(crossWall, m_doc, rstName)

                    '要么都是L或者U  要么都是H 要么 一个是Q一个是H    
                    If GraphicsMathLib.ComponentMath.IsSamePoint(hmidRectCStart, hmidRectStart) = False AndAlso _
                        GraphicsMathLib.ComponentMath.IsSamePoint(hmidRectCEnd, hmidRectStart) = False AndAlso _
                        GraphicsMathLib.ComponentMath.IsSamePoint(hmidRectCStart, hmidRectEnd) = False AndAlso _
                        GraphicsMathLib.ComponentMath.IsSamePoint(hmidRectCEnd, hmidRectEnd) = False Then
                        ' This point is reached only when the two mid rectangles share none of
                        ' their four end points. The first branch applies when the IsVisible test
                        ' holds for either end of this wall against the cross wall's graphic.
                        If GraphicsMathLib.LayerObjectClass.IsVisible(crossWallGraphy, hmidRectStart) = True OrElse GraphicsMathLib.LayerObjectClass.IsVisible(crossWallGraphy, hmidRectEnd) = True Then
                            ' Type pairs that match none of these four tests add nothing in this
                            ' branch.
                            If (IsTWall(wall) AndAlso IsTWall(crossWall)) OrElse (IsQWall(wall) AndAlso IsQWall(crossWall)) OrElse
                                (IsQWall(wall) AndAlso IsTWall(crossWall)) OrElse
                                (wallType = crosswallType) Then
                                '统计W墙同路径 平行 不同的墙 (凡是同路径 平行的相同墙）
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(wallMidRect, crosswallMidRect) = False Then

                                    ' A cross wall that is not parallel to this wall is always
                                    ' counted.
                                    wallLenSum = wallLenSum + wallLen
                                    If col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                    End If
                                Else
                                    ' Among parallel walls of the same type, the piece counts when
                                    ' the cross wall is thicker and is dropped when it is thinner.
                                    If judge.IsSameTypeWall(PubModule.m_doc, crossWall, wall) = True Then
                                        If MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, crossWall) > MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wall) Then
                                            wallLenSum = wallLenSum + wallLen
                                            If col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                            End If
                                        ElseIf MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, crossWall) = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wall) Then
                                            ' When thickness is equal, the piece is counted only
                                            ' when the cross wall has the smaller id. Comparing
                                            ' two such walls from either side therefore counts the
                                            ' shared length once.
                                            If crossWall.Id < wall.Id Then
                                                wallLenSum = wallLenSum + wallLen
                                                If col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) = False Then
                                                    col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        End If

                                    Else
                                        ' Parallel walls of different types are always counted.
                                        wallLenSum = wallLenSum + wallLen
                                        If col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(wallGraphy, hmidRectCStart) = False AndAlso GraphicsMathLib.LayerObjectClass.IsVisible(wallGraphy, hmidRectCEnd) = False Then
                            ' The ElseIf is reached when the IsVisible test fails for both ends of
                            ' the cross wall's mid rectangle against this wall's graphic. If
                            ' either end passes that test, nothing is added.
                            If (IsTWall(wall) AndAlso IsTWall(crossWall)) OrElse (IsQWall(wall) AndAlso IsQWall(crossWall)) OrElse (wallType = crosswallType) Then
                                '统计W墙同路径 平行 不同的墙 （都是工字型） （两端没有任何联系，但是路径相同必须是同一种墙，而且墙宽度小的不计算，长度不写）
                                '第一种情况，长度不一致，（长度大的统计，另一个不统计）
                                '第二种情况，长度一致 宽度不一致（宽度小的统计，另一个不统计）

                                '第三种情况 全部一致(那么按照id大小 id小的统计数量，另一个不统计（墙长度 和平行不平行无关）））

                                Dim biggerFlag As Boolean = False
                                ' For matching types, IsBigger alone decides whether the piece
                                ' counts. Its flag output is not used here.
                                If IsBigger(wall, crossWall, biggerFlag) = True Then
                                    wallLenSum = wallLenSum + wallLen

                                    If col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                    End If
                                End If

                            Else
                                ' Cross walls whose type does not match are counted without any
                                ' size comparison.
                                wallLenSum = wallLenSum + wallLen
                                If col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) = False Then
                                    col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' The function returns 0 when colCrossWall is empty, and also when no piece passes the
        ' filters.
        Return wallLenSum
    End Function


End Class
