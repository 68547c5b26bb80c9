' What 069 CADIntoLibIxreVik's wall conversion (wallChangleClass) reads of the conversion library's structures and
' helpers and the tree lacks: the name and id of a recognised wall (Wall, WallArc), the wall line that it joins
' (RebarChange.PublicClass.WallLineShape), the ordering of those lines (OrderClass.WallLineSort) and the line and box
' tests it calls on CADComponentMath; written from that caller.
Imports CadLib

Partial Public Structure Wall
    ''' <summary>The id of the wall in the preview list.</summary>
    Dim id As Integer
    ''' <summary>The name read from the drawing's wall label ("" while none is found).</summary>
    Dim wallname As String
End Structure

Partial Public Structure WallArc
    ''' <summary>The id of the arc wall in the preview list.</summary>
    Dim id As Integer
    ''' <summary>The name read from the drawing's wall label.</summary>
    Dim wallName As String
End Structure

Namespace Global.RebarChange
    Public Class PublicClass
        ''' <summary>One wall line, its ends in order (PtOrder).</summary>
        Public Structure WallLineShape
            Dim Pt1 As PointDouble
            Dim pt2 As PointDouble
        End Structure
    End Class
End Namespace

Partial Public Class OrderClass
    ''' <summary>
    ''' Puts the wall lines (RebarChange.PublicClass.WallLineShape) of one straight line in order of their first ends:
    ''' upwards when the line runs within 2 degrees of vertical, else from the left.
    ''' </summary>
    Public Shared Sub WallLineSort(ByRef lines As ArrayList)
        If lines Is Nothing OrElse lines.Count < 2 Then Exit Sub
        Dim items As List(Of RebarChange.PublicClass.WallLineShape) = lines.Cast(Of RebarChange.PublicClass.WallLineShape)().ToList()
        Dim angle As Double = Func.ComponentMath.GetLineAngle(items(0).Pt1, items(0).pt2)
        Dim vertical As Boolean = Math.Abs(angle - 90) < 2 OrElse Math.Abs(angle - 270) < 2
        items = If(vertical, items.OrderBy(Function(l) l.Pt1.Y).ToList(), items.OrderBy(Function(l) l.Pt1.X).ToList())
        lines = New ArrayList(items)
    End Sub
End Class

Partial Public Class CADComponentMath
    ''' <summary>Whether the point lies in the box (edges included).</summary>
    Public Shared Function IsPtOnMbr(ByVal mbr As MBRDoubleVar, ByVal pt As PointDouble) As Boolean
        If mbr Is Nothing Then Return False
        Return pt.X >= mbr.XMin AndAlso pt.X <= mbr.XMax AndAlso pt.Y >= mbr.YMin AndAlso pt.Y <= mbr.YMax
    End Function

    ''' <summary>
    ''' Whether the first line lies on the second whatever their lengths: both ends of the first within 1 of the
    ''' second's straight line, and the two sharing a stretch of it.
    ''' </summary>
    Public Shared Function IsLineOnLineNonlength(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal pt4 As PointDouble) As Boolean
        Dim len As Double = Math.Sqrt((pt4.X - pt3.X) ^ 2 + (pt4.Y - pt3.Y) ^ 2)
        If len = 0 Then Return False
        Dim ux As Double = (pt4.X - pt3.X) / len, uy As Double = (pt4.Y - pt3.Y) / len
        If Math.Abs((pt1.X - pt3.X) * uy - (pt1.Y - pt3.Y) * ux) > 1 OrElse Math.Abs((pt2.X - pt3.X) * uy - (pt2.Y - pt3.Y) * ux) > 1 Then Return False
        Dim t1 As Double = (pt1.X - pt3.X) * ux + (pt1.Y - pt3.Y) * uy, t2 As Double = (pt2.X - pt3.X) * ux + (pt2.Y - pt3.Y) * uy
        Return Math.Min(len, Math.Max(t1, t2)) - Math.Max(0, Math.Min(t1, t2)) > 0
    End Function
End Class
