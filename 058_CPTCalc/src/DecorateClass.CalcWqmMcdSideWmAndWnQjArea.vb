' Computes the area quantities for three kinds of decoration faces and writes each as a numeric
' total plus a readable formula string into the ByRef CalcResult. The inputs arrive mostly as flat
' 1-based VB Collections in which each record takes a fixed number of slots, so each loop advances
' by that record size. The rule list passed in switches deductions on or off; the
' AreaReduce.墙面孔洞内边线计算 rule gates hole deductions in all three methods. Shared class state
' (colMCD, colQQ, colWallLB, colWMQJ, colPole, curEle, curType, CurGraphy) feeds the helper calls.
' Each method ends by handing the collected element ids to GetDedectionsCheckContent.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports CADLib.Command
Imports CptLib
Imports CptLib.ProjectInfo
Imports ElevationLib
Imports Func
Imports Autodesk.Revit.UI
Imports CptLib.CptConst
Imports ElevationLib.MemoryProperDataClass
Imports Cpt.Decorate.Render
Imports CADLib.Common.SlopeCalculation
Imports CADLib.Common
Imports ElevationLib.DecorationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Sums strip areas along edges: each strip's depth is half the difference of two edge values,
    ''' and it is multiplied by an edge length less any per-id hole length from dicMCDSideSubLen.
    ''' For a non-rectangular face, that edge total is then replaced by a face area from
    ''' GetWQMSubArea.
    ''' </summary>
    Private Sub CalcWqmMcdSideArea(ByVal decSolid As Solid, ByVal face As Face, ByVal IntOutParam As Microsoft.VisualBasic.Collection, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal mlcParam As Microsoft.VisualBasic.Collection, dicMCDSideSubLen As Dictionary(Of Integer, Double), QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim decArea As Double = 0
        Dim calcHoleData As Boolean = False
        Dim dedectionMCDSideArea As Double = 0
        Dim formulaMcdSite As String = String.Empty
        Dim formulaMcdBottomFace As String = String.Empty
        Dim formulaMcdPlanFace As String = String.Empty
        Dim strFormu As String = String.Empty
        Dim colCadUniqueId As New Microsoft.VisualBasic.Collection
        Dim intExtDecorate As New decInterElem
        ' The intersection helper always receives the shared colMCD collection; colQQ is attached
        ' below only when the hole rule is present.
        intExtDecorate.ColInterMcd = colMCD

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(AreaReduce.墙面孔洞内边线计算) Then
                calcHoleData = True
                ' Ids are keyed by their string form, so Contains keeps a repeated id from being
                ' added twice, which would otherwise throw.
                For Each un As Integer In QM3DCheckIdClass.colQQ
                    If Not colCadUniqueId.Contains(un) Then
                        colCadUniqueId.Add(un, un.ToString)
                    End If
                Next
                intExtDecorate.ColInterQQ = colQQ
            End If
        End If

        ' The result is reset here and then only accumulated into, so a caller-supplied CalcResult
        ' carries no stale total into this calculation.
        calcResult.formula = ""
        calcResult.result = 0

        formulaMcdSite = String.Empty
        formulaMcdBottomFace = String.Empty
        strFormu = String.Empty
        decArea = 0
        dedectionMCDSideArea = 0

        ' Each IntOutParam record is 23 slots long: 1 height, 2 area, 3 type, 4 length, 5
        ' relation, 6 to 8 nested collections, 10 layer, 22 three-dimensional deduction area.
        For i As Integer = 1 To IntOutParam.Count Step 23
            Dim dEleHei As Double = CDbl(IntOutParam.Item(i))
            Dim dEleArea As Double = CDbl(IntOutParam.Item(i + 1))
            Dim enumDecorateType As Integer = CInt(IntOutParam.Item(i + 2))
            Dim dLen As Double = CDbl(IntOutParam.Item(i + 3))
            Dim EachCalcDataRelation As Integer = CInt(IntOutParam.Item(i + 4))
            Dim eachSelFaceColl As Microsoft.VisualBasic.Collection = CType(IntOutParam.Item(i + 5), Microsoft.VisualBasic.Collection) '选中面coll
            Dim eachDedPlanEdg As Microsoft.VisualBasic.Collection = CType(IntOutParam.Item(i + 6), Microsoft.VisualBasic.Collection)

            Dim EachSignLowFaceEdg As Microsoft.VisualBasic.Collection = CType(IntOutParam.Item(i + 7), Microsoft.VisualBasic.Collection)

            Dim enumLayer As Integer = CInt(IntOutParam.Item(i + 9))
            If calcHoleData Then
                decArea += CDbl(IntOutParam.Item(i + 21)) '三维扣减面积
            End If

            ' Only records on the RegionCalcLayer.楼板层 layer contribute edge strips; every other
            ' layer is skipped after its deduction area is read.
            If enumLayer <> RegionCalcLayer.楼板层 Then
                Continue For
            End If

            If eachDedPlanEdg IsNot Nothing Then
                ' Plan-edge records take 7 slots; slot 7 holds the id used to look up a hole
                ' length.
                For j As Integer = 1 To eachDedPlanEdg.Count Step 7
                    Dim nGuId As Integer

                    ' A strip depth that would be negative is clamped to 0, so that edge adds
                    ' nothing instead of subtracting area.
                    dedectionMCDSideArea = (eachDedPlanEdg.Item(j) - eachDedPlanEdg.Item(j + 2)) / 2
                    If dedectionMCDSideArea < 0 Then
                        dedectionMCDSideArea = 0
                    End If

                    nGuId = CInt(eachDedPlanEdg.Item(j + 6))

                    Dim calcSubData As Double = 0

                    ' A hole length is subtracted only under the hole rule and only for ids
                    ' present in the dictionary; otherwise the full edge length counts.
                    If calcHoleData AndAlso dicMCDSideSubLen.ContainsKey(nGuId) Then
                        calcSubData = dicMCDSideSubLen(nGuId)
                    End If

                    formulaMcdSite += "+平面面积MCD边-" + LenTransToM(eachDedPlanEdg.Item(j + 4) / 1000) + "*" + CTDbl(CInt(eachDedPlanEdg.Item(j + 1)) / 1000) + "-" + CTDbl(calcSubData / 1000) + ")" + "-" + CTDbl(CInt(dedectionMCDSideArea) / 1000) & "+"
                    ' CInt rounds the depth to a whole number first. Example: slot 1 = 300 and
                    ' slot 3 = 100 give depth 100; a length of 2000 with a hole length of 500 adds
                    ' 100/1000 × 1500/1000 = 0.15.
                    calcResult.result += CInt(dedectionMCDSideArea) / 1000 * (CInt(eachDedPlanEdg.Item(j + 1)) - calcSubData) / 1000
                Next
            End If

            If EachSignLowFaceEdg IsNot Nothing Then
                ' Bottom-face records take 6 slots; the id is in slot 6, and slot 5 is a further
                ' length taken off slot 2 before multiplying.
                For j As Integer = 1 To EachSignLowFaceEdg.Count Step 6
                    dedectionMCDSideArea = (EachSignLowFaceEdg.Item(j) - EachSignLowFaceEdg.Item(j + 2)) / 2

                    If dedectionMCDSideArea < 0 Then
                        dedectionMCDSideArea = 0
                    End If
                    Dim nGuId As Integer
                    nGuId = CInt(EachSignLowFaceEdg.Item(j + 5))

                    Dim calcSubData As Double = 0

                    If calcHoleData AndAlso dicMCDSideSubLen.ContainsKey(nGuId) Then
                        calcSubData = dicMCDSideSubLen(nGuId)
                    End If

                    formulaMcdBottomFace += "+底面积MCD边-" & CTDbl(CInt(EachSignLowFaceEdg.Item(j + 1)) / 1000) & "*" & CTDbl(CInt(EachSignLowFaceEdg.Item(j + 4)) / 1000) & "-" & CTDbl(calcSubData / 1000) & "*-" & CTDbl(CInt(dedectionMCDSideArea) / 1000) & "+"
                    ' Example: depth 50, slot 2 = 3000, slot 5 = 1000 and no hole length add 0.05
                    ' × (3 − 1) = 0.1.
                    calcResult.result += CInt(dedectionMCDSideArea) / 1000 * (CInt(EachSignLowFaceEdg.Item(j + 1)) / 1000 - CInt(EachSignLowFaceEdg.Item(j + 4)) / 1000 - calcSubData / 1000)
                Next
            End If
        Next

        If mlcParam IsNot Nothing Then
            ' mlcParam records take 4 slots: two values whose half-difference is the depth, a
            ' length, and an id. Unlike the loops above, the depth here is not rounded with CInt.
            For i As Integer = 1 To mlcParam.Count Step 4
                dedectionMCDSideArea = (mlcParam.Item(i) - mlcParam.Item(i + 1)) / 2

                If dedectionMCDSideArea < 0 Then dedectionMCDSideArea = 0

                Dim nGuId As Integer
                nGuId = CInt(mlcParam.Item(i + 3))

                Dim calcSubData As Double = 0

                If calcHoleData AndAlso dicMCDSideSubLen.ContainsKey(nGuId) Then
                    calcSubData = dicMCDSideSubLen(nGuId)
                End If

                formulaMcdPlanFace += "+面面积MCD边-" + LenTransToM(mlcParam.Item(i + 2) / 1000) + "-" + CTDbl(calcSubData / 1000) + ")" + "-" + CTDbl(CInt(dedectionMCDSideArea) / 1000) & "+"
                ' Example: length 4000, hole length 1000, depth 120 add (4 − 1) × 0.12 = 0.36.
                calcResult.result += (mlcParam.Item(i + 2) / 1000 - calcSubData / 1000) * dedectionMCDSideArea / 1000
            Next
        End If


        ' Each group is built as a run of "+term+" pieces. This drops the leading and trailing
        ' "+" and wraps the group in parentheses, preceded by "+".
        If formulaMcdBottomFace.Length > 0 Then
            formulaMcdBottomFace = "+(" & formulaMcdBottomFace.Substring(1, formulaMcdBottomFace.Length - 2) & ")"
        End If

        If formulaMcdSite.Length > 0 Then
            formulaMcdSite = "+(" & formulaMcdSite.Substring(1, formulaMcdSite.Length - 2) & ")"
        End If

        If formulaMcdPlanFace.Length > 0 Then
            formulaMcdPlanFace = "+(" & formulaMcdPlanFace.Substring(1, formulaMcdPlanFace.Length - 2) & ")"
        End If

        strFormu = formulaMcdBottomFace + formulaMcdSite + formulaMcdPlanFace

        calcResult.formula = strFormu

        ' The first group added to the formula still begins with "+", so that sign is stripped to
        ' start the formula with a term.
        If calcResult.formula.Length > 0 Then
            If calcResult.formula.Substring(0, 1) = "+" Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If
        End If

        ' For a non-rectangular face, the edge-based formula and total above are discarded, and a
        ' new id collection is started for the deduction check.
        If Not isRect Then
            colCadUniqueId = New Microsoft.VisualBasic.Collection

            Dim m_area As Double = 0
            Dim m_subArea As Double = 0

            ' The thickest wall among colWallLB, starting from 0, is passed to GetWQMSubArea as
            ' m_subArea.
            For Each eachWall In colWallLB
                Dim wallThick As Double = 0
                wallThick = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, eachWall)

                If wallThick > m_subArea Then
                    m_subArea = wallThick
                End If
            Next

            Dim subInfo As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, CurGraphy, False, False, intExtDecorate, colCadUniqueId, countItem, m_area, m_subArea)
            calcResult.formula = "面面积" & CTDbl(m_area / 1000 / 1000) & "-" & CTDbl(subInfo.InterQQArea)

            ' m_area is divided by 1000 twice, but InterQQArea is subtracted unscaled, as the
            ' helper returns it.
            calcResult.result = m_area / 1000 / 1000 - subInfo.InterQQArea
        End If

        ' The check content covers the ids collected on whichever path ran: the colQQ ids for a
        ' rectangular face, or those gathered by GetWQMSubArea otherwise.
        GetDedectionsCheckContent(curEle, colCadUniqueId, curType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' Wall-face area: the raw area, less the hole area when the hole rule applies, times the
    ''' factor xs, scaled down by 1000 twice.
    ''' </summary>
    Private Sub CalcWmArea(ByVal area As Double, ByVal formuArea As String, ByVal xs As Double, ByVal arrRule As ArrayList, ByVal subArea As Double, ByVal holeFormula As String, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim formuWindowHole As String = String.Empty
        Dim colCadUniqueId As New Microsoft.VisualBasic.Collection
        Dim holeArea As Double = 0
        Dim holeAreaFormula As String = String.Empty
        ' Without the hole rule, both subArea and holeFormula are ignored, so neither the total
        ' nor the formula shows a hole deduction.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(AreaReduce.墙面孔洞内边线计算) Then
                holeArea = subArea
                holeAreaFormula = holeFormula
            End If
        End If

        ' A factor within 0.00001 of 1 is treated as exactly 1, and the "×factor" suffix is left
        ' out of the formula.
        If Math.Abs(xs - 1) < 0.00001 Then
            calcResult.formula = "面面积" + formuArea + holeAreaFormula
        Else
            calcResult.formula = "(面面积" + formuArea + holeAreaFormula + ")×" & CTDbl(xs)
        End If
        ' Example: area 6,000,000, hole area 1,000,000 and xs 1.2 give 5,000,000 × 1.2 / 1,000,000
        ' = 6.0.
        calcResult.result = CDbl((area - holeArea) * xs / 1000 / 1000)


        GetDedectionsCheckContent(curEle, colCadUniqueId, curType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' Restricted-zone area: the base area less holes, times xs, then niche terms and pole terms
    ''' are added. The niche and pole data come from GetWMQJParam according to the rule flags.
    ''' </summary>
    Private Sub CalcWnQjArea(ByVal area As Double, ByVal xs As Double, ByVal formuArea As String, ByVal arrRule As ArrayList, ByVal holeArea As Double, ByVal holeFormula As String, ByVal DedMcmPRECISION As Double, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal fsHeight As Double, ByVal FSHeightCondition As Double)
        Dim holeAreaSub As Double = 0
        Dim holeAreaFormula As String = String.Empty
        Dim nicheBottomCollection As Microsoft.VisualBasic.Collection = Nothing
        Dim poleCollection As Microsoft.VisualBasic.Collection = Nothing
        Dim bCalcHole As Boolean = False
        Dim bCalcSidsArea As Boolean = False

        Dim collCadUniqueId As New Microsoft.VisualBasic.Collection
        Dim collSideFace As New Microsoft.VisualBasic.Collection
        ' Three rules act independently: the hole rule enables the hole deduction, the
        ' elevation-table rule sets bCalcHole, and the quota-rule flag sets bCalcSidsArea; each
        ' flag is then passed to GetWMQJParam.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(AreaReduce.墙面孔洞内边线计算) Then
                holeAreaSub = holeArea
                holeAreaFormula = holeFormula
            End If
            If arrRule.Contains(AreaReduce.立面明细表) Then
                bCalcHole = True
            End If
            If arrRule.Contains(AreaReduce.按照定额规则) Then
                bCalcSidsArea = True
            End If
        End If

        ' Both nicheBottomCollection and poleCollection start as Nothing and are read after this
        ' call without a null check, so this call must leave them populated.
        GetWMQJParam(colWMQJ, colPole, bCalcHole, False, bCalcSidsArea, DedMcmPRECISION, CurGraphy, nicheBottomCollection, poleCollection, curEle, collCadUniqueId, collSideFace, True, fsHeight, FSHeightCondition)

        If Math.Abs(xs - 1) < 0.00001 Then
            calcResult.formula = "禁区面面积" & formuArea + holeAreaFormula
        Else
            calcResult.formula = "(禁区面面积" & formuArea + holeAreaFormula + ")×" & CTDbl(xs)
        End If
        ' Both the area and the hole area are multiplied by xs, so the factor applies to the net
        ' area.
        calcResult.result = area / 1000 / 1000 * xs - holeAreaSub / 1000 / 1000 * xs
        ' When all niche heights are equal, the niches are pooled into one summed term; otherwise
        ' each niche gets its own term.
        If IsAllJqHeightsEquals(nicheBottomCollection) Then
            Dim nichePlanArea As Double = 0
            Dim nicheElevationArea As Double = 0
            Dim lengthArea As Double = 0
            Dim nicheSizeArea As Double = 0
            Dim nicheWidth As Double = 0
            Dim standHight = ""
            If nicheBottomCollection IsNot Nothing AndAlso nicheBottomCollection.Count > 0 Then
                ' Niche records take 8 slots: plan area, width, elevation area, size area, length,
                ' and a height text that is appended to the formula.
                For j As Integer = 1 To nicheBottomCollection.Count Step 8
                    nichePlanArea += nicheBottomCollection(j)
                    ' The width is overwritten by each record, so the pooled term uses the last
                    ' niche's width.
                    nicheWidth = nicheBottomCollection(j + 1)
                    nicheElevationArea += nicheBottomCollection(j + 2)
                    nicheSizeArea += nicheBottomCollection(j + 3)
                    lengthArea += nicheBottomCollection(j + 4)
                    standHight += nicheBottomCollection(j + 5)
                Next
            End If
            If standHight.Length > 0 Then
                standHight = standHight.Substring(0, standHight.Length)
            End If
            If nicheElevationArea > 0 Then
                calcResult.formula &= "-(" & CTDbl(nichePlanArea / 1000) & "+" & CTDbl(nicheElevationArea / 1000) & "-" & CTDbl(lengthArea / 1000) & ")×" & CTDbl(nicheWidth / 1000) & "×" & CTDbl(xs) & standHight
            Else
                calcResult.formula &= "-(" & CTDbl(nichePlanArea / 1000) & "+" & CTDbl(Math.Abs(nicheElevationArea / 1000)) & "-" & CTDbl(lengthArea / 1000) & ")×" & CTDbl(nicheWidth / 1000) & "×" & CTDbl(xs) & standHight
            End If

            ' Example: plan 800, elevation 200, length 300, width 150, xs 1 and size area 0 add
            ' (800 + 200 − 300) × 150 / 1,000,000 = 0.105. The size area is not multiplied by xs.
            calcResult.result += (nichePlanArea + nicheElevationArea - lengthArea) * nicheWidth * xs / 1000 / 1000 - nicheSizeArea / 1000 / 1000
        Else
            ' Here each niche is handled on its own, and its values are rounded with CInt except
            ' the length and the size area.
            Dim standHighdata = ""
            For mmm As Integer = 1 To nicheBottomCollection.Count Step 8
                standHighdata = nicheBottomCollection(mmm + 5)
                If nicheBottomCollection(mmm + 2) > 0 Then
                    calcResult.formula &= "-" & "(" & CTDbl(CInt(nicheBottomCollection(mmm)) / 1000) & "+" & CTDbl(CInt(nicheBottomCollection(mmm + 2)) / 1000) & "-" & CTDbl(CDbl(nicheBottomCollection(mmm + 4)) / 1000) & ")×" & CTDbl(CInt(nicheBottomCollection(mmm + 1)) / 1000) & "×" & CTDbl(xs) & standHighdata
                Else
                    calcResult.formula &= "-" & "(" & CTDbl(CInt(nicheBottomCollection(mmm)) / 1000) & "+" & CTDbl(Math.Abs(CInt(nicheBottomCollection(mmm + 2)) / 1000)) & "-" & CTDbl(CDbl(nicheBottomCollection(mmm + 4)) / 1000) & ")×" & CTDbl(CInt(nicheBottomCollection(mmm + 1)) / 1000) & "×" & CTDbl(xs) & standHighdata
                End If

                ' Each niche adds the same expression as the pooled case, using its own width and
                ' height text.
                calcResult.result += ((CInt(nicheBottomCollection(mmm)) + CInt(nicheBottomCollection(mmm + 2)) - CDbl(nicheBottomCollection(mmm + 4))) * CInt(nicheBottomCollection(mmm + 1)) / 1000 / 1000 * xs - CDbl(nicheBottomCollection(mmm + 3) / 1000 / 1000))

            Next
        End If

        If poleCollection.Count > 0 Then
            ' Pole records take 2 slots: an area to add and an area to subtract.
            For j As Integer = 1 To poleCollection.Count Step 2
                ' A pole whose first value is below PRECISION is skipped entirely, both from the
                ' formula and from the total.
                If Not poleCollection(j) < PRECISION Then
                    calcResult.formula &= "+" & CTDbl(poleCollection(j) / 1000 / 1000) & "-" & CTDbl(poleCollection(j + 1) / 1000 / 1000)
                    ' Example: 2,000,000 and 500,000 add 2.0 − 0.5 = 1.5.
                    calcResult.result += (poleCollection(j) / 1000 / 1000) - (poleCollection(j + 1) / 1000 / 1000)
                End If
            Next
        End If

        ' Ids and side faces gathered by GetWMQJParam are handed on, so the check content reflects
        ' the same elements that were deducted.
        GetDedectionsCheckContent(curEle, collCadUniqueId, curType, countItem, calcResult)
        GetSideFaceCheckContent(collSideFace, calcResult)
    End Sub
End Class
