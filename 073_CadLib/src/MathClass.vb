' Computes plane geometry for a drawing library: rotating and offsetting points, distances,
' polygon and box areas, crossings between segments, arcs, circles and ellipses, and containment
' tests between drawing blocks. Low-level pieces such as CalDisp, Pt2LineDis, LineInterSect,
' LineLine, LineArc and GetLineAngle feed the higher-level tests (LineArea, PartContain,
' FullContain, CalcSubLen, DeductRepeatLen), which branch on each block's runtime type. Crossing
' points travel in a Collection as flat x, y pairs read with 1-based indexes, so callers take
' Count / 2 as the number of points. Angles are in degrees. No member keeps state between calls;
' results come back through return values or ByRef arguments.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class MathClass
    ''' <summary>
    ''' Copies the box into the caller's Rectangle field by field, with width and height taken as
    ''' max minus min, so a box whose min exceeds its max gives a negative size.
    ''' </summary>
    Public Shared Sub MbrToRect(ByRef mbr As MBRVar, ByRef rect As Rectangle)
        rect.X = mbr.XMin
        rect.Y = mbr.YMin
        rect.Width = mbr.XMax - mbr.XMin
        rect.Height = mbr.YMax - mbr.YMin
    End Sub
    ''' <summary>
    ''' Rotates the point about the origin by a counterclockwise angle in degrees, with y taken as
    ''' pointing up. For example, (1, 0) turned by 90 becomes about (0, 1). The radian value is
    ''' stored back into the Single parameter, so the angle carries only Single precision.
    ''' </summary>
    Public Shared Sub RotatePoint(ByRef p As PointF, ByVal rotate As Single)
        Dim tmp As Single
        rotate = rotate * Math.PI / 180
        ' The new X is held in tmp because the Y formula on the next line still needs the old X.
        tmp = p.X * Math.Cos(rotate) - p.Y * Math.Sin(rotate)
        p.Y = p.Y * Math.Cos(rotate) + p.X * Math.Sin(rotate)
        p.X = tmp
    End Sub
    ''' <summary>
    ''' Same rotation for integer points; both results are rounded to whole numbers when stored. For
    ''' example, (10, 0) turned by 45 gives 7.07 for each coordinate, stored as (7, 7).
    ''' </summary>
    Public Shared Sub RotatePoint(ByRef p As Point, ByVal rotate As Single)
        Dim tmp As Single
        rotate = rotate * Math.PI / 180
        tmp = p.X * Math.Cos(rotate) - p.Y * Math.Sin(rotate)
        p.Y = p.Y * Math.Cos(rotate) + p.X * Math.Sin(rotate)
        p.X = tmp
    End Sub
    ''' <summary>
    ''' Same rotation for PointDouble. tmp is a Single, so the new X passes through Single precision
    ''' while the new Y is computed and stored directly.
    ''' </summary>
    Public Shared Sub RotatePoint(ByRef p As PointDouble, ByVal rotate As Single)
        Dim tmp As Single
        rotate = rotate * Math.PI / 180
        tmp = p.X * Math.Cos(rotate) - p.Y * Math.Sin(rotate)
        p.Y = p.Y * Math.Cos(rotate) + p.X * Math.Sin(rotate)
        p.X = tmp
    End Sub
    ''' <summary>
    ''' Rotates about OrgP rather than the origin: the point is shifted so OrgP is at zero, rotated,
    ''' then shifted back. For example, p = (2, 1) around (1, 1) by 90 gives X = 1·0 − 0·1 + 1 = 1
    ''' and Y = 0·0 + 1·1 + 1 = 2, so (1, 2).
    ''' </summary>
    Public Shared Sub RotatePoint(ByRef p As Point, ByVal rotate As Double, ByVal OrgP As Point)
        Dim tmp As Integer
        ' The old X is saved first because p.X is overwritten before the Y formula uses it.
        tmp = p.X
        rotate = rotate * Math.PI / 180
        p.X = (p.X - OrgP.X) * Math.Cos(rotate) - (p.Y - OrgP.Y) * Math.Sin(rotate) + OrgP.X
        p.Y = (p.Y - OrgP.Y) * Math.Cos(rotate) + (tmp - OrgP.X) * Math.Sin(rotate) + OrgP.Y
    End Sub
    ''' <summary>
    ''' Plain Euclidean distance; for example (0, 0) to (3, 4) gives 5.
    ''' </summary>
    Public Shared Function CalDisp(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim ret As Double
        ret = (x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2)
        ret = Math.Sqrt(ret)
        CalDisp = ret
    End Function
    Public Shared Function IsOnLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal px As Double, ByVal py As Double, ByVal Distance As Double) As Boolean
        Dim ret As Boolean
        ' Uses the triangle inequality: a point on the segment makes the two partial distances add
        ' up to the segment length, so the excess is compared with Distance. For (0, 0)-(10, 0)
        ' and p = (5, 1) the excess is 2·√26 − 10 ≈ 0.198. A point on the line but past an end,
        ' such as (12, 0), gives 12 + 2 − 10 = 4, so the tolerance applies to that excess, not to
        ' perpendicular distance.
        ret = Math.Abs(CalDisp(x1, y1, px, py) + CalDisp(x2, y2, px, py) - CalDisp(x1, y1, x2, y2)) < Distance
        IsOnLine = ret
    End Function
    '获取两个直线中距离点p最近的一个直线，1:p1,p2最近;2:p3,p4 
    Public Shared Function GetCloseLine(ByVal p1 As Point, ByVal p2 As Point, ByVal p3 As Point, ByVal p4 As Point, ByVal p As Point) As Integer
        ' Compares perpendicular distances to the two infinite lines, not to the segments. A tie
        ' returns 2, and so does any comparison involving NaN, which Pt2LineDis yields when a
        ' line's two points coincide.
        If Pt2LineDis(p.X, p.Y, p1.X, p1.Y, p2.X, p2.Y) < Pt2LineDis(p.X, p.Y, p3.X, p3.Y, p4.X, p4.Y) Then
            Return 1
        Else
            Return 2
        End If
    End Function
    '计算MBR面积
    Public Shared Function CalcArea(ByRef mbr As MBRVar) As Double
        Dim ret As Double
        ' Each span is widened to Long before multiplying so that spans near the Integer limit do
        ' not overflow; for example 100000 × 50000 = 5,000,000,000. Abs makes an inverted box
        ' count as positive.
        ret = Math.Abs(CLng(mbr.XMax - mbr.XMin) * CLng(mbr.YMax - mbr.YMin))
        CalcArea = ret
    End Function
    '计算多边形的面积 shoelace算法
    Public Shared Function CalcArea(ByVal ps() As Point) As Double
        Dim i As Integer
        Dim S As Double = 0.0#
        For i = 0 To ps.Length - 1
            ' The last vertex pairs with vertex 0 to close the ring, so the first point must not
            ' be repeated at the end, though a repeat only adds a zero term.
            If i = ps.Length - 1 Then
                S = S + ps(i).X * ps(0).Y - ps(i).Y * ps(0).X
            Else
                S = S + ps(i).X * ps(i + 1).Y - ps(i).Y * ps(i + 1).X
            End If
        Next
        ' The absolute value makes the result independent of winding direction; CTDbl then rounds
        ' it to at most three decimals and zeroes magnitudes below 0.001.
        Return CTDbl(Math.Abs(S) * 0.5)
    End Function
    ''' <summary>
    ''' Same shoelace sum over PointF, where each product is formed in Single before it is added to
    ''' the Double total.
    ''' </summary>
    Public Shared Function CalcArea(ByVal ps() As PointF) As Double
        Dim i As Integer
        Dim S As Double = 0.0#

        For i = 0 To ps.Length - 1
            If i = ps.Length - 1 Then
                S += ps(i).X * ps(0).Y - ps(i).Y * ps(0).X
            Else
                S = S + ps(i).X * ps(i + 1).Y - ps(i).Y * ps(i + 1).X
            End If
        Next
        Return CTDbl(Math.Abs(S) * 0.5)
    End Function
    ''' <summary>
    ''' Same shoelace sum over PointDouble; the array is taken ByRef but is only read.
    ''' </summary>
    Public Shared Function CalcArea(ByRef ps() As PointDouble) As Double
        Dim i As Integer
        Dim S As Double = 0.0#

        For i = 0 To ps.Length - 1
            If i = ps.Length - 1 Then
                S = S + ps(i).X * ps(0).Y - ps(i).Y * ps(0).X
            Else
                S = S + ps(i).X * ps(i + 1).Y - ps(i).Y * ps(i + 1).X
            End If
        Next
        Return CTDbl(Math.Abs(S) * 0.5)
    End Function

    ''' <summary>
    ''' Rounds to three decimals by working on the number's text: the fraction's fourth digit
    ''' decides whether the third is bumped, and ClearXSLPart then trims trailing zeros. For example
    ''' 2.34567 becomes 2.346 and 2.3414 becomes 2.341.
    ''' </summary>
    Public Shared Function CTDbl(ByVal value As Double) As Double
        If Not IsNumeric(value) Then
            Return 0
        End If
        ' Magnitudes below 0.001 return 0 before any text handling, so tiny values never reach the
        ' string code.
        If Math.Abs(value) < 0.001 Then
            Return 0
        End If
        ' The Double is turned into text with the current culture. Where the decimal separator is
        ' not a period, the Contains test fails and the value is returned unchanged through the
        ' last line.
        Dim s As String = value
        If s.Contains(".") Then
            ' yzzhs holds everything before the period, including any minus sign, and xszhs holds
            ' the fraction digits after it.
            Dim yzzhs As String = s.Substring(0, s.IndexOf(Char.Parse(".")))
            Dim xszhs As String = s.Substring(s.IndexOf(Char.Parse(".")) + 1, s.Length - 1 - s.IndexOf(Char.Parse(".")))
            ' Only fractions with more than three digits need rounding; lateNum keeps the first
            ' four fraction digits, and its fourth digit is the rounding digit.
            If xszhs.Length > 3 Then
                Dim lateNum As String = xszhs.Substring(0, 4)
                Dim fourn As Integer = lateNum.Substring(3, 1)
                If fourn >= 5 Then
                    Dim threen As Integer = CInt(lateNum.Substring(0, 3)) + 1
                    ' A carry from 999 to 1000 moves into the integer part. For 1.9996 the result
                    ' is CInt("1") + 1 = 2, and an integer part of "-0" returns -1.
                    If threen = 1000 Then
                        If yzzhs = "-0" Then
                            Return -1
                        Else
                            Return CInt(yzzhs) + 1
                        End If
                    Else
                        Dim rets As String = ""
                        ' Leading zeros lost by the integer addition are padded back. For 0.0045
                        ' the digits "004" plus one give 5, written as "0.005"; a result of 45 is
                        ' written as ".045".
                        If threen < 10 Then
                            rets = yzzhs & ".00" & threen
                            Return ClearXSLPart(rets)
                        ElseIf threen < 100 Then
                            rets = yzzhs & ".0" & threen
                            Return ClearXSLPart(rets)
                        Else
                            rets = yzzhs & "." & threen
                            Return ClearXSLPart(rets)
                        End If
                    End If
                Else
                    ' A rounding digit below 5 just truncates to three fraction digits.
                    Dim rets As String = ""
                    rets = yzzhs + "." + lateNum.Substring(0, 3)
                    Return ClearXSLPart(rets)
                End If
            Else
                ' Three or fewer fraction digits are kept as they are, and ClearXSLPart only
                ' strips trailing zeros.
                Dim rets As String = ""
                rets = yzzhs + "." + xszhs
                Return ClearXSLPart(rets)
            End If
        End If
        ' With no period in the text, the string is converted back to Double on return.
        Return s
    End Function
    ''' <summary>
    ''' Removes trailing zeros from a decimal string and returns it as a Double through implicit
    ''' conversion. "2.340" gives 2.34 and "5.000" gives 5; a fraction part that is not numeric
    ''' gives 0.
    ''' </summary>
    Public Shared Function ClearXSLPart(ByVal str As String) As Double
        If str.Contains(".") Then
            Dim yzzhs As String = str.Substring(0, str.IndexOf(Char.Parse(".")))
            Dim xszhs As String = str.Substring(str.IndexOf(Char.Parse(".")) + 1, str.Length - 1 - str.IndexOf(Char.Parse(".")))
            If IsNumeric(xszhs) Then
                For i As Integer = 0 To xszhs.Length - 1
                    ' Scans the fraction from its right end; i counts the zeros passed until the
                    ' first nonzero digit, and that count is cut off.
                    If xszhs.Substring(xszhs.Length - 1 - i, 1) <> "0" Then
                        Dim rets As String
                        rets = yzzhs + "." + xszhs.Substring(0, xszhs.Length - i)
                        Return rets
                    End If
                Next
                ' An all-zero fraction leaves only the integer part, which goes through CInt, so
                ' "-0.000" yields 0.
                Return CInt(yzzhs)
            Else
                Return 0
            End If
        Else
            ' Text without a period goes straight through CInt, which rounds and is limited to the
            ' Integer range.
            Return CInt(str)
        End If
    End Function
    ''' <summary>
    ''' The same shoelace area as CalcArea, but without CTDbl, so the full Double precision is kept;
    ''' RepeatIncisePolygon uses it for each piece it adds up.
    ''' </summary>
    Public Shared Function CalcNormalArea(ByRef ps() As PointDouble) As Double
        Dim i As Integer
        Dim S As Double

        For i = 0 To ps.Length - 1
            If i = ps.Length - 1 Then
                S = S + ps(i).X * ps(0).Y - ps(i).Y * ps(0).X

            Else
                S = S + ps(i).X * ps(i + 1).Y - ps(i).Y * ps(i + 1).X


            End If
        Next
        Return Math.Abs(S) * 0.5
    End Function
    ''' <summary>
    ''' Copies the circular run of vertices from startIdx to endIdx, both included, wrapping past
    ''' the end of the array. For length 6, start 4 and end 1, cnt = 6 − 4 + 1 + 1 = 4 and the copy
    ''' is indices 4, 5, 0, 1.
    ''' </summary>
    Private Shared Function GetArrayData(ByRef ps() As PointDouble, ByVal startIdx As Integer, ByVal endIdx As Integer) As PointDouble()
        Dim idx As Integer
        Dim i As Integer
        Dim cnt As Integer

        ' With endIdx above startIdx there is no wrap; otherwise the count spans the tail of the
        ' array plus the head up to endIdx.
        If endIdx > startIdx Then
            cnt = endIdx - startIdx + 1
        Else
            cnt = ps.Length - startIdx + endIdx + 1
        End If
        Dim nps(cnt - 1) As PointDouble
        idx = startIdx
        i = 0
        ' Walks forward one index at a time, jumping from the last index back to 0, until the end
        ' index is reached.
        While idx <> endIdx
            nps(i) = ps(idx)
            i = i + 1
            idx = idx + 1
            If idx = ps.Length Then
                idx = 0
            End If
        End While
        ' The loop stops on reaching endIdx without copying it, so the end vertex is stored here
        ' to make the range inclusive.
        nps(i) = ps(idx)
        Return nps
    End Function
    ''' <summary>
    ''' Adds the polygon's area into sum by cutting it into pieces until IncisePolygon finds no cut,
    ''' then adding each piece's shoelace area. sum is only added to, so the caller must set it
    ''' before the first call.
    ''' </summary>
    Private Shared Sub RepeatIncisePolygon(ByRef ps() As PointDouble, ByRef sum As Double)
        Dim startIdx As Integer
        Dim endIdx As Integer
        If Not IncisePolygon(ps, startIdx, endIdx) Then
            ' The two pieces are the runs start→end and end→start, so both contain the cut's two
            ' end vertices, and together they cover every vertex of the ring.
            Dim ps1() As PointDouble = GetArrayData(ps, startIdx, endIdx)
            Dim ps2() As PointDouble = GetArrayData(ps, endIdx, startIdx)
            RepeatIncisePolygon(ps1, sum)
            RepeatIncisePolygon(ps2, sum)
        Else
            ' When no cut is found, the whole ring's shoelace area is added as one piece.
            sum += CalcNormalArea(ps)
        End If
    End Sub
    ''' <summary>
    ''' Looks for a diagonal that cuts the ring. For each vertex i it turns the frame so the edge
    ''' i→i+1 lies along +x, then reads the turn at i+1 from the sign of the next vertex's Y. The
    ''' first nonzero turn sets flag. A later vertex turning the other way starts a scan for the
    ''' first following vertex back on the flag side. Returns True when no cut is found and False
    ''' with startIdx and endIdx set when one is.
    ''' </summary>
    Private Shared Function IncisePolygon(ByRef ps() As PointDouble, ByRef startIdx As Integer, ByRef endIdx As Integer) As Boolean
        Dim i As Integer
        Dim ang As Double
        Dim ai As Integer
        Dim rp As PointDouble
        Dim flag As Integer = 0

        For i = 0 To ps.Length - 1
            ai = i + 1
            If ai = ps.Length Then ai = 0
            ' GetLineAngle gives the direction of edge i→i+1 in whole degrees, and the minus sign
            ' turns that edge onto the +x axis, give or take half a degree of rounding.
            ang = -GetLineAngle(ps(ai).X, ps(ai).Y, ps(i).X, ps(i).Y)
            ai = ai + 1
            If ai = ps.Length Then ai = 0
            ' rp is the vertex after i+1, expressed relative to ps(i) before the rotation.
            rp = ps(ai)
            rp.X = rp.X - ps(i).X
            rp.Y = rp.Y - ps(i).Y
            RotatePoint(rp, ang)
            ' flag comes from the first vertex whose turn is not straight, so the reference is
            ' that vertex's turn direction, not the ring's overall winding.
            If flag = 0 Then
                If rp.Y > 0 Then
                    flag = 1
                ElseIf rp.Y < 0 Then
                    flag = -1
                End If
            Else
                ' Both empty Then branches mean the turn is opposite to flag and fall through to
                ' the cut search; turns on the flag side or straight ones go on to the next i.
                If flag = 1 AndAlso rp.Y < 0 Then
                ElseIf flag = -1 AndAlso rp.Y > 0 Then
                Else
                    Continue For
                End If
                ' Starts one past rp and keeps going round the ring in the same rotated frame of
                ' edge i, stopping at the first vertex on the flag side or on the edge line.
                ai = ai + 1
                If ai = ps.Length Then ai = 0
                While ai <> i
                    rp = ps(ai)
                    rp.X = rp.X - ps(i).X
                    rp.Y = rp.Y - ps(i).Y
                    RotatePoint(rp, ang)
                    If flag = 1 AndAlso rp.Y >= 0 Then Exit While
                    If flag = -1 AndAlso rp.Y <= 0 Then Exit While
                    ai = ai + 1
                    If ai = ps.Length Then ai = 0
                End While
                ' Coming all the way back to i means no such vertex exists, so the ring is
                ' reported as needing no cut.
                If ai = i Then
                    Return True
                End If
                ' The cut runs from vertex i+1, wrapped to 0 past the end, to the vertex found by
                ' the scan.
                startIdx = i + 1
                If startIdx = ps.Length Then
                    startIdx = 0
                End If
                endIdx = ai
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns how much area ExistMbr would gain if grown to cover NewMbr. For example, an existing
    ''' box 0..10 × 0..10 (area 100) and a new box 5..15 × 5..8 give the union 0..15 × 0..10 (area
    ''' 150), so the result is 50.
    ''' </summary>
    Public Shared Function CalcAreaDiff(ByVal NewMbr As MBRVar, ByRef ExistMbr As MBRVar) As Double
        Dim ret As Double
        ' NewMbr is widened to the union only when one of its sides reaches past ExistMbr;
        ' otherwise it is left as given.
        If NewMbr.XMin < ExistMbr.XMin Or NewMbr.YMin < ExistMbr.YMin Or _
            NewMbr.XMax > ExistMbr.XMax Or NewMbr.YMax > ExistMbr.YMax Then
            NewMbr.XMin = Math.Min(NewMbr.XMin, ExistMbr.XMin)
            NewMbr.YMin = Math.Min(NewMbr.YMin, ExistMbr.YMin)
            NewMbr.XMax = Math.Max(NewMbr.XMax, ExistMbr.XMax)
            NewMbr.YMax = Math.Max(NewMbr.YMax, ExistMbr.YMax)
        End If
        ' Both areas come from the MBR overload of CalcArea, so each span is multiplied as a Long.
        ret = CalcArea(NewMbr) - CalcArea(ExistMbr)
        CalcAreaDiff = ret
    End Function
    '计算点到直线的距离
    Public Shared Function Pt2LineDis(ByVal PtX As Double, ByVal PtY As Double, ByVal LineX1 As Double, ByVal LineY1 As Double, ByVal LineX2 As Double, ByVal LineY2 As Double) As Double
        Dim ret As Double
        ' Distance from a point to the infinite line through the two points, as |A·x + B·y + C| /
        ' √(A² + B²) with A = y1 − y2, B = x2 − x1 and C = x1·y2 − x2·y1. For the line
        ' (0,0)-(10,0) and the point (3, 4): A = 0, B = 10, C = 0, so 40 / 10 = 4. Two equal line
        ' points give 0 / 0.
        ret = Math.Abs((LineY1 - LineY2) * PtX + (LineX2 - LineX1) * PtY + LineX1 * LineY2 - LineX2 * LineY1) / Math.Sqrt((LineY1 - LineY2) * (LineY1 - LineY2) + (LineX2 - LineX1) * (LineX2 - LineX1))
        Return ret
    End Function
    ''' <summary>
    ''' Returns the foot of the perpendicular from the point onto the infinite line through the two
    ''' line points, rounded to integers when stored in the Point.
    ''' </summary>
    Public Shared Function NormalLineInterSect(ByVal PtX As Integer, ByVal PtY As Integer, ByVal LineX1 As Integer, ByVal LineY1 As Integer, ByVal LineX2 As Integer, ByVal LineY2 As Integer) As Point
        Dim k1, b1, k2, b2 As Double
        Dim ret As Point
        ' Vertical and horizontal lines are handled first because their slope, or the slope of
        ' their perpendicular, would divide by zero. Two equal line points also take the vertical
        ' branch and give (LineX1, PtY).
        If LineX1 = LineX2 Then
            ret.X = LineX1
            ret.Y = PtY
            Return ret
        ElseIf LineY1 = LineY2 Then
            ret.X = PtX
            ret.Y = LineY1
            Return ret
        Else
            ' In the general case the line has slope k1 and intercept b1, the perpendicular
            ' through the point has slope −1/k1, and x = (b2 − b1) / (k1 − k2). For the line
            ' (0,0)-(2,2) and the point (0, 2): k1 = 1, b1 = 0, k2 = −1, b2 = 2, so x = 1 and y =
            ' 1.
            k1 = (LineY2 - LineY1) / (LineX2 - LineX1)
            b1 = LineY1 - k1 * LineX1
            k2 = -1 / k1
            b2 = PtY - k2 * PtX
            ret.X = (b2 - b1) / (k1 - k2)
            ret.Y = k1 * ret.X + b1
            Return ret
        End If
    End Function
    ''' <summary>
    ''' Double version of the perpendicular foot with the same branches and no rounding of the
    ''' result.
    ''' </summary>
    Public Shared Function NormalLineInterSect(ByVal PtX As Double, ByVal PtY As Double, ByVal LineX1 As Double, ByVal LineY1 As Double, ByVal LineX2 As Double, ByVal LineY2 As Double) As PointDouble
        Dim k1, b1, k2, b2 As Double
        Dim ret As New PointDouble
        If LineX1 = LineX2 Then
            ret.X = LineX1
            ret.Y = PtY
            Return ret
        ElseIf LineY1 = LineY2 Then
            ret.X = PtX
            ret.Y = LineY1
            Return ret
        Else
            k1 = (LineY2 - LineY1) / (LineX2 - LineX1)
            b1 = LineY1 - k1 * LineX1
            k2 = -1 / k1
            b2 = PtY - k2 * PtX

            ret.X = (b2 - b1) / (k1 - k2)
            ret.Y = k1 * ret.X + b1
            Return ret
        End If
    End Function
    '保证两条直线有交点
    Public Shared Function LineInterSect(ByVal Line1P1 As PointDouble, ByVal Line1P2 As PointDouble, ByVal Line2P1 As PointDouble, ByVal Line2P2 As PointDouble) As PointDouble
        ' Intersects the two infinite lines. Integer.MaxValue in a coordinate marks a value that
        ' was not found. Both lines vertical, both horizontal, or slopes within 0.001 of each
        ' other return with X still at that marker, which the callers test.
        Dim k1, b1, k2, b2 As Double
        Dim ret As New PointDouble
        ret.X = Integer.MaxValue
        ret.Y = Integer.MaxValue
        ' A vertical or horizontal line fixes one coordinate of the answer straight away; its
        ' slope and intercept stay 0 from their declaration.
        If Line1P1.X = Line1P2.X Then
            If Line2P1.X = Line2P2.X Then
                Return ret
            Else
                ret.X = Line1P1.X
            End If
        ElseIf Line1P1.Y = Line1P2.Y Then
            If Line2P1.Y = Line2P2.Y Then
                Return ret
            Else
                ret.Y = Line1P1.Y
            End If
        Else
            k1 = (Line1P2.Y - Line1P1.Y) / (Line1P2.X - Line1P1.X)
            b1 = Line1P1.Y - k1 * Line1P1.X
        End If
        If Line2P1.X = Line2P2.X Then
            ret.X = Line2P1.X
        ElseIf Line2P1.Y = Line2P2.Y Then
            ret.Y = Line2P1.Y
        Else
            k2 = (Line2P2.Y - Line2P1.Y) / (Line2P2.X - Line2P1.X)
            b2 = Line2P1.Y - k2 * Line2P1.X
        End If
        ' Axis-aligned lines leave their slope at 0, so a vertical line against a horizontal one
        ' passes this test and returns the crossing already filled in. For example, x = 3 and y =
        ' 5 give (3, 5).
        If Math.Abs(k1 - k2) < 0.001 Then Return ret
        ' X is known from a vertical line, so Y comes from the other line's equation. For example,
        ' x = 2 against the line through (0,0) and (4,4) gives Y = 2.
        If ret.X <> Integer.MaxValue Then
            If ret.Y = Integer.MaxValue Then
                If Line1P1.X = Line1P2.X Then
                    ret.Y = CInt(k2 * ret.X + b2)
                Else
                    ret.Y = CInt(k1 * ret.X + b1)
                End If
            End If
        ElseIf ret.Y <> Integer.MaxValue Then
            If Line1P1.Y = Line1P2.Y Then
                ret.X = CInt((ret.Y - b2) / k2)
            Else
                ret.X = CInt((ret.Y - b1) / k1)
            End If
        Else
            ' Both lines are sloped, so x = (b2 − b1) / (k1 − k2). Both coordinates are rounded
            ' with CInt even though the result type holds doubles.
            ret.X = CInt((b2 - b1) / (k1 - k2))
            ret.Y = CInt(k1 * ret.X + b1)
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Integer version of the line intersection. Results are rounded when stored in the Point.
    ''' </summary>
    Public Shared Function LineInterSect(ByVal Line1P1 As Point, ByVal Line1P2 As Point, ByVal Line2P1 As Point, ByVal Line2P2 As Point) As Point
        Dim k1, b1, k2, b2 As Double
        Dim ret As Point
        ' A shared endpoint is returned before any slope work, so two segments meeting end to end
        ' return that point even if they lie on one line, and the not-found marker is never
        ' produced for them.
        If Line1P1.Equals(Line2P1) OrElse Line1P1.Equals(Line2P2) Then
            Return Line1P1
        End If
        If Line1P2.Equals(Line2P1) OrElse Line1P2.Equals(Line2P2) Then
            Return Line1P2
        End If

        ' Same not-found marker as the PointDouble overload; callers such as IsLineCross and
        ' LineCross test X against it.
        ret.X = Integer.MaxValue
        ret.Y = Integer.MaxValue
        If Line1P1.X = Line1P2.X Then
            If Line2P1.X = Line2P2.X Then
                Return ret
            Else
                ret.X = Line1P1.X
            End If
        ElseIf Line1P1.Y = Line1P2.Y Then
            If Line2P1.Y = Line2P2.Y Then
                Return ret
            Else
                ret.Y = Line1P1.Y
            End If
        Else
            k1 = (Line1P2.Y - Line1P1.Y) / (Line1P2.X - Line1P1.X)
            b1 = Line1P1.Y - k1 * Line1P1.X
        End If
        If Line2P1.X = Line2P2.X Then
            ret.X = Line2P1.X
        ElseIf Line2P1.Y = Line2P2.Y Then
            ret.Y = Line2P1.Y
        Else
            k2 = (Line2P2.Y - Line2P1.Y) / (Line2P2.X - Line2P1.X)
            b2 = Line2P1.Y - k2 * Line2P1.X
        End If
        If Math.Abs(k1 - k2) < 0.001 Then Return ret
        If ret.X <> Integer.MaxValue Then
            If ret.Y = Integer.MaxValue Then
                If Line1P1.X = Line1P2.X Then
                    ret.Y = k2 * ret.X + b2
                Else
                    ret.Y = k1 * ret.X + b1
                End If
            End If
        ElseIf ret.Y <> Integer.MaxValue Then
            If Line1P1.Y = Line1P2.Y Then
                ret.X = (ret.Y - b2) / k2
            Else
                ret.X = (ret.Y - b1) / k1
            End If
        Else
            ret.X = (b2 - b1) / (k1 - k2)
            ret.Y = k1 * ret.X + b1
        End If
        Return ret
    End Function
    '比较字节集
    Public Shared Function Compare(ByRef buf1() As Byte, ByRef buf2() As Byte) As Boolean
        ' Compares two byte arrays element by element; different lengths give False.
        Dim i As Integer
        ' Two Nothing arrays count as equal.
        If buf1 Is Nothing And buf2 Is Nothing Then
            Return True
        End If
        If buf1.Length = buf2.Length Then
            For i = 0 To buf1.Length - 1
                If buf1(i) <> buf2(i) Then
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Packs the points as 8 bytes each: X as a 4-byte Integer, then Y, in BitConverter's machine
    ''' byte order. The buffer is reallocated to fit, so its old contents are dropped, and an empty
    ''' point array gives an empty buffer.
    ''' </summary>
    Public Shared Sub WriteInBuf(ByRef ps() As PointF, ByRef buf() As Byte)
        Dim i As Integer
        Dim x, y As Integer
        ReDim buf(ps.Length * 8 - 1)
        For i = 0 To ps.Length - 1
            ' Single coordinates are rounded to Integer here, so the packed data holds whole
            ' numbers only.
            x = ps(i).X
            y = ps(i).Y
            Array.Copy(BitConverter.GetBytes(x), 0, buf, i * 8, 4)
            Array.Copy(BitConverter.GetBytes(y), 0, buf, i * 8 + 4, 4)
        Next i
    End Sub
    ''' <summary>
    ''' Same layout for integer points, with no rounding; for 3 points the buffer has 24 bytes and
    ''' the second point's Y starts at byte 12.
    ''' </summary>
    Public Shared Sub WriteInBuf(ByRef ps() As Point, ByRef buf() As Byte)
        Dim i As Integer
        ReDim buf(ps.Length * 8 - 1)
        For i = 0 To ps.Length - 1
            Array.Copy(BitConverter.GetBytes(ps(i).X), 0, buf, i * 8, 4)
            Array.Copy(BitConverter.GetBytes(ps(i).Y), 0, buf, i * 8 + 4, 4)
        Next i
    End Sub

    '判断一个矩形区域是否与由两个点(即一个线段)相交
    Public Shared Function Intersect(ByVal P1 As PointDouble, ByVal P2 As PointDouble, ByVal mbr As MBRVar) As Boolean
        ' Tests a segment against a box. An endpoint that the box's IsVisible reports as inside
        ' answers True at once.
        If mbr.IsVisible(P1) OrElse mbr.IsVisible(P2) Then Return True
        Dim v1, v2, v3, v4 As Integer
        ' Each value is the cross product of the segment's direction with the vector from P1 to
        ' one box corner; its sign tells which side of the line through P1 and P2 that corner lies
        ' on. The results are rounded into Integer variables.
        v1 = (P2.Y - P1.Y) * (mbr.XMin - P1.X) - (P2.X - P1.X) * (mbr.YMin - P1.Y)
        v2 = (P2.Y - P1.Y) * (mbr.XMin - P1.X) - (P2.X - P1.X) * (mbr.YMax - P1.Y)
        v3 = (P2.Y - P1.Y) * (mbr.XMax - P1.X) - (P2.X - P1.X) * (mbr.YMin - P1.Y)
        v4 = (P2.Y - P1.Y) * (mbr.XMax - P1.X) - (P2.X - P1.X) * (mbr.YMax - P1.Y)
        ' All four corners strictly on one side means the line misses the box; any other mix of
        ' signs, or a corner exactly on the line, counts as a hit.
        If (v1 > 0 AndAlso v2 > 0 AndAlso v3 > 0 AndAlso v4 > 0) OrElse (v1 < 0 AndAlso v2 < 0 AndAlso v3 < 0 AndAlso v4 < 0) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Integer version of the segment–box test, adding an overlap check on each axis before the
    ''' side test.
    ''' </summary>
    Public Shared Function Intersect(ByVal P1X As Integer, ByVal P1Y As Integer, ByVal P2X As Integer, ByVal P2Y As Integer, ByRef mbr As MBRVar) As Boolean
        Dim v1, v2, v3, v4 As Long
        ' Endpoint tests use inclusive bounds, so a point on the box edge counts as inside.
        If (P1X >= mbr.XMin And P1X <= mbr.XMax And P1Y >= mbr.YMin And P1Y <= mbr.YMax) OrElse _
            (P2X >= mbr.XMin And P2X <= mbr.XMax And P2Y >= mbr.YMin And P2Y <= mbr.YMax) Then
            Return True
        End If
        ' Projection test on each axis: twice the distance between the centres of the segment's
        ' extent and the box's extent is compared with the sum of the two widths. For a segment
        ' over x 0..4 and a box over x 10..20, |4 − 30| = 26 > 4 + 10 = 14, so they are apart and
        ' the result is False.
        If Math.Abs(P1X + P2X - mbr.XMin - mbr.XMax) > Math.Abs(P1X - P2X) + (mbr.XMax - mbr.XMin) OrElse _
            Math.Abs(P1Y + P2Y - mbr.YMin - mbr.YMax) > Math.Abs(P1Y - P2Y) + (mbr.YMax - mbr.YMin) Then
            Return False
        End If

        ' Each factor is widened to Long before multiplying so that products of large coordinates
        ' do not overflow Integer.
        v1 = CLng(P2Y - P1Y) * CLng(mbr.XMin - P1X) - CLng(P2X - P1X) * CLng(mbr.YMin - P1Y)
        v2 = CLng(P2Y - P1Y) * CLng(mbr.XMin - P1X) - CLng(P2X - P1X) * CLng(mbr.YMax - P1Y)
        v3 = CLng(P2Y - P1Y) * CLng(mbr.XMax - P1X) - CLng(P2X - P1X) * CLng(mbr.YMin - P1Y)
        v4 = CLng(P2Y - P1Y) * CLng(mbr.XMax - P1X) - CLng(P2X - P1X) * CLng(mbr.YMax - P1Y)
        If (v1 > 0 AndAlso v2 > 0 AndAlso v3 > 0 AndAlso v4 > 0) OrElse (v1 < 0 AndAlso v2 < 0 AndAlso v3 < 0 AndAlso v4 < 0) Then
            Return False
        Else
            Return True
        End If
    End Function
    '点是否在多边形内
    Public Shared Function IsVisiable(ByVal pt As Point, ByVal pts() As Point) As Boolean
        ' Tests whether the point lies inside the polygon by building a Region from a path of
        ' joined lines, which is filled as a closed figure. Both GDI+ objects are disposed before
        ' returning.
        Dim ret As Boolean
        Dim path As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        path.AddLines(pts)
        Dim myregion As Region = New Region(path)
        ret = myregion.IsVisible(pt)
        myregion.Dispose()
        myregion = Nothing
        path.Dispose()
        path = Nothing
        Return ret
    End Function
    '判断椭圆mbr与四边形mbr是否相交,FullContain为True时，判断四边形mbr是否完全包含椭圆
    Public Shared Function Intersect(ByVal mbr As MBRVar, ByVal EllipseMbr As MBRVar, Optional ByVal FullContain As Boolean = True) As Boolean
        ' Classifies the box against the ellipse inscribed in EllipseMbr by checking only the
        ' box's four corners with the normalised value (x − cx)² / A + (y − cy)² / B, where A and
        ' B are the squared half-axes. A value of 1 lies on the ellipse. For the ellipse box 0..20
        ' × 0..10 the centre is (10, 5), A = 100 and B = 25, so the corner (10, 0) gives exactly
        ' 1.
        Dim CenterX, CenterY As Long
        Dim EllipseA, EllipseB As Long
        Dim distPow1, distPow2, distPow3, distPow4 As Double
        ' The centre is rounded to whole units, and the squared half-axes are stored as Long, so
        ' odd spans lose their fraction.
        CenterX = CInt(EllipseMbr.XMin + (EllipseMbr.XMax - EllipseMbr.XMin) / 2)
        CenterY = CInt(EllipseMbr.YMin + (EllipseMbr.YMax - EllipseMbr.YMin) / 2)
        EllipseA = ((EllipseMbr.XMax - EllipseMbr.XMin) / 2) ^ 2
        EllipseB = ((EllipseMbr.YMax - EllipseMbr.YMin) / 2) ^ 2
        distPow1 = (mbr.XMin - CenterX) ^ 2 / EllipseA + (mbr.YMin - CenterY) ^ 2 / EllipseB
        distPow2 = (mbr.XMin - CenterX) ^ 2 / EllipseA + (mbr.YMax - CenterY) ^ 2 / EllipseB
        distPow3 = (mbr.XMax - CenterX) ^ 2 / EllipseA + (mbr.YMin - CenterY) ^ 2 / EllipseB
        distPow4 = (mbr.XMax - CenterX) ^ 2 / EllipseA + (mbr.YMax - CenterY) ^ 2 / EllipseB
        ' With FullContain set, all four corners on or inside the ellipse answer True.
        If FullContain AndAlso distPow1 <= 1 AndAlso distPow2 <= 1 AndAlso distPow3 <= 1 AndAlso distPow4 <= 1 Then
            Return True
        End If
        ' Empty Then branch: at least one corner on or outside lets the test go on, and four
        ' corners strictly inside return False.
        If distPow1 >= 1 OrElse _
            distPow2 >= 1 OrElse _
            distPow3 >= 1 OrElse _
            distPow4 >= 1 Then

        Else
            Return False
        End If
        ' At least one corner on or inside is needed too, so four corners strictly outside return
        ' False; a box whose corners fall on both sides returns True.
        If distPow1 <= 1 OrElse _
            distPow2 <= 1 OrElse _
            distPow3 <= 1 OrElse _
            distPow4 <= 1 Then

        Else
            Return False
        End If
        Return True
    End Function
    Public Shared Function Intersect(ByVal mbr As MBRVar, ByVal EllipseMbr As MBRVar, ByVal ArcMbr As MBRVar) As Boolean
        ' Clips the box to the arc's bounding box, then uses the corner test without the
        ' full-containment case.
        mbr.XMin = Math.Max(mbr.XMin, ArcMbr.XMin)
        mbr.XMax = Math.Min(mbr.XMax, ArcMbr.XMax)
        mbr.YMin = Math.Max(mbr.YMin, ArcMbr.YMin)
        mbr.YMax = Math.Min(mbr.YMax, ArcMbr.YMax)
        Return Intersect(mbr, EllipseMbr, False)
    End Function

    '点是否在多边形内(或者直接与多边形相交)
    Public Shared Function IsVisiable(ByVal mbr As MBRVar, ByVal pts() As Point) As Boolean
        ' Region.IsVisible with a rectangle answers True when any part of the rectangle overlaps
        ' the filled polygon, not only when it lies fully inside.
        Dim ret As Boolean
        Dim path As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        path.AddLines(pts)
        Dim myregion As Region = New Region(path)
        ' The box is turned into a Rectangle with width and height taken as max minus min.
        ret = myregion.IsVisible(New Rectangle(mbr.XMin, mbr.YMin, mbr.XMax - mbr.XMin, mbr.YMax - mbr.YMin))
        myregion.Dispose()
        myregion = Nothing
        path.Dispose()
        path = Nothing
        Return ret
    End Function
    ''' <summary>
    ''' Builds the path from the captured points' segments, using the original coordinates when
    ''' FilePos is True and the screen coordinates otherwise, then tests the box bounds for any
    ''' overlap with the filled region.
    ''' </summary>
    Public Shared Function IsVisiable(ByVal mbr As MBRVar, ByVal pts() As CapturePoint, Optional ByVal FilePos As Boolean = False) As Boolean
        Dim ret As Boolean
        Dim path As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        ' Segments join point i−1 to point i, so fewer than two points add nothing to the path.
        For i As Integer = 1 To pts.Length - 1
            If FilePos Then
                path.AddLine(pts(i - 1).OriginPoint, pts(i).OriginPoint)
            Else
                path.AddLine(pts(i - 1).ScreenPoint, pts(i).ScreenPoint)
            End If
        Next
        Dim myregion As Region = New Region(path)
        ret = myregion.IsVisible(mbr.GetBound)
        myregion.Dispose()
        myregion = Nothing
        path.Dispose()
        path = Nothing
        Return ret
    End Function
    ''' <summary>
    ''' The ^ operator works in Double, so squares of large differences stay in floating point.
    ''' </summary>
    Public Shared Function CalcDistance(ByVal P1 As PointDouble, ByVal P2 As PointDouble) As Double
        Return Math.Sqrt((P1.X - P2.X) ^ 2 + (P1.Y - P2.Y) ^ 2)
    End Function
    ''' <summary>
    ''' Overloads for integer coordinates, Double coordinates and Point give the same Euclidean
    ''' distance; only the parameter types differ.
    ''' </summary>
    Public Shared Function CalcDistance(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Double
        Return Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
    End Function
    Public Shared Function CalcDistance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
    End Function
    Public Shared Function CalcDistance(ByVal P1 As Point, ByVal P2 As Point) As Double
        Return Math.Sqrt((P1.X - P2.X) ^ 2 + (P1.Y - P2.Y) ^ 2)
    End Function

    ''' <summary>
    ''' Treats two segments as lying over each other when their lines were reported parallel and
    ''' their perpendicular distances from the origin differ by less than 2·diff. For the horizontal
    ''' lines y = 10 and y = 13 with diff = 2, |10 − 13| = 3 &lt; 4 gives True.
    ''' </summary>
    Public Shared Function IsLineCover(ByVal sP1 As Point, ByVal sP2 As Point, ByVal dP1 As Point, ByVal dP2 As Point, ByVal diff As Integer) As Boolean
        Dim interSectPt As Point
        interSectPt = LineInterSect(sP1, sP2, dP1, dP2)
        ' Segments that share an endpoint get that point back from LineInterSect, so they never
        ' reach the parallel branch and return False.
        If interSectPt.X = Integer.MaxValue AndAlso _
            Math.Abs(Pt2LineDis(0, 0, sP1.X, sP1.Y, sP2.X, sP2.Y) - Pt2LineDis(0, 0, dP1.X, dP1.Y, dP2.X, dP2.Y)) < 2 * diff Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function IsLineCross(ByRef sP1 As Point, ByRef sP2 As Point, ByRef dP1 As Point, ByRef dP2 As Point) As Boolean
        Dim interSectPt As Point
        interSectPt = LineInterSect(sP1, sP2, dP1, dP2)
        ' A parallel result means no crossing; otherwise the rounded crossing must sit inside the
        ' bounding ranges of both segments to count.
        If interSectPt.X = Integer.MaxValue Then
            Return False
        ElseIf interSectPt.X < Math.Min(sP1.X, sP2.X) OrElse _
            interSectPt.X < Math.Min(dP1.X, dP2.X) OrElse _
            interSectPt.X > Math.Max(sP1.X, sP2.X) OrElse _
            interSectPt.X > Math.Max(dP1.X, dP2.X) OrElse _
            interSectPt.Y < Math.Min(sP1.Y, sP2.Y) OrElse _
            interSectPt.Y < Math.Min(dP1.Y, dP2.Y) OrElse _
            interSectPt.Y > Math.Max(sP1.Y, sP2.Y) OrElse _
            interSectPt.Y > Math.Max(dP1.Y, dP2.Y) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Classifies two segments and may trim them to their crossing. Returns 0 when they do not meet
    ''' within the tolerance diff, 1 when parallel and closer than 2·diff, 2 when the crossing is
    ''' near an end of both segments (both are then cut back to it), and 3 for any other crossing
    ''' within tolerance. cPt receives the line crossing.
    ''' </summary>
    Public Shared Function LineCross(ByRef sP1 As Point, ByRef sP2 As Point, ByRef dP1 As Point, ByRef dP2 As Point, ByRef cPt As Point, ByVal diff As Integer, ByRef sPos As Integer, ByRef dPos As Integer) As Integer
        Dim dist As Integer
        cPt = LineInterSect(sP1, sP2, dP1, dP2)
        ' Parallel lines are told apart by their perpendicular distances from the origin, the same
        ' measure IsLineCover uses.
        If cPt.X = Integer.MaxValue Then
            If Math.Abs(Pt2LineDis(0, 0, sP1.X, sP1.Y, sP2.X, sP2.Y) - Pt2LineDis(0, 0, dP1.X, dP1.Y, dP2.X, dP2.Y)) < 2 * diff Then
                Return 1
            Else
                Return 0
            End If
        End If
        Dim dist1, dist2, dist3, dist4 As Integer
        ' Distances are rounded into Integer variables, so comparisons with diff work in whole
        ' units.
        dist = CalDisp(sP1.X, sP1.Y, sP2.X, sP2.Y)
        dist1 = CalDisp(cPt.X, cPt.Y, sP1.X, sP1.Y)
        dist2 = CalDisp(cPt.X, cPt.Y, sP2.X, sP2.Y)
        dist3 = CalDisp(dP1.X, dP1.Y, dP2.X, dP2.Y)
        dist4 = CalDisp(cPt.X, cPt.Y, dP1.X, dP1.Y)
        Dim dist5 As Integer
        dist5 = CalDisp(cPt.X, cPt.Y, dP2.X, dP2.Y)
        ' The crossing counts as on a segment when the distances to its two ends exceed that
        ' segment's length by no more than diff, the same triangle test as IsOnLine.
        If CLng(dist1) + CLng(dist2) - dist > diff OrElse _
            CLng(dist4) + CLng(dist5) - dist3 > diff Then
            Return 0
        End If
        ' Both segments must have an end within diff of the crossing for the trim branch to run.
        If dist1 <= diff OrElse dist2 <= diff Then 'sp1 ep1
            If dist4 <= diff OrElse dist5 <= diff Then
                ' The end farther from the crossing is kept as P1 and P2 becomes the crossing. For
                ' s = (0,0)-(10,0) and d = (10,1)-(10,10) with diff = 2, the crossing is (10, 0).
                ' dist1 = 10 and dist2 = 0 give sPos = 1 and sP2 = (10, 0). dist4 = 1 and dist5 =
                ' 10 move dP2 into dP1, giving dPos = 0 and dP2 = (10, 0); the result is 2.
                If dist1 < dist2 Then
                    sP1 = sP2
                    sPos = 0
                Else
                    sPos = 1
                End If
                If dist4 < dist5 Then
                    dP1 = dP2
                    dPos = 0
                Else
                    dPos = 1
                End If
                ' sPos and dPos record which original end was kept: 1 for the old P1, 0 for the
                ' old P2.
                sP2 = cPt
                dP2 = cPt
                Return 2
            End If
        End If
        Return 3
    End Function
    ''' <summary>
    ''' PointDouble version of the same classification and trim; the distances are still rounded to
    ''' Integer, so diff works in whole units here too.
    ''' </summary>
    Public Shared Function LineCross(ByRef sP1 As PointDouble, ByRef sP2 As PointDouble, ByRef dP1 As PointDouble, ByRef dP2 As PointDouble, ByRef cPt As PointDouble, ByVal diff As Integer, ByRef sPos As Integer, ByRef dPos As Integer) As Integer
        Dim dist As Integer
        cPt = LineInterSect(sP1, sP2, dP1, dP2)
        If cPt.X = Integer.MaxValue Then
            If Math.Abs(Pt2LineDis(0, 0, sP1.X, sP1.Y, sP2.X, sP2.Y) - Pt2LineDis(0, 0, dP1.X, dP1.Y, dP2.X, dP2.Y)) < 2 * diff Then
                Return 1
            Else
                Return 0
            End If
        End If
        Dim dist1, dist2, dist3, dist4 As Integer
        dist = CalDisp(sP1.X, sP1.Y, sP2.X, sP2.Y)
        dist1 = CalDisp(cPt.X, cPt.Y, sP1.X, sP1.Y)
        dist2 = CalDisp(cPt.X, cPt.Y, sP2.X, sP2.Y)
        dist3 = CalDisp(dP1.X, dP1.Y, dP2.X, dP2.Y)
        dist4 = CalDisp(cPt.X, cPt.Y, dP1.X, dP1.Y)
        Dim dist5 As Integer
        dist5 = CalDisp(cPt.X, cPt.Y, dP2.X, dP2.Y)
        If CLng(dist1) + CLng(dist2) - dist > diff OrElse _
            CLng(dist4) + CLng(dist5) - dist3 > diff Then
            Return 0
        End If
        If dist1 <= diff OrElse dist2 <= diff Then 'sp1 ep1
            If dist4 <= diff OrElse dist5 <= diff Then
                If dist1 < dist2 Then
                    sP1 = sP2
                    sPos = 0
                Else
                    sPos = 1
                End If
                If dist4 < dist5 Then
                    dP1 = dP2
                    dPos = 0
                Else
                    dPos = 1
                End If
                sP2 = cPt
                dP2 = cPt
                Return 2
            End If
        End If
        Return 3
    End Function
    ''' <summary>
    ''' Returns the distance from p to the nearer segment end, measured on Y for a vertical segment
    ''' and on X otherwise, negated when it is no larger than the segment's span on that axis. For
    ''' (0,0)-(10,0) and p.X = 3, min(3, 7) = 3 ≤ 10 gives −3.
    ''' </summary>
    Private Shared Function PointInLine(ByVal LineP1 As Point, ByVal LineP2 As Point, ByVal p As Point) As Integer
        Dim dist As Integer
        If LineP1.X = LineP2.X Then
            dist = Math.Min(Math.Abs(LineP1.Y - p.Y), Math.Abs(LineP2.Y - p.Y))
            If dist <= Math.Abs(LineP1.Y - LineP2.Y) Then
                Return -dist
            Else
                Return dist
            End If
        Else
            dist = Math.Min(Math.Abs(LineP1.X - p.X), Math.Abs(LineP2.X - p.X))
            If dist <= Math.Abs(LineP1.X - LineP2.X) Then
                Return -dist
            Else
                Return dist
            End If
        End If

    End Function
    ''' <summary>
    ''' Shifts the whole segment sideways by len. The side depends only on the slope, because Atan
    ''' of the slope lies between −90 and 90 degrees, so swapping p1 and p2 shifts it the same way.
    ''' </summary>
    Public Shared Sub MoveByCross(ByRef p1 As Point, ByRef p2 As Point, ByVal len As Integer) 'Len>0
        Dim dispY, dispX As Integer
        ' A vertical segment has no finite slope and is moved along X by len.
        If p2.X = p1.X Then
            p1.X += len
            p2.X += len
            Return
        End If
        ' With θ = Atan(slope), the offset is (len·sinθ, −len·cosθ). For the horizontal
        ' (0,0)-(10,0) and len 5, θ = 0 moves both ends to y = −5. Values are rounded into Integer
        ' here.
        dispY = len * Math.Sin(Math.Atan((p2.Y - p1.Y) / (p2.X - p1.X)))
        dispX = len * Math.Cos(Math.Atan((p2.Y - p1.Y) / (p2.X - p1.X)))
        p1.X += dispY
        p2.X += dispY
        p1.Y -= dispX
        p2.Y -= dispX
    End Sub
    ''' <summary>
    ''' Double version of the sideways shift with no rounding.
    ''' </summary>
    Public Shared Sub MoveByCross(ByRef p1 As PointDouble, ByRef p2 As PointDouble, ByVal len As Double) 'Len>0
        Dim dispY, dispX As Double
        If p2.X = p1.X Then
            p1.X += len
            p2.X += len
            Return
        End If
        dispY = len * Math.Sin(Math.Atan((p2.Y - p1.Y) / (p2.X - p1.X)))
        dispX = len * Math.Cos(Math.Atan((p2.Y - p1.Y) / (p2.X - p1.X)))
        p1.X += dispY
        p2.X += dispY
        p1.Y -= dispX
        p2.Y -= dispX
    End Sub
    'Len>0
    Public Shared Sub GetInnerPoint(ByVal sPT As Point, ByVal sDist As Integer, ByVal dPT As Point, ByVal dDist As Integer, ByVal cPT As Point, ByRef rPT As Point)
        ' Offsets the two edges that meet at corner cPT (sPT–cPT and dPT–cPT) by sDist and dDist,
        ' trying the four sign combinations in turn. The first combination whose offset lines
        ' cross no farther from sPT and from dPT than the corner is kept, which picks the crossing
        ' on the inner side of the corner. If none passes, rPT holds the crossing from the last
        ' try.
        Dim sp1, sp2, dp1, dp2 As Point
        sp1 = sPT
        sp2 = cPT
        MoveByCross(sp1, sp2, sDist)
        dp1 = dPT
        dp2 = cPT
        MoveByCross(dp1, dp2, dDist)
        rPT = LineInterSect(sp1, sp2, dp1, dp2)
        ' Example with s = (0,0), c = (10,0), d = (10,10) and both distances 2: the first three
        ' tries give (12,−2), (8,−2) and (12,2), each more than 10 from s or d. The fourth gives
        ' (8,2), about 8.25 from both, so rPT = (8, 2).
        If CalcDistance(sPT, rPT) <= CalcDistance(sPT, cPT) AndAlso CalcDistance(dPT, rPT) <= CalcDistance(dPT, cPT) Then
            sPT = sp1
            dPT = dp1
            Return
        End If
        'Len>0, dDist<0
        sp1 = sPT
        ' Second try: the s edge keeps its offset sign and the d edge is shifted the other way.
        sp2 = cPT
        MoveByCross(sp1, sp2, sDist)
        dp1 = dPT
        dp2 = cPT
        MoveByCross(dp1, dp2, -dDist)
        rPT = LineInterSect(sp1, sp2, dp1, dp2)
        If CalcDistance(sPT, rPT) <= CalcDistance(sPT, cPT) AndAlso CalcDistance(dPT, rPT) <= CalcDistance(dPT, cPT) Then
            sPT = sp1
            dPT = dp1
            Return
        End If
        'sDist<0,Len>0
        sp1 = sPT
        sp2 = cPT
        MoveByCross(sp1, sp2, -sDist)
        dp1 = dPT
        dp2 = cPT
        MoveByCross(dp1, dp2, dDist)
        rPT = LineInterSect(sp1, sp2, dp1, dp2)
        If CalcDistance(sPT, rPT) <= CalcDistance(sPT, cPT) AndAlso CalcDistance(dPT, rPT) <= CalcDistance(dPT, cPT) Then
            sPT = sp1
            dPT = dp1
            Return
        End If
        'Len<0
        sp1 = sPT
        sp2 = cPT
        MoveByCross(sp1, sp2, -sDist)
        dp1 = dPT
        dp2 = cPT
        MoveByCross(dp1, dp2, -dDist)
        rPT = LineInterSect(sp1, sp2, dp1, dp2)
        ' Fourth try with both offsets flipped; if it also fails, the routine ends with no
        ' combination chosen.
        If CalcDistance(sPT, rPT) <= CalcDistance(sPT, cPT) AndAlso CalcDistance(dPT, rPT) <= CalcDistance(dPT, cPT) Then
            sPT = sp1
            dPT = dp1
            Return
        End If
    End Sub
    ''' <summary>
    ''' Mirror of GetInnerPoint that keeps the first crossing at least as far from sPT and dPT as
    ''' the corner, which is the outer side.
    ''' </summary>
    Public Shared Sub GetOuterPoint(ByVal sPT As Point, ByVal sDist As Integer, ByVal dPT As Point, ByVal dDist As Integer, ByVal cPT As Point, ByRef rPT As Point)
        Dim sp1, sp2, dp1, dp2 As Point
        sp1 = sPT
        sp2 = cPT
        MoveByCross(sp1, sp2, sDist)
        dp1 = dPT
        dp2 = cPT
        MoveByCross(dp1, dp2, dDist)
        rPT = LineInterSect(sp1, sp2, dp1, dp2)
        ' With the same example as GetInnerPoint, the first try already gives (12, −2), about
        ' 12.17 from both s and d, so it is taken.
        If CalcDistance(sPT, rPT) >= CalcDistance(sPT, cPT) AndAlso CalcDistance(dPT, rPT) >= CalcDistance(dPT, cPT) Then
            sPT = sp1
            dPT = dp1
            Return
        End If
        'Len>0, dDist<0
        sp1 = sPT
        sp2 = cPT
        MoveByCross(sp1, sp2, sDist)
        dp1 = dPT
        dp2 = cPT
        MoveByCross(dp1, dp2, -dDist)
        rPT = LineInterSect(sp1, sp2, dp1, dp2)
        If CalcDistance(sPT, rPT) >= CalcDistance(sPT, cPT) AndAlso CalcDistance(dPT, rPT) >= CalcDistance(dPT, cPT) Then
            sPT = sp1
            dPT = dp1
            Return
        End If
        'sDist<0,Len>0
        sp1 = sPT
        sp2 = cPT
        MoveByCross(sp1, sp2, -sDist)
        dp1 = dPT
        dp2 = cPT
        MoveByCross(dp1, dp2, dDist)
        rPT = LineInterSect(sp1, sp2, dp1, dp2)
        If CalcDistance(sPT, rPT) >= CalcDistance(sPT, cPT) AndAlso CalcDistance(dPT, rPT) >= CalcDistance(dPT, cPT) Then
            sPT = sp1
            dPT = dp1
            Return
        End If
        'Len<0
        sp1 = sPT
        sp2 = cPT
        MoveByCross(sp1, sp2, -sDist)
        dp1 = dPT
        dp2 = cPT
        MoveByCross(dp1, dp2, -dDist)
        rPT = LineInterSect(sp1, sp2, dp1, dp2)
        If CalcDistance(sPT, rPT) >= CalcDistance(sPT, cPT) AndAlso CalcDistance(dPT, rPT) >= CalcDistance(dPT, cPT) Then
            sPT = sp1
            dPT = dp1
            Return
        End If
    End Sub
    Public Shared Function LineCross(ByVal sp1 As Point, ByVal sp2 As Point, ByVal dp1 As Point, ByRef dp2 As Point, ByRef rp As Point, Optional ByVal diff As Boolean = True) As Boolean
        Dim interSectPs As New Collection
        ' Finds the crossing of the two segments with LineLine; the diff argument plays no part in
        ' the result.
        LineLine(sp1.X, sp1.Y, sp2.X, sp2.Y, dp1.X, dp1.Y, dp2.X, dp2.Y, interSectPs)
        If interSectPs.Count = 0 Then
            Return False
        Else
            ' The Collection is 1-based, so items 1 and 2 are the crossing's x and y; they are
            ' rounded when stored in the Point.
            rp.X = interSectPs(1)
            rp.Y = interSectPs(2)
            Return True
        End If
    End Function
    ''' <summary>
    ''' PointDouble version of the segment crossing through LineLine, with no rounding.
    ''' </summary>
    Public Shared Function LineCross(ByVal sp1 As PointDouble, ByVal sp2 As PointDouble, ByVal dp1 As PointDouble, ByRef dp2 As PointDouble, ByRef rp As PointDouble, Optional ByVal diff As Boolean = True) As Boolean
        Dim interSectPs As New Collection
        LineLine(sp1.X, sp1.Y, sp2.X, sp2.Y, dp1.X, dp1.Y, dp2.X, dp2.Y, interSectPs)
        If interSectPs.Count = 0 Then
            Return False
        Else
            rp.X = interSectPs(1)
            rp.Y = interSectPs(2)
            Return True
        End If
    End Function
    Public Shared Sub Swap(ByRef v1 As Double, ByRef v2 As Double)
        Dim tmp As Double
        tmp = v1
        v1 = v2
        v2 = tmp
    End Sub
    ''' <summary>
    ''' Crosses two segments and adds x, then y, to result only when the crossing lies within both
    ''' segments' ranges, edges included. For (0,0)-(4,4) against (0,4)-(4,0): k1 = 1, b1 = 0, k2 =
    ''' −1, b2 = 4, so x = 2 and y = 2 are added.
    ''' </summary>
    Public Shared Sub LineLine(ByVal line1P1X As Double, ByVal line1P1Y As Double, ByVal line1P2X As Double, ByVal line1P2Y As Double, ByVal line2P1X As Double, ByVal line2P1Y As Double, ByVal line2P2X As Double, ByVal line2P2Y As Double, ByRef result As Collection)
        Dim k1, b1, k2, b2 As Double
        Dim rpx, rpy As Double
        ' result is cleared first, so an empty collection on return means no crossing.
        result.Clear()
        ' Two vertical or two horizontal segments are parallel, so they return with no point, even
        ' when they overlap along one line.
        If line1P1X = line1P2X AndAlso line2P1X = line2P2X Then
            Exit Sub
        End If
        If line1P1Y = line1P2Y AndAlso line2P1Y = line2P2Y Then
            Exit Sub
        End If
        ' When one segment is vertical, its X is used and Y is taken from the other segment's
        ' equation, avoiding an infinite slope.
        If line1P1X = line1P2X Then
            k2 = (line2P2Y - line2P1Y) / (line2P2X - line2P1X)
            rpx = line1P1X
            rpy = line2P1Y + k2 * (rpx - line2P1X)
        ElseIf line2P1X = line2P2X Then
            k1 = (line1P2Y - line1P1Y) / (line1P2X - line1P1X)
            rpx = line2P1X
            rpy = line1P1Y + k1 * (rpx - line1P1X)
        Else
            ' Sloped parallel segments make k1 − k2 zero, so the division gives an infinity or NaN
            ' that fails the range checks below and adds nothing.
            k1 = (line1P2Y - line1P1Y) / (line1P2X - line1P1X)
            b1 = line1P1Y - k1 * line1P1X
            k2 = (line2P2Y - line2P1Y) / (line2P2X - line2P1X)
            b2 = line2P1Y - k2 * line2P1X
            rpx = (b2 - b1) / (k1 - k2)
            rpy = rpx * k1 + b1
        End If
        ' The range test uses each segment's bounding box, which for a point already on both lines
        ' is the same as lying on both segments.
        If rpx >= Math.Min(line1P1X, line1P2X) AndAlso rpx <= Math.Max(line1P1X, line1P2X) AndAlso _
            rpy >= Math.Min(line1P1Y, line1P2Y) AndAlso rpy <= Math.Max(line1P1Y, line1P2Y) AndAlso _
            rpx >= Math.Min(line2P1X, line2P2X) AndAlso rpx <= Math.Max(line2P1X, line2P2X) AndAlso _
            rpy >= Math.Min(line2P1Y, line2P2Y) AndAlso rpy <= Math.Max(line2P1Y, line2P2Y) Then
            result.Add(rpx)
            result.Add(rpy)
        End If
    End Sub

    ''' <summary>
    ''' Crosses a segment with an elliptical arc given by its bounding box and angle range in
    ''' degrees. It solves the line against the full ellipse, then keeps points inside the segment's
    ''' box and the angle range. result is cleared first and gets x, y pairs.
    ''' </summary>
    Public Shared Sub LineArc(ByVal lineP1X As Double, ByVal lineP1Y As Double, ByVal lineP2X As Double, ByVal lineP2Y As Double, ByVal arcP1X As Double, ByVal arcP1Y As Double, ByVal arcP2X As Double, ByVal arcP2Y As Double, ByVal angle1 As Double, ByVal angle2 As Double, ByRef result As Collection, Optional ByVal diff As Boolean = True)
        result.Clear()
        ' The box corners are sorted so that half-axes and centre come out positive whichever
        ' corners were passed.
        If arcP1X > arcP2X Then Swap(arcP1X, arcP2X)
        If arcP1Y > arcP2Y Then Swap(arcP1Y, arcP2Y)
        Dim eLen, eWid, Delta As Double
        Dim eCX, eCY, eK, eB As Double
        Dim AcPt1X, AcPt1Y, AcPt2X As Double
        Dim AcPt2Y As Double
        Dim resCnt As Integer
        AcPt1X = 0
        AcPt1Y = 0
        AcPt2X = 0
        AcPt2Y = 0
        ' eLen and eWid are the half-axes and (eCX, eCY) is the centre.
        eLen = (arcP2X - arcP1X) / 2
        eWid = (arcP2Y - arcP1Y) / 2
        eCX = arcP1X + eLen
        eCY = arcP1Y + eWid
        eK = 0
        ' eK is the line's slope, left at 0 for a vertical line, and eB its intercept.
        If lineP2X - lineP1X <> 0 Then eK = (lineP2Y - lineP1Y) / (lineP2X - lineP1X)
        eB = lineP1Y - eK * lineP1X
        ' Vertical line: the ellipse gives y = centre ± b·√(1 − dx²/a²). When the line misses the
        ' ellipse the square root is NaN and both points fail the range checks.
        If lineP1X = lineP2X Then
            AcPt1X = lineP1X - eCX
            AcPt2X = lineP1X
            AcPt1Y = Math.Sqrt(eWid * eWid * (1 - AcPt1X * AcPt1X / eLen / eLen))
            AcPt2Y = -AcPt1Y + eCY
            AcPt1X = AcPt1X + eCX
            AcPt1Y = AcPt1Y + eCY
            resCnt = 2
        ElseIf lineP1Y = lineP2Y Then
            AcPt1Y = lineP1Y - eCY
            AcPt2Y = AcPt1Y + eCY
            AcPt1X = Math.Sqrt(eLen * eLen * (1 - AcPt1Y * AcPt1Y / eWid / eWid))
            AcPt2X = -AcPt1X + eCX
            AcPt1X = AcPt1X + eCX
            AcPt1Y = AcPt1Y + eCY
            resCnt = 2
        Else
            Dim A, b, c As Double
            ' Putting y = eK·x + eB into the ellipse equation gives A·x² + b·x + c = 0.
            A = 1 / eLen / eLen + eK * eK / eWid / eWid
            b = 2 * eK * (eB - eCY) / eWid / eWid - 2 * eCX / eLen / eLen
            c = eCX * eCX / eLen / eLen + (eB - eCY) ^ 2 / eWid / eWid - 1
            ' Circle box 0..10 × 0..10 with the line y = x: A = 0.08, b = −0.8, c = 1, so Delta =
            ' 0.64 − 0.32 = 0.32 and x = (0.8 ± 0.566) / 0.16, that is 8.536 or 1.464.
            Delta = b * b - 4 * A * c
            ' A negative discriminant means no crossing; zero gives one tangent point.
            If Delta < 0 Then
                Exit Sub
            ElseIf Delta = 0 Then
                AcPt1X = -b / 2 / A
                AcPt1Y = eK * AcPt1X + eB
                resCnt = 1
            Else
                AcPt1X = (-b + Math.Sqrt(Delta)) / 2 / A
                AcPt1Y = eK * AcPt1X + eB
                AcPt2X = (-b - Math.Sqrt(Delta)) / 2 / A
                AcPt2Y = eK * AcPt2X + eB
                resCnt = 2
            End If
        End If
        ' The segment's corners and the two angles are sorted so the range tests below can use min
        ' ≤ value ≤ max.
        If lineP1X > lineP2X Then Swap(lineP1X, lineP2X)
        If lineP1Y > lineP2Y Then Swap(lineP1Y, lineP2Y)
        If angle1 > angle2 Then Swap(angle1, angle2)
        ' With diff False, the segment box grows by 1 unit and the angle range by half a degree on
        ' each side.
        If Not diff Then
            lineP1X = lineP1X - 1
            lineP2X = lineP2X + 1
            lineP1Y = lineP1Y - 1
            lineP2Y = lineP2Y + 1
            angle1 = angle1 - 0.5
            angle2 = angle2 + 0.5
        End If
        ' A crossing off the segment is dropped here before its angle is checked.
        If AcPt1X >= lineP1X AndAlso AcPt1X <= lineP2X AndAlso AcPt1Y >= lineP1Y AndAlso AcPt1Y <= lineP2Y Then
            ' Delta now holds the angle of the crossing seen from the centre, with both points
            ' rounded to integers first. For (8.536, 8.536) around (5, 5) that is (9, 9) against
            ' (5, 5), giving 45.
            Delta = GetLineAngle(CInt(AcPt1X), CInt(AcPt1Y), CInt(eCX), CInt(eCY))
            If Delta >= angle1 AndAlso Delta <= angle2 Then
                result.Add(AcPt1X)
                result.Add(AcPt1Y)
            End If
        End If
        ' resCnt keeps the tangent case from reporting its one point twice.
        If resCnt > 1 AndAlso AcPt2X >= lineP1X AndAlso AcPt2X <= lineP2X AndAlso AcPt2Y >= lineP1Y AndAlso AcPt2Y <= lineP2Y Then
            Delta = GetLineAngle(CInt(AcPt2X), CInt(AcPt2Y), CInt(eCX), CInt(eCY))
            ' The second crossing gets the same angle window; if it falls outside, the Sub exits
            ' with only the first crossing kept.
            If angle1 < angle2 AndAlso Delta >= angle1 AndAlso Delta <= angle2 Then

            ElseIf angle1 > angle2 AndAlso Not (Delta > angle2 AndAlso Delta < angle1) Then

            Else
                Exit Sub
            End If
            result.Add(AcPt2X)
            result.Add(AcPt2Y)
        End If
    End Sub
    '只能处理对称的椭圆交
    Public Shared Sub EllipseEllipse(ByVal Obj1 As EllipseBlock, ByVal Obj2 As EllipseBlock, ByRef result As Collection)
        ' Returns with nothing added when the two boxes do not overlap or one holds the other.
        If Obj1.DblMbr.InterSectWith(Obj2.DblMbr) = False Then Return
        If Obj1.DblMbr.FullContain(Obj2.DblMbr) Then Return
        If Obj2.DblMbr.FullContain(Obj1.DblMbr) Then Return
        ' Collects the data that the recursive search in CalcEllipse needs.
        Dim curObj As New EllipseStruct

        ' The overlap of the two boxes is the search window: only crossings inside it are kept.
        curObj.mbr.XMin = Math.Max(Obj1.DblMbr.XMin, Obj2.DblMbr.XMin)
        curObj.mbr.YMin = Math.Max(Obj1.DblMbr.YMin, Obj2.DblMbr.YMin)
        curObj.mbr.XMax = Math.Min(Obj1.DblMbr.XMax, Obj2.DblMbr.XMax)
        curObj.mbr.YMax = Math.Min(Obj1.DblMbr.YMax, Obj2.DblMbr.YMax)
        ' a and b are half-axes and (x, y) is the centre of each ellipse, taken from its box.
        curObj.a1 = (Obj1.DblMbr.XMax - Obj1.DblMbr.XMin) / 2
        curObj.b1 = (Obj1.DblMbr.YMax - Obj1.DblMbr.YMin) / 2
        curObj.x1 = Obj1.DblMbr.XMin + curObj.a1
        curObj.y1 = Obj1.DblMbr.YMin + curObj.b1
        curObj.a2 = (Obj2.DblMbr.XMax - Obj2.DblMbr.XMin) / 2
        curObj.b2 = (Obj2.DblMbr.YMax - Obj2.DblMbr.YMin) / 2
        curObj.x2 = Obj2.DblMbr.XMin + curObj.a2
        curObj.y2 = Obj2.DblMbr.YMin + curObj.b2
        ' The search runs over the x range of the overlap window.
        CalcEllipse(curObj.mbr.XMin, curObj.mbr.XMax, curObj, result)
    End Sub
    ''' <summary>
    ''' Crosses the full circles of the two arcs, then keeps only the crossings that both arcs'
    ''' IsBetweenAngle accept, using rounded coordinates. Results are appended, and result is not
    ''' cleared.
    ''' </summary>
    Public Shared Sub CircleCircle(ByVal Obj1 As ArcBlock, ByVal Obj2 As ArcBlock, ByRef result As Collection)
        Dim e1 As New EllipseBlock
        e1.DblMbr.SetValue(Obj1.DblMbr)
        Dim e2 As New EllipseBlock
        e2.DblMbr.SetValue(Obj2.DblMbr)
        Dim res As New Collection
        CircleCircle(e1, e2, res)
        ' Step 2 walks the flat list one x, y pair at a time.
        For i As Integer = 1 To res.Count Step 2
            If Obj1.IsBetweenAngle(CInt(res(i)), CInt(res(i + 1))) AndAlso Obj2.IsBetweenAngle(CInt(res(i)), CInt(res(i + 1))) Then
                result.Add(res(i))
                result.Add(res(i + 1))
            End If
        Next
        res = Nothing
    End Sub
    Public Shared Sub CircleCircle(ByVal Obj1 As EllipseBlock, ByVal Obj2 As EllipseBlock, ByRef result As Collection)
        Dim centerX1, centerY1, r1, centerY2, r2, centerX2 As Double
        Dim lx1, ly1, lx2, ly2, lp As Double
        Dim a As Double
        centerX1 = (Obj1.DblMbr.XMin + Obj1.DblMbr.XMax) / 2
        centerY1 = (Obj1.DblMbr.YMin + Obj1.DblMbr.YMax) / 2
        r1 = (Obj1.DblMbr.XMax - Obj1.DblMbr.XMin) / 2

        centerX2 = (Obj2.DblMbr.XMin + Obj2.DblMbr.XMax) / 2
        centerY2 = (Obj2.DblMbr.YMin + Obj2.DblMbr.YMax) / 2
        r2 = (Obj2.DblMbr.XMax - Obj2.DblMbr.XMin) / 2

        ' Circles with the same centre have no such line, so nothing is found.
        If centerX1 = centerX2 AndAlso centerY1 = centerY2 Then Return
        a = r2 * r2 - r1 * r1 + centerX1 * centerX1 - centerX2 * centerX2 + centerY1 * centerY1 - centerY2 * centerY2
        ' Centres at equal height make that line vertical, at x = −a / (2(x2 − x1)). For centres
        ' (0,0) and (8,0), both radius 5: a = −64, so x = 4 and LineArc finds (4, 3) and (4, −3).
        If centerY1 = centerY2 Then
            lx1 = -a / 2 / (centerX2 - centerX1)
            lx2 = lx1
            ly1 = Obj1.DblMbr.YMin
            ly2 = Obj1.DblMbr.YMax
        ElseIf centerX1 = centerX2 Then
            lx1 = Obj1.DblMbr.XMin
            lx2 = Obj1.DblMbr.XMax
            ly1 = a / 2 / (centerY1 - centerY2)
            ly2 = ly1
        Else
            ' In the general case the line is y = k·x + lp, drawn across circle 1's box width so
            ' that it reaches both crossings.
            Dim k As Double
            k = (centerX2 - centerX1) / (centerY1 - centerY2)
            lp = a / 2 / (centerY1 - centerY2)
            lx1 = Obj1.DblMbr.XMin
            ly1 = k * lx1 + lp
            lx2 = Obj1.DblMbr.XMax
            ly2 = k * lx2 + lp
        End If
        LineArc(lx1, ly1, lx2, ly2, Obj1.DblMbr.XMin, Obj1.DblMbr.YMin, Obj1.DblMbr.XMax, Obj1.DblMbr.YMax, 0, 360, result)
    End Sub
    ''' <summary>
    ''' Holds the search window and, for each ellipse, its half-axes and centre.
    ''' </summary>
    Private Class EllipseStruct
        Public mbr As New MBRDoubleVar
        Public a1, b1, x1, y1, a2, b2, x2, y2 As Double  '参数方程中的未知量
        Public begVal, endVal As Double
    End Class
    ''' <summary>
    ''' Searches x between val1 and val2 for points where ellipse 1 crosses ellipse 2, by bisection.
    ''' At a given x it takes ellipse 1's upper and lower y. f = 1 − normalised distance to ellipse
    ''' 2 is positive inside ellipse 2 and 0 on it. For circles of radius 5 at (0,0) and (8,0), x =
    ''' 4 gives y = 3 and f = 1 − (16 + 9) / 25 = 0, a crossing.
    ''' </summary>
    Private Shared Sub CalcEllipse(ByVal val1 As Double, ByRef val2 As Double, ByVal curObj As EllipseStruct, ByRef result As Collection)
        ' The interval shrinks by 0.1 at each split, so the recursion ends once the ends meet or
        ' cross.
        If val1 >= val2 Then Exit Sub
        Dim rly1, rly2, rly3, rly4, rly5, rly6, rly7, rly8, valTest As Double
        Dim upY1, lowY1, upY2, lowY2, upY3, lowY3, upY4, lowY4 As Double
        ' Upper and lower y of ellipse 1 at val1; where x lies outside ellipse 1 the square root
        ' is NaN and the sign tests below fail.
        upY1 = Math.Sqrt((1 - (val1 - curObj.x1) * (val1 - curObj.x1) / curObj.a1 / curObj.a1) * curObj.b1 * curObj.b1)
        lowY1 = curObj.y1 - upY1
        upY1 = upY1 + curObj.y1
        ' rly1 and rly2 are f for the upper and lower points at val1; rly3 and rly4 are the same
        ' 0.1 to the right.
        rly1 = 1 - (val1 - curObj.x2) * (val1 - curObj.x2) / curObj.a2 / curObj.a2 - (upY1 - curObj.y2) * (upY1 - curObj.y2) / curObj.b2 / curObj.b2
        rly2 = 1 - (val1 - curObj.x2) * (val1 - curObj.x2) / curObj.a2 / curObj.a2 - (lowY1 - curObj.y2) * (lowY1 - curObj.y2) / curObj.b2 / curObj.b2
        ' The 0.1 steps set the resolution, so a crossing is reported at a sampled x, up to about
        ' 0.1 off.
        valTest = val1 + 0.1
        upY2 = Math.Sqrt((1 - (valTest - curObj.x1) * (valTest - curObj.x1) / curObj.a1 / curObj.a1) * curObj.b1 * curObj.b1)
        lowY2 = curObj.y1 - upY2
        upY2 = upY2 + curObj.y1
        rly3 = 1 - (valTest - curObj.x2) * (valTest - curObj.x2) / curObj.a2 / curObj.a2 - (upY2 - curObj.y2) * (upY2 - curObj.y2) / curObj.b2 / curObj.b2
        rly4 = 1 - (valTest - curObj.x2) * (valTest - curObj.x2) / curObj.a2 / curObj.a2 - (lowY2 - curObj.y2) * (lowY2 - curObj.y2) / curObj.b2 / curObj.b2
        valTest = val2
        upY3 = Math.Sqrt((1 - (valTest - curObj.x1) * (valTest - curObj.x1) / curObj.a1 / curObj.a1) * curObj.b1 * curObj.b1)
        lowY3 = curObj.y1 - upY3
        upY3 = upY3 + curObj.y1
        rly5 = 1 - (valTest - curObj.x2) * (valTest - curObj.x2) / curObj.a2 / curObj.a2 - (upY3 - curObj.y2) * (upY3 - curObj.y2) / curObj.b2 / curObj.b2
        rly6 = 1 - (valTest - curObj.x2) * (valTest - curObj.x2) / curObj.a2 / curObj.a2 - (lowY3 - curObj.y2) * (lowY3 - curObj.y2) / curObj.b2 / curObj.b2
        valTest = val2 - 0.1
        upY4 = Math.Sqrt((1 - (valTest - curObj.x1) * (valTest - curObj.x1) / curObj.a1 / curObj.a1) * curObj.b1 * curObj.b1)
        lowY4 = curObj.y1 - upY4
        upY4 = upY4 + curObj.y1
        rly7 = 1 - (valTest - curObj.x2) * (valTest - curObj.x2) / curObj.a2 / curObj.a2 - (upY4 - curObj.y2) * (upY4 - curObj.y2) / curObj.b2 / curObj.b2
        rly8 = 1 - (valTest - curObj.x2) * (valTest - curObj.x2) / curObj.a2 / curObj.a2 - (lowY4 - curObj.y2) * (lowY4 - curObj.y2) / curObj.b2 / curObj.b2
        ' A change of sign of f between val1 and val1 + 0.1 on the upper branch records a crossing
        ' at val1, if that point lies in the overlap window.
        If rly1 * rly3 <= 0 AndAlso val1 >= curObj.mbr.XMin AndAlso val1 <= curObj.mbr.XMax AndAlso _
            upY1 >= curObj.mbr.YMin AndAlso upY1 <= curObj.mbr.YMax Then
            result.Add(val1)
            result.Add(upY1)
            ' The right end is checked too only when the interval is wider than 0.2, so that the
            ' two one-step samples do not overlap.
            If val2 - val1 > 0.2 Then
                If rly5 * rly7 <= 0 AndAlso val2 >= curObj.mbr.XMin AndAlso val2 <= curObj.mbr.XMax AndAlso _
                    upY3 >= curObj.mbr.YMin AndAlso upY3 <= curObj.mbr.YMax Then
                    result.Add(val2)
                    result.Add(upY3)
                End If
            End If
        ElseIf rly5 * rly7 <= 0 AndAlso val2 >= curObj.mbr.XMin AndAlso val2 <= curObj.mbr.XMax AndAlso _
            upY3 >= curObj.mbr.YMin AndAlso upY3 <= curObj.mbr.YMax Then
            result.Add(val2)
            result.Add(upY3)
        End If
        ' The lower branch is treated the same way, with rly2, rly4, rly6 and rly8.
        If rly2 * rly4 <= 0 AndAlso val1 >= curObj.mbr.XMin AndAlso val1 <= curObj.mbr.XMax AndAlso _
            lowY1 >= curObj.mbr.YMin AndAlso lowY1 <= curObj.mbr.YMax Then
            result.Add(val1)
            result.Add(lowY1)
            If val2 - val1 > 0.2 Then
                If rly6 * rly8 <= 0 AndAlso val2 >= curObj.mbr.XMin AndAlso val2 <= curObj.mbr.XMax AndAlso _
                    lowY3 >= curObj.mbr.YMin AndAlso lowY3 <= curObj.mbr.YMax Then
                    result.Add(val2)
                    result.Add(lowY3)
                End If
            End If
        ElseIf rly6 * rly8 <= 0 AndAlso val2 >= curObj.mbr.XMin AndAlso val2 <= curObj.mbr.XMax AndAlso _
            lowY3 >= curObj.mbr.YMin AndAlso lowY3 <= curObj.mbr.YMax Then
            result.Add(val2)
            result.Add(lowY3)
        End If

        ' Splits again when f changes sign between the two inner samples, or when the one-step
        ' changes at the two ends do not point opposite ways, which means f turns inside the
        ' interval and may cross twice.
        If rly3 * rly7 <= 0 OrElse rly4 * rly8 <= 0 OrElse _
            (rly1 - rly3) * (rly5 - rly7) >= 0 OrElse (rly2 - rly4) * (rly6 - rly8) >= 0 Then
            ' The halves skip 0.1 at their shared ends so that neither one samples the same x
            ' twice.
            CalcEllipse(val1 + 0.1, (val1 + val2) / 2, curObj, result)
            CalcEllipse((val1 + val2) / 2 + 0.1, val2 - 0.1, curObj, result)
        End If
    End Sub
    Public Shared Sub SwapValue(ByRef p1 As Point, ByRef p2 As Point)
        Dim tmp As Point
        tmp = p1
        p1 = p2
        p2 = tmp
    End Sub
    ''' <summary>
    ''' Integer overload; the Double result is already whole degrees and is narrowed on return.
    ''' </summary>
    Public Shared Function GetLineAngle(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Integer
        Return GetLineAngle(CDbl(x1), CDbl(y1), CDbl(x2), CDbl(y2))
    End Function
    ''' <summary>
    ''' Returns the direction in degrees (0 up to 360) of the vector from (x2, y2) to (x1, y1),
    ''' counterclockwise with y taken as pointing up. For example, (10, 0) seen from (0, 10) gives
    ''' 315, and (0, 10) seen from (10, 0) gives 135.
    ''' </summary>
    Public Shared Function GetLineAngle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim ret As Double
        ' Axis-aligned cases are answered directly to avoid dividing by zero; equal points give 0.
        If x1 = x2 Then
            If y1 = y2 Then Return 0
            If y1 > y2 Then Return 90
            Return 270
        End If
        If y1 = y2 Then
            If x1 > x2 Then Return 0
            Return 180
        End If
        ' The reference angle is rounded to whole degrees before the quadrant is fixed, so every
        ' result is a whole number.
        ret = Math.Abs(CInt(Math.Atan((y1 - y2) / (x1 - x2)) * 180 / Math.PI))
        ' The quadrant comes from the signs of dx and dy: above and to the right keeps the angle,
        ' below and to the right takes 360 − angle, above and to the left 180 − angle, below and
        ' to the left 180 + angle.
        If x1 > x2 Then
            If y1 < y2 Then ret = 360 - ret
        ElseIf y1 > y2 Then
            ret = 180 - ret
        Else
            ret = 180 + ret
        End If
        Return ret
    End Function
    Public Shared Function GetLineAngle(ByVal p1 As Point, ByVal p2 As Point) As Integer
        Return GetLineAngle(p1.X, p1.Y, p2.X, p2.Y)
    End Function
    Public Shared Function GetLineAngle(ByVal p1 As PointDouble, ByVal p2 As PointDouble) As Double
        Return GetLineAngle(p1.X, p1.Y, p2.X, p2.Y)
    End Function
    ''' <summary>
    ''' Steps Len from BegPoint in direction 360 − Angle, so Angle turns the other way from the
    ''' standard orientation. For example, (0, 0) with angle 90 and length 10 gives (0, −10). The
    ''' radians are held in a Single and the result is rounded to integers.
    ''' </summary>
    Public Shared Function GetEndPoint(ByRef BegPoint As Point, ByVal Angle As Double, ByVal Len As Integer) As Point
        Dim ret As Point
        Dim newAngle As Single
        newAngle = (360 - Angle) * Math.PI / 180
        ret.X = BegPoint.X + Math.Cos(newAngle) * Len
        ret.Y = BegPoint.Y + Math.Sin(newAngle) * Len
        Return ret
    End Function
    ''' <summary>
    ''' PointDouble result with the same Single-precision angle; only the length is an Integer.
    ''' </summary>
    Public Shared Function GetEndPoint(ByRef BegPoint As PointDouble, ByVal Angle As Double, ByVal Len As Integer) As PointDouble
        Dim ret As PointDouble
        Dim newAngle As Single
        newAngle = (360 - Angle) * Math.PI / 180
        ret.X = BegPoint.X + Math.Cos(newAngle) * Len
        ret.Y = BegPoint.Y + Math.Sin(newAngle) * Len
        Return ret
    End Function
    ''' <summary>
    ''' Full Double version, used by GetEllipseAnglePTDbl.
    ''' </summary>
    Public Shared Function GetEndPoint(ByRef BegPoint As PointDouble, ByVal Angle As Double, ByVal Len As Double) As PointDouble
        Dim ret As PointDouble
        Dim newAngle As Double
        newAngle = (360 - Angle) * Math.PI / 180
        ret.X = BegPoint.X + Math.Cos(newAngle) * Len
        ret.Y = BegPoint.Y + Math.Sin(newAngle) * Len
        Return ret
    End Function
    ''' <summary>
    ''' Relates a segment to a polygon block: 1 when either end lies in the block's bounding box,
    ''' edges included; 2 when the line through the segment separates the polygon's vertices; 0
    ''' otherwise.
    ''' </summary>
    Public Shared Function LineRelateRect(ByVal LineP1 As Point, ByVal LineP2 As Point, ByVal RectObj As PolyLineBlock) As Integer
        Dim nextIdx As Integer
        If LineP1.X >= RectObj.DblMbr.XMin AndAlso _
            LineP1.X <= RectObj.DblMbr.XMax AndAlso _
            LineP1.Y >= RectObj.DblMbr.YMin AndAlso _
            LineP1.Y <= RectObj.DblMbr.YMax Then
            Return 1
        ElseIf LineP2.X >= RectObj.DblMbr.XMin AndAlso _
            LineP2.X <= RectObj.DblMbr.XMax AndAlso _
            LineP2.Y >= RectObj.DblMbr.YMin AndAlso _
            LineP2.Y <= RectObj.DblMbr.YMax Then
            Return 1
        Else
            Dim A, B, v1, v2, C As Double
            ' The line is written as B·x − A·y + C = 0: vertical as x − x1, horizontal as y1 − y,
            ' otherwise with B as the slope and C as the intercept.
            If LineP2.X - LineP1.X = 0 Then
                B = 1
                A = 0
                C = -LineP1.X
            ElseIf LineP2.Y = LineP1.Y Then
                A = 1
                C = LineP1.Y
                B = 0
            Else
                A = 1
                B = (LineP2.Y - LineP1.Y) / (LineP2.X - LineP1.X)
                C = LineP1.Y - B * LineP1.X
            End If
            ' v1 is the side value of vertex 0. Each later vertex is compared with it, and a
            ' product of zero or less means the infinite line reaches the polygon. For the line y
            ' = 5 with vertices (0,0) and (10,10): 5 · (−5) < 0 gives 2.
            v1 = B * RectObj.ps(0).X - A * RectObj.ps(0).Y + C
            ' Vertices run up to Length − 2, so the last vertex in the array is not tested.
            For nextIdx = 1 To RectObj.ps.Length - 2
                v2 = B * RectObj.ps(nextIdx).X - A * RectObj.ps(nextIdx).Y + C
                If v1 * v2 <= 0 Then Return 2
            Next
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Counts the segment's crossings with the full ellipse through LineArc: 0, 1 when LineArc
    ''' returns one x, y pair, or 2.
    ''' </summary>
    Public Shared Function LineRelateEllipse(ByVal LineP1 As Point, ByVal LineP2 As Point, ByVal EllipseObj As EllipseBlock) As Integer
        Dim dblRes As New Collection

        LineArc(LineP1.X, LineP1.Y, LineP2.X, LineP2.Y, EllipseObj.DblMbr.XMin, EllipseObj.DblMbr.YMin, EllipseObj.DblMbr.XMax, EllipseObj.DblMbr.YMax, 0, 360, dblRes)
        If dblRes.Count = 0 Then
            Return 0
        ElseIf dblRes.Count = 2 Then
            Return 1
        Else
            Return 2
        End If
    End Function
    ''' <summary>
    ''' Counts the polygon edges, taken as consecutive vertex pairs, that meet the arc, capped at 2.
    ''' An edge with two crossings still counts once.
    ''' </summary>
    Public Shared Function ArcRelateRect(ByVal ArcObj As ArcBlock, ByVal RectObj As PolyLineBlock) As Integer
        Dim nextIdx, retRes As Integer
        Dim dblRes As New Collection
        retRes = 0
        ' The collection is cleared before each edge so each count reflects that edge alone.
        For nextIdx = 0 To RectObj.ps.Length - 2
            dblRes.Clear()
            LineArc(RectObj.ps(nextIdx).X, RectObj.ps(nextIdx).Y, RectObj.ps(nextIdx + 1).X, RectObj.ps(nextIdx + 1).Y, ArcObj.DblMbr.XMin, ArcObj.DblMbr.YMin, ArcObj.DblMbr.XMax, ArcObj.DblMbr.YMax, ArcObj.StartAng, ArcObj.EndAng, dblRes)
            If dblRes.Count > 0 Then
                retRes = retRes + 1
            End If
        Next
        If retRes >= 2 Then Return 2
        Return retRes
    End Function
    ''' <summary>
    ''' Relates an arc to an ellipse: crossings of the arc's full circle with the ellipse come from
    ''' CircleCircle, which treats both shapes as circles with radius half their box width, and then
    ''' each crossing is checked against the arc's angles. The count is reduced to 0, 1 or 2.
    ''' </summary>
    Public Shared Function CircleRelateEllipse(ByVal ArcObj As ArcBlock, ByVal EllipseObj As EllipseBlock) As Integer
        Dim outCircleObj As New EllipseBlock
        Dim retRes, limitAngle, nextIdx As Integer
        Dim dblRes As Collection
        outCircleObj.DblMbr = ArcObj.DblMbr
        dblRes = New Collection
        CircleCircle(outCircleObj, EllipseObj, dblRes)
        If dblRes.Count = 0 Then
            Return 0
        End If
        retRes = 0
        For nextIdx = 1 To dblRes.Count Step 2
            ' The angle of each crossing from the arc's centre is taken from rounded coordinates,
            ' in whole degrees.
            limitAngle = GetLineAngle(CInt(dblRes(nextIdx)), CInt(dblRes(nextIdx + 1)), CInt((ArcObj.DblMbr.XMin + ArcObj.DblMbr.XMax) / 2), CInt((ArcObj.DblMbr.YMin + ArcObj.DblMbr.YMax) / 2))
            ' A start angle below the end angle is a plain range. Otherwise the range wraps past
            ' 0, and angles strictly between the end and the start lie off the arc.
            If ArcObj.StartAng < ArcObj.EndAng Then
                If limitAngle >= ArcObj.StartAng AndAlso limitAngle <= ArcObj.EndAng Then

                Else
                    Continue For
                End If
            Else
                If limitAngle > ArcObj.EndAng AndAlso limitAngle < ArcObj.StartAng Then
                Else
                    retRes = retRes + 1
                End If
            End If
        Next
        If retRes = 0 Then
            Return 0
        End If
        If retRes = 1 Then
            Return 1
        End If
        Return 2
    End Function
    ''' <summary>
    ''' Same angle filtering as CircleRelateEllipse, but the crossings come from the numeric search
    ''' in EllipseEllipse, which finds nothing when one box contains the other.
    ''' </summary>
    Public Shared Function ArcRelateEllipse(ByVal ArcObj As ArcBlock, ByVal EllipseObj As EllipseBlock) As Integer
        Dim outCircleObj As New EllipseBlock
        Dim retRes, limitAngle, nextIdx As Integer
        Dim dblRes As Collection
        outCircleObj.DblMbr = ArcObj.DblMbr
        dblRes = New Collection
        EllipseEllipse(outCircleObj, EllipseObj, dblRes)
        If dblRes.Count = 0 Then
            Return 0
        End If
        retRes = 0
        For nextIdx = 1 To dblRes.Count Step 2
            limitAngle = GetLineAngle(CInt(dblRes(nextIdx)), CInt(dblRes(nextIdx + 1)), CInt((ArcObj.DblMbr.XMin + ArcObj.DblMbr.XMax) / 2), CInt((ArcObj.DblMbr.YMin + ArcObj.DblMbr.YMax) / 2))
            If ArcObj.StartAng < ArcObj.EndAng Then
                If limitAngle >= ArcObj.StartAng AndAlso limitAngle <= ArcObj.EndAng Then

                Else
                    Continue For
                End If
            Else
                If limitAngle > ArcObj.EndAng AndAlso limitAngle < ArcObj.StartAng Then
                Else
                    retRes = retRes + 1
                End If
            End If
        Next
        If retRes = 0 Then
            Return 0
        End If
        If retRes = 1 Then
            Return 1
        End If
        Return 2
    End Function
    ''' <summary>
    ''' Rounds the Double point from GetEllipseAnglePTDbl to integers.
    ''' </summary>
    Public Shared Function GetEllipseAnglePT(ByVal mbr As MBRDoubleVar, ByVal angle As Double) As Point
        Dim retPT As PointDouble

        retPT = GetEllipseAnglePTDbl(mbr, angle)
        Return New Point(retPT.X, retPT.Y)
    End Function
    ''' <summary>
    ''' Gives the point at the angle on the circle centred in the box, with radius half the box
    ''' width; the box height is not used. For the box 0..10 × 0..10 and angle 0 the point is (10,
    ''' 5).
    ''' </summary>
    Public Shared Function GetEllipseAnglePTDbl(ByVal mbr As MBRDoubleVar, ByVal angle As Double) As PointDouble
        Dim CenterP As New PointDouble((mbr.XMin + mbr.XMax) / 2, (mbr.YMax + mbr.YMin) / 2)

        Return GetEndPoint(CenterP, angle, Math.Abs((mbr.XMax - mbr.XMin)) / 2)
    End Function

    ''' <summary>
    ''' Relates a straight segment or an arc to an area block and returns the number of crossings.
    ''' When retPT is given, it gets the crossing points; with one crossing it also gets the end of
    ''' the line that lies inside the area, so it holds the two ends of the part inside.
    ''' </summary>
    Public Shared Function LineArea(ByVal lineObj As GraphicsBlock, ByVal areaObj As GraphicsBlock, ByVal retPT As Collection) As Integer
        Dim lineSize As Integer
        LineArea = 0
        ' Boxes that do not overlap answer 0 before any crossing work.
        If lineObj.DblMbr.InterSectWith(areaObj.DblMbr) = False Then Return 0
        ' For a PolyLineBlock only its first two points, as one segment, are tested.
        If TypeOf (lineObj) Is PolyLineBlock Then
            Dim curLine As PolyLineBlock = lineObj
            If TypeOf (areaObj) Is PolyLineBlock Then
                lineSize = LinePolyArea(curLine, areaObj, retPT)
            ElseIf TypeOf (areaObj) Is EllipseBlock Then
                lineSize = LineEllipseArea(curLine, areaObj, retPT)
            ElseIf TypeOf (areaObj) Is ArcBlock Then
                lineSize = LineArcArea(curLine, areaObj, retPT)
            ElseIf TypeOf (areaObj) Is UnionBlock Then
                ' Union parts are added up with needTwo False, so each part only reports
                ' crossings, and the loop stops once two are found.
                For Each singleArea As GraphicsBlock In CType(areaObj, UnionBlock).data
                    If TypeOf (singleArea) Is PolyLineBlock Then
                        lineSize = lineSize + LinePolyArea(curLine, singleArea, retPT, False)
                    Else
                        lineSize = lineSize + LineArcArea(curLine, singleArea, retPT, False)
                    End If
                    If lineSize >= 2 Then Exit For
                Next
                ' The inside end is chosen once for the whole union, with the union's own
                ' IsVisiable test, instead of once per part.
                If lineSize = 1 AndAlso Not retPT Is Nothing Then
                    If CType(areaObj, UnionBlock).IsVisiable(curLine.ps(0)) Then
                        retPT.Add(curLine.ps(0).X)
                        retPT.Add(curLine.ps(0).Y)
                    Else
                        retPT.Add(curLine.ps(1).X)
                        retPT.Add(curLine.ps(1).Y)
                    End If
                End If
            End If
        ElseIf TypeOf (lineObj) Is ArcBlock Then
            ' Arc branch: the same dispatch, using the arc's begin and end points when the inside
            ' end is needed.
            Dim curArc As ArcBlock = lineObj
            If TypeOf areaObj Is PolyLineBlock Then
                lineSize = ArcPolyArea(curArc, areaObj, retPT)
            ElseIf TypeOf (areaObj) Is EllipseBlock Then
                lineSize = ArcEllipseArea(curArc, areaObj, retPT)
            ElseIf TypeOf (areaObj) Is ArcBlock Then
                lineSize = ArcArcArea(curArc, areaObj, retPT)
            ElseIf TypeOf (areaObj) Is UnionBlock Then
                For Each singleArea As GraphicsBlock In CType(areaObj, UnionBlock).data
                    If TypeOf (singleArea) Is PolyLineBlock Then
                        lineSize = lineSize + ArcPolyArea(curArc, singleArea, retPT, False)
                    Else
                        lineSize = lineSize + ArcArcArea(curArc, singleArea, retPT, False)
                    End If
                    If lineSize >= 2 Then Exit For
                Next
                If lineSize = 1 AndAlso Not retPT Is Nothing Then
                    Dim begPt, endPt As Point
                    curArc.GetBegEndPoint(begPt, endPt)
                    If CType(areaObj, UnionBlock).IsVisiable(begPt) Then
                        retPT.Add(begPt.X)
                        retPT.Add(begPt.Y)
                    Else
                        retPT.Add(endPt.X)
                        retPT.Add(endPt.Y)
                    End If
                End If
            End If
        End If
        Return lineSize
    End Function
    ''' <summary>
    ''' Crosses each polygon edge with the arc through LineArc, writing into retPT, and stops once
    ''' the count read from retPT reaches two. retPT is created when Nothing so the count can always
    ''' be read.
    ''' </summary>
    Public Shared Function ArcPolyArea(ByVal arcObj As ArcBlock, ByVal polyObj As PolyLineBlock, ByRef retPT As Collection, Optional ByVal needTwo As Boolean = True) As Integer
        Dim ac As Integer
        Dim lineSize As Integer
        Dim begPt, endPt As Point
        Dim gp As Drawing2D.GraphicsPath
        lineSize = 0
        If retPT Is Nothing Then
            retPT = New Collection
        End If
        For ac = 0 To polyObj.ps.Length - 2
            LineArc(polyObj.ps(ac).X, polyObj.ps(ac).Y, polyObj.ps(ac + 1).X, polyObj.ps(ac + 1).Y, arcObj.DblMbr.XMin, arcObj.DblMbr.YMin, arcObj.DblMbr.XMax, arcObj.DblMbr.YMax, arcObj.StartAng, arcObj.EndAng, retPT)
            ' Each crossing takes two entries, so half the entry count is the number of points.
            lineSize = retPT.Count / 2
            If lineSize >= 2 Then Exit For
        Next
        ' With one crossing and needTwo set, the arc's begin point is added if the filled polygon
        ' contains it, otherwise its end point.
        If lineSize = 1 Then
            If needTwo Then
                arcObj.GetBegEndPoint(begPt, endPt)
                gp = New Drawing2D.GraphicsPath
                gp.AddPolygon(polyObj.ToSingle)
                If gp.IsVisible(begPt) Then
                    retPT.Add(begPt.X)
                    retPT.Add(begPt.Y)
                Else
                    retPT.Add(endPt.X)
                    retPT.Add(endPt.Y)
                End If
                gp.Dispose()
            End If
        End If
        Return lineSize
    End Function
    ''' <summary>
    ''' Counts crossings of the line's first segment with each polygon edge through LineCross and
    ''' stops at two; points go into retPT only when it exists.
    ''' </summary>
    Public Shared Function LinePolyArea(ByVal lineObj As PolyLineBlock, ByVal polyObj As PolyLineBlock, ByRef retPT As Collection, Optional ByVal needTwo As Boolean = True) As Integer
        Dim ac As Integer
        Dim lineSize As Integer
        Dim gp As Drawing2D.GraphicsPath
        Dim CrossPT As PointDouble
        lineSize = 0
        For ac = 0 To polyObj.ps.Length - 2
            If LineCross(lineObj.ps(0), lineObj.ps(1), polyObj.ps(ac), polyObj.ps(ac + 1), CrossPT) Then
                lineSize = lineSize + 1
                If Not retPT Is Nothing Then
                    retPT.Add(CrossPT.X)
                    retPT.Add(CrossPT.Y)
                End If
                If lineSize = 2 Then Exit For
            End If
        Next
        ' With one crossing and needTwo set, the segment end inside the filled polygon is added;
        ' AddPolygon closes the outline, so the closing edge counts for this test.
        If lineSize = 1 Then
            If needTwo Then
                gp = New Drawing2D.GraphicsPath
                gp.AddPolygon(polyObj.ToSingle)
                If gp.IsVisible(lineObj.ps(0).GetPointF) Then
                    retPT.Add(lineObj.ps(0).X)
                    retPT.Add(lineObj.ps(0).Y)
                Else
                    retPT.Add(lineObj.ps(1).X)
                    retPT.Add(lineObj.ps(1).Y)
                End If
                gp.Dispose()
            End If
        End If
        Return lineSize
    End Function
    ''' <summary>
    ''' Wraps the ellipse's box as a 0–360 arc so the arc routine can handle it.
    ''' </summary>
    Public Shared Function LineEllipseArea(ByVal lineObj As PolyLineBlock, ByVal ellipseObj As EllipseBlock, ByRef retPT As Collection, Optional ByVal needTwo As Boolean = True) As Integer
        Dim circleObj As New ArcBlock
        circleObj.DblMbr.SetValue(ellipseObj.DblMbr)
        circleObj.StartAng = 0
        circleObj.EndAng = 360
        Return LineArcArea(lineObj, circleObj, retPT, needTwo)
    End Function
    ''' <summary>
    ''' Crosses the segment with the arc in one LineArc call and counts half the resulting entries.
    ''' </summary>
    Public Shared Function LineArcArea(ByVal lineObj As PolyLineBlock, ByVal arcObj As ArcBlock, ByRef retPT As Collection, Optional ByVal needTwo As Boolean = True) As Integer
        Dim crossSize As Integer
        crossSize = 0
        If retPT Is Nothing Then
            retPT = New Collection
        End If
        LineArc(lineObj.ps(0).X, lineObj.ps(0).Y, lineObj.ps(1).X, lineObj.ps(1).Y, arcObj.DblMbr.XMin, arcObj.DblMbr.YMin, arcObj.DblMbr.XMax, arcObj.DblMbr.YMax, arcObj.StartAng, arcObj.EndAng, retPT)
        crossSize = retPT.Count / 2
        ' With one crossing and needTwo set, the segment end that the filled arc path contains is
        ' added; otherwise the other end.
        If crossSize = 1 Then
            If needTwo Then
                Dim gp As New Drawing2D.GraphicsPath
                gp.AddArc(arcObj.DblMbr.GetBound, CSng(arcObj.StartAng), CSng(arcObj.EndAng))
                If gp.IsVisible(lineObj.ps(0).GetPointF) Then
                    retPT.Add(lineObj.ps(0).X)
                    retPT.Add(lineObj.ps(0).Y)
                Else
                    retPT.Add(lineObj.ps(1).X)
                    retPT.Add(lineObj.ps(1).Y)
                End If
                gp.Dispose()
            End If
        End If
        Return crossSize
    End Function
    ''' <summary>
    ''' Wraps the ellipse as a 0–360 arc and reuses the arc–arc routine.
    ''' </summary>
    Public Shared Function ArcEllipseArea(ByVal arcObj As ArcBlock, ByVal ellipseObj As EllipseBlock, ByRef retPT As Collection, Optional ByVal needTwo As Boolean = True) As Integer
        Dim circleObj As New ArcBlock
        circleObj.DblMbr.SetValue(ellipseObj.DblMbr)
        circleObj.StartAng = 0
        circleObj.EndAng = 360
        Return ArcArcArea(arcObj, circleObj, retPT, needTwo)
    End Function
    ''' <summary>
    ''' CircleCircle appends without clearing, so crossSize counts whatever retPT already held as
    ''' well; callers pass an empty or Nothing collection to get only these crossings.
    ''' </summary>
    Public Shared Function ArcArcArea(ByVal arcObj As ArcBlock, ByVal arcArea As ArcBlock, ByRef retPT As Collection, Optional ByVal needTwo As Boolean = True) As Integer
        Dim crossSize As Integer
        crossSize = 0
        If retPT Is Nothing Then
            retPT = New Collection
        End If
        CircleCircle(arcObj, arcArea, retPT)
        crossSize = retPT.Count / 2
        If crossSize = 1 Then
            If needTwo Then
                Dim gp As New Drawing2D.GraphicsPath
                gp.AddArc(arcArea.DblMbr.GetBound, CSng(arcArea.StartAng), CSng(arcArea.EndAng))
                Dim begPt, endPt As Point
                arcObj.GetBegEndPoint(begPt, endPt)
                If gp.IsVisible(begPt) Then
                    retPT.Add(begPt.X)
                    retPT.Add(begPt.Y)
                Else
                    retPT.Add(endPt.X)
                    retPT.Add(endPt.Y)
                End If
                gp.Dispose()
            End If
        End If
        Return crossSize
    End Function
    Public Shared Function CalcSubLen(ByVal baseObj As GraphicsBlock, ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Integer
        ' Ellipse targets and targets whose box misses the source's box give 0.
        If TypeOf destObj Is EllipseBlock OrElse Not srcObj.DblMbr.InterSectWith(destObj.DblMbr) Then Return 0
        Dim arcLen As Double = 0
        Dim poly As PolyLineBlock = destObj
        Dim lineCnt As Integer = 0
        Dim rp As PointDouble
        ' Walks the target polygon's edges and, at each crossing with the source, adds the
        ' distance from the crossing to the edge end that IsOnLeftSide puts on the same side of
        ' baseObj as the crossing. For an edge (0,0)-(10,0) crossed at (4,0) with (0,0) on that
        ' side, 4 is added.
        For i As Integer = 0 To poly.ps.Length - 2
            If TypeOf srcObj Is PolyLineBlock Then
                Dim srcLine As PolyLineBlock = srcObj
                If LineCross(srcLine.ps(0), srcLine.ps(1), poly.ps(i), poly.ps(i + 1), rp) Then
                    If baseObj.IsOnLeftSide(rp) = baseObj.IsOnLeftSide(poly.ps(i)) Then
                        arcLen += CalcDistance(rp, poly.ps(i))
                    Else
                        arcLen += CalcDistance(rp, poly.ps(i + 1))
                    End If
                    lineCnt += 1
                End If
            Else
                Dim srcArc As ArcBlock = CType(srcObj, ArcBlock)
                Dim resPT As New Collection
                LineArc(poly.ps(i).X, poly.ps(i).Y, poly.ps(i + 1).X, poly.ps(i + 1).Y, srcArc.DblMbr.XMin, srcArc.DblMbr.YMin, srcArc.DblMbr.XMax, srcArc.DblMbr.YMax, srcArc.StartAng, srcArc.EndAng, resPT)
                ' For an arc source, only an edge with exactly one crossing counts, and that point
                ' is rounded to integers before the side test.
                If resPT.Count = 2 Then
                    rp.X = CInt(resPT(1))
                    rp.Y = CInt(resPT(2))
                    If baseObj.IsOnLeftSide(rp) = baseObj.IsOnLeftSide(poly.ps(i)) Then
                        arcLen += CalcDistance(rp, poly.ps(i))
                    Else
                        arcLen += CalcDistance(rp, poly.ps(i + 1))
                    End If
                    lineCnt += 1
                End If
            End If
            If lineCnt >= 2 Then
                Exit For
            End If
        Next
        ' The summed length is returned only when exactly two crossings were found, rounded to
        ' Integer; any other count gives 0.
        If lineCnt = 2 Then
            Return arcLen
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' When PartContain finds no contact the answer is True at once; otherwise SubFullContain
    ''' decides.
    ''' </summary>
    Public Shared Function FullContain(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        If Not PartContain(srcObj, destObj) Then Return True
        Return SubFullContain(srcObj, destObj)
    End Function
    ''' <summary>
    ''' Splits destObj into boundary pieces and returns False as soon as LineArea finds that any
    ''' piece crosses srcObj. A polygon gives its edges, an ellipse a full arc, an arc itself, and a
    ''' union each part in turn.
    ''' </summary>
    Private Shared Function SubFullContain(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        If TypeOf destObj Is PolyLineBlock Then
            Dim poly As PolyLineBlock = destObj
            Dim j As Integer
            ' One two-point block is reused for every edge; only its points and box change.
            Dim lineObj As New PolyLineBlock
            ReDim lineObj.ps(1)
            For j = 0 To poly.ps.Length - 2
                lineObj.ps(0) = poly.ps(j)
                lineObj.ps(1) = poly.ps(j + 1)
                ' The box is refreshed for each edge because LineArea first rejects by box
                ' overlap, and a stale box would skip real crossings.
                lineObj.DblMbr.SetValue(lineObj.ps)
                If LineArea(lineObj, srcObj, Nothing) > 0 Then
                    Return False
                End If
            Next
        ElseIf TypeOf destObj Is EllipseBlock Then
            ' The ellipse is turned into a full 0–360 arc so LineArea can take the arc branch.
            Dim df As New ArcBlock
            df.DblMbr.SetValue(destObj.DblMbr)
            df.StartAng = 0
            df.EndAng = 360
            If LineArea(df, srcObj, Nothing) > 0 Then
                Return False
            End If
        ElseIf TypeOf destObj Is ArcBlock Then
            If LineArea(destObj, srcObj, Nothing) > 0 Then
                Return False
            End If
        ElseIf TypeOf destObj Is UnionBlock Then
            ' Every union part must pass, so one failing part makes the whole test False.
            Dim sub_obj As GraphicsBlock
            For Each sub_obj In CType(destObj, UnionBlock).data
                If Not SubFullContain(srcObj, sub_obj) Then Return False
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reports whether destObj touches srcObj. Boxes must overlap; then srcObj's outline is built
    ''' into one GraphicsPath and the private overload tests destObj against it.
    ''' </summary>
    Public Shared Function PartContain(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        If Not srcObj.DblMbr.InterSectWith(destObj.DblMbr) Then Return False
        Dim path As New Drawing2D.GraphicsPath
        Dim ret As Boolean
        ' Finally disposes the path even when a test throws.
        Try
            AddPathData(path, srcObj)
            ret = PartContain(path, srcObj, destObj)
        Finally
            path.Dispose()
            path = Nothing
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Polygon targets count when any vertex falls inside the filled path. Ellipse targets count
    ''' when a corner of their box is inside or LineArea finds a crossing. Arc targets count when
    ''' either end is inside or they cross. Union targets count when any part does.
    ''' </summary>
    Private Shared Function PartContain(ByVal path As Drawing2D.GraphicsPath, ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        If TypeOf destObj Is PolyLineBlock Then
            Dim poly As PolyLineBlock = destObj
            Dim j As Integer
            ' Every vertex is tested here, including the last one.
            For j = 0 To poly.ps.Length - 1
                If path.IsVisible(poly.ps(j).GetPointF) Then
                    Return True
                End If
            Next
        ElseIf TypeOf destObj Is EllipseBlock Then
            Dim dc As EllipseBlock = destObj
            ' Box corners are rounded to integers before the point test.
            If path.IsVisible(CInt(dc.DblMbr.XMin), CInt(dc.DblMbr.YMin)) OrElse _
                path.IsVisible(CInt(dc.DblMbr.XMin), CInt(dc.DblMbr.YMax)) OrElse _
                path.IsVisible(CInt(dc.DblMbr.XMax), CInt(dc.DblMbr.YMin)) OrElse _
                path.IsVisible(CInt(dc.DblMbr.XMax), CInt(dc.DblMbr.YMax)) OrElse _
                LineArea(destObj, srcObj, Nothing) > 0 Then
                Return True
            End If
        ElseIf TypeOf destObj Is ArcBlock Then
            Dim arc As ArcBlock = destObj
            Dim begPT, endPT As Point
            arc.GetBegEndPoint(begPT, endPT)
            ' The arc's begin and end points are tested first, and the crossing search runs only
            ' when both are outside.
            If path.IsVisible(begPT) OrElse _
                path.IsVisible(endPT) OrElse _
                LineArea(destObj, srcObj, Nothing) > 0 Then
                Return True
            End If
        ElseIf TypeOf destObj Is UnionBlock Then
            Dim sub_obj As GraphicsBlock
            For Each sub_obj In CType(destObj, UnionBlock).data
                If PartContain(path, srcObj, sub_obj) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Appends the outline of a block to the path: a polygon, an ellipse from its box bounds, an
    ''' arc, or each part of a union in turn. Other block types add nothing.
    ''' </summary>
    Private Shared Sub AddPathData(ByRef path As Drawing2D.GraphicsPath, ByVal data As GraphicsBlock)
        If TypeOf data Is PolyLineBlock Then
            path.AddPolygon(CType(data, PolyLineBlock).ToSingle())
        ElseIf TypeOf data Is EllipseBlock Then
            path.AddEllipse(CType(data, EllipseBlock).DblMbr.GetBound)
        ElseIf TypeOf data Is ArcBlock Then
            Dim ar As ArcBlock = CType(data, ArcBlock)
            ' The arc's angles are rounded to whole degrees when passed to AddArc.
            path.AddArc(ar.DblMbr.GetBound, CInt(ar.StartAng), CInt(ar.EndAng))
        ElseIf TypeOf data Is UnionBlock Then
            For Each unionPart As GraphicsBlock In CType(data, UnionBlock).data
                AddPathData(path, unionPart)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Mixed block types, and types other than these two, return the default False.
    ''' </summary>
    Public Shared Function IsSameDirect(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        If TypeOf srcObj Is PolyLineBlock Then
            If Not TypeOf destObj Is PolyLineBlock Then Return False
            Dim poly As PolyLineBlock = srcObj
            Dim poly2 As PolyLineBlock = destObj
            Dim ag1, ag2 As Double
            ' Polylines compare the directions of their first segments, in whole degrees from
            ' GetLineAngle, against the two thresholds.
            ag1 = GetLineAngle(poly.ps(0), poly.ps(1))
            ag2 = GetLineAngle(poly2.ps(0), poly2.ps(1))
            If Math.Abs(ag1 - ag2) < 5 OrElse Math.Abs(ag1 - ag2) < 185 Then
                IsSameDirect = True
            End If
        ElseIf TypeOf srcObj Is ArcBlock Then
            If Not TypeOf destObj Is ArcBlock Then Return False
            ' Arcs match when all four box sides agree to within 2 units.
            If Math.Abs(srcObj.DblMbr.XMin - destObj.DblMbr.XMin) < 2 AndAlso _
                Math.Abs(srcObj.DblMbr.XMax - destObj.DblMbr.XMax) < 2 AndAlso _
                Math.Abs(srcObj.DblMbr.YMin - destObj.DblMbr.YMin) < 2 AndAlso _
                Math.Abs(srcObj.DblMbr.YMax - destObj.DblMbr.YMax) < 2 Then
                IsSameDirect = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Finds where the source segment crosses the reference segment and returns the distance from
    ''' the nearer source end to that point. pos is set to 1 for the first end and 2 for the second.
    ''' For src (0,0)-(10,0) crossed at (3,0), 3 &lt; 7 gives pos = 1 and 3.
    ''' </summary>
    Private Shared Function DeductLineRepeat(ByVal srcPs() As Point, ByVal refPs() As Point, ByRef pos As Integer) As Integer
        Dim temp1, temp2 As Double
        Dim lineRes As New Collection
        LineLine(srcPs(0).X, srcPs(0).Y, srcPs(1).X, srcPs(1).Y, refPs(0).X, refPs(0).Y, refPs(1).X, refPs(1).Y, lineRes)
        ' No crossing returns 0 and leaves pos unchanged. A crossing exactly at a source end also
        ' returns 0, so callers cannot tell the two apart.
        If lineRes.Count = 0 Then Return 0
        temp1 = CalcDistance(CDbl(srcPs(0).X), CDbl(srcPs(0).Y), CDbl(lineRes(1)), CDbl(lineRes(2)))
        temp2 = CalcDistance(CDbl(srcPs(1).X), CDbl(srcPs(1).Y), CDbl(lineRes(1)), CDbl(lineRes(2)))
        ' Equal distances pick the second end.
        If temp1 < temp2 Then
            pos = 1
            Return temp1
        Else
            pos = 2
            Return temp2
        End If
    End Function
    ''' <summary>
    ''' Double version; the distance is returned without rounding.
    ''' </summary>
    Private Shared Function DeductLineRepeat(ByVal srcPs() As PointDouble, ByVal refPs() As PointDouble, ByRef pos As Integer) As Double
        Dim temp1, temp2 As Double
        Dim lineRes As New Collection
        LineLine(srcPs(0).X, srcPs(0).Y, srcPs(1).X, srcPs(1).Y, refPs(0).X, refPs(0).Y, refPs(1).X, refPs(1).Y, lineRes)
        If lineRes.Count = 0 Then Return 0
        temp1 = CalcDistance(srcPs(0).X, srcPs(0).Y, CDbl(lineRes(1)), CDbl(lineRes(2)))
        temp2 = CalcDistance(srcPs(1).X, srcPs(1).Y, CDbl(lineRes(1)), CDbl(lineRes(2)))
        If temp1 < temp2 Then
            pos = 1
            Return temp1
        Else
            pos = 2
            Return temp2
        End If
    End Function
    ''' <summary>
    ''' Same measure against an arc given by a box and angles; only the first crossing LineArc
    ''' reports is used.
    ''' </summary>
    Private Shared Function DeductLineRepeat(ByVal srcPs() As PointDouble, ByVal mbr As MBRDoubleVar, ByVal startAngle As Double, ByVal endAngle As Double, ByRef pos As Integer) As Double
        Dim temp1, temp2 As Double
        Dim lineRes As New Collection
        LineArc(srcPs(0).X, srcPs(0).Y, srcPs(1).X, srcPs(1).Y, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, startAngle, endAngle, lineRes)
        If lineRes.Count = 0 Then Return 0
        temp1 = CalcDistance(srcPs(0).X, srcPs(0).Y, CDbl(lineRes(1)), CDbl(lineRes(2)))
        temp2 = CalcDistance(srcPs(1).X, srcPs(1).Y, CDbl(lineRes(1)), CDbl(lineRes(2)))
        If temp1 < temp2 Then
            pos = 1
            Return temp1
        Else
            pos = 2
            Return temp2
        End If
    End Function
    ''' <summary>
    ''' Measures along straight lines from the arc's start-angle and end-angle points to the first
    ''' crossing with the reference segment. pos picks the nearer of those arc ends.
    ''' </summary>
    Private Shared Function DeductArcRepeat(ByVal srcObj As ArcBlock, ByVal refPs() As PointDouble, ByRef pos As Integer) As Double
        Dim temp1, temp2 As Double
        Dim lineRes As New Collection
        Dim begAnglePt As PointDouble
        Dim endAnglePt As Point
        LineArc(refPs(0).X, refPs(0).Y, refPs(1).X, refPs(1).Y, srcObj.DblMbr.XMin, srcObj.DblMbr.YMin, srcObj.DblMbr.XMax, srcObj.DblMbr.YMax, srcObj.StartAng, srcObj.EndAng, lineRes)
        If lineRes.Count = 0 Then Return 0
        ' The start point keeps Double precision while the end point goes through
        ' GetEllipseAnglePT and is rounded to integers.
        begAnglePt = GetEllipseAnglePTDbl(srcObj.DblMbr, srcObj.StartAng)
        endAnglePt = GetEllipseAnglePT(srcObj.DblMbr, srcObj.EndAng)
        temp1 = CalcDistance(begAnglePt.X, begAnglePt.Y, CDbl(lineRes(1)), CDbl(lineRes(2)))
        temp2 = CalcDistance(CDbl(endAnglePt.X), CDbl(endAnglePt.Y), CDbl(lineRes(1)), CDbl(lineRes(2)))
        If temp1 < temp2 Then
            pos = 1
            Return temp1
        Else
            pos = 2
            Return temp2
        End If
    End Function
    ''' <summary>
    ''' Arc against arc, using the first crossing of the two arcs; both arc end points are rounded,
    ''' and so is the returned distance.
    ''' </summary>
    Private Shared Function DeductArcRepeat(ByVal srcObj As ArcBlock, ByVal refObj As ArcBlock, ByRef pos As Integer) As Integer
        Dim lineRes As New Collection
        Dim temp1, temp2 As Double
        Dim begAnglePt, endAnglePt As Point
        CircleCircle(srcObj, refObj, lineRes)
        If lineRes.Count = 0 Then Return 0
        begAnglePt = GetEllipseAnglePT(srcObj.DblMbr, srcObj.StartAng)
        endAnglePt = GetEllipseAnglePT(srcObj.DblMbr, srcObj.EndAng)
        temp1 = CalcDistance(CDbl(begAnglePt.X), CDbl(begAnglePt.Y), CDbl(lineRes(1)), CDbl(lineRes(2)))
        temp2 = CalcDistance(CDbl(endAnglePt.X), CDbl(endAnglePt.Y), CDbl(lineRes(1)), CDbl(lineRes(2)))
        If temp1 < temp2 Then
            pos = 1
            Return temp1
        Else
            pos = 2
            Return temp2
        End If
    End Function
    Public Shared Function DeductRepeatLen(ByVal srcObj As GraphicsBlock, ByVal refObj As GraphicsBlock, ByVal width As Integer, ByRef pos As Integer) As Double
        '调整Ref包含的范围为(srcmin-w/2,refMin+w/2)-(srcmax-w/2,refmax+w/2)
        Dim temp As Double
        ' Measures how far the source runs into a reference band of the given width. It tries the
        ' boundary on one side of the reference first and the other side only when the first gives
        ' 0; pos reports which source end was nearer.
        Dim ps() As PointDouble
        Dim poly, poly1 As PolyLineBlock
        Dim Arc As ArcBlock
        Dim mbr As New MBRDoubleVar
        '先将参考数据放大
        If TypeOf refObj Is PolyLineBlock Then
            ' A line reference is shifted sideways by half the width for the first try and by
            ' minus half for the second.
            poly = refObj
            ReDim ps(1)
            ps(0) = poly.ps(0)
            ps(1) = poly.ps(1)
            ' CInt rounds half the width, with odd widths going to the even neighbour, for example
            ' 5 / 2 = 2.5 becomes 2; the second shift at −(width / 2) keeps the fraction.
            MoveByCross(ps(0), ps(1), CInt(width / 2))
            If TypeOf srcObj Is PolyLineBlock Then
                poly1 = srcObj
                temp = DeductLineRepeat(poly1.ps, ps, pos)
                ' 0 from the first side means no crossing there, so the other side is tried.
                If temp <> 0 Then
                    Return temp
                Else
                    ps(0) = poly.ps(0)
                    ps(1) = poly.ps(1)
                    MoveByCross(ps(0), ps(1), -(width / 2))
                    Return DeductLineRepeat(poly1.ps, ps, pos)
                End If
            Else
                temp = DeductArcRepeat(CType(srcObj, ArcBlock), ps, pos)
                If temp <> 0 Then
                    Return temp
                Else
                    ps(0) = poly.ps(0)
                    ps(1) = poly.ps(1)
                    MoveByCross(ps(0), ps(1), -(width / 2))
                    Return DeductArcRepeat(CType(srcObj, ArcBlock), ps, pos)
                End If
            End If
        Else
            ' An arc reference is treated as the band between a larger and a smaller box around
            ' the same centre.
            Arc = refObj
            ' The outer box grows by half the width on every side; for width 10 and box 0..100
            ' that is −5..105.
            mbr.XMin = Arc.DblMbr.XMin - width / 2
            mbr.XMax = Arc.DblMbr.XMax + width / 2
            mbr.YMin = Arc.DblMbr.YMin - width / 2
            mbr.YMax = Arc.DblMbr.YMax + width / 2
            If TypeOf srcObj Is PolyLineBlock Then
                temp = DeductLineRepeat(CType(srcObj, PolyLineBlock).ps, mbr, Arc.StartAng, Arc.EndAng, pos)
                If temp <> 0 Then
                    Return temp
                Else
                    ' The inner box shrinks by half the width; for the same example that is 5..95.
                    mbr.XMin = Arc.DblMbr.XMin + width / 2
                    mbr.XMax = Arc.DblMbr.XMax - width / 2
                    mbr.YMin = Arc.DblMbr.YMin + width / 2
                    mbr.YMax = Arc.DblMbr.YMax - width / 2
                    Return DeductLineRepeat(CType(srcObj, PolyLineBlock).ps, mbr, Arc.StartAng, Arc.EndAng, pos)
                End If
            Else
                temp = DeductArcRepeat(CType(srcObj, ArcBlock), Arc, pos)
                If temp <> 0 Then
                    Return temp
                Else
                    mbr.XMin = Arc.DblMbr.XMin + width / 2
                    mbr.XMax = Arc.DblMbr.XMax - width / 2
                    mbr.YMin = Arc.DblMbr.YMin + width / 2
                    mbr.YMax = Arc.DblMbr.YMax - width / 2
                    Return DeductArcRepeat(CType(srcObj, ArcBlock), Arc, pos)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Works out the ring's turning direction by adding +1 for each left turn and −1 for each right
    ''' turn between consecutive edges, with y taken as pointing up. Returns True when the total is
    ''' zero or below. For the square (0,0),(1,0),(1,1),(0,1) every turn adds 1, so the total is 4
    ''' and the result is False.
    ''' </summary>
    Public Shared Function GetPtsDirect(ByRef ps() As PointDouble) As Boolean
        Dim i, j As Integer
        Dim currP, nextP As PointDouble
        Dim dblProd As Double
        Dim s1, s2 As Integer
        currP = New PointDouble
        nextP = New PointDouble
        s1 = ps.Length
        ' The closing edge from the last vertex to vertex 0 is the first previous edge, so the
        ' turn at vertex 0 is counted too.
        currP.X = ps(0).X - ps(s1 - 1).X
        currP.Y = ps(0).Y - ps(s1 - 1).Y
        s2 = 0
        For i = 0 To s1 - 1
            j = i + 1
            If j = s1 Then j = 0
            nextP.X = ps(j).X - ps(i).X
            nextP.Y = ps(j).Y - ps(i).Y
            dblProd = currP.X * nextP.Y - nextP.X * currP.Y
            ' Cross products within 0.0001 of zero are treated as straight and do not change the
            ' count.
            If Math.Abs(dblProd) > 0.0001 Then
                If dblProd >= 0 Then
                    s2 = s2 + 1
                Else
                    s2 = s2 - 1
                End If
            End If
            currP = nextP
        Next
        ' The default return value is False, so only this branch produces True.
        If s2 <= 0 Then
            GetPtsDirect = True
        End If
    End Function
End Class
