' Measures how a girder meets the girders and poles around it, both in plan and in height.
' CalcPoleLen walks the crossing poles whose vertical range overlaps the girder. It sums the
' length of the girder graphic lying over each pole's area and collects those pole areas in a
' ByRef array. CalcGriderSubParam1 clips the girder's calc graphic, and copies of it shifted onto
' each side line, against each crossing girder's area. It drops spans lying wholly inside any
' given pole area and sorts the rest by height into the ByRef totals relater, ruleRelater, bigger
' and CrossArea. Heights and graphics come from MemoryProperDataClass, using the class fields
' m_doc, m_app and curEle.
Imports System.Windows
Imports System.Collections.ObjectModel
Imports BaseControlLib.DataGridCellClass
Imports CadLib.LayerElemClass
Imports Autodesk.Revit.DB
Imports GraphicsMathLib.StrDimensionEx
Imports Autodesk.Revit.UI
Imports RevitGeometryLib.PubMethod
Imports CadLib.PublicMethodClass
Imports CadLib.MathClass
Imports CadLib.EntLayer
Imports RevitLib
Imports CadLib
Imports ComponentLib
Imports CptLib
Imports GraphicsMathLib
Imports GraphicsMathLib.BaseShape
Imports RevitLib.RevitClass
Imports RevitLib.PubMethod
Imports RevitGeometryLib
Imports Autodesk.Revit.UI.Selection
Imports GraphicsMathLib.PtMark

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Accumulates span lengths and areas where crossing girders meet this girder. relater is reset
    ''' to zero, while bigger, ruleRelater and CrossArea keep the caller's values and are only added
    ''' to. Only the first pass, over griderCal itself, touches relater, ruleRelater and bigger; the
    ''' second pass, over the side-line copies, only adds area.
    ''' </summary>
    Private Sub CalcGriderSubParam1(colCrossGirder As Collection, griderCal As GraphicsBlock,
                                    girderElem As Element, girderSideLineGraphys As GraphicsBlock(),
                                    boardPly As Integer, ByRef relater As Integer, ByRef bigger As Integer, ByRef ruleRelater As Double, ByRef CrossArea As Double, Poleobjs() As GraphicsBlock)
        ' A missing or empty collection returns before anything is reset, so relater keeps its
        ' incoming value.
        If colCrossGirder Is Nothing Then Return
        If colCrossGirder.Count = 0 Then Return
        relater = 0
        ' boardPly is a by-value parameter set to zero here, so each later hei - boardPly uses the
        ' full height and the hei <= boardPly tests only drop non-positive heights.
        boardPly = 0
        Dim colInt As New Collection
        Dim girderHei As Integer = 0
        Dim girderWid As Integer = 0
        ' girderHei and girderWid receive the girder's section size; girderHei is later compared
        ' with the same output slot read for each crossing girder.
        MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, girderHei, girderWid, m_app)
        Dim elevBeg = 0
        Dim elevEnd = 0
        ' The fourth and fifth arguments take the top and bottom, as the later call with elevTop
        ' and elevDowm in these slots shows, so elevEnd is the girder top and elevBeg its bottom.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, elevEnd, elevBeg)
        Dim bel As Double = 0
        Dim tal As Double = 0
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, bel, tal)
        ' If the board top is not above the girder top there is nothing to measure, and only
        ' relater has been changed (to zero).
        If tal <= elevEnd Then Return
        ' The range is widened downward when the board reaches lower than the girder; e.g. girder
        ' 2800..3500 with board bottom 2700 gives 2700..3500.
        If bel < elevBeg Then elevBeg = CInt(bel)
        For Each ele As Element In colCrossGirder
            ' The girder itself may be in the collection and is skipped by Id.
            If ele.Id.IntegerValue = girderElem.Id.IntegerValue Then Continue For
            Dim elevBegCross As Integer = 0
            Dim elevEndCross As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, elevEndCross, elevBegCross)
            Dim hei As Integer = 0
            ' IsCross tests the two vertical ranges and fills hei, which classifies and weights
            ' the span below.
            If Not BaseGraphy.IsCross(elevBeg, elevEnd, elevBegCross, elevEndCross, hei) Then Continue For
            ' colInt is shared across crossing girders, so it is cleared before LineArea writes
            ' the new intersection.
            colInt.Clear()
            Dim curGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(ele)
            ' On success colInt holds x1, y1, x2, y2 at the 1-based Collection indexes 1 to 4.
            Dim cnt As Integer = ComponentMath.LineArea(griderCal, curGraphy, colInt)
            If cnt <= 0 Then Continue For

            Dim oldObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
            Dim beg5 As New PointDouble
            Dim end5 As New PointDouble
            If oldObj IsNot Nothing Then oldObj.GetBegEndPoint(beg5, end5)
            Dim elevDowm As Integer = 0
            Dim elevTop As Integer = 0
            ' elevTop gets the same GetGriderHeight slot as girderHei, so it holds the crossing
            ' girder's section height, and elevDowm its width.
            MemoryProperDataClass.GetGriderHeight(m_doc, ele, elevTop, elevDowm, m_app)
            Dim beg As New PointDouble
            Dim endPoint As New PointDouble
            If griderCal IsNot Nothing Then griderCal.GetBegEndPoint(beg, endPoint)
            If cnt > 0 Then
                Dim newObj As GraphicsBlock = Nothing
                ' The clipped span is rebuilt as the same kind of graphic as griderCal, a segment
                ' for a polyline or an arc for an arc; any other type leaves newObj as Nothing.
                If TypeOf griderCal Is PolyLineBlock Then
                    newObj = LayerObjectClass.ConstructGraphy(New PointDouble(CDbl(colInt(1)), CDbl(colInt(2))), New PointDouble(CDbl(colInt(3)), CDbl(colInt(4))))
                ElseIf TypeOf griderCal Is ArcBlock Then
                    ' For an arc, the centre and radius come from the bounding rectangle DblMbr,
                    ' and the two intersection points, rounded by CInt, give the start and end
                    ' angles about that centre.
                    Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(griderCal.DblMbr)
                    Dim rad As Double = ComponentMath.GetRadiusByMbr(griderCal.DblMbr)
                    Dim startAngle As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(colInt(1)), CInt(colInt(2))), originPt)
                    Dim endAngle As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(colInt(3)), CInt(colInt(4))), originPt)
                    newObj = LayerObjectClass.ConstructGraphy1(originPt, rad, startAngle, endAngle)
                End If

                Dim ind As Integer = 0
                Dim poleLen As Double = 0
                If Poleobjs IsNot Nothing Then
                    For ind = 0 To Poleobjs.Length - 1
                        ' A span lying wholly inside a pole area ends the search early, leaving
                        ' ind below Poleobjs.Length.
                        If LayerObjectClass.IsFullContain(Poleobjs(ind), newObj) Then
                            Exit For
                        End If
                        Dim colInt1 As New Collection
                        Dim num As Integer = ComponentMath.LineArea(newObj, Poleobjs(ind), colInt1)
                        If num <> 0 Then
                            poleLen = poleLen + CadLib.MathClass.CalcDistance(CDbl(colInt1(1)), CDbl(colInt1(2)), CDbl(colInt1(3)), CDbl(colInt1(4)))
                        End If
                    Next
                    ' This Continue applies to the outer loop over crossing girders, so a span
                    ' fully covered by a pole adds to no total.
                    If ind < Poleobjs.Length Then Continue For
                End If

                ' When the section heights match within 0.01, the span length, rounded to an
                ' integer, counts toward relater, and also toward ruleRelater when IsBigger holds
                ' for this pair; no area is added.
                If Math.Abs(girderHei - elevTop) < 0.01 Then
                    Dim strlen As Integer = CInt(ComponentMath.CalcDistance(CDbl(colInt(1)), CDbl(colInt(2)), CDbl(colInt(3)), CDbl(colInt(4))))
                    relater = relater + strlen
                    If IsBigger(girderElem, ele, False) Then ruleRelater = ruleRelater + strlen
                    CrossArea = CrossArea + 0
                ElseIf Math.Abs(hei - girderHei) < 0.1 Then
                    Dim strlen As Integer = CInt(ComponentMath.CalcDistance(CDbl(colInt(1)), CDbl(colInt(2)), CDbl(colInt(3)), CDbl(colInt(4))))
                    relater = relater + strlen
                    CrossArea = CrossArea + 0
                Else
                    ' Otherwise the span adds its length times hei above boardPly; e.g.
                    ' (0,0)-(300,400) gives strlen 500, so with hei 200 and boardPly 0 CrossArea
                    ' grows by 100000.
                    Dim strlen As Integer = CInt(ComponentMath.CalcDistance(CDbl(colInt(1)), CDbl(colInt(2)), CDbl(colInt(3)), CDbl(colInt(4))))
                    relater = relater + 0
                    If hei <= boardPly Then
                        CrossArea = CrossArea + strlen * 0
                    Else
                        CrossArea = CrossArea + strlen * (hei - boardPly)
                    End If
                    ' Spans where the crossing girder is taller than this one also add their
                    ' length to bigger.
                    If girderHei < elevTop Then bigger = bigger + strlen
                End If
            End If
        Next
        ' Second pass: each non-null side line gives a copy of griderCal, moved by their distance
        ' toward the side line's start point, and that copy is clipped against the crossing
        ' girders.
        For Each itm1 In girderSideLineGraphys
            If itm1 Is Nothing Then Continue For
            Dim begPt1 As New PointDouble
            Dim endPt1 As New PointDouble
            itm1.GetBegEndPoint(begPt1, endPt1)
            Dim dist As Double = GetTwoObjDist(itm1, griderCal)
            Dim moveLine As GraphicsBlock = LayerObjectClass.GetMoveObj(griderCal, dist, begPt1)
            ' If the move yields no graphic, this side line is skipped.
            If moveLine Is Nothing Then Continue For
            Dim beg As New PointDouble
            Dim endPoint As New PointDouble
            moveLine.GetBegEndPoint(beg, endPoint)

            For Each ele As Element In colCrossGirder
                If ele.Id.IntegerValue = girderElem.Id.IntegerValue Then Continue For
                Dim elevDowm As Integer = 0
                Dim elevTop As Integer = 0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, elevTop, elevDowm)
                Dim hei3d As Integer = 0
                ' The crossing girder's bottom and top are passed in that order, matching the
                ' girder's elevBeg and elevEnd.
                If Not BaseGraphy.IsCross(elevBeg, elevEnd, elevDowm, elevTop, hei3d) Then Continue For
                colInt.Clear()
                Dim curGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(ele)
                Dim cnt As Integer = ComponentMath.LineArea(moveLine, curGraphy, colInt)
                If cnt <= 0 Then Continue For
                Dim Line5 As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                Dim beg5 As New PointDouble
                Dim end5 As New PointDouble
                If Line5 IsNot Nothing Then Line5.GetBegEndPoint(beg5, end5)
                Dim elevDowm5 As Integer = 0
                Dim elevTop5 As Integer = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, ele, elevTop5, elevDowm5, m_app)
                ' AndAlso binds tighter than OrElse, so a span counts when no end of the moved
                ' line coincides with an end of the crossing girder's centre line, or in any case
                ' when that girder's section height exceeds girderHei.
                If Not ComponentMath.IsSamePoint(beg, beg5) AndAlso Not ComponentMath.IsSamePoint(beg, end5) AndAlso
                        Not ComponentMath.IsSamePoint(endPoint, beg5) AndAlso Not ComponentMath.IsSamePoint(endPoint, end5) OrElse girderHei < elevTop5 Then
                    If cnt > 0 Then

                        Dim newObj As GraphicsBlock = Nothing
                        If TypeOf moveLine Is PolyLineBlock Then
                            newObj = LayerObjectClass.ConstructGraphy(New PointDouble(CDbl(colInt(1)), CDbl(colInt(2))), New PointDouble(CDbl(colInt(3)), CDbl(colInt(4))))
                        ElseIf TypeOf moveLine Is ArcBlock Then
                            Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(moveLine.DblMbr)
                            Dim rad As Double = ComponentMath.GetRadiusByMbr(moveLine.DblMbr)
                            Dim startAngle As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(colInt(1)), CInt(colInt(2))), originPt)
                            Dim endAngle As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(colInt(3)), CInt(colInt(4))), originPt)
                            newObj = LayerObjectClass.ConstructGraphy1(originPt, rad, startAngle, endAngle)
                        End If

                        Dim ind As Integer = 0
                        Dim poleLen As Double = 0
                        If Poleobjs IsNot Nothing Then
                            For ind = 0 To Poleobjs.Length - 1
                                If LayerObjectClass.IsFullContain(Poleobjs(ind), newObj) Then
                                    Exit For
                                End If
                                Dim colInt1 As New Collection
                                Dim num As Integer = ComponentMath.LineArea(newObj, Poleobjs(ind), colInt1)
                                If num <> 0 Then
                                    poleLen = poleLen + CadLib.MathClass.CalcDistance(CDbl(colInt1(1)), CDbl(colInt1(2)), CDbl(colInt1(3)), CDbl(colInt1(4)))
                                End If
                            Next
                            ' As in the first pass, a span wholly inside a pole moves on to the
                            ' next crossing girder.
                            If ind < Poleobjs.Length Then Continue For
                        End If

                        ' Both height-match cases add the length times the full hei3d to
                        ' CrossArea, and relater, ruleRelater and bigger are left unchanged.
                        If Math.Abs(girderHei - elevTop5) < 0.01 Then
                            Dim strlen As Integer = CInt(ComponentMath.CalcDistance(CDbl(colInt(1)), CDbl(colInt(2)), CDbl(colInt(3)), CDbl(colInt(4))))
                            CrossArea = CrossArea + strlen * hei3d
                        ElseIf Math.Abs(hei3d - girderHei) < 0.1 Then
                            Dim strlen As Integer = CInt(ComponentMath.CalcDistance(CDbl(colInt(1)), CDbl(colInt(2)), CDbl(colInt(3)), CDbl(colInt(4))))
                            CrossArea = CrossArea + strlen * hei3d
                        Else
                            ' Other spans add the length times hei3d above boardPly, and
                            ' non-positive heights add nothing.
                            Dim strlen As Integer = CInt(ComponentMath.CalcDistance(CDbl(colInt(1)), CDbl(colInt(2)), CDbl(colInt(3)), CDbl(colInt(4))))
                            relater = relater + 0
                            If hei3d <= boardPly Then
                                CrossArea = CrossArea + strlen * 0
                            Else
                                CrossArea = CrossArea + strlen * (hei3d - boardPly)
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sums the length of griderobj lying over the areas of crossing poles whose vertical range
    ''' meets the girder's, and appends each counted pole's area to PoleObj. A null or empty
    ''' collection returns 0 and leaves PoleObj untouched.
    ''' </summary>
    Private Function CalcPoleLen(colCrossPole As Collection, girderElem As Element, griderobj As GraphicsBlock, girderAreaObj As GraphicsBlock, ByRef PoleObj() As GraphicsBlock) As Double
        Dim ctcPoleloopAreaLen As Double = 0
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return 0
        '梁上下边高度
        Dim elevDowm As Integer = 0
        Dim elevTop As Integer = 0
        ' elevTop and elevDowm receive the girder's absolute top and bottom.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, elevTop, elevDowm)
        Dim girderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem)
        '遍历立杆
        For Each el As Element In colCrossPole
            Dim elevTop1 As Integer = 0
            Dim elevDowm1 As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, el, elevTop1, elevDowm1)
            '找到梁下的立柱
            Dim hei3d As Integer = 0
            ' Poles whose vertical range does not cross the girder's are skipped, as are those
            ' without an area graphic.
            If Not BaseGraphy.IsCross(elevDowm, elevTop, elevTop1, elevDowm1, hei3d) Then Continue For
            Dim area3 As GraphicsBlock = Nothing
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, el, area3)
            If area3 Is Nothing Then
                Continue For
            End If
            ' Poles whose area the girder line does not pass over are skipped.
            If Not OverlayClass.IsLineOverAreaGraphy(griderobj, area3) Then
                Continue For
            End If
            Dim Objs1 As GraphicsBlock() = Nothing
            ' GetOverObj1Graphy gives the pieces of griderobj lying over the pole area, and their
            ' lengths are summed; e.g. pieces of 150 and 250 give 400.
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, griderobj, area3, Objs1)
            If Objs1 Is Nothing Then Continue For
            Dim str0Area As Double = 0
            For Each ptObj As GraphicsBlock In Objs1
                str0Area = str0Area + ptObj.CalcLen()
            Next
            ' A pole yielding no length is neither counted nor recorded.
            If str0Area <= 0 Then Continue For
            '叠加长度
            ctcPoleloopAreaLen = ctcPoleloopAreaLen + str0Area
            ' PoleObj grows by one slot per counted pole: upper bound 0 makes the first slot, and
            ' upper bound Length adds one while Preserve keeps the earlier entries, so a passed-in
            ' array is extended.
            If PoleObj Is Nothing Then
                ReDim Preserve PoleObj(0)
            Else
                ReDim Preserve PoleObj(PoleObj.Length)
            End If
            PoleObj(PoleObj.Length - 1) = area3
        Next
        Return ctcPoleloopAreaLen
    End Function

End Class
