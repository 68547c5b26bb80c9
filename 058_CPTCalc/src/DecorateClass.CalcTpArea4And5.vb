' Computes skirting (踢脚) area for two layouts of surrounding beams and boards, writing a display
' formula and a numeric result in square metres into the ByRef CalcResult. Both methods read rule
' keys from arrRule to switch deductions on and start from the base area and formula returned
' through GetTPFormula. They then add or subtract per-beam amounts taken from precomputed
' griderParam1 lists or, in CalcTpArea4, from beam geometry found through the shared colWall,
' colGirder and colPole collections. Ids of the columns and beams taken into account are gathered
' in a local Collection and passed with the result to GetDedectionsCheckContent as the last step.
' Lengths are in millimetres, so areas are divided by 1000 twice before reaching the result.
Option Strict Off

Imports Autodesk.Revit.DB
Imports ElevationLib.MemoryProperDataClass
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports CptLib
Imports CommonLib.CommonClass
Imports Autodesk.Revit.DB.Structure
Imports ElevationLib
Imports CommonLib
Imports ElevationLib.Elevation

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Builds the skirting result for an element surrounded by beams, where griderParam5 and
    ''' griderParam6 hold precomputed beam data and subArea and poleArea are the amounts removed
    ''' when the Private12 and Private13 rules are set. The formula and result in tpResult are
    ''' assigned, not appended, before the beam terms are added, so any earlier content is replaced.
    ''' </summary>
    Private Sub CalcTpArea4(ByVal zcdheight As Double, ByVal belem As Autodesk.Revit.DB.Element,
                               ByVal griderParam5 As List(Of griderParam1),
                               ByVal griderParam6 As List(Of griderParam1), ByVal tpXS As Double, ByVal arrRule As ArrayList, ByVal subArea As Double, ByVal poleArea As Double, ByVal colPole3DCheckId As Collection, ByRef tpResult As CalcResult, ByVal countItem As String)

        Dim isMzb As Boolean = False
        Dim ispole As Boolean = False
        Dim isDb As Boolean = False

        ' Keyed by the id's text, so each element id is held once; it gathers the columns and
        ' beams handled here and is handed to GetDedectionsCheckContent at the end.
        Dim colPole2 As New Collection

        Dim isgrider As Boolean = False
        ' A Nothing or empty rule list leaves every flag False, so only the base skirting area is
        ' produced before the final deduction check.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(Private12) Then
                ispole = True
            End If
            If arrRule.Contains(Private13) Then
                isDb = True
                ''获取柱的清单项分组
                For Each tid As Integer In colPole3DCheckId
                    ' colPole3DCheckId may repeat ids, and Collection.Add throws on a duplicate
                    ' key, so the key is checked first.
                    If colPole2.Contains(tid) = False Then
                        colPole2.Add(tid, tid.ToString)
                    End If
                Next
            End If
            If arrRule.Contains(Private14) Then
                isMzb = True
            End If

            If arrRule.Contains(Private18) Then
                isgrider = True
            End If
        End If


        Dim Pole_Height As Double = 0
        ' With Private12 set, subArea is subtracted from the GetTPFormula area before the
        ' coefficient is applied.
        If ispole Then
            Pole_Height = subArea
        End If

        Dim Damianji As Double = 0
        Dim TPFormulaStr As String = ""
        ' Example: if Damianji comes back as 2,000,000 with Pole_Height 200,000 and tpXS 1.5, the
        ' next two lines give (2,000,000 - 200,000) * 1.5 = 2,700,000.
        GetTPFormula(tpXS, True, Pole_Height, Damianji, TPFormulaStr)
        Damianji = Damianji - Pole_Height
        Damianji = Damianji * tpXS

        ''柱的面积
        Dim Pole_Area As Double = 0
        If isDb Then
            Pole_Area = poleArea
        End If

        ' Pole_Area is subtracted after the tpXS scaling, so it is not multiplied by the
        ' coefficient; continuing the example, a poleArea of 300,000 gives (2,700,000 - 300,000) /
        ' 1,000,000 = 2.4.
        tpResult.formula = "踢脚面积(" & TPFormulaStr & "-" & CTDbl(Pole_Area / 1000 / 1000)
        tpResult.result = (Damianji - Pole_Area) / 1000 / 1000

        ' Becomes True when any beam in the shared colGirder has a GetGirderXS coefficient above
        ' 1; together with tpXS it decides between geometry-based and list-based beam handling
        ' below.
        Dim hasGrideType As Boolean = False
        For Each girderElem As Element In colGirder
            Dim plSpec1 As Element = GetComponentLineGraphy(m_doc, m_app, girderElem)
            Dim circleR As Double = GriderClass.GetGirderXS(plSpec1, girderElem)
            If circleR - 1 > 0 Then
                hasGrideType = True
            End If
        Next
        If isMzb Or isgrider Then
            ' When the Private14 rule is on and any beam or the skirting itself carries a
            ' coefficient above 1, beam area is measured from geometry through GetGriderElement
            ' instead of the precomputed griderParam lists.
            If isMzb AndAlso (hasGrideType Or tpXS > 1 Or tpXS > 1) Then
                '扣除梁实体
                Dim gColl As Collection = Nothing
                Dim wColl As Collection = Nothing
                Dim pColl As Collection = Nothing
                ' Only wColl is read afterwards; when it is Nothing, girderArea stays 0 and a zero
                ' term is still written into the formula.
                GetGriderElement(colWall, colGirder, colPole, belem, gColl, wColl, pColl)
                Dim girderArea As Double = 0
                If wColl IsNot Nothing Then
                    getGirderArea(wColl, girderArea, zcdheight, colPole2)
                End If
                tpResult.formula += "-梁面积(" & CTDbl(girderArea)
                ' When this branch runs, the Private18 bottom-area deduction in the Else part is
                ' not reached, even if that rule is also set.
                tpResult.result += girderArea
            Else
                If isMzb Then
                    For i = 0 To griderParam6.Count - 1
                        Dim i_p As Integer = griderParam6(i).id
                        If colPole2.Contains(i_p) = False Then
                            colPole2.Add(i_p, i_p)
                        End If

                        Dim girderArea As Double
                        Dim bigger As Double
                        Dim relater As Double
                        Dim Pole_Length As Double = griderParam6(i).poleLen

                        Dim holeArea As Double = griderParam6(i).poleArea

                        girderArea = griderParam6(i).crossArea
                        bigger = griderParam6(i).bigger
                        relater = griderParam6(i).relater

                        tpResult.formula += "-板件(" & griderParam6(i).name & ")面积(" & CTDbl(griderParam6(i).len / 1000) & "*" & CTDbl(bigger / 1000) & "*" & CTDbl(relater / 1000) & "-" & CTDbl(griderParam6(i).height / 1000) & "*" & CTDbl(griderParam6(i).boardPly / 1000) & "*" & CTDbl(griderParam6(i).griderxs)

                        ' ClearQXXS is applied to the whole formula after each beam's text is
                        ' appended and before the opening and cross terms are added.
                        tpResult.formula = ClearQXXS(tpResult.formula)
                        tpResult.formula += "-梁开洞面积(" & CTDbl(holeArea / 1000 / 1000) & "+" & CTDbl(girderArea / 1000 / 1000)

                        ' Side area per beam is (len - bigger - relater) times twice (height -
                        ' boardPly), scaled by griderxs, less the opening and cross areas; e.g.
                        ' len 5000, bigger 200, relater 300, height 600, boardPly 120, griderxs 1,
                        ' poleArea 100,000 and crossArea 50,000 give 4500 * 960 / 1,000,000 - 0.1
                        ' - 0.05 = 4.17 added to the result.
                        tpResult.result += (griderParam6(i).len - bigger - relater) * ((griderParam6(i).height - griderParam6(i).boardPly) * 2) / 1000 / 1000 * griderParam6(i).griderxs - holeArea / 1000 / 1000 - girderArea / 1000 / 1000
                    Next
                End If
                If isgrider Then
                    '如果是梁需要计算梁的宽度是否与墙或梁完全交接，如果存在则只允许找墙板或梁板
                    If hasGrideType Or tpXS > 1 Then

                        Dim gColl As Collection = Nothing
                        Dim wColl As Collection = Nothing
                        Dim pColl As Collection = Nothing
                        GetGriderElement(colWall, colGirder, colPole, belem, gColl, wColl, pColl)
                        Dim girderArea As Double = 0
                        If wColl IsNot Nothing Then
                            Dim otherArea As Double = 0
                            ' otherArea is not read after this call.
                            getGirderlowestArea(wColl, girderArea, otherArea, zcdheight, colPole2)
                        End If
                        tpResult.formula += "-梁底部面积(" & CTDbl(girderArea)
                        tpResult.result -= girderArea
                    Else

                        ' griderParam5 and griderParam6 are handled identically; the local named
                        ' girderArea holds the item's crossArea field and the local crossArea
                        ' holds its girderArea field, and only the latter enters the net bottom
                        ' area.
                        For ii = 0 To griderParam5.Count - 1
                            Dim Pole_Length As Double = griderParam5(ii).bottomArea
                            Dim ispole_1 As Boolean = griderParam5(ii).poleLen
                            Dim holeArea As Double = griderParam5(ii).BottompoleArea
                            Dim girderArea As Double = griderParam5(ii).crossArea
                            Dim crossArea As Double = griderParam5(ii).girderArea
                            Dim bigger As Double = griderParam5(ii).bigger
                            Dim relater As Double = griderParam5(ii).relater
                            Dim rulerelater As Double = griderParam5(ii).ruleRelater
                            Pole_Length = Pole_Length - holeArea - crossArea
                            ' CLng rounds to the nearest whole square millimetre with halves to
                            ' even, so an item whose net area rounds to 0 is skipped and its id is
                            ' not recorded; e.g. bottomArea 900,000, BottompoleArea 100,000 and
                            ' girderArea 50,000 leave 750,000, and with griderxs 1 the result
                            ' drops by 0.75.
                            If CLng(Pole_Length) / 1000 / 1000 <> 0 Then

                                Dim i_p As Integer = griderParam5(ii).id
                                If colPole2.Contains(i_p) = False Then
                                    colPole2.Add(i_p, i_p)
                                End If

                                tpResult.formula += "-板件(" & griderParam5(ii).name & ")面积(" & CTDbl(CLng(Pole_Length) / 1000 / 1000) & ")*" & CTDbl(griderParam5(ii).griderxs)
                                tpResult.result -= CLng(Pole_Length) / 1000 / 1000 * griderParam5(ii).griderxs
                                tpResult.formula = ClearQXXS(tpResult.formula)

                            End If
                        Next
                        For ii = 0 To griderParam6.Count - 1
                            Dim Pole_Length As Double = griderParam6(ii).bottomArea
                            Dim ispole_1 As Boolean = griderParam6(ii).poleLen
                            Dim holeArea As Double = griderParam6(ii).BottompoleArea
                            Dim girderArea As Double = griderParam6(ii).crossArea
                            Dim crossArea As Double = griderParam6(ii).girderArea
                            Dim bigger As Double = griderParam6(ii).bigger
                            Dim relater As Double = griderParam6(ii).relater
                            Dim rulerelater As Double = griderParam6(ii).ruleRelater
                            Pole_Length = Pole_Length - holeArea - crossArea
                            If CLng(Pole_Length) / 1000 / 1000 <> 0 Then
                                Dim i_p As Integer = griderParam6(ii).id
                                If colPole2.Contains(i_p) = False Then
                                    colPole2.Add(i_p, i_p)
                                End If

                                tpResult.formula += "-板件(" & griderParam6(ii).name & ")面积(" & CTDbl(CLng(Pole_Length) / 1000 / 1000) & ")*" & CTDbl(griderParam6(ii).griderxs)
                                tpResult.formula = ClearQXXS(tpResult.formula)
                                tpResult.result -= CLng(Pole_Length) / 1000 / 1000 * griderParam6(ii).griderxs
                            End If
                        Next
                    End If

                End If
            End If


        End If

        ''扣减底部梁板上的扣减 

        GetDedectionsCheckContent(curEle, colPole2, CurType, countItem, tpResult)


    End Sub

    ''' <summary>
    ''' Runs the same base skirting calculation as CalcTpArea4, but beam deductions come only from
    ''' three precomputed lists: griderParam33 and griderParam44 for bottom areas under Private18,
    ''' and griderParam6 for beam sides under either Private14 or Private18. It takes no element
    ''' argument and performs no geometry lookup, so its amounts depend entirely on how the caller
    ''' filled the lists.
    ''' </summary>
    Private Sub CalcTpArea5(ByVal zcdheight As Double,
                             ByVal griderParam33 As List(Of griderParam1),
                             ByVal griderParam44 As List(Of griderParam1),
                               ByVal griderParam6 As List(Of griderParam1), ByVal tpXS As Double, ByVal arrRule As ArrayList, ByVal subArea As Double, ByVal poleArea As Double, ByVal colPole3DCheckId As Collection, ByRef tpResult As CalcResult, ByVal countItem As String)

        Dim isMzb As Boolean = False
        Dim ispole As Boolean = False
        Dim isDb As Boolean = False

        Dim colPole2 As New Collection

        Dim isgrider As Boolean = False
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(Private12) Then
                ispole = True
            End If
            If arrRule.Contains(Private13) Then
                isDb = True
                ' Ids from colPole3DCheckId enter colPole2 only under Private13, with the same
                ' duplicate-key check as in CalcTpArea4.
                For Each tid As Integer In colPole3DCheckId
                    If colPole2.Contains(tid) = False Then
                        colPole2.Add(tid, tid.ToString)
                    End If
                Next
            End If
            If arrRule.Contains(Private14) Then
                isMzb = True
            End If

            If arrRule.Contains(Private18) Then
                isgrider = True
            End If
        End If


        Dim Pole_Height As Double = 0
        If ispole Then
            Pole_Height = subArea
        End If

        Dim Damianji As Double = 0
        Dim TPFormulaStr As String = ""
        GetTPFormula(tpXS, True, Pole_Height, Damianji, TPFormulaStr)
        Damianji = Damianji - Pole_Height
        ' As in CalcTpArea4, subArea comes off before the tpXS scaling and poleArea comes off
        ' after it.
        Damianji = Damianji * tpXS

        Dim Pole_Area As Double = 0
        If isDb Then
            Pole_Area = poleArea
        End If

        tpResult.formula = "踢脚面积(" & TPFormulaStr & "-" & CTDbl(Pole_Area / 1000 / 1000)
        tpResult.result = (Damianji - Pole_Area) / 1000 / 1000

        Dim hasGrideType As Boolean = False
        For Each belem As Element In colGirder
            Dim plSpec1 As Element = GetComponentLineGraphy(m_doc, m_app, belem)
            Dim circleR As Double = GriderClass.GetGirderXS(plSpec1, belem)
            If circleR - 1 > 0 Then
                hasGrideType = True
            End If
        Next

        ' With no bottom-board items and no beam-side items at all, the method returns here.
        If griderParam33.Count = 0 AndAlso griderParam44.Count = 0 AndAlso griderParam6.Count = 0 Then

            ' The deduction check still runs on the base result, so the early exit ends with the
            ' same final step as the full path.
            GetDedectionsCheckContent(curEle, colPole2, CurType, countItem, tpResult)


            Return

        End If


        If isMzb Or isgrider Then

            If isgrider Then
                ' Each item's id is recorded before its net area is tested, so it reaches colPole2
                ' even when nothing is deducted for it.
                For i = 0 To griderParam33.Count - 1
                    Dim i_p As Integer = griderParam33(i).id
                    If colPole2.Contains(i_p) = False Then
                        colPole2.Add(i_p, i_p)
                    End If

                    ' ClearQXXS runs on the formula before each item's text is appended, whereas
                    ' the side loop below applies it after.
                    tpResult.formula = ClearQXXS(tpResult.formula)


                    Dim girderArea As Double
                    Dim crossArea As Double
                    Dim bigger As Double
                    Dim relater As Double
                    Dim Pole_Length As Double = griderParam33(i).bottomArea
                    Dim BottompoleArea As Double = griderParam33(i).BottompoleArea

                    Dim poleHeight As Double = griderParam33(i).poleLen

                    girderArea = griderParam33(i).crossArea
                    crossArea = griderParam33(i).girderArea
                    bigger = griderParam33(i).bigger
                    relater = griderParam33(i).relater

                    Dim rulerelater As Double = griderParam33(i).ruleRelater


                    ' The local crossArea holds the item's girderArea field and the local
                    ' girderArea holds its crossArea field.
                    Pole_Length = Pole_Length - BottompoleArea - crossArea '''减去底部柱面积

                    ' Unlike CalcTpArea4, the zero test uses the unrounded value and no griderxs
                    ' is applied, while the formula shows the CLng-rounded figure; e.g. bottomArea
                    ' 900,000, BottompoleArea 100,000, a girderArea field of 50,000 and a
                    ' crossArea field of 20,000 lower the result by 0.75 + 0.02 = 0.77.
                    If Pole_Length <> 0 Then
                        tpResult.formula += "-板件(" & griderParam33(i).name & ")面积(" & CTDbl(CLng(Pole_Length) / 1000 / 1000)

                        tpResult.formula += "+" & CTDbl(girderArea / 1000 / 1000)
                        tpResult.result -= Pole_Length / 1000 / 1000 + girderArea / 1000 / 1000

                    End If

                Next

            End If

            ' Beam sides are added whenever Private14 or Private18 is set, not only under
            ' Private14 as in CalcTpArea4; each item uses the same (len - bigger - relater) * 2 *
            ' (height - boardPly) * griderxs less opening and cross areas.
            For i = 0 To griderParam6.Count - 1
                Dim i_p As Integer = griderParam6(i).id
                If colPole2.Contains(i_p) = False Then
                    colPole2.Add(i_p, i_p)
                End If

                Dim crossArea As Double
                Dim bigger As Double
                Dim relater As Double
                Dim Pole_Length As Double = griderParam6(i).poleLen
                ' Pole_Area is reused for each item's opening area; its earlier value was already
                ' written into the base result above.
                Pole_Area = griderParam6(i).poleArea
                bigger = griderParam6(i).bigger
                relater = griderParam6(i).relater

                crossArea = griderParam6(i).crossArea

                tpResult.formula += "-板件(" & griderParam6(i).name & ")面积(" & CTDbl(griderParam6(i).len / 1000) & "*" & CTDbl(bigger / 1000) & "*" & CTDbl(relater / 1000) & "-" & CTDbl(griderParam6(i).height / 1000) & "*" & CTDbl(griderParam6(i).boardPly / 1000) & "*" & CTDbl(griderParam6(i).griderxs)
                tpResult.formula = ClearQXXS(tpResult.formula) & "-梁开洞面积(" & CTDbl(Pole_Area / 1000 / 1000)

                tpResult.formula += "+" & CTDbl(crossArea / 1000 / 1000)

                tpResult.result += (griderParam6(i).len - bigger - relater) * ((griderParam6(i).height - griderParam6(i).boardPly) * 2) / 1000 / 1000 * griderParam6(i).griderxs - Pole_Area / 1000 / 1000 - crossArea / 1000 / 1000
            Next


            If isgrider Then
                For i = 0 To griderParam44.Count - 1
                    Dim i_p As Integer = griderParam44(i).id
                    If colPole2.Contains(i_p) = False Then
                        colPole2.Add(i_p, i_p)
                    End If

                    Dim girderArea As Double
                    Dim crossArea As Double
                    Dim bigger As Double
                    Dim relater As Double
                    Dim Pole_Length As Double = griderParam44(i).poleLen
                    Dim BottompoleArea As Double = griderParam44(i).BottompoleArea

                    Dim bottomarea As Double = griderParam44(i).bottomArea
                    Dim rulerelater As Double = griderParam44(i).ruleRelater

                    girderArea = griderParam44(i).crossArea
                    crossArea = griderParam44(i).girderArea
                    bigger = griderParam44(i).bigger
                    relater = griderParam44(i).relater


                    ' The net bottom area is bottomArea less BottompoleArea and the item's
                    ' girderArea field; e.g. 600,000 - 0 - 100,000 = 500,000 lowers the result by
                    ' 0.5.
                    bottomarea = bottomarea - BottompoleArea - crossArea


                    If bottomarea <> 0 Then


                        tpResult.formula += "-板件(" & griderParam44(i).name & ")面积(" & CTDbl(CLng(bottomarea) / 1000 / 1000)
                        ' Only the net bottom area is subtracted here, with neither griderxs nor
                        ' the crossArea field applied, and the unrounded value is used even though
                        ' the formula shows the CLng-rounded figure.
                        tpResult.result -= bottomarea / 1000 / 1000
                    End If
                Next


            End If

        End If

        ''扣减底部梁板上的扣减 

        GetDedectionsCheckContent(curEle, colPole2, CurType, countItem, tpResult)


    End Sub


End Class
