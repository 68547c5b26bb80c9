' Computes how far floor boards cut into a wall or a column/beam-like element, and splits an
' element's outline into ordered pieces tagged by the objects that break it. GetBoardTJByLineObjs
' picks a height helper from the element's form property. It passes the absolute top and bottom to
' GetBoardTJByLineObjUDHeight. That method intersects the element's plan graphic with each
' crossing board's bottom outline, weights the shared area by the depth reached into the board,
' and deducts overlaps between pairs of boards. GetOrderObjParamByPole reads and writes flat
' Collections in groups of four items (graphic, begin number, end number, element id), sorts all
' break points along a line or arc, and rebuilds one group per segment between neighbouring
' points.
Imports System.Linq
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports System.Windows.Forms
Imports ElevationLib.MemoryProperDataClass
Imports CPTCalc.Secondary
Imports ComponentLib.ComponentOprClass
Imports CPTCalc.ComponentDrawing
Imports CPTCalc.UtileOpr
Imports CXConversionLib
Imports CPTCalc.AllOutArrangeClass
Imports CPTCalc.GzGraphy
Imports ComponentLib
Imports CPTCalc.PublicDataClass
Imports CPTCalc.AngularPlineGraphy
Imports CPTCalc.WallGraphList
Imports CPTCalc.BatchCalcGraghy
Imports CPTCalc.CalcAllGraghy
Imports CPTCalc.CalcGraphy
Imports CPTCalc.ChangeCableClass
Imports CPTCalc.FrmFloorPole
Imports CPTCalc.FuncImplied
Imports CPTCalc.JsonGraphy
Imports CPTCalc.ToolDouble
Imports CPTCalc.ToolFunc
Imports CPTCalc.WriteData
Imports LockClass.SetLockClassCls
Imports RevitLib.RevitDBOClass
Imports CPTCalc.PubModule
Imports Func.PubObjClass
Imports ComponentLib.DoorWindowClass
Imports BaseControlLib.RichComBox
Imports CXConversionLib.ConvertElementData

Partial Public Class BaseGraphy


    '------------------------------------------------------------
    Public Function GetBoardTJByLineObjs(ByVal GraphyObj As GraphicsBlock, ByVal elem As Element, _
                                          ByVal IsDeco As Boolean, _
                                          ByVal colCrossFloor As Collection, ByRef col3DCheckId As Collection) As Double   'byval 墙体标高，ByVal 墙身图形，ByVal 轮廓线集合，
        Dim UpHeight As Integer = 0
        Dim DownHeight As Integer = 0
        ' The form property picks the height helper: the five listed forms (constructional column,
        ' ring beam, rectangular component, beam, flat beam) use GetQFAbsoluteUDHeight, and every
        ' other form uses the wall helper. The two helpers take the down and up outputs in
        ' opposite argument orders, so each call must keep the order its own helper expects.
        Dim strForm As String = GetProperValue(elem, m_doc, ProperNameClass.FormProperName)
        If strForm = "构造柱" OrElse strForm = "圈梁" OrElse strForm = "矩形构件" OrElse strForm = "梁" OrElse strForm = "扁梁" Then
            GetQFAbsoluteUDHeight(m_doc, m_app, elem, DownHeight, UpHeight)
        Else
            GetWallAbsoluteUDHeight(m_doc, elem, UpHeight, DownHeight)
        End If
        ' The result is returned unchanged, and it is 0 when no board in colCrossFloor crosses the
        ' element's height range.
        Return GetBoardTJByLineObjUDHeight(GraphyObj, UpHeight, DownHeight, elem, IsDeco, colCrossFloor, col3DCheckId)
    End Function


    ''' <summary>
    ''' For each board in colCrossFloor whose height range crosses upheight..downheight, adds the
    ''' plan area shared by GraphyObj and the board's bottom outline times the depth the element
    ''' reaches into the board's structural part. It then subtracts area times overlap depth for
    ''' each pair of mutually crossing boards. Returns 0 for a null or empty collection; every board
    ''' that reaches the area step has its id recorded in col3DCheckId.
    ''' </summary>
    Private Function GetBoardTJByLineObjUDHeight(ByVal GraphyObj As GraphicsBlock, ByVal upheight As Integer, ByVal downheight As Integer, ByVal elem As Element, _
                                      ByVal IsDeco As Boolean, _
                                      ByVal colCrossFloor As Collection, ByRef col3DCheckId As Collection) As Double   'byval 墙体标高，ByVal 墙身图形，ByVal 轮廓线集合，
        Dim ColCeFuZWAreaObj() As GraphicsBlock = Nothing
        Dim dblAllBoardTJ As Double = 0
        Dim boardHeight As Integer = 0 '板顶标高
        Dim boardDowmheight As Integer = 0 '板底标高
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return 0
        For Each boardNew As Element In colCrossFloor
            ' Resetting per board keeps a helper that leaves an output untouched from carrying the
            ' previous board's heights forward.
            boardHeight = 0
            boardDowmheight = 0
            GetBoardAbsoluteUDHeight(m_doc, boardNew, boardHeight, boardDowmheight)
            Dim boardType As Integer = 0
            ' IsCross fills boardType with an overlap depth between the element's and the board's
            ' height ranges, which is used below as a thickness; boards with no overlap are
            ' skipped.
            If Not IsCross(upheight, downheight, boardHeight, boardDowmheight, boardType) Then Continue For
            Dim ColBoardObj As GraphicsBlock = GetBoardBottomAreaObj(boardNew)
            If ColBoardObj Is Nothing Then Continue For
            Dim surfaceply As Double = 0
            Dim belowply As Double = 0
            ' belowply and surfaceply are the board's lower and upper layer thicknesses, and the
            ' branches below trim boardType to the part inside the board between them. Example:
            ' top 3000, bottom 2880 (120 thick), surfaceply 20, belowply 10. boardType 15 skips
            ' the board, 60 becomes 40, and 115 becomes 120-10-20 = 90. A value of 150 exceeds the
            ' thickness, matches no branch and stays 150.
            GetBoardUDSurfacePly(m_doc, boardNew, belowply, surfaceply)
            '根据板顶板底标高：判断正上浇筑，正下浇筑情况修正boardtype
            If boardType <= surfaceply Then
                '完全处于上部浇筑
                Continue For
            ElseIf boardType > surfaceply And boardType <= Math.Abs(boardHeight - boardDowmheight) - belowply Then
                '墙贯通上部，贯入下部的厚度小于板厚度，所以 boardtype 是实际上浇筑伸入板的厚度
                boardType = boardType - surfaceply
            ElseIf boardType > Math.Abs(boardHeight - boardDowmheight) - belowply And boardType <= Math.Abs(boardHeight - boardDowmheight) Then
                '墙贯通下部，贯入上部的厚度大于板厚度
                boardType = Math.Abs(boardHeight - boardDowmheight) - belowply - surfaceply
            End If

            Dim ColBoardArea() As UnionBlock = Nothing

            ' Intersects the element's plan graphic with the board's bottom outline; ColBoardArea
            ' receives the overlapping pieces, or stays Nothing when they do not overlap, in which
            ' case the board is skipped.
            OverlayClass.GetOverGraphy(CadObj, GraphyObj, ColBoardObj, ColBoardArea)
            If ColBoardArea Is Nothing Then Continue For
            '---------高-------
            Dim areaTJ As Double = 0
            For k As Integer = 0 To ColBoardArea.Length - 1
                areaTJ = areaTJ + ColBoardArea(k).CalcArea

                Dim dblTowBoardJohn As Double = 0 '相交板之间相加
                If ColCeFuZWAreaObj IsNot Nothing Then
                    For j As Integer = 0 To ColCeFuZWAreaObj.Length - 1
                        Dim dataTable As UnionBlock() = Nothing
                        OverlayClass.GetOverGraphy(CadObj, ColBoardArea(k), ColCeFuZWAreaObj(j), dataTable)
                        If dataTable IsNot Nothing Then
                            For m As Integer = 0 To dataTable.Length - 1
                                dblTowBoardJohn = dblTowBoardJohn + dataTable(m).CalcArea
                            Next
                        End If
                    Next
                End If
                areaTJ = areaTJ - dblTowBoardJohn
            Next
            ' Area times adjusted depth is added once per board, e.g. overlap pieces totalling 2.5
            ' at depth 40 add 100.
            dblAllBoardTJ = dblAllBoardTJ + areaTJ * boardType '*截面面积

            ' A Collection throws on a duplicate key, so the id string is checked as a key before
            ' adding; the stored item is the integer id.
            If Not col3DCheckId.Contains(boardNew.Id.IntegerValue.ToString) Then
                col3DCheckId.Add(boardNew.Id.IntegerValue, boardNew.Id.IntegerValue.ToString)
            End If
            ' This second pass removes double counting where two crossing boards overlap each
            ' other inside this element's area. Only boards with a strictly larger id are paired,
            ' so each pair is handled once, from its lower-id board. The pair is handled whether
            ' or not the higher-id board itself crossed the element.
            For Each boardNewAgin As Element In colCrossFloor
                If boardNewAgin.Id <> boardNew.Id AndAlso boardNewAgin.Id.IntegerValue >= boardNew.Id.IntegerValue Then

                    Dim newboardHeight As Integer = 0 '板顶标高
                    Dim newboardDowmheight As Integer = 0 '板底标高
                    GetBoardAbsoluteUDHeight(m_doc, boardNewAgin, newboardHeight, newboardDowmheight)
                    Dim newboardType As Double = 0
                    ' Here the overlap is measured between the two boards' height ranges, and
                    ' newboardType is the depth removed per unit of shared area.
                    If IsCross(boardHeight, boardDowmheight, newboardHeight, newboardDowmheight, newboardType) Then
                        Dim newColBoardObj As GraphicsBlock = GetBoardBottomAreaObj(boardNewAgin)
                        ' This Continue For moves on to the next candidate board, not to the next
                        ' outer board.
                        If newColBoardObj Is Nothing Then Continue For

                        Dim newColBoardArea() As UnionBlock = Nothing
                        For Each pg As UnionBlock In ColBoardArea
                            ' Each overlap piece of the current board is intersected with the
                            ' other board's outline; a Nothing result skips only that piece.
                            OverlayClass.GetOverGraphy(CadObj, pg, newColBoardObj, newColBoardArea)
                            If newColBoardArea Is Nothing Then Continue For

                            '---------高-------
                            For Each labelGr As GraphicsBlock In newColBoardArea
                                ' E.g. a shared piece of area 0.5 with overlap depth 30 takes 15
                                ' off the total; nothing clamps the total, so deductions can
                                ' outweigh the per-board sums.
                                dblAllBoardTJ = dblAllBoardTJ - labelGr.CalcArea * newboardType '*截面面积

                            Next
                        Next
                    End If
                End If
            Next
        Next

        Return dblAllBoardTJ


    End Function


    '将一个对象属性集合排序输出 （线条和弧线排序 按照柱或者圈梁排列）
    Public Sub GetOrderObjParamByPole(ByVal GraphyObj As GraphicsBlock, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' ObjParam and reObjParam are 1-based Collections in groups of four: graphic, integer
        ' begin number, integer end number, element id. Loops step by 4 from 1 and read offsets +1
        ' to +3. reObjParam is always replaced with a new Collection, so an empty or null input
        ' gives an empty result.
        reObjParam = New Collection
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Return
        ' The point list starts with GraphyObj's own end points; each input piece then appends its
        ' two end points, two slots at a time.
        Dim sideAry() As PointDouble = New PointDouble(1) {}
        GraphyObj.GetBegEndPoint(sideAry(0), sideAry(1))
        '先整理 第一个和最后一个点 尽量象柱或者圈梁类似；
        For i As Integer = 1 To ObjParam.Count Step 4
            Dim objPr As GraphicsBlock = ObjParam.Item(i)
            ' Pieces shorter than 1 unit contribute no break points.
            If objPr.CalcLen < 1 Then Continue For
            Dim breakPar() As PointDouble = New PointDouble(1) {}
            objPr.GetBegEndPoint(breakPar(0), breakPar(1))


            If sideAry Is Nothing Then
                ReDim sideAry(1)
            Else
                ReDim Preserve sideAry(sideAry.Length + 1)
            End If
            sideAry(sideAry.Length - 2) = breakPar(0)
            sideAry(sideAry.Length - 1) = breakPar(1)
        Next

        If sideAry Is Nothing OrElse sideAry.Length = 0 Then Return
        ' OrderLineArc sorts the collected points along GraphyObj so that consecutive entries
        ' bound the output segments; equal neighbours are skipped below, so coincident break
        ' points yield no zero-length segment.
        OrderLineArc(sideAry, GraphyObj)
        ' These hold the merged range returned by IsCrossMax and are shared by both branches and
        ' all segments, with no reset between segments.
        Dim startpointNum As Integer = 0
        Dim endpointNum As Integer = 0
        ' Straight outlines are handled here and return early; any other GraphyObj falls through
        ' to the arc branch.
        If TypeOf GraphyObj Is PolyLineBlock Then
            For i As Integer = 0 To sideAry.Length - 2
                If IsSamePoint(sideAry(i), sideAry(i + 1)) Then
                    Continue For
                End If
                ' isSidePoint gathers the 1-based indices of input pieces that start at sideAry(i)
                ' or that IsBreakLine reports as passing through it; a piece that only ends at
                ' that point is left out.
                Dim isSidePoint() As Integer = Nothing
                For j As Integer = 1 To ObjParam.Count Step 4
                    Dim objPr As GraphicsBlock = ObjParam.Item(j)
                    Dim breakPar() As PointDouble = New PointDouble(1) {}
                    objPr.GetBegEndPoint(breakPar(0), breakPar(1))
                    OrderLineArc(breakPar, GraphyObj)
                    If IsSamePoint(sideAry(i), breakPar(0)) Then
                        If isSidePoint Is Nothing Then
                            ReDim isSidePoint(0)
                        Else
                            ReDim Preserve isSidePoint(isSidePoint.Length)
                        End If
                        isSidePoint(isSidePoint.Length - 1) = j
                    Else
                        If IsSamePoint(sideAry(i), breakPar(1)) Then
                            '末尾已经包括不再进行判断
                            Continue For
                        End If
                        If IsBreakLine(breakPar(0), breakPar(1), sideAry(i)) = True Then
                            '是打断点
                            If isSidePoint Is Nothing Then
                                ReDim isSidePoint(0)
                            Else
                                ReDim Preserve isSidePoint(isSidePoint.Length)
                            End If
                            isSidePoint(isSidePoint.Length - 1) = j


                        End If
                    End If
                Next
                '遍历完毕
                If isSidePoint Is Nothing Then
                    ' No piece covers this segment, so it is emitted as a plain line with zero
                    ' begin, end and id.
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(sideAry(i), sideAry(i + 1)))
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                Else
                    '有打断点
                    Dim num As Integer = isSidePoint(0)
                    ' The first covering piece supplies the default numbers and the id at offset
                    ' +3. If IsPole or IsLBQHJD accepts the element with that id, the piece wins
                    ' outright and the other covering pieces are ignored.
                    Dim ptbeg As Integer = 0
                    Dim ptend As Integer = 0
                    Dim brknPlineExtendID As Integer = 0
                    ptbeg = ObjParam.Item(num + 1)
                    ptend = ObjParam.Item(num + 2)
                    brknPlineExtendID = ObjParam.Item(num + 3)
                    If IsPole(m_doc.GetElement(New ElementId(CInt(ObjParam.Item(num + 3))))) OrElse IsLBQHJD(m_doc.GetElement(New ElementId(CInt(ObjParam.Item(num + 3))))) Then
                        reObjParam.Add(LayerObjectClass.ConstructGraphy(sideAry(i), sideAry(i + 1)))
                        reObjParam.Add(ptbeg)
                        reObjParam.Add(ptend)
                        reObjParam.Add(brknPlineExtendID)
                    Else
                        '防止有多个点一起排在断点之前
                        For j As Integer = 1 To isSidePoint.Length - 1
                            ' Otherwise the remaining covering pieces are scanned in order. The
                            ' first one whose element IsPole or IsLBQHJD accepts replaces the
                            ' numbers and id and stops the scan. Each of the others is merged into
                            ' the current range by IsCrossMax. A reversed piece (end below begin)
                            ' also takes over the id when the current end lies beyond the merged
                            ' end.
                            num = isSidePoint(j)
                            Dim objPr As GraphicsBlock = ObjParam.Item(num)
                            Dim objbeg As Integer = ObjParam.Item(num + 1)
                            Dim objend As Integer = ObjParam.Item(num + 2)
                            Dim breakParCh() As PointDouble = New PointDouble(1) {}
                            objPr.GetBegEndPoint(breakParCh(0), breakParCh(1))
                            OrderLineArc(breakParCh, objPr)
                            '在相同的点里面 再次进行相交判断
                            If IsPole(m_doc.GetElement(New ElementId(CInt(ObjParam.Item(num + 3))))) OrElse IsLBQHJD(m_doc.GetElement(New ElementId(CInt(ObjParam.Item(num + 3))))) Then
                                ptbeg = ObjParam.Item(num + 1)
                                ptend = ObjParam.Item(num + 2)
                                brknPlineExtendID = ObjParam.Item(num + 3)
                                Exit For
                            Else
                                If IsCrossMax(ptbeg, ptend, objbeg, objend, startpointNum, endpointNum) Then
                                    If objend < objbeg Then
                                        If ptend > endpointNum Then
                                            brknPlineExtendID = ObjParam.Item(num + 3)
                                        End If
                                        ptbeg = startpointNum
                                        ptend = endpointNum
                                    Else
                                        ptbeg = startpointNum
                                        ptend = endpointNum
                                    End If
                                End If
                            End If
                        Next
                        ' Each covered segment yields exactly one group of four, carrying whatever
                        ' numbers and id the scan settled on.
                        reObjParam.Add(LayerObjectClass.ConstructGraphy(sideAry(i), sideAry(i + 1)))

                        reObjParam.Add(ptbeg)
                        reObjParam.Add(ptend)
                        reObjParam.Add(brknPlineExtendID)
                    End If
                End If
            Next
            Return
        End If

        'polyArc
        Dim origin As PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
        Dim radius As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
        '排序后一定是环状的
        For i As Integer = 0 To sideAry.Length - 2
            '两点不相等
            If IsSamePoint(sideAry(i), sideAry(i + 1)) Then
                Continue For
            End If

            Dim isSidePoint() As Integer = Nothing
            For j As Integer = 1 To ObjParam.Count Step 4
                Dim objPr As GraphicsBlock = ObjParam.Item(j)
                Dim breakPar() As PointDouble = New PointDouble(1) {}
                objPr.GetBegEndPoint(breakPar(0), breakPar(1))
                OrderLineArc(breakPar, objPr)
                '转换角度：图形按照逆时针绘制，算法按照顺时针绘制，所以图形角度转换
                Dim StartAngle As Double = 360 - CType(objPr, ArcBlock).EndAng
                Dim EndAngle As Double = 360 - CType(objPr, ArcBlock).StartAng
                If IsSamePoint(sideAry(i), breakPar(0)) Then
                    If isSidePoint Is Nothing Then
                        ReDim isSidePoint(0)
                    Else
                        ReDim Preserve isSidePoint(isSidePoint.Length)
                    End If
                    isSidePoint(isSidePoint.Length - 1) = j
                Else
                    If IsSamePoint(sideAry(i), breakPar(1)) Then
                        Continue For
                    End If
                    ' The point counts as covered when IsBreakArc accepts it for this circle and
                    ' the piece's converted angle span.
                    If IsBreakArc(origin, radius, StartAngle, EndAngle, sideAry(i)) Then
                        '是打断点
                        If isSidePoint Is Nothing Then
                            ReDim isSidePoint(0)
                        Else
                            ReDim Preserve isSidePoint(isSidePoint.Length)
                        End If
                        isSidePoint(isSidePoint.Length - 1) = j


                    End If
                End If
            Next
            Dim brknPlineExtendID As Integer = 0
            ' Uncovered arc segments get zero begin, end and id, as in the line branch.
            If isSidePoint Is Nothing Then

                Dim startangle1 As Double = 0
                Dim endangle1 As Double = 0
                GetBegEndPtAngle(sideAry(i), sideAry(i + 1), GraphyObj, startangle1, endangle1)
                reObjParam.Add(LayerObjectClass.ConstructGraphy(origin, radius, startangle1, endangle1))

                reObjParam.Add(0)
                reObjParam.Add(0)
                reObjParam.Add(0)

            Else
                '防止有多个点一起排在断点之前
                Dim pointtool As Integer = isSidePoint(0)
                ' The selection works as in the line branch: the first covering piece is the
                ' default, a piece accepted by IsPole or IsLBQHJD wins and ends the scan, and any
                ' other pieces merge their ranges through IsCrossMax.
                Dim ptbeg As Integer = 0
                Dim ptend As Integer = 0
                Dim objPr As GraphicsBlock = ObjParam.Item(pointtool)
                ptbeg = ObjParam.Item(pointtool + 1)
                ptend = ObjParam.Item(pointtool + 2)
                brknPlineExtendID = ObjParam.Item(pointtool + 3)
                If IsPole(m_doc.GetElement(New ElementId(CInt(ObjParam.Item(pointtool + 3))))) OrElse IsLBQHJD(m_doc.GetElement(New ElementId(CInt(ObjParam.Item(pointtool + 3))))) Then
                    Dim startangle3 As Double = 0
                    Dim endangle3 As Double = 0
                    GetBegEndPtAngle(sideAry(i), sideAry(i + 1), GraphyObj, startangle3, endangle3)
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(origin, radius, startangle3, endangle3))

                    reObjParam.Add(ptbeg)
                    reObjParam.Add(ptend)
                    reObjParam.Add(brknPlineExtendID)
                Else
                    For j As Integer = 1 To isSidePoint.Length - 1
                        pointtool = isSidePoint(j)
                        objPr = ObjParam.Item(pointtool)
                        Dim objbeg As Integer = ObjParam.Item(pointtool + 1)
                        Dim objend As Integer = ObjParam.Item(pointtool + 2)
                        Dim breakParCh() As PointDouble = New PointDouble(1) {}
                        objPr.GetBegEndPoint(breakParCh(0), breakParCh(1))
                        OrderLineArc(breakParCh, objPr)
                        If IsPole(m_doc.GetElement(New ElementId(CInt(ObjParam.Item(pointtool + 3))))) OrElse IsLBQHJD(m_doc.GetElement(New ElementId(CInt(ObjParam.Item(pointtool + 3))))) Then
                            ptbeg = ObjParam.Item(pointtool + 1)
                            ptend = ObjParam.Item(pointtool + 2)
                            brknPlineExtendID = ObjParam.Item(pointtool + 3)
                            Exit For
                        End If
                        If IsCrossMax(ptbeg, ptend, objbeg, objend, startpointNum, endpointNum) Then
                            If objend < objbeg Then

                                If ptend > endpointNum Then
                                    brknPlineExtendID = ObjParam.Item(pointtool + 3)
                                End If
                                ptbeg = startpointNum
                                ptend = endpointNum
                            Else
                                ptbeg = startpointNum
                                ptend = endpointNum
                            End If

                        End If
                    Next
                    Dim startangle2 As Double = 0
                    Dim endangle2 As Double = 0
                    GetBegEndPtAngle(sideAry(i), sideAry(i + 1), GraphyObj, startangle2, endangle2)
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(origin, radius, startangle2, endangle2))

                    reObjParam.Add(ptbeg)
                    reObjParam.Add(ptend)
                    reObjParam.Add(brknPlineExtendID)
                End If
            End If

        Next
    End Sub


End Class
