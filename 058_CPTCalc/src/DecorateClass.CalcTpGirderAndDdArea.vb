' Computes girder surface areas and a ceiling net area, writing both a readable formula string and
' a numeric total into a CalcResult passed by reference. In each method, Chinese rule names found
' in arrRule decide which inputs are used and which terms are subtracted. CalcTpGirderArea adds
' onto whatever formula and result the caller already holds, while CalcTpDdArea overwrites both.
' Each method also gathers element ids into a VB Collection, keyed by the id's string so repeats
' are skipped. It then passes that collection, with curEle and MemoryProperDataClass.CurType, to
' GetDedectionsCheckContent.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports ElevationLib.CType1
Imports DevExpress.ClipboardSource.SpreadsheetML
Imports DevExpress.Map.Native
Imports System.Security.Cryptography

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Sums one area per girder record into calcResult. Lists 1 and 2 are used only when the rule
    ''' "扣除穿线孔洞" is set; otherwise lists 5 and 6 are used. Records from lists 1 and 5 count one side
    ''' face, and records from lists 2 and 6 count two. If an id appears in more than one list, its
    ''' area is added once per appearance, but the id is collected only once.
    ''' </summary>
    Private Sub CalcTpGirderArea(griderParam1 As List(Of griderParam1), griderParam2 As List(Of griderParam1), griderParam5 As List(Of griderParam1), griderParam6 As List(Of griderParam1), arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Set by the rule "扣除孔洞". When true, each girder's bottom area and bottom pole area are
        ' included.
        Dim isDedectGrider As Boolean = False
        ' Set by the rule "扣除穿线孔洞". It selects lists 1 and 2 instead of lists 5 and 6.
        Dim dedectionId As Boolean = False
        ' Collects the id of every girder visited, keyed by its string form. It is handed to
        ' GetDedectionsCheckContent at the end.
        Dim girderAmaps As New Collection '梁上的孔洞
        ' With a Nothing or empty rule list both flags stay False, so the final Else branch runs
        ' on lists 5 and 6 without bottom areas.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim isBigerDedect As Boolean = arrRule.Contains("扣减梁底面积") '判断是否扣减梁的底面积
            Dim isRelaterDedect As Boolean = arrRule.Contains("扣减穿梁楞木窟窿上、下面积")
            Dim isVerticaDedect As Boolean = arrRule.Contains("扣减穿梁立楞木窟窿剖面积")
            If arrRule.Contains("扣除孔洞") Then
                isDedectGrider = True
            End If
            '梁是否扣除孔洞
            If arrRule.Contains("扣除穿线孔洞") Then
                dedectionId = True
            End If

        End If


        ' There are four branches: lists 1/2 or 5/6, each with or without the bottom term. Every
        ' loop does nothing when its list is empty.
        If dedectionId Then
            If isDedectGrider Then
                ' One-sided girders, with the bottom term included.
                For i As Integer = 0 To griderParam1.Count - 1
                    Dim IdValue As Integer = griderParam1(i).id
                    ' Collection.Contains takes a key string, so the Integer id is compared by its
                    ' text, which matches the key given to Add.
                    If Not girderAmaps.Contains(IdValue) Then
                        girderAmaps.Add(IdValue, IdValue.ToString())
                    End If
                    Dim totalArea As Double = 0
                    Dim crossPoleArea As Double = 0
                    Dim bigger As Double = 0
                    Dim relater As Double = 0
                    Dim ruleRelater As Double = 0
                    Dim BtPoleArea As Double = 0
                    Dim girderArea As Double = 0
                    Dim poleArea As Double = 0
                    Dim poleLen As Double = 0
                    ' The bottom term is the record's bottomArea minus its girderArea. For
                    ' example, 1,500,000 − 300,000 gives 1,200,000, which shows as S1=1.2.
                    Dim bottomItemArea As Double = griderParam1(i).bottomArea
                    poleLen = griderParam1(i).poleLen
                    ' The pole area subtracted here includes BottompoleArea as well, matching the
                    ' added bottom term.
                    poleArea = griderParam1(i).poleArea + griderParam1(i).BottompoleArea
                    crossPoleArea = griderParam1(i).crossArea '穿梁楞木
                    girderArea = griderParam1(i).girderArea
                    bigger = griderParam1(i).bigger
                    relater = griderParam1(i).relater
                    ruleRelater = griderParam1(i).ruleRelater
                    bottomItemArea -= girderArea
                    ' Writes one formula segment, starting with two spaces, then the name, L, B1,
                    ' B2, H and y as lengths divided by 1000, then S1 and the pole term as areas
                    ' divided by 1000×1000, then the factor x. CInt rounds to the nearest whole
                    ' number before dividing.
                    calcResult.formula +=
                     "  " & griderParam1(i).name & "L=" & CTDbl(CInt(griderParam1(i).len) / 1000) & "B1=" & CTDbl(CInt(bigger) / 1000) & "B2=" & CTDbl(CInt(relater) / 1000) & "H=" & CTDbl(CInt(griderParam1(i).height) / 1000) & "y=" & CTDbl(griderParam1(i).boardPly / 1000) & "S1=" & CTDbl(CLng(bottomItemArea) / 1000 / 1000) & "+" & CTDbl(CInt(poleArea) / 1000 / 1000) & "x=" & CTDbl(griderParam1(i).griderxs)
                    ' ClearQXXS is run over the whole accumulated formula, not just this segment,
                    ' once per girder.
                    calcResult.formula = ClearQXXS(calcResult.formula)
                    ' The cross-pole term goes after ClearQXXS. The total adds
                    ' ((L−B1−B2)×(H−y)/1e6 + S1)×x − cross − pole. For example, L=6000, B1=300,
                    ' B2=200, H=600, y=120, S1=1.2, x=1 and no pole terms gives 5500×480/1e6 + 1.2
                    ' = 3.84.
                    calcResult.formula &= "-" & CTDbl(crossPoleArea / 1000 / 1000)
                    '扣除孔洞
                    calcResult.result +=
                            ((CInt(griderParam1(i).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam1(i).height) - griderParam1(i).boardPly) / 1000 / 1000 +
                            CLng(bottomItemArea) / 1000 / 1000) * griderParam1(i).griderxs - crossPoleArea / 1000 / 1000 - poleArea / 1000 / 1000
                Next

                ' Two-sided girders: the same steps, but the side product is doubled. In the
                ' example above the side part becomes 5.28, so the total is 6.48 before
                ' deductions.
                For i As Integer = 0 To griderParam2.Count - 1
                    Dim IdValue As Integer = griderParam2(i).id
                    If Not girderAmaps.Contains(IdValue) Then
                        girderAmaps.Add(IdValue, IdValue.ToString())
                    End If
                    Dim totalArea As Double = 0
                    Dim crossPoleArea As Double = 0
                    Dim bigger As Double = 0
                    Dim relater As Double = 0
                    Dim ruleRelater As Double = 0
                    Dim BtPoleArea As Double = 0
                    Dim girderArea As Double = 0
                    Dim poleArea As Double = 0
                    Dim poleLen As Double = 0
                    Dim bottomItemArea As Double = griderParam2(i).bottomArea
                    poleLen = griderParam2(i).poleLen
                    ' Bottom pole area is again added into the pole term, because this branch also
                    ' adds the bottom area.
                    poleArea = griderParam2(i).poleArea + griderParam2(i).BottompoleArea
                    crossPoleArea = griderParam2(i).crossArea '穿梁楞木
                    girderArea = griderParam2(i).girderArea
                    bigger = griderParam2(i).bigger
                    relater = griderParam2(i).relater
                    ruleRelater = griderParam2(i).ruleRelater
                    bottomItemArea = bottomItemArea - girderArea '底-扣减梁的
                    calcResult.formula +=
                     "  " & griderParam2(i).name & "L=" & CTDbl(CInt(griderParam2(i).len) / 1000) & "B1=" & CTDbl(CInt(bigger) / 1000) & "B2=" & CTDbl(CInt(relater) / 1000) & "H=" & CTDbl(CInt(griderParam2(i).height) / 1000) & "y=" & CTDbl(griderParam2(i).boardPly / 1000) & "S1=" & CTDbl(CLng(bottomItemArea) / 1000 / 1000) & "+" & CTDbl(poleArea / 1000 / 1000) & "x=" & CTDbl(griderParam2(i).griderxs)
                    calcResult.formula = ClearQXXS(calcResult.formula)
                    ' The added side term here is multiplied by 2, unlike list 1, while the bottom
                    ' term S1 is counted once.
                    calcResult.formula &= "-" & CTDbl(crossPoleArea / 1000 / 1000)
                    '扣除孔洞
                    calcResult.result +=
                            ((CInt(griderParam2(i).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam2(i).height) - griderParam2(i).boardPly) * 2 / 1000 / 1000 + CLng(bottomItemArea) / 1000 / 1000) * griderParam2(i).griderxs - crossPoleArea / 1000 / 1000 - poleArea / 1000 / 1000
                Next
            Else
                ' The bottom term is left out here, so bottomArea, girderArea and BottompoleArea
                ' are not read. Only side faces, cross poles and poleArea count.
                For i As Integer = 0 To griderParam1.Count - 1
                    Dim IdValue As Integer = griderParam1(i).id
                    If Not girderAmaps.Contains(IdValue) Then
                        girderAmaps.Add(IdValue, IdValue.ToString())
                    End If
                    Dim totalArea As Double = 0
                    Dim crossPoleArea As Double = 0
                    Dim bigger As Double = 0
                    Dim relater As Double = 0
                    Dim ruleRelater As Double = 0
                    Dim BtPoleArea As Double = 0
                    Dim girderArea As Double = 0
                    Dim poleArea As Double = 0
                    Dim poleLen As Double = 0
                    poleLen = griderParam1(i).poleLen
                    poleArea = griderParam1(i).poleArea
                    crossPoleArea = griderParam1(i).crossArea '穿梁楞木
                    bigger = griderParam1(i).bigger
                    relater = griderParam1(i).relater
                    ' In this variant the pole term comes after x= in the text. It is still
                    ' subtracted from the result, even though the text shows it with a plus sign.
                    calcResult.formula +=
                     "  " & griderParam1(i).name & "L=" & CTDbl(CInt(griderParam1(i).len) / 1000) & "B1=" & CTDbl(CInt(bigger) / 1000) & "B2=" & CTDbl(CInt(relater) / 1000) & "H=" & CTDbl(CInt(griderParam1(i).height) / 1000) & "y=" & CTDbl((griderParam1(i).boardPly) / 1000) & "x=" & CTDbl((griderParam1(i).griderxs)) & "+" & CTDbl(CInt(poleArea) / 1000 / 1000)
                    calcResult.formula = ClearQXXS(calcResult.formula)
                    calcResult.formula &= "-" & CTDbl(crossPoleArea / 1000 / 1000)
                    '扣除孔洞
                    calcResult.result +=
                            ((CInt(griderParam1(i).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam1(i).height) - griderParam1(i).boardPly) / 1000 / 1000) * griderParam1(i).griderxs - crossPoleArea / 1000 / 1000 - poleArea / 1000 / 1000
                Next

                ' Two-sided girders without the bottom term: the side product is doubled and there
                ' is no S1.
                For i As Integer = 0 To griderParam2.Count - 1
                    Dim IdValue As Integer = griderParam2(i).id
                    If Not girderAmaps.Contains(IdValue) Then
                        girderAmaps.Add(IdValue, IdValue.ToString())
                    End If
                    Dim totalArea As Double = 0
                    Dim crossPoleArea As Double = 0
                    Dim bigger As Double = 0
                    Dim relater As Double = 0
                    Dim ruleRelater As Double = 0
                    Dim BtPoleArea As Double = 0
                    Dim girderArea As Double = 0
                    Dim poleArea As Double = 0
                    Dim poleLen As Double = 0
                    poleLen = griderParam2(i).poleLen
                    poleArea = griderParam2(i).poleArea

                    crossPoleArea = griderParam2(i).crossArea '穿梁楞木
                    bigger = griderParam2(i).bigger
                    relater = griderParam2(i).relater
                    calcResult.formula +=
                     "  " & griderParam2(i).name & "L=" & CTDbl(CInt(griderParam2(i).len) / 1000) & "B1=" & CTDbl(CInt(bigger) / 1000) & "B2=" & CTDbl(CInt(relater) / 1000) & "H=" & CTDbl(CInt(griderParam2(i).height) / 1000) & "y=" & CTDbl((griderParam2(i).boardPly) / 1000) & "x=" & CTDbl(griderParam2(i).griderxs)
                    ' The pole term is added after ClearQXXS has run over the formula, so that
                    ' call never sees it for this girder.
                    calcResult.formula = ClearQXXS(calcResult.formula) & "+" & CTDbl(poleArea / 1000 / 1000)
                    calcResult.formula &= "-" & CTDbl(crossPoleArea / 1000 / 1000)
                    '扣除孔洞
                    calcResult.result +=
                            ((CInt(griderParam2(i).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam2(i).height) - griderParam2(i).boardPly) * 2 / 1000 / 1000) * griderParam2(i).griderxs - crossPoleArea / 1000 / 1000 - poleArea / 1000 / 1000
                Next
            End If
        ElseIf isDedectGrider Then
            ' Reached when "扣除穿线孔洞" is absent but "扣除孔洞" is set. Lists 5 and 6 are read with the
            ' same bottom-area steps used for lists 1 and 2 above.
            For i As Integer = 0 To griderParam5.Count - 1
                Dim IdValue As Integer = griderParam5(i).id
                If Not girderAmaps.Contains(IdValue) Then
                    girderAmaps.Add(IdValue, IdValue.ToString())
                End If
                Dim totalArea As Double = 0
                Dim crossPoleArea As Double = 0
                Dim bigger As Double = 0
                Dim relater As Double = 0
                Dim ruleRelater As Double = 0
                Dim BtPoleArea As Double = 0
                Dim girderArea As Double = 0
                Dim poleArea As Double = 0
                Dim poleLen As Double = 0
                Dim bottomItemArea As Double = griderParam5(i).bottomArea
                poleLen = griderParam5(i).poleLen
                ' As in the list 1 loop, the pole term includes BottompoleArea because the bottom
                ' area is added.
                poleArea = griderParam5(i).poleArea + griderParam5(i).BottompoleArea
                crossPoleArea = griderParam5(i).crossArea '穿梁楞木
                girderArea = griderParam5(i).girderArea
                bigger = griderParam5(i).bigger
                relater = griderParam5(i).relater
                ruleRelater = griderParam5(i).ruleRelater
                bottomItemArea -= girderArea
                calcResult.formula +=
                 "  " & griderParam5(i).name & "L=" & CTDbl(CInt(griderParam5(i).len) / 1000) & "B1=" & CTDbl(CInt(bigger) / 1000) & "B2=" & CTDbl(CInt(relater) / 1000) & "H=" & CTDbl(CInt(griderParam5(i).height) / 1000) & "y=" & CTDbl(griderParam5(i).boardPly / 1000) & "S1=" & CTDbl(CLng(bottomItemArea) / 1000 / 1000) & "+" & CTDbl(poleArea / 1000 / 1000) & "x=" & CTDbl(griderParam5(i).griderxs)
                calcResult.formula = ClearQXXS(calcResult.formula)
                calcResult.formula &= "-" & CTDbl(crossPoleArea / 1000 / 1000)

                ' Same total as the list 1 bottom case: side face plus S1, times x, minus the
                ' cross and pole terms divided by 1e6.
                calcResult.result +=
                        ((CInt(griderParam5(i).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam5(i).height) - griderParam5(i).boardPly) / 1000 / 1000 +
                        CLng(bottomItemArea) / 1000 / 1000) * griderParam5(i).griderxs - crossPoleArea / 1000 / 1000 - poleArea / 1000 / 1000
            Next

            ' Two-sided counterpart of the list 5 loop. The side product is doubled, and S1 is
            ' taken once before multiplying by x.
            For i As Integer = 0 To griderParam6.Count - 1
                Dim IdValue As Integer = griderParam6(i).id
                If Not girderAmaps.Contains(IdValue) Then
                    girderAmaps.Add(IdValue, IdValue.ToString())
                End If
                Dim totalArea As Double = 0
                Dim crossPoleArea As Double = 0
                Dim bigger As Double = 0
                Dim relater As Double = 0
                Dim ruleRelater As Double = 0
                Dim BtPoleArea As Double = 0
                Dim girderArea As Double = 0
                Dim poleArea As Double = 0
                Dim poleLen As Double = 0
                Dim bottomItemArea As Double = griderParam6(i).bottomArea
                poleLen = griderParam6(i).poleLen
                poleArea = griderParam6(i).poleArea + griderParam6(i).BottompoleArea
                crossPoleArea = griderParam6(i).crossArea '穿梁楞木
                girderArea = griderParam6(i).girderArea
                bigger = griderParam6(i).bigger
                relater = griderParam6(i).relater
                ruleRelater = griderParam6(i).ruleRelater
                bottomItemArea = bottomItemArea - girderArea '底-扣减梁的
                calcResult.formula +=
                 "  " & griderParam6(i).name & "L=" & CTDbl(CInt(griderParam6(i).len) / 1000) & "B1=" & CTDbl(CInt(bigger) / 1000) & "B2=" & CTDbl(CInt(relater) / 1000) & "H=" & CTDbl(CInt(griderParam6(i).height) / 1000) & "y=" & CTDbl(griderParam6(i).boardPly / 1000) & "S1=" & CTDbl(CLng(bottomItemArea) / 1000 / 1000) & "+" & CTDbl(poleArea / 1000 / 1000) & "x=" & CTDbl(griderParam6(i).griderxs)
                calcResult.formula = ClearQXXS(calcResult.formula)
                calcResult.formula &= "-" & CTDbl(crossPoleArea / 1000 / 1000)

                ' For example, side 5500×480×2/1e6 = 5.28, plus S1 = 1.2, times x = 1.0, gives
                ' 6.48 before subtracting the cross and pole terms.
                calcResult.result +=
                        ((CInt(griderParam6(i).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam6(i).height) - griderParam6(i).boardPly) * 2 / 1000 / 1000 +
                        CLng(bottomItemArea) / 1000 / 1000) * griderParam6(i).griderxs - crossPoleArea / 1000 / 1000 - poleArea / 1000 / 1000
            Next
        Else
            ' Neither rule set, or no rules at all. Lists 5 and 6 give side faces only, minus
            ' poleArea and crossArea.
            For i As Integer = 0 To griderParam5.Count - 1
                Dim IdValue As Integer = griderParam5(i).id
                If Not girderAmaps.Contains(IdValue) Then
                    girderAmaps.Add(IdValue, IdValue.ToString())
                End If
                Dim totalArea As Double = 0
                Dim crossPoleArea As Double = 0
                Dim bigger As Double = 0
                Dim relater As Double = 0
                Dim ruleRelater As Double = 0
                Dim BtPoleArea As Double = 0
                Dim girderArea As Double = 0
                Dim poleArea As Double = 0
                Dim poleLen As Double = 0
                poleLen = griderParam5(i).poleLen
                poleArea = griderParam5(i).poleArea
                crossPoleArea = griderParam5(i).crossArea '穿梁楞木
                bigger = griderParam5(i).bigger
                relater = griderParam5(i).relater
                calcResult.formula +=
                 "  " & griderParam5(i).name & "L=" & CTDbl(CInt(griderParam5(i).len) / 1000) & "B1=" & CTDbl(CInt(bigger) / 1000) & "B2=" & CTDbl(CInt(relater) / 1000) & "H=" & CTDbl(CInt(griderParam5(i).height) / 1000) & "y=" & CTDbl((griderParam5(i).boardPly) / 1000) & "x=" & CTDbl((griderParam5(i).griderxs)) & "+" & CTDbl(poleArea / 1000 / 1000)
                calcResult.formula = ClearQXXS(calcResult.formula)
                calcResult.formula &= "-" & CTDbl(crossPoleArea / 1000 / 1000)
                ' The result is (L−B1−B2)×(H−y)/1e6×x minus the cross and pole areas divided by
                ' 1e6.
                calcResult.result +=
                        ((CInt(griderParam5(i).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam5(i).height) - griderParam5(i).boardPly) / 1000 / 1000) * griderParam5(i).griderxs - crossPoleArea / 1000 / 1000 - poleArea / 1000 / 1000
            Next

            ' Two-sided side faces without the bottom term, with the same text layout as the list
            ' 2 no-bottom loop.
            For i As Integer = 0 To griderParam6.Count - 1
                Dim IdValue As Integer = griderParam6(i).id
                If Not girderAmaps.Contains(IdValue) Then
                    girderAmaps.Add(IdValue, IdValue.ToString())
                End If
                Dim totalArea As Double = 0
                Dim crossPoleArea As Double = 0
                Dim bigger As Double = 0
                Dim relater As Double = 0
                Dim ruleRelater As Double = 0
                Dim BtPoleArea As Double = 0
                Dim girderArea As Double = 0
                Dim poleArea As Double = 0
                Dim poleLen As Double = 0
                poleLen = griderParam6(i).poleLen
                poleArea = griderParam6(i).poleArea
                crossPoleArea = griderParam6(i).crossArea '穿梁楞木
                bigger = griderParam6(i).bigger
                relater = griderParam6(i).relater
                calcResult.formula +=
                 "  " & griderParam6(i).name & "L=" & CTDbl(CInt(griderParam6(i).len) / 1000) & "B1=" & CTDbl(CInt(bigger) / 1000) & "B2=" & CTDbl(CInt(relater) / 1000) & "H=" & CTDbl(CInt(griderParam6(i).height) / 1000) & "y=" & CTDbl((griderParam6(i).boardPly) / 1000) & "x=" & CTDbl(griderParam6(i).griderxs)
                ' As with list 2 in the first branch, the pole term is added after ClearQXXS
                ' rather than before it.
                calcResult.formula = ClearQXXS(calcResult.formula) & "+" & CTDbl(poleArea / 1000 / 1000)
                calcResult.formula &= "-" & CTDbl(crossPoleArea / 1000 / 1000)
                ' The doubled side product times x, minus the cross and pole terms. With L=6000,
                ' B1=300, B2=200, H=600, y=120 and x=1 this gives 5.28.
                calcResult.result +=
                ((CInt(griderParam6(i).len) - CInt(bigger) - CInt(relater)) * (CInt(griderParam6(i).height) - griderParam6(i).boardPly) * 2 / 1000 / 1000) * griderParam6(i).griderxs - crossPoleArea / 1000 / 1000 - poleArea / 1000 / 1000
            Next

        End If

        ' Drops the formula's first character. Each girder segment starts with two spaces, so if
        ' the text begins with a segment, this trims one of them.
        If Not calcResult.formula Is Nothing AndAlso calcResult.formula <> "" Then
            calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
        End If
        '增加扣减内容
        GetDedectionsCheckContent(curEle, girderAmaps, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Calculate the lower ceiling of the top board 
    ''' </summary>
    ''' <param name="subArea">depth - grider hight</param>
    ''' <param name="poleArea">the area of pole</param>
    Private Sub CalcTpDdArea(tpXS As Double, arrRule As ArrayList, subArea As Double, holeArea As Double,
                             holeFormula As String, poleArea As Double, poleFormula As String, colPole3DCheckId As Collection, ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Set by the rule "扣除吊杆". It controls both the subArea deduction and the holeArea
        ' deduction below.
        Dim isPolyArea As Boolean = False
        ' Set by "扣除穿线孔洞". When true, poleArea and poleFormula are deducted, and the ids in
        ' colPole3DCheckId are collected.
        Dim isDeductWireHole As Boolean = False
        ' Ids passed to GetDedectionsCheckContent. It stays empty unless "扣除穿线孔洞" is in arrRule.
        Dim dedectionIds As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '是否扣除吊杆
            If arrRule.Contains("扣除吊杆") Then
                isPolyArea = True
            End If
            If arrRule.Contains("扣除穿线孔洞") Then
                isDeductWireHole = True
                ' Each item is read as an Integer and stored under its string key, so a repeated
                ' id in colPole3DCheckId is kept once.
                For Each item As Integer In colPole3DCheckId
                    If Not dedectionIds.Contains(item) Then
                        dedectionIds.Add(item, item.ToString())
                    End If
                Next
            End If
            '扣除梁孔洞
            If arrRule.Contains("扣除梁孔洞") Then
            End If
        End If

        '表面积
        Dim subsubArea As Double = 0
        ' Without "扣除吊杆", subsubArea stays 0, so both the GetTPFormula input and the later
        ' subtraction use zero.
        If isPolyArea Then
            subsubArea = subArea
        End If
        Dim subAreaCal As Double = 0
        Dim subFormula As String = ""
        ' subAreaCal and subFormula start as 0 and empty. Any area or text used below comes from
        ' this call.
        GetTPFormula(tpXS, True, subsubArea, subAreaCal, subFormula)
        ' The order is subtract, then scale. For example, with 20,000,000 from GetTPFormula,
        ' subArea 500,000 and tpXS 1.1, the value becomes 21,450,000.
        subAreaCal -= subsubArea
        subAreaCal *= tpXS
        '孔洞面积
        Dim polyArea As Double = 0
        Dim polyFormula As String = String.Empty
        ' Only the wire-hole rule brings in poleArea. It is subtracted after the tpXS scaling, so
        ' it is not multiplied by tpXS.
        If isDeductWireHole Then
            polyArea = poleArea
            polyFormula = poleFormula
        End If

        ' Plain assignment: any formula or result already in calcResult is replaced, unlike in
        ' CalcTpGirderArea.
        calcResult.formula = "天棚净面积" & subFormula & polyFormula
        ' Continuing the example, a poleArea of 150,000 gives (21,450,000 − 150,000)/1e6 = 21.3.
        calcResult.result = (subAreaCal - polyArea) / 1000 / 1000
        '扣钢龙骨
        If isPolyArea Then
            Dim holeFormulaCal As String = String.Empty
            Dim holeAreaCal As Double = 0
            Dim holeFormulaText As String = String.Empty
            ' holeArea is taken as it is and is not scaled by tpXS. With holeArea 300,000 the
            ' example result drops from 21.3 to 21.0.
            holeAreaCal = holeArea
            holeFormulaText = holeFormula
            calcResult.formula &= holeFormulaText
            calcResult.result -= (holeAreaCal) / 1000 / 1000
            GetDedectionsCheckContent(curEle, dedectionIds, MemoryProperDataClass.CurType, countItem, calcResult)
        End If
        ' Passes on the wire-hole ids, which are empty unless "扣除穿线孔洞" is set, together with the
        ' finished result.
        GetDedectionsCheckContent(curEle, dedectionIds, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
