' What 069 CADIntoLibIxreVik's door/window conversion (ChangleMCDForm joining the pieces of a label, MCDLogicServe ordering
' the lines and arcs of an opening) calls on OrderClass and the tree lacks; written from those callers. The tolerance 1
' (drawing units) is chosen here.
Imports CadLib

Partial Public Class OrderClass
    ''' <summary>
    ''' Whether pt1 comes after pt2 in reading order: farther right (by more than 1), or, standing above one another
    ''' (X within 1), higher up.
    ''' </summary>
    Public Shared Function ComparePt(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Boolean
        If Math.Abs(pt1.X - pt2.X) > 1 Then Return pt1.X > pt2.X
        Return pt1.Y > pt2.Y
    End Function

    ''' <summary>Puts the arcs (RebarChange.ArcType) in order of their radius, smallest first.</summary>
    Public Shared Sub ArcSort(ByRef arcs As ArrayList)
        If arcs Is Nothing OrElse arcs.Count < 2 Then Exit Sub
        Dim sorted = arcs.Cast(Of Global.RebarChange.ArcType)().OrderBy(Function(a) a.Radius).ToList()
        arcs.Clear()
        For Each a In sorted
            arcs.Add(a)
        Next
    End Sub

    ''' <summary>
    ''' Puts lines (RebarChange.LineType) that run side by side in order: across the first line's direction (taken as
    ''' PtOrder keeps it: upwards for near-vertical lines, else from the left), by their offset to its left, so that for a
    ''' level line the lowest comes first; lines on one line (within 1 of each other) along it.
    ''' </summary>
    Public Shared Sub LineSort(ByRef lines As ArrayList)
        If lines Is Nothing OrElse lines.Count < 2 Then Exit Sub
        Dim first As Global.RebarChange.LineType = CType(lines(0), Global.RebarChange.LineType)
        Dim p1 As PointDouble = first.Pt1, p2 As PointDouble = first.Pt2
        PtOrder(p1, p2)
        Dim dx As Double = p2.X - p1.X, dy As Double = p2.Y - p1.Y
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy)
        If len = 0 Then Exit Sub
        dx /= len : dy /= len
        Dim across = Function(l As Global.RebarChange.LineType) l.Pt1.Y * dx - l.Pt1.X * dy
        Dim along = Function(l As Global.RebarChange.LineType) Math.Min(l.Pt1.X * dx + l.Pt1.Y * dy, l.Pt2.X * dx + l.Pt2.Y * dy)
        Dim list As New List(Of Global.RebarChange.LineType)
        For Each l As Global.RebarChange.LineType In lines
            Dim k As Integer = list.Count
            While k > 0
                Dim prev = list(k - 1)
                Dim d As Double = across(prev) - across(l)
                If d > 1 OrElse (Math.Abs(d) <= 1 AndAlso along(prev) > along(l)) Then k -= 1 Else Exit While
            End While
            list.Insert(k, l)
        Next
        lines.Clear()
        For Each l In list
            lines.Add(l)
        Next
    End Sub
End Class
