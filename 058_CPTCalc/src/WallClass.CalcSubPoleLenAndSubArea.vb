' Works out how much of one wall side outline is taken up by crossing poles, RFQ poles and
' T-shaped walls, so that this part can be deducted instead of counted as wall side area.
' CalcSubPoleLen intersects each element's plan graphic with the side graphic to get overlap
' lines. When the element spans the wall's whole height (the class fields upheight and
' downHeight), only the line length is summed. Otherwise the length times the overlap height is
' added to an area. Overlap lines and processed element ids go back to the caller through
' poleWallLineObjParam and col3DCheckId.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CadLib.CADOperation
Partial Public Class WallClass


    Inherits BaoWenDecorateBase

    '（前提条件：1、柱子与墙垂直，2、墙可能是一面墙一段，也可能折墙或曲墙）
    ''' <summary>
    ''' 计算与墙相交柱子侧面部分长度和墙侧面部分面积（不要重复计算到墙的上下平面面积中）
    ''' </summary>
    ''' <param name="curWall"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="colCrossRFQPole"></param>
    ''' <param name="rfqPolelen"></param>
    ''' <param name="rfqPolembSubArea"></param>
    ''' <param name="colCrossTwall"></param>
    ''' <param name="sideObj"></param>
    ''' <param name="poleObjs"></param>
    ''' <param name="mbSubArea"></param>
    ''' <param name="mbSubFormula"></param>
    ''' <param name="poleWallLineObjParam"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <returns></returns>
    Private Function CalcSubPoleLen(ByVal curWall As Element, ByVal colCrossPole As Collection, ByVal colCrossRFQPole As List(Of PoleInfo),
                            ByRef rfqPolelen As Double, ByRef rfqPolembSubArea As Double,
                            ByVal colCrossTwall As Collection,
                            ByVal sideObj As GraphicsBlock,
                            ByRef poleObjs() As GraphicsBlock,
                            ByRef mbSubArea As Double, ByRef mbSubFormula As String,
                            ByRef poleWallLineObjParam As Collection,
                            ByRef col3DCheckId As Collection) As Double
        '//-1,获取墙的一个侧面
        '      '根据相交的每一根柱子拉出线条，求线条与侧面重叠的线条
        '      '根据每一个线条去求与其他相交的类扣减计算
        '      '最后再加在一起
        '      '//-2,判断是否有RFQ柱子相交，而其在墙下
        '      '根据相交的每一根RFQ柱子拉出线条与墙侧面的相交线条
        '      '从中找到在墙侧面中下的线条扣减
        '      '//-3,对在墙侧面内有柱子，又没有出头到墙外的，求其扣除面积，加在墙全局变量上
        '      '减去其他相交的柱子、墙面积
        Dim pole As Element

        ' Poles and T-walls are merged so that one loop handles both. Poles are added first, so
        ' their areas are already in tempPoleObjs when the T-walls are trimmed against them.
        Dim colCrossObj As Collection
        ' Grows by one for each element whose graphic produced overlap lines, RFQ poles first.
        ' T-wall lines are checked against it, and it is returned as poleObjs, staying Nothing
        ' when nothing overlapped.
        Dim tempPoleObjs() As GraphicsBlock = Nothing

        ' Cleared first so the caller never keeps an array from an earlier call, including on the
        ' early returns below.
        poleObjs = Nothing
        ' Without a side graphic there is nothing to intersect, so 0 is returned and the ByRef
        ' totals are left untouched.
        If sideObj Is Nothing Then Return 0
        colCrossObj = New Collection
        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
            '         '扣减所有跟墙相交的柱子面积
            For Each pole In colCrossPole
                colCrossObj.Add(pole)
            Next
        End If
        If Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count > 0 Then
            '         '扣减所有跟墙相交的T形墙面积
            For Each element As Element In colCrossTwall
                colCrossObj.Add(element)
            Next
        End If
        ' Sums the lengths of lines from poles and T-walls that span the wall's full height, and
        ' becomes the function result; full-height RFQ lengths go to rfqPolelen instead.
        Dim jk As Double = 0
        ' colCrossObj is never Nothing here, so the function leaves early only when neither
        ' crossing list nor the RFQ list holds anything.
        If colCrossObj Is Nothing OrElse colCrossObj.Count = 0 Then
            If colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0 Then
                Return 0
            End If
        End If
        ' The caller's collection is replaced only after the early returns, so on those returns it
        ' keeps what was passed in. Each overlap line is stored as four consecutive entries: line,
        ' element top, element bottom, element id.
        poleWallLineObjParam = New Collection
        Dim curBaoWenLine As GraphicsBlock
        Dim rfqPoleObj As GraphicsBlock = Nothing
        Dim wallPoscontainsPole As Boolean

        If Not colCrossRFQPole Is Nothing Then
            For Each component As PoleInfo In colCrossRFQPole
                ''判断两者是否相交
                Dim rfqPolehigheight As Integer = CInt(component.upHeight)
                Dim rfqPoleLowheight As Integer = CInt(component.downHeight)

                Dim overlapHeight As Integer = 0
                ' Compares the wall's range with the pole's range; overlapHeight receives the
                ' shared height used below.
                wallPoscontainsPole = BaseGraphy.IsCross(upheight, downHeight, rfqPolehigheight, rfqPoleLowheight, overlapHeight)
                If Not wallPoscontainsPole Then Continue For

                rfqPoleObj = component.areaObj
                If Not rfqPoleObj Is Nothing Then
                    Dim LineObjArr() As GraphicsBlock = Nothing
                    ' Overlap pieces of the side outline and the pole area come back in
                    ' LineObjArr; when it stays Nothing the pole is skipped and not added to
                    ' tempPoleObjs.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideObj, rfqPoleObj, LineObjArr)
                    If Not LineObjArr Is Nothing Then
                        Dim locitems As Integer

                        ' Full-height test with a tolerance of 1. For a wall from 0 to 3000 with
                        ' overlapHeight 3000, only the line length counts. With overlapHeight
                        ' 1200, a 400-long line adds 400 * 1200 = 480000 to rfqPolembSubArea.
                        If Math.Abs(upheight - downHeight - overlapHeight) < 1 Then
                            For locitems = 0 To LineObjArr.Length - 1
                                curBaoWenLine = LineObjArr(locitems)
                                poleWallLineObjParam.Add(curBaoWenLine)
                                poleWallLineObjParam.Add(rfqPolehigheight)
                                poleWallLineObjParam.Add(rfqPoleLowheight)
                                poleWallLineObjParam.Add(component.id)


                                ' rfqPolelen and the other ByRef totals are added to and never
                                ' reset here, so the caller must zero them when a fresh total is
                                ' wanted.
                                rfqPolelen = rfqPolelen + curBaoWenLine.CalcLen()
                            Next
                            ' Keyed by the id string so that an element producing several lines is
                            ' recorded once; col3DCheckId is used without a Nothing check once an
                            ' overlap is found.
                            If Not col3DCheckId.Contains(component.id.ToString()) Then
                                col3DCheckId.Add(component.id, component.id.ToString)
                            End If
                        Else
                            For locitems = 0 To LineObjArr.Length - 1
                                curBaoWenLine = LineObjArr(locitems)
                                poleWallLineObjParam.Add(curBaoWenLine)
                                poleWallLineObjParam.Add(rfqPolehigheight)
                                poleWallLineObjParam.Add(rfqPoleLowheight)
                                poleWallLineObjParam.Add(component.id)

                                ' 墙内部分面积 = 线条长度 * overlapHeight
                                rfqPolembSubArea = rfqPolembSubArea + curBaoWenLine.CalcLen() * overlapHeight
                            Next
                            If Not col3DCheckId.Contains(component.id.ToString()) Then
                                col3DCheckId.Add(component.id, component.id.ToString)
                            End If
                        End If
                        If tempPoleObjs Is Nothing Then
                            ReDim tempPoleObjs(0)
                        Else
                            ' Length gives the new upper bound, so each ReDim Preserve adds
                            ' exactly one slot, which the next line fills.
                            ReDim Preserve tempPoleObjs(tempPoleObjs.Length)
                        End If
                        tempPoleObjs(tempPoleObjs.Length - 1) = rfqPoleObj

                    End If
                End If

            Next
        End If

        If Not colCrossObj Is Nothing Then
            For Each pole In colCrossObj
                ' Walls that are not T-walls are skipped, so among walls only T-walls get
                ' deducted.
                If TypeOf pole Is Wall Then
                    If Not IsTWall(pole) Then
                        Continue For
                    End If
                End If
                Dim curPoleUpheight As Integer = 0
                Dim curPoleDownHeight As Integer = 0
                ' Elements that are neither FamilyInstance nor Wall keep heights of 0 and 0 for
                ' the range test.
                If TypeOf pole Is FamilyInstance Then
                    ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, curPoleUpheight, curPoleDownHeight)
                ElseIf TypeOf pole Is Wall Then
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, pole, curPoleUpheight, curPoleDownHeight)
                End If
                Dim overlapHeight As Integer = 0
                wallPoscontainsPole = BaseGraphy.IsCross(upheight, downHeight, curPoleUpheight, curPoleDownHeight, overlapHeight)
                If Not wallPoscontainsPole Then
                    Continue For
                End If

                If TypeOf pole Is Wall Then
                    ' rfqPoleObj is reused for this element's plan graphic; for non-wall elements,
                    ' a False result from GetComponentAreaGraphy skips the element.
                    rfqPoleObj = BaseGraphy.GetWallGraphy(pole)
                Else
                    If Not ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, rfqPoleObj) Then Continue For
                End If
                If Not rfqPoleObj Is Nothing Then
                    Dim LineObjArr() As GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideObj, rfqPoleObj, LineObjArr)
                    If Not LineObjArr Is Nothing Then
                        If TypeOf pole Is Wall Then
                            For Each oneLine As GraphicsBlock In LineObjArr
                                Dim aa As Integer = 0
                                Dim tempLen2Global As Double = 0
                                Dim linelen As Double = 0
                                ' Each T-wall line is compared with the areas of every element
                                ' handled so far. If one contains the line completely, the line is
                                ' dropped; otherwise the lengths it shares with them are summed
                                ' into tempLen2Global for deduction.
                                If Not tempPoleObjs Is Nothing Then
                                    For aa = 0 To tempPoleObjs.Length - 1
                                        Dim curLineObj As GraphicsBlock = tempPoleObjs(aa)
                                        If GraphicsMathLib.LayerObjectClass.IsFullContain(curLineObj, oneLine) Then
                                            '跟柱子的线条完全相交，故不用计算
                                            Exit For
                                        End If
                                        '求与全局部分梁有相交的长度，要减少的内部长度
                                        Dim tempcolFirst As New Collection
                                        '墙全局扣减，墙不要跟构造柱相交
                                        If GraphicsMathLib.ComponentMath.LineArea(oneLine, curLineObj, tempcolFirst) Then
                                            ' LineArea returns the shared segment as four
                                            ' coordinate items, and their distance is the length
                                            ' to deduct.
                                            tempLen2Global = tempLen2Global + MathClass.CalcDistance(CDbl(tempcolFirst.Item(1)), CDbl(tempcolFirst.Item(2)), CDbl(tempcolFirst.Item(3)), CDbl(tempcolFirst.Item(4)))
                                        End If

                                    Next aa
                                    ' aa below the array length means the inner loop ended through
                                    ' Exit For, i.e. the line was fully contained, so it is
                                    ' skipped.
                                    If aa < tempPoleObjs.Length Then Continue For
                                End If
                                ''2.求与墙相交线条的压在墙的长度
                                linelen = oneLine.CalcLen()

                                ' For example, a 600-long line sharing 200 with an earlier area
                                ' leaves 400; a result of 0 or less means earlier areas already
                                ' cover it.
                                If linelen - tempLen2Global <= 0 Then Continue For
                                ' CInt rounds the remaining length to a whole number before it is
                                ' stored and summed.
                                linelen = CInt(linelen - tempLen2Global)
                                poleWallLineObjParam.Add(oneLine)
                                poleWallLineObjParam.Add(curPoleUpheight)
                                poleWallLineObjParam.Add(curPoleDownHeight)
                                poleWallLineObjParam.Add(pole.Id.IntegerValue)

                                If Math.Abs(upheight - downHeight - overlapHeight) < 1 Then

                                    jk = jk + linelen

                                Else
                                    ' 与墙相交的T形墙线条
                                    ' 墙内部分面积 = 线条长度 * overlapHeight

                                    mbSubArea = mbSubArea + linelen * overlapHeight

                                    ' Each partial-height part appends its length and height, each
                                    ' divided by 1000 and passed through CTDbl, so the formula
                                    ' text grows in step with mbSubArea.
                                    mbSubFormula = mbSubFormula & CTDbl((linelen / 1000)) & "" & CTDbl(overlapHeight / 1000) & ""

                                End If
                                ''3.记录已计算的构件
                                If Not col3DCheckId.Contains(pole.Id.IntegerValue.ToString()) Then
                                    col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                End If
                            Next

                        Else

                            ' Pole lines are not trimmed against earlier areas. Each counts at
                            ' full length, into jk for full-height poles or into mbSubArea times
                            ' overlapHeight otherwise.
                            If Math.Abs(upheight - downHeight - overlapHeight) < 1 Then
                                For j As Integer = 0 To LineObjArr.Length - 1
                                    Dim line = LineObjArr(j)
                                    poleWallLineObjParam.Add(line)
                                    poleWallLineObjParam.Add(curPoleUpheight)
                                    poleWallLineObjParam.Add(curPoleDownHeight)
                                    poleWallLineObjParam.Add(pole.Id.IntegerValue)

                                    jk = jk + line.CalcLen
                                Next
                                If Not col3DCheckId.Contains(pole.Id.IntegerValue.ToString()) Then
                                    col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                End If
                            Else
                                For locitems As Integer = 0 To LineObjArr.Length - 1
                                    curBaoWenLine = LineObjArr(locitems)

                                    poleWallLineObjParam.Add(curBaoWenLine)
                                    poleWallLineObjParam.Add(curPoleUpheight)
                                    poleWallLineObjParam.Add(curPoleDownHeight)
                                    poleWallLineObjParam.Add(pole.Id.IntegerValue)


                                    ' 墙内部分面积 = 线条长度 * overlapHeight

                                    mbSubArea = mbSubArea + curBaoWenLine.CalcLen() * overlapHeight

                                    mbSubFormula = mbSubFormula & CTDbl((curBaoWenLine.CalcLen() / 1000)) & "" & CTDbl(overlapHeight / 1000) & ""

                                Next
                                If Not col3DCheckId.Contains(pole.Id.IntegerValue.ToString()) Then
                                    col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                End If
                            End If

                        End If
                        ' Same growth as for RFQ poles, so later T-walls are trimmed against this
                        ' element's area as well, including earlier T-walls.
                        If tempPoleObjs Is Nothing Then
                            ReDim tempPoleObjs(0)
                        Else
                            ReDim Preserve tempPoleObjs(tempPoleObjs.Length)
                        End If
                        tempPoleObjs(tempPoleObjs.Length - 1) = rfqPoleObj

                    End If
                End If
            Next
        End If
        ' Handed back even when jk is 0, so the caller still gets the graphics of partial-height
        ' or RFQ overlaps.
        poleObjs = tempPoleObjs
        ' Only full-height pole and T-wall lengths form the result; partial-height parts reach the
        ' caller through mbSubArea, mbSubFormula and the RFQ totals.
        Return jk
    End Function


    ''' <summary>
    ''' 	3.3第３步：计算墙内侧面积
    ''' 墙的总面积 B = 墙与全部不与梁平的柱子、跟墙面相交并在全局里扣减了的与墙相碰的（结构梁、墙、柱）重叠的长度
    '* （圈梁/结构柱的顶或底的最大板厚 - 与多个梁交叉产生的比最大板厚更小的板厚）
    ''' </summary>
    Private Sub CalcSubArea()
        '这里就不需要计算构造柱的面积了，  构造柱面积已经在做全局变量清空的时候就已经计算完成
    End Sub
End Class
