' CADComponentMath.IsLineOverLine, which 069 CADIntoLibIxreVik's area cut (LaneCut) calls and the tree lacks; written from
' that caller.
Imports CadLib

Partial Public Class CADComponentMath
    ''' <summary>Whether the two segments lie on one line and share a stretch of it (Func.ComponentMath.GetOverLineLen).</summary>
    Public Shared Function IsLineOverLine(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean
        Return Func.ComponentMath.GetOverLineLen(line1pt1, line1pt2, line2pt1, line2pt2) > 0
    End Function
End Class
