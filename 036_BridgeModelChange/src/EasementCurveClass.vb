' Computes plane X/Y coordinates for any chainage on a road alignment between two tangents, either
' as a plain circular curve or as a circular curve with entry and exit spirals. A setup call,
' YQX_D or YQX_H1, takes the three tangent points and the chainage of the intersection point. It
' derives the curve's key chainages and the points where the curve leaves the tangents, and stores
' them in the instance's public fields. GetYCurveVector or GetCurveVector then reads those fields
' to place a chainage. Angle carries directions as radians plus degree parts, DK carries ordered
' chainage values, and DoubleExtensions converts between degrees and radians.
Imports CadLib

''' <summary>
''' Holds only the nested types Angle, DK and EasementCurveClass_2.
''' </summary>
Public Class EasementCurveClass


    ''' <summary>
    ''' Keeps one curve's geometry in public fields that the setup and coordinate methods share.
    ''' YQX_D pairs with GetYCurveVector, and YQX_H1 pairs with GetCurveVector. The coordinate
    ''' methods compare against DK fields that only a setup call fills, so calling them first
    ''' dereferences Nothing inside the DK operators.
    ''' </summary>
    Public Class EasementCurveClass_2

        Public ZH As DK

        Public HY As DK

        Public QZ As DK

        Public YH As DK

        Public HZ As DK

        Public JD As DK

        ''' <summary>
        ''' p_ZD1, p_JD and p_ZD2 are copies of YZD(0), YZD(1) and YZD(2). The tangent branches take
        ''' qd as the chainage of p_ZD1.
        ''' </summary>
        Public p_ZD1 As PointDouble

        Public p_JD As PointDouble

        Public p_ZD2 As PointDouble

        Public p_ZH As PointDouble = New PointDouble

        Public p_HZ As PointDouble = New PointDouble

        Public R As Double

        Public Ls1 As Double

        Public Ls2 As Double

        Public a1 As Angle

        Public a2 As Angle

        ''' <summary>
        ''' Turn-side multiplier for the sideways offset: 1 bends toward the left normal of the
        ''' tangents, which is a counterclockwise turn, and -1 bends toward the right. The setup
        ''' methods set it to -1 when the wrapped deflection is negative.
        ''' </summary>
        Public [mod] As Integer = 1

        Public m1 As Double

        Public m2 As Double

        Public P1 As Double

        Public P2 As Double

        ''' <summary>
        ''' _R and _R1 are set to (-a1).R2 and (-a2).R2. With R2's layout, these turn a column
        ''' vector by +a1 and +a2, the same rotation the coordinate methods write out term by term.
        ''' </summary>
        Public _R As NSMatrix.Matrix

        Public _R1 As NSMatrix.Matrix

        Public p_ZY As PointDouble = New PointDouble

        Public p_YZ As PointDouble = New PointDouble

        Public ZY As DK

        Public YZ As DK

        Public qd As DK

        Public zd As DK

        ''' <summary>
        ''' "y" by default; YQX_H1 sets "yh".
        ''' </summary>
        Public linType As String = "y"


        ''' <summary>
        ''' Sets up a circular curve of radius R that is tangent to the lines YZD(0)-YZD(1) and
        ''' YZD(1)-YZD(2), with JD as the chainage of YZD(1). YZD needs at least three points.
        ''' </summary>
        Public Sub YQX_D(R As Double, JD As DK, YZD() As PointDouble, qd As DK, zd As DK)
            ' Directions run counterclockwise from +X, in radians (see Azimuth). The single-Double
            ' Angle constructor treats its argument as radians.
            a1 = New Angle(Azimuth(YZD(0), YZD(1)))
            a2 = New Angle(Azimuth(YZD(1), YZD(2)))
            Me.qd = qd
            Me.R = R
            Me.JD = JD
            ' Because the radian constructor stores all the degrees in m_d, a1.D and a2.D are full
            ' decimal degrees, so this is the deflection in degrees. Example: a1 = 30° and a2 =
            ' 350° give 320°, which is wrapped below to -40°, so mod = -1 and a = 40°.
            Dim a As Angle = New Angle(ToRad(SteeringAngle(a2.D, a1.D)))
            If a.m_ad > 180.0 Then a = New Angle(ToRad(a.m_ad - 360.0))
            If a.m_ad < -180.0 Then a = New Angle(ToRad(a.m_ad + 360.0))
            If a.m_ad < 0.0 Then Me.mod = -1
            ' From here a is the unsigned deflection; the turn side survives only in mod.
            a = New Angle(Math.Abs(a.m_rad))

            Dim aa As Angle = New Angle(ToRad(a.Ad / 2))
            ' Worked case R = 500, a = 40°: T = 500·tan20° ≈ 181.99 and L = 500·0.69813 ≈ 349.07.
            ' With JD at 1000, the arc runs from ZY ≈ 818.01 through QZ ≈ 992.54 to YZ ≈ 1167.08.
            Dim T As Double = R * aa.tan
            Dim L As Double = R * a.Rad
            Dim E As Double = R * (aa.sec() - 1)
            Dim J As Double = 2 * T - L
            '求曲线起终点
            ZY = JD - T
            ' QZ is the arc midpoint by chainage. GetYCurveVector uses it to decide whether to
            ' measure forward from ZY or backward from YZ.
            QZ = ZY + L / 2
            YZ = ZY + L

            Me.p_ZD1 = YZD(0)
            Me.p_JD = YZD(1)
            Me.p_ZD2 = YZD(2)
            ' The arc ends lie T back from the intersection along the incoming direction a1 and T
            ' ahead along the outgoing direction a2.
            Me.p_ZY.X = Me.p_JD.X - (T * a1.cos)
            Me.p_ZY.Y = Me.p_JD.Y - (T * a1.sin)
            Me.p_YZ.X = Me.p_JD.X + (T * a2.cos)
            Me.p_YZ.Y = Me.p_JD.Y + (T * a2.sin)
            Me._R = (-a1).R2
            Me._R1 = (-a2).R2
            Me.zd = zd
        End Sub

        ''' <summary>
        ''' Places chainage dq using the fields from YQX_D. Before ZY it walks the first tangent, on
        ''' the arc it offsets from ZY or YZ depending on which half dq is in, and from YZ onward it
        ''' walks the second tangent. The tangent cases take absolute chainage differences, so their
        ''' sign is dropped.
        ''' </summary>
        Public Function GetYCurveVector(dq As DK) As Vector2
            Dim result As Vector2 = New Vector2
            Dim p_2 As NSMatrix.Matrix = New NSMatrix.Matrix(2, 1)
            If dq < Me.QZ Then
                If dq > Me.ZY Then
                    ' Arc length l from ZY becomes the local pair x = R·sin(l/R) along a1 and y =
                    ' R·(1 − cos(l/R)) sideways. For example, R = 500 and l = 100 give x ≈ 99.33
                    ' and y ≈ 9.97.
                    Dim a As Double = dq.A - Me.ZY.A
                    Dim a2 As Angle = New Angle(a / Me.R)
                    p_2(0, 0) = Me.R * a2.sin
                    p_2(1, 0) = Me.R * (1.0 - (a2.cos))
                    ' Turns (x, y) by a1: x goes along (cos a1, sin a1), and y goes along the left
                    ' normal (−sin a1, cos a1), or along its opposite when mod = -1.
                    result.X = Me.p_ZY.X + (p_2(0, 0) * Me.a1.cos) - (Me.mod * p_2(1, 0) * Me.a1.sin)
                    result.Y = Me.p_ZY.Y + (p_2(0, 0) * Me.a1.sin) + (Me.mod * p_2(1, 0) * Me.a1.cos)
                Else
                    ' dq at or before ZY lies on the straight line out of p_ZD1.
                    Dim dd As Double = Math.Abs((Me.qd - dq).A)
                    result.X = Me.p_ZD1.X + (dd * Me.a1.cos)
                    result.Y = Me.p_ZD1.Y + (dd * Me.a1.sin)
                End If
            Else
                If dq < Me.YZ Then
                    ' The second half is measured backward from YZ on the same circle, so both
                    ' halves meet at QZ.
                    Dim a As Double = Me.YZ.A - dq.A
                    Dim a2 As Angle = New Angle(a / Me.R)
                    p_2(0, 0) = Me.R * a2.sin
                    p_2(1, 0) = Me.R * (1.0 - (a2.cos))
                    ' x is subtracted because it points back along −a2 from YZ. Negating y, then
                    ' applying the mod-scaled normal with the opposite signs, keeps the offset on
                    ' the turn side.
                    p_2(1, 0) *= -1.0
                    result.X = Me.p_YZ.X - (p_2(0, 0) * Me.a2.cos) + (Me.mod * p_2(1, 0) * Me.a2.sin)
                    result.Y = Me.p_YZ.Y - (p_2(0, 0) * Me.a2.sin) - (Me.mod * p_2(1, 0) * Me.a2.cos)
                Else
                    ' dq at or after YZ lies on the straight line along a2 from p_YZ.
                    Dim dd As Double = Math.Abs((Me.YZ - dq).A)
                    result.X = Me.p_YZ.X + (dd * Me.a2.cos)
                    result.Y = Me.p_YZ.Y + (dd * Me.a2.sin)
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Sets up a circular curve with an entry spiral of length Ls1 and an exit spiral of length
        ''' Ls2, using the same tangent points and deflection handling as YQX_D. The deflection must
        ''' not be 0° or 180°, because D1 and D2 divide by its sine. The circular part R·(a −
        ''' Ls1/(2R) − Ls2/(2R)) is non-negative only when the two spirals fit within the
        ''' deflection.
        ''' </summary>
        Public Sub YQX_H1(R As Double, Ls1 As Double, Ls2 As Double, JD As DK, YZD() As PointDouble, qd As DK, zd As DK, Optional LSetover As Double = 0, Optional RSetover As Double = 0)
            Me.linType = "yh"
            Me.R = R
            Me.Ls1 = Ls1
            Me.Ls2 = Ls2
            Me.JD = JD
            Me.qd = qd
            Me.a1 = New Angle(Azimuth(YZD(0), YZD(1)))
            Me.a2 = New Angle(Azimuth(YZD(1), YZD(2)))
            Dim a As Angle = New Angle(ToRad(SteeringAngle(a2.D, a1.D)))
            If a.m_ad > 180.0 Then a = New Angle(ToRad(a.m_ad - 360.0))
            If a.m_ad < -180.0 Then a = New Angle(ToRad(a.m_ad + 360.0))
            If a.m_ad < 0.0 Then Me.mod = -1
            a = New Angle(Math.Abs(a.m_rad))

            ' m1/m2 and P1/P2 are series in Ls/R for each spiral's shift along the tangent and for
            ' the inward shift of the circle. Example R = 500, Ls = 100: m ≈ 50 − 0.0167 ≈ 49.983
            ' and p ≈ 0.8333 − 0.0003 ≈ 0.833.
            Dim m11 As Double = Ls1 / 2 - Math.Pow(Ls1, 3) / (240 * R * R) + Math.Pow(Ls1, 5) / (34560 * Math.Pow(R, 4))
            Me.m1 = m11

            Dim m22 As Double = Ls2 / 2 - Math.Pow(Ls2, 3) / (240 * R * R) + Math.Pow(Ls2, 5) / (34560 * Math.Pow(R, 4))
            Me.m2 = m22
            Dim p11 As Double = Ls1 * Ls1 / (24 * R) - Math.Pow(Ls1, 4) / (2688 * P(R, 3)) + Math.Pow(Ls1, 6) / (506880 * P(R, 5))
            P1 = p11
            Dim p22 As Double = Ls2 * Ls2 / (24 * R) - Math.Pow(Ls2, 4) / (2688 * P(R, 3)) + Math.Pow(Ls2, 6) / (506880 * P(R, 5))
            P2 = p22

            ' Spiral end angles in radians; R = 500 and Ls = 100 give 0.1 each.
            Dim beta1 As Double = Ls1 / (2 * R)
            Dim beta2 As Double = Ls2 / (2 * R)
            ' Distances from the intersection back to each spiral start; they differ when Ls1 ≠
            ' Ls2. With the example values and a = 40°, (500.833 − 500.833·cos40°)/sin40° ≈
            ' 182.29, so D1 = D2 ≈ 232.27.
            Dim D1 As Double = (R + p22 - (R + p11) * a.cos()) / a.sin() + m11
            Dim D2 As Double = (R + p11 - (R + p22) * a.cos()) / a.sin() + m22
            ' Total curve length. The example gives 500·(0.6981 − 0.2) + 200 ≈ 449.07, of which LS
            ' ≈ 249.07 is the circular part.
            Dim L As Double = R * (a.Rad() - beta1 - beta2) + Ls1 + Ls2
            Dim LS As Double = L - Ls1 - Ls2
            Dim E As Double = (R + (p11 + p22)) * a.sec() - R
            Dim J As Double = D1 + D2 - L

            ' Key chainages in route order. With JD = 1000, the example gives ZH ≈ 767.73, HY ≈
            ' 867.73, QZ ≈ 992.26, YH ≈ 1116.80 and HZ ≈ 1216.80.
            ZH = JD - D1
            HY = ZH + Ls1
            QZ = ZH + L * 0.5
            YH = HY + LS
            HZ = YH + Ls2

            Me.p_ZD1 = YZD(0)
            Me.p_JD = YZD(1)
            Me.p_ZD2 = YZD(2)

            ' The spiral starts lie D1 back along a1 and D2 ahead along a2 from the intersection
            ' point.
            Me.p_ZH.X = Me.p_JD.X - (D1 * Me.a1.cos)
            Me.p_ZH.Y = Me.p_JD.Y - (D1 * Me.a1.sin)
            Me.p_HZ.X = Me.p_JD.X + (D2 * Me.a2.cos)
            Me.p_HZ.Y = Me.p_JD.Y + (D2 * Me.a2.sin)
            Me._R = (-Me.a1).R2
            Me._R1 = (-Me.a2).R2

            Me.zd = zd

        End Sub

        ''' <summary>
        ''' Places chainage dq using the fields from YQX_H1. QZ splits the work: points before it
        ''' are built in a frame at p_ZH aligned with a1, and points from QZ onward are built in a
        ''' frame at p_HZ aligned with a2 and measured backward. Each spiral is therefore computed
        ''' from its own outer end.
        ''' </summary>
        Public Function GetCurveVector(dq As DK) As Vector2
            Dim result As Vector2 = New Vector2
            Dim p_2 As NSMatrix.Matrix = New NSMatrix.Matrix(2, 1)

            If dq < Me.QZ Then
                If dq <= Me.ZH Then
                    ' At or before ZH, the point lies on the straight line along a1 from p_ZD1.
                    Dim dd As Double = Math.Abs((Me.qd - dq).A)
                    result.X = Me.p_ZD1.X + (dd * Me.a1.cos)
                    result.Y = Me.p_ZD1.Y + (dd * Me.a1.sin)
                Else
                    If dq < Me.HY AndAlso dq > Me.ZH Then
                        ' Spiral part, as a series in l = dq − ZH. For R = 500, Ls1 = 100 and l =
                        ' 100: x ≈ 100 − 0.1 = 99.9 and y ≈ 3.333 − 0.002 ≈ 3.331.
                        Dim a As Double = dq.A - Me.ZH.A
                        p_2(0, 0) = a - (Math.Pow(a, 5) / (40 * R * R * Me.Ls1 * Me.Ls1)) + (Math.Pow(a, 9) / (3456 * P(R, 4) * Math.Pow(Me.Ls1, 4)))
                        p_2(1, 0) = (Math.Pow(a, 3) / (6 * R * Me.Ls1)) - (Math.Pow(a, 7) / (336 * P(R, 3) * P(Me.Ls1, 3))) + (Math.Pow(a, 11) / (42240 * P(R, 5) * Math.Pow(Me.Ls1, 5)))
                    Else
                        Dim a As Double = dq.A - Me.ZH.A
                        ' Circular part: the circle is centred m1 along and R + P1 across from ZH,
                        ' so the angle from its foot point is (l − Ls1/2)/R. At l = Ls1 this
                        ' equals the spiral end angle Ls1/(2R).
                        Dim a2 As Angle = New Angle((a - (0.5 * Me.Ls1)) / R)
                        p_2(0, 0) = Me.m1 + (Me.R * a2.sin)
                        p_2(1, 0) = Me.P1 + (Me.R * (1.0 - (a2.cos)))
                    End If
                    ' Same turn and mod mirroring as GetYCurveVector, starting from p_ZH.
                    result.X = Me.p_ZH.X + (p_2(0, 0) * Me.a1.cos) - (Me.mod * p_2(1, 0) * Me.a1.sin)
                    result.Y = Me.p_ZH.Y + (p_2(0, 0) * Me.a1.sin) + (Me.mod * p_2(1, 0) * Me.a1.cos)
                End If
            Else
                If dq > Me.HZ Then
                    ' After HZ, the point lies on the straight line along a2 from p_HZ.
                    Dim dd As Double = Math.Abs((dq - Me.HZ).A)
                    result.X = Me.p_HZ.X + (dd * Me.a2.cos)
                    result.Y = Me.p_HZ.Y + (dd * Me.a2.sin)
                Else
                    If dq > Me.YH AndAlso dq < Me.HZ Then
                        ' The exit side mirrors the entry: l is measured back from HZ, and Ls2, m2
                        ' and P2 replace the entry values.
                        Dim a As Double = Me.HZ.A - dq.A
                        p_2(0, 0) = a - (Math.Pow(a, 5) / (40 * R * R * Me.Ls2 * Me.Ls2)) + (Math.Pow(a, 9) / (3456 * P(R, 4) * Math.Pow(Me.Ls2, 4)))
                        p_2(1, 0) = (Math.Pow(a, 3) / (6 * R * Me.Ls2)) - (Math.Pow(a, 7) / (336 * P(R, 3) * P(Me.Ls2, 3))) + (Math.Pow(a, 11) / (42240 * P(R, 5) * Math.Pow(Me.Ls2, 5)))
                    Else
                        Dim a As Double = Me.HZ.A - dq.A
                        Dim a2 As Angle = New Angle((a - (0.5 * Me.Ls2)) / R)
                        p_2(0, 0) = Me.m2 + (Me.R * a2.sin)
                        p_2(1, 0) = Me.P2 + (Me.R * (1.0 - (a2.cos)))
                    End If
                    ' The sign flip on y, together with the subtracted x, puts the point on the
                    ' turn side while walking back along a2 from p_HZ.
                    p_2(1, 0) = -p_2(1, 0)
                    result.X = Me.p_HZ.X - (p_2(0, 0) * Me.a2.cos) + (Me.mod * p_2(1, 0) * Me.a2.sin)
                    result.Y = Me.p_HZ.Y - (p_2(0, 0) * Me.a2.sin) - (Me.mod * p_2(1, 0) * Me.a2.cos)
                End If
            End If
            Return result
        End Function

        Public Function CalcDistance(pt1 As PointDouble, pt2 As PointDouble) As Double
            Dim dx As Double = pt1.X - pt2.X
            Dim dy As Double = pt1.Y - pt2.Y
            Return Math.Sqrt((dx * dx) + (dy * dy))
        End Function

        ''' <summary>
        ''' Returns angle1 − angle2 without wrapping; the setup methods fold the result into ±180°
        ''' themselves.
        ''' </summary>
        Public Function SteeringAngle(angle1 As Double, angle2 As Double) As Double
            Return (angle1 - angle2)
        End Function

        ''' <summary>
        ''' Direction from (x1, y1) to (x2, y2), counterclockwise from +X. It is built in degrees
        ''' from the sign of dy and atan(dx/dy), with 1e-10 added to dy so that dy = 0 does not
        ''' divide by zero. Example (0,0)→(1,−1): 180 + 90 + 45 = 315°, returned as about 5.49778714
        ''' rad after rounding to 8 places.
        ''' </summary>
        Public Function Azimuth(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
            Dim r As Double = 180 - 90 * Math.Abs(y2 - y1 + Math.Pow(10, -10)) / (y2 - y1 + Math.Pow(10, -10)) - Math.Atan((x2 - x1) / (y2 - y1 + Math.Pow(10, -10))) * 180 / Math.PI
            Return Math.Round(r * Math.PI / 180, 8)
        End Function

        ''' <summary>
        ''' Direction from p1 to p2 in [0, 2π), counterclockwise from +X, chosen by quadrant. For
        ''' example, dx = −1 and dy = 1 give π − π/4 = 3π/4. dx = 0 is passed to arctan.
        ''' </summary>
        Public Function Azimuth(p1 As PointDouble, p2 As PointDouble) As Double
            Dim dx As Double = p2.X - p1.X
            Dim dy As Double = p2.Y - p1.Y
            If dx > 0 AndAlso dy >= 0 Then
                Return Math.Atan(Math.Abs(dy / dx))
            ElseIf dx < 0 AndAlso dy >= 0 Then
                Return Math.PI - Math.Atan(Math.Abs(dy / dx))
            ElseIf dx > 0 AndAlso dy < 0 Then
                Return 2 * Math.PI - Math.Atan(Math.Abs(dy / dx))
            ElseIf dx < 0 AndAlso dy < 0 Then
                Return Math.PI + Math.Atan(Math.Abs(dy / dx))
            Else
                Return arctan(dx, dy)
            End If
        End Function

        ''' <summary>
        ''' Shorthand for Math.Pow, used throughout the series terms.
        ''' </summary>
        Public Shared Function P(d As Double, n As Double) As Double
            Return Math.Pow(d, n)
        End Function

        ''' <summary>
        ''' Same quadrant mapping using Atan2 on absolute values. dx = 0 gives π/2 when dy &gt; 0
        ''' and 3π/2 otherwise, including when the two points coincide.
        ''' </summary>
        Public Shared Function arctan(dx As Double, dy As Double) As Double
            Dim ty As Double = 0
            If dx = 0 Then
                If dy > 0 Then
                    ty = Math.PI / 2
                Else
                    ty = 1.5 * Math.PI
                End If
            Else
                ty = Math.Atan2(Math.Abs(dy), Math.Abs(dx))
                If dx < 0 Then
                    If dy < 0 Then
                        ty = Math.PI + ty
                    Else
                        ty = Math.PI - ty
                    End If
                ElseIf dy < 0 Then
                    ty = 2 * Math.PI - ty
                End If
            End If
            Return ty
        End Function

    End Class


    ''' <summary>
    ''' Stores an angle both as degree, minute and second parts and as radians plus decimal degrees.
    ''' Every trig property, operator and matrix reads m_rad; the parts matter only for D, F, M and
    ''' ToString.
    ''' </summary>
    Public Class Angle
        ''' <summary>
        ''' m_d, m_f and m_m are the parts given to the part-based constructors. The radian
        ''' constructor puts all the degrees, fraction included, in m_d and leaves m_f and m_m at
        ''' zero.
        ''' </summary>
        Public m_d As Double

        Public m_f As Integer

        Public m_m As Double

        Public m_ad As Double

        Public m_rad As Double

        Public Property D As Double
            Get
                Return m_d
            End Get
            Set(value As Double)
                m_d = value
            End Set
        End Property

        Public Property F As Integer
            Get
                Return m_f
            End Get
            Set(value As Integer)
                m_f = value
            End Set
        End Property

        Public Property M As Double
            Get
                Return m_m
            End Get
            Set(value As Double)
                m_m = value
            End Set
        End Property

        ''' <summary>
        ''' Setting Rad does not refresh m_ad or the parts. The arithmetic methods therefore build a
        ''' new Angle from the resulting radians.
        ''' </summary>
        Public Property Rad As Double
            Get
                Return m_rad
            End Get
            Set(value As Double)
                m_rad = value
            End Set
        End Property

        Public Property Ad As Double
            Get
                Return m_ad
            End Get
            Set(value As Double)
                m_ad = value
            End Set
        End Property

        Public ReadOnly Property sin As Double
            Get
                Return Math.Sin(m_rad)
            End Get
        End Property

        Public ReadOnly Property cos As Double
            Get
                Return Math.Cos(m_rad)
            End Get
        End Property

        Public ReadOnly Property tan As Double
            Get
                Return Math.Tan(m_rad)
            End Get
        End Property

        Public ReadOnly Property csc As Double
            Get
                Return 1 / Math.Sin(m_rad)
            End Get
        End Property

        ''' <summary>
        ''' Grows without bound near 90°. YQX_D evaluates it at half the deflection and YQX_H1 at
        ''' the full deflection.
        ''' </summary>
        Public ReadOnly Property sec As Double
            Get
                Return 1 / Math.Cos(m_rad)
            End Get
        End Property

        Public ReadOnly Property cot As Double
            Get
                Return 1 / Math.Tan(m_rad)
            End Get
        End Property

        ''' <summary>
        ''' Part constructor: 36°45'30" becomes (36 + 0.75 + 0.00833)° ≈ 36.7583° before conversion
        ''' to radians.
        ''' </summary>
        Public Sub New(Optional d As Double = 0, Optional f As Integer = 0, Optional m As Double = 0)
            m_d = d
            m_f = f
            m_m = m

            m_rad = (d + f / 60 + m / 3600) * Math.PI / 180 ' 转为弧度
            m_ad = m_rad * 180 / Math.PI '转为十进度制
        End Sub

        ''' <summary>
        ''' A New Angle(x) call with a single Double binds here rather than to the part constructor,
        ''' because VB prefers the overload that needs no omitted optional arguments.
        ''' </summary>
        Public Sub New(rad As Double)
            m_rad = rad '弧度
            Dim temp As Double = rad / Math.PI * 180
            Me.m_d = temp '36.7568

            temp -= Me.m_d
            temp *= 60
            Me.m_f = CInt(temp)

            temp -= Me.m_f
            temp *= 60
            Me.m_m = temp
            m_ad = m_rad * 180 / Math.PI '十进度制
        End Sub

        ''' <summary>
        ''' Parses degrees and minutes as integers and seconds as a Double; sArry needs at least
        ''' three items.
        ''' </summary>
        Public Sub New(sArry As String())
            m_d = Integer.Parse(sArry(0))
            m_f = Integer.Parse(sArry(1))
            m_m = Double.Parse(sArry(2))

            m_rad = (m_d + m_f / 60 + m_m / 3600) * Math.PI / 180 ' 转为弧度
            m_ad = m_rad * 180 / Math.PI '转为十进度制
        End Sub

        Public Sub New(other As Angle)
            m_rad = other.Rad
            m_d = other.D
            m_f = other.F
            m_m = other.M
            m_ad = m_rad * 180 / Math.PI '转为十进度制
        End Sub

        Public Sub New(str As String)
            ' Splits on spaces, commas and the degree, minute and second marks, so 36°45'20.5"
            ' yields 36, 45 and 20.5.
            Dim arry As String() = str.Split(New String() {" ", ",", "°", "′", "'", """", "″"}, StringSplitOptions.RemoveEmptyEntries)
            Dim s As String() = {" ", ",", ".", "°", "′", "'", """", "″"}
            m_d = Integer.Parse(arry(0))
            m_f = Integer.Parse(arry(1))
            Dim mf As Double
            ' If the seconds text still fails to parse, its last character is dropped and the rest
            ' is parsed.
            If Not Double.TryParse(arry(2), mf) Then
                mf = Double.Parse(arry(2).Substring(0, arry(2).Length - 1))
            End If
            m_m = Double.Parse(CStr(mf))

            m_rad = (m_d + m_f / 60 + m_m / 3600) * Math.PI / 180 ' 转为弧度
            m_ad = m_rad * 180 / Math.PI '转为十进度制
        End Sub

        ''' <summary>
        ''' Wraps with Mod 2π. VB's Mod keeps the sign of the dividend, so a negative sum stays
        ''' negative.
        ''' </summary>
        Public Function Add(other As Angle) As Angle
            Dim r As Angle = New Angle(Me)
            r.Rad += other.Rad
            r.Rad = r.Rad Mod (2 * Math.PI)
            Return New Angle(r.Rad)
        End Function

        Public Function Subtract(other As Angle) As Angle
            Dim r As Angle = New Angle(Me)
            r.Rad -= other.Rad
            ' Adding 2π first sends any difference above −2π into [0, 2π); for example, 10° − 30°
            ' gives 340°.
            r.Rad = (r.Rad + 2 * Math.PI) Mod (2 * Math.PI)
            Return New Angle(r.Rad)
        End Function

        ''' <summary>
        ''' Multiply and Divide scale the radians and then wrap with Mod 2π, as Add does.
        ''' </summary>
        Public Function Multiply(d As Double) As Angle
            Dim r As Angle = New Angle(Me)
            r.Rad *= d
            r.Rad = r.Rad Mod (2 * Math.PI)
            Return New Angle(r.Rad)
        End Function

        Public Function Divide(d As Double) As Angle
            Dim r As Angle = New Angle(Me)
            r.Rad /= d
            r.Rad = r.Rad Mod (2 * Math.PI)
            Return New Angle(r.Rad)
        End Function

        ''' <summary>
        ''' Seconds are rounded to one decimal place. When sDelim is given, it joins the three parts
        ''' in place of the degree, minute and second marks.
        ''' </summary>
        Public Overloads Function ToString(Optional sDelim As String = Nothing) As String
            If sDelim Is Nothing Then
                Return m_d.ToString() + "°" + m_f.ToString() + "'" + Math.Round(m_m, 1).ToString() + """"
            End If
            Return Convert.ToString(m_d.ToString() + sDelim + m_f.ToString()) + sDelim + Math.Round(m_m, 1).ToString()
        End Function

        Public Shared Operator +(m1 As Angle, m2 As Angle) As Angle
            Return m1.Add(m2)
        End Operator

        Public Shared Operator -(m1 As Angle, m2 As Angle) As Angle
            Return m1.Subtract(m2)
        End Operator

        ''' <summary>
        ''' Negates without wrapping, unlike the binary operators; the setup methods use it to build
        ''' the rotations stored in _R and _R1.
        ''' </summary>
        Public Shared Operator -(m1 As Angle) As Angle
            Return New Angle(-m1.Rad)
        End Operator

        Public Shared Operator *(d As Double, m1 As Angle) As Angle
            Return m1.Multiply(d)
        End Operator

        Public Shared Operator *(m1 As Angle, d As Double) As Angle
            Return m1.Multiply(d)
        End Operator

        Public Shared Operator /(m1 As Angle, d As Double) As Angle
            Return m1.Divide(d)
        End Operator

        Public Shared Operator Mod(m1 As Angle, m2 As Angle) As Angle
            Return New Angle(m1.Rad Mod m2.Rad)
        End Operator

        ''' <summary>
        ''' Comparisons use the raw radians, so 350° and −10° compare as different.
        ''' </summary>
        Public Shared Operator >(m1 As Angle, m2 As Angle) As Boolean
            Return m1.Rad > m2.Rad
        End Operator

        Public Shared Operator <(m1 As Angle, m2 As Angle) As Boolean
            Return m1.Rad < m2.Rad
        End Operator

        Public Shared Operator =(m1 As Angle, m2 As Angle) As Boolean
            Return m1.Rad = m2.Rad
        End Operator

        Public Shared Operator >=(m1 As Angle, m2 As Angle) As Boolean
            Return m1.Rad >= m2.Rad
        End Operator

        Public Shared Operator <=(m1 As Angle, m2 As Angle) As Boolean
            Return m1.Rad <= m2.Rad
        End Operator

        Public Shared Operator <>(m1 As Angle, m2 As Angle) As Boolean
            Return m1.Rad <> m2.Rad
        End Operator

        '旋转矩阵
        Public ReadOnly Property R2 As NSMatrix.Matrix
            Get
                ' Laid out as [[cos, sin], [−sin, cos]], which turns a column vector clockwise by
                ' the angle, so (−a).R2 turns it counterclockwise by a.
                Dim mat As NSMatrix.Matrix = New NSMatrix.Matrix(2, 2)
                mat(0, 0) = cos
                mat(0, 1) = sin
                mat(1, 0) = -sin
                mat(1, 1) = cos
                Return mat
            End Get
        End Property

        ''' <summary>
        ''' Rx uses the same sign layout about the X axis; Ry and Rz follow it about Y and Z.
        ''' </summary>
        Public ReadOnly Property Rx As NSMatrix.Matrix
            Get
                Dim mat As NSMatrix.Matrix = New NSMatrix.Matrix(3, 3)

                mat(0, 0) = 1
                mat(0, 1) = 0
                mat(0, 2) = 0
                mat(1, 0) = 0
                mat(1, 1) = cos
                mat(1, 2) = sin
                mat(2, 0) = 0
                mat(2, 1) = -sin
                mat(2, 2) = cos

                Return mat
            End Get
        End Property

        Public ReadOnly Property Ry As NSMatrix.Matrix
            Get
                Dim mat As NSMatrix.Matrix = New NSMatrix.Matrix(3, 3)

                mat(0, 0) = cos
                mat(0, 1) = 0
                mat(0, 2) = -sin
                mat(1, 0) = 0
                mat(1, 1) = 1
                mat(1, 2) = 0
                mat(2, 0) = sin
                mat(2, 1) = 0
                mat(2, 2) = cos

                Return mat
            End Get
        End Property

        Public ReadOnly Property Rz As NSMatrix.Matrix
            Get
                Dim mat As NSMatrix.Matrix = New NSMatrix.Matrix(3, 3)

                mat(0, 0) = cos
                mat(0, 1) = sin
                mat(0, 2) = 0
                mat(1, 0) = -sin
                mat(1, 1) = cos
                mat(1, 2) = 0
                mat(2, 0) = 0
                mat(2, 1) = 0
                mat(2, 2) = 1

                Return mat
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Chainage value kept in A, with Z as the whole thousands and D as the remainder. Comparisons
    ''' read A only, and arithmetic returns a new DK rebuilt from A, leaving the operands unchanged.
    ''' </summary>
    Public Class DK
        Private _a As Double
        Private _d As Double
        Private _z As Double

        Public Shared Operator +(m1 As DK, m2 As Double) As DK
            Return m1.Add(m2)
        End Operator

        Public Shared Operator -(m1 As DK, m2 As Double) As DK
            Return m1.Subtract(m2)
        End Operator

        Public Shared Operator +(m1 As DK, m2 As DK) As DK
            Return m1.Add(m2)
        End Operator

        Public Shared Operator -(m1 As DK, m2 As DK) As DK
            Return m1.Subtract(m2)
        End Operator

        Public Shared Operator >(m1 As DK, m2 As DK) As Boolean
            Return m1.A > m2.A
        End Operator

        Public Shared Operator <(m1 As DK, m2 As DK) As Boolean
            Return m1.A < m2.A
        End Operator

        ''' <summary>
        ''' = and &lt;&gt; compare A exactly, with no tolerance.
        ''' </summary>
        Public Shared Operator =(m1 As DK, m2 As DK) As Boolean
            Return m1.A = m2.A
        End Operator

        Public Shared Operator >=(m1 As DK, m2 As DK) As Boolean
            Return m1.A >= m2.A
        End Operator

        Public Shared Operator <=(m1 As DK, m2 As DK) As Boolean
            Return m1.A <= m2.A
        End Operator

        Public Shared Operator <>(m1 As DK, m2 As DK) As Boolean
            Return m1.A <> m2.A
        End Operator

        Public Property A As Double
            Get
                Return _a
            End Get
            Set(value As Double)
                _a = value
            End Set
        End Property

        Public Property D As Double
            Get
                Return _d
            End Get
            Set(value As Double)
                _d = value
            End Set
        End Property

        Public Property Z As Double
            Get
                Return _z
            End Get
            Set(value As Double)
                _z = value
            End Set
        End Property

        Public Sub New(a As Double)
            Me.A = a
            ' 12345.6 gives Z = 12 and D ≈ 345.6. For −1500, Truncate and Mod give Z = −1 and D =
            ' −500.
            Me.Z = Math.Truncate(a / 1000)
            Me.D = a Mod 1000
        End Sub

        ''' <summary>
        ''' Copies the parts as they stand instead of recomputing them from A.
        ''' </summary>
        Public Sub New(other As DK)
            Me.A = other.A
            Me.D = other.D
            Me.Z = other.Z
        End Sub

        ''' <summary>
        ''' Sums the A values; the Double constructor then recomputes D and Z.
        ''' </summary>
        Public Function Add(other As DK) As DK
            Dim r As DK = New DK(Me)
            r.A += other.A
            Return New DK(r.A)
        End Function

        Public Function Add(d As Double) As DK
            Dim r As DK = New DK(Me)
            r.A += d
            Return New DK(r.A)
        End Function

        Public Function Subtract(other As DK) As DK
            Dim r As DK = New DK(Me)
            r.A -= other.A
            Return New DK(r.A)
        End Function

        Public Function Subtract(dd As Double) As DK
            Dim r As DK = New DK(Me)
            r.A -= dd
            Return New DK(r.A)
        End Function
    End Class

End Class

''' <summary>
''' Module functions callable without qualification. The setup methods use ToRad to turn the degree
''' deflection back into radians for Angle.
''' </summary>
Public Module DoubleExtensions
    '角度转弧度
    Public Function ToRad(x As Double) As Double
        Return (x / 180 * Math.PI)
    End Function

    '弧度转角度
    Public Function ToDeg(x As Double) As Double
        Return (x * 180 / Math.PI)
    End Function

End Module
