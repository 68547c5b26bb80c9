' Two quantity routines of the partial DecorateClass turn rule names found in arrRule into Boolean
' switches and then build a CalcResult. Each CalcResult keeps its formula string and its numeric
' result in step, one term at a time. CalcNqmMCDLenght hands its switches to GetSubMCDArea, which
' works on calcResult.formula and gathers IDs in colPID. CalcTpArea1 starts from the gross area
' and subtracts holes, poles and several girder and column terms, each either as one total from a
' helper or item by item from the griderParam lists. Both pass the collected element IDs with
' curEle to GetDedectionsCheckContent, and both rely on instance state such as curEle, colGirder,
' colWall, colPole, m_doc and m_app.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Visual

Imports CommonLib.Model
Imports ComponentLib
Imports CptLib
Imports CptLib.Classes
Imports CptLib.Comman
Imports CptLib.Core
Imports CPTCalc.Dangboard
Imports CPTCalc.Column
Imports CPTCalc.XBlock
Imports Graphics2DLib
Imports RevitGeometryLib

Imports Func
Imports System.Math
Imports ProjectXmlAndImge
Imports RevitEWDrawConversionLib
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    Private Sub CalcNqmMCDLenght(decSolid As Solid, face As Face, DedMcmPRECISION As Double, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)

        Dim flag As Boolean = False
        Dim cdFlag As Boolean = False
        Dim dcFlag As Boolean = False

        ' A Nothing or empty arrRule leaves all three switches False, so GetSubMCDArea then runs
        ' with every optional rule off; a switch turns on only for an exact matching entry.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("门垛1") Then flag = True
            If arrRule.Contains("门垛2") Then cdFlag = True
            If arrRule.Contains("垫层") Then dcFlag = True
        End If

        Dim colPID As New Collection
        ' colPID starts empty and is filled through GetSubMCDArea, which also receives the formula
        ' text of calcResult; it has to run before the check content call below, which reads
        ' colPID.
        GetSubMCDArea(curEle, flag, cdFlag, dcFlag, DedMcmPRECISION, calcResult.formula, colPID)

        GetDedectionsCheckContent(curEle, colPID, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Areas come in 1000*1000 times larger than the result unit: each term is divided by 1000
    ''' twice before it changes calcResult.result, while the formula text gets the same term through
    ''' CTDbl. xs scales the base and hole areas. tpXS and the girder coefficients choose between
    ''' helper totals and the per-item griderParam lists.
    ''' </summary>
    Private Sub CalcTpArea1(zcdheight As Double, _
                           belem As Element, _
                           ByVal area As Double, _
                           ByVal formuArea As String, _
                           ByVal xs As Double, _
                           ByVal holeArea As Double, _
                           ByVal holeFormula As String, _
                           ByVal griderParam1 As List(Of griderParam1), _
                           ByVal griderParam2 As List(Of griderParam1), _
                           ByVal griderParam5 As List(Of griderParam1), _
                           ByVal griderParam6 As List(Of griderParam1), _
                           ByVal griderParam7 As List(Of griderParam1), _
                           ByVal griderParam8 As List(Of griderParam1), _
                           ByVal tpXS As Double, _
                           ByVal arrRule As ArrayList, _
                           ByVal subArea As Double, _
                           ByVal poleArea As Double, _
                           ByVal colPole3DCheckId As Collection, _
                           ByRef calcResult As CalcResult, _
                           countItem As String)

        ' flag maps to 墙加墙暗柱, flag1 to 墙体扣孔洞, flag2 to 主墙扣立柱, flag3 to 梁加墙暗梁 and flag4 to 主墙扣边框柱;
        ' all stay False for a Nothing or empty arrRule.
        Dim flag As Boolean = False
        Dim flag1 As Boolean = False
        Dim flag2 As Boolean = False
        Dim flag3 As Boolean = False
        Dim flag4 As Boolean = False '主墙体扣除立柱需要扣除梁柱接触的部分

        ' subIDs gathers the IDs of deducted elements and is keyed by the ID text, so each
        ' Contains check before Add stops a repeated ID from raising an error in the VB
        ' Collection.
        Dim subIDs As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("墙体扣孔洞") Then
                flag1 = True
            End If
            If arrRule.Contains("主墙扣立柱") Then
                flag2 = True
                ' colPole3DCheckId is read only when the 主墙扣立柱 rule is on, and each of its entries
                ' must convert with CInt.
                For Each obj In colPole3DCheckId
                    Dim id = CInt(obj)
                    If subIDs.Contains(id) = False Then
                        subIDs.Add(id, id.ToString)
                    End If
                Next

            End If

            If arrRule.Contains("墙加墙暗柱") Then
                flag = True
            End If

            If arrRule.Contains("梁加墙暗梁") Then
                flag3 = True
            End If
            If arrRule.Contains("主墙扣边框柱") Then
                flag4 = True
            End If
        End If

        Dim nSubArea As Double = 0.0

        ' The formula is started afresh here, dropping any earlier text; for example, area
        ' 2,500,000 with xs 1 gives a base result of 2.5.
        calcResult.formula = "=" & formuArea
        calcResult.result = CDbl(area * xs / 1000 / 1000)

        If flag1 Then
            Dim nHoleArea As Double = 0.0
            Dim formulaHoleArea As String = String.Empty
            nHoleArea = holeArea
            formulaHoleArea = holeFormula
            ' When xs is 1 within 0.00001, the hole text is appended plainly. Otherwise the base
            ' and hole text are put in brackets and multiplied by xs, as in (base-holes)*1.05,
            ' which matches the result because holeArea is also scaled by xs.
            If Math.Abs(xs - 1) < 0.00001 Then
                calcResult.formula += formulaHoleArea
            Else
                calcResult.formula = "(" & calcResult.formula & formulaHoleArea & ")*" & CTDbl(xs)
            End If

            calcResult.result -= CDbl(nHoleArea * xs / 1000 / 1000)

            ' With holes on, check content is produced here from subIDs as it stands, which may
            ' already hold pole IDs, and again at the end with the full set.
            GetDedectionsCheckContent(curEle, subIDs, MemoryProperDataClass.CurType, countItem, calcResult)
        End If
        Dim formulaTpArea As String = ""
        ' nSubArea is still zero, so GetTPFormula and the next line work on the unreduced area
        ' times tpXS.
        GetTPFormula(tpXS, True, nSubArea, area, formulaTpArea)

        area = (area - nSubArea) * tpXS

        '计算主体扣除立柱部分
        Dim nPoleArea As Double = 0.0

        If flag2 Then
            nPoleArea = poleArea
        End If
        ' The pole term is written even when the rule is off, as minus zero, so the formula always
        ' carries this segment.
        calcResult.formula += "-" & CTDbl(nPoleArea / 1000 / 1000)
        calcResult.result -= CDbl(nPoleArea / 1000 / 1000)

        '获取内墙厚度大于1的主梁部分面积

        Dim isXS As Boolean = False

        ' isXS turns True if any girder in colGirder has a coefficient above 1 by more than
        ' 0.0001. Together with tpXS > 1, it picks the helper-total paths below over the per-item
        ' lists.
        For Each item In Me.colGirder
            Dim girderelem As Element = item
            Dim xs1 = GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderelem), girderelem)
            If xs1 - 1 > 0.0001 Then
                isXS = True
            End If
        Next

        If flag Then
            If isXS OrElse tpXS > 1 Then
                Dim subGirderArea As Double = 0.0
                ' getGirderArea fills subGirderArea from colGirder at height zcdheight and is
                ' handed subIDs; this one value takes the place of the itemised griderParam6 and
                ' griderParam5 terms.
                getGirderArea(colGirder, subGirderArea, zcdheight, subIDs)

                calcResult.formula = calcResult.formula & "-" & CTDbl(subGirderArea)
                calcResult.result += subGirderArea
            Else
                ' Each griderParam6 item adds two faces of girder side, (len - bigger -
                ' relater)*(height - boardPly)*2 times griderxs, less crossArea and poleArea. For
                ' example, len 6000, bigger 300, relater 300, height 600, boardPly 100 and
                ' griderxs 1 give 5400*500*2/1e6 = 5.4 before the two deductions.
                For Each griderItem In griderParam6

                    Dim id As Integer = griderItem.id
                    If subIDs.Contains(id) = False Then
                        subIDs.Add(id, id.ToString)
                    End If

                    Dim tmpCrossArea As Double, bigger As Double, relater As Double, barea As Double
                    tmpCrossArea = 0 : bigger = 0 : relater = 0 : barea = 0
                    barea = griderItem.poleArea
                    tmpCrossArea = griderItem.crossArea
                    bigger = griderItem.bigger
                    relater = griderItem.relater
                    calcResult.formula += "-" & griderItem.name & "[" & CTDbl(griderItem.len / 1000) & "*" & CTDbl(bigger / 1000) & "*" & CTDbl(relater / 1000) & "*2*1000*1000 - " & CTDbl(griderItem.height / 1000) & "*" & CTDbl(griderItem.boardPly / 1000) & "*" & CTDbl(griderItem.griderxs)
                    ' ClearQXXS is applied to the whole formula after each item's text and before
                    ' the pole-area term is joined on.
                    calcResult.formula = ClearQXXS(calcResult.formula) & "-" & CTDbl(barea / 1000 / 1000)
                    calcResult.formula += "-" & CTDbl(CDbl(tmpCrossArea / 1000 / 1000))
                    calcResult.result = calcResult.result + CDbl((griderItem.len - bigger - relater) * (griderItem.height - griderItem.boardPly) * 2 / 1000 / 1000) * griderItem.griderxs - CDbl(tmpCrossArea / 1000 / 1000) - CDbl(barea / 1000 / 1000)
                Next
                ' griderParam5 items count one face only and also take poleLen off the length,
                ' (len - poleLen - bigger - relater)*(height - boardPly)/1e6*griderxs, less
                ' crossArea; no poleArea is subtracted.
                For Each griderItem In griderParam5
                    Dim id As Integer = griderItem.id
                    If subIDs.Contains(id) = False Then
                        subIDs.Add(id, id.ToString)
                    End If

                    Dim tmpPolyArea As Double, barea As Double, bigger As Double, relater As Double
                    tmpPolyArea = 0 : barea = 0 : bigger = 0 : relater = 0
                    tmpPolyArea = griderItem.poleLen
                    barea = griderItem.crossArea
                    bigger = griderItem.bigger
                    relater = griderItem.relater
                    calcResult.formula += "-" & griderItem.name & "[" & CTDbl(griderItem.len / 1000) & "*" & CTDbl(tmpPolyArea / 1000) & "*" & CTDbl(bigger / 1000) & "*" & CTDbl(relater / 1000) & "*2*1000*1000 - " & CTDbl(griderItem.height / 1000) & "*" & CTDbl(griderItem.boardPly / 1000) & "*" & CTDbl(griderItem.griderxs)
                    calcResult.formula = ClearQXXS(calcResult.formula)
                    calcResult.formula += "-" & CTDbl(CDbl(barea / 1000 / 1000))
                    calcResult.result = calcResult.result + CDbl((griderItem.len - tmpPolyArea - bigger - relater) * (griderItem.height - griderItem.boardPly) / 1000 / 1000) * griderItem.griderxs - CDbl(barea / 1000 / 1000)
                Next
            End If
        End If

        If flag4 Then
            If isXS OrElse tpXS > 1 Then
                Dim wallbottomel As Collection = Nothing
                ' GetGriderElement gets only its sixth output argument, so it returns the
                ' wall-bottom elements for belem in wallbottomel; if that stays Nothing, areaTMP
                ' stays zero but the term is still written.
                GetGriderElement(colWall, colGirder, colPole, belem, Nothing, wallbottomel, Nothing)
                Dim areaTMP As Double = 0.0
                If wallbottomel IsNot Nothing Then
                    getGirderlowestArea(wallbottomel, areaTMP, Nothing, zcdheight, subIDs)
                End If

                calcResult.formula += "-" & CTDbl(areaTMP)
                calcResult.result -= areaTMP
            Else
                ' Net bottom area per item is bottomArea - BottompoleArea - girderArea, rounded to
                ' a whole number by CLng before scaling; for example, 300000 - 50000 - 10000 =
                ' 240000 gives 0.24*griderxs subtracted. Items whose rounded net is zero add no
                ' text, ID or result, while a negative net still passes and raises the result.
                For Each griderItem In griderParam5
                    Dim barea1 As Double = 0, girderArea As Double = 0
                    Dim barea As Double = griderItem.bottomArea
                    barea1 = griderItem.BottompoleArea
                    girderArea = griderItem.girderArea
                    barea = barea - barea1 - girderArea
                    If CLng(barea) / 1000 / 1000 <> 0 Then
                        Dim id1 As Integer = griderItem.id
                        If subIDs.Contains(id1) = False Then
                            subIDs.Add(id1, id1.ToString)
                        End If
                        calcResult.formula += "-" & griderItem.name & "柱(" & CTDbl(CLng(barea) / 1000 / 1000) & "*" & CTDbl(CDbl(griderItem.griderxs))
                        calcResult.result -= (CLng(barea) / 1000 / 1000 * griderItem.griderxs)
                        calcResult.formula = ClearQXXS(calcResult.formula)
                    End If
                Next
                ' griderParam6 items take the same rounded net-bottom deduction as the
                ' griderParam5 loop above.
                For Each griderItem In griderParam6
                    Dim barea1 As Double = 0, girderArea As Double = 0
                    Dim barea As Double = griderItem.bottomArea
                    barea1 = griderItem.BottompoleArea
                    girderArea = griderItem.girderArea
                    barea = barea - barea1 - girderArea
                    If CLng(barea) / 1000 / 1000 <> 0 Then
                        Dim id1 As Integer = griderItem.id
                        If subIDs.Contains(id1) = False Then
                            subIDs.Add(id1, id1.ToString)
                        End If
                        calcResult.formula += "-" & griderItem.name & "柱(" & CTDbl(CLng(barea) / 1000 / 1000) & "*" & CTDbl(CDbl(griderItem.griderxs))
                        calcResult.formula = ClearQXXS(calcResult.formula)
                        calcResult.result -= (CLng(barea) / 1000 / 1000 * griderItem.griderxs)
                    End If
                Next
            End If

        End If

        If flag3 Then
            If isXS OrElse tpXS > 1 Then
                Dim colGirderNormal As Collection = Nothing
                ' Here only the seventh argument is supplied, so colGirderNormal receives the
                ' girders and getGirderlowestArea reports through its third argument,
                ' girderlowestArea.
                GetGriderElement(colWall, colGirder, colPole, belem, Nothing, Nothing, colGirderNormal)
                Dim girderlowestArea As Double = 0.0
                If colGirderNormal IsNot Nothing Then

                    getGirderlowestArea(colGirderNormal, Nothing, girderlowestArea, zcdheight, subIDs)
                End If
                calcResult.formula += "-" & CTDbl(girderlowestArea)
                calcResult.result -= girderlowestArea
            Else
                ' griderParam7 and griderParam8 follow the same rounded net-bottom rule as the
                ' 主墙扣边框柱 branch, subtracting CLng(bottomArea - BottompoleArea - girderArea)/1e6
                ' times griderxs for each nonzero item.
                For Each griderItem In griderParam7

                    Dim barea1 As Double = 0.0, girderArea As Double = 0.0, bbotten As Double = griderItem.bottomArea
                    barea1 = griderItem.BottompoleArea
                    girderArea = griderItem.girderArea

                    bbotten = bbotten - barea1 - girderArea

                    If CLng(bbotten) / 1000 / 1000 <> 0 Then
                        Dim id1 As Integer = griderItem.id
                        If subIDs.Contains(id1) = False Then
                            subIDs.Add(id1, id1.ToString)
                        End If
                        calcResult.formula += "-" & griderItem.name & "柱(" & CTDbl(CLng(bbotten) / 1000 / 1000) & "*" & CTDbl(CDbl(griderItem.griderxs))
                        calcResult.result -= CLng(bbotten) / 1000 / 1000 * (griderItem.griderxs)
                        calcResult.formula = ClearQXXS(calcResult.formula)
                    End If
                Next
                For Each griderItem In griderParam8

                    Dim barea1 As Double = 0.0, girderArea As Double = 0.0, bbotten As Double = griderItem.bottomArea
                    barea1 = griderItem.BottompoleArea
                    girderArea = griderItem.girderArea

                    bbotten = bbotten - barea1 - girderArea

                    If CLng(bbotten) / 1000 / 1000 <> 0 Then
                        Dim id1 As Integer = griderItem.id
                        If subIDs.Contains(id1) = False Then
                            subIDs.Add(id1, id1.ToString)
                        End If
                        calcResult.formula += "-" & griderItem.name & "柱(" & CTDbl(CLng(bbotten) / 1000 / 1000) & "*" & CTDbl(CDbl(griderItem.griderxs))
                        calcResult.formula = ClearQXXS(calcResult.formula)
                        calcResult.result -= CLng(bbotten) / 1000 / 1000 * (griderItem.griderxs)
                    End If
                Next

            End If

        End If
        ' The final check content uses every ID gathered above from poles, girders and columns,
        ' and it runs on every call, even with no rule on and subIDs empty.
        GetDedectionsCheckContent(curEle, subIDs, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
