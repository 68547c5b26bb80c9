' Computes the finished area of the current wall element's face and writes it into calcResult as a
' formula string plus a value in square metres. CalcTjxKlArea gathers per-opening records from
' GetTJXParam, a column-side length from CalcColumeSideLen1 and the wall height from
' GetWallHeight. It then takes wall length times height, subtracts deducted opening area and
' crossing hanging-board strips, and under the MCD rule adds reveal strips around openings. All
' lengths are in millimetres, and each dimension is divided by 1000, so products come out in m².
' The rule names in arrRule decide which of these steps apply.
Imports CadLib
Imports LockClass
Imports Func
Imports CptLib
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Rule flags are read from arrRule as plain strings; a Nothing or empty arrRule gives only the
    ''' wall area less any pot deductions, with nothing deducted for openings.
    ''' </summary>
    Private Sub CalcTjxKlArea(decSolid As Autodesk.Revit.DB.Solid, face As Autodesk.Revit.DB.Face, wlist As List(Of Autodesk.Revit.DB.Wall), polygonTJXArea As Double, isRect As Boolean, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        Dim interSecArea As Integer = 0
        Dim interSumMcmLen As Double = 0
        Dim interSecAreaColl As New Collection
        Dim interSecMcmColl As New Collection
        Dim IsCalcPot As Boolean = False
        Dim IsPerHouse As Boolean = False
        Dim colMcmAreaColl As Collection = Nothing
        Dim mcmPotStrs As String = String.Empty
        Dim dblMcmMcmArea As Double = 0
        Dim qmdObj As New QM3DCheckIdClass
        ' Thickness is read from the wall's type element and feeds both the extension geometry and
        ' the column-side length.
        Dim wallThikness As Double = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "WallThickness", m_doc)
        Dim newGraphy = GetDecExtendObj(curEle, wallThikness, DedMcmPRECISION, wlist, colWallLB, colLineDecorate)
        ' Fills interSecAreaColl as flat records of 10 items each, interSecMcmColl as records of 4
        ' items, and qmdObj with the MCD and pole-side id lists used by the rules below.
        GetTJXParam(newGraphy, wlist, interSecAreaColl, qmdObj, interSecMcmColl)

        ' This length is overwritten here and then grows in the loop below by each record's second
        ' item.
        interSumMcmLen = CalcColumeSideLen1(curEle, newGraphy, wallThikness, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, qmdObj)
        Dim widthcols As Integer = 0 '进出宽度
        Dim heightcols As Integer = 0 '门洞高度
        ' Walks the flat records 10 items at a time. Length and width accumulate, but height,
        ' opening area and pot string are plain assignments, so only the last record's values
        ' survive.
        For i As Integer = 1 To interSecAreaColl.Count Step 10
            interSecArea += CInt(interSecAreaColl(i))
            interSumMcmLen += CDbl(interSecAreaColl(i + 1))
            widthcols += CInt(interSecAreaColl(i + 2))
            heightcols = interSecAreaColl(i + 3)
            ' Appends each record's eighth item into colMcmAreaColl, which the MCD step later
            ' reads in groups of 7.
            Call AddTwoCollection(Nothing, interSecAreaColl(i + 7), colMcmAreaColl)
            dblMcmMcmArea = interSecAreaColl(i + 8)
            mcmPotStrs = interSecAreaColl(i + 9)
        Next
        Dim decInter As New decInterElem
        Dim lenjk As Double = 0
        Dim isDedPot As Boolean = False
        Dim dedMcmArea As Double = 0
        Dim dedMcmPotStrs As String = String.Empty
        Dim isDedMcd As Boolean = False
        Dim mcmSubArea1 As New Collection
        ' Each branch checks for an id before adding it because Collection.Add throws when a key
        ' already exists, and RuleDedPot and RuleDedMcd add the same MCD ids.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("RuleDedPot") Then
                isDedPot = True
                dedMcmArea = dblMcmMcmArea
                dedMcmPotStrs = mcmPotStrs
                decInter.ColInterMcd = colMCD
                For Each mcdId As Integer In qmdObj.colMCD
                    If Not mcmSubArea1.Contains(CStr(mcdId)) Then
                        mcmSubArea1.Add(mcdId, mcdId.ToString)
                    End If
                Next
            End If
            ' Without RuleColumnSide, lenjk stays 0 and column sides add no length to the formula.
            If arrRule.Contains("RuleColumnSide") Then
                lenjk = interSumMcmLen
                For Each poleId As Integer In qmdObj.colPoleSide
                    If Not mcmSubArea1.Contains(CStr(poleId)) Then
                        mcmSubArea1.Add(poleId, poleId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("RuleDedMcd") Then
                isDedMcd = True
                For Each mcdId As Integer In qmdObj.colMCD
                    If Not mcmSubArea1.Contains(CStr(mcdId)) Then
                        mcmSubArea1.Add(mcdId, mcdId.ToString)
                    End If
                Next
            End If
        End If
        '处理计算式
        interSecArea = newGraphy.CalcLen
        heightcols = GetWallHeight(m_doc, curEle)
        Dim qmstrs As String = String.Empty
        Dim resultarea As Double = 0.0
        qmstrs = "墙面:(" & CTDbl(interSecArea / 1000) & "+" & CTDbl(lenjk / 1000) & ")*" & CTDbl(heightcols / 1000) & dedMcmPotStrs
        ' Example: length 3600, lenjk 400 and height 2800 give 4000*2800/1e6 = 11.2 m²; a
        ' dedMcmArea of 1,500,000 mm² then leaves 9.7 m².
        resultarea = (interSecArea + lenjk) * heightcols / 1000 / 1000 - dedMcmArea / 1000 / 1000
        '计算挂板
        If isDedPot = True Then
            Dim potstrs As String = String.Empty
            Dim potstrsZS As String = String.Empty
            ' Item 5 of each record holds the hanging-board entries, read 6 items at a time.
            For i As Integer = 1 To interSecAreaColl.Count Step 10
                Dim colPots As Collection = interSecAreaColl(i + 4)
                If colPots.Count >= 1 Then
                    '统计是水平
                    Dim colpurx As Double() = Nothing
                    Dim colDrx As Double() = Nothing
                    Dim colDpurx As Double() = Nothing
                    Dim colDdrx As Double() = Nothing
                    For j As Integer = 1 To colPots.Count Step 6
                        Dim InterStartY As Integer = 0
                        ' IsCross tests the board's range from items 1–2 against the band from
                        ' item 7 up to item 7 plus item 4 (the record height), and returns the
                        ' crossing height in InterStartY.
                        If IsCross(interSecAreaColl(i + 6) + interSecAreaColl(i + 3), interSecAreaColl(i + 6), colPots(j), colPots(j + 1), InterStartY) Then
                            ' Upper and plain horizontal boards share one pair of arrays, lower
                            ' boards use another. Each array grows by one slot per crossing board.
                            If colPots(j + 4) = "上水平" OrElse colPots(j + 4) = "水平" Then
                                If colpurx Is Nothing Then
                                    ReDim colpurx(0)
                                    ReDim colDrx(0)
                                Else
                                    ReDim Preserve colpurx(colpurx.Length)
                                    ReDim Preserve colDrx(colDrx.Length)
                                End If
                                colpurx(colpurx.Length - 1) = CInt(colPots(j + 2))
                                colDrx(colDrx.Length - 1) = InterStartY

                            ElseIf colPots(j + 4) = "下水平" Then
                                If colDpurx Is Nothing Then
                                    ReDim colDpurx(0)
                                    ReDim colDdrx(0)
                                Else
                                    ReDim Preserve colDpurx(colDpurx.Length)
                                    ReDim Preserve colDdrx(colDdrx.Length)
                                End If
                                colDpurx(colDpurx.Length - 1) = CInt(colPots(j + 2))
                                colDdrx(colDdrx.Length - 1) = InterStartY
                            End If
                            '计算扣减面积
                            resultarea -= (InterStartY / 1000) * CDbl(colPots(j + 2) / 1000)

                        End If

                    Next
                    ' ReturnFormula is called even when no board matched, in which case the arrays
                    ' are still Nothing.
                    potstrs &= ReturnFormula(colpurx, colDrx)
                    potstrsZS &= ReturnFormula(colDpurx, colDdrx)
                End If


            Next
            ' The last character of the joined text is dropped before the closing ")m2" is added.
            If potstrs.Length > 0 Then
                potstrs = "挂板上:" & potstrs.Substring(0, potstrs.Length - 1) & ")m2"
            End If
            If potstrsZS.Length > 0 Then
                potstrsZS = "挂板下:" & potstrsZS.Substring(0, potstrsZS.Length - 1) & ")m2"
            End If
            qmstrs += potstrs + potstrsZS
        End If
        '计算MCD
        If isDedMcd = True Then
            Dim qtmcdString = String.Empty
            Dim qcmcdString = String.Empty
            Dim mcdString = String.Empty
            Dim qmArea2 = 0.0
            qtmcdString = String.Empty
            qcmcdString = String.Empty
            mcdString = String.Empty
            qmArea2 = 0.0
            Dim Poss As Double = 0
            If Not colMcmAreaColl Is Nothing Then
                ' Each 7-item group gives a reveal depth of half the difference of items 1 and 3,
                ' floored at 0.
                For i3 As Integer = 1 To colMcmAreaColl.Count Step 7
                    Poss = (colMcmAreaColl(i3) - colMcmAreaColl(i3 + 2)) / 2
                    If Poss < 0 Then
                        Poss = 0
                    End If
                    qtmcdString += "窗:" & CTDbl(CInt(colMcmAreaColl(i3 + 5)) / 1000) & "*" & CTDbl(CInt(colMcmAreaColl(i3 + 4)) / 1000) & "+" & CTDbl(CInt(Poss) / 1000) & ")m2"
                    ' The depth multiplies two heights plus one width. Example: items 240 and 80
                    ' give depth 80; height 1500 and width 1200 give 0.08*(3.0+1.2) = 0.336 m².
                    qmArea2 += CInt(Poss) / 1000 * (CInt(colMcmAreaColl(i3 + 5)) / 1000 * 2 + CInt(colMcmAreaColl(i3 + 4)) / 1000)
                Next

            End If

            If Not qmstrs Is Nothing Then
                If qcmcdString.Length > 0 Then
                    qcmcdString = "[" & qcmcdString.Substring(0, qcmcdString.Length - 1) & ")m2"
                End If
                If qtmcdString.Length > 0 Then
                    qtmcdString = "[" & qtmcdString.Substring(0, qtmcdString.Length - 1) & ")m2"
                End If
            End If

            ' The reveal area is added on top of the net wall area.
            mcdString = qcmcdString + qtmcdString
            calcResult.formula = qmstrs + mcdString
            calcResult.result = resultarea + qmArea2
            If Not interSecMcmColl Is Nothing Then
                ' Each 4-item record adds half the difference of its first two items times its
                ' third item, floored at 0 like the reveals.
                For i2 As Integer = 1 To interSecMcmColl.Count Step 4
                    Poss = (interSecMcmColl(i2) - interSecMcmColl(i2 + 1)) / 2
                    If Poss < 0 Then
                        Poss = 0
                    End If
                    Dim wch As Integer = interSecMcmColl(i2 + 3)

                    calcResult.formula += "+:" + Me.CTDbl(interSecMcmColl(i2 + 2) / 1000) + ")m2" + "*(" + CTDbl(CInt(Poss) / 1000) & ")m2"
                    calcResult.result += ((interSecMcmColl(i2 + 2) / 1000) * (Poss) / 1000)
                Next
            End If
            ' For non-rectangular faces, the polygon area replaces everything computed above.
            ' GetWQMSubArea still runs, filling a fresh id collection that replaces the rule ids.
            If Not isRect Then
                mcmSubArea1 = New Collection
                Dim subAreaInfo As decSubAreaInfo
                Dim subArea1 As Double = 0
                Dim subArea2 As Double = 0
                subAreaInfo = Me.GetWQMSubArea(Me.curEle, decSolid, face, CurGraphy, IsPerHouse, IsCalcPot, decInter, mcmSubArea1, countItem, subArea1, subArea2)
                calcResult.formula = "墙面面积:" & CTDbl(polygonTJXArea) & "-Mcm面积:" & subAreaInfo.InterMcdArea
                calcResult.result = polygonTJXArea - subAreaInfo.InterMcdArea
                calcResult.formula = "墙面面积:" & CTDbl(polygonTJXArea)
                calcResult.result = polygonTJXArea
            End If
            ' Runs only on the MCD path, after formula and result are final, using whichever id
            ' collection is current.
            GetDedectionsCheckContent(curEle, mcmSubArea1, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

        Else

            ' Without RuleDedMcd, the result is the wall area less deducted openings and
            ' hanging-board strips.
            calcResult.formula = qmstrs
            calcResult.result = resultarea


        End If
    End Sub

End Class
