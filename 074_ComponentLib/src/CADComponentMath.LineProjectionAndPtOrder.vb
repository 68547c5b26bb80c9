' What 069 CADIntoLibIxreVik's railing conversion (RailingChangeForm, RailingChange) calls on CADComponentMath and
' OrderClass and the tree lacks; written from those callers.
Imports CadLib

Partial Public Class CADComponentMath
    ''' <summary>
    ''' LineProjectionline with the angle tolerance given (degrees) for the two lines to count as parallel: whether
    ''' they are parallel and the projection of the first onto the second shares more than a point with it.
    ''' </summary>
    Public Shared Function LineProjectionline(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble,
                                              ByVal wuchaAngle As Double) As Boolean
        If Not IsParallel(pt0, pt1, linept0, linept1, wuchaAngle) Then Return False
        Dim dx As Double = linept1.X - linept0.X, dy As Double = linept1.Y - linept0.Y
        Dim len2 As Double = dx * dx + dy * dy
        If len2 = 0 Then Return False
        Dim t0 As Double = ((pt0.X - linept0.X) * dx + (pt0.Y - linept0.Y) * dy) / len2
        Dim t1 As Double = ((pt1.X - linept0.X) * dx + (pt1.Y - linept0.Y) * dy) / len2
        Dim lo As Double = Math.Max(0, Math.Min(t0, t1)), hi As Double = Math.Min(1, Math.Max(t0, t1))
        Return (hi - lo) * Math.Sqrt(len2) > 0.001
    End Function
End Class

Partial Public Class OrderClass
    ''' <summary>PtOrder for the two ends of one line: by Y when it lies within 2 degrees of vertical, by X otherwise.</summary>
    Public Shared Sub PtOrder(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        Global.GraphicsMathLib.ComponentMath.OrderLine(pt1, pt2)
    End Sub
End Class
