' Computes a strip area for a room as a number in calcResult.result and a readable text in
' calcResult.formula. The base is (wall length plus side length) times height, less a passed-in
' area. Openings that cross each wall segment are then subtracted, and under a second rule, strips
' beside the openings are added back. Rule texts found in arrRule switch each step on. The ids of
' the deducted openings and side faces are collected in one keyed collection, which is handed to
' GetDedectionsCheckContent at the end.
Imports Autodesk.Revit.UI
Imports CPTCalc.ElevationLib
Imports CPTCalc.ProCommand
Imports CptLib


Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' 计算踢脚线面积
    ''' </summary>
    ''' <param name="TJXParam"></param>
    ''' <param name="len"></param>
    ''' <param name="footLineHeight"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="mlcArea"></param>
    ''' <param name="mlcFormula"></param>
    ''' <param name="polePartLen"></param>
    ''' <param name="QM3DCheckIdClass"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    Private Sub CalcTjxArea(ByVal TJXParam As Collection, ByVal len As Double, ByVal footLineHeight As Double,
                            ByVal arrRule As ArrayList, ByVal mlcArea As Double, ByVal mlcFormula As String, ByVal polePartLen As Double,
                            ByVal QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' sideLen and subMjLen stay 0 unless their rules are present, so by default only len times
        ' footLineHeight is counted.
        Dim sideLen As Double = 0.0#
        Dim canDedection As Boolean = False
        Dim subMjLen As Double = 0
        Dim subMjFormula As String = String.Empty

        Dim canDedectionGkd As Boolean = False

        ' Keys are the id text. Collection.Add throws on a duplicate key, so each Add below is
        ' guarded by Contains.
        Dim colDedSide As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' This one rule enables both subtracting mlcArea and the per-opening deduction loop
            ' further down.
            If arrRule.Contains(BeginText(4690)) Then
                canDedection = True

                subMjLen = mlcArea
                subMjFormula = mlcFormula

                For Each 门洞编号 As Integer In QM3DCheckIdClass.colMCD
                    Dim str1 As String = 门洞编号
                    If colDedSide.Contains(str1) = False Then
                        colDedSide.Add(门洞编号, 门洞编号.ToString)
                    End If
                Next
            End If

            ' This only sets a flag. The add-back loop runs later, after the deductions.
            If arrRule.Contains(BeginText(16294)) Then
                canDedectionGkd = True
            End If

            ' With this rule, polePartLen is added to the length, and the colPoleSide ids join
            ' colDedSide after the colMCD ids.
            If arrRule.Contains(BeginText(5272)) Then
                sideLen = polePartLen
                For Each 内庭编号 As Integer In QM3DCheckIdClass.colPoleSide
                    Dim str1 As String = 内庭编号
                    If colDedSide.Contains(str1) = False Then
                        colDedSide.Add(内庭编号, 内庭编号.ToString)
                    End If
                Next
            End If
        End If

        ' subMjFormula is empty when rule BeginText(4690) is absent, so the formula then ends
        ' after the height term.
        calcResult.formula = BeginText(4750) & CTDbl(len / 1000) & BeginText(5312) & CTDbl(sideLen / 1000) & BeginText(16306) & CTDbl(footLineHeight / 1000) & subMjFormula

        ' Example: len 3000, sideLen 200, footLineHeight 100 gives 3200*100/1000/1000 = 0.32;
        ' subtracting mlcArea 10000 (0.01) leaves 0.31.
        calcResult.result = (len + sideLen) * footLineHeight / 1000 / 1000
        calcResult.result = calcResult.result - subMjLen / 1000 / 1000

        If canDedection = True Then
            Dim strDKDZ As String = String.Empty
            Dim strDKVZ As String = String.Empty

            ' TJXParam is a flat list of ten-item records, and i is the 1-based start of each one.
            ' Offset +3 is a span length, +4 the opening collection, +5 a height and +6 the span
            ' start.
            For i As Integer = 1 To TJXParam.Count Step 10
                Dim colDK As Collection = TJXParam(i + 4)
                If colDK.Count < 1 Then Continue For

                Dim arrMw() As Double = Nothing
                Dim arrMh() As Double = Nothing
                Dim arrMdz() As Double = Nothing
                Dim arrMdv() As Double = Nothing

                ' colDK is a flat list of seven-item records. Offset +2 is the width, +4 the type
                ' text, and +6 a length read in the add-back loop.
                For dDk As Integer = 1 To colDK.Count Step 7
                    Dim dkAreaLen As Integer = 0

                    ' The segment runs from TJXParam(i+6) to that plus TJXParam(i+3). dkAreaLen
                    ' holds whatever value IsCross leaves in it.
                    If BaseGraphy.IsCross(TJXParam(i + 6) + TJXParam(i + 3), TJXParam(i + 6), colDK(dDk), colDK(dDk + 1), dkAreaLen) = True Then
                        If colDK(dDk + 4) = BeginText(6718) OrElse colDK(dDk + 4) = BeginText(6724) Then

                            If arrMw Is Nothing Then
                                ReDim arrMw(0)
                                ReDim arrMh(0)
                            Else
                                ' Both arrays in a pair grow by one together, so ReturnFormula
                                ' always receives equal-length width/value arrays.
                                ReDim Preserve arrMw(arrMw.Length), arrMh(arrMh.Length)
                            End If

                            arrMw(arrMw.Length - 1) = CInt(colDK(dDk + 2))
                            arrMh(arrMh.Length - 1) = dkAreaLen
                        ElseIf colDK(dDk + 4) = BeginText(6828) Then
                            If arrMdz Is Nothing Then
                                ReDim arrMdz(0)
                                ReDim arrMdv(0)
                            Else
                                ReDim Preserve arrMdz(arrMdz.Length), arrMdv(arrMdv.Length)
                            End If

                            arrMdz(arrMdz.Length - 1) = CInt(colDK(dDk + 2))
                            arrMdv(arrMdv.Length - 1) = dkAreaLen
                        End If

                        ' This subtraction applies to every crossing opening, including types
                        ' outside the two branches above; those only stay out of the formula text.
                        ' Example: dkAreaLen 100, width 900 subtracts 0.1*0.9 = 0.09.
                        calcResult.result -= (dkAreaLen / 1000 * CDbl(colDK(dDk + 2) / 1000))
                    End If
                Next

                ' An array stays Nothing when the segment had no crossing opening of that kind.
                strDKDZ &= ReturnFormula(arrMw, arrMh)
                strDKVZ &= ReturnFormula(arrMdz, arrMdv)
            Next


            ' Substring drops the last character of the accumulated text. The Length check keeps
            ' an empty string from reaching Substring(0, -1).
            If strDKDZ.Length > 0 Then strDKDZ = BeginText(5996) & strDKDZ.Substring(0, strDKDZ.Length - 1) & BeginText(5344)
            If strDKVZ.Length > 0 Then strDKVZ = BeginText(5982) & strDKVZ.Substring(0, strDKVZ.Length - 1) & BeginText(5344)
            calcResult.formula = calcResult.formula & strDKDZ & strDKVZ
        End If

        If canDedectionGkd = True Then
            Dim strGKD As String = BeginText(13518)

            For i As Integer = 1 To TJXParam.Count Step 10
                Dim strGkdMw As String = String.Empty
                Dim strGkdMh As String = String.Empty
                Dim strGkdMdz As String = String.Empty
                Dim tjxHeight As Double = TJXParam(i + 5)
                Dim colDK As Collection = TJXParam(i + 4)

                ' The bound Count - 1 still visits each record start 1, 8, 15 and so on; an empty
                ' colDK skips the loop.
                For dDk As Integer = 1 To colDK.Count - 1 Step 7
                    Dim dkAreaLen As Integer = 0

                    Dim dkLen As Double = colDK(dDk + 6)
                    ' Half of the strip height left over beyond the opening's +6 length. Example:
                    ' tjxHeight 240, dkLen 200 gives 20. A negative result skips that opening.
                    Dim mdAreaLen As Double = (tjxHeight - dkLen) / 2
                    If mdAreaLen < 0 Then Continue For

                    ' Unlike the deduction loop, the span passed for the opening is its +1 value
                    ' plus its +3 value, back to its +1 value.
                    If BaseGraphy.IsCross(TJXParam(i + 6) + TJXParam(i + 3), TJXParam(i + 6), CInt(colDK(dDk + 1)) + CInt(colDK(dDk + 3)), colDK(dDk + 1), dkAreaLen) = True Then
                        ' Openings of these three types get no add-back at all.
                        If colDK(dDk + 4) <> BeginText(6840) AndAlso colDK(dDk + 4) <> BeginText(6884) AndAlso colDK(dDk + 4) <> BeginText(6876) Then

                            If colDK(dDk + 4) = BeginText(6828) Then
                                ' When the segment end lies beyond the opening end, the width plus
                                ' two sides are added back; otherwise only two sides are. Example:
                                ' width 900, dkAreaLen 100, mdAreaLen 20 gives
                                ' (900+200)*20/1000/1000 = 0.022.
                                If TJXParam(i + 6) + TJXParam(i + 3) > CInt(colDK(dDk + 1)) + CInt(colDK(dDk + 3)) Then
                                    strGkdMdz += BeginText(6744) & Me.AddZero(colDK(dDk + 2) / 1000) & BeginText(16322) & CTDbl(dkAreaLen / 1000) & BeginText(15150) & CTDbl(mdAreaLen / 1000) & BeginText(4908)
                                    calcResult.result += (colDK(dDk + 2) + dkAreaLen * 2) * mdAreaLen / 1000 / 1000
                                Else
                                    strGkdMdz += BeginText(16336) & CTDbl(dkAreaLen / 1000) & BeginText(15150) & CTDbl(mdAreaLen / 1000) & BeginText(4908)
                                    calcResult.result += dkAreaLen * 2 * mdAreaLen / 1000 / 1000
                                End If
                            ElseIf colDK(dDk + 4) = BeginText(6718) Then
                                If TJXParam(i + 6) + TJXParam(i + 3) > CInt(colDK(dDk + 1)) + CInt(colDK(dDk + 3)) Then
                                    strGkdMw += BeginText(6744) & Me.AddZero(colDK(dDk + 2) / 1000) & BeginText(4908) & CTDbl(dkAreaLen / 1000) & BeginText(16348) & CTDbl(mdAreaLen / 1000) & BeginText(4908)
                                    ' In this form, both width and dkAreaLen are doubled:
                                    ' (900+100)*2*20 gives 0.04 for the numbers above.
                                    calcResult.result += (colDK(dDk + 2) + dkAreaLen) * 2 * mdAreaLen / 1000 / 1000
                                Else
                                    strGkdMw += BeginText(6744) & Me.AddZero(colDK(dDk + 2) / 1000) & BeginText(16322) & CTDbl(dkAreaLen / 1000) & BeginText(15150) & CTDbl(mdAreaLen / 1000) & BeginText(4908)
                                    calcResult.result += (colDK(dDk + 2) + dkAreaLen * 2) * mdAreaLen / 1000 / 1000
                                End If
                            ElseIf colDK(dDk + 4) = BeginText(6724) Then
                                ' lineDecoDownHeight is a class field. Openings whose +1 value
                                ' exceeds it follow the 6718-style rules; the others follow the
                                ' 6828-style rules.
                                If colDK(dDk + 1) > lineDecoDownHeight Then
                                    If TJXParam(i + 6) + TJXParam(i + 3) > CInt(colDK(dDk + 1)) + CInt(colDK(dDk + 3)) Then
                                        strGkdMh += BeginText(6744) & Me.AddZero(colDK(dDk + 2) / 1000) & BeginText(4908) & CTDbl(dkAreaLen / 1000) & BeginText(16348) & CTDbl(mdAreaLen / 1000) & BeginText(4908)
                                        calcResult.result += (colDK(dDk + 2) + dkAreaLen) * 2 * mdAreaLen / 1000 / 1000
                                    Else
                                        strGkdMh += BeginText(6744) & Me.AddZero(colDK(dDk + 2) / 1000) & BeginText(16322) & CTDbl(dkAreaLen / 1000) & BeginText(15150) & CTDbl(mdAreaLen / 1000) & BeginText(4908)
                                        calcResult.result += (colDK(dDk + 2) + dkAreaLen * 2) * mdAreaLen / 1000 / 1000
                                    End If
                                Else
                                    If TJXParam(i + 6) + TJXParam(i + 3) > CInt(colDK(dDk + 1)) + CInt(colDK(dDk + 3)) Then
                                        strGkdMh += BeginText(6744) & Me.AddZero(colDK(dDk + 2) / 1000) & BeginText(16322) & CTDbl(dkAreaLen / 1000) & BeginText(15150) & CTDbl(mdAreaLen / 1000) & BeginText(4908)
                                        calcResult.result += (colDK(dDk + 2) + dkAreaLen * 2) * mdAreaLen / 1000 / 1000
                                    Else
                                        strGkdMh += BeginText(16336) & CTDbl(dkAreaLen / 1000) & BeginText(15150) & CTDbl(mdAreaLen / 1000) & BeginText(4908)
                                        calcResult.result += dkAreaLen * 2 * mdAreaLen / 1000 / 1000
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' Each segment appends its own groups, so strGKD holds one block per segment in
                ' TJXParam order.
                If strGkdMw.Length > 0 Then strGKD &= BeginText(16370) & strGkdMw.Substring(0, strGkdMw.Length - 1) & BeginText(5344)
                If strGkdMdz.Length > 0 Then strGKD &= BeginText(16384) & strGkdMdz.Substring(0, strGkdMdz.Length - 1) & BeginText(5344)
                If strGkdMh.Length > 0 Then strGKD &= BeginText(16398) & strGkdMh.Substring(0, strGkdMh.Length - 1) & BeginText(5344)
            Next

            ' The prefix from BeginText(13518) is appended even when no segment added anything.
            calcResult.formula &= BeginText(14792) & strGKD & BeginText(5344)
        End If

        ' This runs whether or not any rule matched, so colDedSide may be empty when passed.
        GetDedectionsCheckContent(curEle, colDedSide, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
