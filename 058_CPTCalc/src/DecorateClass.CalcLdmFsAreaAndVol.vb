' Computes area quantities for the current element (curEle) in three variants, each turning a list
' of rule codes into a set of deductions. Every method follows the same path. Rule codes copy
' selected input areas, formula pieces and 3D check ids into local slots, and GetLDMAreaFormula
' builds the base expression. A formula string and a numeric result are then assembled term by
' term in the same order, and GetDedectionsCheckContent receives the deduplicated check ids.
' CalcLdmFsArea also adds one term per wall segment from qjParam and applies a coefficient, while
' CalcLdmDcVol and CalcLdmTtVol hand back their result and formula through ByRef parameters.
Imports CptLib
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Builds calcResult.formula and calcResult.result side by side so each printed term matches a
    ''' numeric term. When qjParam is Nothing or empty, nothing is written to calcResult, not even
    ''' check content.
    ''' </summary>
    Private Sub CalcLdmFsArea(area As Double, length As Double, width As Double, ByVal qjParam As Collection, colMinQJ As Collection, xs As Double,
                              arrRule As ArrayList, ldmHole As Collection, subArea As Double, holeFormula As String, poleArea As Double, poleFormula As String,
                              colPole3DCheckId As Collection, jsjArea As Double, colJSJ3DCheckId As Collection, sbjcArea As Double, colSBJC3DCheckId As Collection,
                              trenchArea As Double, colTrench3DCheckId As Collection, mcCondition As Double, fsHeightCondition As Double, ByRef calcResult As CalcResult, countItem As String)
        ' Locals default to zero or empty, so any deduction whose rule code is absent contributes
        ' nothing to the result and an empty piece to the formula.
        Dim poleArea1 As Double = 0
        Dim subArea1 As Double = 0
        Dim poleFormula1 As String = String.Empty
        Dim holeFormula1 As String = String.Empty
        Dim qWallCondition As Boolean = False
        Dim mcdCondition As Boolean = False
        Dim holeCollection As Collection = Nothing
        Dim poleCollection As Collection = Nothing
        Dim wallCollection As Collection = Nothing
        Dim jsjArea1 As Double = 0
        Dim trenchArea1 As Double = 0
        Dim sbjcArea1 As Double = 0
        Dim mcdSideCondition As Boolean = False
        Dim mcdSideCollection As Collection = Nothing
        ' Gathers 3D check ids from every enabled deduction, keyed by the id's text, so the
        ' Contains test skips ids that several sources share.
        Dim colCheckId As New Collection
        ' With arrRule Nothing or empty, no deductions are enabled and only the base area and the
        ' wall segment terms remain.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' arrRule holds codes as strings, so Contains matches "3" but would not match the
            ' integer 3.
            If arrRule.Contains("3") Then
                '留洞面积
                mcdSideCollection = ldmHole
                ' Rule "3" fills mcdSideCollection, and that is the collection GetLDMAreaFormula
                ' receives below.
                subArea1 = subArea
                holeFormula1 = holeFormula
            End If
            If arrRule.Contains("4") Then
                '柱-洞
                poleArea1 = poleArea
                poleFormula1 = poleFormula
                For Each id As Integer In colPole3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("5") Then
                ''实体墙
                holeCollection = colTwall
            End If
            If arrRule.Contains("6") Then
                ''轻墙
                poleCollection = colQwall
            End If
            ' Under rules "5" and "6", holeCollection and poleCollection carry colTwall and
            ' colQwall, and both go to AddTwoCollection with wallCollection as the third argument.
            AddTwoCollection(holeCollection, poleCollection, wallCollection)
            ' Rule "16" changes nothing in this method.
            If arrRule.Contains("16") Then
                ''开洞面积
            End If
            If arrRule.Contains("50") Then
                ''降沙井面积
                jsjArea1 = jsjArea
                For Each id As Integer In colJSJ3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("71") Then
                ''设备基础面积
                sbjcArea1 = sbjcArea
                For Each id As Integer In colSBJC3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("51") Then
                ''暗沟面积
                trenchArea1 = trenchArea
                For Each id As Integer In colTrench3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            ' Rules "7" and "8" only set flags here and take effect per segment in the loop: "7"
            ' deducts McdLen and McdArea, and "8" adds ColumnSideLen.
            If arrRule.Contains("7") Then
                ''留洞侧面
                mcdCondition = True
            End If
            If arrRule.Contains("8") Then
                ''留洞侧面
                qWallCondition = True
            End If
            ' Rule "76" makes each segment contribute its McdSideFormula and McdSideArea; without
            ' it the formula gets "0" and the area adds zero.
            If arrRule.Contains("76") Then
                ''不扣除洞口面积
                mcdSideCondition = True
            End If

        End If
        ' mcCondition is scaled by 1000*1000 before the call, e.g. 0.5 becomes 500000, matching
        ' the mm² units of area; strLdmAreaFormula starts empty and then serves as the head of the
        ' formula.
        Dim strLdmAreaFormula As String = ""
        '创建留洞面积表达式与计算值
        Call GetLDMAreaFormula(mcdSideCollection, length, width, area, strLdmAreaFormula, xs, mcCondition * 1000 * 1000)

        ' All later formula and result work, including both check content calls, runs only when
        ' qjParam holds at least one entry.
        If Not qjParam Is Nothing AndAlso qjParam.Count > 0 Then
            ' The head carries the hole and pole formula text, then jsjArea1 and trenchArea1 as
            ' minus terms; sbjcArea1 is deducted only after the segment loop.
            calcResult.formula = strLdmAreaFormula & holeFormula1 & poleFormula1 & "-" & CTDbl(jsjArea1 / 1000 / 1000) & "-" & CTDbl(trenchArea1 / 1000 / 1000)
            ' Areas arrive in mm², so dividing by 1000 twice gives m², e.g. 2,000,000 mm² becomes
            ' 2 m². The factor xs is applied once, to the whole result, below.
            calcResult.result = (area - subArea1 - poleArea1 - jsjArea1 - trenchArea1) / 1000 / 1000
            ' Declared outside the loop and set only under rule "76", so without that rule it
            ' stays 0 for every segment.
            Dim mcdSideArea As Double
            For Each singelQJ As LDMQJParam In qjParam
                ' fsHeightCondition is scaled by 1000 before comparing with Height; with 1.2 the
                ' limit is 1200, so a segment 1200 high is kept and one 1500 high is skipped
                ' entirely, adding neither terms nor ids.
                If Not (singelQJ.Height > (fsHeightCondition * 1000)) Then
                    Dim colPOLEArea As Double = 0
                    If qWallCondition Then
                        ' ColumnSideLen is added to the segment length, not subtracted.
                        colPOLEArea = singelQJ.ColumnSideLen
                        For Each id As Integer In singelQJ.colPole3DCheckId
                            If Not colCheckId.Contains(id) Then
                                colCheckId.Add(id, id.ToString)
                            End If
                        Next
                    End If
                    Dim mcdLen As Double = 0
                    Dim mcdArea As Double = 0
                    If mcdCondition Then
                        mcdLen = singelQJ.McdLen
                        mcdArea = singelQJ.McdArea
                        For Each id As Integer In singelQJ.colMCD3DCheckId
                            If Not colCheckId.Contains(id) Then
                                colCheckId.Add(id, id.ToString)
                            End If
                        Next
                    End If
                    Dim mcdSideFormula As String = "0"
                    If mcdSideCondition Then
                        mcdSideFormula = singelQJ.McdSideFormula
                        mcdSideArea = singelQJ.McdSideArea
                    End If
                    ' Each kept segment appends "+(Len+ColumnSideLen-McdLen)×Height+side-McdArea",
                    ' with lengths divided by 1000 and McdArea by 1,000,000 for display.
                    calcResult.formula = calcResult.formula & "+(" & CTDbl(singelQJ.Len / 1000) & "+" & CTDbl(colPOLEArea / 1000) & "-" & CTDbl(mcdLen / 1000) & ")×" & CTDbl(singelQJ.Height / 1000) & "+" & mcdSideFormula & "-" & CTDbl(mcdArea / 1000 / 1000)
                    ' Example: Len 4000, ColumnSideLen 600, McdLen 1000, Height 300 and McdArea
                    ' 90000 give (3600×300 − 90000)/1,000,000 = 0.99, and McdSideArea is then
                    ' added without any division.
                    calcResult.result = calcResult.result + ((singelQJ.Len + colPOLEArea - mcdLen) * singelQJ.Height / 1000 / 1000 - mcdArea / 1000 / 1000 + mcdSideArea)
                End If
            Next

            ' Strips one trailing minus so that appending the next "-" term does not produce a
            ' doubled sign.
            If Not calcResult.formula Is Nothing AndAlso calcResult.formula.Length > 0 Then
                If calcResult.formula.EndsWith("-") Then
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                End If
                ' sbjcArea1 is deducted after all segment terms and before xs is applied, so the
                ' coefficient scales it too.
                calcResult.formula = calcResult.formula & "-" & CTDbl(sbjcArea1 / 1000 / 1000)
                calcResult.result = calcResult.result - sbjcArea1 / 1000 / 1000

                ' xs counts as 1 when it lies within 0.00001 of 1, leaving the formula unwrapped;
                ' otherwise, e.g. with xs = 1.1, the whole formula goes inside full-width
                ' parentheses followed by ×1.1, and the result is multiplied by 1.1.
                If Math.Abs(xs - 1) > 0.00001 Then
                    calcResult.formula = "（" & calcResult.formula & "）×" & CTDbl(xs)
                    calcResult.result = calcResult.result * xs
                End If
            End If
            ' Runs after the loop, so colCheckId also holds the per-segment pole and opening ids
            ' added under rules "8" and "7".
            Call GetDedectionsCheckContent(curEle, colCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            ''获取底面和侧面各自满足条件的体量集合，找到侧面最小体量
            Call GetSideFaceCheckContent(colMinQJ, calcResult)
        End If
    End Sub

    ''' <summary>
    ''' Returns its value through result and formula and passes calcResult only to
    ''' GetDedectionsCheckContent. Unlike CalcLdmFsArea it has no per-segment wall terms, and it
    ''' adds doorArea rather than deducting it.
    ''' </summary>
    Private Sub CalcLdmDcVol(area As Double, length As Double, width As Double, arrRule As ArrayList, ldmHole As Collection, subArea As Double, holeFormula As String,
                             poleArea As Double, poleFormula As String, colPole3DCheckId As Collection, doorArea As Double, colMCDBC3DCheckId As Collection, jsjArea As Double,
                             colJSJ3DCheckId As Collection, SBJCArea As Double, colsbjc3DCheckId As Collection, trenchArea As Double, colTrench3DCheckId As Collection,
                             jbqArea As Double, colJBQ3DCheckId As Collection, MCCondition As Double, ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, countItem As String)
        Dim poleArea1 As Double = 0
        Dim subArea1 As Double = 0
        Dim poleFormula1 As String = String.Empty
        Dim holeFormula1 As String = String.Empty

        Dim doorArea1 As Double = 0
        Dim jsjArea1 As Double = 0
        Dim jbqArea1 As Double = 0
        Dim trenchArea1 As Double = 0
        Dim sbjcArea1 As Double = 0
        Dim colCheckId As New Collection
        Dim holeCollection As Collection = Nothing
        ' Handles codes "3", "4", "50", "71" and "51" as CalcLdmFsArea does, except that rule "3"
        ' fills holeCollection, which is what reaches GetLDMAreaFormula.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim qjCollection As Collection = Nothing
            Dim wallCollection As Collection = Nothing
            Dim allWallCollection As Collection = Nothing
            If arrRule.Contains("3") Then
                '留洞面积
                holeCollection = ldmHole
                subArea1 = subArea
                holeFormula1 = holeFormula
            End If
            If arrRule.Contains("4") Then
                '柱-洞
                poleArea1 = poleArea
                poleFormula1 = poleFormula
                For Each id As Integer In colPole3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("5") Then
                ''实体墙

                wallCollection = colTwall
            End If
            If arrRule.Contains("6") Then
                ''轻墙
                qjCollection = colQwall

            End If
            AddTwoCollection(wallCollection, qjCollection, allWallCollection)
            ' Either "16" or "17" enables doorArea, which is added back: area 10,000,000 with
            ' subArea 500,000 and doorArea 200,000 gives (10,000,000 − 500,000 +
            ' 200,000)/1,000,000 = 9.7.
            If arrRule.Contains("16") OrElse arrRule.Contains("17") Then
                ''开洞面积
                doorArea1 = doorArea
                For Each id As Integer In colMCDBC3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("50") Then
                ''降沙井面积
                jsjArea1 = jsjArea
                For Each id As Integer In colJSJ3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("71") Then
                ''设备基础面积
                sbjcArea1 = SBJCArea
                For Each id As Integer In colsbjc3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("51") Then
                ''暗沟面积
                trenchArea1 = trenchArea
                For Each id As Integer In colTrench3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            ' Rule "81" supplies jbqArea, which is the last minus term of both formula and result.
            If arrRule.Contains("81") Then
                ''集水或下翻不扣减底板面积
                jbqArea1 = jbqArea
                For Each id As Integer In colJBQ3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
        End If
        Dim areaFormula As String = ""
        ' The coefficient comes from BoardClass.GetBoardXS for curEle rather than from a
        ' parameter, and it is passed only to GetLDMAreaFormula; the result below is not
        ' multiplied by it.
        Call GetLDMAreaFormula(holeCollection, length, width, area, areaFormula, BoardClass.GetBoardXS(m_doc, m_app, curEle, False), MCCondition * 1000 * 1000)
        ' Terms run in the same order in formula and result, so each printed value matches one
        ' numeric term; here sbjc comes before trench, the reverse of CalcLdmTtVol.
        formula = areaFormula & holeFormula1 & poleFormula1 & "-" & CTDbl(jsjArea1 / 1000 / 1000) & "+" & CTDbl(doorArea1 / 1000 / 1000) & "-" & CTDbl(sbjcArea1 / 1000 / 1000) & "-" & CTDbl(trenchArea1 / 1000 / 1000) & "-" & CTDbl(jbqArea1 / 1000 / 1000)
        result = (area - subArea1 - poleArea1 - jsjArea1 + doorArea1 - sbjcArea1 - trenchArea1 - jbqArea1) / 1000 / 1000
        Call GetDedectionsCheckContent(curEle, colCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Follows the same flow as CalcLdmDcVol, but takes xs as a parameter and ignores rule "17".
    ''' Rule "16" only contributes check ids, and doorArea never enters the result or the formula.
    ''' </summary>
    Private Sub CalcLdmHttVol(area As Double, length As Double, width As Double, xs As Double, arrRule As ArrayList, ldmHole As Collection,
                              subArea As Double, holeFormula As String, poleArea As Double, poleFormula As String, colPole3DCheckId As Collection, doorArea As Double,
                              colMCDBC3DCheckId As Collection, jsjArea As Double, colJSJ3DCheckId As Collection, SBJCArea As Double,
                              colsbjc3DCheckId As Collection, trenchArea As Double, colTrench3DCheckId As Collection, jbqArea As Double,
                              colJBQ3DCheckId As Collection, MCCondition As Double, ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, countItem As String)
        Dim poleArea1 As Double = 0
        Dim subArea1 As Double = 0
        Dim poleFormula1 As String = String.Empty
        Dim holeFormula1 As String = String.Empty

        Dim jsjArea1 As Double = 0
        Dim jbqArea1 As Double = 0
        Dim trenchArea1 As Double = 0
        Dim sbjcArea1 As Double = 0
        Dim holeCollection As Collection = Nothing
        Dim colCheckId As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim wallCollection As Collection = Nothing
            Dim qjCollection As Collection = Nothing
            Dim gangjinCollection As Collection = Nothing
            If arrRule.Contains("3") Then
                '留洞面积
                holeCollection = ldmHole
                subArea1 = subArea
                holeFormula1 = holeFormula
            End If
            If arrRule.Contains("4") Then
                '柱-洞
                poleArea1 = poleArea
                poleFormula1 = poleFormula
                For Each id As Integer In colPole3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("5") Then
                ''实体墙
                wallCollection = colTwall
            End If
            If arrRule.Contains("6") Then
                ''轻墙
                qjCollection = colQwall
            End If
            AddTwoCollection(wallCollection, qjCollection, gangjinCollection)
            If arrRule.Contains("16") Then
                ''开洞面积
                For Each id As Integer In colMCDBC3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("50") Then
                ''降沙井面积
                jsjArea1 = jsjArea
                For Each id As Integer In colJSJ3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("71") Then
                ''设备基础面积
                sbjcArea1 = SBJCArea
                For Each id As Integer In colsbjc3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("51") Then
                ''暗沟面积
                trenchArea1 = trenchArea
                For Each id As Integer In colTrench3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("81") Then
                ''集水或下翻不扣减底板面积
                jbqArea1 = jbqArea
                For Each id As Integer In colJBQ3DCheckId
                    If Not colCheckId.Contains(id) Then
                        colCheckId.Add(id, id.ToString)
                    End If
                Next
            End If
        End If
        Dim holeAreaFormula As String = ""
        ' xs reaches only GetLDMAreaFormula; the result is the plain mm² sum divided by 1,000,000,
        ' e.g. area 8,000,000 minus an sbjcArea of 300,000 gives 7.7.
        Call GetLDMAreaFormula(holeCollection, length, width, area, holeAreaFormula, xs, MCCondition * 1000 * 1000)
        formula = holeAreaFormula & holeFormula1 & poleFormula1 & "-" & CTDbl(jsjArea1 / 1000 / 1000) & "-" & CTDbl(trenchArea1 / 1000 / 1000) & "-" & CTDbl(sbjcArea1 / 1000 / 1000) & "-" & CTDbl(jbqArea1 / 1000 / 1000)
        result = (area - subArea1 - poleArea1 - jsjArea1 - trenchArea1 - sbjcArea1 - jbqArea1) / 1000 / 1000
        ' calcResult receives only check content here, while the caller reads the area from the
        ' ByRef result and formula.
        Call GetDedectionsCheckContent(curEle, colCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
