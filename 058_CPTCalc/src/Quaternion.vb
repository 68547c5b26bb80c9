''' <summary>
''' Stores a rotation or general quaternion as a vector part X, Y, Z and a scalar part W. It can be
''' built from raw components, an axis and angle, a pair of vectors, or three basis axes. Every
''' constructor with arguments and every operator result passes through the four-component Set,
''' which snaps any component whose magnitude is below epsilon to exactly zero. The vector-pair and
''' basis-axis Set overloads finish by calling the axis-angle or component Set. The public fields
''' can also be written directly, which skips that snapping.
''' </summary>
Public Class Quaternion
    ''''''''''''''
    'Constructors '
    ''''''''''''''
    Public Const epsilon As Double = 0.0000001

    ''' <summary>
    ''' Starts as the identity rotation (0,0,0,1), assigned directly without snapping.
    ''' </summary>
    Sub New()
        X = 0
        Y = 0
        Z = 0
        W = 1
    End Sub
    Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal w As Double)
        [Set](x, y, z, w)
    End Sub
    Sub New(ByVal axis As Vector3, ByVal angle As Double)
        [Set](axis, angle)
    End Sub
    Sub New(ByVal fromVec As Vector3, ByVal toVec As Vector3)
        [Set](fromVec, toVec)
    End Sub
    Sub New(ByVal axisX As Vector3, ByVal axisY As Vector3, ByVal axisZ As Vector3)
        [Set](axisX, axisY, axisZ)
    End Sub


    '''''''''''''
    'Data      '
    '''''''''''''
    'X,Y,Z represent the vector part of the quaternion.
    'W represent the scalar part of the quaternion.
    Public X As Double
    Public Y As Double
    Public Z As Double
    Public W As Double

    '''''''''''''''''''''''''
    'Functions              '
    '''''''''''''''''''''''''
#Region "Set"
    'set quaternion from element
    Sub [Set](ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal w As Double)
        ' Each component below epsilon in magnitude becomes exactly 0, so 6.1E-17 from
        ' Math.Cos(Math.PI / 2) is stored as 0, while 1E-6 is kept.
        Me.X = IIf(Math.Abs(x) < epsilon, 0, x)
        Me.Y = IIf(Math.Abs(y) < epsilon, 0, y)
        Me.Z = IIf(Math.Abs(z) < epsilon, 0, z)
        Me.W = IIf(Math.Abs(w) < epsilon, 0, w)
    End Sub

    Sub [Set](ByVal axis As Vector3, ByVal angle As Double)
        ' Uses half the angle, in radians: for axis (0,0,1) and angle pi, halftheta is pi/2, r is
        ' 1 and c is about 6E-17, which the final Set snaps to 0, giving (0,0,1,0). The axis is
        ' scaled as given, so the result has length 1 only when the axis does.
        Dim halftheta As Double = angle * 0.5
        Dim r As Double = Math.Sin(halftheta)
        Dim c As Double = Math.Cos(halftheta)

        Dim _X As Double = axis.X * r
        Dim _Y As Double = axis.Y * r
        Dim _Z As Double = axis.Z * r
        Dim _W As Double = c

        [Set](_X, _Y, _Z, _W)
    End Sub
    'using a rotation factor to rotate a vector x to y
    Sub [Set](ByVal fromVec As Vector3, ByVal toVec As Vector3)
        Dim la As Double = fromVec.Length
        Dim lb As Double = toVec.Length
        ' factor is the cosine of the angle between the two vectors, and it selects which of the
        ' three cases below runs.
        Dim factor As Double = fromVec.Dot(toVec) / (la * lb)

        ' Same direction: a zero angle about any axis gives the identity (0,0,0,1).
        If (Math.Abs(factor - 1) < epsilon) Then
            [Set](Vector3.AixsZ, 0)
            Return
        ElseIf (Math.Abs(factor + 1) < epsilon) Then
            ' Opposite directions: the cross product with toVec is near zero, so fromVec is
            ' crossed with the coordinate axis on which it has the smallest-magnitude component.
            ' For example, from (0,1,0) the tie between X and Z picks (0,0,1), and the axis
            ' becomes (1,0,0). A zero W with a unit axis is a half turn about that axis.
            Dim otherVec As Vector3
            If (Math.Abs(fromVec.X) < Math.Abs(fromVec.Y)) Then
                If (Math.Abs(fromVec.X) < Math.Abs(fromVec.Z)) Then
                    otherVec = New Vector3(1, 0, 0)
                Else
                    otherVec = New Vector3(0, 0, 1)
                End If
            ElseIf (Math.Abs(fromVec.Y) < Math.Abs(fromVec.Z)) Then
                otherVec = New Vector3(0, 1, 0)
            Else
                otherVec = New Vector3(0, 0, 1)
            End If
            Dim axis As Vector3 = (fromVec.Cross(otherVec)).Normalize
            Dim _X As Double = axis.X
            Dim _Y As Double = axis.Y
            Dim _Z As Double = axis.Z
            Dim _W As Double = 0
            [Set](_X, _Y, _Z, _W)
            Return
        Else
            ' General case: rotating (1,0,0) to (0,1,0) gives factor 0, angle pi/2 and axis
            ' (0,0,1), hence about (0,0,0.7071,0.7071).
            Dim axis As Vector3 = fromVec.Cross(toVec).Normalize
            [Set](axis, Math.Acos(factor))
        End If
    End Sub
    Sub [Set](ByVal axisX As Vector3, ByVal axisY As Vector3, ByVal axisZ As Vector3)
        ' The three axes are read as the rows m0x, m1x and m2x of a 3x3 matrix.
        Dim m00 As Double = axisX.X, m01 As Double = axisX.Y, m02 As Double = axisX.Z
        Dim m10 As Double = axisY.X, m11 As Double = axisY.Y, m12 As Double = axisY.Z
        Dim m20 As Double = axisZ.X, m21 As Double = axisZ.Y, m22 As Double = axisZ.Z
        ' The trace picks the branch: when tr > 0, W is the largest term; otherwise the largest
        ' diagonal entry picks X, Y or Z, which keeps s well away from zero before dividing.
        ' Identity axes give tr = 3, s = 4 and the result (0,0,0,1).
        Dim tr = m00 + m11 + m22
        Dim s As Double
        Dim _X As Double
        Dim _Y As Double
        Dim _Z As Double
        Dim _W As Double
        'calculate transform rotation from x,y,z axis base on Shepperd Method
        If (tr > 0) Then
            s = Math.Sqrt(1 + tr) * 2
            _W = 0.25 * s
            _X = (m21 - m12) / s
            _Y = (m02 - m20) / s
            _Z = (m10 - m01) / s
            [Set](_X, _Y, _Z, _W)
        ElseIf (m00 > m11 AndAlso m00 > m22) Then
            s = Math.Sqrt(1 + m00 - m11 - m22) * 2
            _W = (m21 - m12) / s
            _X = 0.25 * s
            _Y = (m01 + m10) / s
            _Z = (m02 + m20) / s
            [Set](_X, _Y, _Z, _W)
        ElseIf (m11 > m22) Then
            s = Math.Sqrt(1 + m11 - m00 - m22) * 2
            _W = (m02 - m20) / s
            _X = (m01 + m10) / s
            _Y = 0.25 * s
            _Z = (m12 + m21) / s
            [Set](_X, _Y, _Z, _W)
        Else
            s = Math.Sqrt(1 + m22 - m00 - m11) * 2
            _W = (m10 - m01) / s
            _X = (m02 + m20) / s
            _Y = (m12 + m21) / s
            _Z = 0.25 * s
            [Set](_X, _Y, _Z, _W)
        End If
    End Sub
#End Region

    '''''''''''''''
    'Operator     '
    '''''''''''''''
#Region "Operator Overload"
    ''' <summary>
    ''' Adds component-wise; the result goes through the constructor, so near-zero sums snap to 0.
    ''' </summary>
    Public Shared Operator +(ByVal a As Quaternion, ByVal b As Quaternion) As Quaternion
        Dim _X As Double = a.X + b.X
        Dim _Y As Double = a.Y + b.Y
        Dim _Z As Double = a.Z + b.Z
        Dim _W As Double = a.W + b.W
        Return New Quaternion(_X, _Y, _Z, _W)
    End Operator

    Public Shared Operator -(ByVal a As Quaternion, ByVal b As Quaternion) As Quaternion
        Dim _X As Double = a.X - b.X
        Dim _Y As Double = a.Y - b.Y
        Dim _Z As Double = a.Z - b.Z
        Dim _W As Double = a.W - b.W
        Return New Quaternion(_X, _Y, _Z, _W)
    End Operator

    ''' <summary>
    ''' Returns the conjugate divided by the squared length, the multiplicative inverse: (0,0,0,2)
    ''' gives (0,0,0,0.5), whose product with the original is (0,0,0,1).
    ''' </summary>
    Public Shared Operator -(ByVal a As Quaternion) As Quaternion
        Dim lq As Double = a.LengthSq
        Dim _X As Double = (-a.X) / lq
        Dim _Y As Double = (-a.Y) / lq
        Dim _Z As Double = (-a.Z) / lq
        Dim _W As Double = (a.W) / lq
        Return New Quaternion(_X, _Y, _Z, _W)
    End Operator

    ''' <summary>
    ''' Hamilton product with W as the scalar part; order matters, so a * b generally differs from b
    ''' * a.
    ''' </summary>
    Public Shared Operator *(ByVal a As Quaternion, ByVal b As Quaternion) As Quaternion
        Dim _X As Double = a.X * b.W + a.W * b.X + a.Y * b.Z - a.Z * b.Y
        Dim _Y As Double = a.Y * b.W + a.W * b.Y + a.Z * b.X - a.X * b.Z
        Dim _Z As Double = a.Z * b.W + a.W * b.Z + a.X * b.Y - a.Y * b.X
        Dim _W As Double = a.W * b.W - a.X * b.X - a.Y * b.Y - a.Z * b.Z
        Return New Quaternion(_X, _Y, _Z, _W)
    End Operator

    Public Shared Operator /(ByVal a As Quaternion, ByVal b As Quaternion) As Quaternion
        ' Multiplies a on the right by the inverse of b, taken from the unary minus above.
        Return a * (-b)
    End Operator

    ''' <summary>
    ''' Divides each component by a plain number.
    ''' </summary>
    Public Shared Operator /(ByVal a As Quaternion, ByVal b As Double) As Quaternion
        Dim _X As Double = a.X / b
        Dim _Y As Double = a.Y / b
        Dim _Z As Double = a.Z / b
        Dim _W As Double = a.W / b
        Return New Quaternion(_X, _Y, _Z, _W)
    End Operator
#End Region

    'get dot of this quat and v
    Function Dot(ByVal v As Quaternion)
        ' Sums the products of all four matching components.
        Return X * v.X + Y * v.Y + Z * v.Z + W * v.W
    End Function

    'get quat's squre length
    Function LengthSq() As Double
        Return X * X + Y * Y + Z * Z + W * W
    End Function

    'get quat's length
    Function Length() As Double
        ' Same sum as LengthSq, under a square root.
        Return Math.Sqrt(X * X + Y * Y + Z * Z + W * W)
    End Function

    'normalize this quat,and return a new normalized quat
    Function Normalize() As Quaternion
        ' Leaves this quaternion unchanged and returns a scaled copy of length 1, so (0,0,0,2)
        ' gives (0,0,0,1).
        Dim factor As Double = 1 / Length()
        Dim _X As Double = X * factor
        Dim _Y As Double = Y * factor
        Dim _Z As Double = Z * factor
        Dim _W As Double = W * factor
        Return New Quaternion(_X, _Y, _Z, _W)
    End Function
End Class
