' Computes an area figure and a readable formula for the current element and writes both into
' calcResult. The rule list decides which deductions and additions apply, and class-level state
' supplies the element and its related collections. In the rectangular case the area is run length
' times height, converted by dividing by 1000 twice. Holes, crossing openings and top trims are
' then subtracted or added from the records that GetQQParam returns. In the non-rectangular case
' all of that is replaced by a polygon area minus the sub-areas from GetWQMSubArea. Either way,
' the ids of deducted elements go to GetDedectionsCheckContent last.
Imports System.Windows.Forms.TreeListView
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports Func
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports System.Math

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
#Region "墙、门、窗、柱、地板、房间、线、板..."
    ''' <summary>
    ''' In the rectangular path, lengths are divided by 1000 and areas by 1000 twice, while
    ''' polygonQQArea and the GetWQMSubArea figures are used as given. calcResult is passed ByRef,
    ''' and its formula and result are overwritten, not merged with earlier values. NoInlining keeps
    ''' this method as its own call frame under the JIT.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcQqArea(ByVal decSolid As Solid, ByVal face As Face, ByVal wlist As List(Of Wall), ByVal len As Double, ByVal polygonQQArea As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal colCrossTJX As Collection, ByVal mlcArea As Double, ByVal mlcFormula As String, ByVal DedMcmPRECISION As Double, ByVal areaHoleCondition As Double, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal isQDorDE As Boolean)
        ' inter collects the element sets that the non-rectangular path hands to GetWQMSubArea,
        ' and it only receives the sets whose rule is present.
        Dim inter As New decInterElem()
        Dim subside As Double = 0.0
        Dim deditsubside As Boolean = False
        Dim dedColumMcd As Boolean = False
        Dim calcarea As Double = 0.0
        Dim formulaMcd As String = String.Empty
        Dim dedColumStep As Boolean = False
        Dim dedcolTJX As Boolean = False
        Dim dedWallRampway As Boolean = False
        Dim isStair As Boolean = False
        Dim tempStepCol As Collection = Nothing
        Dim tempRampwayCol As Collection = Nothing
        Dim tempGapSolid As Double = 0.0
        Dim bottomDedectionArea As Double = 0.0
        ' Each rule key is looked up by exact match in arrRule. With no rules every flag stays
        ' False and calcarea stays 0, so the result is only length times height less the gap and
        ' bottom figures.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then '规则设置
            '是否扣除立柱
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then
                ' This rule also brings in the caller's precomputed mlcArea and mlcFormula, which
                ' the rectangular path subtracts from the result and appends to the formula.
                inter.ColInterMcd = colMCD
                dedColumMcd = True
                calcarea = mlcArea
                formulaMcd = mlcFormula
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5272)) Then
                ' Switches on the side-length add-on that CalcColumeSideLen computes further down.
                deditsubside = True
            End If
            '即使抹灰扣除台阶 展开区域可能要扣除
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16294)) Then
                dedColumStep = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15610)) Then
                ' The step and rampway sets reach GetQQArea and inter only when their rules are
                ' present; otherwise GetQQArea receives Nothing for them.
                tempStepCol = colStep
                inter.ColInterStep = colStep
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15620)) Then
                tempRampwayCol = colRampway
                inter.ColInterRampway = colRampway
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14948)) Then
                ' colCrossTJX from the caller only reaches inter here, while the rectangular path
                ' sums item i+4 of each hole record instead.
                dedcolTJX = True
                inter.ColInterTJX = colCrossTJX
            End If
        End If
        ' GetWallAbsoluteUDHeight is expected to fill these with the element's top and bottom. As
        ' Integers they lose any fraction, and IsCross later uses them to clip each hole to the
        ' element's vertical span.
        Dim wallTop As Integer = 0
        Dim wallBottom As Integer = 0
        GetWallAbsoluteUDHeight(m_doc, curEle, wallTop, wallBottom)
        ' Abs gives the span whichever way round the two values come back. It is only a default,
        ' because any hole record below replaces it.
        Dim coefficient As Double = Abs(wallTop - wallBottom)
        Dim tempCheck As New QM3DCheckIdClass
        Dim colHoleWidthHeight As Collection = Nothing, colCulvertHoleId As New Collection
        Dim colMcdHolesNotCollect As Collection
        ' GetQQParam must run first, because it supplies colHoleWidthHeight and the id sets in
        ' tempCheck that every later step reads. The Boolean isQDorDE is converted with CType, so
        ' True becomes -1 and False becomes 0.
        GetQQParam(CurGraphy, wlist, deditsubside, dedColumMcd, dedColumStep, colHoleWidthHeight, tempCheck, CType(isQDorDE, Integer), areaHoleCondition)
        ' GetQQArea fills tempGapSolid and bottomDedectionArea, and both are later subtracted from
        ' the result after dividing by 1000 twice.
        GetQQArea(curEle, tempStepCol, tempRampwayCol, Nothing, tempGapSolid, bottomDedectionArea, 0.0, tempCheck)
        If dedColumMcd Then
            ' Ids are stored under their decimal text as key, so Contains skips an id that also
            ' appears in another set.
            For Each mcdObjectId As Integer In tempCheck.colMCD
                If Not colCulvertHoleId.Contains(mcdObjectId) Then colCulvertHoleId.Add(mcdObjectId, mcdObjectId.ToString, Nothing, Nothing)
            Next
        End If
        If dedcolTJX Then
            For Each tjxObjectId As Integer In tempCheck.colTJX
                If Not colCulvertHoleId.Contains(tjxObjectId) Then colCulvertHoleId.Add(tjxObjectId, tjxObjectId.ToString, Nothing, Nothing)
            Next
        End If
        Dim objHolesArea As Double = 0.0
        ' colHoleWidthHeight is a flat, 1-based Collection of ten-item records. Item i is a width,
        ' i+1 an area, i+2 a height, i+3 a nested hole collection, i+4 the value summed in the TJX
        ' step, i+5 a trim width, i+6 and i+8 formula text, i+7 an area to subtract and i+9 an
        ' area to add. With two records, i takes the values 1 and 11.
        For i = 1 To colHoleWidthHeight.Count() Step 10 '每10个下标 门窗宽 门窗面积 门窗高 洞口列表集合(没用)"
            objHolesArea += colHoleWidthHeight.Item(i + 1)
            ' coefficient is overwritten on each pass, so with several records the last record's
            ' height is used in the result. With no records it keeps the span from
            ' GetWallAbsoluteUDHeight.
            coefficient = colHoleWidthHeight.Item(i + 2)
        Next
        If deditsubside Then
            ' subside is added to len before multiplying by the height, so len 5000 and subside
            ' 400 give a run of 5400.
            subside = CalcColumeSideLen(curEle, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, tempCheck)
            For Each idx As Integer In tempCheck.colPoleSide
                If Not colCulvertHoleId.Contains(idx) Then colCulvertHoleId.Add(idx, idx.ToString, Nothing, Nothing)
            Next
        End If
        ' Lengths appear divided by 1000 and areas divided by 1000 twice, with text fragments from
        ' ol99ukmDA placed between them.
        calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4750) & CTDbl(len / 1000) _
                             & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5312) & CTDbl(subside / 1000) _
                             & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16306) & CTDbl(coefficient / 1000) _
                             & formulaMcd _
                             & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16434) & CTDbl(tempGapSolid / 1000 / 1000) _
                             & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16448) & CTDbl(bottomDedectionArea / 1000 / 1000)
        ' For example, len 5000, subside 400, coefficient 3000 and calcarea 200000 with no gap or
        ' bottom figures give 5400 × 3000 / 1e6 − 0.2 = 16.0.
        calcResult.result = (len + subside) * coefficient / 1000 / 1000 - calcarea / 1000 / 1000 - bottomDedectionArea / 1000 / 1000 - tempGapSolid / 1000 / 1000

        If dedColumMcd Then '扣除檐沟、装饰立柱
            Dim strMcdColumnWH As String = String.Empty
            Dim strMcdColumnHW As String = String.Empty
            Dim strMcdYMColumnHW As String = String.Empty
            Dim strMcdColumnAll As String = String.Empty
            Dim strMcdHoleText As String = String.Empty
            Dim objMcdHolesWidth As Double = 0.0, objMcdMcdHolesHeight As Double = 0.0, objMcdMcjHolesArea As Double = 0.0
            ' Every record subtracts its item i+7 area, whether or not it holds nested holes.
            For i = 1 To colHoleWidthHeight.Count Step 10
                objMcdHolesWidth = colHoleWidthHeight.Item(i)
                objMcdMcjHolesArea = colHoleWidthHeight.Item(i + 1)
                objMcdMcdHolesHeight = CInt(colHoleWidthHeight.Item(i + 2))
                colMcdHolesNotCollect = colHoleWidthHeight.Item(i + 3)
                strMcdHoleText += colHoleWidthHeight.Item(i + 6)
                calcResult.result -= colHoleWidthHeight.Item(i + 7) / 1000 / 1000
                ' A record with an empty nested collection only adds its height text to the
                ' formula; nested holes are handled in the Else branch.
                If colMcdHolesNotCollect.Count < 1 Then
                    calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15722) & CTDbl(objMcdMcdHolesHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16462)
                Else
                    ' These arrays start as Nothing for each record, so ReturnFormula receives
                    ' Nothing for any type that had no crossing hole.
                    Dim typeAWidths As Double() = Nothing
                    Dim typeAHeights As Double() = Nothing
                    Dim typeBWidths As Double() = Nothing
                    Dim typeBHeights As Double() = Nothing
                    Dim otherWidths As Double() = Nothing
                    Dim otherHeights As Double() = Nothing
                    ' Nested holes are five-item records: j is the bottom elevation, j+1 the
                    ' width, j+2 the height, j+3 a type key and j+4 a hole width read by the
                    ' top-trim step. The bound Count - 1 keeps j on a record start, so Count 10
                    ' gives j = 1 and 6.
                    For j = 1 To colMcdHolesNotCollect.Count() - 1 Step 5
                        Dim crossHeight As Integer = 0
                        ' IsCross compares the hole span, from item j up to item j plus its
                        ' height, with the element span and reports the overlapping height in
                        ' crossHeight. Holes that fall outside the span are skipped entirely.
                        If IsCross(wallTop, wallBottom, CType(colMcdHolesNotCollect.Item(j) + colMcdHolesNotCollect.Item(j + 2), Integer), CType(colMcdHolesNotCollect.Item(j), Integer), crossHeight) Then
                            If colMcdHolesNotCollect.Item(j + 3) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6718) Then
                                If typeAWidths Is Nothing Then
                                    ' This grows the array by one: ReDim (0) makes a one-slot
                                    ' array, ReDim Preserve to Length adds one more slot, and the
                                    ' new value always goes in the last slot.
                                    ReDim typeAWidths(0)
                                    ReDim typeAHeights(0)
                                Else
                                    ReDim Preserve typeAWidths(typeAWidths.Length)
                                    ReDim Preserve typeAHeights(typeAHeights.Length)
                                End If
                                typeAWidths(typeAWidths.Length - 1) = CInt(colMcdHolesNotCollect.Item(j + 1))
                                typeAHeights(typeAHeights.Length - 1) = crossHeight
                                ' Only the overlapping height is deducted, so width 900 with an
                                ' overlap of 2100 removes 900 × 2100 / 1e6 = 1.89.
                                calcResult.result -= crossHeight * CInt(colMcdHolesNotCollect.Item(j + 1)) / 1000 / 1000
                            ElseIf colMcdHolesNotCollect.Item(j + 3) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6828) Then
                                If typeBWidths Is Nothing Then
                                    ReDim typeBWidths(0)
                                    ReDim typeBHeights(0)
                                Else
                                    ReDim Preserve typeBWidths(typeBWidths.Length)
                                    ReDim Preserve typeBHeights(typeBHeights.Length)
                                End If
                                typeBWidths(typeBWidths.Length - 1) = CInt(colMcdHolesNotCollect.Item(j + 1))
                                typeBHeights(typeBHeights.Length - 1) = crossHeight
                                calcResult.result -= crossHeight * CInt(colMcdHolesNotCollect.Item(j + 1)) / 1000 / 1000
                            Else
                                If otherWidths Is Nothing Then
                                    ReDim otherWidths(0)
                                    ReDim otherHeights(0)
                                Else
                                    ReDim Preserve otherWidths(otherWidths.Length)
                                    ReDim Preserve otherHeights(otherHeights.Length)
                                End If
                                otherWidths(otherWidths.Length - 1) = CInt(colMcdHolesNotCollect.Item(j + 1))
                                otherHeights(otherHeights.Length - 1) = crossHeight
                                calcResult.result -= crossHeight * CInt(colMcdHolesNotCollect.Item(j + 1)) / 1000 / 1000
                            End If
                        End If
                    Next
                    ' These strings are reassigned, not appended, for each record that has nested
                    ' holes, so the formula text carries the groups of the last such record.
                    strMcdColumnHW = ReturnFormula(typeAWidths, typeAHeights)
                    strMcdColumnWH = ReturnFormula(typeBWidths, typeBHeights)
                    strMcdYMColumnHW = ReturnFormula(otherWidths, otherHeights)
                End If
            Next
            ' Substring drops the final character of each group text before the text is wrapped,
            ' and an empty group adds nothing.
            If strMcdColumnHW.Length > 0 Then
                strMcdColumnAll += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16478) & strMcdColumnHW.Substring(0, strMcdColumnHW.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            End If
            If strMcdColumnWH.Length > 0 Then
                strMcdColumnAll += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5982) & strMcdColumnWH.Substring(0, strMcdColumnWH.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            End If
            If strMcdYMColumnHW.Length > 0 Then
                strMcdColumnAll += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16492) & strMcdYMColumnHW.Substring(0, strMcdYMColumnHW.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            End If
            calcResult.formula += strMcdColumnAll & strMcdHoleText
            ' If the assembled formula begins with fragment 4908, that first character is removed
            ' so the formula does not open with it.
            If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) Then calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
        End If

        If dedcolTJX Then '扣除台阶梁
            Dim temp As Double = 0
            ' Sums item i+4 of every record and deducts the total once, after dividing by 1000
            ' twice.
            For i = 1 To colHoleWidthHeight.Count() Step 10
                temp += colHoleWidthHeight.Item(i + 4)
            Next
            calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15014) & CTDbl((temp / 1000) / 1000)
            calcResult.result -= (temp / 1000) / 1000
        End If

        If dedColumStep Then '墙顶装饰扣除(檐沟、线脚、飞边等)
            Dim strTopWallXState As String = String.Empty
            Dim strTopBoardState As String = String.Empty
            Dim strTopmake As String = String.Empty
            ' strTopMakeCornice starts with its own fragment. It and the three group strings are
            ' declared outside the record loop, so they keep growing across records and each
            ' record's formula segment includes text gathered for earlier records.
            Dim strTopMakeCornice As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
            Dim strColumnFace As String = String.Empty
            Dim objLxWidth As Double = 0.0
            For i = 1 To colHoleWidthHeight.Count() Step 10
                objLxWidth = colHoleWidthHeight.Item(i + 5)
                colMcdHolesNotCollect = colHoleWidthHeight.Item(i + 3)

                strColumnFace += colHoleWidthHeight.Item(i + 8)
                ' Unlike items i+4 and i+7, item i+9 is added to the result rather than
                ' subtracted.
                calcResult.result += colHoleWidthHeight.Item(i + 9) / 1000 / 1000
                For j = 1 To colMcdHolesNotCollect.Count() - 1 Step 5
                    intOutDownHeight = 0
                    Dim crossHeight As Integer = 0
                    ' bkSubHeight is half the difference between the record's trim width and the
                    ' hole width, clamped at 0. Trim 300 and hole 200 give 50, while trim 150 and
                    ' hole 200 give 0.
                    Dim hole_wid As Double = colMcdHolesNotCollect.Item(j + 4), bkSubHeight As Double = (objLxWidth - hole_wid) / 2
                    If bkSubHeight < 0 Then bkSubHeight = 0
                    ' Only crossing holes whose type key matches none of the three excluded keys
                    ' get a trim term.
                    If IsCross(wallTop, wallBottom, CInt(colMcdHolesNotCollect.Item(j)) + CInt(colMcdHolesNotCollect.Item(j + 2)), CInt(colMcdHolesNotCollect.Item(j)), crossHeight) _
                       AndAlso Not colMcdHolesNotCollect.Item(j + 3) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6840) _
                       AndAlso Not colMcdHolesNotCollect.Item(j + 3) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6884) _
                       AndAlso Not colMcdHolesNotCollect.Item(j + 3) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6876) Then
                        If colMcdHolesNotCollect.Item(j + 3) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6828) Then
                            ' When the element top is above the hole top, the term covers the hole
                            ' width plus both overlapping heights; otherwise it covers only the
                            ' two heights.
                            If wallTop > CInt(colMcdHolesNotCollect.Item(j)) + CInt(colMcdHolesNotCollect.Item(j + 2)) Then
                                strTopWallXState += (btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6744) _
                                      + CTDbl(colMcdHolesNotCollect.Item(j + 1) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16322) _
                                      + CTDbl(crossHeight / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15150) _
                                      & CTDbl(bkSubHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908))
                                ' For example, width 1000, crossHeight 1500 and bkSubHeight 50
                                ' give (1000 + 3000) × 50 / 1e6 = 0.2.
                                calcResult.result += (colMcdHolesNotCollect.Item(j + 1) + crossHeight * 2) * bkSubHeight / 1000 / 1000
                            Else
                                strTopWallXState += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16336) _
                                      & CTDbl(crossHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15150) _
                                      & CTDbl(bkSubHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                calcResult.result += crossHeight * 2 * bkSubHeight / 1000 / 1000
                            End If
                        ElseIf colMcdHolesNotCollect.Item(j + 3) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6718) Then
                            ' For this type, an element top above the hole counts width plus
                            ' height twice, so (1000 + 1500) × 2 × 50 / 1e6 = 0.25. Otherwise it
                            ' uses the width-plus-two-heights form.
                            If wallTop > CInt(colMcdHolesNotCollect.Item(j)) + CInt(colMcdHolesNotCollect.Item(j + 2)) Then
                                strTopBoardState += (btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6744) _
                                      + CTDbl(colMcdHolesNotCollect.Item(j + 1) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) _
                                      + CTDbl(crossHeight / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16348) _
                                      & CTDbl(bkSubHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908))
                                calcResult.result += (colMcdHolesNotCollect.Item(j + 1) + crossHeight) * 2 * bkSubHeight / 1000 / 1000
                            Else
                                strTopBoardState += (btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6744) _
                                      + CTDbl(colMcdHolesNotCollect.Item(j + 1) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16322) _
                                      + CTDbl(crossHeight / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15150) _
                                      & CTDbl(bkSubHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908))
                                calcResult.result += (colMcdHolesNotCollect.Item(j + 1) + crossHeight * 2) * bkSubHeight / 1000 / 1000
                            End If
                        ElseIf colMcdHolesNotCollect.Item(j + 3) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6724) Then
                            ' This type is evaluated once for each wall in wlist, so the term and
                            ' its text are added once per wall. With an empty wlist nothing is
                            ' added for it.
                            For Each ele As Element In wlist
                                Dim wallTopHeight As Double = 0.0
                                '得到墙最大值
                                GetWallAbsoluteUDHeight(ele.Document, ele, 0.0, wallTopHeight)
                                ' A hole whose bottom is above this wall's top uses the
                                ' width-plus-height-twice form when the element's own top is
                                ' higher than the hole top.
                                If colMcdHolesNotCollect.Item(j) > wallTopHeight Then
                                    If wallTop > CInt(colMcdHolesNotCollect.Item(j)) + CInt(colMcdHolesNotCollect.Item(j + 2)) Then
                                        strTopmake += (btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6744) _
                                              + CTDbl(colMcdHolesNotCollect.Item(j + 1) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) _
                                              + CTDbl(crossHeight / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16348) _
                                              & CTDbl(bkSubHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908))
                                        calcResult.result += (colMcdHolesNotCollect.Item(j + 1) + crossHeight) * 2 * bkSubHeight / 1000 / 1000
                                    Else
                                        strTopmake += (btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6744) _
                                              + CTDbl(colMcdHolesNotCollect.Item(j + 1) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16322) _
                                              + CTDbl(crossHeight / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15150) _
                                              & CTDbl(bkSubHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908))
                                        calcResult.result += (colMcdHolesNotCollect.Item(j + 1) + crossHeight * 2) * bkSubHeight / 1000 / 1000
                                    End If
                                ElseIf wallTop > CInt(colMcdHolesNotCollect.Item(j)) + CInt(colMcdHolesNotCollect.Item(j + 2)) Then
                                    strTopmake += (btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6744) _
                                          + CTDbl(colMcdHolesNotCollect.Item(j + 1) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16322) _
                                          + CTDbl(crossHeight / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15150) _
                                          & CTDbl(bkSubHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908))
                                    calcResult.result += (colMcdHolesNotCollect.Item(j + 1) + crossHeight * 2) * bkSubHeight / 1000 / 1000
                                Else
                                    strTopmake += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16336) _
                                          & CTDbl(crossHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15150) _
                                          & CTDbl(bkSubHeight / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                    calcResult.result += crossHeight * 2 * bkSubHeight / 1000 / 1000
                                End If
                            Next
                        End If
                    End If
                Next
                ' Each non-empty group is wrapped in its own label fragment after its trailing
                ' separator character, fragment 4908, is dropped.
                If strTopBoardState.Length > 0 Then
                    strTopMakeCornice += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16370) _
                          & strTopBoardState.Substring(0, strTopBoardState.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                End If
                If strTopWallXState.Length > 0 Then
                    strTopMakeCornice += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16384) _
                          & strTopWallXState.Substring(0, strTopWallXState.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                End If
                If strTopmake.Length > 0 Then
                    strTopMakeCornice += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16398) _
                          & strTopmake.Substring(0, strTopmake.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                End If
                ' This segment is appended once per record, after that record's nested holes are
                ' processed.
                calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14792) & strTopMakeCornice & strColumnFace & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            Next
        End If

        If Not isRect Then
            ' The non-rectangular path discards the formula and result built above and starts a
            ' fresh id collection. The final check therefore sees only what this new collection
            ' holds after GetWQMSubArea.
            colCulvertHoleId = New Collection
            ' isStair and dedWallRampway are always False at this point, and inter carries only
            ' the sets that the rules enabled.
            Dim subAreaInfo As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, CurGraphy, isStair, dedWallRampway, inter, colCulvertHoleId, countItem, 0.0, 0.0)
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(polygonQQArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(subAreaInfo.InterPoleArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(subAreaInfo.InterBoardArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4980) & CTDbl(subAreaInfo.InterMcdArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(subAreaInfo.InterGirderArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5016) & CTDbl(subAreaInfo.InterQQArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5034) & CTDbl(subAreaInfo.InterTJXArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5054) & CTDbl(subAreaInfo.InterStairArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5072) & CTDbl(subAreaInfo.InterStepArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5090) & CTDbl(subAreaInfo.InterRampwayArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(subAreaInfo.InterTYTGArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5130) & CTDbl(subAreaInfo.InterYXArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5148) & CTDbl(subAreaInfo.InterYPArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5166) & CTDbl(subAreaInfo.InterCTArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5184) & CTDbl(subAreaInfo.InterGLArea) _
                                 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5202) & CTDbl(subAreaInfo.InterKTBArea)
            ' No unit conversion is applied here: polygonQQArea and the fifteen sub-areas are
            ' subtracted as given.
            calcResult.result = polygonQQArea - subAreaInfo.InterPoleArea - subAreaInfo.InterBoardArea - subAreaInfo.InterMcdArea - subAreaInfo.InterGirderArea _
                                - subAreaInfo.InterQQArea - subAreaInfo.InterTJXArea - subAreaInfo.InterStairArea - subAreaInfo.InterStepArea _
                                - subAreaInfo.InterRampwayArea - subAreaInfo.InterTYTGArea - subAreaInfo.InterYXArea - subAreaInfo.InterYPArea _
                                - subAreaInfo.InterCTArea - subAreaInfo.InterGLArea - subAreaInfo.InterKTBArea
        End If

        ' This runs on both paths with whichever id collection is current, so the deductions it
        ' reports come from the same path that produced the result.
        GetDedectionsCheckContent(curEle, colCulvertHoleId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region
End Class
