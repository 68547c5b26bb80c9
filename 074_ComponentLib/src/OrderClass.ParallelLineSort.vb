' What 069 CADIntoLibIxreVik's axis conversion (AxisChangeClass, its grid dimensions) calls on OrderClass and
' the tree lacks; written from that caller.
Imports CadLib

Partial Public Class OrderClass
    ''' <summary>
    ''' Puts parallel lines (RebarChange.LineType) in their order across their direction: by the distance of each line's
    ''' first point from the first line's, measured at right angles to the first line, smallest first.
    ''' </summary>
    Public Shared Sub ParallelLineSort(ByRef lines As ArrayList)
        If lines Is Nothing OrElse lines.Count < 2 Then Return
        Dim first As Global.RebarChange.LineType = CType(lines(0), Global.RebarChange.LineType)
        Dim dx As Double = first.Pt2.X - first.Pt1.X, dy As Double = first.Pt2.Y - first.Pt1.Y
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy)
        If len = 0 Then Return
        Dim nx As Double = -dy / len, ny As Double = dx / len
        Dim sorted = lines.Cast(Of Global.RebarChange.LineType)().OrderBy(Function(l) l.Pt1.X * nx + l.Pt1.Y * ny).ToList()
        lines.Clear()
        For Each l In sorted
            lines.Add(l)
        Next
    End Sub
End Class
