' What 013 DigitalModelingLib calls on CADComponentMath (its RebarChange library) and the class lacks, written from
' that call.
Imports CadLib

Partial Public Class CADComponentMath
    ''' <summary>The middle point of the line from pt1 to pt2.</summary>
    Public Shared Function GetCenterPtByLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PointDouble
        Return New PointDouble((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
    End Function
End Class
