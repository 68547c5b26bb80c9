' Rotates a point about the Z axis by an angle in radians, through a 4x3 matrix kept in shared
' fields. Each call first resets that matrix to identity with Init, so no earlier rotation carries
' over.
Imports CXSolidClass
Public Class MeMatrix
    Private Shared _11, _12, _13 As Double
    Private Shared _21, _22, _23 As Double
    Private Shared _31, _32, _33 As Double
    Private Shared _41, _42, _43 As Double
    Public Sub New()

    End Sub
    Public Shared Sub Init()
        _11 = 1 : _12 = 0 : _13 = 0
        _21 = 0 : _22 = 1 : _23 = 0
        _31 = 0 : _32 = 0 : _33 = 1
        _41 = 0 : _42 = 0 : _43 = 0
    End Sub

    Public Shared Function MatrixRotationOnZ(ByVal v As CxXYZ, ByVal Angle As Double) As CxXYZ
        MatrixRotationOnZ = Nothing
        Init()
        _11 = Math.Cos(Angle)
        _12 = Math.Sin(Angle)
        _21 = -Math.Sin(Angle)
        _22 = Math.Cos(Angle)
        ' The row vector times the matrix gives x' = x·cos − y·sin and y' = x·sin + y·cos. For
        ' example, (1,0,0) at π/2 becomes about (0,1,0), a counterclockwise turn.
        Dim xx As Double = v.X * _11 + v.Y * _21 + v.Z * _31
        Dim yy As Double = v.X * _12 + v.Y * _22 + v.Z * _32
        Dim zz As Double = v.X * _13 + v.Y * _23 + v.Z * _33
        MatrixRotationOnZ = New CxXYZ(xx, yy, zz)
    End Function
End Class
