' Computes an area for one decorated face and adds it, with a readable formula made of bracketed
' tokens and values, to the ByRef calcResult. The arrRule tokens decide which neighbouring
' elements (columns, two kinds of wall, floors, openings, girders) are handed to interElem and
' which deductions or additions apply. Per-wall girder data from Getgirder feeds a girder strip
' sum, and then one of two paths runs: length times height from the wall list, or lengths and
' areas intersected against baowenGraphy. Opening reveals may be added afterwards, a
' non-rectangular face replaces everything with a sub-area result, and the ids gathered in
' checkIds are always passed to GetDedectionsCheckContent.
Imports CPTCalc
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI

Namespace Global.WeltaTec
    Partial Public Class BaoWenClass
        Inherits BaoWenDecorateBase

        ''' <summary>
        ''' Passed unchanged to GetDecorateAverGirderBoardPly in both branches of
        ''' CalcQWallBaoWenArea2.
        ''' </summary>
        Dim lineDecoUpheight As Double
        Dim lineDecoDownheight As Double
        ''' <summary>
        ''' These element collections are only read here; each one reaches interElem or a helper
        ''' call only when the rule token that enables it is present in arrRule.
        ''' </summary>
        Private colTwall As Collection
        Private colQwall As Collection
        Private colWallLB As Collection
        Private colWall As Collection
        Private colFloor As Collection
        Private colPole As Collection
        Private colMCD As Collection
        Private colGirder As Collection
        Private colLineBaowen As Collection
        Dim colRoom As Collection

        ''' <summary>
        ''' Passed to CalcColumeSideLen1 when the column side rule is active.
        ''' </summary>
        Dim BaoWenPly As Double
        '以面为基准做的墙面，楼地面保温计算
        Private Sub CalcQWallBaoWenArea2(ByVal decSolid As Solid,
                                         ByVal decFace As Face,
                                         ByVal baowenGraphy As CadLib.GraphicsBlock,
                                         ByVal wallList As List(Of Wall),
                                         ByVal len() As Double,
                                         ByVal wallHeight() As Double,
                                         ByVal polygonZQBWArea As Double,
                                         ByVal baowenLen As Double,
                                         ByVal baowenHeight As Double,
                                         ByVal colWallParam As Collection,
                                         ByVal isRect As Boolean,
                                         ByVal arrRule As ArrayList,
                                         ByVal polePartLen() As Double,
                                         ByVal tWallLen() As Double,
                                         ByVal doorArea() As Double,
                                         ByVal bayWindowArea As Double,
                                         ByVal qWallLen() As Double,
                                         ByVal doorParam As Collection,
                                         ByVal windowsParam As Collection,
                                         ByVal mlcParam As Collection,
                                         ByVal doorWindowAreaFormula As String,
                                         ByVal bayWindowFormula As String, checkIdClass As QM3DCheckIdClass, DedMcmPRECISION As Double, ByRef calcResult As ValbetorLib.CalcResult, countItem As String)
            ' Every switch starts False and is only turned on by a matching token in arrRule, so a
            ' Nothing or empty arrRule gives a plain length times height result with no deductions
            ' and no door or window text.
            Dim bGetLintWidth As Boolean = False
            Dim doorWindowFormula2 As String = String.Empty
            Dim bayWindowFormula2 As String = String.Empty
            Dim bDecDeductForMcd As Boolean = False
            ' Only the collections whose rule is active are assigned, so helpers such as
            ' CalcPoleLen and GetWQMSubArea see the other members of interElem unset.
            Dim interElem As New decInterElem
            Dim colInterBoard As Collection = Nothing
            Dim colInterGirder As Collection = Nothing
            Dim bDeductPoleSide As Boolean = False
            Dim bDeductTWall As Boolean = False
            Dim bDeductQWall As Boolean = False
            ' Ids are keyed by their string form, and every Add below is guarded by Contains
            ' because Collection.Add throws when the key already exists.
            Dim checkIds As New Collection
            Dim bCalcQMDFTY As Boolean = False
            Dim bDeductPole As Boolean = False
            Dim bDeductGirder As Boolean = False  '' 扣除梁保温
            If IsNothing(arrRule) = False AndAlso arrRule.Count > 0 Then
                If arrRule.Contains(FaceDecRuleEnum.扣柱所占面积.ToString) Then
                    interElem.ColInterPole = colPole
                    bDeductPole = True
                End If
                If arrRule.Contains("[s4660]") Then
                    bDeductTWall = True
                    interElem.ColInterTWall = colTwall
                End If
                If arrRule.Contains("[s4710]") Then
                    bDeductQWall = True
                    interElem.ColInterQWall = colQwall
                End If
                If arrRule.Contains("[s4670]") OrElse arrRule.Contains("[s4678]") Then
                    colInterBoard = colFloor
                    interElem.ColInterBoard = colFloor
                End If
                ' The door and window formulas are copied only here, and the no-wall branch clears
                ' them again, so they are appended to the result text only on the wall-list path.
                If arrRule.Contains(FaceDecRuleEnum.扣墙.ToString) Then
                    doorWindowFormula2 = doorWindowAreaFormula
                    bayWindowFormula2 = bayWindowFormula
                    bDecDeductForMcd = True
                    interElem.ColInterMcd = colMCD
                End If
                If arrRule.Contains(FaceDecRuleEnum.扣框架梁所占面积.ToString) Then
                    colInterGirder = colGirder
                    interElem.ColInterGirder = colGirder
                    bDeductGirder = True
                End If
                If arrRule.Contains("[s5272]") Then
                    bDeductPoleSide = True
                End If
                ' Turns on the reveal section near the end and registers every opening id so those
                ' openings appear in the check output.
                If arrRule.Contains("[s5282]") OrElse arrRule.Contains("[s5296]") Then
                    bGetLintWidth = True
                    For Each mcdId As Integer In checkIdClass.colMCD
                        If Not checkIds.Contains(CStr(mcdId)) Then
                            checkIds.Add(mcdId, mcdId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains("[s4722]") OrElse arrRule.Contains("[s4740]") Then
                    bCalcQMDFTY = True
                End If
            End If
            ' Jagged arrays with one row per wall; VB sizes them with wallList.Count + 1 slots. A
            ' row stays Nothing for a wall that is skipped or has no graphics block, and the loop
            ' below tests for that.
            Dim girderZMax(wallList.Count)() As Integer
            Dim girderZMin(wallList.Count)() As Integer
            Dim girderLens(wallList.Count)() As Double
            Dim girderHeights(wallList.Count)() As Integer
            Dim girderPoleLens(wallList.Count)() As Double
            Dim girderTWallLens(wallList.Count)() As Double
            Dim girderBoardHeights(wallList.Count)() As Double
            Dim girderOtherLens(wallList.Count)() As Double
            Dim girderDeductAreas(wallList.Count)() As Double
            Dim girderIds As Collection = Nothing

            If IsNothing(wallList) = False AndAlso wallList.Count > 0 Then
                For i As Integer = 0 To wallList.Count - 1
                    Dim curWall As Wall = wallList(i)
                    If IsNothing(curWall) = False Then
                        Dim wallGraphy As CadLib.GraphicsBlock = Nothing
                        If IsNothing(colWallParam) = False AndAlso colWallParam.Count > 0 Then
                            ' When colWallParam has entries, walls missing from it are skipped;
                            ' when it is Nothing or empty, wallGraphy stays Nothing and Getgirder
                            ' is never called.
                            If Not colWallParam.Contains(CStr(curWall.Id.IntegerValue)) Then
                                Continue For
                            End If
                            Dim wallParams As Collection = CType(colWallParam(CStr(curWall.Id.IntegerValue)), Collection)
                            If IsNothing(wallParams) = False AndAlso wallParams.Count > 0 Then
                                ' The wall's graphics block is the second item of its parameter
                                ' collection (Collection indexes start at 1).
                                wallGraphy = CType(wallParams(2), CadLib.GraphicsBlock)
                            End If
                        End If
                        If IsNothing(wallGraphy) = False Then
                            ' Getgirder gets this wall's row slot in each array; the loop below
                            ' reads row j as parallel per-girder arrays and indexes all of them
                            ' with the length of girderLens(j).
                            Getgirder(colGirder, interElem.ColInterPole, colTwall, wallGraphy, curEle, girderZMax(i), girderZMin(i), girderLens(i), girderHeights(i), girderPoleLens(i), girderTWallLens(i), girderBoardHeights(i), girderOtherLens(i), girderDeductAreas(i), girderIds, checkIds, countItem)
                        End If
                    End If
                Next

            End If
            Dim InterTotalLen As Double = 0.0
            For j As Integer = 0 To wallList.Count - 1
                If bCalcQMDFTY AndAlso IsNothing(girderLens) = False AndAlso girderLens.Length > 0 AndAlso IsNothing(girderLens(j)) = False Then
                    For k As Integer = 0 To girderLens(j).Length - 1
                        Dim girderSpan As Integer = girderZMax(j)(k) - girderZMin(j)(k)
                        Dim poleLen As Double = 0
                        If bDeductPole Then
                            poleLen = girderPoleLens(j)(k)
                        End If
                        Dim tWallPartLen As Double = 0
                        If bDeductTWall Then
                            tWallPartLen = girderTWallLens(j)(k)
                        End If
                        Dim girderBoardHeight As Double = 0
                        Dim girderDeductArea As Double = 0
                        If bDeductGirder Then
                            girderBoardHeight = girderBoardHeights(j)(k)
                            girderDeductArea = girderDeductAreas(j)(k)
                        End If
                        ' Each strip is girder length times the girder height less the enabled
                        ' column, wall and board parts, less its deduct area. Example: length
                        ' 3000, height 600, column 100, wall 0, board 120, deduct 50000 gives 3000
                        ' × 380 − 50000 = 1090000, which is 1.09 after the two divisions by 1000.
                        InterTotalLen += girderLens(j)(k) * (girderHeights(j)(k) - poleLen - tWallPartLen - girderBoardHeight) - girderDeductArea
                    Next
                End If
            Next

            If IsNothing(wallList) = False AndAlso wallList.Count > 0 Then
                Dim poleSideLen As Double = 0
                Dim tWallTotalLen As Double = 0
                Dim qWallTotalLen As Double = 0
                Dim doorTotalArea As Double = 0
                ' Adds the caller's per-wall values for each active rule; the polePartLen,
                ' tWallLen, qWallLen and doorArea arrays are indexed by wall position, so they
                ' need at least wallList.Count entries.
                For n As Integer = 0 To wallList.Count - 1
                    If bDeductPoleSide Then
                        poleSideLen += polePartLen(n)
                        For Each poleId As Integer In checkIdClass.colPoleSide
                            If Not checkIds.Contains(CStr(poleId)) Then
                                checkIds.Add(poleId, poleId.ToString)
                            End If
                        Next
                    End If
                    If bDeductTWall Then
                        tWallTotalLen += tWallLen(n)
                        For Each tWallId As Integer In checkIdClass.colWall
                            If Not checkIds.Contains(CStr(tWallId)) Then
                                checkIds.Add(tWallId, tWallId.ToString)
                            End If
                        Next
                    End If
                    If bDeductQWall Then
                        qWallTotalLen += qWallLen(n)
                        For Each qWallId As Integer In checkIdClass.colWall
                            If Not checkIds.Contains(CStr(qWallId)) Then
                                checkIds.Add(qWallId, qWallId.ToString)
                            End If
                        Next
                    End If
                    If bDecDeductForMcd Then
                        doorTotalArea += doorArea(n)
                        For Each doorId As Integer In checkIdClass.colMCD
                            If Not checkIds.Contains(CStr(doorId)) Then
                                checkIds.Add(doorId, doorId.ToString)
                            End If
                        Next
                    End If
                Next
                ' The bay window area is added once for the face, not once per wall.
                If bDecDeductForMcd Then
                    doorTotalArea += bayWindowArea
                End If
                If bDeductPoleSide Then
                    ' The length returned by CalcColumeSideLen1 replaces the per-wall sum
                    ' accumulated in the loop above.
                    poleSideLen = CalcColumeSideLen1(curEle, baowenGraphy, BaoWenPly, DedMcmPRECISION, colPole, colRoom, colWallLB, colLineBaowen, checkIdClass)
                    For Each sideId As Integer In checkIdClass.colPoleSide
                        If Not checkIds.Contains(CStr(sideId)) Then
                            checkIds.Add(sideId, sideId.ToString)
                        End If
                    Next
                End If
                Dim girderBoardFormula As String = ""
                Dim girderBoardPly As Double = GetDecorateAverGirderBoardPly(wallList(0), baowenGraphy, colInterGirder, colInterBoard, colPole, colWall, lineDecoUpheight, lineDecoDownheight, girderBoardFormula, checkIds, Nothing)
                ' Lengths and heights are written divided by 1000 once, while the girder strip
                ' total is an area and is divided by 1000 twice.
                calcResult.formula &= "[s4750]" & CTDbl(baowenLen / 1000) & "[s5312]" & CTDbl(poleSideLen / 1000) &
                    "[s4776]" & CTDbl(tWallTotalLen / 1000) & "[s4792]" & CTDbl(qWallTotalLen / 1000) &
                    "[s4810]" & CTDbl(baowenHeight / 1000) & girderBoardFormula &
                    "[s4830]" & CTDbl(InterTotalLen / 1000 / 1000) & "[s4908]"
                ' CLng rounds both factors to whole numbers before multiplying. Example: length
                ' 6000 + column 400 − walls 200 − 0 = 6200, height 2800 − ply 100 = 2700, 6200 ×
                ' 2700 / 1000000 = 16.74, minus door area 3000000 / 1000000 = 3, plus the girder
                ' strips 1.09, adds 14.83.
                calcResult.result += CLng(baowenLen + poleSideLen - tWallTotalLen - qWallTotalLen) * CLng(baowenHeight - girderBoardPly) / 1000 / 1000 - doorTotalArea / 1000 / 1000 + InterTotalLen / 1000 / 1000
            Else
                ' With no walls, lengths and areas come from intersecting baowenGraphy with the
                ' enabled column and wall collections.
                Dim overObjs As New List(Of ValbetorLib.OverObjClass)
                Dim interGraphys() As CadLib.GraphicsBlock = Nothing
                Dim interPoleArea As Double = 0
                Dim interTWallArea As Double = 0
                Dim interQWallArea As Double = 0
                Dim interIds As New List(Of Integer)
                ' interGraphys, interIds and overObjs are passed to all three length calls, and
                ' interIds then goes to GetDecorateAverGirderBoardPly along with the columns
                ' chosen by the rules.
                Dim interPoleLen As Double = CalcPoleLen(interElem.ColInterPole, curEle, baowenGraphy, interGraphys, interIds, overObjs, interPoleArea, checkIds)
                Dim interTWallLen As Double = CalcWallLen(interElem.ColInterTWall, curEle, baowenGraphy, interGraphys, interIds, overObjs, interTWallArea, checkIds)
                Dim interQWallLen As Double = CalcWallLen(interElem.ColInterQWall, curEle, baowenGraphy, interGraphys, interIds, overObjs, interQWallArea, checkIds)
                Dim plyFormula As String = ""
                Dim avgPly As Double = GetDecorateAverGirderBoardPly(curEle, baowenGraphy, colInterGirder, colInterBoard, interElem.ColInterPole, colWall, lineDecoUpheight, lineDecoDownheight, plyFormula, checkIds, interIds)
                calcResult.formula &= "[s4750]" & CTDbl(baowenLen / 1000) & "[s4762]" & CTDbl(interPoleLen / 1000) &
                    "[s4776]" & CTDbl(interTWallLen / 1000) & "[s4792]" & CTDbl(interQWallLen / 1000) &
                    "[s4914]" & CTDbl(baowenHeight / 1000) & plyFormula &
                    "[s5252]" & CTDbl(interTWallArea / 1000 / 1000) & "[s4888]" & CTDbl(interQWallArea / 1000 / 1000)
                ' Example: length 5000 − column 300 − walls 200 − 0 = 4500, height 3000 − ply 150
                ' = 2850, 4500 × 2850 / 1000000 = 12.825, minus intersection areas of 500000 and
                ' 250000 gives 12.075.
                calcResult.result += (baowenLen - interPoleLen - interTWallLen - interQWallLen) * (baowenHeight - avgPly) / 1000 / 1000 - interPoleArea / 1000 / 1000 - interTWallArea / 1000 / 1000 - interQWallArea / 1000 / 1000
                ' Clearing these stops the door and window text from being appended for the
                ' no-wall path.
                doorWindowFormula2 = String.Empty
                bayWindowFormula2 = String.Empty
            End If
            If IsNothing(doorWindowFormula2) = False AndAlso doorWindowFormula2.Length > 0 Then
                calcResult.formula &= doorWindowFormula2 & "[s4908]"
            End If
            If IsNothing(bayWindowFormula2) = False AndAlso bayWindowFormula2.Length > 0 Then
                calcResult.formula &= bayWindowFormula2 & "[s4908]"
            End If
            ' Trims only the last character of the closing token.
            If calcResult.formula.Length > 0 AndAlso calcResult.formula.EndsWith("[s4908]") Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
            ' Adds reveal strips for openings: half the difference between two opening dimensions,
            ' times a length.
            If bGetLintWidth Then
                Dim revealWidth As Double = 0
                Dim doorReveals As New Collection
                Dim windowReveals As New Collection
                If IsNothing(doorParam) = False AndAlso doorParam.Count > 0 Then
                    ' doorParam is read in groups of four. Each reveal record keeps the group's
                    ' first three items plus a width of (item 1 − item 3) / 2. Example: 240 and
                    ' 200 give 20. The fourth item is not copied.
                    For p As Integer = 1 To doorParam.Count Step 4
                        revealWidth = CDbl((doorParam(p) - doorParam(p + 2)) / 2)
                        doorReveals.Add(doorParam(p))
                        doorReveals.Add(doorParam(p + 1))
                        doorReveals.Add(doorParam(p + 2))
                        doorReveals.Add(revealWidth)
                    Next
                End If
                If IsNothing(windowsParam) = False AndAlso windowsParam.Count > 0 Then
                    ' windowsParam is read in groups of five. The width comes from items 1 and 3,
                    ' item 4 becomes the record's fifth entry, and item 5 is dropped.
                    For p As Integer = 1 To windowsParam.Count Step 5
                        revealWidth = CDbl((windowsParam(p) - windowsParam(p + 2)) / 2)
                        windowReveals.Add(windowsParam(p))
                        windowReveals.Add(windowsParam(p + 1))
                        windowReveals.Add(windowsParam(p + 2))
                        windowReveals.Add(revealWidth)
                        windowReveals.Add(windowsParam(p + 3))
                    Next
                End If
                Dim doorFormula As String = ReturnDoorFormula(doorReveals)
                Dim windowFormula As String = ReturnWindowFormula(windowReveals)
                If IsNothing(doorReveals) = False Then
                    For p As Integer = 1 To doorReveals.Count Step 4
                        ' Adds width times the second record item, each rounded by CInt and
                        ' divided by 1000. Example: width 20 and 2100 add 0.02 × 2.1 = 0.042.
                        calcResult.result += CInt(doorReveals(p + 3)) / 1000 * CInt(doorReveals(p + 1)) / 1000
                    Next
                    If doorFormula.Length > 0 Then
                        ' Text longer than 15 characters is wrapped between tokens. Both forms
                        ' drop its last character.
                        If doorFormula.Length > 15 Then
                            calcResult.formula &= "[s5326]" & doorFormula.Substring(0, doorFormula.Length - 1) & "[s5344]"
                        Else
                            calcResult.formula &= "[s5350]" & doorFormula.Substring(0, doorFormula.Length - 1)
                        End If
                    End If
                End If
                If IsNothing(windowReveals) = False Then
                    For p As Integer = 1 To windowReveals.Count Step 5
                        calcResult.result += CInt(windowReveals(p + 3)) / 1000 * (CInt(windowReveals(p + 1)) / 1000)
                    Next
                    If windowFormula.Length > 0 Then
                        If windowFormula.Length > 15 Then
                            calcResult.formula &= "[s5366]" & windowFormula.Substring(0, windowFormula.Length - 1) & "[s5344]"
                        Else
                            calcResult.formula &= "[s5384]" & windowFormula.Substring(0, windowFormula.Length - 1)
                        End If
                    End If
                End If
                If IsNothing(mlcParam) = False Then
                    ' mlcParam is read in groups of four. The width is (item 1 − item 2) / 2,
                    ' clamped at 0 so a negative difference adds nothing, and the area added is
                    ' item 3 times that width. Example: item 3 1500 and width 30 add 0.045.
                    For p As Integer = 1 To mlcParam.Count Step 4
                        revealWidth = CDbl((mlcParam(p) - mlcParam(p + 1)) / 2)
                        If revealWidth < 0 Then
                            revealWidth = 0
                        End If
                        Dim mlcCount As Integer = CInt(mlcParam(p + 3))
                        calcResult.formula += "[s5400]" + CTDbl(mlcParam(p + 2) / 1000) + "[s5344]" + "[s5434]" + CTDbl(CInt(revealWidth) / 1000) & "[s4908]"
                        calcResult.result += mlcParam(p + 2) / 1000 * revealWidth / 1000
                    Next
                End If
            End If
            ' For a non-rectangular face, the formula and the result are overwritten rather than
            ' appended: all earlier text, sums, reveal additions and gathered ids are thrown away.
            ' What remains is polygonZQBWArea minus every sub-area from GetWQMSubArea.
            If Not isRect Then
                checkIds = New Collection
                ' checkIds starts empty again here, so only the ids gathered by GetWQMSubArea
                ' reach the check output.
                Dim subArea As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, decFace, interElem, checkIds, countItem)
                calcResult.formula = "[s4952]" & CTDbl(polygonZQBWArea) &
                    "[s4854]" & CTDbl(subArea.InterPoleArea) &
                    "[s4870]" & CTDbl(subArea.InterTWallArea) &
                    "[s4888]" & CTDbl(subArea.InterQWallArea) &
                    "[s4964]" & CTDbl(subArea.InterBoardArea) &
                    "[s4980]" & CTDbl(subArea.InterMcdArea) &
                    "[s5000]" & CTDbl(subArea.InterGirderArea) &
                    "[s5016]" & CTDbl(subArea.InterQQArea) &
                    "[s5034]" & CTDbl(subArea.InterTJXArea) &
                    "[s5054]" & CTDbl(subArea.InterStairArea) &
                    "[s5072]" & CTDbl(subArea.InterStepArea) &
                    "[s5090]" & CTDbl(subArea.InterRampwayArea) &
                    "[s5108]" & CTDbl(subArea.InterTYTGArea) &
                    "[s5130]" & CTDbl(subArea.InterYXArea) &
                    "[s5148]" & CTDbl(subArea.InterYPArea) &
                    "[s5166]" & CTDbl(subArea.InterCTArea) &
                    "[s5184]" & CTDbl(subArea.InterGLArea) &
                    "[s5202]" & CTDbl(subArea.InterKTBArea)
                ' The sub-areas are subtracted as they are, with no unit division, so
                ' polygonZQBWArea and the sub-areas must already be in the result's unit.
                calcResult.result = polygonZQBWArea - subArea.InterPoleArea - subArea.InterTWallArea - subArea.InterQWallArea - subArea.InterBoardArea - subArea.InterMcdArea - subArea.InterGirderArea - subArea.InterQQArea - subArea.InterTJXArea - subArea.InterStairArea - subArea.InterStepArea - subArea.InterRampwayArea - subArea.InterTYTGArea - subArea.InterYXArea - subArea.InterYPArea - subArea.InterCTArea - subArea.InterGLArea - subArea.InterKTBArea
            End If
            ' Runs on every path, with whatever checkIds holds at this point: the ids gathered
            ' from the rules, or the fresh set from GetWQMSubArea.
            GetDedectionsCheckContent(curEle, checkIds, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        End Sub
    End Class

End Namespace
