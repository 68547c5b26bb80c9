' Stores a rotation as a quaternion, with X, Y, Z as the vector part and W as the scalar part. It
' can be built from raw components, an axis and angle, two direction vectors, or three basis axes.
' Every constructor calls a Set overload, and each derived overload ends in the four-component
' Set, so near-zero components are always snapped to exactly 0. The operators and Normalize never
' modify their operands; each returns a new instance.
Imports System.Math

Public Class BaseQuaternion
    ''' <summary>
    ''' Components smaller than this in magnitude are stored as 0. The same threshold decides when
    ''' two directions count as parallel or opposite.
    ''' </summary>
    Public Const epsilon As Double = 0.0000001
    Public X As Double = 0
    Public Y As Double = 0
    Public Z As Double = 0
    ''' <summary>
    ''' W defaults to 1, so the parameterless constructor yields the identity (0, 0, 0, 1).
    ''' </summary>
    Public W As Double = 1

    Public Sub New()
    End Sub
    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal w As Double)
        Me.Set(x, y, z, w)
    End Sub
    Public Sub New(axis As BaseVector3, ByVal angle As Double)
        Me.Set(axis, angle)
    End Sub
    Public Sub New(fromVec As BaseVector3, toVec As BaseVector3)
        Me.Set(fromVec, toVec)
    End Sub
    Public Sub New(axisX As BaseVector3, axisY As BaseVector3, axisZ As BaseVector3)
        Me.Set(axisX, axisY, axisZ)
    End Sub
    ''' <summary>
    '''  Sets value based on the given value.加以初始化，舍去小数
    ''' </summary>
    Public Sub [Set](ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal w As Double)
        ' IIf returns Object, which is converted back to Double here; a leftover such as 6e-17
        ' from a cosine becomes exactly 0.
        Me.X = IIf(Math.Abs(x) < epsilon, 0, x)
        Me.Y = IIf(Math.Abs(y) < epsilon, 0, y)
        Me.Z = IIf(Math.Abs(z) < epsilon, 0, z)
        Me.W = IIf(Math.Abs(w) < epsilon, 0, w)
    End Sub
    ''' <summary>
    '''  Sets value to angle and axis rotation.轴角式
    ''' </summary>
    Public Sub [Set](axis As BaseVector3, angle As Double)
        ' Uses the half angle: its cosine becomes W and the axis scaled by its sine fills X, Y, Z.
        ' For axis (0, 0, 1) and angle π, the sine is 1 and the cosine about 6e-17, which snaps to
        ' 0, giving (0, 0, 1, 0). The axis is used as passed, so only a unit axis gives a unit
        ' quaternion.
        Dim b = angle * 0.5
        Dim k = Sin(b)
        Dim z = Cos(b)

        Dim x As Double = axis.X * k
        Dim y As Double = axis.Y * k
        Dim w As Double = axis.Z * k
        Dim k1 As Double = z
        Me.Set(x, y, w, k1)
    End Sub

    ''' <summary>
    '''  Sets value to rotation to point to vec.这个哪里有数学依据啊
    ''' </summary>
    Public Sub [Set](fromVec As BaseVector3, toVec As BaseVector3)
        ' n is the cosine of the angle between the vectors, so their lengths need not be 1. A
        ' zero-length vector makes n NaN, which fails both tests and falls to the last branch.
        Dim a = fromVec.Length
        Dim b = toVec.Length


        Dim n = fromVec.Dot(toVec) / (a * b)

        If Math.Abs(n - 1) < epsilon Then
            Me.Set(BaseVector3.AixsZ, 0)
        ElseIf Math.Abs(n + 1) < epsilon Then
            ' vector a parallel to vector b
            Dim r As BaseVector3 = Nothing
            ' Opposite vectors need a half-turn about any axis perpendicular to fromVec. Crossing
            ' with the coordinate axis on which fromVec is smallest keeps the cross product away
            ' from zero. For fromVec (0, 0, 2), r is (0, 1, 0), the cross product is (-2, 0, 0),
            ' and the result is (-1, 0, 0, 0).
            If Math.Abs(fromVec.X) < Math.Abs(fromVec.Y) Then
                If Math.Abs(fromVec.X) < Math.Abs(fromVec.Z) Then
                    r = New BaseVector3(1, 0, 0)
                Else
                    r = New BaseVector3(0, 0, 1)
                End If
            ElseIf Math.Abs(fromVec.Y) < Math.Abs(fromVec.Z) Then
                r = New BaseVector3(0, 1, 0)
            Else
                r = New BaseVector3(0, 0, 1)
            End If

            r = fromVec.Cross(r)
            r = r.Normalize()
            Me.Set(r.X, r.Y, r.Z, 0)
        Else
            ' vector a and b not parallel
            Dim c = fromVec.Cross(toVec)

            ' The cross product is perpendicular to both vectors, and Acos(n) gives their angle in
            ' [0, π].
            c = c.Normalize()
            Me.Set(c, Math.Acos(n))
        End If

    End Sub

    ''' <summary>
    ''' Reads the three axes as a rotation matrix and converts it to a quaternion.
    ''' </summary>
    Public Sub [Set](axisX As BaseVector3, axisY As BaseVector3, axisZ As BaseVector3)


        Dim Axx As Double = axisX.X
        Dim Axy As Double = axisX.Y
        Dim Axz As Double = axisX.Z

        Dim Ayx As Double = axisY.X
        Dim Ayy As Double = axisY.Y
        Dim Ayz As Double = axisY.Z

        Dim Azx As Double = axisZ.X
        Dim Azy As Double = axisZ.Y
        Dim Azz As Double = axisZ.Z

        ' The branch with the largest of the trace and the three diagonal entries keeps the
        ' divisor S well above zero. For identity axes the trace is 3, S is 4, W is 1, and X, Y, Z
        ' are 0.
        Dim trace As Double = Axx + Ayy + Azz

        If trace > 0 Then
            Dim S As Double = Math.Sqrt(1 + trace) * 2
            Dim _w As Double = 0.25 * S
            Dim _x As Double = (Azy - Ayz) / S
            Dim _y As Double = (Axz - Azx) / S
            Dim _z As Double = (Ayx - Axy) / S
            Me.Set(_x, _y, _z, _w)
        ElseIf Axx > Ayy AndAlso Axx > Azz Then
            Dim S As Double = Math.Sqrt(1 + Axx - Ayy - Azz) * 2
            Dim _w As Double = (Azy - Ayz) / S
            Dim _x As Double = 0.25 * S
            Dim _y As Double = (Axy + Ayx) / S
            Dim _z As Double = (Axz + Azx) / S
            Me.Set(_x, _y, _z, _w)
        ElseIf Ayy > Azz Then
            Dim S As Double = Math.Sqrt(1 + Ayy - Axx - Azz) * 2
            Dim _w As Double = (Axz - Azx) / S
            Dim _x As Double = (Axy + Ayx) / S
            Dim _y As Double = 0.25 * S
            Dim _z As Double = (Ayz + Azy) / S
            Me.Set(_x, _y, _z, _w)
        Else
            Dim S As Double = Math.Sqrt(1 + Azz - Axx - Ayy) * 2
            Dim _w As Double = (Ayx - Axy) / S
            Dim _x As Double = (Axz + Azx) / S
            Dim _y As Double = (Ayz + Azy) / S
            Dim _z As Double = 0.25 * S
            Me.Set(_x, _y, _z, _w)
        End If
    End Sub

    Public Shared Operator +(ByVal a As BaseQuaternion, ByVal b As BaseQuaternion) As BaseQuaternion
        Dim x As Double = a.X + b.X
        Dim y As Double = a.Y + b.Y
        Dim z As Double = a.Z + b.Z
        Dim w As Double = a.W + b.W
        Return New BaseQuaternion(x, y, z, w)
    End Operator

    ''' <summary>
    '''  Sets value from subtracting quaternion B from A
    ''' </summary>
    Public Shared Operator -(ByVal a As BaseQuaternion, ByVal b As BaseQuaternion) As BaseQuaternion

        Dim x As Double = a.X - b.X
        Dim y As Double = a.Y - b.Y
        Dim z As Double = a.Z - b.Z
        Dim w As Double = a.W - b.W

        Return New BaseQuaternion(x, y, z, w)
    End Operator

    ''' <summary>
    '''  Sets value from inverting this quaternion (opposite rotation)
    ''' </summary>
    Public Shared Operator -(ByVal a As BaseQuaternion) As BaseQuaternion
        ' Unary minus returns the inverse (conjugate over squared length), not the negation. For
        ' (0, 0, 0, 2) the squared length is 4, so the result is (0, 0, 0, 0.5). A zero quaternion
        ' divides by zero.
        Dim ls = a.LengthSq()
        Dim x As Double = -a.X / ls
        Dim y As Double = -a.Y / ls
        Dim z As Double = -a.Z / ls
        Dim w As Double = a.W / ls

        Return New BaseQuaternion(x, y, z, w)
    End Operator

    ''' <summary>
    '''  Sets value from multiplying quaternion A by quaternion B.
    ''' </summary>
    Public Shared Operator *(ByVal a As BaseQuaternion, ByVal b As BaseQuaternion) As BaseQuaternion

        ' from wikipedia
        Dim x As Double = a.X * b.W + a.W * b.X + a.Y * b.Z - a.Z * b.Y
        ' The Hamilton product is not commutative, so a * b and b * a generally differ.
        Dim y As Double = a.Y * b.W + a.W * b.Y + a.Z * b.X - a.X * b.Z
        Dim z As Double = a.Z * b.W + a.W * b.Z + a.X * b.Y - a.Y * b.X
        Dim w As Double = a.W * b.W - a.X * b.X - a.Y * b.Y - a.Z * b.Z

        Return New BaseQuaternion(x, y, z, w)
    End Operator

    ''' <summary>
    '''  Sets value from dividing quaternion A by quaternion B.
    ''' </summary>
    Public Shared Operator /(ByVal a As BaseQuaternion, ByVal b As BaseQuaternion) As BaseQuaternion

        ' Multiplies by the inverse from unary minus, so a zero b divides by zero.
        Return a * -b
    End Operator

    ''' <summary>
    '''  Sets value from scaling this quaternion by the given value.
    ''' </summary>
    Public Shared Operator /(ByVal a As BaseQuaternion, ByVal b As Double) As BaseQuaternion
        Dim x As Double = a.X / b
        Dim y As Double = a.Y / b
        Dim z As Double = a.Z / b
        Dim w As Double = a.W / b
        Return New BaseQuaternion(x, y, z, w)
    End Operator

    Public Function Dot(ByVal v As BaseQuaternion) As Object
        ' The sum is returned as Object, so callers must convert it back to Double.
        Return X * v.X + Y * v.Y + Z * v.Z + W * v.W
    End Function

    ''' <summary>
    '''  Sets value to the square of the magnitude of this quaternion.
    ''' </summary>
    Public Function LengthSq() As Double
        Return X * X + Y * Y + Z * Z + W * W
    End Function

    ''' <summary>
    '''  Returns the magnitude of this quaternion.
    ''' </summary>
    Public Function Length() As Double
        Return Math.Sqrt(X * X + Y * Y + Z * Z + W * W)
    End Function

    ''' <summary>
    '''  Normalizes this quaternion's values to a magnitude equal to one (a unit Quaternion), creating a unit Quaternion.
    ''' </summary>
    Public Function Normalize() As BaseQuaternion
        ' from lab6 of nehe.gamedev.net

        Dim l = 1 / Me.Length
        ' Scaling by the reciprocal length gives a new unit quaternion and leaves this one
        ' unchanged.
        Dim x As Double = Me.X * l
        Dim y As Double = Me.Y * l
        Dim z As Double = Me.Z * l
        Dim k As Double = Me.W * l
        Return New BaseQuaternion(x, y, z, k)
    End Function
End Class
