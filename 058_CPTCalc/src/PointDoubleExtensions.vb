' Treats PointDouble values as 2D vectors, building new points for sums and differences and plain
' Doubles for dot, cross and magnitude.
Imports CadLib

Public Module PointDoubleExtensions

    Public Function Add(a As PointDouble, b As PointDouble) As PointDouble
        Return New PointDouble(a.X + b.X, a.Y + b.Y)
    End Function

    Public Function [Sub](a As PointDouble, b As PointDouble) As PointDouble
        Return New PointDouble(a.X - b.X, a.Y - b.Y)
    End Function

    Public Function Dot(a As PointDouble, b As PointDouble) As Double
        Return a.X * b.X + a.Y * b.Y
    End Function

    ''' <summary>
    ''' Z component of the 3D cross product: (1,0) with (0,1) gives 1, and swapping them gives -1.
    ''' </summary>
    Public Function Cross(a As PointDouble, b As PointDouble) As Double
        Return a.X * b.Y - a.Y * b.X
    End Function


    Public Function lenght(a As PointDouble) As Double
        Return Math.Sqrt(a.X * a.X + a.Y * a.Y)
    End Function
End Module
