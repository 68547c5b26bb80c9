' What 069 CADIntoLibIxreVik's cable tray conversion (CableTrayChange, CableTrayChangeForm) calls on CADComponentMath and
' RebarChange.UnionGraphyClass, and the tree lacks; written from those callers.
Imports CadLib

Partial Public Class CADComponentMath
    ''' <summary>Whether two angles (degrees) are at right angles to each other, within the tolerance (degrees).</summary>
    Public Shared Function IsVerticalAngle(ByVal angle1 As Double, ByVal angle2 As Double, ByVal wuchaAngle As Double) As Boolean
        Dim diff As Double = Math.Abs(angle1 - angle2) Mod 180
        Return Math.Abs(diff - 90) <= wuchaAngle
    End Function

    ''' <summary>
    ''' Whether the two lines lie on one another: both ends of the second within the tolerance of the first's line, and
    ''' the two sharing a stretch of it.
    ''' </summary>
    Public Shared Function IsOverLineGraphy(ByVal line1 As PolyLineBlock, ByVal line2 As PolyLineBlock, ByVal tolerance As Double) As Boolean
        If line1 Is Nothing OrElse line2 Is Nothing Then Return False
        Dim a As New PointDouble, b As New PointDouble, c As New PointDouble, d As New PointDouble
        line1.GetBegEndPoint(a, b)
        line2.GetBegEndPoint(c, d)
        Dim len As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
        If len = 0 Then Return False
        Dim ux As Double = (b.X - a.X) / len, uy As Double = (b.Y - a.Y) / len
        ' distances of the second line's ends from the first's line, and where they fall along it
        If Math.Abs((c.X - a.X) * uy - (c.Y - a.Y) * ux) > tolerance OrElse Math.Abs((d.X - a.X) * uy - (d.Y - a.Y) * ux) > tolerance Then Return False
        Dim t1 As Double = (c.X - a.X) * ux + (c.Y - a.Y) * uy, t2 As Double = (d.X - a.X) * ux + (d.Y - a.Y) * uy
        Return Math.Min(len, Math.Max(t1, t2)) - Math.Max(0, Math.Min(t1, t2)) > tolerance
    End Function

    ''' <summary>
    ''' Whether two lines are parallel (within the angle, degrees) and face each other: the projection of the shorter
    ''' onto the longer covers more than the ratio (0 to 1) of the shorter.
    ''' </summary>
    Public Shared Function CalcProjectTwoLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal pt4 As PointDouble,
                                              ByVal ratio As Double, ByVal wuchaAngle As Double) As Boolean
        If Not IsParallel(pt1, pt2, pt3, pt4, wuchaAngle) Then Return False
        Dim len1 As Double = Math.Sqrt((pt2.X - pt1.X) ^ 2 + (pt2.Y - pt1.Y) ^ 2), len2 As Double = Math.Sqrt((pt4.X - pt3.X) ^ 2 + (pt4.Y - pt3.Y) ^ 2)
        If len1 = 0 OrElse len2 = 0 Then Return False
        Dim a As PointDouble = pt1, b As PointDouble = pt2, c As PointDouble = pt3, d As PointDouble = pt4, len As Double = len1
        If len2 > len1 Then
            a = pt3 : b = pt4 : c = pt1 : d = pt2 : len = len2
        End If
        Dim ux As Double = (b.X - a.X) / len, uy As Double = (b.Y - a.Y) / len
        Dim t1 As Double = (c.X - a.X) * ux + (c.Y - a.Y) * uy, t2 As Double = (d.X - a.X) * ux + (d.Y - a.Y) * uy
        Dim overlap As Double = Math.Min(len, Math.Max(t1, t2)) - Math.Max(0, Math.Min(t1, t2))
        Return overlap > ratio * Math.Min(len1, len2)
    End Function
End Class

Namespace Global.RebarChange
    ''' <summary>
    ''' Joins the drawing objects that touch into groups: the objects of the shared quadtree (graphyQuadTree, set
    ''' before the call), each group the objects reached from one another through crossings or shared ends.
    ''' </summary>
    Public Class UnionGraphyClass
        Public Shared graphyQuadTree As Global.GraphicsMathLib.QuadTreeClass

        ''' <summary>The groups, each under the id of its first object. (The one caller passes False; the flag, the
        ''' other version's option, is not read.)</summary>
        Public Shared Function UnionGraphys(ByVal flag As Boolean) As Dictionary(Of Integer, List(Of GraphicsBlock))
            Dim groups As New Dictionary(Of Integer, List(Of GraphicsBlock))
            If graphyQuadTree Is Nothing Then Return groups
            Dim all As Dictionary(Of Integer, GraphicsBlock) = graphyQuadTree.GetAllGraphy()
            Dim done As New HashSet(Of Integer)
            For Each id As Integer In all.Keys.OrderBy(Function(k) k)
                If done.Contains(id) Then Continue For
                Dim group As New List(Of GraphicsBlock)
                Dim todo As New Stack(Of Integer)
                todo.Push(id)
                done.Add(id)
                While todo.Count > 0
                    Dim cur As Integer = todo.Pop()
                    group.Add(all(cur))
                    Dim box As New MBRDoubleVar
                    box.SetValue(all(cur).DblMbr)
                    box.XMin -= 1 : box.YMin -= 1 : box.XMax += 1 : box.YMax += 1
                    For Each other As Integer In graphyQuadTree.GetIdListByMBR(box)
                        If done.Contains(other) Then Continue For
                        If Not Global.Func.LayerObjectClass.IsIntersection(all(cur), all(other)) Then Continue For
                        done.Add(other)
                        todo.Push(other)
                    Next
                End While
                groups.Add(id, group)
            Next
            Return groups
        End Function
    End Class
End Namespace

' What 069's duct conversion (DuctChange, DuctChangeForm) calls on CADComponentMath and OrderClass, and the tree lacks;
' written from those callers.
Partial Public Class CADComponentMath
    ''' <summary>How IsOnTheSameLine compares two lines: ZhiXian, as straight lines.</summary>
    Public Enum OnTheSameLineType
        ZhiXian
    End Enum

    ''' <summary>Whether the second line lies on the first (both its ends within the tolerance of the first, end to end).</summary>
    Public Shared Function IsLineOnLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal pt4 As PointDouble, ByVal tolerance As Double) As Boolean
        Return PointToSegment(pt3, pt1, pt2) <= tolerance AndAlso PointToSegment(pt4, pt1, pt2) <= tolerance
    End Function

    ''' <summary>Whether the point, dropped square onto the line, lands on it (within the tolerance past its ends).</summary>
    Public Shared Function PintProjectionline(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal tolerance As Double) As Boolean
        Dim len As Double = Math.Sqrt((linept2.X - linept1.X) ^ 2 + (linept2.Y - linept1.Y) ^ 2)
        If len = 0 Then Return False
        Dim t As Double = ((pt.X - linept1.X) * (linept2.X - linept1.X) + (pt.Y - linept1.Y) * (linept2.Y - linept1.Y)) / len
        Return t >= -tolerance AndAlso t <= len + tolerance
    End Function

    ''' <summary>Whether the two lines lie on one straight line: both ends of the second within the tolerance of the
    ''' first's line.</summary>
    Public Shared Function IsOnTheSameLine(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble,
                                           ByVal tolerance As Double, ByVal type As OnTheSameLineType) As Boolean
        Dim len As Double = Math.Sqrt((pt1.X - pt0.X) ^ 2 + (pt1.Y - pt0.Y) ^ 2)
        If len = 0 Then Return False
        Dim ux As Double = (pt1.X - pt0.X) / len, uy As Double = (pt1.Y - pt0.Y) / len
        Return Math.Abs((linept0.X - pt0.X) * uy - (linept0.Y - pt0.Y) * ux) <= tolerance AndAlso
               Math.Abs((linept1.X - pt0.X) * uy - (linept1.Y - pt0.Y) * ux) <= tolerance
    End Function

    Friend Shared Function PointToSegment(ByVal p As PointDouble, ByVal a As PointDouble, ByVal b As PointDouble) As Double
        Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
        Dim len2 As Double = dx * dx + dy * dy
        Dim t As Double = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2)))
        Return Math.Sqrt((p.X - a.X - t * dx) ^ 2 + (p.Y - a.Y - t * dy) ^ 2)
    End Function
End Class

Partial Public Class OrderClass
    ''' <summary>PtOrder with the angle tolerance given (degrees): the points in order along the line of the first two,
    ''' upwards when it is within the tolerance of vertical, else from the left.</summary>
    Public Shared Sub PtOrder(ByRef pt() As PointDouble, ByVal wuchaAngle As Double)
        If pt Is Nothing OrElse pt.Length < 2 Then Exit Sub
        Dim angle As Double = Func.ComponentMath.GetLineAngle(pt(0), pt(1))
        Dim vertical As Boolean = Math.Abs(angle - 90) < wuchaAngle OrElse Math.Abs(angle - 270) < wuchaAngle
        pt = If(vertical, pt.OrderBy(Function(p) p.Y).ToArray(), pt.OrderBy(Function(p) p.X).ToArray())
    End Sub

    ''' <summary>Puts the lines in order of their lower left ends (by X, then by Y).</summary>
    Public Shared Sub LineSort(ByRef lines As List(Of GraphicsBlock))
        If lines Is Nothing Then Exit Sub
        lines = lines.OrderBy(Function(l) LowerLeft(l).X).ThenBy(Function(l) LowerLeft(l).Y).ToList()
    End Sub

    Private Shared Function LowerLeft(ByVal line As GraphicsBlock) As PointDouble
        Dim s As New PointDouble, e As New PointDouble
        line.GetBegEndPoint(s, e)
        Return If(s.X < e.X OrElse (s.X = e.X AndAlso s.Y <= e.Y), s, e)
    End Function
End Class
