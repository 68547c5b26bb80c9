' Offsets segments and arcs sideways, decides which side of a line or circle points lie on, and
' tests lines, arcs and angles for being parallel, overlapping, concentric or containing a point,
' all as Shared helpers of the partial ComponentMath class. Most tests use fixed tolerances in
' drawing units or degrees (0.1, 0.5, 1, 2, 3) rather than exact equality. Arc helpers read the
' center and radius from an ArcBlock's DblMbr. They convert its angles to 360 minus the stored
' value, swapping start and end, before placing sample points with GetExtendPt. Side tests return
' 1, -1 or 0, and the double-precision GetLinePoint uses the side of a reference point to choose
' which way to shift a segment. The sorting helpers reorder point arrays in place so callers can
' walk points along a line or arc.
Imports CadLib.CadMathLib
Imports CadLib
Imports System.Drawing
Partial Public Class ComponentMath


    ''' <summary>
    ''' Shifts the integer segment pt1–pt2 sideways by distance, perpendicular to itself, changing
    ''' both points through ByRef. Flag = 1 moves toward increasing Y, or increasing X for a
    ''' vertical segment; any other Flag moves the opposite way. Offsets are rounded with CInt, so
    ''' each axis can be off by up to one unit.
    ''' </summary>
    Public Shared Sub GetLinePoint(ByRef pt1 As Point, ByRef pt2 As Point, ByVal distance As Integer, ByVal Flag As Integer)
        Dim ang, k As Double

        ' A vertical segment has no finite slope, so it is shifted along X only and the method
        ' returns before the slope is formed.
        If pt1.X = pt2.X Then
            If Flag = 1 Then
                pt1.X = pt1.X + distance
                pt2.X = pt2.X + distance
            Else
                pt1.X = pt1.X - distance
                pt2.X = pt2.X - distance
            End If
            Return
        End If


        ' Integer operands with "/" give a Double. A horizontal segment yields k = 0, so -1/k is
        ' negative infinity and Atan returns -π/2; that lands in the ang <= 0 branches and moves
        ' the segment purely in Y.
        k = (pt1.Y - pt2.Y) / (pt1.X - pt2.X)
        ' ang is the direction of the normal, in (-π/2, π/2). The branches pick the sign so that
        ' Flag = 1 never lowers Y: when ang > 0 the positive sine is added, and otherwise both
        ' components are negated.
        ang = Math.Atan(-1 / k)
        If (Flag = 1) Then
            If ang > 0 Then
                pt1.X = pt1.X + CInt(distance * Math.Cos(ang))
                pt1.Y = pt1.Y + CInt(distance * Math.Sin(ang))
                pt2.X = pt2.X + CInt(distance * Math.Cos(ang))
                pt2.Y = pt2.Y + CInt(distance * Math.Sin(ang))
            Else
                ' Example: pt1=(0,0), pt2=(10,10), distance=10 gives k=1 and ang=-π/4. X changes
                ' by -CInt(7.07) = -7 and Y by -CInt(-7.07) = +7, giving (-7,7) and (3,17).
                pt1.X = pt1.X - CInt(distance * Math.Cos(ang))
                pt1.Y = pt1.Y + -CInt(distance * Math.Sin(ang))
                pt2.X = pt2.X - CInt(distance * Math.Cos(ang))
                pt2.Y = pt2.Y + -CInt(distance * Math.Sin(ang))
            End If
        Else
            ' Mirror of the Flag = 1 case: the same offsets with opposite signs, so Y never
            ' increases.
            If ang > 0 Then
                pt1.X = pt1.X - CInt(distance * Math.Cos(ang))
                pt1.Y = pt1.Y - CInt(distance * Math.Sin(ang))
                pt2.X = pt2.X - CInt(distance * Math.Cos(ang))
                pt2.Y = pt2.Y - CInt(distance * Math.Sin(ang))
            Else
                pt1.X = pt1.X + CInt(distance * Math.Cos(ang))
                pt1.Y = pt1.Y - -CInt(distance * Math.Sin(ang))
                pt2.X = pt2.X + CInt(distance * Math.Cos(ang))
                pt2.Y = pt2.Y - -CInt(distance * Math.Sin(ang))
            End If

        End If


    End Sub
    ''' <summary>
    ''' Double-precision shift where the side comes from the reference point pt instead of a flag. A
    ''' GetDirection(pt1, pt2, pt) result of 1 moves the segment toward pt's side (increasing Y, or
    ''' increasing X when near-vertical). Results of -1 and 0 both move it the other way. No
    ''' rounding is applied.
    ''' </summary>
    Public Shared Sub GetLinePoint(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByVal distance As Double, ByVal pt As PointDouble)
        Dim ang, k As Double
        ' Segments whose X values differ by less than 1 count as vertical, the same threshold
        ' GetDirection uses, so both agree on which axis decides the side.
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            If (GetDirection(pt1, pt2, pt) = 1) Then
                pt1.X = pt1.X + distance
                pt2.X = pt2.X + distance
            Else
                pt1.X = pt1.X - distance
                pt2.X = pt2.X - distance
            End If
            Return
        End If


        ' Same normal-angle derivation as the integer overload; an exactly horizontal segment
        ' gives ang = -π/2 and a pure Y move.
        k = (pt1.Y - pt2.Y) / (pt1.X - pt2.X)
        ang = Math.Atan(-1 / k)
        If (GetDirection(pt1, pt2, pt) = 1) Then
            If ang > 0 Then
                pt1.X = pt1.X + distance * Math.Cos(ang)
                pt1.Y = pt1.Y + distance * Math.Sin(ang)
                pt2.X = pt2.X + distance * Math.Cos(ang)
                pt2.Y = pt2.Y + distance * Math.Sin(ang)
            Else
                pt1.X = pt1.X - distance * Math.Cos(ang)
                pt1.Y = pt1.Y + -distance * Math.Sin(ang)
                pt2.X = pt2.X - distance * Math.Cos(ang)
                pt2.Y = pt2.Y + -distance * Math.Sin(ang)
            End If
        Else
            If ang > 0 Then
                pt1.X = pt1.X - distance * Math.Cos(ang)
                pt1.Y = pt1.Y - distance * Math.Sin(ang)
                pt2.X = pt2.X - distance * Math.Cos(ang)
                pt2.Y = pt2.Y - distance * Math.Sin(ang)
            Else
                pt1.X = pt1.X + distance * Math.Cos(ang)
                pt1.Y = pt1.Y - -distance * Math.Sin(ang)
                pt2.X = pt2.X + distance * Math.Cos(ang)
                pt2.Y = pt2.Y - -distance * Math.Sin(ang)
            End If



        End If


    End Sub



    ''' <summary>
    ''' Classifies pt against the infinite line through pt1 and pt2. It returns 1 for the greater-X
    ''' side of a near-vertical line, or the greater-Y side otherwise, -1 for the opposite side, and
    ''' 0 within tolerance.
    ''' </summary>
    Public Shared Function GetDirection(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt As PointDouble) As Integer
        ' Near-vertical line (X gap under 1): pt within 1 unit of pt1.X counts as on the line.
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            If Math.Abs(pt.X - pt1.X) < 1 Then
                Return 0
            ElseIf pt.X > pt1.X Then
                Return 1
            Else
                Return -1
            End If
        Else
            ' The expression is pt's vertical offset from the line at pt.X, so the 3-unit band is
            ' measured along Y, not perpendicular. Example: pt1=(0,0), pt2=(10,5), pt=(4,10) gives
            ' 10 - 0.5*4 = 8 > 3, so 1.
            If Math.Abs(pt.Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (pt.X - pt1.X)) > 3 Then
                If (pt.Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (pt.X - pt1.X) > 0) Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Reports the side shared by every point in Ps. It returns 1 or -1 only when all points fall
    ''' on the same side of the line through pt1 and pt2, and 0 when any point is on the line or the
    ''' points straddle it. A Nothing array returns Nothing, which is 0 for Integer, and an empty
    ''' array ends with dir still 0.
    ''' </summary>
    Public Shared Function GetDirection(ByVal pt1 As Point, ByVal pt2 As Point, ByVal Ps() As Point) As Integer

        If Ps Is Nothing Then Return Nothing
        ' dir holds the side seen so far; 0 means no point has been checked yet, and a later point
        ' on the other side returns 0 at once.
        Dim dir As Integer = 0
        ' Vertical line: points are compared by X; with integer coordinates the 0.1 tolerance
        ' amounts to exact equality.
        If Math.Abs(pt1.X - pt2.X) < 0.1 Then
            For i As Integer = 0 To Ps.Length - 1
                If Math.Abs(pt1.X - Ps(i).X) < 0.1 Then
                    Return 0
                End If
                If pt1.X > Ps(i).X Then
                    If dir = 1 Then
                        Return 0
                    End If
                    dir = -1
                Else
                    If dir = -1 Then
                        Return 0
                    End If
                    dir = 1
                End If

            Next
            ' If dir is still 0 here (empty Ps), control falls through to the later checks, which
            ' also leave it at 0.
            If dir = -1 Then
                Return -1
            ElseIf dir = 1 Then
                Return 1
            End If
        End If
        ' Horizontal line: points with smaller Y than the line give -1, points with larger Y give
        ' 1.
        If Math.Abs(pt1.Y - pt2.Y) < 0.1 Then
            For i As Integer = 0 To Ps.Length - 1
                If Math.Abs(pt1.Y - Ps(i).Y) < 0.1 Then
                    Return 0
                End If
                If pt1.Y > Ps(i).Y Then
                    If dir = 1 Then
                        Return 0
                    End If
                    dir = -1
                Else
                    If dir = -1 Then
                        Return 0
                    End If
                    dir = 1
                End If

            Next
            If dir = -1 Then
                Return -1
            ElseIf dir = 1 Then
                Return 1
            End If
        End If

        ' General line: the same vertical-offset test as the PointDouble overload, where an offset
        ' within 3 counts as on the line and returns 0.
        For i As Integer = 0 To Ps.Length - 1

            If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) > 3 Then

                If (Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X) > 0) Then
                    If dir = -1 Then
                        Return 0
                    End If
                    dir = 1
                Else
                    If dir = 1 Then
                        Return 0
                    End If
                    dir = -1
                End If
            Else
                Return 0
            End If
        Next
        ' Example: line (0,0)-(10,10) with Ps = {(0,5),(2,9)} has offsets 5 and 7, both above 3,
        ' so the result is 1. Adding (5,4), with offset -1, would return 0.
        If dir = 1 Then
            Return 1
        ElseIf dir = -1 Then
            Return -1
        End If

    End Function
    ''' <summary>
    ''' Circle version: 0 when Pt's distance from Orig is within 1 of R, 1 when outside, -1 when
    ''' inside.
    ''' </summary>
    Public Shared Function GetDirection(ByVal Orig As PointDouble, ByVal R As Double, ByVal Pt As PointDouble) As Integer
        Dim d As Double = CalcDistance(Orig, Pt)
        If Math.Abs(d - R) < 1 Then
            Return 0
        ElseIf d > R Then
            Return 1
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' True when the segments run in equal or opposite directions within 0.5 degree. Failing that,
    ''' it is true when one segment lies along the other: both its endpoints map through
    ''' NormalLineInterSect into the other segment per IsOnSect and sit less than 1 unit from it.
    ''' </summary>
    Public Shared Function IsParallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean
        Dim Angle1 As Double = GetLineAngle(line1pt1, line1pt2)
        Dim Angle2 As Double = GetLineAngle(line2pt1, line2pt2)
        ' Differences near 0 or 360 mean the same direction, and near 180 the opposite one.
        ' Example: 10 and 190.3 differ by 180.3, within 0.5 of 180, so they are parallel.
        If Math.Abs(Angle1 - Angle2) < 0.5 Or _
        Math.Abs(Angle1 - Angle2) > 359.5 Or _
        Math.Abs(Math.Abs(Angle1 - Angle2) - 180) < 0.5 Or _
        Math.Abs(Math.Abs(Angle1 - Angle2) - 180) > 359.5 Then
            Return True
        End If
        ' This fallback catches near-collinear pairs whose angles miss the 0.5-degree band, such
        ' as very short segments.
        Dim FootPt1 As PointDouble = NormalLineInterSect(line1pt1, line2pt1, line2pt2)
        Dim FootPt2 As PointDouble = NormalLineInterSect(line1pt2, line2pt1, line2pt2)
        Dim dist1, dist2 As Double
        ' Once both points of line1 land inside line2 the answer is decided here; the reverse test
        ' runs only when line1 does not fit inside line2.
        If IsOnSect(FootPt1, line2pt1, line2pt2) AndAlso IsOnSect(FootPt2, line2pt1, line2pt2) Then
            dist1 = GetPtToLine(line1pt1, line2pt1, line2pt2)
            dist2 = GetPtToLine(line1pt2, line2pt1, line2pt2)
            If dist1 < 1 AndAlso dist2 < 1 Then
                Return True
            Else
                Return False
            End If
        End If

        FootPt1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
        FootPt2 = NormalLineInterSect(line2pt2, line1pt1, line1pt2)
        If IsOnSect(FootPt1, line1pt1, line1pt2) AndAlso IsOnSect(FootPt2, line1pt1, line1pt2) Then

            dist1 = GetPtToLine(line2pt1, line1pt1, line1pt2)
            dist2 = GetPtToLine(line2pt2, line1pt1, line1pt2)
            If dist1 < 1 AndAlso dist2 < 1 Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The containment test from the second half of IsParallel, without the angle check. It is true
    ''' only if one segment's endpoints both fall within the other per NormalLineInterSect and
    ''' IsOnSect and lie less than 1 unit from it. Parallel but offset segments give False.
    ''' </summary>
    Public Shared Function IsChongHe(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean

        Dim FootPt1 As PointDouble = NormalLineInterSect(line1pt1, line2pt1, line2pt2)
        Dim FootPt2 As PointDouble = NormalLineInterSect(line1pt2, line2pt1, line2pt2)
        Dim dist1, dist2 As Double
        If IsOnSect(FootPt1, line2pt1, line2pt2) AndAlso IsOnSect(FootPt2, line2pt1, line2pt2) Then
            dist1 = GetPtToLine(line1pt1, line2pt1, line2pt2)
            dist2 = GetPtToLine(line1pt2, line2pt1, line2pt2)
            If dist1 < 1 AndAlso dist2 < 1 Then
                Return True
            Else
                Return False
            End If
        End If

        FootPt1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
        FootPt2 = NormalLineInterSect(line2pt2, line1pt1, line1pt2)
        If IsOnSect(FootPt1, line1pt1, line1pt2) AndAlso IsOnSect(FootPt2, line1pt1, line1pt2) Then

            dist1 = GetPtToLine(line2pt1, line1pt1, line1pt2)
            dist2 = GetPtToLine(line2pt2, line1pt1, line1pt2)
            If dist1 < 1 AndAlso dist2 < 1 Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Treats two directions as matching when they are equal or opposite within 1 degree. Each
    ''' angle gets at most one 360 adjustment, bringing inputs in (-360, 720] into [0, 360].
    ''' Example: -5 and 175 become 355 and 175, 180 apart, so True; 0.5 and 359.8 differ by 359.3
    ''' &gt; 359, so True.
    ''' </summary>
    Public Shared Function IsSameAngle(ByVal Angle1 As Double, ByVal Angle2 As Double) As Boolean
        If Angle1 < 0 Then
            Angle1 = 360 + Angle1
        End If
        If Angle2 < 0 Then
            Angle2 = 360 + Angle2
        End If
        If Angle1 > 360 Then
            Angle1 = Angle1 - 360
        End If
        If Angle2 > 360 Then
            Angle2 = Angle2 - 360
        End If
        If Math.Abs(Angle1 - Angle2) < 1 Or _
        Math.Abs(Angle1 - Angle2) > 359 Or _
         Math.Abs(Math.Abs(Angle1 - Angle2) - 180) < 1 Or _
         Math.Abs(Math.Abs(Angle1 - Angle2) - 180) > 359 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Opposite-direction test only: True when the normalized angles differ by 180 within 1 degree,
    ''' such as 30 and 210.5; equal angles give False.
    ''' </summary>
    Public Shared Function IsSameAngle2(ByVal Angle1 As Double, ByVal Angle2 As Double) As Boolean
        If Angle1 < 0 Then
            Angle1 = 360 + Angle1
        End If
        If Angle2 < 0 Then
            Angle2 = 360 + Angle2
        End If
        If Angle1 > 360 Then
            Angle1 = Angle1 - 360
        End If
        If Angle2 > 360 Then
            Angle2 = Angle2 - 360
        End If
        If Math.Abs(Math.Abs(Angle1 - Angle2) - 180) < 1 Or _
        Math.Abs(Math.Abs(Angle1 - Angle2) - 180) > 359 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the direction, in degrees within [0, 180), of the tangent at TanPt to a circle
    ''' centered at OriginPt. The tangent is perpendicular to the radius, so its slope is -dx/dy.
    ''' </summary>
    Public Shared Function GetTangentSlope(ByVal TanPt As PointDouble, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double) As Double
        Dim Slope As Double = 0
        ' A radius along the X axis has a vertical tangent, so 90 is returned before dividing by
        ' zero.
        If TanPt.Y = OriginPt.Y Then Return 90
        Slope = -(TanPt.X - OriginPt.X) / (TanPt.Y - OriginPt.Y)
        Slope = Math.Atan(Slope)
        ' Atan gives (-90, 90) degrees, and negative results are lifted by 180 so the line
        ' direction falls in [0, 180). Example: TanPt - OriginPt = (1,1) gives slope -1, which is
        ' -45 degrees, returned as 135.
        If Slope < 0 Then
            Return Slope * 180 / Math.PI + 180
        End If
        Return Slope * 180 / Math.PI

    End Function

    ''' <summary>
    ''' Same-direction test only: the normalized angles must differ by less than 1 degree, or by
    ''' more than 359 across the 0/360 seam. Opposite directions give False.
    ''' </summary>
    Public Shared Function IsSameAngle1(ByVal Angle1 As Double, ByVal Angle2 As Double) As Boolean

        If Angle1 < 0 Then
            Angle1 = 360 + Angle1
        End If
        If Angle2 < 0 Then
            Angle2 = 360 + Angle2
        End If
        If Angle1 > 360 Then
            Angle1 = Angle1 - 360
        End If
        If Angle2 > 360 Then
            Angle2 = Angle2 - 360
        End If
        If Math.Abs(Angle1 - Angle2) < 1 Or _
        Math.Abs(Angle1 - Angle2) > 359 Then

            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Concentric, same-radius test: the centers must match per IsSamePoint and the radii differ by
    ''' at most 1.
    ''' </summary>
    Public Shared Function IsArcParallel1(ByVal Orign1 As PointDouble, ByVal R1 As Double, ByVal Orign2 As PointDouble, ByVal R2 As Double) As Boolean
        If Not IsSamePoint(Orign1, Orign2) Then
            Return False
        Else
            If Math.Abs(R1 - R2) > 1 Then
                Return False
            End If
            Return True

        End If

    End Function
    ''' <summary>
    ''' Reads both arcs' centers and radii from DblMbr. The first arc's stored angles are mirrored
    ''' with 360 minus the value, which reverses its sweep, so its end angle is passed as the start
    ''' and its start as the end. The second arc's angles are not read, so only its full circle is
    ''' tested.
    ''' </summary>
    Public Shared Function IsArcParallel(ByVal ArcObj1 As ArcBlock, ByVal ArcObj2 As ArcBlock) As Boolean
        Dim Orign1 As PointDouble = ComponentMath.GetOriginPtByMbr(ArcObj1.DblMbr)
        Dim R1 As Double = ComponentMath.GetRadiusByMbr(ArcObj1.DblMbr)
        Dim EndAng1 As Double = 360 - ArcObj1.EndAng
        Dim StartAng1 As Double = 360 - ArcObj1.StartAng
        Dim Orign2 As PointDouble = ComponentMath.GetOriginPtByMbr(ArcObj2.DblMbr)
        Dim R2 As Double = ComponentMath.GetRadiusByMbr(ArcObj2.DblMbr)
        Return IsArcParallel(Orign1, R1, EndAng1, StartAng1, Orign2, R2)
    End Function
    ''' <summary>
    ''' True when the first arc's start, end and middle (average-angle) points, placed with
    ''' GetExtendPt, all lie on the circle (Orign2, R2) within IsONCirle's base tolerance of 2.
    ''' </summary>
    Public Shared Function IsArcParallel(ByVal Orign1 As PointDouble, ByVal R1 As Double, ByVal sAng1 As Double, ByVal eAng1 As Double, ByVal Orign2 As PointDouble, ByVal R2 As Double) As Boolean
        Dim pt1 As PointDouble = GetExtendPt(Orign1, sAng1, R1)
        Dim pt2 As PointDouble = GetExtendPt(Orign1, eAng1, R1)
        Dim pt3 As PointDouble = GetExtendPt(Orign1, (sAng1 + eAng1) / 2, R1)

        If IsONCirle(pt1, Orign2, R2, 0) AndAlso IsONCirle(pt3, Orign2, R2, 0) AndAlso IsONCirle(pt2, Orign2, R2, 0) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' The same three-point test, with the IsONCirle tolerance widened by wcValue units.
    ''' </summary>
    Public Shared Function IsArcParallel(ByVal Orign1 As PointDouble, ByVal R1 As Double, ByVal sAng1 As Double, ByVal eAng1 As Double, ByVal Orign2 As PointDouble, ByVal R2 As Double, ByVal wcValue As Integer) As Boolean
        Dim pt1 As PointDouble = GetExtendPt(Orign1, sAng1, R1)
        Dim pt2 As PointDouble = GetExtendPt(Orign1, eAng1, R1)
        Dim pt3 As PointDouble = GetExtendPt(Orign1, (sAng1 + eAng1) / 2, R1)

        If IsONCirle(pt1, Orign2, R2, wcValue) AndAlso IsONCirle(pt3, Orign2, R2, wcValue) AndAlso IsONCirle(pt2, Orign2, R2, wcValue) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns 0 unless the segments are parallel and share an endpoint, with both running away
    ''' from it in the same direction within 0.1 degree so that they overlap from the common end. It
    ''' then returns 1 if line1 is longer and 2 otherwise, so equal lengths give 2.
    ''' </summary>
    Public Shared Function Parallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Integer
        If Not IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) Then Return 0
        ' Each branch measures both directions outward from the shared point, so segments joined
        ' end to end in opposite directions give 0. Example: (0,0)-(10,0) and (0,0)-(4,0) share
        ' (0,0) at the same angle, and 10 > 4, so the result is 1.
        If IsSamePoint(line1pt1, line2pt1) Then
            If Math.Abs(GetLineAngle(line1pt2, line1pt1) - GetLineAngle(line2pt2, line2pt1)) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) > CalcDistance(line2pt1, line2pt2) Then
                    Return 1
                Else : Return 2
                End If
            Else
                Return 0
            End If
        ElseIf IsSamePoint(line1pt1, line2pt2) Then
            If Math.Abs(GetLineAngle(line1pt2, line1pt1) - GetLineAngle(line2pt1, line2pt2)) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) > CalcDistance(line2pt1, line2pt2) Then
                    Return 1
                Else : Return 2
                End If
            Else
                Return 0
            End If
        ElseIf IsSamePoint(line1pt2, line2pt1) Then
            If Math.Abs(GetLineAngle(line1pt1, line1pt2) - GetLineAngle(line2pt2, line2pt1)) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) > CalcDistance(line2pt1, line2pt2) Then
                    Return 1
                Else : Return 2
                End If
            Else
                Return 0
            End If
        ElseIf IsSamePoint(line1pt2, line2pt2) Then
            If Math.Abs(GetLineAngle(line1pt1, line1pt2) - GetLineAngle(line2pt1, line2pt2)) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) > CalcDistance(line2pt1, line2pt2) Then
                    Return 1
                Else : Return 2
                End If
            Else
                Return 0
            End If

        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Sorts ps in place by ascending X, treating X values within 0.1 as equal and then ordering by
    ''' ascending Y; this exchange sort is O(n²). ps must not be Nothing; arrays of 0 or 1 points
    ''' are left as they are.
    ''' </summary>
    Public Shared Sub MinPointToX(ByRef ps() As PointDouble)
        Dim tempPt As PointDouble
        For i As Integer = 0 To ps.Length - 2
            For j As Integer = i + 1 To ps.Length - 1

                If Math.Abs(ps(i).X - ps(j).X) < 0.1 Then
                    If ps(i).Y > ps(j).Y Then
                        tempPt = ps(i)
                        ps(i) = ps(j)
                        ps(j) = tempPt
                    End If
                ElseIf ps(i).X > ps(j).X Then
                    tempPt = ps(i)
                    ps(i) = ps(j)
                    ps(j) = tempPt
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Orders points that lie along a graphics object. A PolyLineBlock's whole array is sorted by Y
    ''' when its first two points are nearly vertical, else by X. For an ArcBlock, only points on or
    ''' within the arc's span are reordered, by their sweep from the arc's mirrored end point, and
    ''' they go back into the slots they already held. Other object types are left untouched.
    ''' </summary>
    Public Shared Sub OrderLineArc(ByRef Ps() As PointDouble, ByVal Obj As GraphicsBlock)
        If Ps Is Nothing Then Return
        If Ps.Length < 2 Then Return
        If Obj Is Nothing Then Return
        If TypeOf Obj Is PolyLineBlock Then
            If Math.Abs(Ps(0).X - Ps(1).X) < 1 Then
                MinPointToY(Ps)
            Else
                MinPointToX(Ps)
            End If

        ElseIf TypeOf Obj Is ArcBlock Then

            Dim ang, ents() As Double

            Dim P1, P2, PC As PointDouble
            PC = Nothing
            Dim r As Double

            ' The stored angles are mirrored with 360 minus the value, as elsewhere in this class;
            ' the mirrored end angle gives P1, the point every sweep is measured from.
            Dim EndAng As Double = 360 - CType(Obj, ArcBlock).EndAng
            Dim StartAng As Double = 360 - CType(Obj, ArcBlock).StartAng

            PC = GetOriginPtByMbr(Obj.DblMbr)
            r = GetRadiusByMbr(Obj.DblMbr)
            P1 = GetExtendPt(PC, EndAng, r)
            P2 = GetExtendPt(PC, StartAng, r)
            ' ang is the sweep from P1 to P2 around the center; any point whose sweep from P1 is
            ' smaller lies inside the arc.
            ang = GetTowLinesAngle(P1, P2, PC)
            Dim ent As Double
            ents = Nothing
            Dim kps() As PointDouble = Nothing
            Dim kidx() As Integer = Nothing
            For i As Integer = 0 To Ps.Length - 1
                ent = GetTowLinesAngle(P1, Ps(i), PC)
                ' Points matching either arc end are kept whatever sweep rounding gives them,
                ' since the strict ang > ent test below could drop them.
                If IsSamePoint(Ps(i), P1) Or IsSamePoint(Ps(i), P2) Then
                    ' ents, kps and kidx grow together one slot at a time, so index k in each
                    ' array refers to the same kept point.
                    If ents Is Nothing Then
                        ReDim ents(0)
                    Else
                        ReDim Preserve ents(ents.Length)
                    End If
                    ents(ents.Length - 1) = ent
                    ReDim Preserve kps(ents.Length - 1)
                    kps(ents.Length - 1) = Ps(i)
                    ReDim Preserve kidx(ents.Length - 1)
                    kidx(ents.Length - 1) = i
                    Continue For
                End If

                If ang > ent Then
                    If ents Is Nothing Then
                        ReDim ents(0)
                    Else
                        ReDim Preserve ents(ents.Length)
                    End If
                    ents(ents.Length - 1) = ent
                    ReDim Preserve kps(ents.Length - 1)
                    kps(ents.Length - 1) = Ps(i)
                    ReDim Preserve kidx(ents.Length - 1)
                    kidx(ents.Length - 1) = i
                End If
            Next
            If ents Is Nothing Then Return
            Dim tent As Double
            Dim tpt As PointDouble
            ' Exchange sort on ents that swaps kps alongside. kidx is not swapped because it lists
            ' the kept slots in ascending order, which is where the sorted points must go.
            For i As Integer = 0 To ents.Length - 2
                For j As Integer = i To ents.Length - 1
                    If ents(i) > ents(j) Then
                        tent = 0
                        tent = ents(i)
                        ents(i) = ents(j)
                        ents(j) = tent

                        tpt = Nothing
                        tpt = kps(i)
                        kps(i) = kps(j)
                        kps(j) = tpt

                    End If

                Next
            Next
            ' Example: Ps = {A (sweep 50), X (outside), B (sweep 10)} keeps slots 0 and 2 and
            ' sorts them to {B, A}, so Ps becomes {B, X, A}.
            For k As Integer = 0 To kidx.Length - 1
                Ps(kidx(k)) = kps(k)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Counterpart of MinPointToX: sorts by ascending Y, with Y values within 0.1 tied and then
    ''' ordered by ascending X.
    ''' </summary>
    Public Shared Sub MinPointToY(ByRef ps() As PointDouble)
        Dim tempPt As PointDouble
        For i As Integer = 0 To ps.Length - 2
            For j As Integer = i + 1 To ps.Length - 1

                If Math.Abs(ps(i).Y - ps(j).Y) < 0.1 Then
                    If ps(i).X > ps(j).X Then
                        tempPt = ps(i)
                        ps(i) = ps(j)
                        ps(j) = tempPt

                    End If
                ElseIf ps(i).Y > ps(j).Y Then
                    tempPt = ps(i)
                    ps(i) = ps(j)
                    ps(j) = tempPt

                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Moves both points by distance along the GetLineAngle direction of (pt2, pt1) turned by 90
    ''' degrees, shifting the segment sideways; the sign of distance picks the side. The angle is
    ''' treated as degrees and converted to radians here.
    ''' </summary>
    Public Shared Sub MoveByCross(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByVal distance As Double)
        Dim ang As Double = 0
        ' A degenerate segment has no direction, so it is moved straight up in Y instead.
        If IsSamePoint(pt1, pt2) Then
            pt1.Y = pt1.Y + distance
            pt2.Y = pt2.Y + distance
            Return
        End If
        ang = GetLineAngle(pt2, pt1)
        ang = ang + 90
        ang = ang * Math.PI / 180
        pt1.X = pt1.X + distance * Math.Cos(ang)
        pt1.Y = pt1.Y + distance * Math.Sin(ang)
        pt2.X = pt2.X + distance * Math.Cos(ang)
        pt2.Y = pt2.Y + distance * Math.Sin(ang)
    End Sub
    ''' <summary>
    ''' Moves the point along the bisector angle (StartAngle + EndAngle) / 2, in the direction
    ''' opposite to that angle, because the length passed to GetExtendPt is negated.
    ''' </summary>
    Public Shared Sub MoveByCross(ByRef OriginPt As PointDouble, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal distance As Integer)
        Dim ang As Double = (StartAngle + EndAngle) / 2
        OriginPt = GetExtendPt(OriginPt, ang, -distance)

    End Sub
    ''' <summary>
    ''' Moves both points the same distance along EnsurEddyAngle(pt1, pt2, outpt) plus 90 degrees,
    ''' so the pair stays parallel to itself.
    ''' </summary>
    Public Shared Sub MoveByCross(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByVal distance As Integer, ByVal outpt As PointDouble)
        Dim ang As Double = ComponentMath.EnsurEddyAngle(pt1, pt2, outpt) + 90
        pt1 = GetExtendPt(pt1, ang, distance)
        pt2 = GetExtendPt(pt2, ang, distance)
    End Sub
    ''' <summary>
    ''' When the X values are equal pt2 is returned, and GetRightPoint below also returns pt2 on a
    ''' tie.
    ''' </summary>
    Public Shared Function GetLeftPoint(ByVal pt1 As Point, ByVal pt2 As Point) As Point
        If pt1.X < pt2.X Then
            Return pt1
        Else : Return pt2
        End If

    End Function
    Public Shared Function GetRightPoint(ByVal pt1 As Point, ByVal pt2 As Point) As Point
        If pt1.X > pt2.X Then
            Return pt1
        Else : Return pt2
        End If

    End Function
    ''' <summary>
    ''' Joins fids1 and fids2 and hands the combined list to PickdIstinct, which fills fids. ReDim
    ''' Preserve allocates a new array each time, so appending to tfids leaves the caller's fids1
    ''' unchanged. When fids1 is Nothing or empty, fids2 is passed on as it is, even if it is
    ''' Nothing.
    ''' </summary>
    Public Shared Sub Getfids(ByVal fids1() As Integer, ByVal fids2() As Integer, ByRef fids() As Integer)
        Dim tfids() As Integer = Nothing
        If Not (fids1 Is Nothing) AndAlso fids1.Length > 0 Then
            tfids = fids1
            If fids2 IsNot Nothing AndAlso fids2.Length > 0 Then
                For i As Integer = 0 To fids2.Length - 1
                    ReDim Preserve tfids(tfids.Length)
                    tfids(tfids.Length - 1) = fids2(i)
                Next
            End If
            PickdIstinct(tfids, fids)
        Else
            PickdIstinct(fids2, fids)
        End If
    End Sub
    ''' <summary>
    ''' Returns GetLineAngle(EndPt, CrossPt) minus GetLineAngle(StartPt, CrossPt), wrapped into [0,
    ''' 360). Example: 350 and 10 give -340, returned as 20. Swapping StartPt and EndPt gives 360
    ''' minus the result, unless the result is 0.
    ''' </summary>
    Public Shared Function GetTowLinesAngle(ByVal StartPt As PointDouble, ByVal EndPt As PointDouble, ByVal CrossPt As PointDouble) As Double
        Dim ang1 As Double = GetLineAngle(StartPt, CrossPt)
        Dim ang2 As Double = GetLineAngle(EndPt, CrossPt)
        Dim ang As Double = ang2 - ang1
        If ang < 0 Then
            Return ang + 360
        Else
            Return ang
        End If
    End Function
    ''' <summary>
    ''' Gets the tangent direction at cpt from LayerObjectClass.GetTangentSlope, which is also
    ''' passed the arc's mid angle. fpt lies 1000 units along that tangent, so the result is the
    ''' sweep around cpt from the tangent to the ray toward pt.
    ''' </summary>
    Public Shared Function GetArcLineAngle(ByVal Orign As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal pt As PointDouble, ByVal cpt As PointDouble) As Double

        Dim slope As Double = LayerObjectClass.GetTangentSlope(cpt, Orign, Radius, StartAngle, EndAngle, (StartAngle + EndAngle) / 2)
        Dim fpt As PointDouble = GetExtendPt(cpt, slope, 1000)
        Dim ent2 As Double = ComponentMath.GetTowLinesAngle(fpt, pt, cpt)
        Return ent2
    End Function
    ''' <summary>
    ''' The same construction in reverse order, sweeping from the ray toward pt to the tangent. For
    ''' a nonzero angle it equals 360 minus GetArcLineAngle on the same inputs.
    ''' </summary>
    Public Shared Function GetLineArcAngle(ByVal pt As PointDouble, ByVal Orign As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal cpt As PointDouble) As Double

        Dim slope As Double = LayerObjectClass.GetTangentSlope(cpt, Orign, Radius, StartAngle, EndAngle, (StartAngle + EndAngle) / 2)
        Dim fpt As PointDouble = GetExtendPt(cpt, slope, 1000)
        Dim ent2 As Double = ComponentMath.GetTowLinesAngle(pt, fpt, cpt)
        Return ent2
    End Function
    ''' <summary>
    ''' Folds the sweep into [0, 180] to give the inner corner angle; for example, 270 becomes 90.
    ''' </summary>
    Public Shared Function GetConnerAngle(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Cpt As PointDouble) As Double
        Dim ang As Double = GetTowLinesAngle(pt1, pt2, Cpt)
        If ang > 180 Then
            ang = 360 - ang
        End If
        Return ang
    End Function
    ''' <summary>
    ''' Maps pt to an angle value relative to the arc. Within the span plus 0.5 degree, it is sAng
    ''' plus the sweep from the start point. Outside, it runs past whichever end is nearer, giving a
    ''' value below sAng or above eAng. The span is taken as eAng - sAng, so eAng is expected to be
    ''' the larger angle.
    ''' </summary>
    Public Shared Function GetArcAngleByPt(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal pt As PointDouble) As Double
        Dim pts As PointDouble = ori
        Dim rs As Double = r
        Dim sAngs As Double = sAng
        Dim eAngs As Double = eAng
        Dim pt1 As PointDouble = GetExtendPt(pts, sAngs, rs)
        Dim pt2 As PointDouble = GetExtendPt(pts, eAngs, rs)
        Dim ang As Double = GetTowLinesAngle(pt1, pt, pts)
        Dim arcang As Double = eAngs - sAngs
        If ang <= arcang + 0.5 Then
            Return sAng + ang
        End If
        ' ang1 is the sweep from pt back to the start point and ang2 the sweep from the end point
        ' on to pt; the smaller of the two marks the nearer end.
        Dim ang1 As Double = GetTowLinesAngle(pt, pt1, ori)
        Dim ang2 As Double = GetTowLinesAngle(pt2, pt, ori)
        If ang1 < ang2 Then
            Return sAng - ang1
        Else
            Return eAng + ang2

        End If

    End Function
    ''' <summary>
    ''' Endpoint matches per IsSamePoint count as on the line outright; otherwise a GetPtToLine
    ''' result under 2 for these three points is accepted.
    ''' </summary>
    Public Shared Function IsOnLine(ByVal target As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Boolean
        If IsSamePoint(target, pt1) Or IsSamePoint(target, pt2) Then
            Return True
        End If
        Dim d As Double = GetPtToLine(pt1, pt2, target)
        If d < 2 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' True when both ends and the midpoint of the segment lie within 2 units of the arc's circle,
    ''' which holds only when the chord's midpoint sags less than 2 units inside it. The arc's
    ''' angular span is not tested.
    ''' </summary>
    Public Shared Function IsLineOnArc(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal arcObj As ArcBlock) As Boolean
        Dim Orign1 As PointDouble = ComponentMath.GetOriginPtByMbr(arcObj.DblMbr)
        Dim R1 As Double = ComponentMath.GetRadiusByMbr(arcObj.DblMbr)
        Dim EndAng1 As Double = 360 - arcObj.EndAng
        Dim StartAng1 As Double = 360 - arcObj.StartAng
        Dim pt3 As New PointDouble
        pt3.X = (pt1.X + pt2.X) / 2
        pt3.Y = (pt1.Y + pt2.Y) / 2
        If IsONCirle(pt1, Orign1, R1, 0) AndAlso IsONCirle(pt2, Orign1, R1, 0) AndAlso IsONCirle(pt3, Orign1, R1, 0) Then Return True

        Return False
    End Function
    ''' <summary>
    ''' First asks IsBreakArc, with the mirrored angles and the end passed as the start, whether
    ''' target falls in the arc's range. It then requires target's distance from the center to be
    ''' within 1 of the radius.
    ''' </summary>
    Public Shared Function IsOnArc(ByVal target As PointDouble, ByVal arcObj As ArcBlock) As Boolean
        Dim pt1, pt2 As PointDouble
        arcObj.GetBegEndPoint(pt1, pt2)
        Dim Orign1 As PointDouble = ComponentMath.GetOriginPtByMbr(arcObj.DblMbr)
        Dim R1 As Double = ComponentMath.GetRadiusByMbr(arcObj.DblMbr)
        Dim EndAng1 As Double = 360 - arcObj.EndAng
        Dim StartAng1 As Double = 360 - arcObj.StartAng
        If ComponentMath.IsBreakArc(Orign1, R1, EndAng1, StartAng1, target) Then
            Dim d As Double = CalcDistance(target, Orign1)
            If Math.Abs(d - R1) < 1 Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Distance-to-circle test with a tolerance of 2 + WCValue. Example: with r = 50 and WCValue =
    ''' 0, a point 51.5 from the center passes and one 52 away does not.
    ''' </summary>
    Public Shared Function IsONCirle(ByVal target As PointDouble, ByVal Orign As PointDouble, ByVal r As Double, ByVal WCValue As Integer) As Boolean
        Dim d As Double = CalcDistance(target, Orign)
        If Math.Abs(d - r) < 2 + WCValue Then

            Return True

        End If
        Return False
    End Function
    ''' <summary>
    ''' After the ring test, compares GetArcLen values measured from sAng; ang2 is lifted by 360
    ''' when below sAng so the sweep always runs forward. It accepts points within 2 of the start,
    ''' up to 2 past the span's end, or within 1 before the start across the full-circle wrap.
    ''' </summary>
    Public Shared Function IsOnArc(ByVal target As PointDouble, ByVal Orign As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal WCValue As Integer) As Boolean

        Dim d As Double = CalcDistance(target, Orign)
        If Math.Abs(d - r) < 2 + WCValue Then
            Dim ang1 As Double = GetArcLen(Orign, r, sAng, eAng)

            Dim ang2 As Double = GetLineAngle(target, Orign)
            If ang2 < sAng Then ang2 = ang2 + 360
            Dim ang3 As Double = GetArcLen(Orign, r, sAng, ang2)
            If ang3 < 2 Then Return True
            If ang3 < ang1 + 2 Then Return True
            Dim ang4 As Double = GetArcLen(Orign, r, 0, 360)
            If ang4 - ang3 <= 1 Then Return True

        End If

        Return False

    End Function
    ''' <summary>
    ''' Interior-only counterpart of IsOnArc: on the ring, the GetArcLen value from sAng must be at
    ''' least 2 and less than the span minus 2, so points near either end give False.
    ''' </summary>
    Public Shared Function IsINArc(ByVal target As PointDouble, ByVal Orign As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal WCValue As Integer) As Boolean
        Dim d As Double = CalcDistance(target, Orign)
        If Math.Abs(d - r) < 2 + WCValue Then
            Dim ant1 As Double
            Dim ang1 As Double = GetArcLen(Orign, r, sAng, eAng)
            Dim ang2 As Double = GetLineAngle(target, Orign)
            If ang2 < sAng Then ang2 = ang2 + 360
            ant1 = GetArcLen(Orign, r, sAng, ang2)
            If ant1 < 2 Then Return False
            If ant1 < ang1 - 2 Then Return True
            Return False
        End If
        Return False
    End Function

End Class
