' Shared geometry and formatting helpers for drawing commands. They cover distances, offset corner
' points where two lines, a line and an arc, or two arcs meet, arc end points and segment sizes,
' text bounds, and number-to-text formatting. The corner routines follow one pattern: each takes
' the two elements meeting at the corner cPT and one offset distance for each. Each then offsets
' the elements with MoveByCross or by changing a radius, intersects the offset elements, and picks
' one candidate by angle or side tests, writing it to the ByRef rPT. GetCrossPt and GetArcLinePt
' build candidates for the line and line-arc routines, and GetNearPt decides which arc end touches
' the corner. CTDbl rounds a value to three decimals and hands the text to ClearXSLPart to drop
' trailing zeros.
Partial Public Class ComponentMath
#Region "绘图命令相关常用函数"

    ''' <summary>
    ''' 计算两点间距离
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function CalcDistance(ByVal pt1 As CadLib.PointDouble, _
                           ByVal pt2 As CadLib.PointDouble) As Double
        ' Plain Euclidean distance: for (0,0) and (3,4) the differences are -3 and -4 and the
        ' result is 5. The squares drop the sign, so argument order does not matter.
        Dim xdist As Double
        Dim ydist As Double
        xdist = pt1.X - pt2.X
        ydist = pt1.Y - pt2.Y
        Return Math.Sqrt(xdist * xdist + ydist * ydist)
        '用X,Y值计算两点的距离
    End Function
    ''' <summary>
    ''' Same formula as the point overload, for callers holding raw coordinates.
    ''' </summary>
    Public Overloads Shared Function CalcDistance(ByVal x1 As Double, ByVal y1 As Double, _
                       ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim xdist As Double
        Dim ydist As Double
        xdist = x1 - x2
        ydist = y1 - y2
        Return Math.Sqrt(xdist * xdist + ydist * ydist)
        '用X,Y值计算两点的距离
    End Function

    ''' <summary>
    ''' 获取点到直线的距离
    ''' </summary>
    ''' <param name="Linept1"></param>
    ''' <param name="Linept2"></param>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPtToLine(ByVal Linept1 As CadLib.PointDouble, _
                          ByVal Linept2 As CadLib.PointDouble, _
                          ByVal pt As CadLib.PointDouble) As Double
        ' Ends less than 1 unit apart in X are treated as an exactly vertical line, so the
        ' distance is just the X gap to Linept1.
        If Math.Abs(Linept1.X - Linept2.X) < 1 Then Return Math.Abs(pt.X - Linept1.X)
        ' Likewise, ends less than 1 unit apart in Y count as a horizontal line and only the Y gap
        ' is returned.
        If Math.Abs(Linept1.Y - Linept2.Y) < 1 Then Return Math.Abs(pt.Y - Linept1.Y)
        ' General case: (k2, k1) is the line direction and the numerator is its cross product with
        ' the vector from Linept1 to pt; dividing by the direction length gives the perpendicular
        ' distance. Example: line (0,0)-(10,10) and pt (10,0) give k1 = k2 = -10, numerator 100,
        ' result 100/sqrt(200) ≈ 7.07.
        Dim k1 As Double = Linept1.Y - Linept2.Y
        Dim k2 As Double = Linept1.X - Linept2.X
        Return Math.Abs(k1 * pt.X - k2 * pt.Y - k1 * Linept1.X + k2 * Linept1.Y) / Math.Sqrt(k1 * k1 + k2 * k2)
    End Function

    ''' <summary>
    ''' Treats the first two characters as a shape prefix (矩形, 异形 or 圆形) and the rest as the size.
    ''' Two items match when they are equal, when both carry a prefix and their sizes match, or when
    ''' only one carries a prefix and its size equals the other whole string. Example: 矩形300 and
    ''' 圆形300 match, and 矩形300 matches 300.
    ''' </summary>
    Public Shared Function IsSameCountItem(ByVal countItem1 As String, ByVal countItem2 As String) As Boolean
        If countItem1 = countItem2 Then Return True
        ' These length checks keep Substring(0, 2) in range; a pair that is not identical and has
        ' a too-short item is a mismatch.
        If countItem1.Length < 2 OrElse countItem2.Length <= 2 Then Return False
        Dim type1 As String = countItem1.Substring(0, 2)
        Dim size1 As String = countItem1.Substring(2, countItem1.Length - 2)
        Dim type2 As String = countItem2.Substring(0, 2)
        Dim size2 As String = countItem2.Substring(2, countItem2.Length - 2)

        If type1 = "矩形" Or type1 = "异形" Or type1 = "圆形" Then
            If type2 = "矩形" Or type2 = "异形" Or type2 = "圆形" Then
                ' When both carry a prefix but the sizes differ, control leaves the If blocks and
                ' the function returns the Boolean default, False.
                If size1 = size2 Then Return True
            Else
                If size1 = countItem2 Then Return True Else Return False
            End If
        Else
            If type2 = "矩形" Or type2 = "异形" Or type2 = "圆形" Then
                If size2 = countItem1 Then Return True Else Return False
            Else
                ' Neither item has a listed prefix and they already differed, so they cannot
                ' match.
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the corner of two offset lines. The line from sPT to the shared corner cPT is offset
    ''' by sDist, and the line from dPT to cPT by dDist.
    ''' </summary>
    Public Shared Sub GetLineLineIntOutPt(ByVal sPT As CadLib.PointDouble, ByVal sDist As Double, ByVal dPT As CadLib.PointDouble, _
                                       ByVal dDist As Double, ByVal cPT As CadLib.PointDouble, ByRef rPT As CadLib.PointDouble)

        ' rPT starts as a new point, and the parallel case with unequal offsets exits leaving it
        ' so.
        rPT = New CadLib.PointDouble
        Dim B1 As Double = GetLineAngle(sPT, cPT)
        Dim B2 As Double = GetLineAngle(dPT, cPT)
        Dim rB As Double
        Dim cPT1, cPT2 As CadLib.PointDouble
        ' Lines within 1 degree of the same or opposite direction give no usable intersection.
        ' Then a corner exists only when both offsets are equal, and it is cPT moved across the
        ' first line by sDist on the side chosen by an angle test.
        If Math.Abs(B1 - B2) < 1 Or Math.Abs(Math.Abs(B1 - B2) - 180) < 1 Then
            If sDist <> dDist Then Exit Sub

            rB = 0
            If B1 > B2 Then
                cPT1 = sPT
                cPT2 = cPT
                MoveByCross(cPT1, cPT2, sDist)
                ' rB is the angle from the moved corner to cPT. In this branch a value strictly
                ' between B2 and B1 sends the result to the -sDist side; otherwise the +sDist
                ' point stands.
                rB = GetLineAngle(cPT2, cPT)
                If (rB > B2) And (rB < B1) Then
                    cPT1 = sPT
                    cPT2 = cPT
                    MoveByCross(cPT1, cPT2, -sDist)
                    rPT = cPT2
                    Exit Sub
                End If
                rPT = cPT2
                Exit Sub
            Else
                cPT1 = sPT
                cPT2 = cPT
                MoveByCross(cPT1, cPT2, sDist)
                ' In this branch the rule is reversed: rB strictly between B1 and B2 keeps the
                ' +sDist point, and anything else takes the -sDist point.
                rB = GetLineAngle(cPT2, cPT)
                If (rB > B1) And (rB < B2) Then
                    rPT = cPT2 : Exit Sub
                Else
                    cPT1 = sPT
                    cPT2 = cPT
                    MoveByCross(cPT1, cPT2, -sDist)
                    rPT = cPT2
                    Exit Sub
                End If
            End If
        End If

        '如下：
        If (sDist = 0 AndAlso dDist = 0) Then

            ' With no offset on either line the corner itself is the answer; this test only runs
            ' once the parallel case is ruled out.
            rPT = cPT

            Exit Sub

        End If

        If sDist = 0 Then
            Dim DA, cDist As Double

            DA = GetTowLinesAngle(sPT, dPT, cPT)
            ' Only the second line is offset, so the result stays on the first line's direction
            ' through cPT. A point at distance dDist from the second line lies dDist / sin(angle)
            ' from cPT along the first: at 90 degrees dDist 10 gives 10, at 30 degrees it gives
            ' 20. The angle is treated as degrees.
            cDist = dDist / Math.Sin((DA / 180) * Math.PI)
            rPT = GetExtendPt(cPT, GetLineAngle(sPT, cPT), cDist)
            Exit Sub
        End If
        ' Mirror case: only the first line is offset, so the point slides along the second line's
        ' direction by sDist / sin(angle).
        If dDist = 0 Then
            Dim DA, cDist As Double
            DA = GetTowLinesAngle(sPT, dPT, cPT)
            cDist = sDist / Math.Sin((DA / 180) * Math.PI)
            rPT = GetExtendPt(cPT, GetLineAngle(dPT, cPT), cDist)
            Exit Sub
        End If
        ' General case: each sign pair of the two offsets gives one candidate corner, one per side
        ' combination of the two lines.
        Dim ptA As CadLib.PointDouble = Func.ComponentMath.GetCrossPt(sPT, sDist, dPT, dDist, cPT)
        Dim ptB As CadLib.PointDouble = Func.ComponentMath.GetCrossPt(sPT, sDist, dPT, -dDist, cPT)
        Dim ptC As CadLib.PointDouble = Func.ComponentMath.GetCrossPt(sPT, -sDist, dPT, dDist, cPT)
        Dim ptD As CadLib.PointDouble = Func.ComponentMath.GetCrossPt(sPT, -sDist, dPT, -dDist, cPT)
        Dim DBA As Double, Dt As CadLib.PointDouble
        ' When the angle sPT-cPT-dPT from GetTowLinesAngle exceeds 180, both reference points are
        ' replaced via GetExtendPt(…, cPT, 100) and swapped, so the scan below measures from the
        ' other line. The candidates were already computed and are not affected.
        If GetTowLinesAngle(sPT, dPT, cPT) > 180 Then
            sPT = GetExtendPt(sPT, cPT, 100)
            dPT = GetExtendPt(dPT, cPT, 100)
            Dt = sPT : sPT = dPT : dPT = Dt
        End If
        ' Keeps the candidate with the smallest angle from sPT about cPT; on a tie the earlier one
        ' in the order A, B, C, D stays.
        DBA = GetTowLinesAngle(sPT, ptA, cPT) : rPT = ptA
        If DBA > GetTowLinesAngle(sPT, ptB, cPT) Then DBA = GetTowLinesAngle(sPT, ptB, cPT) : rPT = ptB
        If DBA > GetTowLinesAngle(sPT, ptC, cPT) Then DBA = GetTowLinesAngle(sPT, ptC, cPT) : rPT = ptC
        If DBA > GetTowLinesAngle(sPT, ptD, cPT) Then DBA = GetTowLinesAngle(sPT, ptD, cPT) : rPT = ptD
    End Sub

    ''' <summary>
    ''' Same steps as GetLineLineIntOutPt but with Integer offsets, so fractional distances cannot
    ''' be passed; the divisions by sine still produce Double.
    ''' </summary>
    Public Shared Sub GetLineLineMidPt(ByVal sPT As CadLib.PointDouble, ByVal sDist As Integer, ByVal dPT As CadLib.PointDouble, _
                                       ByVal dDist As Integer, ByVal cPT As CadLib.PointDouble, ByRef rPT As CadLib.PointDouble)

        rPT = New CadLib.PointDouble
        Dim B1 As Double = GetLineAngle(sPT, cPT)
        Dim B2 As Double = GetLineAngle(dPT, cPT)
        Dim rB As Double
        Dim cPT1, cPT2 As CadLib.PointDouble
        If Math.Abs(B1 - B2) < 1 Or Math.Abs(Math.Abs(B1 - B2) - 180) < 1 Then
            If sDist <> dDist Then Exit Sub

            rB = 0
            If B1 > B2 Then
                cPT1 = sPT
                cPT2 = cPT
                MoveByCross(cPT1, cPT2, sDist)
                rB = GetLineAngle(cPT2, cPT)
                If (rB > B2) And (rB < B1) Then
                    cPT1 = sPT
                    cPT2 = cPT
                    MoveByCross(cPT1, cPT2, -sDist)
                    rPT = cPT2
                    Exit Sub
                End If
                rPT = cPT2
                Exit Sub
            Else
                cPT1 = sPT
                cPT2 = cPT
                MoveByCross(cPT1, cPT2, sDist)
                rB = GetLineAngle(cPT2, cPT)
                If (rB > B1) And (rB < B2) Then
                    rPT = cPT2 : Exit Sub
                Else
                    cPT1 = sPT
                    cPT2 = cPT
                    MoveByCross(cPT1, cPT2, -sDist)
                    rPT = cPT2
                    Exit Sub
                End If
            End If
        End If

        '如下：
        If (sDist = 0 AndAlso dDist = 0) Then

            rPT = cPT

            Exit Sub

        End If

        If sDist = 0 Then
            Dim DA, cDist As Double

            DA = GetTowLinesAngle(sPT, dPT, cPT)
            cDist = dDist / Math.Sin((DA / 180) * Math.PI)
            rPT = GetExtendPt(cPT, GetLineAngle(sPT, cPT), cDist)
            Exit Sub
        End If
        If dDist = 0 Then
            Dim DA, cDist As Double
            DA = GetTowLinesAngle(sPT, dPT, cPT)
            cDist = sDist / Math.Sin((DA / 180) * Math.PI)
            rPT = GetExtendPt(cPT, GetLineAngle(dPT, cPT), cDist)
            Exit Sub
        End If
        Dim ptA As CadLib.PointDouble = Func.ComponentMath.GetCrossPt(sPT, sDist, dPT, dDist, cPT)
        Dim ptB As CadLib.PointDouble = Func.ComponentMath.GetCrossPt(sPT, sDist, dPT, -dDist, cPT)
        Dim ptC As CadLib.PointDouble = Func.ComponentMath.GetCrossPt(sPT, -sDist, dPT, dDist, cPT)
        Dim ptD As CadLib.PointDouble = Func.ComponentMath.GetCrossPt(sPT, -sDist, dPT, -dDist, cPT)
        Dim DBA As Double, Dt As CadLib.PointDouble
        If GetTowLinesAngle(sPT, dPT, cPT) > 180 Then
            sPT = GetExtendPt(sPT, cPT, 100)
            dPT = GetExtendPt(dPT, cPT, 100)
            Dt = sPT : sPT = dPT : dPT = Dt
        End If
        DBA = GetTowLinesAngle(sPT, ptA, cPT) : rPT = ptA
        If DBA > GetTowLinesAngle(sPT, ptB, cPT) Then DBA = GetTowLinesAngle(sPT, ptB, cPT) : rPT = ptB
        If DBA > GetTowLinesAngle(sPT, ptC, cPT) Then DBA = GetTowLinesAngle(sPT, ptC, cPT) : rPT = ptC
        If DBA > GetTowLinesAngle(sPT, ptD, cPT) Then DBA = GetTowLinesAngle(sPT, ptD, cPT) : rPT = ptD
    End Sub

    '获取两条直线交点
    Public Shared Function GetCrossPt(ByVal Spt As CadLib.PointDouble, ByVal Sdist As Double, _
                                         ByVal Ept As CadLib.PointDouble, ByVal Edist As Double, _
                                         ByVal Cpt As CadLib.PointDouble) As CadLib.PointDouble

        ' Offsets the segment Spt-Cpt by Sdist and the segment Ept-Cpt by Edist through
        ' MoveByCross, then returns where the two offset lines meet; the sign of each distance
        ' picks the side.
        Dim Pt1, Pt2 As CadLib.PointDouble
        Pt1 = Spt
        Pt2 = Cpt
        MoveByCross(Pt1, Pt2, Sdist)
        Dim Pt3, Pt4 As CadLib.PointDouble
        Pt3 = Ept
        Pt4 = Cpt : MoveByCross(Pt3, Pt4, Edist)
        Return GetTowLineIntersecPt(Pt1, Pt2, Pt3, Pt4)
    End Function


    ''' <summary>
    ''' 将double转换为符合要求的数字
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CTDbl(ByVal value As Double) As String
        ' Turns a value into text with at most three decimals, rounding half up on the fourth
        ' decimal by string work on CStr's output. Magnitudes under 0.001 print as 0.
        If Not IsNumeric(value) Then Return ""
        If Math.Abs(value) < 0.001 Then Return "0"
        Dim returnstr As String = CStr(value) : Dim str1, str2 As String
        '如果为长小数,取前三位
        If returnstr.Contains(".") Then
            ' str1 holds the sign and integer digits, and str2 holds every digit after the point.
            str1 = returnstr.Substring(0, returnstr.IndexOf("."c)) : str2 = returnstr.Substring(returnstr.IndexOf("."c) + 1, returnstr.Length - 1 - returnstr.IndexOf("."c))
            '如果小数点数大于3 则需要四舍5入
            If str2.Length > 3 Then
                Dim str4 As String : str4 = str2.Substring(0, 4) '取出前4位
                ' Only the fourth decimal decides rounding and later digits are ignored, so
                ' 2.12349 becomes 2.123.
                If CInt(str4.Substring(3, 1)) >= 5 Then '如果第四位大于等于5 则需进位
                    ' D1 is the first three decimals plus one. Example: 2.3456 gives D1 = 346 and
                    ' the text 2.346.
                    Dim D1 As Integer : D1 = CInt(str4.Substring(0, 3)) + 1
                    '判断是超过1000，如果超过则需要加1
                    If D1 = 1000 Then
                        ' A carry out of 999 moves into the integer part away from zero: 1.9996
                        ' gives 2 and -1.9996 gives -2.
                        If str1.StartsWith("-") Then Return CStr(CInt(str1) - 1) Else Return CStr(CInt(str1) + 1)
                    Else
                        Dim returnstr1 As String = ""
                        ' Leading zeros lost by CInt are put back: 0.0049 gives D1 = 5 and the
                        ' text 0.005, and a D1 below 100 gets one zero back.
                        If D1 < 10 Then
                            returnstr1 = str1 & ".00" & D1
                            Return ClearXSLPart(returnstr1)
                        End If
                        If D1 < 100 Then
                            returnstr1 = str1 & ".0" & D1
                            Return ClearXSLPart(returnstr1)
                        End If
                        ' The carry can leave trailing zeros that ClearXSLPart removes: 2.3996
                        ' gives 2.400 and then 2.4.
                        returnstr1 = str1 & "." & D1
                        Return ClearXSLPart(returnstr1) '如果后3位为0 则返回整数
                    End If
                Else '只保留小数3位
                    Dim returnstr1 As String = ""
                    ' With a fourth decimal below 5 the first three decimals are kept as they are,
                    ' so 2.1234 gives 2.123.
                    returnstr1 = str1 & "." & str4.Substring(0, 3)
                    Return ClearXSLPart(returnstr1)
                End If
            Else '如果不大于3位
                Dim returnstr1 As String = ""
                ' Three or fewer decimals pass through unchanged apart from trailing-zero
                ' trimming.
                returnstr1 = str1 & "." & str2
                Return ClearXSLPart(returnstr1)
            End If
        End If
        ' Text without a decimal point, such as a whole number, is returned exactly as CStr
        ' produced it.
        Return returnstr
    End Function

    ''' <summary>
    ''' Area of a circular segment with chord Width and rise Height. rs is the circle radius derived
    ''' from chord and rise, and Atan2 gives half the central angle. rs² times that half angle is
    ''' the sector, and subtracting the triangle under the chord leaves the segment. Example: Width
    ''' 2, Height 1 give rs 1, half angle π/2 and area π/2. Atan2 lets the angle pass 90 degrees
    ''' when Height exceeds rs.
    ''' </summary>
    Public Shared Function GetHXArea(ByVal Width As Double, ByVal Height As Double) As Double
        Dim rs As Double = (Height * Height + (Width / 2) * (Width / 2)) / (Height) / 2
        Return Math.Atan2(Width / 2, rs - Height) * rs * rs - Width * (rs - Height) / 2
    End Function

    ''' <summary>
    ''' Arc length of the same segment, twice the half angle times the radius; Width 2 and Height 1
    ''' give π.
    ''' </summary>
    Public Shared Function GetHXLen(ByVal Width As Double, ByVal Height As Double) As Double
        Dim rs As Double = (Height * Height + (Width / 2) * (Width / 2)) / (Height) / 2
        Return (Math.Atan2(Width / 2, rs - Height) * rs) * 2
    End Function

    ''' <summary>
    ''' 清除值中无用的0
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ClearXSLPart(ByVal str As String) As String
        ' Trims trailing zeros after the decimal point and drops the point when nothing else
        ' remains: 2.400 gives 2.4 and 3.000 gives 3. Text without a point is returned unchanged.
        If str.Contains(".") Then
            Dim strint, strfloat As String
            strint = str.Substring(0, str.IndexOf("."c))
            strfloat = str.Substring(str.IndexOf("."c) + 1, str.Length - 1 - str.IndexOf("."c))
            ' A fractional part that IsNumeric rejects makes the whole result 0.
            If Not IsNumeric(strfloat) Then Return "0"
            For ini As Integer = 0 To strfloat.Length - 1
                ' Scans back from the last character; the first non-zero digit fixes how many are
                ' kept, so ini counts the zeros being dropped.
                If strfloat.Substring(strfloat.Length - 1 - ini, 1) <> "0" Then Return strint & "." & strfloat.Substring(0, strfloat.Length - ini)
            Next
            Return strint
        End If
        Return str
    End Function


    ''' <summary>
    ''' Corner for a line from sPT to cPT offset by sDist, meeting an arc at cPT that is offset by
    ''' eDist through its radius. rPT starts as a new point and stays so wherever the method exits
    ''' early.
    ''' </summary>
    Public Shared Sub GetLineArcIntOutPt(ByVal sPT As CadLib.PointDouble, ByVal sDist As Double, ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle  _
                                        As Double, ByVal EndAngle As Double, ByVal eDist As Double, ByVal cPT As CadLib.PointDouble, ByRef rPT As CadLib.PointDouble)
        rPT = New CadLib.PointDouble
        Dim LA As Double
        Dim Sa, Sb, Ea, Eb As CadLib.PointDouble
        ' LA is the angle GetLineArcAngle gives between the line and the arc at cPT; values within
        ' 0.5 of 0 or 360 count as tangent below.
        LA = GetLineArcAngle(sPT, OriginPt, Radius, StartAngle, EndAngle, cPT)
        Sa = GetExtendPt(OriginPt, StartAngle, Radius) : Ea = GetExtendPt(OriginPt, EndAngle, Radius)
        ' Sa and Ea are the arc's start and end points. If cPT is nearer the start, the offset
        ' circle grows by eDist; otherwise it shrinks by eDist. Sb and Eb are that circle's
        ' crossings with the line moved by +sDist and by -sDist.
        If IsSamePoint(Sa, GetNearPt(cPT, Sa, Ea)) Then
            Sb = GetArcLinePt(sPT, sDist, OriginPt, Radius + eDist, cPT)
            Eb = GetArcLinePt(sPT, -sDist, OriginPt, Radius + eDist, cPT)
            ' Tangent at the arc's start: if one candidate is missing the other is taken.
            ' Otherwise pt holds the arc's end point and Sb, and Sb is kept only when
            ' IsSameSideToLine puts both on the same side of the line through sPT and cPT.
            If Math.Abs(LA - 0) < 0.5 Or Math.Abs(LA - 360) < 0.5 Then
                If IsPtDblNothing(Sb) Then rPT = Eb : Return
                If IsPtDblNothing(Eb) Then rPT = Sb : Return

                Dim pt(1) As CadLib.PointDouble : pt(0) = Ea : pt(1) = Sb

                If IsSameSideToLine(sPT, cPT, pt) Then rPT = Sb : Return Else rPT = Eb : Return
            End If
        Else
            Sb = GetArcLinePt(sPT, sDist, OriginPt, Radius - eDist, cPT)
            Eb = GetArcLinePt(sPT, -sDist, OriginPt, Radius - eDist, cPT)
            If Math.Abs(LA - 0) < 0.5 Or Math.Abs(LA - 360) < 0.5 Then
                ' Tangent at the arc's end leaves rPT as the new point set at the top.
                Exit Sub
            End If
        End If
        Dim pt11 As CadLib.PointDouble
        Dim pt12, pt13 As CadLib.PointDouble
        Dim pt1, pt2 As CadLib.PointDouble
        ' pt11 is sPT rotated about cPT by half of LA. GetLinePoint offsets the line relative to
        ' pt11, and comparing that with the +sDist offset from MoveByCross decides between Sb
        ' (from +sDist) and Eb (from -sDist).
        pt11 = sPT : RotatePoint(pt11, LA / 2, cPT)

        pt12 = sPT : pt13 = cPT : GetLinePoint(pt12, pt13, sDist, pt11)

        pt1 = sPT : pt2 = cPT : MoveByCross(pt1, pt2, sDist)
        If IsSamePoint(pt1, pt12) Then
            rPT = Sb
        Else
            rPT = Eb
        End If
    End Sub


    ''' <summary>
    ''' Moves the line sPT-cPT by sDist, intersects it with the full circle of the given radius
    ''' about OriginPt, and returns the crossing that belongs to the corner; with no crossing the
    ''' declared local rPT is returned.
    ''' </summary>
    Public Shared Function GetArcLinePt(ByVal sPT As CadLib.PointDouble, ByVal sDist As Double, ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal cPT As CadLib.PointDouble) As CadLib.PointDouble
        Dim LA As Double
        Dim pt() As CadLib.PointDouble = Nothing
        Dim rPT As CadLib.PointDouble
        ' After MoveByCross, sPT and cPT hold the moved line, and every later use of cPT in this
        ' function means the moved corner.
        LA = 0 : LA = GetLineAngle(sPT, cPT) : MoveByCross(sPT, cPT, sDist)
        GetArcLineIntersectPt(sPT, cPT, OriginPt, Radius, 0, 360, pt)
        If (Not pt Is Nothing) AndAlso pt.Length > 0 Then
            Dim d1, d2 As Double

            d1 = CalcDistance(cPT, pt(0)) : d2 = CalcDistance(cPT, pt(1))

            ' If the corner is not between the two crossings (their distances to it exceed the
            ' chord by more than 1 unit), the nearer crossing is taken. Example: distances 3 and 8
            ' with a chord of 5 leave a gap of 6, so pt(0) at distance 3 is returned.
            If Math.Abs(d1 + d2 - CalcDistance(pt(0), pt(1))) > 1 Then
                If d1 > d2 Then
                    Return pt(1)
                Else
                    Return pt(0)
                End If
            End If
            '知道中点到 两个角上的点 就可以知道真正的交点   
            Dim dist As Double = CalcDistance(cPT, OriginPt)

            ' Here the corner lies between the crossings. The line is intersected with the circle
            ' about OriginPt that passes through the corner, and its second crossing shows which
            ' way the line runs. pt(0) is returned when that point is not between the corner and
            ' pt(0); otherwise pt(1) is returned.
            Dim pt3() As CadLib.PointDouble = Nothing

            GetArcLineIntersectPt(sPT, cPT, OriginPt, dist, 0, 360, pt3)

            If pt3 Is Nothing Then Return rPT

            Dim antherPt As CadLib.PointDouble

            ' One crossing of that circle is the corner itself, so the other one is used.
            If IsSamePoint(pt3(0), cPT) Then
                antherPt = pt3(1)
            Else
                antherPt = pt3(0)
            End If
            d1 = CalcDistance(antherPt, cPT) : d2 = CalcDistance(antherPt, pt(0))
            If Math.Abs(d1 + d2 - CalcDistance(cPT, pt(0))) > 1 Then
                Return pt(0)
            Else
                Return pt(1)
            End If
        Else
            Return rPT
        End If
    End Function

    ''' <summary>
    ''' Mirror of GetLineArcIntOutPt for an arc entering cPT followed by a line from cPT to ePT,
    ''' with sDist offsetting the arc and eDist the line. rPT is not reset here, so on the early
    ''' exits it keeps the caller's value.
    ''' </summary>
    Public Shared Sub GetArcLineIntOutPt(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle  _
                                         As Double, ByVal EndAngle As Double, ByVal sDist As Double, ByVal ePT As CadLib.PointDouble, ByVal eDist As Double, ByVal cPT As CadLib.PointDouble, ByRef rPT As CadLib.PointDouble)
        Dim LA As Double
        Dim Sa, Sb, Ea, Eb As CadLib.PointDouble
        LA = GetArcLineAngle(OriginPt, Radius, StartAngle, EndAngle, ePT, cPT)

        Sa = GetExtendPt(OriginPt, StartAngle, Radius) : Ea = GetExtendPt(OriginPt, EndAngle, Radius)
        ' Signs are reversed from GetLineArcIntOutPt: a corner at the arc's start shrinks the
        ' circle by sDist and a corner at its end grows it. Here tangency at the start is the case
        ' that exits.
        If IsSamePoint(Sa, GetNearPt(cPT, Sa, Ea)) Then
            Sb = GetArcLinePt(ePT, eDist, OriginPt, Radius - sDist, cPT)
            Eb = GetArcLinePt(ePT, -eDist, OriginPt, Radius - sDist, cPT)
            If Math.Abs(LA - 0) < 0.5 Or Math.Abs(LA - 360) < 0.5 Then
                Exit Sub
            End If
        Else
            Sb = GetArcLinePt(ePT, eDist, OriginPt, Radius + sDist, cPT)
            Eb = GetArcLinePt(ePT, -eDist, OriginPt, Radius + sDist, cPT)
            If Math.Abs(LA - 0) < 0.5 Or Math.Abs(LA - 360) < 0.5 Then
                ' Tangent at the arc's end uses the same fallback and side test as
                ' GetLineArcIntOutPt, with the line through ePT and cPT.
                If IsPtDblNothing(Sb) Then rPT = Eb : Return
                If IsPtDblNothing(Eb) Then rPT = Sb : Return

                Dim pt(1) As CadLib.PointDouble : pt(0) = Ea : pt(1) = Sb

                If IsSameSideToLine(ePT, cPT, pt) Then rPT = Sb : Return Else rPT = Eb : Return
            End If
        End If
        ' The reference direction is the arc's tangent at cPT from
        ' LayerObjectClass.GetTangentSlope, given the arc's mid angle. A point 1000 units along it
        ' is rotated by half of LA about cPT and then picks Sb (from +eDist) or Eb (from -eDist),
        ' as in GetLineArcIntOutPt.
        Dim IA As Double = LayerObjectClass.GetTangentSlope(cPT, OriginPt, Radius, StartAngle, EndAngle, (StartAngle + EndAngle) / 2)
        Dim ptMid As CadLib.PointDouble = GetExtendPt(cPT, IA, 1000)

        Dim pt11 As CadLib.PointDouble
        Dim pt12, pt13 As CadLib.PointDouble
        Dim pt1, pt2 As CadLib.PointDouble
        pt11 = ptMid : RotatePoint(pt11, LA / 2, cPT)

        pt12 = ePT : pt13 = cPT : GetLinePoint(pt12, pt13, eDist, pt11)

        pt1 = ePT : pt2 = cPT : MoveByCross(pt1, pt2, eDist)
        If IsSamePoint(pt1, pt12) Then
            rPT = Sb
        Else
            rPT = Eb
        End If
    End Sub


    ''' <summary>
    ''' Returns whichever of pt1 and pt2 is closer to cpt; on equal distances pt2 is returned, which
    ''' the arc routines read as the corner being at the arc's end.
    ''' </summary>
    Public Shared Function GetNearPt(ByVal cpt As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As CadLib.PointDouble
        Dim Dist1 As Double, Dist2 As Double
        Dist1 = CalcDistance(cpt, pt1) : Dist2 = CalcDistance(cpt, pt2)
        If Dist1 < Dist2 Then Return pt1
        Return pt2
    End Function

    ''' <summary>
    ''' 获取两个圆弧的交点 需要判定方位
    ''' </summary>
    ''' <param name="OriginPt1"></param>
    ''' <param name="Radius1"></param>
    ''' <param name="StarAngle1"></param>
    ''' <param name="EndAngle1"></param>
    ''' <param name="sDist"></param>
    ''' <param name="OriginPt2"></param>
    ''' <param name="Radius2"></param>
    ''' <param name="StarAngle2"></param>
    ''' <param name="EndAngle2"></param>
    ''' <param name="eDist"></param>
    ''' <param name="cPT"></param>
    ''' <param name="rPT"></param>
    ''' <remarks>为了显示的正确性</remarks>
    Public Shared Sub GetArcArcIntOutPt(ByVal OriginPt1 As CadLib.PointDouble, ByVal Radius1 As Double, ByVal StarAngle1 As Double, _
    ByVal EndAngle1 As Double, ByVal sDist As Double, ByVal OriginPt2 As CadLib.PointDouble, ByVal Radius2 As Double, _
    ByVal StarAngle2 As Double, ByVal EndAngle2 As Double, ByVal eDist As Double, ByVal cPT As CadLib.PointDouble, _
    ByRef rPT As CadLib.PointDouble)
        ' Sa, Ea and Sb, Eb are the end points of the first and second arcs. The end of each arc
        ' nearer cPT sets its offset: the first arc shrinks by sDist at its start and grows at its
        ' end, and the second grows by eDist at its start and shrinks at its end.
        Dim Sa, Ea, Sb, Eb As CadLib.PointDouble
        Sa = GetExtendPt(OriginPt1, StarAngle1, Radius1) : Ea = GetExtendPt(OriginPt1, EndAngle1, Radius1) : Sb = GetExtendPt(OriginPt2, StarAngle2, Radius2) : Eb = GetExtendPt(OriginPt2, EndAngle2, Radius2)
        Dim ptA() As CadLib.PointDouble = Nothing
        Dim d1, d2 As Double
        Dim Pt11, Pt21 As CadLib.PointDouble
        Dim i As Integer
        Dim Dist1, Dist2 As Double
        Dim Sa1 As CadLib.PointDouble
        Dim j As Integer
        Dim Sdist1, Sdist2 As Double
        Dim Ea1 As CadLib.PointDouble
        Dim k As Integer
        Dim EDist1, EDist2 As Double
        Dim EA2 As CadLib.PointDouble
        Dim from As Integer
        Dim Edist3 As Double
        If IsSamePoint(Sa, Func.ComponentMath.GetNearPt(cPT, Sa, Ea)) Then
            If IsSamePoint(Sb, Func.ComponentMath.GetNearPt(cPT, Sb, Eb)) Then
                ' Both arcs touch the corner at their starts: the offset circles are intersected
                ' and the crossing with the smallest GetConnerAngle to the first arc's start point
                ' is kept. With no crossing, rPT is left as the caller passed it.
                GetTowArcIntersectPt(OriginPt1, Radius1 - sDist, OriginPt2, Radius2 + eDist, ptA)
                If ptA Is Nothing Then
                    Exit Sub
                End If
                Pt21 = GetExtendPt(OriginPt1, StarAngle1, Radius1)
                ' The 360 start value lets the first crossing with any smaller angle replace it.
                d1 = 360
                For i = 0 To ptA.Length - 1
                    d2 = GetConnerAngle(ptA(i), Pt21, OriginPt1)
                    If d1 > d2 Then
                        d1 = d2
                        rPT = ptA(i)
                    End If
                Next
            Else
                GetTowArcIntersectPt(OriginPt1, Radius1 - sDist, OriginPt2, Radius2 - eDist, ptA)
                If ptA Is Nothing Then
                    ' With no crossing, the result falls back to the point at the first arc's
                    ' start angle on its shrunken circle.
                    rPT = (GetExtendPt(OriginPt1, StarAngle1, Radius1 - sDist))
                Else
                    Sa1 = GetExtendPt(OriginPt1, StarAngle1, Radius1)
                    Sdist2 = 360
                    For j = 0 To ptA.Length - 1
                        Sdist1 = GetConnerAngle(ptA(j), Sa1, OriginPt1)
                        If Sdist2 > Sdist1 Then
                            Sdist2 = Sdist1
                            rPT = ptA(j)
                        End If
                    Next
                End If
            End If
        Else
            If IsSamePoint(Sb, Func.ComponentMath.GetNearPt(cPT, Sb, Eb)) Then
                ptA = Nothing
                GetTowArcIntersectPt(OriginPt1, Radius1 + sDist, OriginPt2, Radius2 + eDist, ptA)
                If ptA Is Nothing Then
                    ' Fallback for this case: the point at the first arc's end angle on its
                    ' enlarged circle.
                    rPT = (GetExtendPt(OriginPt1, EndAngle1, Radius1 + sDist))
                Else
                    Ea1 = GetExtendPt(OriginPt1, EndAngle1, Radius1)
                    EDist2 = 360
                    For k = 0 To ptA.Length - 1
                        ' From the end side, the end point is passed first and the candidate
                        ' second, the reverse of the order used in the start cases.
                        EDist1 = GetConnerAngle(Ea1, ptA(k), OriginPt1)
                        If EDist2 > EDist1 Then
                            EDist2 = EDist1
                            rPT = ptA(k)
                        End If
                    Next
                End If
            Else
                ' First arc at its end and second at its end: radii grow by sDist and shrink by
                ' eDist, and with no crossing rPT is left unwritten.
                GetTowArcIntersectPt(OriginPt1, Radius1 + sDist, OriginPt2, Radius2 - eDist, ptA)
                If ptA Is Nothing Then
                    Exit Sub
                End If
                EA2 = (GetExtendPt(OriginPt1, EndAngle1, Radius1))
                Edist3 = 360
                For from = 0 To ptA.Length - 1
                    Dist1 = GetConnerAngle(EA2, ptA(from), OriginPt1)
                    If Edist3 > Dist1 Then
                        Edist3 = Dist1
                        rPT = ptA(from)
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' 获取两条圆弧的交点 返回为可能的交点 需要判定方位
    ''' </summary>
    ''' <param name="OriginPt1"></param>
    ''' <param name="Radius1"></param>
    ''' <param name="StarAngle1"></param>
    ''' <param name="EndAngle1"></param>
    ''' <param name="sDist"></param>
    ''' <param name="OriginPt2"></param>
    ''' <param name="Radius2"></param>
    ''' <param name="StarAngle2"></param>
    ''' <param name="EndAngle2"></param>
    ''' <param name="eDist"></param>
    ''' <param name="cPT"></param>
    ''' <param name="rPT"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetArcArcIntOutPt1(ByVal OriginPt1 As CadLib.PointDouble, ByVal Radius1 As Double, ByVal StarAngle1 As Double, _
      ByVal EndAngle1 As Double, ByVal sDist As Integer, ByVal OriginPt2 As CadLib.PointDouble, ByVal Radius2 As Double, _
      ByVal StarAngle2 As Double, ByVal EndAngle2 As Double, ByVal eDist As Integer, ByVal cPT As CadLib.PointDouble, _
      ByRef rPT As CadLib.PointDouble)
        ' Same four offset cases as GetArcArcIntOutPt with Integer offsets. Each case is chosen by
        ' matching the angle GetLineAngle gives from cPT to each centre against that arc's start
        ' angle, and the fallbacks use that angle r1. rPT is not reset, so exits without a
        ' crossing leave the caller's value.
        Dim r1, r2 As Double
        Dim Sa, Ea, Sb, Eb As CadLib.PointDouble
        Sa = GetExtendPt(OriginPt1, StarAngle1, Radius1) : Ea = GetExtendPt(OriginPt1, EndAngle1, Radius1) : Sb = GetExtendPt(OriginPt2, StarAngle2, Radius2) : Eb = GetExtendPt(OriginPt2, EndAngle2, Radius2)
        '获取线到圆心的角度
        r1 = GetLineAngle(cPT, OriginPt1)
        r2 = GetLineAngle(cPT, OriginPt2)

        Dim ArcArc() As CadLib.PointDouble = Nothing
        If IsSameAngle1(r1, StarAngle1) Then
            If IsSameAngle1(r2, StarAngle2) Then
                GetTowArcIntersectPt(OriginPt1, Radius1 - sDist, OriginPt2, Radius2 + eDist, ArcArc)
                If ArcArc Is Nothing Then Exit Sub
                Dim Pt11, Pt21 As CadLib.PointDouble
                Pt21 = GetExtendPt(OriginPt1, StarAngle1, Radius1)
                Dim Ra1, Ra2 As Double
                Ra1 = 360
                Dim i As Integer
                ' UBound walks every crossing returned, keeping the one with the smallest
                ' GetConnerAngle to the first arc's start point.
                For i = 0 To UBound(ArcArc)
                    Ra2 = GetConnerAngle(ArcArc(i), Pt21, OriginPt1)
                    If Ra1 > Ra2 Then
                        Ra1 = Ra2
                        rPT = ArcArc(i)
                    End If
                Next
            Else
                GetTowArcIntersectPt(OriginPt1, Radius1 - sDist, OriginPt2, Radius2 - eDist, ArcArc)
                If ArcArc Is Nothing Then
                    ' No crossing of the shrunken circles: fall back to the point along r1 at the
                    ' first arc's reduced radius.
                    rPT = (GetExtendPt(OriginPt1, r1, Radius1 - sDist))
                    Exit Sub
                End If
                Dim Pt11, Pt21 As CadLib.PointDouble
                Pt21 = GetExtendPt(OriginPt1, StarAngle1, Radius1)
                Dim Ra1, Ra2 As Double
                Ra1 = 360
                Dim i As Integer
                For i = 0 To UBound(ArcArc)
                    Ra2 = GetConnerAngle(ArcArc(i), Pt21, OriginPt1)
                    If Ra1 > Ra2 Then
                        Ra1 = Ra2
                        rPT = ArcArc(i)
                    End If
                Next
            End If
        Else
            '当前点是另一段弧的最后一个点时
            If IsSameAngle(r2, StarAngle2) Then
                ArcArc = Nothing
                GetTowArcIntersectPt(OriginPt1, Radius1 + sDist, OriginPt2, Radius2 + eDist, ArcArc)
                If ArcArc Is Nothing Then
                    rPT = (GetExtendPt(OriginPt1, r1, Radius1 + sDist)) : Exit Sub
                Else
                    Dim Pt12, Pt22 As CadLib.PointDouble
                    Pt12 = GetExtendPt(OriginPt1, EndAngle1, Radius1)
                    Dim Ra3, Ra4 As Double
                    Ra3 = 360
                    Dim i1 As Integer
                    For i1 = 0 To UBound(ArcArc)
                        ' The end point goes first here, as in the end cases of GetArcArcIntOutPt.
                        Ra4 = GetConnerAngle(Pt12, ArcArc(i1), OriginPt1)
                        If Ra3 > Ra4 Then
                            Ra3 = Ra4
                            rPT = ArcArc(i1)
                        End If
                    Next
                End If
            Else
                GetTowArcIntersectPt(OriginPt1, Radius1 + sDist, OriginPt2, Radius2 - eDist, ArcArc)
                If ArcArc Is Nothing Then
                    Exit Sub
                End If
                Dim Pt13 As CadLib.PointDouble
                Pt13 = (GetExtendPt(OriginPt1, EndAngle1, Radius1))
                Dim Ra5, Ra6 As Double
                Ra5 = 360
                Dim i2 As Integer
                For i2 = 0 To UBound(ArcArc)
                    Ra6 = GetConnerAngle(Pt13, ArcArc(i2), OriginPt1)
                    If Ra5 > Ra6 Then
                        Ra5 = Ra6
                        rPT = ArcArc(i2)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear search for the first entry IsSamePoint accepts as equal to pt; returns -1 for an
    ''' empty list or no match.
    ''' </summary>
    Public Shared Function AllPsIndexOf(ByVal AddPs As ArrayList, ByVal pt As CadLib.PointDouble) As Integer
        If AddPs.Count = 0 Then Return -1
        Dim obj As Object
        For ii As Integer = 0 To AddPs.Count - 1
            obj = AddPs.Item(ii)
            Dim pti As CadLib.PointDouble
            ' A Nothing entry skips the cast and is compared as a Nothing point.
            If obj Is Nothing Then pti = Nothing : GoTo fjf
            pti = CType(obj, CadLib.PointDouble)
fjf:        If IsSamePoint(pti, pt) Then Return ii
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Measures text by laying it into a GraphicsPath at (0, 0) and taking the path bounds, then
    ''' pads the width by 30 and the height by 10. CInt rounds to nearest, so bounds of 100.4 by
    ''' 20.6 give 130 by 31.
    ''' </summary>
    Public Shared Sub GEtTextStrBoundWidthHeight(ByVal textstr As String, ByVal strfont As Font, ByRef width As Integer, ByRef height As Integer)
        Dim g As New Drawing2D.GraphicsPath
        g.AddString(textstr, strfont.FontFamily, strfont.Style, strfont.Size, New Point(0, 0), StringFormat.GenericDefault)
        Dim r As RectangleF
        r = g.GetBounds
        g.Dispose()
        width = CInt(r.Width + 30) : height = CInt(r.Height + 10)
    End Sub

    ''' <summary>
    ''' 获取两段圆弧的交点 角度为0-360度
    ''' </summary>
    ''' <param name="OriginPt1"></param>
    ''' <param name="Radius1"></param>
    ''' <param name="StarAngle1"></param>
    ''' <param name="EndAngle1"></param>
    ''' <param name="OriginPt2"></param>
    ''' <param name="Radius2"></param>
    ''' <param name="StarAngle2"></param>
    ''' <param name="EndAngle2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetArcArcPt(ByVal OriginPt1 As CadLib.PointDouble, ByVal Radius1 As Double, ByVal StarAngle1 As Double, _
                                       ByVal EndAngle1 As Double, ByVal OriginPt2 As CadLib.PointDouble, ByVal Radius2 As Double, _
                                       ByVal StarAngle2 As Double, ByVal EndAngle2 As Double) As CadLib.PointDouble
        ' Arcs on one circle (centres equal per IsSamePoint, radii within 1) return their shared
        ' end instead of a crossing: arc 1's start when it equals arc 2's end within 0.1 degree,
        ' otherwise arc 2's start.
        If IsSamePoint(OriginPt1, OriginPt2) And (Math.Abs(Radius1 - Radius2) < 1) Then
            If (Math.Abs(StarAngle1 - EndAngle2) < 0.1) Then Return GetExtendPt(OriginPt1, StarAngle1, Radius1) Else Return GetExtendPt(OriginPt1, StarAngle2, Radius2)
        End If
        Dim ptA() As CadLib.PointDouble = Nothing
        ' The circles' crossings come back in ptA; with none the function returns Nothing.
        GetTowArcIntersectPt(OriginPt1, Radius1, OriginPt2, Radius2, ptA)
        Dim LA As Double
        If ptA Is Nothing Then Return Nothing
        LA = GetLineAngle(ptA(0), OriginPt1)
        ' For an arc past 360 degrees a crossing angle below its start is raised by 360: an arc from
        ' 300 to 420 accepts a crossing at 30 as 390.
        If EndAngle1 > 360 AndAlso LA < StarAngle1 Then LA += 360
        ' Only ptA(0) is tested, strictly inside arc 1's range and then arc 2's; failing either
        ' test returns ptA(1) as the alternative.
        If LA < EndAngle1 AndAlso LA > StarAngle1 Then
            LA = GetLineAngle(ptA(0), OriginPt2)
            If EndAngle2 > 360 AndAlso LA < StarAngle2 Then LA += 360
            If LA < EndAngle2 AndAlso LA > StarAngle2 Then
                Return ptA(0)
            Else
                Return ptA(1)
            End If
        Else
            Return ptA(1)
        End If
    End Function


    ''' <summary>
    ''' Writes the arc's end points into Ps, start in Ps(0) and end in Ps(1), from centre, radius
    ''' and angles in degrees; ReDim replaces the array the caller passed. Example: centre (0, 0),
    ''' radius 10, angles 0 and 90 give (10, 0) and about (0, 10).
    ''' </summary>
    Public Shared Sub GetArcTowPs(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, _
                                   ByVal EndAngle As Double, ByRef Ps() As CadLib.PointDouble)

        ReDim Ps(1)
        Ps(0).X = OriginPt.X + Math.Cos(StartAngle * Math.PI / 180) * Radius
        Ps(0).Y = OriginPt.Y + Math.Sin(StartAngle * Math.PI / 180) * Radius
        Ps(1).X = OriginPt.X + Math.Cos(EndAngle * Math.PI / 180) * Radius
        Ps(1).Y = OriginPt.Y + Math.Sin(EndAngle * Math.PI / 180) * Radius

    End Sub
#End Region


End Class
