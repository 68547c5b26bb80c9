''' <summary>
''' Models one planar road alignment element, a straight line, a circular arc or a clothoid whose
''' curvature varies linearly with length, and evaluates heading, curvature and position at a
''' distance t from its start. Type is derived on every access from the two radii, with -1 meaning
''' infinite, and GetCurvature, GetRadian and GetPoint all branch on it. GetPoint uses a closed form
''' for lines; for arcs and clothoids it integrates the heading with composite Simpson's rule over n
''' subintervals, calling GetRadian at each node. EndPoint and EndRadian simply evaluate at Length,
''' so changing Length or a radius moves them. Vector2 is the small mutable 2D class used for the
''' points, with tolerance-based equality.
''' </summary>
Public Class SimpsonRoadCurve
    Const n As Integer = 10

    Private _startPoint As Vector2
    ''' <summary>
    ''' 起点
    ''' </summary>
    Public Property StartPoint As Vector2
        Get
            Return _startPoint
        End Get
        Set(value As Vector2)
            _startPoint = value
        End Set
    End Property

    Private _startRadius As Double = -1
    ''' <summary>
    ''' 起点半径 无穷大为-1
    ''' </summary>
    Public Property StartRadius As Double
        Get
            Return _startRadius
        End Get
        Set(value As Double)
            _startRadius = value
        End Set
    End Property

    ''' <summary>
    ''' 起点曲率 直线为0
    ''' </summary>
    Public ReadOnly Property StartCurvature As Double
        Get
            ' The -1 sentinel maps to zero curvature; otherwise curvature is 1/R, so a radius of
            ' 200 gives 0.005.
            Return If(StartRadius = -1, 0, 1 / StartRadius)
        End Get
    End Property

    Private _startRadian As Double
    ''' <summary>
    ''' 起点方位角
    ''' </summary>
    Public Property StartRadian As Double
        Get
            Return _startRadian
        End Get
        Set(value As Double)
            _startRadian = value
        End Set
    End Property

    ''' <summary>
    ''' 终点
    ''' </summary>
    Public ReadOnly Property EndPoint As Vector2
        Get
            ' Recomputed on each access through the Simpson integration, so it is not cheap for
            ' arcs and clothoids.
            Return GetPoint(Length)
        End Get
    End Property

    Private _endRadius As Double = -1
    ''' <summary>
    ''' 终点半径 无穷大为-1
    ''' </summary>
    Public Property EndRadius As Double
        Get
            Return _endRadius
        End Get
        Set(value As Double)
            _endRadius = value
        End Set
    End Property

    ''' <summary>
    ''' 终点曲率 直线为0
    ''' </summary>
    Public ReadOnly Property EndCurvature As Double
        Get
            Return If(EndRadius = -1, 0, 1 / EndRadius)
        End Get
    End Property

    ''' <summary>
    ''' 终点方位角
    ''' </summary>
    Public ReadOnly Property EndRadian As Double
        Get
            Return GetRadian(Length)
        End Get
    End Property

    Private _length As Double
    ''' <summary>
    ''' 长度
    ''' </summary>
    Public Property Length As Double
        Get
            Return _length
        End Get
        Set(value As Double)
            _length = value
        End Set
    End Property

    ''' <summary>
    ''' 类型
    ''' </summary>
    Public ReadOnly Property Type As RoadType
        Get
            ' The Line test comes first, so two -1 radii never count as an arc. One -1 radius and
            ' one finite radius, such as -1 to 300, gives a Clothoid that eases in from a
            ' straight.
            If StartRadius = -1 AndAlso EndRadius = -1 Then
                Return RoadType.Line
            ElseIf StartRadius = EndRadius Then
                Return RoadType.Arc
            Else
                Return RoadType.Clothoid
            End If
        End Get
    End Property

    ''' <summary>
    ''' Scales the heading change in GetRadian; the two constructors without a Turn argument leave
    ''' it at None.
    ''' </summary>
    Public Turn As RoadTurn = RoadTurn.None

    ''' <summary>
    ''' Both radii keep their -1 defaults, so this constructor always yields a Line.
    ''' </summary>
    Public Sub New(startPoint As Vector2, startRadian As Double, length As Double)
        _startPoint = startPoint
        _startRadian = startRadian
        _length = length
    End Sub

    Public Sub New(startPoint As Vector2, startRadian As Double, startRadius As Double, endRadius As Double, length As Double, Turn As RoadTurn)
        _startPoint = startPoint
        _startRadius = startRadius
        _startRadian = startRadian
        _endRadius = endRadius
        _length = length
        Me.Turn = Turn
    End Sub

    ''' <summary>
    ''' Equal start and end radii make Type an Arc, unless the radius passed is -1, which gives a
    ''' Line.
    ''' </summary>
    Public Sub New(startPoint As Vector2, startRadian As Double, radius As Double, length As Double, Turn As RoadTurn)
        _startPoint = startPoint
        _startRadius = radius
        _endRadius = radius
        _startRadian = startRadian
        _length = length
        Me.Turn = Turn
    End Sub

    ''' <summary>
    ''' 获取指定位置的点数据
    ''' </summary>
    ''' <param name="t">长度</param>
    ''' <returns></returns>
    Public Function GetPoint(t As Double) As Vector2
        Select Case Type
            Case RoadType.Line
                Dim radian = GetRadian(t)
                ' A straight keeps a constant heading, so the offset is just t along that
                ' direction.
                Return StartPoint + New Vector2(t * Math.Cos(radian), t * Math.Sin(radian))
            Case RoadType.Arc, RoadType.Clothoid
                ' Shortcut for the start; with t = 0 every Simpson weight would be zero and give
                ' the same point.
                If t = 0 Then Return StartPoint

                ' Splits [0, t] into n = 10 equal steps: ts holds the 11 node distances and tms
                ' the 10 midpoints.
                Dim _dt = t / n
                Dim ts(n) As Double
                For i = 0 To n
                    ts(i) = i * _dt
                Next

                Dim tms(n - 1) As Double
                For i = 0 To n - 1
                    tms(i) = (ts(i) + ts(i + 1)) / 2
                Next

                ' Simpson's rule weights the two end nodes by dt/6, each midpoint by 4·dt/6 and
                ' each interior node by 2·dt/6. With t = 50, dt = 5, the weights are 5/6, 10/3 and
                ' 5/3, and 2·5/6 + 10·10/3 + 9·5/3 = 50 = t, so a constant heading reproduces
                ' t·(cos, sin) exactly.
                Dim x = (Math.Cos(StartRadian) + Math.Cos(GetRadian(t))) * _dt / 6
                Dim y = (Math.Sin(StartRadian) + Math.Sin(GetRadian(t))) * _dt / 6

                For i = 0 To n - 1
                    ' Midpoint terms, weight 2·dt/3, which is 4·dt/6.
                    x += 2 * _dt * Math.Cos(GetRadian(tms(i))) / 3
                    y += 2 * _dt * Math.Sin(GetRadian(tms(i))) / 3
                Next

                For i = 1 To n - 1
                    ' Interior nodes only, i = 1 to n-1; the end nodes were already counted above
                    ' with weight dt/6.
                    x += _dt * Math.Cos(GetRadian(ts(i))) / 3
                    y += _dt * Math.Sin(GetRadian(ts(i))) / 3
                Next

                Return StartPoint + New Vector2(x, y)
            ' Type only returns Line, Arc or Clothoid, so this branch is not reached.
            Case Else
                Return Vector2.Zero
        End Select
    End Function

    Public Function GetRadian(t As Double) As Double
        Select Case Type
            Case RoadType.Line
                Return StartRadian
            Case RoadType.Arc
                ' The heading turns by the arc angle t/R, scaled by Turn; with R = 100 and t = 50
                ' that is 0.5 rad before scaling.
                Return StartRadian + Turn * t / StartRadius
            Case RoadType.Clothoid
                ' Because curvature is linear in t, the heading change is the mean of the start
                ' curvature and the curvature at t, times t. From 0 to 1/200 over Length 100, at t
                ' = 100 this gives (0.005 + 0)/2·100 = 0.25 rad before scaling by Turn.
                Return StartRadian + Turn * (GetCurvature(t) + StartCurvature) / 2 * t
            Case Else
                Return 0
        End Select
    End Function

    Public Function GetCurvature(t As Double) As Double
        Select Case Type
            Case RoadType.Line
                Return 0
            Case RoadType.Arc
                Return StartCurvature
            Case RoadType.Clothoid
                ' Linear interpolation from StartCurvature at t = 0 to EndCurvature at t = Length.
                Return StartCurvature + (EndCurvature - StartCurvature) / Length * t
            Case Else
                Return 0
        End Select
    End Function

End Class

''' <summary>
''' Reference type with public mutable X and Y; every operator returns a new instance and leaves its
''' operands unchanged.
''' </summary>
Public Class Vector2
    Implements IEquatable(Of Vector2)

    ''' <summary>
    ''' Per-component tolerance used by Equals, so (0, 0) and (0.00000005, 0) compare equal.
    ''' </summary>
    Private Const epsilon As Double = 0.0000001

    Public X As Double, Y As Double

    Public Sub New()
        X = 0
        Y = 0
    End Sub

    Public Sub New(x As Double, y As Double)
        Me.X = x
        Me.Y = y
    End Sub

    Public Shared ReadOnly Property Zero As Vector2
        Get
            Return New Vector2(0, 0)
        End Get
    End Property

    Public Shared ReadOnly Property AixsX As Vector2
        Get
            Return New Vector2(1, 0)
        End Get
    End Property

    Public Shared ReadOnly Property AixsY As Vector2
        Get
            Return New Vector2(0, 1)
        End Get
    End Property

    Public Shared Operator +(a As Vector2, b As Vector2) As Vector2
        Dim x = a.X + b.X
        Dim y = a.Y + b.Y
        Return New Vector2(x, y)
    End Operator

    ''' <summary>
    ''' Adds the scalar to both components, shifting the point diagonally rather than scaling it.
    ''' </summary>
    Public Shared Operator +(a As Vector2, b As Double) As Vector2
        Dim x = a.X + b
        Dim y = a.Y + b
        Return New Vector2(x, y)
    End Operator

    Public Shared Operator -(a As Vector2, b As Vector2) As Vector2
        Dim x = a.X - b.X
        Dim y = a.Y - b.Y
        Return New Vector2(x, y)
    End Operator

    Public Shared Operator -(a As Vector2, b As Double) As Vector2
        Dim x = a.X - b
        Dim y = a.Y - b
        Return New Vector2(x, y)
    End Operator

    Public Shared Operator -(a As Vector2) As Vector2
        Dim x = -a.X
        Dim y = -a.Y
        Return New Vector2(x, y)
    End Operator

    ''' <summary>
    ''' Component-wise product (x1·x2, y1·y2), not a dot product; use Dot for that.
    ''' </summary>
    Public Shared Operator *(a As Vector2, b As Vector2) As Vector2
        Dim x = a.X * b.X
        Dim y = a.Y * b.Y
        Return New Vector2(x, y)
    End Operator

    Public Shared Operator *(a As Vector2, b As Double) As Vector2
        Dim x = a.X * b
        Dim y = a.Y * b
        Return New Vector2(x, y)
    End Operator

    ''' <summary>
    ''' Component-wise division; a zero component in b gives an infinite or NaN component.
    ''' </summary>
    Public Shared Operator /(a As Vector2, b As Vector2) As Vector2
        Dim x = a.X / b.X
        Dim y = a.Y / b.Y
        Return New Vector2(x, y)
    End Operator

    Public Shared Operator /(a As Vector2, b As Double) As Vector2
        Dim x = a.X / b
        Dim y = a.Y / b
        Return New Vector2(x, y)
    End Operator

    Public Function Dot(v As Vector2) As Double
        Return X * v.X + Y * v.Y
    End Function
    ''' <summary>
    ''' Z component of the 3D cross product: positive when v lies counterclockwise from this vector,
    ''' zero when they are parallel.
    ''' </summary>
    Public Function Cross(v As Vector2) As Double
        Return X * v.Y - Y * v.X
    End Function

    Public Function LengthSq() As Double
        Return X * X + Y * Y
    End Function
    Public Function Length() As Double
        Return Math.Sqrt(X * X + Y * Y)
    End Function

    Public Function Normalize() As Vector2
        ' A zero-length vector gives NaN components, since 0/0 is NaN.
        Return Me / Length()
    End Function

    Public Function Angle() As Double
        ' Shifts Atan2's signed result into the range 0 to 2π, counterclockwise from +X; (0, 1)
        ' gives π/2 and (0, -1) gives 3π/2.
        Return Math.Atan2(-Y, -X) + Math.PI
    End Function

    Public Function DistanceToSq(v As Vector2) As Double
        Dim dx = X - v.X, dy = Y - v.Y
        Return dx * dx + dy * dy
    End Function

    Public Function DistanceTo(v As Vector2) As Double
        Return Math.Sqrt(DistanceToSq(v))
    End Function

    ''' <summary>
    ''' Declared without a return type, so callers receive Object. Alpha 0 returns this point, 1
    ''' returns v, and values outside 0 to 1 extrapolate.
    ''' </summary>
    Public Function Lerp(v As Vector2, alpha As Double)
        Dim x = Me.X + (v.X - Me.X) * alpha
        Dim y = Me.Y + (v.Y - Me.Y) * alpha
        Return New Vector2(x, y)
    End Function

    ''' <summary>
    ''' Rotates counterclockwise by angle radians about center by translating to the origin,
    ''' rotating and translating back; the return is typed Object.
    ''' </summary>
    Public Function RotateAround(center As Vector2, angle As Double)
        Dim c = Math.Cos(angle), s = Math.Sin(angle)

        Dim temp = Me - center
        Dim x = temp.X * c - temp.Y * s + center.X
        Dim y = temp.X * s + temp.Y * c + center.Y

        Return New Vector2(x, y)
    End Function

    Public Overrides Function ToString() As String
        Return "(" & X & "," & Y & ")"
    End Function

    Public Overloads Function Equals(ByVal other As Vector2) As Boolean Implements IEquatable(Of Vector2).Equals
        ' Tolerance comparison per component, so equality is not transitive across chains of
        ' nearly equal points.
        Return Math.Abs(X - other.X) < epsilon AndAlso Math.Abs(Y - other.Y) < epsilon
    End Function

    Public Overloads Overrides Function Equals(other As Object) As Boolean
        ' Any non-Vector2 argument, including Nothing, compares unequal.
        Dim o = TryCast(other, Vector2)
        If o Is Nothing Then
            Return False
        Else
            Return Equals(o)
        End If
    End Function
End Class
