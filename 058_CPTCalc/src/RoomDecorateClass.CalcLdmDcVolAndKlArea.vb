' Computes two quantities for a room's floor-slab element from its gross area and a list of
' deduction rules: a value with a text formula returned by reference, and an adjusted area written
' into a CalcResult. Each method keeps a deduction, and merges its category's element ids into one
' id collection, only when the matching rule name is in the rule list. Both methods build a
' readable formula string, subtract the kept deductions from the area, scale the result down by
' one million, and then hand the gathered ids to GetDedectionsCheckContent as their last step.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase


    '墙面

    '壁柜

    Private Sub CalcLdmDcVol(area As Double, length As Double, width As Double, arrRule As ArrayList _
                             , ldmHole As Collection, subArea As Double, holeFormula As String, poleArea As Double _
                             , poleFormula As String, colPole3DCheckId As Collection _
                             , doorArea As Double, colMCDBC3DCheckId As Collection _
                             , jsjArea As Double, colJSJ3DCheckId As Collection _
                             , SBJCArea As Double, colsbjc3DCheckId As Collection, trenchArea As Double, colTrench3DCheckId As Collection, jbqArea As Double, colJBQ3DCheckId As Collection, MCCondition As Double, ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, countItem As String)


        ' Each deduction starts at zero and each formula part starts empty, so a rule that is
        ' absent, or a null or empty rule list, adds nothing: the result is then simply area /
        ' 1000 / 1000 and the id collection stays empty.
        Dim subAreaTemp As Double = 0
        Dim subHoleFormulaTemp As String = String.Empty
        Dim subPoleFormulaTemp As String = String.Empty
        Dim poleAreaTemp As Double = 0
        Dim jsjAreaCondition As Double = 0

        Dim doorAreaCondition As Double = 0
        Dim sbjcVol As Double = 0
        Dim trenchVol As Double = 0
        Dim jbqVol As Double = 0


        ' Ids of every category whose rule applies are gathered here, keyed by their string form,
        ' so an element listed under two categories is reported once.
        Dim colDedection3DCheckId As New Collection
        ' Stays Nothing unless the hole rule applies, so GetLDMAreaFormula gets no holes to
        ' describe when holes are not deducted.
        Dim colLdmHole As Collection = Nothing

        '获取扣减3D扣减规则

        If arrRule IsNot Nothing Then
            If arrRule.Count > 0 Then

                Dim colT As Collection '墙
                Dim colQ As Collection '柜
                Dim colTQTemp As Collection = Nothing
                ' The hole deduction brings its own formula text, which is appended right after
                ' the area formula.
                If arrRule.Contains(g_strHoleArea) Then
                    colLdmHole = ldmHole
                    subAreaTemp = subArea
                    subHoleFormulaTemp = holeFormula
                End If
                If arrRule.Contains(g_strPoleArea) Then

                    poleAreaTemp = poleArea
                    subPoleFormulaTemp = poleFormula

                    For Each Id As Integer In colPole3DCheckId
                        ' Collection.Add raises an error for a key already present, so the key is
                        ' checked before each add.
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next

                End If


                ' colT and colQ are filled only when their rule is present and are otherwise still
                ' Nothing when passed to AddTwoCollection.
                If arrRule.Contains(g_strWall) Then  '墙

                    colT = colTwall

                End If
                If arrRule.Contains(g_strQuiltWall) Then '柜子
                    colQ = colQwall

                End If
                AddTwoCollection(colT, colQ, colTQTemp)

                ' Either door/window rule name turns this deduction on. Its area is added back in
                ' the result, not subtracted.
                If arrRule.Contains(g_strMCDBC) OrElse arrRule.Contains(g_strMCDBCJZX) Then  '门窗
                    doorAreaCondition = doorArea

                    For Each Id As Integer In colMCDBC3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If


                If arrRule.Contains(g_strJSJArea) Then
                    jsjAreaCondition = jsjArea

                    For Each Id As Integer In colJSJ3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

                If arrRule.Contains(g_stronBeampd) Then
                    sbjcVol = SBJCArea
                    For Each Id As Integer In colsbjc3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If


                If arrRule.Contains(g_strTrench) Then
                    trenchVol = trenchArea
                    For Each Id As Integer In colTrench3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

                If arrRule.Contains(g_strJBQArea) Then
                    jbqVol = jbqArea
                    For Each Id As Integer In colJBQ3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

            End If
        End If

        Dim strAreaFormula As String = ""
        ' MCCondition is multiplied by 1000 * 1000 to bring it to the same scale as area before it
        ' goes into the formula text.
        GetLDMAreaFormula(colLdmHole, length, width, area, strAreaFormula, MCCondition * 1000 * 1000)

        ' Every category label is written with its value, even when that deduction is off and
        ' shows as zero. Each value is divided by 1000 twice to match the scale of the result.
        formula = g_strConversionPrefix & strAreaFormula & subHoleFormulaTemp & subPoleFormulaTemp & g_strjsj _
                  & CTDbl(jsjAreaCondition / 1000 / 1000) _
                  & g_strMCDBC & CTDbl(doorAreaCondition / 1000 / 1000) & g_strSBJC & CTDbl(sbjcVol / 1000 / 1000) _
                & TreanchName & CTDbl(trenchVol / 1000 / 1000) _
                  & g_strJBQ & CTDbl(jbqVol / 1000 / 1000)
        ' Worked example: area 12,000,000, hole 1,000,000, pole 500,000, door 2,000,000 and the
        ' rest zero gives (12,000,000 - 1,000,000 - 500,000 + 2,000,000) / 1,000,000 = 12.5.
        result = (area - subAreaTemp - poleAreaTemp - jsjAreaCondition + doorAreaCondition - sbjcVol - trenchVol - jbqVol) / 1000 / 1000 '楼版墙先不考虑柜子的厚度的影响
        ' Runs after result and formula are set and receives the merged id collection, so
        ' calcResult gets the deduction check content for exactly the categories whose rules
        ' applied.
        GetDedectionsCheckContent(curEle, colDedection3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)


    End Sub
    ''' <summary>
    ''' Like CalcLdmDcVol, but it also deducts room area and the tq area, multiplies by the factor
    ''' xs, and writes formula and result into calcResult instead of ByRef parameters.
    ''' </summary>
    Private Sub CalcLdmKlArea(area As Double, length As Double, width As Double, xs As Double, arrRule As ArrayList _
                            , ldmHole As Collection, subArea1 As Double, holeFormula1 As String _
                            , roomArea1 As Double, roomFormula1 As String _
                            , poleArea1 As Double, poleFormula1 As String, colPole3DCheckId1 As Collection _
                            , doorArea As Double, colMCDBC3DCheckId As Collection _
                            , jsjArea As Double, colJSJ3DCheckId As Collection _
                            , sbjcArea As Double, colSBJC3DCheckId As Collection, trenchArea As Double, colTrench3DCheckId As Collection _
                            , jbqArea As Double, tqArea As Double, colJBQ3DCheckId As Collection _
                            , klCondition As Double, ByRef calcResult As CalcResult, countItem As String)


        ' All deductions default to zero and the room and hole formula parts default to empty, so
        ' with a null or empty rule list the result is area * xs / 1000 / 1000.
        Dim subAreaTemp As Double = 0
        Dim subHoleFormulaTemp As String = String.Empty
        Dim subPoleFormulaTemp As String = String.Empty
        Dim roomAreaTemp As Double = 0
        Dim roomFormulaTemp As String = String.Empty
        Dim doorAreaCondition As Double = 0
        Dim jsjAreaCondition As Double = 0
        Dim sbjcAreaCondition As Double = 0
        Dim trenchAreaCondition As Double = 0
        Dim poleAreaTemp As Double = 0
        Dim jbqAreaCondition As Double = 0
        Dim tqAreaCondition As Double = 0
        Dim colLdmHole As Collection = Nothing

        ' This holds the deduplicated element ids of the categories whose rules apply, in the same
        ' way as in CalcLdmDcVol.
        Dim colDedection3DCheckId As New Collection

        If arrRule IsNot Nothing Then
            If arrRule.Count > 0 Then

                Dim colT As Collection '墙
                Dim colTtemp As Collection = Nothing
                Dim colQ As Collection '柜
                If arrRule.Contains(g_strHoleArea) Then
                    colLdmHole = ldmHole
                    subAreaTemp = subArea1
                    subHoleFormulaTemp = holeFormula1
                End If
                If arrRule.Contains(g_strPoleArea) Then
                    poleAreaTemp = poleArea1
                    subPoleFormulaTemp = poleFormula1

                    For Each Id As Integer In colPole3DCheckId1
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

                ' The room area deduction has no 3D check ids, so only its value and formula text
                ' are taken.
                If arrRule.Contains(g_strRoomArea) Then
                    roomAreaTemp = roomArea1
                    roomFormulaTemp = roomFormula1
                End If

                ' The tq area is deducted under the g_strWall rule. The g_strQuiltWall rule only
                ' chooses colQ and deducts no area here.
                If arrRule.Contains(g_strWall) Then '墙

                    colT = colTwall
                    tqAreaCondition = tqArea
                End If
                If arrRule.Contains(g_strQuiltWall) Then  '柜子
                    colQ = colQwall


                End If
                AddTwoCollection(colT, colQ, colTtemp)
                ' Only g_strMCDBC turns the door/window term on here, unlike CalcLdmDcVol, which
                ' also accepts g_strMCDBCJZX. The door area is again added back, not subtracted.
                If arrRule.Contains(g_strMCDBC) Then
                    doorAreaCondition = doorArea

                    For Each Id As Integer In colMCDBC3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

                If arrRule.Contains(g_strJSJArea) Then
                    jsjAreaCondition = jsjArea

                    For Each Id As Integer In colJSJ3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

                If arrRule.Contains(g_stronBeampd) Then
                    sbjcAreaCondition = sbjcArea
                    For Each Id As Integer In colSBJC3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

                If arrRule.Contains(g_strTrench) Then
                    trenchAreaCondition = trenchArea
                    For Each Id As Integer In colTrench3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

                If arrRule.Contains(g_strJBQArea) Then
                    jbqAreaCondition = jbqArea
                    For Each Id As Integer In colJBQ3DCheckId
                        If Not colDedection3DCheckId.Contains(Id) Then
                            colDedection3DCheckId.Add(Id, Id.ToString)
                        End If
                    Next
                End If

            End If
        End If
        Dim strAreaFormula As String = ""
        ' klCondition is scaled by 1000 * 1000 to match area, just as MCCondition is in
        ' CalcLdmDcVol.
        GetLDMAreaFormula(colLdmHole, length, width, area, strAreaFormula, klCondition * 1000 * 1000)
        ' xs within 0.00001 of 1 counts as no adjustment, so the factor is left out of the formula
        ' text. The result below still multiplies by xs as given.
        If Math.Abs(xs - 1) < 0.00001 Then
            calcResult.formula = g_strConversionPrefix & strAreaFormula & subHoleFormulaTemp & roomFormulaTemp & subPoleFormulaTemp _
                      & g_strjsj _
                      & CTDbl(jsjAreaCondition / 1000 / 1000) & g_strMCDBC & CTDbl(doorAreaCondition / 1000 / 1000) & g_strSBJC _
                      & CTDbl(sbjcAreaCondition / 1000 / 1000) _
                      & TreanchName & CTDbl(trenchAreaCondition / 1000 / 1000) & g_strJBQ _
                      & CTDbl(jbqAreaCondition / 1000 / 1000) & g_strQuiltWall & CTDbl(tqAreaCondition / 1000 / 1000)
        Else
            ' Same as the branch above, but the adjustment-factor label and xs are appended so the
            ' formula shows the multiplier.
            calcResult.formula = g_strConversionPrefix & strAreaFormula & subHoleFormulaTemp & roomFormulaTemp & subPoleFormulaTemp _
                      & g_strjsj _
                      & CTDbl(jsjAreaCondition / 1000 / 1000) & g_strMCDBC & CTDbl(doorAreaCondition / 1000 / 1000) & g_strSBJC _
                      & CTDbl(sbjcAreaCondition / 1000 / 1000) _
                      & TreanchName & CTDbl(trenchAreaCondition / 1000 / 1000) & g_strJBQ _
                      & CTDbl(jbqAreaCondition / 1000 / 1000) & g_strQuiltWall & CTDbl(tqAreaCondition / 1000 / 1000) _
                       & g_strAdjustmentFactor & CTDbl(xs)
        End If

        ' Worked example: area 10,000,000, room 2,000,000, tq 1,000,000, the other deductions zero
        ' and xs 0.9 gives (10,000,000 - 2,000,000 - 1,000,000) * 0.9 / 1,000,000 = 6.3.
        calcResult.result = ((area - subAreaTemp - roomAreaTemp - poleAreaTemp - tqAreaCondition - jsjAreaCondition + doorAreaCondition - sbjcAreaCondition - trenchAreaCondition - jbqAreaCondition) * xs) / 1000 / 1000
        ' Called last so the check content is attached to a calcResult whose formula and result
        ' are already set.
        GetDedectionsCheckContent(curEle, colDedection3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
