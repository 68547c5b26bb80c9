' Finds, for one decoration board in a Revit model, the walls and boards that sit along its edges
' and collects per-edge wall measurements for area calculation. GetWMQJParam walks the board's
' bottom edges, or its top edges when it has none. For each edge it asks
' GetAreaDecorateEachLineRelationWall for walls of the fixed material class at the edge height.
' When none match and the fsHeight/isP test allows it, it falls back to
' GetAreaDecorateEachLineRelationWall1 over colWall. Rectangular walls yield eight-value groups,
' merged by height into outqjParam, while other walls yield length/opening-area pairs in
' outYXqjParam. GetTPRelationBoard and GetWMRelationBoard separately pick candidate boards by
' matching edge heights and by overlap with the shared CurGraphy; Revit lengths are in feet and
' are multiplied by 304.8 to compare in millimetres.
Imports System.Windows.Forms

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Electrical
Imports System.Math
Imports System.Object
Imports System.String

Imports CadLib
Imports CpyRoomFinish
Imports System.Collections.Generic


Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
#Region "分户墙内侧面积计算函数"
    ''' <summary>
    ''' 获取当前分户墙一个面的同层关联装饰板
    ''' </summary>
    Private Function GetTPRelationBoard(colCrossFloor As Collection, wmElem As Element) As List(Of Element)
        ' Returns the boards from colCrossFloor whose bottom edges lie at the level of wmElem's
        ' lowest bottom-edge point and whose outline overlaps CurGraphy. An empty list comes back
        ' when there are no candidates or wmElem has no bottom edges.
        Dim resBoardList As New List(Of Element)
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            Return resBoardList
        End If
        Dim boardBottomEdge = BoardClass.GetBoardBottomEdge(m_doc, m_app, wmElem)
        If boardBottomEdge Is Nothing OrElse boardBottomEdge.Count = 0 Then
            Return resBoardList
        End If
        ' Starting at Double.MaxValue lets the first endpoint Z always replace it; after the loop
        ' this is the lowest Z, in feet, over every endpoint of wmElem's bottom edges.
        Dim wallHeight As Double = Double.MaxValue
        If boardBottomEdge IsNot Nothing Then
            For i = 1 To boardBottomEdge.Count
                Dim curCurve As Curve = boardBottomEdge.Item(i)

                wallHeight = Min(wallHeight, curCurve.GetEndPoint(0).Z)
                wallHeight = Min(wallHeight, curCurve.GetEndPoint(1).Z)

            Next i
        End If
        For Each eachBoard As Element In colCrossFloor
            Dim boardList = BoardClass.GetBoardBottomEdge(m_doc, m_app, eachBoard)
            If boardList Is Nothing OrElse boardList.Count = 0 Then Continue For
            For i = 1 To boardList.Count
                Dim curCurve As Curve = boardList.Item(i)
                ' Each candidate edge is judged by its own lower endpoint, so a sloped edge counts
                ' at its lowest point.
                Dim curHeight As Double = Double.MaxValue
                curHeight = Min(curHeight, curCurve.GetEndPoint(0).Z)
                curHeight = Min(curHeight, curCurve.GetEndPoint(1).Z)
                ' Z values are in feet; multiplying by 304.8 gives millimetres before the
                ' comparison with DedMcmPRECISION. Example: two levels 0.01 ft apart differ by
                ' 3.048 mm, which passes a tolerance of 5.
                If Math.Abs(wallHeight - curHeight) * 304.8 < DedMcmPRECISION Then
                    Dim TopGraphy As GraphicsBlock = Nothing
                    ' The overlap test uses the outline built from all of the candidate's bottom
                    ' edges, not only the edge that matched the height.
                    Graphics2DLib.Graphics2D.GetGraphyByObjCol(boardList, TopGraphy)
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(TopGraphy, CurGraphy) Then
                        resBoardList.Add(eachBoard)
                        ' Leaving after the first matching edge means each board is added at most
                        ' once.
                        Exit For
                    End If
                End If
            Next
        Next
        Return resBoardList
    End Function
    ''' <summary>
    ''' 分户墙获取当前分户墙的同层关联的装饰板
    ''' </summary>
    Private Function GetWMRelationBoard(colCrossFloor As Collection, wmElem As Element) As List(Of Element)
        ' Works like GetTPRelationBoard, except that candidates are judged by their top edges. The
        ' boards kept are therefore those whose top edge meets the level of wmElem's lowest
        ' bottom-edge point and whose outline overlaps CurGraphy.
        Dim resBoardList As New List(Of Element)
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            Return resBoardList
        End If
        Dim boardBottomEdge = BoardClass.GetBoardBottomEdge(m_doc, m_app, wmElem)
        If boardBottomEdge Is Nothing OrElse boardBottomEdge.Count = 0 Then
            Return resBoardList
        End If
        Dim wallHeight As Double = Double.MaxValue
        If boardBottomEdge IsNot Nothing Then
            For i = 1 To boardBottomEdge.Count
                Dim curCurve As Curve = boardBottomEdge.Item(i)
                wallHeight = Min(wallHeight, curCurve.GetEndPoint(0).Z)
                wallHeight = Min(wallHeight, curCurve.GetEndPoint(1).Z)
            Next i
        End If
        For Each eachBoard As Element In colCrossFloor
            ' Top edges here, in contrast to the bottom edges used in GetTPRelationBoard.
            Dim boardList = BoardClass.GetBoardTopEdge(m_doc, m_app, eachBoard)
            If boardList Is Nothing OrElse boardList.Count = 0 Then Continue For
            For i = 1 To boardList.Count
                Dim curCurve As Curve = boardList.Item(i)
                Dim curHeight As Double = Double.MaxValue
                curHeight = Min(curHeight, curCurve.GetEndPoint(0).Z)
                curHeight = Min(curHeight, curCurve.GetEndPoint(1).Z)
                ' Same millimetre tolerance test as in GetTPRelationBoard.
                If Math.Abs(wallHeight - curHeight) * 304.8 < DedMcmPRECISION Then
                    Dim TopGraphy As GraphicsBlock = Nothing
                    Graphics2DLib.Graphics2D.GetGraphyByObjCol(boardList, TopGraphy)
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(TopGraphy, CurGraphy) Then
                        resBoardList.Add(eachBoard)
                        Exit For
                    End If
                End If
            Next
        Next
        Return resBoardList
    End Function
    ''' <summary>
    ''' 获取当前装饰板各边关联分户墙的墙体参数
    ''' </summary>
    Private Sub GetWMQJParam(colCrossWMQJ As Collection, colCrossPole As Collection, isDedMCD As Boolean,
                             isAddMcdSide As Boolean, isAddPoleSide As Boolean, DedMcmPRECISION As Double,
                             graphy As GraphicsBlock, ByRef outqjParam As Collection, ByRef outYXqjParam As Collection,
                             curElem As Element, ByRef col3DCheckId As Collection, ByRef colQJId As Collection,
                             isP As Boolean, fsHeight As Double, FSHeightCondition As Double)
        ' qjParam gathers raw eight-value groups, one per rectangular wall per edge, before they
        ' are merged by height. The two output collections are replaced on every call, whereas
        ' colQJId and col3DCheckId are only added to and so accumulate across calls.
        Dim qjParam As New Collection
        outqjParam = New Collection
        outYXqjParam = New Collection
        ' Falls back to the top edges when the board has no bottom edges, so a board described
        ' only by top edges is still measured.
        Dim boardLines As Collection = BoardClass.GetBoardBottomEdge(m_doc, m_app, curElem)
        If boardLines Is Nothing OrElse boardLines.Count = 0 Then
            boardLines = BoardClass.GetBoardTopEdge(m_doc, m_app, curElem)
        End If

        If boardLines IsNot Nothing AndAlso boardLines.Count <> 0 Then
            For i = 1 To boardLines.Count
                Dim curCurve As Curve = boardLines.Item(i)
                Dim crossQJWs = GetAreaDecorateEachLineRelationWall(colCrossWMQJ, curCurve)
                Dim tpQjLen As Double = 0
                ' The single edge is wrapped in a collection so it can be turned into a
                ' GraphicsBlock (dedMCDGraphy), which is then intersected with each wall outline.
                Dim editLine As New Collection
                Dim dedMCDGraphy As GraphicsBlock = Nothing
                If TypeOf curCurve Is Line Then
                    editLine.Add(CType(curCurve, Line))
                Else
                    editLine.Add(CType(curCurve, Arc))
                End If
                If editLine.Count > 0 Then Graphics2DLib.Graphics2D.GetGraphyByObjCol(editLine, dedMCDGraphy)

                If crossQJWs IsNot Nothing AndAlso crossQJWs.Count > 0 Then
                    For Each curQJW As Element In crossQJWs
                        ' colQJId is keyed by the id string, so a wall touched by several edges is
                        ' recorded once; non-rectangular walls are recorded as well.
                        If Not colQJId.Contains(curQJW.Id.IntegerValue.ToString) Then
                            colQJId.Add(curQJW.Id.IntegerValue, curQJW.Id.IntegerValue.ToString)
                        End If

                        Dim wLength As Double = 0
                        ' IsRectangularWall also returns the wall length in wLength, which the
                        ' non-rectangular branch reports.
                        If IsRectangularWall(m_doc, curQJW, wLength, 0) Then
                            Dim wallHeight As Integer = 0
                            Dim qjGraphy = GetWallGraphy(curQJW)
                            Dim preWallArr As GraphicsBlock() = Nothing
                            ' preWall is the first piece of the edge that overlaps the wall
                            ' outline; its CalcLen, stored next, is the length of edge shared with
                            ' this wall.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, dedMCDGraphy, qjGraphy, preWallArr)
                            Dim preWall As GraphicsBlock = Nothing
                            If preWallArr IsNot Nothing Then preWall = preWallArr(0)
                            ' Slot 1 of the group: the overlap length.
                            qjParam.Add(preWall.CalcLen)

                            ' Slot 2: the wall's height, held in an Integer.
                            wallHeight = GetWallHeight(m_doc, curQJW)
                            qjParam.Add(wallHeight)
                            Dim checkId As New QM3DCheckIdClass


                            ' Slot 3: column side length from CalcColumeSideLenWMQJ. tpQjLen is
                            ' reset only per edge, so when isAddPoleSide is False the slot holds
                            ' 0.
                            If isAddPoleSide = True Then
                                tpQjLen = CalcColumeSideLenWMQJ(curQJW, preWall, colPole, colRoom, colWall, colCrossWMQJ, checkId)
                            End If

                            qjParam.Add(tpQjLen)
                            Dim wmPly As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curQJW)

                            Dim wallSPir As CadLib.PointDouble = New CadLib.PointDouble
                            Dim wallEPir As CadLib.PointDouble = New CadLib.PointDouble
                            BaseGraphy.GetWallMidlineObj(curQJW).GetBegEndPoint(wallSPir, wallEPir)
                            ' preWall is passed to GetMoveObj with half the wall thickness from
                            ' its type and the midline start point before it is handed to
                            ' GetWalllByfloorGroud1.
                            GraphicsMathLib.LayerObjectClass.GetMoveObj(preWall, wmPly / 2, wallSPir)

                            Dim dedFloorArea As Double = 0
                            Dim tpDedBoardArea As Double = 0
                            Dim tpDedBoardName As String = ""
                            Dim tpDedMCDArea As Double = 0
                            Dim tpDedMCDName As String = ""
                            ' The deducted board area and name, the floor area, and the
                            ' door/window area and name read below are the values left in these
                            ' variables by this call, which also receives col3DCheckId.
                            GetWalllByfloorGroud1(colWall, curEle, m_doc, m_app, wallHeight, DedMcmPRECISION, dedFloorArea,
                                                    0, tpDedBoardArea, tpDedBoardName, tpDedMCDArea, tpDedMCDName, col3DCheckId,
                                                    preWall, curQJW)

                            ' Slots 4 to 6 are the board area, floor area and board name when
                            ' isDedMCD is set; otherwise zero/empty placeholders keep the group at
                            ' eight values so the merge step's indexing still lines up.
                            If isDedMCD = True Then
                                qjParam.Add(tpDedBoardArea)
                                qjParam.Add(dedFloorArea)
                                qjParam.Add(tpDedBoardName)
                            Else
                                qjParam.Add(0)
                                qjParam.Add(0)
                                qjParam.Add("")
                            End If

                            ' Slots 7 and 8: door/window area and name, or placeholders, again
                            ' keeping eight values per group.
                            If isAddMcdSide = True Then
                                qjParam.Add(tpDedMCDArea)
                                qjParam.Add(tpDedMCDName)
                            Else
                                qjParam.Add(0)
                                qjParam.Add("")
                            End If

                        Else

                            ' A non-rectangular wall never enters the eight-value groups; it adds
                            ' a pair to outYXqjParam: its length, then an opening area that stays
                            ' 0 unless isDedMCD is set.
                            Dim tpMCDAreaYX As Double = 0 '同平台扣减的门窗面积
                            If isDedMCD = True Then
                                GetWMQJMCDArea(curQJW, colMCD, tpMCDAreaYX)
                            End If

                            outYXqjParam.Add(wLength)
                            outYXqjParam.Add(tpMCDAreaYX)
                            Continue For
                        End If

                    Next
                ElseIf isP AndAlso fsHeight > FSHeightCondition * 1000 Then
                    Continue For
                ElseIf Not isP AndAlso fsHeight <= FSHeightCondition * 1000 Then
                    Continue For
                Else
                    ' The fallback searches colWall without a height or material filter, and each
                    ' group built here takes fsHeight as its height instead of the wall's own.
                    Dim againqjws = GetAreaDecorateEachLineRelationWall1(colWall, curCurve)
                    For Each curQJW As Element In againqjws
                        If Not colQJId.Contains(curQJW.Id.IntegerValue.ToString) Then
                            colQJId.Add(curQJW.Id.IntegerValue, curQJW.Id.IntegerValue.ToString)
                        End If

                        Dim wLength As Double = 0
                        If IsRectangularWall(m_doc, curQJW, wLength, 0) Then
                            Dim wallHeight As Integer = 0
                            Dim qjGraphy = GetWallGraphy(curQJW)
                            Dim preWallArr As GraphicsBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, dedMCDGraphy, qjGraphy, preWallArr)
                            Dim preWall As GraphicsBlock = Nothing
                            If preWallArr IsNot Nothing Then preWall = preWallArr(0)
                            qjParam.Add(preWall.CalcLen)

                            ' fsHeight is a Double stored into an Integer, so the height slot
                            ' holds a rounded value.
                            wallHeight = fsHeight
                            qjParam.Add(wallHeight)
                            Dim checkId As New QM3DCheckIdClass


                            If isAddPoleSide = True Then
                                tpQjLen = CalcColumeSideLenWMQJ(curQJW, preWall, colPole, colRoom, colWall, colCrossWMQJ, checkId)
                            End If

                            qjParam.Add(tpQjLen)
                            Dim wmPly As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curQJW)

                            Dim wallSPir As CadLib.PointDouble = New CadLib.PointDouble
                            Dim wallEPir As CadLib.PointDouble = New CadLib.PointDouble
                            BaseGraphy.GetWallMidlineObj(curQJW).GetBegEndPoint(wallSPir, wallEPir)
                            GraphicsMathLib.LayerObjectClass.GetMoveObj(preWall, wmPly / 2, wallSPir)

                            Dim dedFloorArea As Double = 0
                            Dim tpDedBoardArea As Double = 0
                            Dim tpDedBoardName As String = ""
                            Dim tpDedMCDArea As Double = 0
                            Dim tpDedMCDName As String = ""
                            GetWalllByfloorGroud1(colWall, curEle, m_doc, m_app, wallHeight, DedMcmPRECISION, dedFloorArea,
                                                    0, tpDedBoardArea, tpDedBoardName, tpDedMCDArea, tpDedMCDName, col3DCheckId,
                                                    preWall, curQJW)

                            If isDedMCD = True Then
                                qjParam.Add(tpDedBoardArea)
                                qjParam.Add(dedFloorArea)
                                qjParam.Add(tpDedBoardName)
                            Else
                                qjParam.Add(0)
                                qjParam.Add(0)
                                qjParam.Add("")
                            End If

                            If isAddMcdSide = True Then
                                qjParam.Add(tpDedMCDArea)
                                qjParam.Add(tpDedMCDName)
                            Else
                                qjParam.Add(0)
                                qjParam.Add("")
                            End If

                        Else


                            Dim tpMCDAreaYX As Double = 0 '同平台扣减的门窗面积
                            If isDedMCD = True Then
                                ' Same pair format as the first branch: the wall length and then
                                ' the opening area.
                                GetWMQJMCDArea(curQJW, colMCD, tpMCDAreaYX)
                            End If

                            outYXqjParam.Add(wLength)
                            outYXqjParam.Add(tpMCDAreaYX)
                            Continue For
                        End If

                    Next

                End If
            Next i
        End If

        ' Merges groups of equal height so each height level yields one output group.
        If qjParam.Count > 0 Then
            Dim total_wbsd As Double = 0
            Dim total_wbjz As Double = 0
            Dim total_wbcdye As Double = 0
            Dim total_wbcdynwje As Double = 0
            Dim total_qbmj As Double = 0
            Dim total_qbmjplyname As String = ""
            Dim total_mcdbzsjmj As Double = 0
            Dim total_mcdbzsjmjplyname As String = ""

            Dim colHasTp As New Collection()

            ' Each group occupies items i through i+7; colHasTp holds the start indices already
            ' consumed, so a group merged into an earlier one is not emitted again.
            For i = 1 To qjParam.Count Step 8
                If Not colHasTp.Contains(i.ToString) Then

                    colHasTp.Add(i, i.ToString)
                    total_wbsd = qjParam(i)
                    total_wbjz = qjParam(i + 1)
                    total_wbcdye = qjParam(i + 2)
                    total_wbcdynwje = qjParam(i + 3)
                    total_qbmj = qjParam(i + 4)
                    total_qbmjplyname = qjParam(i + 5)
                    total_mcdbzsjmj = qjParam(i + 6)
                    total_mcdbzsjmjplyname = "" + qjParam(i + 7)

                    ' A later group joins when its height is within 1 of the first group's height.
                    ' Its numeric slots are summed and its name slots are concatenated, while the
                    ' first group's height is kept. Example: groups (3000, 2800), (1500, 2800) and
                    ' (2000, 2600) produce two groups, length 4500 at 2800 and length 2000 at
                    ' 2600.
                    For j = i + 8 To qjParam.Count Step 8
                        If Not colHasTp.Contains(j.ToString) Then
                            Dim tpheight As Double = qjParam(j + 1)
                            Dim tparea As Double = qjParam(j)
                            If Math.Abs(total_wbjz - tpheight) < 1 Then
                                total_wbsd = total_wbsd + tparea
                                total_wbcdye = total_wbcdye + qjParam(j + 2)
                                total_wbcdynwje = total_wbcdynwje + qjParam(j + 3)
                                total_qbmj = total_qbmj + qjParam(j + 4)
                                total_qbmjplyname = total_qbmjplyname + qjParam(j + 5)
                                total_mcdbzsjmj = total_mcdbzsjmj + qjParam(j + 6)
                                total_mcdbzsjmjplyname = total_mcdbzsjmjplyname + qjParam(j + 7)
                                colHasTp.Add(j, j.ToString)
                            End If
                        End If
                    Next
                    ' Output keeps the same eight-slot order as qjParam.
                    outqjParam.Add(total_wbsd)
                    outqjParam.Add(total_wbjz)
                    outqjParam.Add(total_wbcdye)
                    outqjParam.Add(total_wbcdynwje)
                    outqjParam.Add(total_qbmj)
                    outqjParam.Add(total_qbmjplyname)
                    outqjParam.Add(total_mcdbzsjmj)
                    outqjParam.Add(total_mcdbzsjmjplyname)
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' 获取一条边关联的墙
    ''' </summary>
    Public Function GetAreaDecorateEachLineRelationWall(colCrossWMQJ As Collection, curve As Curve) As List(Of Element)
        ' Keeps walls from colCrossWMQJ that a board edge runs along. Each must have a height
        ' value within 10 of the edge's start Z in millimetres, a midline parallel to the edge, an
        ' outline overlapped by the edge, and a MATERIAL class name equal to the fixed literal.
        Dim resqj As New List(Of Element)
        ' Only the start point's Z is used, converted from feet to millimetres.
        Dim retBig As Double = curve.GetEndPoint(0).Z * 304.8
        If colCrossWMQJ Is Nothing OrElse colCrossWMQJ.Count = 0 Then Return resqj
        For Each curqj As Element In colCrossWMQJ
            Dim qjheight As Integer = 0
            Dim qjcurHeight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(curqj.Document, curqj, qjheight, qjcurHeight)
            ' The second height output of GetWallAbsoluteUDHeight is the one compared. Example: an
            ' edge at 3000 mm accepts a value of 2995 and rejects 2989.
            If Math.Abs(retBig - qjcurHeight) < 10 Then
                Dim lineCol As New Collection
                If TypeOf curve Is Line Then
                    lineCol.Add(CType(curve, Line))
                Else
                    lineCol.Add(CType(curve, Arc))
                End If

                If lineCol.Count > 0 Then
                    Dim up_CurGraphy As GraphicsBlock = Nothing
                    Graphics2DLib.Graphics2D.GetGraphyByObjCol(lineCol, up_CurGraphy)
                    '各墙边线
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(BaseGraphy.GetWallMidlineObj(curqj), up_CurGraphy) Then
                        Dim graphyPl As GraphicsBlock = BaseGraphy.GetWallGraphy(curqj)

                        Dim preWallArr As GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, up_CurGraphy, graphyPl, preWallArr)
                        ' Walls the edge does not overlap are skipped before the material lookup.
                        If preWallArr Is Nothing Then Continue For

                        '获取材质
                        Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curqj, m_doc, "MATERIAL")
                        ' Walls of any other material class are dropped, so only walls of this
                        ' class reach the eight-value groups through the first branch of
                        ' GetWMQJParam.
                        If className <> "轻钢龙骨石膏板墙体" Then Continue For
                        resqj.Add(curqj)


                    End If
                End If
            End If
        Next
        Return resqj
    End Function
    ''' <summary>
    ''' 获取一条边关联的墙
    ''' </summary>
    Public Function GetAreaDecorateEachLineRelationWall1(colCrossWMQJ As Collection, curve As Curve) As List(Of Element)
        ' Looser variant used by the GetWMQJParam fallback: it applies the same parallel and
        ' overlap tests but no height or material filter, so any wall in the collection that the
        ' edge runs along is returned.
        Dim resqj As New List(Of Element)
        Dim retBig As Double = curve.GetEndPoint(0).Z
        If colCrossWMQJ Is Nothing OrElse colCrossWMQJ.Count = 0 Then Return resqj
        For Each curqj As Element In colCrossWMQJ
            Dim qjheight As Integer = 0
            Dim qjcurHeight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(curqj.Document, curqj, qjheight, qjcurHeight)
            ' The edge's GraphicsBlock is rebuilt for every wall in the loop.
            Dim lineCol As New Collection
            If TypeOf curve Is Line Then
                lineCol.Add(CType(curve, Line))
            Else
                lineCol.Add(CType(curve, Arc))
            End If

            If lineCol.Count > 0 Then
                Dim up_CurGraphy As GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(lineCol, up_CurGraphy)
                '各墙边线
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(BaseGraphy.GetWallMidlineObj(curqj), up_CurGraphy) Then
                    Dim graphyPl As GraphicsBlock = BaseGraphy.GetWallGraphy(curqj)

                    Dim preWallArr As GraphicsBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, up_CurGraphy, graphyPl, preWallArr)
                    ' A parallel wall the edge does not overlap is skipped.
                    If preWallArr Is Nothing Then Continue For

                    resqj.Add(curqj)


                End If
            End If
        Next
        Return resqj
    End Function
#End Region

End Class
