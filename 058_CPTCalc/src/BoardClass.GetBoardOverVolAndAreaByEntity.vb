' Works out how much of a board's plan outline is shared with columns, walls, beams and other
' boards in a Revit model. Both functions take the same path. They read the board's absolute top
' and bottom heights, turn the members crossing the floor into plan regions, and let an overlap
' routine pick the objects lying over the board. Board-class hits add to a running area and to a
' volume weighted by layer count. A second pass cuts the board outline with holes and subtracts
' board-class hits found in the reduced pieces. The net area is returned, the volume goes out
' through boardVol, and ids that pass the first-pass height test are gathered in col3DCheckId.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Autodesk.Revit.DB
Imports CADLib
Imports CptLib
Imports GraphicsMathLib
Imports System.Math
Imports CPTCalc.PubClass
Imports CPTCalc.BaseClass
Imports Autodesk.Revit.UI
Imports CPTCalc.AdjoinWindowClass
Imports CPTCalc.BearingWallClass
Imports CPTCalc.EaveGutterClass
Imports CPTCalc.BelongCpt
Imports CPTCalc.ColumnClass
Imports CPTCalc.BeamClass
Imports CPTCalc.WallClass
Imports CPTCalc.LintelClass
Imports CPTCalc.FloorClass
Imports CPTCalc.CoverClass
Imports CPTCalc.BedBoardClass
Imports CPTCalc.ParapetClass
Imports CPTCalc.BoardClass
Imports CPTCalc.SpecForm
Imports CPTCalc.ReportClass
Partial Public Class BoardClass
    Inherits BaseGraphy



    ''' <summary>
    ''' 计算模板中与构件重复的面积
    ''' </summary>
    ''' <param name="board">模板对象</param>
    ''' <param name="boardAreaGraphy">模板面域</param>
    ''' <param name="colCrossFloor">穿过楼面的梁或墙的面域</param>
    ''' <param name="isUltra">是否是超高构件</param>
    ''' <param name="ultraCondition">构件超高的条件</param>
    ''' <param name="boardVol">模板体积</param>
    Private Function GetBoardOverVolByEntity(ByVal board As Element, ByVal boardAreaGraphy As GraphicsBlock, ByVal colCrossFloor As Collection,
                                             ByVal twallParam As Collection, ByVal isUltra As Boolean, ByVal ultraCondition As Double,
                                             ByRef boardVol As Double, ByRef col3DCheckId As Collection) As Double
        ' With no crossing members there is nothing to overlap, so the function returns 0 before
        ' boardVol is reset; the caller's boardVol is then left as it was passed in.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return 0
        '算法：用框选中的实体判断，不一样柱子单独处理
        Dim resvol As Double = 0
        ' Reset here so every later exit, including the ultra-height return, hands back zero
        ' volume rather than the caller's old value.
        boardVol = 0
        Dim bUpHeight As Double = 0
        Dim bDownHeight As Double = 0
        ' Fills bUpHeight and bDownHeight with the board's absolute top and bottom; every vertical
        ' test below compares against these two values.
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, bUpHeight, bDownHeight)

        If isUltra = True Then
            ' Cut-off for the ultra case: with zcDownHeight 0 and ultraCondition 3600, a board
            ' whose top is at 3500 gives 3500 <= 3600 and the function returns 0, while a top at
            ' 3700 goes on.
            If bUpHeight <= zcDownHeight + ultraCondition Then
                Return 0
            End If
        End If

        '柱子
        Dim airBase1 As New Collection
        ' Each class name is added with itself as key, so these collections work as lookup sets of
        ' names; columns, walls and beams form the three filters given to the overlap routine.
        airBase1.Add(PropertyDefine1.KColumn, PropertyDefine1.KColumn)
        airBase1.Add(PropertyDefine1.KFrameColumn, PropertyDefine1.KFrameColumn)
        airBase1.Add(PropertyDefine1.KCondenseWallColumn, PropertyDefine1.KCondenseWallColumn)
        airBase1.Add(PropertyDefine1.KBearingWallColumn, PropertyDefine1.KBearingWallColumn)
        '墙
        Dim airBase2 As New Collection
        airBase2.Add(PropertyDefine1.KCurtainWall, PropertyDefine1.KCurtainWall)
        airBase2.Add(PropertyDefine1.KWall, PropertyDefine1.KWall)
        '梁
        Dim airBase3 As New Collection
        airBase3.Add(PropertyDefine1.KBeam, PropertyDefine1.KBeam)
        airBase3.Add(PropertyDefine1.KBearingWallBeam, PropertyDefine1.KBearingWallBeam)
        airBase3.Add(PropertyDefine1.KCurtainWallBeam, PropertyDefine1.KCurtainWallBeam)
        '板
        Dim airBase4 As New Collection
        ' The board class is kept in its own set because only the hole pass of this function hands
        ' it to the overlap routine.
        airBase4.Add(PropertyDefine1.KBoard, PropertyDefine1.KBoard)


        ' Holds the shared plan area that is finally returned; it grows in the first pass and
        ' shrinks in the hole pass.
        Dim wallarea = 0.0#
        '获取柱子的面域
        Dim allCol As Collection = GetLevelAreaGraphy(board, 1, boardAreaGraphy, twallParam, colCrossFloor, Nothing)
        ' When no member region comes back, the first pass is skipped and only the hole pass can
        ' change the totals.
        If allCol IsNot Nothing AndAlso allCol.Count > 0 Then
            ' The board itself becomes the reference object, carrying its outline, height range
            ' and element id, so candidates can be compared against it.
            Dim boardArea As OverObjClass = New OverObjClass()
            boardArea.obj = boardAreaGraphy
            boardArea.upHeight = bUpHeight
            boardArea.downHeight = bDownHeight
            boardArea.id = board.Id.IntegerValue
            Dim overCol As Collection = New Collection()

            '传入的柱子在模板底下，不用计算与底下柱子重合的面积
            For Each curColInGraphy As LevelAreaGraphy In allCol
                Dim curColArea As OverObjClass = New OverObjClass()
                curColArea.obj = curColInGraphy.areaGraphy
                curColArea.holes = curColInGraphy.holes
                curColArea.upHeight = curColInGraphy.upheight
                curColArea.downHeight = curColInGraphy.downheight
                ' Regions without an element get id 0; such entries are skipped below and never
                ' reach col3DCheckId.
                If curColInGraphy.elem Is Nothing Then
                    curColArea.id = 0
                Else
                    curColArea.id = curColInGraphy.elem.Id.IntegerValue
                End If
                overCol.Add(curColArea)
            Next
            Dim ccOverCol As Collection = Nothing
            ' ccOverCol starts as Nothing and is read only after this call, which fills it with
            ' the objects chosen against the board for the column, wall and beam filters.
            GetOverObjWithoutRepeatNew(boardArea, airBase1, airBase2, airBase3, Nothing, Nothing, overCol, ccOverCol) '取得柱墙梁
            If ccOverCol IsNot Nothing AndAlso ccOverCol.Count > 0 Then
                For i As Integer = 1 To ccOverCol.Count
                    Dim overObj = CType(ccOverCol.Item(i), OverObjClass)
                    If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                        Dim countFloor As Integer = 0
                        ' An object counts when IsCross reports a vertical overlap, which also
                        ' sets countFloor, or when its top sits on the board's bottom within
                        ' 0.00001; a bottom of 3000 and a top of 3000.000005 differ by 0.000005
                        ' and pass even if IsCross fails.
                        If (IsCross(bUpHeight, bDownHeight, overObj.upHeight, overObj.downHeight, countFloor) OrElse
                        Math.Abs(bDownHeight - overObj.upHeight) < 0.00001) Then
                            ' Only objects whose class property reads as board change the totals;
                            ' columns, walls and beams found here are recorded for checking but
                            ' add nothing.
                            If ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, PropertyDefine1.KClass) = PropertyDefine1.KBoard Then
                                ' When the object spans more than 1000 in height, the layer count
                                ' from IsCross is replaced by the ply count of its type: one from
                                ' 3000 to 4200 spans 1200 and uses the type's value, one from 3000
                                ' to 3800 keeps countFloor.
                                If Math.Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                    countFloor = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                End If
                                ' Volume is plan area times layers, so an area of 2.0 with
                                ' countFloor 3 adds 6.0; a countFloor left at 0 adds nothing.
                                boardVol += overObj.obj.CalcArea * countFloor
                                ' Only objects starting at or below the board's bottom add to the
                                ' returned area; one starting higher still adds to the volume.
                                If overObj.downHeight <= bDownHeight Then
                                    wallarea += overObj.obj.CalcArea
                                End If
                            End If

                            '明细表计算数据
                            If Not col3DCheckId.Contains(overObj.id.ToString) Then
                                ' Keyed by the id's text, so Contains keeps each element once; the
                                ' caller must supply this collection, as it is used without a null
                                ' test.
                                col3DCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        End If
                    End If
                Next
            End If
        End If
        '从下往上计算,这里需要考虑墙上的洞口
        Dim airBoardHoles As GraphicsBlock() = GetBoardHoleObjs(m_doc, m_app, curEle)
        ' Holes are read from curEle, not from the board argument; for each one GetNotOverGraphy1
        ' overlays it on the full board outline and writes the non-overlapping pieces to notCol.
        Dim notCol As GraphicsBlock() = Nothing
        If Not airBoardHoles Is Nothing Then
            For Each curhole In airBoardHoles
                GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, boardAreaGraphy, curhole, notCol)
            Next
        End If

        Dim overVol = 0.0#
        If Not notCol Is Nothing Then
            For Each curg In notCol
                ' A piece with the same area as the whole board means the hole cut nothing away,
                ' so it is passed over; only pieces reduced by a hole are examined.
                If Not boardAreaGraphy.CalcArea = curg.CalcArea Then   '表面积相同不用计算，不相交的部分
                    overVol += curg.CalcArea
                    ' The reduced piece becomes the reference object for a fresh overlap query,
                    ' keeping the board's heights and id.
                    Dim siDiff As OverObjClass = New OverObjClass()
                    siDiff.obj = curg
                    siDiff.upHeight = bUpHeight
                    siDiff.downHeight = bDownHeight
                    siDiff.id = Board.Id.IntegerValue
                    Dim overCol As Collection = New Collection()

                    '传入的柱子在模板底下，不用计算与底下柱子重合的面积
                    For Each curColInGraphy As LevelAreaGraphy In If(allCol, New Collection())
                        Dim curColArea As OverObjClass = New OverObjClass()
                        curColArea.obj = curColInGraphy.areaGraphy
                        curColArea.upHeight = curColInGraphy.upheight
                        curColArea.downHeight = curColInGraphy.downheight
                        If curColInGraphy.elem Is Nothing Then
                            curColArea.id = 0
                        Else
                            curColArea.id = curColInGraphy.elem.Id.IntegerValue
                        End If
                        overCol.Add(curColArea)
                    Next
                    Dim ccOverCol As Collection = Nothing
                    ' The board class is passed as a fourth filter here, so boards can be returned
                    ' for the piece besides columns, walls and beams.
                    GetOverObjWithoutRepeatNew(siDiff, airBase1, airBase2, airBase3, airBase4, Nothing, overCol, ccOverCol)
                    If ccOverCol IsNot Nothing AndAlso ccOverCol.Count > 0 Then
                        For i As Integer = 1 To ccOverCol.Count
                            Dim overObj = CType(ccOverCol.Item(i), OverObjClass)
                            If ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, PropertyDefine1.KClass) = PropertyDefine1.KBoard Then
                                Dim countFloor As Integer = 0
                                ' There is no touching tolerance in this pass: only a true IsCross
                                ' overlap subtracts, with the same over-1000 ply rule for
                                ' countFloor.
                                If (IsCross(bUpHeight, bDownHeight, overObj.upHeight, overObj.downHeight, countFloor)) Then
                                    If Math.Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        countFloor = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                    End If
                                    ' Mirrors the first-pass addition, so a board counted there
                                    ' and found again inside a reduced piece is taken back out as
                                    ' area times layers.
                                    boardVol -= (overObj.obj.CalcArea * countFloor)
                                    If overObj.downHeight <= bDownHeight Then
                                        wallarea -= overObj.obj.CalcArea
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If

        ' The returned value is the net shared area; the layered volume leaves through boardVol.
        resvol = wallarea
        Return resvol
    End Function

    ''' <summary>
    '''计算模板中与构件重复的面积
    ''' </summary>
    ''' <param name="board">模板对象</param>
    ''' <param name="boardAreaGraphy">模板面域</param>
    ''' <param name="colCrossFloor">穿过楼面的梁墙面域</param>
    ''' <param name="isUltra">构件是否超高</param>
    ''' <param name="ultraCondition">超高条件</param>
    ''' <param name="boardVol">超高体积</param>
    ''' <param name="col3DCheckId">用于检查的id</param>
    Private Function GetBoardOverAreaByEntity(ByVal board As Element, ByVal boardAreaGraphy As GraphicsBlock, ByVal colCrossFloor As Collection,
                                              ByVal twallParam As Collection, ByVal isUltra As Boolean, ByVal ultraCondition As Double,
                                              ByRef boardVol As Double, ByRef col3DCheckId As Collection) As Double
        ' Same early exit, reset and ultra-height check as the volume variant; the two differ only
        ' in the overlap routine of the first pass and the filters of the hole pass.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return 0
        '算法：用框选中的实体判断，不一样柱子单独处理
        Dim resvol As Double = 0
        boardVol = 0
        Dim bUpHeight As Double = 0
        Dim bDownHeight As Double = 0
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, bUpHeight, bDownHeight)

        If isUltra = True Then
            If bUpHeight <= zcDownHeight + ultraCondition Then
                Return 0
            End If
        End If

        '柱子
        Dim airBase1 As New Collection
        airBase1.Add(PropertyDefine1.KColumn, PropertyDefine1.KColumn)
        airBase1.Add(PropertyDefine1.KFrameColumn, PropertyDefine1.KFrameColumn)
        airBase1.Add(PropertyDefine1.KCondenseWallColumn, PropertyDefine1.KCondenseWallColumn)
        airBase1.Add(PropertyDefine1.KBearingWallColumn, PropertyDefine1.KBearingWallColumn)
        '墙
        Dim airBase2 As New Collection
        airBase2.Add(PropertyDefine1.KCurtainWall, PropertyDefine1.KCurtainWall)
        airBase2.Add(PropertyDefine1.KWall, PropertyDefine1.KWall)
        '梁
        Dim airBase3 As New Collection
        airBase3.Add(PropertyDefine1.KBeam, PropertyDefine1.KBeam)
        airBase3.Add(PropertyDefine1.KBearingWallBeam, PropertyDefine1.KBearingWallBeam)
        airBase3.Add(PropertyDefine1.KCurtainWallBeam, PropertyDefine1.KCurtainWallBeam)


        ' Net shared area returned at the end, built in the same two passes as in the volume
        ' variant.
        Dim wallarea = 0.0#
        '获取柱子的面域
        Dim allCol As Collection = GetLevelAreaGraphy(board, 1, boardAreaGraphy, twallParam, colCrossFloor, Nothing)
        If allCol IsNot Nothing AndAlso allCol.Count > 0 Then
            Dim boardArea As OverObjClass = New OverObjClass()
            boardArea.obj = boardAreaGraphy
            boardArea.upHeight = bUpHeight
            boardArea.downHeight = bDownHeight
            boardArea.id = board.Id.IntegerValue
            Dim overCol As Collection = New Collection()

            '传入的柱子在模板底下，不用计算与底下柱子重合的面积
            For Each curColInGraphy As LevelAreaGraphy In allCol
                Dim curColArea As OverObjClass = New OverObjClass()
                curColArea.obj = curColInGraphy.areaGraphy
                ' Member holes go into the first overlap query only; the hole pass below rebuilds
                ' the list without them.
                curColArea.holes = curColInGraphy.holes
                curColArea.upHeight = curColInGraphy.upheight
                curColArea.downHeight = curColInGraphy.downheight
                If curColInGraphy.elem Is Nothing Then
                    curColArea.id = 0
                Else
                    curColArea.id = curColInGraphy.elem.Id.IntegerValue
                End If
                overCol.Add(curColArea)
            Next
            Dim ccOverCol As Collection = Nothing
            ' This pass calls GetOverObjWithoutRepeat instead of the New routine used elsewhere in
            ' this file, with the same column, wall and beam filters.
            GetOverObjWithoutRepeat(boardArea, airBase1, airBase2, airBase3, Nothing, Nothing, overCol, ccOverCol) '取得柱墙梁
            If ccOverCol IsNot Nothing AndAlso ccOverCol.Count > 0 Then
                For i As Integer = 1 To ccOverCol.Count
                    Dim overObj = CType(ccOverCol.Item(i), OverObjClass)
                    ' Entries with id 0 are skipped, so only real elements reach the height test
                    ' and the id list.
                    If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                        Dim countFloor As Integer = 0
                        ' Same rule as above: a vertical overlap from IsCross, or the object's top
                        ' meeting the board's bottom within 0.00001.
                        If (IsCross(bUpHeight, bDownHeight, overObj.upHeight, overObj.downHeight, countFloor) OrElse
                        Math.Abs(bDownHeight - overObj.upHeight) < 0.00001) Then
                            If ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, PropertyDefine1.KClass) = PropertyDefine1.KBoard Then
                                If Math.Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                    countFloor = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                End If
                                ' Adds area times layers, after the same over-1000 ply
                                ' substitution for countFloor.
                                boardVol += overObj.obj.CalcArea * countFloor
                                If overObj.downHeight <= bDownHeight Then
                                    wallarea += overObj.obj.CalcArea
                                End If
                            End If

                            '明细表计算数据
                            If Not col3DCheckId.Contains(overObj.id.ToString) Then
                                ' Ids are recorded only in this first pass, once each, keyed by
                                ' their text; the hole pass adds none.
                                col3DCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        End If
                    End If
                Next
            End If
        End If
        '从下往上计算,这里需要考虑墙上的洞口
        Dim airBoardHoles As GraphicsBlock() = GetBoardHoleObjs(m_doc, m_app, curEle)
        ' Hole pieces come from curEle as in the volume variant, each hole overlaid on the full
        ' board outline.
        Dim notCol As GraphicsBlock() = Nothing
        If Not airBoardHoles Is Nothing Then
            For Each curhole In airBoardHoles
                GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, boardAreaGraphy, curhole, notCol)
            Next
        End If

        Dim overVol = 0.0#
        If Not notCol Is Nothing Then
            For Each curg In notCol
                ' Pieces equal in area to the whole outline are left out, since the hole removed
                ' nothing from them.
                If Not boardAreaGraphy.CalcArea = curg.CalcArea Then   '表面积相同不用计算，不相交的部分
                    overVol += curg.CalcArea
                    Dim siDiff As OverObjClass = New OverObjClass()
                    siDiff.obj = curg
                    siDiff.upHeight = bUpHeight
                    siDiff.downHeight = bDownHeight
                    ' The reduced piece carries the board's id and heights into the overlap query.
                    siDiff.id = Board.Id.IntegerValue
                    Dim overCol As Collection = New Collection()

                    '传入的柱子在模板底下，不用计算与底下柱子重合的面积
                    For Each curColInGraphy As LevelAreaGraphy In If(allCol, New Collection())
                        Dim curColArea As OverObjClass = New OverObjClass()
                        curColArea.obj = curColInGraphy.areaGraphy
                        curColArea.upHeight = curColInGraphy.upheight
                        curColArea.downHeight = curColInGraphy.downheight
                        If curColInGraphy.elem Is Nothing Then
                            curColArea.id = 0
                        Else
                            curColArea.id = curColInGraphy.elem.Id.IntegerValue
                        End If
                        overCol.Add(curColArea)
                    Next
                    Dim ccOverCol As Collection = Nothing
                    ' The fourth filter slot is Nothing here, while the volume variant passes the
                    ' board class in it; results below change the totals only when their class
                    ' reads as board.
                    GetOverObjWithoutRepeatNew(siDiff, airBase1, airBase2, airBase3, Nothing, Nothing, overCol, ccOverCol)
                    If ccOverCol IsNot Nothing AndAlso ccOverCol.Count > 0 Then
                        For i As Integer = 1 To ccOverCol.Count
                            Dim overObj = CType(ccOverCol.Item(i), OverObjClass)
                            If ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, PropertyDefine1.KClass) = PropertyDefine1.KBoard Then
                                Dim countFloor As Integer = 0
                                ' Only a true IsCross overlap subtracts here, without the touching
                                ' tolerance of the first pass.
                                If (IsCross(bUpHeight, bDownHeight, overObj.upHeight, overObj.downHeight, countFloor)) Then
                                    If Math.Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        countFloor = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                    End If
                                    ' Removes area times layers from boardVol, and the plain area
                                    ' from the result when the object starts at or below this
                                    ' board's bottom.
                                    boardVol -= (overObj.obj.CalcArea * countFloor)
                                    If overObj.downHeight <= bDownHeight Then
                                        wallarea -= overObj.obj.CalcArea
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If

        ' Returns the net area; the volume is handed back through the ByRef boardVol.
        resvol = wallarea
        Return resvol
    End Function

End Class
