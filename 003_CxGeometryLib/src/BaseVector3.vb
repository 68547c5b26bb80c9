''' <summary>
''' 3维矢量
''' </summary>
''' <remarks></remarks>
Public Class BaseVector3
    Implements IEquatable(Of BaseVector3)

    ''' <summary>
    ''' The same tolerance snaps near-zero components in the constructors and sets the per-component
    ''' margin in Equals.
    ''' </summary>
    Const epsilon As Double = 0.0000001
    Public X As Double
    Public Y As Double
    Public Z As Double

    ''' <summary>
    ''' Each Get builds a new instance, so changing its public fields does not alter later results.
    ''' </summary>
    Public Shared ReadOnly Property Zero As BaseVector3
        Get
            Return New BaseVector3(0, 0, 0)
        End Get
    End Property
    Public Shared ReadOnly Property AixsX As BaseVector3
        Get
            Return New BaseVector3(1, 0, 0)
        End Get
    End Property
    Public Shared ReadOnly Property AixsY As BaseVector3
        Get
            Return New BaseVector3(0, 1, 0)
        End Get
    End Property
    Public Shared ReadOnly Property AixsZ As BaseVector3
        Get
            Return New BaseVector3(0, 0, 1)
        End Get
    End Property
    Sub New()
        X = 0
        Y = 0
        Z = 0
    End Sub


    ''' <summary>
    ''' Components whose magnitude is below epsilon become exactly 0. For example, 5E-08 becomes 0,
    ''' while 1E-07 is kept because it is not below epsilon.
    ''' </summary>
    Sub New(pt As CXSolidClass.CxXYZ)
        X = IIf(Math.Abs(pt.X) < epsilon, 0, pt.X)
        Y = IIf(Math.Abs(pt.Y) < epsilon, 0, pt.Y)
        Z = IIf(Math.Abs(pt.Z) < epsilon, 0, pt.Z)
    End Sub
    ''' <summary>
    ''' Every operator result is built through this constructor, so arithmetic results are snapped
    ''' too; for example, 1 − 0.99999999 becomes 0.
    ''' </summary>
    Sub New(x As Double, y As Double, z As Double)
        Me.X = IIf(Math.Abs(x) < epsilon, 0, x)
        Me.Y = IIf(Math.Abs(y) < epsilon, 0, y)
        Me.Z = IIf(Math.Abs(z) < epsilon, 0, z)
    End Sub

#Region "运算符重载"
    Public Shared Operator +(ByVal a As BaseVector3, ByVal b As BaseVector3) As BaseVector3
        Dim x As Double = a.X + b.X
        Dim y = a.Y + b.Y
        Dim z = a.Z + b.Z
        Return New BaseVector3(x, y, z)
    End Operator

    ''' <summary>
    ''' The scalar is added to all three components.
    ''' </summary>
    Public Shared Operator +(ByVal a As BaseVector3, ByVal b As Double) As BaseVector3
        Dim x As Double = a.X + b
        Dim y = a.Y + b
        Dim z = a.Z + b
        Return New BaseVector3(x, y, z)
    End Operator

    Public Shared Operator -(ByVal a As BaseVector3, ByVal b As BaseVector3) As BaseVector3
        Dim x As Double = a.X - b.X
        Dim y = a.Y - b.Y
        Dim z = a.Z - b.Z
        Return New BaseVector3(x, y, z)
    End Operator
    Public Shared Operator -(ByVal a As BaseVector3, ByVal b As Double) As BaseVector3
        Dim x As Double = a.X - b
        Dim y = a.Y - b
        Dim z = a.Z - b
        Return New BaseVector3(x, y, z)
    End Operator
    Public Shared Operator -(ByVal a As BaseVector3) As BaseVector3
        Dim x As Double = -a.X
        Dim y = -a.Y
        Dim z = -a.Z
        Return New BaseVector3(x, y, z)
    End Operator
    ''' <summary>
    ''' This is a component-wise product; Dot and Cross give the vector products.
    ''' </summary>
    Public Shared Operator *(ByVal a As BaseVector3, ByVal b As BaseVector3) As BaseVector3
        Dim x As Double = a.X * b.X
        Dim y = a.Y * b.Y
        Dim z = a.Z * b.Z
        Return New BaseVector3(x, y, z)
    End Operator
    Public Shared Operator *(ByVal v As BaseVector3, ByVal q As BaseQuaternion) As BaseVector3
        Dim I As BaseVector3, T As BaseVector3
        Dim qv = New BaseVector3(q.X, q.Y, q.Z)

        I = qv.Cross(v)
        T = qv.Cross(I)

        I *= (2.0 * q.W)
        T *= 2

        Return v + I + T
    End Operator

    Public Shared Operator *(ByVal a As BaseVector3, ByVal b As Double) As BaseVector3
        Dim x As Double = a.X * b
        Dim y = a.Y * b
        Dim z = a.Z * b
        Return New BaseVector3(x, y, z)
    End Operator
    ''' <summary>
    ''' Division is per component, so a zero component in b gives an infinite or NaN result.
    ''' </summary>
    Public Shared Operator /(ByVal a As BaseVector3, ByVal b As BaseVector3) As BaseVector3
        Dim x As Double = a.X / b.X
        Dim y = a.Y / b.Y
        Dim z = a.Z / b.Z
        Return New BaseVector3(x, y, z)
    End Operator

    Public Shared Operator /(ByVal a As BaseVector3, ByVal b As Double) As BaseVector3
        Dim x As Double = a.X / b
        Dim y = a.Y / b
        Dim z = a.Z / b
        Return New BaseVector3(x, y, z)
    End Operator
#End Region

    ''' <summary>
    ''' 点积
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function Dot(v As BaseVector3) As Double
        Return X * v.X + Y * v.Y + Z * v.Z
    End Function
    ''' <summary>
    ''' 叉乘
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function Cross(v As BaseVector3) As BaseVector3
        ' Right-handed: AixsX × AixsY gives AixsZ.
        Return New BaseVector3(Y * v.Z - Z * v.Y,
                               Z * v.X - X * v.Z,
                               X * v.Y - Y * v.X)

    End Function


    ''' <summary>
    ''' 矢量长度的平方，用这个函数相比用Length函数能减少开平方运算
    ''' </summary>
    ''' <returns></returns>
    Public Function LengthSq() As Double
        Return X * X + Y * Y + Z * Z
    End Function

    ''' <summary>
    ''' 矢量长度
    ''' </summary>
    ''' <returns></returns>
    Public Function Length() As Double
        Return Math.Sqrt(X * X + Y * Y + Z * Z)

    End Function
    ''' <summary>
    ''' 单位化
    ''' </summary>
    ''' <returns></returns>
    Public Function Normalize() As BaseVector3
        ' A zero vector gives 0/0 = NaN components.
        Return Me / Length()
    End Function

    ''' <summary>
    ''' 将此矢量投影到另一矢量上。
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function Project(v As BaseVector3) As BaseVector3
        ' Returns the part of this vector along v. For example, (3,4,0) projected on (1,0,0) gives
        ' (3,0,0). A v of exactly zero length returns Zero instead of dividing by 0.
        Dim denom = v.LengthSq()
        If ((denom = 0)) Then
            Return BaseVector3.Zero
        Else
            Dim scalar = v.Dot(Me) / denom
            Return v * scalar
        End If
    End Function

    ''' <summary>
    ''' 计算两个矢量之间的夹角
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function AngleTo(v As BaseVector3) As Double
        ' One square root of the product gives |a||b|. If either length is zero, π/2 is returned.
        Dim d = Math.Sqrt(LengthSq() * v.LengthSq())
        If d = 0 Then Return Math.PI / 2
        Dim cos = Dot(v) / d
        ' Rounding can push cos slightly past ±1, where Acos returns NaN. Clamping keeps the
        ' result in 0..π; (1,0,0) against (−1,0,0) gives π.
        Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, cos)))
    End Function

    ''' <summary>
    ''' 两点之间距离的平方，用这个函数相比DistanceTo能减少开平方运算
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function DistanceToSq(v As BaseVector3) As Double
        Dim dx = X - v.X
        Dim dy = Y - v.Y
        Dim dz = Z - v.Z
        Return dx * dx + dy * dy + dz * dz
    End Function

    ''' <summary>
    ''' 两点之间距离
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Function DistanceTo(v As BaseVector3) As Double
        Return Math.Sqrt(DistanceToSq(v))
    End Function
    ''' <summary>
    ''' 按照指定的系数返回此矢量到另一矢量间的插值。
    ''' </summary>
    ''' <param name="v"></param>
    ''' <param name="alpha">内插系数，通常在[0,1]范围内。</param>
    ''' <returns></returns>
    Public Function Lerp(v As BaseVector3, ByVal alpha As Double)
        ' An alpha of 0 gives this vector and 1 gives v; other values extrapolate. The result goes
        ' through the snapping constructor.
        Dim resultX As Double = X + (v.X - X) * alpha
        Dim resultY As Double = Y + (v.Y - Y) * alpha
        Dim resultZ As Double = Z + (v.Z - Z) * alpha
        Return New BaseVector3(resultX, resultY, resultZ)
    End Function


    Public Overrides Function ToString() As String
        Return "(" + CStr(X) + "," + CStr(Y) + "," + CStr(Z) + ")"
    End Function

    ''' <summary>
    ''' 等于
    ''' </summary>
    ''' <param name="other"></param>
    ''' <returns></returns>
    Public Overloads Function Equals(other As BaseVector3) As Boolean Implements IEquatable(Of BaseVector3).Equals
        ' All three components must differ by less than epsilon for the vectors to count as equal.
        Return Math.Abs(X - other.X) < epsilon AndAlso
         Math.Abs(Y - other.Y) < epsilon AndAlso
         Math.Abs(Z - other.Z) < epsilon
    End Function

    ''' <summary>
    ''' 等于
    ''' </summary>
    ''' <param name="other"></param>
    ''' <returns></returns>
    Public Overrides Function Equals(other As Object) As Boolean
        ' Nothing or another type gives False; otherwise the typed overload compares.
        Dim v = TryCast(other, BaseVector3)
        If v Is Nothing Then
            Return False
        Else
            Return Me.Equals(DirectCast(other, BaseVector3))
        End If
    End Function


End Class
