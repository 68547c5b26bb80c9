Imports Autodesk.Revit.DB

''' <summary>
''' Row-vector convention: [X Y Z] is multiplied from the left, so each result component comes from
''' one column of the 3x3 part.
''' </summary>
Public Class MeMatrix
    ' Согласно книге 3D Math Primer for Graphics and Game Development

    ' Умножение матриц [4x3] x [4x3]
    ' |-----------------------------------------------------------------------------------------------------------------------------------------|
    ' | (a1*m1+b1*m4+c1*m7) | (a1*m2+b1*m5+c1*m8) | (a1*m3+b1*m6+c1*m9) | a1*m10+b1*m13+c1*m16+d1 | (a2*m1+b2*m4+c2*m7) | (a2*m2+b2*m5+c2*m8) |
    ' | (a2*m3+b2*m6+c2*m9) | a2*m10+b2*m13+c2*m16+d2 | (a3*m1+b3*m4+c3*m7) | (a3*m2+b3*m5+c3*m8) | (a3*m3+b3*m6+c3*m9) | a3*m10+b3*m13+c3*m16+d3 |
    ' | (a4*m1+b4*m4+c4*m7) | (a4*m2+b4*m5+c4*m8) | (a4*m3+b4*m6+c4*m9) | a4*m10+b4*m13+c4*m16+d4 |
    ' |-----------------------------------------------------------------------------------------------------------------------------------------|

    '          X   [ m1  m2  m3 ]
    '          Y   [ m4  m5  m6 ]
    '          Z   [ m7  m8  m9 ]
    '  [X Y Z 1]   [m10 m13 m16]  =  X*m1+Y*m4+Z*m7+m10     X*m2+Y*m5+Z*m8+m13        X*m3+Y*m6+Z*m9+m16      1

    ' --------------------------------------------------------------------------------------------
    ' - VectorTransform
    ' --------------------------------------------------------------------------------------------
    Private Shared _11 As Double ' m1
    Private Shared _12 As Double ' m2
    Private Shared _13 As Double ' m3
    Private Shared _21 As Double ' m4
    Private Shared _22 As Double ' m5
    Private Shared _23 As Double ' m6
    Private Shared _31 As Double ' m7
    Private Shared _32 As Double ' m8
    Private Shared _33 As Double ' m9
    Private Shared _41 As Double ' m10
    Private Shared _42 As Double ' m13
    Private Shared _43 As Double ' m16

    ' --------------------------------------------------------------------------------------------
    ' - Init
    ' --------------------------------------------------------------------------------------------
    Public Shared Sub Init()
        _11 = 1
        _12 = 0
        _13 = 0

        _21 = 0
        _22 = 1
        _23 = 0

        _31 = 0
        _32 = 0
        _33 = 1

        _41 = 0
        _42 = 0
        _43 = 0
    End Sub

    ' --------------------------------------------------------------------------------------------
    ' - MatrixRotationOnZ
    ' --------------------------------------------------------------------------------------------
    Public Shared Function MatrixRotationOnZ(ByVal v As XYZ, _
                                             ByVal Angle As Double) As XYZ
        Dim VectorXYZ As XYZ = Nothing
        ' Reset to identity first, because the fields are Shared and would otherwise keep entries
        ' from an earlier call.
        Init()

        ' Angle is in radians. x' = x*cos - y*sin and y' = x*sin + y*cos, a counterclockwise turn
        ' seen from +Z. For example, (1,0,0) at Pi/2 gives about (0,1,0).
        _11 = Math.Cos(Angle)
        _12 = Math.Sin(Angle)
        _21 = -(Math.Sin(Angle))
        _22 = Math.Cos(Angle)

        ' The row _41.._43 is never added, so the turn is about the origin and Z passes through
        ' unchanged.
        Dim m_10 As Double = v.X * _11 + v.Y * _21 + v.Z * _31
        Dim m_13 As Double = v.X * _12 + v.Y * _22 + v.Z * _32
        Dim m_16 As Double = v.X * _13 + v.Y * _23 + v.Z * _33

        VectorXYZ = New XYZ(m_10, m_13, m_16)
        Return VectorXYZ
    End Function
End Class
