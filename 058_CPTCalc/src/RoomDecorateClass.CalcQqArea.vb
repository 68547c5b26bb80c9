' Works out the area of a wall band that runs from lineDecoDownHeight up to lineDecoDownHeight
' plus qqHeight, and writes it into calcResult both as formula text and as a value in square
' metres. Rule entries in arrRule switch on optional deductions and additions. GetQQParam and
' GetQQArea first collect per-wall records and opening ids into arrQQ_HCBECH and qmcdClass. The
' base length-times-height area is then reduced or increased by each enabled rule in turn. Ids of
' the openings taken into account gather in colRemove, which goes to GetDedectionsCheckContent
' last.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports CommonLib
Imports CadLib
Imports Func
Imports ElevationLib
Imports BaseControlLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算墙裙面积
    ''' </summary>
    Private Sub CalcQqArea(ByVal wlist As Dictionary(Of GraphicsBlock, Collection), ByVal len As Double, ByVal rulePolePartLen1 As Double, ByVal arrRule As ArrayList, ByVal colCrossTJX As Collection, ByVal DedMcmPRECISION As Double,
            ByVal areaHoleCondition As Double, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal isQDorDE As Boolean)
        ' pole stays 0 unless the pole-side rule is present, so the base area uses len alone in
        ' that case.
        Dim pole As Double = 0
        Dim isIncludeBzsjk As Boolean = False
        Dim hasOtherMcd As Boolean = False
        Dim bzsjk_parm As Double = 0
        Dim bzsjkFormula As String = String.Empty
        Dim hasTyBigYzhk As Boolean = False '规则中是否有梯形y字槽垂壁部分
        Dim hasPole As Boolean = False '规则中是否有柱子侧面部分面积计算
        Dim colRuleStep As Collection = Nothing
        Dim colRuleRampway As Collection = Nothing
        ' Each flag below depends only on whether arrRule holds that entry; a Nothing or empty
        ' arrRule leaves every option off and both rule collections Nothing.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '获取方案中的规则项
            If arrRule.Contains(Prompt.P3) Then
                isIncludeBzsjk = True
            End If
            If arrRule.Contains(Prompt.P39) Then
                hasPole = True
            End If
            If arrRule.Contains("") Then
                hasOtherMcd = True
            End If
            If arrRule.Contains(Prompt.P11) Then
                colRuleStep = colStep
            End If
            If arrRule.Contains(Prompt.P10) Then
                colRuleRampway = colRampway
            End If
            If arrRule.Contains(Prompt.P2) Then
                hasTyBigYzhk = True
            End If
        End If

        ' The band's top and bottom are truncated to Integer, e.g. 100 + 1200 gives 1300 and 100;
        ' they use qqHeight as it stands before GetQQParam runs.
        Dim topBorderS As Integer = CInt(lineDecoDownHeight + qqHeight)
        Dim bottomBorderS As Integer = CInt(lineDecoDownHeight)
        Dim qmcdClass As New QM3DCheckIdClass
        Dim arrQQ_HCBECH As Collection = Nothing
        ' colRemove is keyed by the id's string form, so the Contains checks below keep each id
        ' once however many rules list it.
        Dim colRemove As New Collection

        ' arrQQ_HCBECH is Nothing until here and is read as a Collection afterwards, so the code
        ' needs this call to supply it; CInt(isQDorDE) passes -1 for True and 0 for False.
        GetQQParam(CurGraphy, wlist, hasPole, isIncludeBzsjk, hasOtherMcd, arrQQ_HCBECH, qmcdClass, CInt(isQDorDE), areaHoleCondition, qqHeight)

        Dim qqRampwayMCDarea As Double = 0
        Dim qqStepMCDarea As Double = 0
        Dim qqPoleMCDArea As Double = 0
        ' Step and rampway collections are Nothing unless their rules were found, which is how the
        ' rule choice reaches this area lookup.
        GetQQArea(curEle, colRuleStep, colRuleRampway, Nothing, qqStepMCDarea, qqRampwayMCDarea, qqPoleMCDArea, qmcdClass)

        ' Ids from qmcdClass are queued for the deduction check only for the rules that are
        ' switched on.
        If isIncludeBzsjk Then
            For Each id As Integer In qmcdClass.colMCD
                If Not colRemove.Contains(id) Then
                    colRemove.Add(id, id.ToString())
                End If
            Next
        End If
        If hasTyBigYzhk Then
            For Each id As Integer In qmcdClass.colTJX
                If Not colRemove.Contains(id) Then
                    colRemove.Add(id, id.ToString())
                End If
            Next
        End If
        Dim tjxMcdArea As Double = 0
        ' arrQQ_HCBECH holds one record of ten items per entry, starting at index 1; item i+2 is a
        ' height, so after this loop qqHeight holds the last record's height.
        For i = 1 To arrQQ_HCBECH.Count Step 10
            tjxMcdArea += CDbl(arrQQ_HCBECH(i + 1))
            qqHeight = arrQQ_HCBECH(i + 2)
        Next
        ' With the pole rule, the pole length is added to len in the base area and later
        ' multiplied by tjxHeight.
        If hasPole Then
            pole = rulePolePartLen1
            For Each id As Integer In qmcdClass.colPoleSide
                If Not colRemove.Contains(id) Then
                    colRemove.Add(id, id.ToString())
                End If
            Next
        End If

        ' Lengths are in millimetres and shown in metres; the step and rampway areas are divided
        ' twice by 1000 to show square metres.
        calcResult.formula = Prompt.P121 & CTDbl(len / 1000) & Prompt.P287 & CTDbl(pole / 1000) & Prompt.P115 &
            CTDbl(qqHeight / 1000) &
            bzsjkFormula & Prompt.P84 & CTDbl(qqStepMCDarea / 1000 / 1000) & Prompt.P85 & CTDbl(qqRampwayMCDarea / 1000 / 1000)
        ' For example, len 12000, pole 800 and qqHeight 1200 give 12800 × 1200 / 1000000 = 15.36
        ' m² before the step and rampway areas are subtracted.
        calcResult.result =
            (len + pole) * qqHeight / 1000 / 1000 -
            bzsjk_parm / 1000 / 1000 -
            qqRampwayMCDarea / 1000 / 1000 -
            qqStepMCDarea / 1000 / 1000
        ' Each record adds its i+6 text to the formula and subtracts its i+7 area. Its i+3
        ' collection of crossing items is sorted into three groups by type code.
        If isIncludeBzsjk Then
            Dim strPoleSide_1 = String.Empty
            Dim strPoleSide_other = String.Empty
            Dim poleSide_1_area = String.Empty
            Dim poleSide_2_area = String.Empty
            Dim otherPoleSide_area = String.Empty
            For i = 1 To arrQQ_HCBECH.Count Step 10
                ' len, qqHeight and colCrossTJX are overwritten per record here, so their earlier
                ' values are not used after this loop.
                len = arrQQ_HCBECH(i)
                tjxMcdArea = arrQQ_HCBECH(i + 1)
                qqHeight = CInt(arrQQ_HCBECH(i + 2))
                colCrossTJX = arrQQ_HCBECH(i + 3)
                otherPoleSide_area += arrQQ_HCBECH(i + 6)
                calcResult.result -= arrQQ_HCBECH(i + 7) / 1000 / 1000
                ' A record with no crossing items adds only a height term to the formula.
                If colCrossTJX.Count < 1 Then
                    calcResult.formula += Prompt.P62 & CTDbl(qqHeight / 1000) & Prompt.P179
                Else
                    Dim arrPoleSideCrossLen1() As Double = Nothing
                    Dim arrPoleSideCrossArea1() As Double = Nothing
                    Dim arrPoleSideCrossLen2() As Double = Nothing
                    Dim arrPoleSideCrossArea2() As Double = Nothing
                    Dim arrPoleSideCrossLen3() As Double = Nothing
                    Dim arrPoleSideCrossArea3() As Double = Nothing
                    ' Crossing items come in groups of five: bottom position, count or length,
                    ' extent, type code as text, and a height; bottom plus extent gives the item's
                    ' top.
                    For j As Integer = 1 To colCrossTJX.Count - 1 Step 5
                        Dim area As Integer = 0
                        ' Only items that overlap the band between bottomBorderS and topBorderS
                        ' count. The value IsCross leaves in area, times item j+1, is subtracted
                        ' in mm² scaled to m².
                        If BaseGraphy.IsCross(topBorderS, bottomBorderS, colCrossTJX(j) + colCrossTJX(j + 2), colCrossTJX(j), area) Then
                            ' Type "1" and type "2" each get their own array pair, and every other
                            ' code falls into the third pair; arrays grow by one slot per hit
                            ' through ReDim Preserve.
                            If colCrossTJX(j + 3) = "1" Then
                                If arrPoleSideCrossLen1 Is Nothing Then
                                    ReDim arrPoleSideCrossLen1(0)
                                    ReDim arrPoleSideCrossArea1(0)
                                Else
                                    ReDim Preserve arrPoleSideCrossLen1(arrPoleSideCrossLen1.Length)
                                    ReDim Preserve arrPoleSideCrossArea1(arrPoleSideCrossArea1.Length)
                                End If
                                arrPoleSideCrossLen1(arrPoleSideCrossLen1.Length - 1) = CInt(colCrossTJX(j + 1))
                                arrPoleSideCrossArea1(arrPoleSideCrossArea1.Length - 1) = area
                                calcResult.result -= area * CInt(colCrossTJX(j + 1)) / 1000 / 1000
                            ElseIf colCrossTJX(j + 3) = "2" Then
                                If arrPoleSideCrossLen2 Is Nothing Then
                                    ReDim arrPoleSideCrossLen2(0)
                                    ReDim arrPoleSideCrossArea2(0)
                                Else
                                    ReDim Preserve arrPoleSideCrossLen2(arrPoleSideCrossLen2.Length)
                                    ReDim Preserve arrPoleSideCrossArea2(arrPoleSideCrossArea2.Length)
                                End If
                                arrPoleSideCrossLen2(arrPoleSideCrossLen2.Length - 1) = CInt(colCrossTJX(j + 1))
                                arrPoleSideCrossArea2(arrPoleSideCrossArea2.Length - 1) = area
                                calcResult.result -= area * CInt(colCrossTJX(j + 1)) / 1000 / 1000
                            Else
                                If arrPoleSideCrossLen3 Is Nothing Then
                                    ReDim arrPoleSideCrossLen3(0)
                                    ReDim arrPoleSideCrossArea3(0)
                                Else
                                    ReDim Preserve arrPoleSideCrossLen3(arrPoleSideCrossLen3.Length)
                                    ReDim Preserve arrPoleSideCrossArea3(arrPoleSideCrossArea3.Length)
                                End If
                                arrPoleSideCrossLen3(arrPoleSideCrossLen3.Length - 1) = CInt(colCrossTJX(j + 1))
                                arrPoleSideCrossArea3(arrPoleSideCrossArea3.Length - 1) = area
                                calcResult.result -= area * CInt(colCrossTJX(j + 1)) / 1000 / 1000
                            End If
                        End If
                    Next
                    ' The texts from ReturnFormula build up across all records before they are
                    ' wrapped into groups below.
                    poleSide_1_area += ReturnFormula(arrPoleSideCrossLen1, arrPoleSideCrossArea1)
                    poleSide_2_area += ReturnFormula(arrPoleSideCrossLen2, arrPoleSideCrossArea2)
                    strPoleSide_other += ReturnFormula(arrPoleSideCrossLen3, arrPoleSideCrossArea3)
                End If
            Next
            ' The Length check guards Substring, which drops the last character of the accumulated
            ' text before the closing prompt is added.
            If poleSide_1_area.Length > 0 Then
                strPoleSide_1 += Prompt.P119 & poleSide_1_area.Substring(0, poleSide_1_area.Length - 1) & Prompt.P264
            End If
            If poleSide_2_area.Length > 0 Then
                strPoleSide_1 += Prompt.P63 & poleSide_2_area.Substring(0, poleSide_2_area.Length - 1) & Prompt.P264
            End If
            If strPoleSide_other.Length > 0 Then
                strPoleSide_1 += Prompt.P209 & strPoleSide_other.Substring(0, strPoleSide_other.Length - 1) & Prompt.P264
            End If
            calcResult.formula += strPoleSide_1 & otherPoleSide_area
            ' A formula that now starts with "+" has that first character removed.
            If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = "+" Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If
        End If
        ' Item i+4 of every record is summed, and pole × tjxHeight is added, e.g. 800 × 150 =
        ' 120000 mm² or 0.12 m². That total is shown and subtracted.
        If hasTyBigYzhk Then
            Dim newRuleTjxAreas As Double = 0
            For i = 1 To arrQQ_HCBECH.Count Step 10
                newRuleTjxAreas += arrQQ_HCBECH(i + 4)
            Next
            calcResult.formula += Prompt.P21 & CTDbl((newRuleTjxAreas + pole * tjxHeight) / 1000 / 1000)
            calcResult.result -= (newRuleTjxAreas + pole * tjxHeight) / 1000 / 1000
        End If

        ' Here the record's i+9 area is added back and its i+8 text is appended. Crossing items
        ' then add side strips of depth _mid.
        If hasOtherMcd Then
            Dim mcdPrompt = Prompt.P128
            Dim arrOtherMcd_Form = String.Empty
            For i = 1 To arrQQ_HCBECH.Count Step 10
                Dim Form_1 = String.Empty
                Dim Form_2 = String.Empty
                Dim Form_other = String.Empty
                Dim isOhterMcd As Boolean = False
                ' OtherMcd_Height comes from item i+5 of the record and is compared with each
                ' crossing item's own height.
                Dim OtherMcd_Height As Double = arrQQ_HCBECH(i + 5)
                colCrossTJX = arrQQ_HCBECH(i + 3)
                arrOtherMcd_Form += arrQQ_HCBECH(i + 8)
                calcResult.result += arrQQ_HCBECH(i + 9) / 1000 / 1000
                ' isOhterMcd is set at the end of the first pass that gets past the _mid check, so
                ' the loop handles crossing items only up to and including that one.
                For j = 1 To colCrossTJX.Count - 1 Step 5
                    If isOhterMcd Then
                        Exit For
                    End If
                    Dim _area As Integer = 0
                    Dim _height As Double = colCrossTJX(j + 4)
                    ' _mid is half the height difference, e.g. (2100 − 1500) / 2 = 300; an item
                    ' taller than OtherMcd_Height gives a negative _mid and is skipped.
                    Dim _mid = (OtherMcd_Height - _height) / 2
                    If _mid < 0 Then
                        Continue For
                    End If
                    ' The bottom of the band is raised by tjxHeight for this test, and type codes
                    ' "3", "10" and "9" are left out.
                    If BaseGraphy.IsCross(topBorderS, CInt(bottomBorderS + tjxHeight), CInt(colCrossTJX(j)) + CInt(colCrossTJX(j + 2)), colCrossTJX(j), _area) AndAlso
                        Not colCrossTJX(j + 3) = "3" AndAlso Not colCrossTJX(j + 3) = "10" AndAlso Not colCrossTJX(j + 3) = "9" Then
                        If colCrossTJX(j + 3) = "2" Then
                            ' When the item's top is below topBorderS, its length is added to two
                            ' side extents; otherwise only the two side extents count, as in the
                            ' Else branch.
                            If topBorderS > CInt(colCrossTJX(j)) + CInt(colCrossTJX(j + 2)) Then
                                Form_1 += Prompt.P244 + CTDbl(colCrossTJX(j + 1) / 1000) + "" + CTDbl(_area / 1000) + Prompt.P169 & CTDbl(_mid / 1000) & "+"
                                ' For example, length 600, area 100 and _mid 300 give (600 + 200)
                                ' × 300 = 240000 mm², which adds 0.24 m².
                                calcResult.result += (colCrossTJX(j + 1) + _area * 2) * _mid / 1000 / 1000
                            Else
                                Form_1 = Form_1 & Prompt.P500 & CTDbl(_area / 1000) & Prompt.P169 & CTDbl(_mid / 1000) & "+"
                                calcResult.result += _area * 2 * _mid / 1000 / 1000
                            End If
                        ElseIf colCrossTJX(j + 3) = "1" Then
                            If topBorderS > CInt(colCrossTJX(j)) + CInt(colCrossTJX(j + 2)) Then
                                Form_2 += Prompt.P244 + CTDbl(colCrossTJX(j + 1) / 1000) + "+" + CTDbl(_area / 1000) + "" & CTDbl(_mid / 1000) & "+"
                                calcResult.result += (colCrossTJX(j + 1) + _area) * 2 * _mid / 1000 / 1000
                            Else
                                Form_2 += Prompt.P244 + CTDbl(colCrossTJX(j + 1) / 1000) + "" + CTDbl(_area / 1000) + Prompt.P169 & CTDbl(_mid / 1000) & "+"
                                calcResult.result += (colCrossTJX(j + 1) + _area * 2) * _mid / 1000 / 1000
                            End If
                        ElseIf colCrossTJX(j + 3) = "4" Then
                            ' For type "4", the formula shape depends first on whether the item's
                            ' bottom lies above lineDecoDownHeight, and then on the same top test
                            ' as the other types.
                            If colCrossTJX(j) > lineDecoDownHeight Then
                                If topBorderS > CInt(colCrossTJX(j)) + CInt(colCrossTJX(j + 2)) Then
                                    Form_other += Prompt.P244 + CTDbl(colCrossTJX(j + 1) / 1000) + "+" + CTDbl(_area / 1000) + "" & CTDbl(_mid / 1000) & "+"
                                    calcResult.result += (colCrossTJX(j + 1) + _area) * 2 * _mid / 1000 / 1000
                                Else
                                    Form_other += Prompt.P244 + CTDbl(colCrossTJX(j + 1) / 1000) + "" + CTDbl(_area / 1000) + Prompt.P169 & CTDbl(_mid / 1000) & "+"
                                    calcResult.result += (colCrossTJX(j + 1) + _area * 2) * _mid / 1000 / 1000
                                End If
                            Else
                                If topBorderS > CInt(colCrossTJX(j)) + CInt(colCrossTJX(j + 2)) Then
                                    Form_other += Prompt.P244 + CTDbl(colCrossTJX(j + 1) / 1000) + "" + CTDbl(_area / 1000) + Prompt.P169 & CTDbl(_mid / 1000) & "+"
                                    calcResult.result += (colCrossTJX(j + 1) + _area * 2) * _mid / 1000 / 1000
                                Else
                                    Form_other = Form_other & Prompt.P500 & CTDbl(_area / 1000) & Prompt.P169 & CTDbl(_mid / 1000) & "+"
                                    calcResult.result += _area * 2 * _mid / 1000 / 1000
                                End If
                            End If
                        End If
                    End If
                    ' These group texts are appended inside the item loop, with their trailing "+"
                    ' cut off, right after the item that ends the loop.
                    If Form_2.Length > 0 Then
                        mcdPrompt += "" & Form_2.Substring(0, Form_2.Length - 1) & Prompt.P264
                    End If
                    If Form_1.Length > 0 Then
                        mcdPrompt += "" & Form_1.Substring(0, Form_1.Length - 1) & Prompt.P264
                    End If
                    If Form_other.Length > 0 Then
                        mcdPrompt += "" & Form_other.Substring(0, Form_other.Length - 1) & Prompt.P264
                    End If
                    isOhterMcd = True
                Next
            Next
            ' The collected prompt and record texts close the formula under a single heading and
            ' terminator.
            calcResult.formula += Prompt.P129 & mcdPrompt & arrOtherMcd_Form & Prompt.P264
        End If

        ' colRemove holds the ids from every enabled rule, and it is passed with calcResult so the
        ' deduction check sees the final result and formula.
        GetDedectionsCheckContent(curEle, colRemove, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
