' Works out net board area, net wall area and water-stop length for the current element, scaling
' lengths down by 1000 and areas by 1000*1000 before they are written out. Each method first maps
' the rule codes in arrRule onto the class-level collections (colKPole, colQPole, colGPole,
' colGirder, colFloor, colTwall) and merges the pole sets with AddTwoCollection. It then passes
' those sets to per-element helpers (GetBoardParam, GetWallParam, GetSubLen), which return
' measured values and add every overlap they find to allDedection. Each piece is appended to a
' formula string and added to a running result. Most paths end by handing allDedection to
' GetDedectionsCheckContent so calcResult gets its deduction details.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CadLib.BaseFunction
Imports CadLib.GeoShapeClass
Imports CptLib
Imports CptLib.CptRevitInterface
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports LockClass
Imports RevitLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Adds each board's net area times xs to result and its terms to formula; both are ByRef and
    ''' appended to, not reset, so the caller's earlier text and value carry through. boardElems is
    ''' indexed alongside BoardObjs, so it needs at least as many entries.
    ''' </summary>
    Private Sub CalcHjdBoardArea(ByVal boardElems As Element(), ByVal BoardObjs As GraphicsBlock(), ByVal boardModuleFaceArr As FaceArray, ByVal xs As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, ByVal countItem As String, ByVal hold As Double)
        Dim arrKPole As Collection = Nothing
        Dim arrQPole As Collection = Nothing
        Dim arrkQPole As Collection = Nothing
        Dim arrGPole As Collection = Nothing
        Dim arrkQGPole As Collection = Nothing
        Dim arrTWall As Collection = Nothing
        Dim arrGWall As Collection = Nothing
        Dim arrkWallPole As Collection = Nothing
        Dim arrGirder As Collection = Nothing
        Dim arrFloor As Collection = Nothing
        ' Filled by GetBoardParam with the overlaps it finds across all boards, then passed on for
        ' the deduction check at the end.
        Dim allDedection As New Collection
        ' With no rules, every deduction set stays Nothing and the boards are measured with
        ' nothing to subtract.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(qtCalcRule.LBQHJDKb) Then
                arrKPole = colKPole
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDQb) Then
                arrQPole = colQPole
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDGzzj) Then
                arrGPole = colGPole
            End If
            ' Builds the combined pole set in two steps: the first two pole sets are merged, then
            ' the third is added to that result.
            AddTwoCollection(arrKPole, arrQPole, arrkQPole)
            AddTwoCollection(arrkQPole, arrGPole, arrkQGPole)
            If arrRule.Contains(qtCalcRule.LBQHJDGirder) Then
                arrGirder = colGirder
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDLb) Then
                arrFloor = colFloor
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDTb) Then
                arrTWall = colTwall
            End If
            If arrRule.Contains(qtCalcRule.TWallGs) Then
            End If

            AddTwoCollection(arrTWall, arrGWall, arrkWallPole)
            If arrRule.Contains(qtCalcRule.BoardGs) Then
            End If

        End If


        Dim arrBoardHJD As New Collection
        If Not BoardObjs Is Nothing Then
            For i As Integer = 0 To BoardObjs.Length - 1
                Dim area As BoardAreaParam = Nothing
                ' Boards are processed in array order, so the area records line up with BoardObjs
                ' by position (Collection index b is i + 1).
                GetBoardParam(arrkQGPole, arrTWall, arrGirder, arrFloor, BoardObjs(i), boardElems(i), area, allDedection)
                arrBoardHJD.Add(area)
            Next
        End If


        If arrBoardHJD.Count > 0 Then
            For b As Integer = 1 To arrBoardHJD.Count
                Dim bArea As BoardAreaParam = arrBoardHJD(b)
                ' hold is compared after multiplying by 1000*1000, so it uses the squared output
                ' unit while DArea is in drawing units. Example: with hold 0.3 the threshold is
                ' 300000; a DArea of 250000 is left out of both the formula and the result, and
                ' 300000 or more is subtracted.
                If bArea.DArea >= hold * 1000 * 1000 Then
                    formula += "(" & CTDbl(bArea.BArea / 1000 / 1000) & "-" & CTDbl(bArea.DArea / 1000 / 1000) & "-" & CTDbl(bArea.poleArea / 1000 / 1000) & "-" & CTDbl(bArea.overArea / 1000 / 1000) & "-" & CTDbl(bArea.twallArea / 1000 / 1000) & "-" & CTDbl(bArea.girderArea / 1000 / 1000) & ")"
                    ' Net area is the board area minus every deduction, scaled by xs, then divided
                    ' by 1000*1000 to match the formula's units.
                    result += (bArea.BArea - bArea.DArea - bArea.poleArea - bArea.overArea - bArea.twallArea - bArea.girderArea) * xs / 1000 / 1000
                Else
                    formula += "(" & CTDbl(bArea.BArea / 1000 / 1000) & "-" & CTDbl(bArea.poleArea / 1000 / 1000) & "-" & CTDbl(bArea.overArea / 1000 / 1000) & "-" & CTDbl(bArea.twallArea / 1000 / 1000) & "-" & CTDbl(bArea.girderArea / 1000 / 1000) & ")"
                    result += (bArea.BArea - bArea.poleArea - bArea.overArea - bArea.twallArea - bArea.girderArea) * xs / 1000 / 1000
                End If
            Next
        End If


        ' Only a single leading "+" is removed, which can only come from text the caller had
        ' already put in formula.
        If formula.Length > 0 Then
            If formula.Substring(0, 1) = "+" Then
                formula = formula.Substring(1, formula.Length - 1)
            End If
        End If
        ' Runs after all boards are measured, so allDedection holds the overlaps from every board.
        GetDedectionsCheckContent(boardModuleFaceArr, allDedection, curType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Adds each wall's net face area to result and formula, with no xs factor. walls, wallObjs1
    ''' and wallObjs2 are indexed in step with wallObjs and need at least its length.
    ''' </summary>
    Private Sub CalcHjdTWallArae(ByVal walls As Element(), ByVal wallObjs As GraphicsBlock(), ByVal wallObjs1 As GraphicsBlock(), ByVal wallObjs2 As GraphicsBlock(), ByVal wallModuleFaceArr As FaceArray, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, ByVal countItem As String)
        Dim arrKPole As Collection = Nothing
        Dim arrQPole As Collection = Nothing
        Dim arrkQPole As Collection = Nothing
        Dim arrGPole As Collection = Nothing
        Dim arrkQGPole As Collection = Nothing
        Dim arrTWall As Collection = Nothing
        Dim arrGWall As Collection = Nothing
        Dim arrkWallPole As Collection = Nothing
        Dim arrGirder As Collection = Nothing
        Dim arrFloor As Collection = Nothing
        Dim allDedection As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(qtCalcRule.LBQHJDKb) Then
                arrKPole = colKPole
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDQb) Then
                arrQPole = colQPole
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDGzzj) Then
                arrGPole = colGPole
            End If
            AddTwoCollection(arrKPole, arrQPole, arrkQPole)
            AddTwoCollection(arrkQPole, arrGPole, arrkQGPole)
            If arrRule.Contains(qtCalcRule.LBQHJDGirder) Then
                arrGirder = colGirder
            End If

            If arrRule.Contains(qtCalcRule.LBQHJDLb) Then
                arrFloor = colFloor
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDTb) Then
                arrTWall = colTwall
            End If
            If arrRule.Contains(qtCalcRule.TWallGs) Then
            End If

            AddTwoCollection(arrTWall, arrGWall, arrkWallPole)
            If arrRule.Contains(qtCalcRule.BoardGs) Then
            End If
            If arrRule.Contains(qtCalcRule.BoardTbgs) Then
            End If
            If arrRule.Contains(qtCalcRule.TWallTbgs) Then
            End If

        End If


        Dim arrTWallHJD As New Collection
        If Not wallObjs Is Nothing Then
            For i As Integer = 0 To wallObjs.Length - 1
                Dim area As TWallAreaParam = Nothing
                ' The three GraphicsBlock arrays give GetWallParam the views of wall i it needs.
                ' arrkWallPole is passed here in place of arrTWall.
                GetWallParam(arrkQGPole, arrGirder, arrFloor, arrkWallPole, wallObjs(i), wallObjs1(i), wallObjs2(i), walls(i), area, allDedection)
                arrTWallHJD.Add(area)
            Next
        End If

        If arrTWallHJD.Count > 0 Then
            For b As Integer = 1 To arrTWallHJD.Count
                Dim bArea As TWallAreaParam = arrTWallHJD(b)
                ' Shows the wall's name, then its two lengths and height (divided by 1000), then
                ' the four deducted areas (divided by 1000*1000).
                formula += "(" & bArea.name & "长:" & CTDbl(bArea.len1 / 1000) & "+" & CTDbl(bArea.len2 / 1000) & "高:" & CTDbl(bArea.height / 1000) & "-" & CTDbl(bArea.poleArea / 1000 / 1000) & "-" & CTDbl(bArea.twallArea / 1000 / 1000) & "-" & CTDbl(bArea.girderArea / 1000 / 1000) & "-" & CTDbl(bArea.boardArea / 1000 / 1000) & ")"
                ' Example: with len1 3000, len2 3000, height 500, a poleArea of 200000 and no
                ' other deductions, this adds (6000*500 - 200000)/1000000 = 2.8.
                result += ((bArea.len1 + bArea.len2) * bArea.height - bArea.poleArea - bArea.twallArea - bArea.girderArea - bArea.boardArea) / 1000 / 1000
            Next
        End If


        If formula.Length > 0 Then
            If formula.Substring(0, 1) = "+" Then
                formula = formula.Substring(1, formula.Length - 1)
            End If
        End If
        GetDedectionsCheckContent(wallModuleFaceArr, allDedection, curType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Writes water-stop lengths straight into calcResult. The method of measuring depends on
    ''' whether curEle is a DirectShape, a FilledRegion or some other element. The last branch needs
    ''' arrBoardHJD to get the width used as the divisor.
    ''' </summary>
    Private Sub CalcHjdBoardWaterStop(ByVal boardElems As Element(), ByVal BoardObjs As GraphicsBlock(), ByVal arrBoardHJD As Collection, ByVal xs As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim arrKPole As Collection = Nothing
        Dim arrQPole As Collection = Nothing
        Dim arrkQPole As Collection = Nothing
        Dim arrGPole As Collection = Nothing
        Dim arrkQGPole As Collection = Nothing
        Dim arrTWall As Collection = Nothing
        Dim arrGWall As Collection = Nothing
        Dim arrkWallPole As Collection = Nothing
        Dim arrGirder As Collection = Nothing
        Dim arrFloor As Collection = Nothing
        Dim allDedection As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(qtCalcRule.LBQHJDKb) Then
                arrKPole = colKPole
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDQb) Then
                arrQPole = colQPole
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDGzzj) Then
                arrGPole = colGPole
            End If
            AddTwoCollection(arrKPole, arrQPole, arrkQPole)
            AddTwoCollection(arrkQPole, arrGPole, arrkQGPole)
            If arrRule.Contains(qtCalcRule.LBQHJDGirder) Then
                arrGirder = colGirder
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDLb) Then
                arrFloor = colFloor
            End If
            If arrRule.Contains(qtCalcRule.LBQHJDTb) Then
                arrTWall = colTwall
            End If
            If arrRule.Contains(qtCalcRule.TWallGs) Then
            End If

            AddTwoCollection(arrTWall, arrGWall, arrkWallPole)
            If arrRule.Contains(qtCalcRule.BoardGs) Then
            End If
        End If

        ' For a DirectShape, the edges are taken from the shape itself, and the host element is
        ' read from its KSpec property.
        If TypeOf curEle Is DirectShape Then
            Dim curAreaObjs As Collection = GetDirectShapeHJDAreaObj(curEle)
            If Not curAreaObjs Is Nothing AndAlso curAreaObjs.Count > 0 Then
                Dim polyObj As GraphicsBlock = Nothing
                ' The first pass finds the longest edge across all area blocks. Only edges
                ' parallel to it are measured later.
                For Each curArea As GraphicsBlock In curAreaObjs
                    For Each l As GraphicsBlock In CType(curArea, UnionBlock).data
                        If polyObj Is Nothing OrElse polyObj.CalcLen < l.CalcLen Then
                            polyObj = l
                        End If
                    Next
                Next
                Dim spec As String = RevitDBOClass.GetProperValue(curEle, m_doc, KSpec)
                ' With no KSpec value the method returns here, before the deduction check at its
                ' end runs. CInt on the next line requires the value to be numeric.
                If spec Is Nothing OrElse spec.Length = 0 Then Return
                Dim ele As Element = m_doc.GetElement(New ElementId(CInt(spec)))
                Dim className As String = MemoryProperDataClass.GetComponentClassName(ele, m_doc, "ComponentClass")
                ' Only a host whose component class is KCptTWall is measured, so for any other
                ' host the result stays unchanged.
                If Not ele Is Nothing AndAlso className = KCptTWall Then
                    Dim holeObjs As Collection = GetHoleObj(m_doc, m_app, ele)
                    For Each curArea As GraphicsBlock In curAreaObjs
                        For Each l As GraphicsBlock In CType(curArea, UnionBlock).data
                            Dim isEx As Boolean = False
                            ' Edges that lie on a hole's path are skipped, so openings are not
                            ' counted as water-stop length.
                            For Each h As GraphicsBlock In holeObjs
                                If IsOnObjPath(h, l) Then
                                    isEx = True
                                    Exit For
                                End If
                            Next
                            If Not isEx AndAlso IsParallelObj(l, polyObj) Then
                                Dim oLen As Double = l.CalcLen
                                Dim subLen1 As Double = 0, subLen2 As Double = 0, subLen3 As Double = 0, subLen4 As Double = 0, subLen5 As Double = 0
                                ' GetSubLen returns five deduction lengths for this edge, using xs
                                ' and the deduction sets, and records its overlaps in
                                ' allDedection.
                                GetSubLen(curEle, ele, l, xs, arrkQGPole, arrGirder, arrkWallPole, arrFloor, subLen1, subLen2, subLen3, subLen4, subLen5, allDedection)
                                With calcResult
                                    .formula += "(" & CTDbl(oLen / 1000) & "-" & CTDbl(subLen1 / 1000) & "-" & CTDbl(subLen2 / 1000) & "-" & CTDbl(subLen3 / 1000) & "-" & CTDbl(subLen4 / 1000) & "-" & CTDbl(subLen5 / 1000) & ")"
                                    ' Example: an edge of 12000 with subLen1 600 and the other
                                    ' deductions zero adds 12 - 0.6 = 11.4.
                                    .result += ((oLen) / 1000 - subLen1 / 1000 - subLen2 / 1000 - subLen3 / 1000 - subLen4 / 1000 - subLen5 / 1000)
                                End With
                            End If
                        Next
                    Next
                End If
            End If

            If calcResult.formula.Length > 0 Then
                If calcResult.formula.Substring(0, 1) = "+" Then
                    calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
                End If
            End If
        ElseIf TypeOf curEle Is FilledRegion Then
            If Not BoardObjs Is Nothing Then

                ' Here the reference direction is the longest edge of CurGraphy, not of the board
                ' blocks being measured.
                Dim polyObj As GraphicsBlock = Nothing
                For Each l As GraphicsBlock In CType(CurGraphy, UnionBlock).data
                    If polyObj Is Nothing OrElse polyObj.CalcLen < l.CalcLen Then
                        polyObj = l
                    End If
                Next
                For i As Integer = 0 To BoardObjs.Length - 1
                    Dim curAreaObj As GraphicsBlock = BoardObjs(i)
                    For Each l As GraphicsBlock In CType(curAreaObj, UnionBlock).data
                        Dim isEx As Boolean = False
                        ' GetHoleObj runs again for every edge of board i, because it sits inside
                        ' the edge loop.
                        For Each h As GraphicsBlock In GetHoleObj(m_doc, m_app, boardElems(i))
                            If IsOnObjPath(h, l) Then
                                isEx = True
                                Exit For
                            End If
                        Next
                        If Not isEx AndAlso IsParallelObj(l, polyObj) Then
                            Dim oLen As Double = l.CalcLen
                            Dim subLen1 As Double = 0, subLen2 As Double = 0, subLen3 As Double = 0, subLen4 As Double = 0, subLen5 As Double = 0
                            ' The board element is passed both as the current element and as the
                            ' host.
                            GetSubLen(boardElems(i), boardElems(i), l, xs, arrkQGPole, arrGirder, arrkWallPole, arrFloor, subLen1, subLen2, subLen3, subLen4, subLen5, allDedection)
                            With calcResult
                                .formula += "(" & CTDbl(oLen / 1000) & "-" & CTDbl(subLen1 / 1000) & "-" & CTDbl(subLen2 / 1000) & "-" & CTDbl(subLen3 / 1000) & "-" & CTDbl(subLen4 / 1000) & "-" & CTDbl(subLen5 / 1000) & ")"
                                .result += ((oLen) / 1000 - subLen1 / 1000 - subLen2 / 1000 - subLen3 / 1000 - subLen4 / 1000 - subLen5 / 1000)
                            End With
                        End If
                    Next

                Next

            End If
        Else

            ' For other element types, GetBoardParam fills a Collection of seven numbers for each
            ' board.
            Dim arrFormula As New Collection
            If Not BoardObjs Is Nothing Then
                For i As Integer = 0 To BoardObjs.Length - 1
                    Dim area As Collection = Nothing
                    Dim polyObjs As GraphicsBlock() = Nothing
                    GetBoardParam(arrkQGPole, arrTWall, BoardObjs(i), boardElems(i), area, polyObjs)
                    arrFormula.Add(area)
                Next
            End If

            ' ku is the divisor for every length below. When GetLBQHJDWidth returns 0, nothing is
            ' added and the formula is left as it is.
            Dim ku As Integer = GetLBQHJDWidth(arrBoardHJD)
            If ku <> 0 Then
                If arrFormula.Count > 0 Then
                    For i As Integer = 1 To arrFormula.Count
                        Dim subEcol As Collection = arrFormula(i)
                        ' Items 1 to 6 go through CInt, so they are rounded to whole numbers. Item
                        ' 7, dHeight, keeps its fraction.
                        Dim subLen As Double = CInt(subEcol(1))
                        Dim subTotalLen As Double = CInt(subEcol(2))
                        Dim subBoardLen As Double = CInt(subEcol(3))
                        Dim subKQGLen As Double = CInt(subEcol(4))
                        Dim subTwallLen As Double = CInt(subEcol(5))
                        Dim maxDHTWidth As Double = CInt(subEcol(6))
                        Dim dHeight As Double = subEcol(7)
                        ' subTotalLen is subtracted only when it reaches 300000. Below that, it is
                        ' left out of both the formula and the result.
                        If subTotalLen >= 300000 Then
                            With calcResult
                                .formula += "(" & "(" & CTDbl(subLen / (ku) / 1000) & "-" & CTDbl(subTotalLen / (ku) / 1000) & "-" & CTDbl(dHeight / (ku) / 1000) & "-" & CTDbl(subBoardLen / (ku) / 1000) & "-" & CTDbl(maxDHTWidth / 1000) & ")" & "*2" & ")"
                                ' Example: with ku 300, subLen 3000000, dHeight 60000, subBoardLen
                                ' 0, maxDHTWidth 200 and xs 1, this adds (10000 - 200 - 0 -
                                ' 200)*2/1000 = 19.2. maxDHTWidth is not divided by ku.
                                .result += ((subLen) / (ku) - (subTotalLen) / (ku) - dHeight / (ku) - subBoardLen / (ku) - maxDHTWidth) * xs * 2 / 1000
                            End With
                        Else
                            With calcResult
                                .formula += "(" & "(" & CTDbl(subLen / (ku) / 1000) & "-" & CTDbl(dHeight / (ku) / 1000) & "-" & CTDbl(subBoardLen / (ku) / 1000) & "-" & CTDbl(maxDHTWidth / 1000) & ")" & "*2" & ")"
                                .result += ((subLen) / (ku) - dHeight / (ku) - subBoardLen / (ku) - maxDHTWidth) * xs * 2 / 1000
                            End With
                        End If


                    Next
                End If
                ' Strips a leading "+" only on this path; the FilledRegion path does not.
                If calcResult.formula.Length > 0 Then
                    If calcResult.formula.Substring(0, 1) = "+" Then
                        calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
                    End If
                End If
            End If
        End If
        ' Unlike the other two methods, this check is given curEle itself rather than a face
        ' array.
        GetDedectionsCheckContent(curEle, allDedection, curType, countItem, calcResult)
    End Sub

End Class
