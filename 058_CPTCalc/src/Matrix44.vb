''' <summary>
''' Holds sixteen Double values as public fields m00 through m33, ordered first digit then second;
''' the constructor takes its sixteen arguments in that same order (m00, m01, m02, m03, m10, …) and
''' copies each one unchecked into the field of the same name.
''' </summary>
Public Class Matrix44
    Public m00 As Double, m01 As Double, m02 As Double, m03 As Double
    Public m10 As Double, m11 As Double, m12 As Double, m13 As Double
    Public m20 As Double, m21 As Double, m22 As Double, m23 As Double
    Public m30 As Double, m31 As Double, m32 As Double, m33 As Double
    Sub New(ByVal m00 As Double, ByVal m01 As Double, ByVal m02 As Double, ByVal m03 As Double, ByVal m10 As Double, ByVal m11 As Double, ByVal m12 As Double, ByVal m13 As Double, ByVal m20 As Double, ByVal m21 As Double, ByVal m22 As Double, ByVal m23 As Double, ByVal m30 As Double, ByVal m31 As Double, ByVal m32 As Double, ByVal m33 As Double)
        Me.m00 = m00
        Me.m01 = m01
        Me.m02 = m02
        Me.m03 = m03
        Me.m10 = m10
        Me.m11 = m11
        Me.m12 = m12
        Me.m13 = m13
        Me.m20 = m20
        Me.m21 = m21
        Me.m22 = m22
        Me.m23 = m23
        Me.m30 = m30
        Me.m31 = m31
        Me.m32 = m32
        Me.m33 = m33
    End Sub
End Class
