' Accumulates measures of where a girder side line meets other components, split into pole, wall,
' girder and board totals. CalcSidePoleWallGirderArea keeps crossing poles, walls, other girders
' and boards whose elevation range crosses the girder's, and clips the side line against each
' one's plan outline. It gathers the clipped pieces with their heights and element, groups them by
' elevation, and strips repeats through GetOrderObjParamWithoutRepeat. It then adds each surviving
' length, scaled by the IsCross flag, to the ByRef total for its component class.
' GetGirderOutWallArea separately sums strips filling the gap between the side line and parallel
' walls set back from it. The ByRef totals are only added to, never reset, so callers must set
' them first.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Creation

Imports System.Math
Imports System.Windows.Forms.Cursors

Imports CadLib


Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary> 计算梁的侧面图线与相交的立杆、墙、梁、脚手板重叠部分的长度，按标高相交结果累计到各面积中。 </summary>
    ''' <param name="girderElem">梁构件</param>
    ''' <param name="girderSideLine">梁的侧面图层</param>
    ''' <param name="colCrossPole">交的平面立杆的集合</param>
    ''' <param name="colCrossWall">交的平面墙的集合</param>
    ''' <param name="colCrossGirder">交的平面梁的集合</param>
    ''' <param name="colCrossBoard">交的平面脚手板的集合</param>
    Private Sub CalcSidePoleWallGirderArea(girderElem As Element, girderSideLine As GraphicsBlock, colCrossPole As Collection, colCrossWall As Collection, colCrossGirder As Collection, colCrossBoard As Collection, ByRef poleArea As Double, ByRef wallArea As Double, ByRef girderArea As Double, ByRef boardArea As Double, ByRef col3DCheckId As Collection)
        ' Returns at once when all four candidate collections are Nothing or empty, leaving every
        ' ByRef total and col3DCheckId untouched.
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) Then Exit Sub
        ' The centre and bottom heights come from Me.curEle, not from girderElem; every later
        ' IsCross test compares against this range.
        Dim girderCenterHeight As Double = 0.0F : Dim girderBottomHeight As Double = 0.0F : ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, Me.curEle, girderCenterHeight, girderBottomHeight)
        ' Collects the clipped side-line pieces from all four component kinds so they can be
        ' grouped by elevation together.
        Dim colCrossLineBlock As New List(Of LevelLineGraphy)
        Dim upheight As Integer = 0
        Dim downheight As Integer = 0
        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
            For Each poleElem As Element In colCrossPole
                ' The heights are reset for each pole because the elevation helper fills them
                ' ByRef and a failed read would otherwise reuse the previous pole's values.
                upheight = 0
                downheight = 0
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, poleElem, upheight, downheight)
                Dim flag As Double = 0.0F
                ' Only pass or fail matters here; the flag filled by IsCross is discarded, and the
                ' pole's heights come first in the argument order.
                If BaseGraphy.IsCross(upheight, downheight, CInt(girderCenterHeight), CInt(girderBottomHeight), flag) Then
                    Dim poleArea2D As GraphicsBlock = Nothing : ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, poleElem, poleArea2D)
                    If Not poleArea2D Is Nothing Then
                        Dim arContainer As GraphicsBlock() = Nothing
                        ' GetOverObj1Graphy returns in arContainer the parts of the side line that
                        ' lie over the pole outline, leaving it Nothing when there are none.
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, poleArea2D, arContainer)
                        If Not arContainer Is Nothing Then
                            For Each gb As GraphicsBlock In arContainer
                                ' Fields are set on a variable initialised to Nothing, which works
                                ' only because LevelLineGraphy is a structure, so each Add stores
                                ' its own copy.
                                Dim line As LevelLineGraphy = Nothing
                                line.lineGraphy = gb
                                line.upheight = upheight
                                line.downheight = downheight
                                line.elem = poleElem
                                colCrossLineBlock.Add(line)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' The same Judgement instance filters T-walls here and classifies the final pieces further
        ' down.
        Dim Judge As New Judgement
        If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
            For Each wallElem As Element In colCrossWall
                ' Elements in colCrossWall that are not Wall instances are skipped.
                If TypeOf wallElem Is Wall Then
                    Dim topelevation As Integer = 0
                    Dim downelevation As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wallElem.Document, wallElem, topelevation, downelevation)
                    Dim flag As Integer = 0
                    If BaseGraphy.IsCross(CInt(girderCenterHeight), CInt(girderBottomHeight), topelevation, downelevation, flag) Then
                        Dim curWallMidlinePts As GraphicsBlock = BaseGraphy.GetWallMidlineObj(wallElem)
                        Dim listIntersection As Collection = New Collection
                        Dim listid As List(Of Element) = Nothing
                        ' In single or some-component mode only intersecting elements of the Walls
                        ' category are fetched; otherwise every element intersecting the wall's
                        ' box is fetched. Both lists are then filtered by IsTWall.
                        If PubModule.IsSingleComponentCalc OrElse PubModule.IsSomeComponentCalc Then
                            listid = Intersect.GetIntersectElementWithoutExpend(PubModule.m_doc, wallElem, GetType(Wall), (BuiltInCategory.OST_Walls))
                        Else
                            listid = Intersect.GetAllIntersectElemInBox(wallElem.Document, wallElem, False, False, False)
                        End If
                        If Not listid Is Nothing Then
                            For Each wallid As Element In listid
                                If Judge.IsTWall(PubModule.m_doc, wallid) Then
                                    listIntersection.Add(wallid)
                                End If
                            Next
                        End If
                        ' The T-walls found above are handed to GetExtendWallLocation, whose
                        ' result replaces the midline; a Nothing result skips the wall.
                        curWallMidlinePts = GetExtendWallLocation(curWallMidlinePts, wallElem, listIntersection)
                        If Not curWallMidlinePts Is Nothing Then
                            Dim wallWidth As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wallElem)
                            ' The outline spans half the wall thickness on each side of the
                            ' midline. CInt rounds half to even, so a 250 thickness gives 125 and
                            ' a 245 thickness gives 122.
                            Dim wall2DObj As GraphicsBlock = BaseGraphy.GetAreaObj(curWallMidlinePts, CInt(wallWidth / 2))
                            If Not wall2DObj Is Nothing Then
                                Dim arContainer As GraphicsBlock() = Nothing
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, wall2DObj, arContainer)
                                If Not arContainer Is Nothing Then
                                    For Each gb As GraphicsBlock In arContainer
                                        Dim line As LevelLineGraphy = Nothing
                                        line.lineGraphy = gb
                                        line.upheight = topelevation
                                        line.downheight = downelevation
                                        line.elem = wallElem
                                        colCrossLineBlock.Add(line)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girderElem2 As Element In colCrossGirder
                ' Skips the girder being measured by comparing element ids; when girderElem is
                ' Nothing, every crossing girder is kept.
                If girderElem Is Nothing OrElse girderElem2.Id.IntegerValue <> girderElem.Id.IntegerValue Then
                    upheight = 0
                    downheight = 0
                    ' This helper takes the down height before the up height, the reverse of the
                    ' pole, wall and board helpers.
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderElem2, downheight, upheight)
                    Dim flag As Integer = 0
                    If BaseGraphy.IsCross(CInt(girderCenterHeight), CInt(girderBottomHeight), upheight, downheight, flag) Then
                        Dim girderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girderElem2)
                        If Not girderAreaObj Is Nothing Then
                            Dim arContainer As GraphicsBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, girderAreaObj, arContainer)
                            If Not arContainer Is Nothing Then
                                For Each gb As GraphicsBlock In arContainer
                                    Dim line As LevelLineGraphy = Nothing
                                    line.lineGraphy = gb
                                    line.upheight = upheight
                                    line.downheight = downheight
                                    line.elem = girderElem2
                                    colCrossLineBlock.Add(line)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each boardElem As Element In colCrossBoard
                downheight = 0
                upheight = 0
                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, boardElem, upheight, downheight)
                Dim flag As Integer = 0
                If BaseGraphy.IsCross(CInt(girderCenterHeight), CInt(girderBottomHeight), upheight, downheight, flag) Then
                    ' For boards, the side line is clipped against the board's bottom outline.
                    Dim boardAreaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(boardElem)
                    If Not boardAreaObj Is Nothing Then
                        Dim arContainer As GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, boardAreaObj, arContainer)
                        If Not arContainer Is Nothing Then
                            For Each gb As GraphicsBlock In arContainer
                                Dim line As LevelLineGraphy = Nothing
                                line.lineGraphy = gb
                                line.upheight = upheight
                                line.downheight = downheight
                                line.elem = boardElem
                                colCrossLineBlock.Add(line)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' These keyed string collections are passed as filters to GetOrderObjParamWithoutRepeat.
        Dim colAcceptElem As New Collection : colAcceptElem.Add("STR_6850", "STR_6850") : colAcceptElem.Add("STR_6860", "STR_6860") : colAcceptElem.Add("STR_3334", "STR_3334")
        Dim colAcceptGCZBottom As New Collection : colAcceptGCZBottom.Add("STR_4468", "STR_4468") : colAcceptGCZBottom.Add("STR_4478", "STR_4478")
        Dim colAcceptElem2 As New Collection : colAcceptElem2.Add("STR_3206", "STR_3206") : colAcceptElem2.Add("STR_6780", "STR_6780") : colAcceptElem2.Add("STR_6788", "STR_6788") : colAcceptElem2.Add("STR_6798", "STR_6798")
        Dim colAcceptElem3 As New Collection : colAcceptElem3.Add("STR_3796", "STR_3796")
        Dim colAcceptElem4 As New Collection : colAcceptElem4.Add("STR_4488", "STR_4488") : colAcceptElem4.Add("STR_4500", "STR_4500")
        ' Pieces are grouped by elevation so repeated coverage is removed within each group.
        Dim orderLineByElevation As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(colCrossLineBlock)
        If Not orderLineByElevation Is Nothing Then
            For Each orderList As List(Of LevelLineGraphy) In orderLineByElevation
                If orderList.Count = 0 Then Continue For
                ' Each piece is flattened into four consecutive entries: graphics, up height, down
                ' height and element id. The result is read back with the same four-entry stride.
                Dim orderListParams As Collection = New Collection
                For Each order1 As LevelLineGraphy In orderList
                    orderListParams.Add(order1.lineGraphy) : orderListParams.Add(order1.upheight) : orderListParams.Add(order1.downheight) : orderListParams.Add(order1.elem.Id.IntegerValue)
                Next
                Dim resultAreaBlock As Collection = Nothing
                GetOrderObjParamWithoutRepeat(girderSideLine, colAcceptElem, colAcceptGCZBottom, colAcceptElem2, colAcceptElem3, colAcceptElem4, orderListParams, resultAreaBlock)
                If Not resultAreaBlock Is Nothing AndAlso resultAreaBlock.Count > 0 Then
                    ' Collection indexes start at 1, so records begin at 1, 5, 9 and so on. For
                    ' example, the second record's graphics is at 5 and its id at 8.
                    For comCount As Integer = 1 To resultAreaBlock.Count Step 4
                        ' Entries with id 0 or with no graphics are skipped.
                        If Not resultAreaBlock(comCount + 3) = 0 AndAlso Not resultAreaBlock(comCount) Is Nothing Then
                            ' The class name looked up from the element id decides which total
                            ' receives the length.
                            Dim group As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement((New ElementId(CInt(resultAreaBlock(comCount + 3))))), PubModule.m_doc, "STR_4326")
                            Dim Flag As Integer = 0
                            ' The range test is repeated on the cleaned pieces, and its Flag now
                            ' multiplies CalcLen, so each contribution depends on that helper's
                            ' result.
                            If BaseGraphy.IsCross(CInt(girderCenterHeight), CInt(girderBottomHeight), resultAreaBlock(comCount + 1), resultAreaBlock(comCount + 2), Flag) Then
                                ' The first matching class wins, in order: pole, main girder,
                                ' wall, XJB. A piece of any other class adds nothing to the totals
                                ' but its id is still recorded.
                                If Judge.IsPole(group) Then
                                    poleArea = poleArea + DirectCast(resultAreaBlock(comCount), GraphicsBlock).CalcLen * Flag
                                ElseIf Judge.IsMainGirder(group) Then
                                    girderArea = girderArea + DirectCast(resultAreaBlock(comCount), GraphicsBlock).CalcLen * Flag
                                ElseIf Judge.IsWall(group) Then
                                    wallArea = wallArea + DirectCast(resultAreaBlock(comCount), GraphicsBlock).CalcLen * Flag
                                ElseIf Judge.IsXJB(group) Then
                                    boardArea = boardArea + DirectCast(resultAreaBlock(comCount), GraphicsBlock).CalcLen * Flag
                                End If
                                ' col3DCheckId is keyed by the id string, so each element appears
                                ' once across all calls sharing the collection; it must not be
                                ' Nothing when results exist.
                                If Not col3DCheckId.Contains(resultAreaBlock(comCount + 3).ToString) Then
                                    col3DCheckId.Add(resultAreaBlock(comCount + 3), resultAreaBlock(comCount + 3).ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary> 获取腰梁与墙体之间的面积 </summary>
    ''' <param name="girderElem">梁图元</param>
    ''' <param name="girderSideLine">梁的侧面图线</param>
    ''' <param name="colCrossWall">梁的侧面图线交的墙集合</param>
    ''' <param name="colBottomAreaObj">底部面积图层集合</param>
    ''' <returns>面积数</returns>
    Private Function GetGirderOutWallArea(girderElem As Element, girderSideLine As GraphicsBlock, colCrossWall As Collection, ByRef colBottomAreaObj As Collection) As Double
        ' With no walls this returns 0 before colBottomAreaObj is replaced, so the caller's
        ' collection is left as it was.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0.0F
        ' The girder's range is read from girderElem itself, with down before top as this helper
        ' expects.
        Dim girderTopElevation As Integer = 0 : Dim girderDownElevation As Integer = 0 : ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderElem, girderDownElevation, girderTopElevation)
        Dim begPtDouble As CadLib.PointDouble = New CadLib.PointDouble
        Dim endPtDouble As CadLib.PointDouble = New CadLib.PointDouble
        ' The side line's end points drive both the parallel test and the distance measured to
        ' each wall midline.
        girderSideLine.GetBegEndPoint(begPtDouble, endPtDouble)
        Dim wallArea As Double = 0.0F
        ' Replaces the caller's collection; from here on it holds only the strips built in this
        ' call.
        colBottomAreaObj = New Collection
        For Each wallElem As Element In colCrossWall
            Dim wallTopElevation As Integer = 0 : Dim wallDownElevation As Integer = 0 : ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, wallElem, wallTopElevation, wallDownElevation)
            Dim flag As Integer = 0
            If BaseGraphy.IsCross(CInt(girderTopElevation), CInt(girderDownElevation), CInt(wallTopElevation), CInt(wallDownElevation), flag) Then
                Dim wallMidObj As GraphicsBlock = BaseGraphy.GetWallMidlineObj(wallElem)
                ' Only polyline midlines are considered; other shapes are skipped.
                If Not wallMidObj Is Nothing AndAlso TypeOf wallMidObj Is CadLib.PolyLineBlock Then
                    Dim midBegPtDouble As CadLib.PointDouble = New CadLib.PointDouble
                    Dim midEndPtDouble As CadLib.PointDouble = New CadLib.PointDouble
                    wallMidObj.GetBegEndPoint(midBegPtDouble, midEndPtDouble)
                    If GraphicsMathLib.ComponentMath.IsParallel(begPtDouble, endPtDouble, midBegPtDouble, midEndPtDouble) Then
                        ' Distance from the side line's start point to the wall midline.
                        Dim distance As Double = GraphicsMathLib.ComponentMath.GetPtToLine(midBegPtDouble, midEndPtDouble, begPtDouble)
                        Dim wallPly As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wallElem)
                        ' A strip is built only when the side line lies beyond the wall face. For
                        ' example, distance 400 and thickness 200 leave a gap of 300.
                        If distance - wallPly / 2 > 0.0F Then
                            ' The side line is moved by distance, with the midline start as
                            ' reference, and GetCrossPartObj keeps the part that crosses the wall
                            ' midline.
                            Dim tempGirderSide As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(GraphicsMathLib.LayerObjectClass.GetMoveObj(girderSideLine, CInt(distance), midBegPtDouble), wallMidObj) : Dim gap As Double = distance - wallPly / 2
                            If Not tempGirderSide Is Nothing Then
                                ' Moving back by (thickness + gap) / 2 centres the strip in the
                                ' gap, and a half-width of gap / 2 makes it fill the gap. Tracing
                                ' 400, 200, 300: the line is moved back 250 from the midline, and
                                ' the half-width of 150 spans 100 to 400, from the wall face to
                                ' the side line.
                                Dim tempGirderSide2 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(tempGirderSide, (wallPly + gap) / 2, begPtDouble) : Dim obj As GraphicsBlock = BaseGraphy.GetAreaObj(tempGirderSide2, CInt(gap / 2))
                                If Not obj Is Nothing Then
                                    ' Each strip's area is added, and the strip is kept for the
                                    ' caller.
                                    wallArea = wallArea + obj.CalcArea
                                    colBottomAreaObj.Add(obj)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' The sum of the gap strips over all qualifying walls, 0 when none qualify.
        Return wallArea
    End Function
End Class
