' Computes an inner-wall TP projection quantity for one wall and writes both a readable formula
' string and a numeric total into calcResult. Each method first reads the rule list to switch on
' deductions for windows, standalone poles, girders inside the wall and cross girders. It then
' takes the projection from GetTPFormula and adds or subtracts girder terms. These terms come from
' model elements when any girder factor or tpXS exceeds 1, and from the precomputed
' griderParam1/griderParam2 records otherwise. Every element id that takes part is gathered in one
' keyed collection, which is passed with the result to GetDedectionsCheckContent as the last step.
' The two methods share this path and differ only in where lengths and heights are rounded with
' CInt before use.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports ComponentLib
Imports RevitLib
Imports ElevationLib
Imports CommonLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Builds calcResult.formula and calcResult.result for one wall. Both are overwritten at the
    ''' first assignment, not appended to. Input areas and lengths are divided by 1000 twice before
    ''' entering the total, so 2,500,000 contributes 2.5. Lengths, bigger, relater and height are
    ''' rounded with CInt both in the formula text and in the sums of the girder loops.
    ''' </summary>
    Private Sub CalcTpArea2(zcdheight As Double, belem As Element, griderParam1 As List(Of griderParam1), griderParam2 As List(Of griderParam1), tpXS As Double,
                            arrRule As ArrayList, subArea As Double, poleArea As Double, colPole3DCheckId As Microsoft.VisualBasic.Collection,
                            ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim bCheckPole As Boolean = False
        Dim bCheckBox As Boolean = False
        Dim bCheckGirder As Boolean = False
        ' Keyed by each id's string form, so Contains finds an id already added and each element
        ' is recorded once however many branches visit it.
        Dim colAllCheck As New Microsoft.VisualBasic.Collection
        Dim bIsMerge As Boolean = False
        ' A Nothing or empty rule list leaves every flag False, so only the projection minus
        ' nothing is computed, and no element ids are gathered.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("内墙泡面") Then
                bCheckBox = True
            End If
            If arrRule.Contains("独立柱") Then
                bCheckPole = True
                ' Pole ids are gathered only under the "独立柱" rule, the same rule that makes
                ' poleArea count below.
                For Each pole3DCheckId As Integer In colPole3DCheckId
                    If Not colAllCheck.Contains(pole3DCheckId) Then '如果单面但柱子和梁合一，梁获得的cid和梁的id不同。还是得修正。
                        colAllCheck.Add(pole3DCheckId, pole3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("内墙泡梁") Then
                bCheckGirder = True
            End If
            If arrRule.Contains("交叉梁") Then
                bIsMerge = True
            End If
        End If
        Dim part1subArea As Double = 0 '窗洞与大于1.5平窗洞的差值在tp中总综合投影
        ' subArea counts only under the "内墙泡面" rule, and it is also passed into GetTPFormula
        ' below, so with the rule off the formula is built with 0.
        If bCheckBox Then
            part1subArea = subArea '这是窗的面积大于1.5的面积之差
        End If

        Dim part2 As Double = 0.0 '窗周围tp的投影值,-窗tp洞与1.5窗tp洞的差值
        Dim strPart2Formula = ""
        ' part2 and strPart2Formula are read back from this call's arguments; the formula text is
        ' used as is, while the number is adjusted on the next two lines.
        GetTPFormula(tpXS, True, part1subArea, part2, strPart2Formula)
        ' The window difference is removed before scaling, so it is scaled by tpXS too: part2
        ' 12,000,000, subArea 2,000,000 and tpXS 1.2 give (12,000,000 − 2,000,000) × 1.2 =
        ' 12,000,000.
        part2 = part2 - part1subArea
        part2 = part2 * tpXS

        Dim part3 As Double = 0.0 '柱子的面积。
        ' poleArea is ignored unless the "独立柱" rule is present, so the pole term in the formula
        ' then shows 0.
        If bCheckPole Then
            part3 = poleArea '单位面积
        End If

        calcResult.formula = "内墙TP最大投影:" & strPart2Formula & (" ") & "-" & " 柱子:" & (" ") & CTDbl(part3 / 1000 / 1000)
        ' Continuing the example with poleArea 1,500,000: (12,000,000 − 1,500,000) / 1000 / 1000 =
        ' 10.5, the starting total every girder term below adjusts.
        calcResult.result = CType((part2 - part3) / 1000 / 1000, Double)  ' 投影值减参与墙的柱子面积减tp梁在墙中的投影面积
        Dim bIsArea1 As Boolean = False '3d中的梁是的宽度小于墙，宽的清单。
        ' Checks every girder in the class-level colGirder, fetching each one's line geometry from
        ' PubModule.m_doc and m_app. One factor above 1, such as 1.2, is enough to set the flag,
        ' while a factor of exactly 1 leaves it False.
        For Each ele As Element In colGirder
            Dim GirderXs As Double = CPTCalc.GriderClass.GetGirderXS(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, ele), ele)
            If GirderXs - 1 > 0 Then
                bIsArea1 = True
            End If
        Next
        ' With neither "内墙泡梁" nor "交叉梁" in the rules, the total stays at projection minus poles
        ' and only the final check-content step runs.
        If bCheckGirder Or bIsMerge Then
            '开始'1如果是这种：(墙2-梁2)*xs-梁aa全-梁1A。
            If bIsArea1 OrElse tpXS > 1 Then  'tpXS > 1是因为3D桁架有个xs3吊顶，bIsArea1却是没有的。
                '如果是3D墙中有比墙小的梁。或者合并图元，不能看左上的修正值，还是墙-框-3d梁.
                Dim girderEle As Collection = Nothing

                Dim somewall As Collection = Nothing
                Dim someGirder As Collection = Nothing
                ' girderEle is passed in the fifth argument position; if it comes back Nothing,
                ' girderArea stays 0 and the term appended below is 0.
                GetGriderElement(colWall, colGirder, colPole, belem, girderEle, someGirder, somewall)

                Dim girderArea As Double = 0.0
                If girderEle IsNot Nothing Then
                    getGirderArea(girderEle, girderArea, zcdheight, colAllCheck)
                End If
                calcResult.formula = calcResult.formula & " -梁子: " & CTDbl(girderArea)
                ' girderArea is applied as getGirderArea returns it, without the division by 1000
                ' twice used for the other terms.
                calcResult.result = calcResult.result + girderArea

            Else  ' 如果是普通的墙中有梁的就在墙中减墙中的梁的面积。
                '结束'1如果是这种：(墙2-梁2)*xs-梁aa全-梁1A。
                If bCheckGirder Then    '如果是内墙泡梁。则有。
                    '(1)
                    For iCount = 0 To griderParam2.Count - 1
                        Dim id As Integer = griderParam2.Item(iCount).id
                        ' Ids from the girder records join the pole ids, so a girder that is also
                        ' a checked pole appears once.
                        If Not colAllCheck.Contains(id) Then
                            colAllCheck.Add(id, id.ToString)
                        End If
                        Dim crossArea As Double = 0.0 '梁的面积。
                        Dim bigger As Double = 0.0
                        Dim relater As Double = 0.0
                        Dim girderPoleArea As Double = 0.0 '钢筋柱的面积

                        girderPoleArea = griderParam2.Item(iCount).poleArea
                        crossArea = griderParam2.Item(iCount).crossArea

                        bigger = griderParam2.Item(iCount).bigger
                        relater = griderParam2.Item(iCount).relater

                        calcResult.formula = calcResult.formula & "+(" & griderParam2.Item(iCount).name & " " & CTDbl(CInt(griderParam2.Item(iCount).len) / 1000) & "-" &
                            CTDbl(CInt(bigger) / 1000) & "-" & CTDbl(CInt(relater) / 1000) & ")" & "*" & CTDbl(CInt(griderParam2.Item(iCount).height) / 1000) & "-" &
                                             CTDbl(griderParam2.Item(iCount).boardPly / 1000) & ")" & "*" & CTDbl(griderParam2.Item(iCount).griderxs) '这儿将截取掉的部分全部加上了，要减去hxs.
                        calcResult.formula = ClearQXXS(calcResult.formula) & "  -" & " 柱子:" & CTDbl(girderPoleArea / 1000 / 1000)  '去掉尾数中的xs并加上hxs
                        calcResult.formula = calcResult.formula & " -梁子: " & CTDbl(crossArea / 1000 / 1000)
                        ' Adds the girder's two side faces. For len 4000, bigger 200, relater 300,
                        ' height 600, boardPly 100 and griderxs 1: (4000 − 200 − 300) × (600 −
                        ' 100) × 2 / 1000 / 1000 = 3.5. Subtracting crossArea 500,000 and poleArea
                        ' 250,000 scaled the same way gives a net +2.75.
                        calcResult.result = calcResult.result + CType((CInt(griderParam2(iCount).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam2(iCount).height) - griderParam2(iCount).boardPly) * 2 / 1000 / 1000, Double) * griderParam2.Item(iCount).griderxs - (CType(crossArea / 1000 / 1000, Double)) - (CType(girderPoleArea / 1000 / 1000, Double)) '面积减聚综  投影面积-梁;(2)
                    Next
                    '(2)
                    For i = 0 To griderParam1.Count - 1  '聚综
                        Dim id As Integer = griderParam1.Item(i).id
                        If Not colAllCheck.Contains(id) Then
                            colAllCheck.Add(id, id.ToString)
                        End If
                        Dim girderPoleArea As Double = 0.0 '钢筋柱的面积
                        Dim crossArea As Double = 0.0 '梁的面积。
                        Dim bigger As Double = 0.0
                        Dim relater As Double = 0.0
                        ' poleLen is a length taken off the girder's length on the lines below,
                        ' not an area, despite the variable's name.
                        girderPoleArea = griderParam1.Item(i).poleLen
                        crossArea = griderParam1.Item(i).crossArea

                        bigger = griderParam1.Item(i).bigger
                        relater = griderParam1.Item(i).relater
                        calcResult.formula = calcResult.formula & "+(" & griderParam1.Item(i).name & " " & CTDbl(CInt(griderParam1.Item(i).len) / 1000) & "-" & CTDbl(CInt(girderPoleArea) / 1000) & "-" & CTDbl(CInt(bigger) / 1000) & "-" & CTDbl(CInt(relater) / 1000) & ")" & "*" & CTDbl(CInt(griderParam1.Item(i).height) / 1000) & "-" &
                                                         CTDbl(griderParam1.Item(i).boardPly / 1000) & ")" & "*" & CTDbl(griderParam1.Item(i).griderxs) '这儿将截取掉的部分全部加上了，要减去hxs.
                        calcResult.formula = ClearQXXS(calcResult.formula)
                        calcResult.formula = calcResult.formula & " -梁子: " & CTDbl(crossArea / 1000 / 1000)
                        ' Unlike the griderParam2 loop, only one face is counted and no separate
                        ' pole area is subtracted. For len 4000, poleLen 400, bigger 200, relater
                        ' 300, height 600, boardPly 100 and griderxs 1: 3100 × 500 / 1000 / 1000 =
                        ' 1.55, minus crossArea / 1000 / 1000.
                        calcResult.result = calcResult.result + CType((CInt(griderParam1.Item(i).len) - CInt(girderPoleArea) - CInt(bigger) - CInt(relater)) * (CInt(griderParam1.Item(i).height) - griderParam1.Item(i).boardPly) / 1000 / 1000, Double) * griderParam1.Item(i).griderxs - (CType(crossArea / 1000 / 1000, Double)) '交叉梁 需要手工输入长宽高靠墙宽度。
                    Next
                End If  '如果是内墙泡梁。则有。

                ' Runs after the "内墙泡梁" loops, so with both rules set the same records feed the
                ' side-face terms and then the bottom deductions. Their ids are still stored once.
                If bIsMerge Then
                    If bIsArea1 OrElse tpXS > 1 Then
                        Dim girderEle As Collection = Nothing
                        Dim somewall As Collection = Nothing
                        Dim someGirder As Collection = Nothing
                        GetGriderElement(colWall, colGirder, colPole, belem, somewall, girderEle, someGirder)
                        Dim girderArea As Double = 0.0
                        If girderEle IsNot Nothing Then
                            getGirderlowestArea(girderEle, girderArea, 0.0, zcdheight, colAllCheck)
                        End If
                        calcResult.formula = calcResult.formula & "-梁:" & CTDbl(girderArea)
                        calcResult.result = calcResult.result - girderArea
                    Else
                        ' Record-based bottom deduction: each girder's bottom area, less the pole
                        ' and girder parts resting on it, is removed from the total.
                        For iCount = 0 To griderParam2.Count - 1
                            Dim id As Integer = griderParam2.Item(iCount).id
                            If Not colAllCheck.Contains(id) Then
                                colAllCheck.Add(id, id.ToString)
                            End If
                            Dim bottomArea As Double = griderParam2.Item(iCount).bottomArea
                            Dim girderPoleArea As Double = 0.0 '钢筋柱的面积
                            Dim girderArea As Double = 0.0 '梁的面积。
                            girderPoleArea = griderParam2.Item(iCount).BottompoleArea
                            girderArea = griderParam2.Item(iCount).girderArea
                            ' bottomArea 900,000, BottompoleArea 100,000 and girderArea 200,000
                            ' leave 600,000. A negative remainder is not filtered out here, so it
                            ' would raise the total.
                            bottomArea = bottomArea - girderPoleArea - girderArea
                            ' CLng rounds to a whole number first, so a remainder such as 0.4
                            ' rounds to 0 and the record adds neither formula text nor a result
                            ' change.
                            If CLng(bottomArea) / 1000 / 1000 <> 0 Then
                                calcResult.formula = calcResult.formula & "-" & "(" & griderParam2.Item(iCount).name & " " & CTDbl(CLng(bottomArea) / 1000 / 1000) & ")" & "*" & CTDbl(griderParam2.Item(iCount).griderxs)
                                calcResult.formula = ClearQXXS(calcResult.formula) '去掉.xs
                                ' With the 600,000 remainder and griderxs 1.0, the total drops by
                                ' 0.6; ClearQXXS is applied to the whole accumulated formula after
                                ' each appended term.
                                calcResult.result = calcResult.result - CLng(bottomArea) / 1000 / 1000 * griderParam2.Item(iCount).griderxs  '面积减聚综  投影面积-梁
                            End If
                        Next
                        ' Same bottom deduction for the griderParam1 records, applied after all
                        ' griderParam2 records.
                        For i = 0 To griderParam1.Count - 1
                            Dim id As Integer = griderParam1.Item(i).id
                            If Not colAllCheck.Contains(id) Then
                                colAllCheck.Add(id, id.ToString)
                            End If
                            Dim bottomArea As Double = griderParam1.Item(i).bottomArea
                            Dim girderPoleArea As Double = 0.0 '钢筋柱的面积
                            Dim girderArea As Double = 0.0 '梁的面积。
                            girderPoleArea = griderParam1.Item(i).BottompoleArea
                            girderArea = griderParam1.Item(i).girderArea
                            bottomArea = bottomArea - girderPoleArea - girderArea
                            If CLng(bottomArea) / 1000 / 1000 <> 0 Then
                                calcResult.formula = calcResult.formula & "-" & "(" & griderParam1.Item(i).name & " " & CTDbl(CLng(bottomArea) / 1000 / 1000) & ")" & "*" & CTDbl(griderParam1.Item(i).griderxs)
                                calcResult.formula = ClearQXXS(calcResult.formula) '去掉.xs
                                calcResult.result = calcResult.result - CLng(bottomArea) / 1000 / 1000 * griderParam1.Item(i).griderxs  '面积减聚综  投影面积-梁
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' Called once at the end on every path, so colAllCheck holds every id gathered by any
        ' branch above together with the class-level curEle and the current type.
        GetDedectionsCheckContent(curEle, colAllCheck, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Follows the same flags, order and branches as CalcTpArea2. The difference is that the
    ''' formula text and the griderParam1 sums use unrounded values: a len of 3999.6 enters the
    ''' griderParam1 sum as 3999.6 here, where CalcTpArea2 would use CInt's 4000. The griderParam2
    ''' sum still rounds with CInt, as in CalcTpArea2.
    ''' </summary>
    Private Sub CalcTpArea3(zcdheight As Double, belem As Element, griderParam1 As List(Of griderParam1), griderParam2 As List(Of griderParam1), tpXS As Double,
                            arrRule As ArrayList, subArea As Double, poleArea As Double, colPole3DCheckId As Microsoft.VisualBasic.Collection,
                            ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim bCheckPole As Boolean = False
        Dim bCheckBox As Boolean = False
        Dim bCheckGirder As Boolean = False
        Dim bIsMerge As Boolean = False
        ' Same keyed collection as in CalcTpArea2; its contents are passed to
        ' GetDedectionsCheckContent at the end.
        Dim colAllCheck As New Microsoft.VisualBasic.Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("内墙泡面") Then
                bCheckBox = True
            End If
            If arrRule.Contains("独立柱") Then
                bCheckPole = True
                For Each pole3DCheckId As Integer In colPole3DCheckId
                    If Not colAllCheck.Contains(pole3DCheckId) Then '如果单面但柱子和梁合一，梁获得的cid和梁的id不同。还是得修正。
                        colAllCheck.Add(pole3DCheckId, pole3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("内墙泡梁") Then
                bCheckGirder = True
            End If
            If arrRule.Contains("交叉梁") Then
                bIsMerge = True
            End If
        End If
        Dim part1subArea As Double = 0
        If bCheckBox Then
            part1subArea = subArea
        End If

        Dim part2 As Double = 0.0
        Dim strPart2Formula = ""
        ' The window difference reaches GetTPFormula only under the "内墙泡面" rule; after the call it
        ' is subtracted and the remainder is scaled by tpXS, as in CalcTpArea2.
        GetTPFormula(tpXS, True, part1subArea, part2, strPart2Formula)
        part2 = part2 - part1subArea
        part2 = part2 * tpXS

        Dim part3 As Double = 0.0 '柱子的面积。
        If bCheckPole Then
            part3 = poleArea '单位面积
        End If


        calcResult.formula = "内墙TP最大投影:" & strPart2Formula & (" ") & "-" & " 柱子:" & (" ") & CTDbl(part3 / 1000 / 1000)
        ' With neither girder rule present, this projection-minus-poles value, divided by 1000
        ' twice, is the final total.
        calcResult.result = CType((part2 - part3) / 1000 / 1000, Double)  ' 投影值减参与墙的柱子面积减tp梁在墙中的投影面积
        Dim bIsArea1 = False '3d中的梁是的宽度小于墙，宽的清单。
        ' Sets bIsArea1 if any girder factor exceeds 1, which together with tpXS > 1 sends the
        ' calculation down the element-based branch.
        For Each ele As Element In colGirder
            Dim GirderXs As Double = CPTCalc.GriderClass.GetGirderXS(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, ele), ele)
            If GirderXs - 1 > 0 Then
                bIsArea1 = True
            End If
        Next

        If bCheckGirder Or bIsMerge Then
            '开始'1如果是这种：(墙2-梁2)*xs-梁aa全-梁1A。
            If bIsArea1 OrElse tpXS > 1 Then

                '如果是3D墙中有比墙小的梁。或者合并图元，不能看左上的修正值，还是墙-框-3d梁.
                Dim girderEle As Collection = Nothing

                Dim somewall As Collection = Nothing
                Dim someGirder As Collection = Nothing
                ' As in CalcTpArea2, girderEle sits in the fifth argument position and a Nothing
                ' result leaves the girder term at 0.
                GetGriderElement(colWall, colGirder, colPole, belem, girderEle, someGirder, somewall)

                Dim girderArea As Double = 0.0
                If girderEle IsNot Nothing Then
                    getGirderArea(girderEle, girderArea, zcdheight, colAllCheck)
                End If
                calcResult.formula = calcResult.formula & " -梁子: " & CTDbl(girderArea)
                calcResult.result = calcResult.result + girderArea
            Else  ' 如果是普通的墙中有梁的就在墙中减墙中的梁的面积。
                '结束'1如果是这种：(墙2-梁2)*xs-梁aa全-梁1A。
                If bCheckGirder Then    '如果是内墙泡梁。则有。
                    '(1)
                    For iCount = 0 To griderParam2.Count - 1
                        Dim id As Integer = griderParam2.Item(iCount).id
                        If Not colAllCheck.Contains(id) Then
                            colAllCheck.Add(id, id.ToString)
                        End If
                        Dim crossArea As Double = 0.0 '梁的面积。
                        Dim bigger As Double = 0.0
                        Dim relater As Double = 0.0
                        Dim girderPoleArea As Double = 0.0 '钢筋柱的面积

                        girderPoleArea = griderParam2.Item(iCount).poleArea
                        crossArea = griderParam2.Item(iCount).crossArea

                        bigger = griderParam2.Item(iCount).bigger
                        relater = griderParam2.Item(iCount).relater

                        ' Values go to CTDbl unrounded here, so a len of 3999.6 shows as 3.9996
                        ' rather than the 4 that CalcTpArea2 would produce.
                        calcResult.formula = calcResult.formula & "+(" & griderParam2.Item(iCount).name & " " & CTDbl(griderParam2.Item(iCount).len / 1000) & "-" &
                            CTDbl(bigger / 1000) & "-" & CTDbl(relater / 1000) & ")" & "*" & CTDbl(griderParam2.Item(iCount).height / 1000) & "-" &
                                             CTDbl(griderParam2.Item(iCount).boardPly / 1000) & ")" & "*" & CTDbl(griderParam2.Item(iCount).griderxs) '这儿将截取掉的部分全部加上了，要减去hxs.
                        calcResult.formula = ClearQXXS(calcResult.formula) & "  -" & " 柱子:" & CTDbl(girderPoleArea / 1000 / 1000)  '去掉尾数中的xs并加上hxs
                        calcResult.formula = calcResult.formula & " -梁子: " & CTDbl(crossArea / 1000 / 1000)
                        ' The side-face sum still rounds len, bigger, relater and height with CInt
                        ' and counts two faces, so the formula text can differ slightly from the
                        ' number added.
                        calcResult.result = calcResult.result + CType((CInt(griderParam2(iCount).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam2(iCount).height) - griderParam2(iCount).boardPly) * 2 / 1000 / 1000, Double) * griderParam2.Item(iCount).griderxs - (CType(crossArea / 1000 / 1000, Double)) - (CType(girderPoleArea / 1000 / 1000, Double)) '面积减聚综  投影面积-梁
                    Next
                    '(2)
                    For i = 0 To griderParam1.Count - 1  '聚综
                        Dim id As Integer = griderParam1.Item(i).id
                        If Not colAllCheck.Contains(id) Then
                            colAllCheck.Add(id, id.ToString)
                        End If
                        Dim girderPoleArea As Double = 0.0 '钢筋柱的面积
                        Dim crossArea As Double = 0.0 '梁的面积。
                        Dim bigger As Double = 0.0
                        Dim relater As Double = 0.0
                        ' poleLen is taken off the girder's length below, like bigger and relater.
                        girderPoleArea = griderParam1.Item(i).poleLen
                        crossArea = griderParam1.Item(i).crossArea

                        bigger = griderParam1.Item(i).bigger
                        relater = griderParam1.Item(i).relater
                        calcResult.formula = calcResult.formula & "+(" & griderParam1.Item(i).name & " " & CTDbl(griderParam1.Item(i).len / 1000) & "-" & CTDbl(girderPoleArea / 1000) & "-" & CTDbl(bigger / 1000) & "-" & CTDbl(relater / 1000) & ")" & "*" & CTDbl(griderParam1.Item(i).height / 1000) & "-" &
                                                         CTDbl(griderParam1.Item(i).boardPly / 1000) & ")" & "*" & CTDbl(griderParam1.Item(i).griderxs) '这儿将截取掉的部分全部加上了，要减去hxs.
                        calcResult.formula = ClearQXXS(calcResult.formula)
                        calcResult.formula = calcResult.formula & " -梁子: " & CTDbl(crossArea / 1000 / 1000)
                        ' Unrounded: len 3999.6, poleLen 400, bigger 200, relater 300, height 600,
                        ' boardPly 100 and griderxs 1 give 3099.6 × 500 / 1000 / 1000 = 1.5498,
                        ' minus crossArea / 1000 / 1000.
                        calcResult.result = calcResult.result + CType((griderParam1.Item(i).len - girderPoleArea - bigger - relater) * (griderParam1.Item(i).height - griderParam1.Item(i).boardPly) / 1000 / 1000, Double) * griderParam1.Item(i).griderxs - (CType(crossArea / 1000 / 1000, Double)) '交叉梁 需要手工输入长宽高靠墙宽度
                    Next
                End If  '如果是内墙泡梁。则有。

                If bIsMerge Then
                    If bIsArea1 OrElse tpXS > 1 Then
                        Dim girderEle As Collection = Nothing
                        Dim somewall As Collection = Nothing
                        Dim someGirder As Collection = Nothing
                        GetGriderElement(colWall, colGirder, colPole, belem, somewall, girderEle, someGirder)
                        Dim girderArea As Double = 0.0
                        If girderEle IsNot Nothing Then
                            getGirderlowestArea(girderEle, girderArea, 0.0, zcdheight, colAllCheck)
                        End If
                        calcResult.formula = calcResult.formula & "-梁:" & CTDbl(girderArea)
                        calcResult.result = calcResult.result - girderArea
                    Else
                        ' Bottom deduction from the records, with the same rounding and zero-skip
                        ' as in CalcTpArea2.
                        For iCount = 0 To griderParam2.Count - 1
                            Dim id As Integer = griderParam2.Item(iCount).id
                            If Not colAllCheck.Contains(id) Then
                                colAllCheck.Add(id, id.ToString)
                            End If
                            Dim bottomArea As Double = griderParam2.Item(iCount).bottomArea
                            Dim girderPoleArea As Double = 0.0 '钢筋柱的面积
                            Dim girderArea As Double = 0.0 '梁的面积。
                            girderPoleArea = griderParam2.Item(iCount).BottompoleArea
                            girderArea = griderParam2.Item(iCount).girderArea
                            ' The pole and girder parts are removed before the rounding check, so
                            ' a bottom fully covered by them adds nothing.
                            bottomArea = bottomArea - girderPoleArea - girderArea
                            If CLng(bottomArea) / 1000 / 1000 <> 0 Then
                                calcResult.formula = calcResult.formula & "-" & "(" & griderParam2.Item(iCount).name & " " & CTDbl(CLng(bottomArea) / 1000 / 1000) & ")" & "*" & CTDbl(griderParam2.Item(iCount).griderxs)
                                calcResult.formula = ClearQXXS(calcResult.formula) '去掉.xs
                                calcResult.result = calcResult.result - CLng(bottomArea) / 1000 / 1000 * griderParam2.Item(iCount).griderxs  '面积减聚综  投影面积-梁
                            End If
                        Next
                        For i = 0 To griderParam1.Count - 1
                            Dim id As Integer = griderParam1.Item(i).id
                            If Not colAllCheck.Contains(id) Then
                                colAllCheck.Add(id, id.ToString)
                            End If
                            Dim bottomArea As Double = griderParam1.Item(i).bottomArea
                            Dim girderPoleArea As Double = 0.0 '钢筋柱的面积
                            Dim girderArea As Double = 0.0 '梁的面积。
                            girderPoleArea = griderParam1.Item(i).BottompoleArea
                            girderArea = griderParam1.Item(i).girderArea
                            bottomArea = bottomArea - girderPoleArea - girderArea
                            ' A remainder whose CLng rounds to 0 is skipped; otherwise it is
                            ' scaled by griderxs and subtracted.
                            If CLng(bottomArea) / 1000 / 1000 <> 0 Then
                                calcResult.formula = calcResult.formula & "-" & "(" & griderParam1.Item(i).name & " " & CTDbl(CLng(bottomArea) / 1000 / 1000) & ")" & "*" & CTDbl(griderParam1.Item(i).griderxs)
                                calcResult.formula = ClearQXXS(calcResult.formula) '去掉.xs
                                calcResult.result = calcResult.result - CLng(bottomArea) / 1000 / 1000 * griderParam1.Item(i).griderxs  '面积减聚综  投影面积-梁
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' Runs last on every path so that the ids from poles, girder records and any bottom
        ' deductions are all passed in.
        GetDedectionsCheckContent(curEle, colAllCheck, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
