''' <summary>
''' 2维矢量
''' </summary>
Public Class BaseVector2
    Implements IEquatable(Of BaseVector2)


    ''' <summary>
    ''' Per-component tolerance used only by Equals.
    ''' </summary>
    Const epsilon As Double = 0.0000001
    ''' <summary>
    ''' These are public mutable fields. Every operator and method returns a new vector and leaves
    ''' its operands unchanged.
    ''' </summary>
    Public X As Double
    Public Y As Double


    Sub New()
        X = 0
        Y = 0
    End Sub

    Sub New(x As Double, y As Double)
        Me.X = x
        Me.Y = y
    End Sub

    ''' <summary>
    ''' Each Get returns a fresh instance, so changing X or Y on the result cannot affect later Zero
    ''' or axis values.
    ''' </summary>
    Public Shared ReadOnly Property Zero As BaseVector2
        Get
            Return New BaseVector2(0, 0)
        End Get
    End Property
    Public Shared ReadOnly Property AixsX As BaseVector2
        Get
            Return New BaseVector2(1, 0)
        End Get
    End Property
    Public Shared ReadOnly Property AixsY As BaseVector2
        Get
            Return New BaseVector2(0, 1)
        End Get
    End Property
#Region "运算符重载"
    Public Shared Operator +(ByVal a As BaseVector2, ByVal b As BaseVector2) As BaseVector2
        Dim x As Double = a.X + b.X
        Dim y = a.Y + b.Y
        Return New BaseVector2(x, y)
    End Operator

    ''' <summary>
    ''' The scalar is added to both components; (1,2) + 3 gives (4,5).
    ''' </summary>
    Public Shared Operator +(ByVal a As BaseVector2, ByVal b As Double) As BaseVector2
        Dim x As Double = a.X + b
        Dim y = a.Y + b
        Return New BaseVector2(x, y)
    End Operator

    Public Shared Operator -(ByVal a As BaseVector2, ByVal b As BaseVector2) As BaseVector2
        Dim x As Double = a.X - b.X
        Dim y = a.Y - b.Y
        Return New BaseVector2(x, y)
    End Operator
    Public Shared Operator -(ByVal a As BaseVector2, ByVal b As Double) As BaseVector2
        Dim x As Double = a.X - b
        Dim y = a.Y - b
        Return New BaseVector2(x, y)
    End Operator
    Public Shared Operator -(ByVal a As BaseVector2) As BaseVector2
        Dim x As Double = -a.X
        Dim y = -a.Y
        Return New BaseVector2(x, y)
    End Operator
    ''' <summary>
    ''' This is a component-wise product, not a dot or cross product; (2,3)*(4,5) gives (8,15).
    ''' </summary>
    Public Shared Operator *(ByVal a As BaseVector2, ByVal b As BaseVector2) As BaseVector2
        Dim x As Double = a.X * b.X
        Dim y = a.Y * b.Y
        Return New BaseVector2(x, y)
    End Operator
    Public Shared Operator *(ByVal a As BaseVector2, ByVal b As Double) As BaseVector2
        Dim x As Double = a.X * b
        Dim y = a.Y * b
        Return New BaseVector2(x, y)
    End Operator

    ''' <summary>
    ''' Division is per component, so a zero component in b gives an infinite or NaN component under
    ''' IEEE rules.
    ''' </summary>
    Public Shared Operator /(ByVal a As BaseVector2, ByVal b As BaseVector2) As BaseVector2
        Dim x As Double = a.X / b.X
        Dim y = a.Y / b.Y
        Return New BaseVector2(x, y)
    End Operator

    Public Shared Operator /(ByVal a As BaseVector2, ByVal b As Double) As BaseVector2
        Dim x As Double = a.X / b
        Dim y = a.Y / b
        Return New BaseVector2(x, y)
    End Operator
#End Region

    ''' <summary>
    ''' 点积
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function Dot(v As BaseVector2) As Double
        Return X * v.X + Y * v.Y
    End Function

    ''' <summary>
    ''' 叉乘
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function Cross(v As BaseVector2) As Double
        ' This is the Z of the 3D cross product. It is positive when v lies counterclockwise from
        ' this vector; (1,0) cross (0,1) is 1.
        Return X * v.Y - Y * v.X
    End Function

    ''' <summary>
    ''' 矢量长度的平方，用这个函数相比用Length函数能减少开平方运算
    ''' </summary>
    ''' <returns></returns>
    Public Function LengthSq() As Double
        Return X * X + Y * Y
    End Function

    ''' <summary>
    ''' 矢量长度
    ''' </summary>
    ''' <returns></returns>
    Public Function Length() As Double
        Return Math.Sqrt(X * X + Y * Y)
    End Function

    ''' <summary>
    ''' 单位化
    ''' </summary>
    ''' <returns></returns>
    Public Function Normalize() As BaseVector2
        ' A zero vector gives 0/0, so both components are NaN.
        Return Me / Length()
    End Function

    ''' <summary>
    ''' 矢量的角度（弧度制）
    ''' </summary>
    ''' <returns></returns>
    Public Function Angle() As Double
        ' Negating both Atan2 arguments and adding π moves the result from −π..π to a
        ' counterclockwise angle from +X in 0..2π. For example, (0,−1) gives Atan2(1,−0) = π/2,
        ' plus π = 3π/2.
        Return Math.Atan2(-Y, -X) + Math.PI
    End Function

    ''' <summary>
    ''' 两点之间距离的平方，用这个函数相比DistanceTo能减少开平方运算
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function DistanceToSq(v As BaseVector2) As Double
        Dim dx = X - v.X
        Dim dy = Y - v.Y
        Return dx * dx + dy * dy
    End Function

    ''' <summary>
    ''' 两点之间距离
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function DistanceTo(v As BaseVector2) As Double
        Return Math.Sqrt(DistanceToSq(v))
    End Function

    ''' <summary>
    ''' 按照指定的系数返回此矢量到另一矢量间的插值。
    ''' </summary>
    ''' <param name="v"></param>
    ''' <param name="alpha">内插系数，通常在[0,1]范围内。</param>
    ''' <returns></returns>
    Public Function Lerp(v As BaseVector2, ByVal alpha As Double)
        ' An alpha of 0 gives this vector and 1 gives v; values outside 0..1 extrapolate. Going
        ' from (0,0) to (10,4) with alpha 0.25 gives (2.5,1).
        Dim resultX As Double = X + (v.X - X) * alpha
        Dim resultY As Double = Y + (v.Y - Y) * alpha
        Return New BaseVector2(resultX, resultY)
    End Function


    ''' <summary>
    ''' 将此点围绕着指定的中心点和轴向旋转一定角度并返回此点。
    ''' </summary>
    ''' <param name="center">圆周运动的中心。</param>
    ''' <param name="angle">旋转角度，弧度制。</param>
    Public Function RotateAround(center As BaseVector2, ByVal angle As Double)
        Dim c = Math.Cos(angle)
        Dim s = Math.Sin(angle)

        ' The point is moved so the centre is at the origin, rotated by the standard matrix, then
        ' moved back. Rotating (2,0) about (1,0) by π/2 gives (1,1).
        Dim tx = Me - center
        Dim x = tx.X * c - tx.Y * s + center.X
        Dim y = tx.X * s + tx.Y * c + center.Y
        Return New BaseVector2(x, y)
    End Function

    ''' <summary>
    ''' 显示
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        Return "(" + CStr(X) + "," + CStr(Y) + ")"
    End Function

    ''' <summary>
    ''' 等于
    ''' </summary>
    ''' <param name="other"></param>
    ''' <returns></returns>
    Public Overloads Function Equals(other As BaseVector2) As Boolean Implements IEquatable(Of BaseVector2).Equals
        ' Each component may differ by less than epsilon; for example, (0,0) equals (5E-08,0).
        Return Math.Abs(X - other.X) < epsilon AndAlso Math.Abs(Y - other.Y) < epsilon
    End Function

    ''' <summary>
    ''' 等于
    ''' </summary>
    ''' <param name="other"></param>
    ''' <returns></returns>
    Public Overrides Function Equals(other As Object) As Boolean
        ' Nothing or a non-BaseVector2 gives False; otherwise the typed overload decides.
        Dim v = TryCast(other, BaseVector2)
        If v Is Nothing Then
            Return False
        Else
            Return Me.Equals(DirectCast(other, BaseVector2))
        End If
    End Function
End Class
