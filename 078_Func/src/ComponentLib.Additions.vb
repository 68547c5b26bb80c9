' Written from the callers in the component library (074): members of these classes that it uses and the first commit
' does not hold.

Partial Public Class ComponentMath
    ''' <summary>The shortest distance from pt to the box mbr; 0 when pt lies in it.</summary>
    Public Shared Function PtToMbrMinlen(ByVal pt As CadLib.PointDouble, ByVal mbr As CadLib.MBRVar) As Double
        Dim dx As Double = Math.Max(Math.Max(mbr.XMin - pt.X, 0), pt.X - mbr.XMax)
        Dim dy As Double = Math.Max(Math.Max(mbr.YMin - pt.Y, 0), pt.Y - mbr.YMax)
        Return Math.Sqrt(dx * dx + dy * dy)
    End Function

    ''' <summary>
    ''' The shortest distance from the segment pt1-pt2 to the box mbr: 0 when it reaches into the box, else the
    ''' least of its ends' distances to the box and the box corners' distances to it.
    ''' </summary>
    Public Shared Function GetLineToMbrMinLength(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal mbr As CadLib.MBRVar) As Double
        Dim corners() As CadLib.PointDouble = {New CadLib.PointDouble(mbr.XMin, mbr.YMin), New CadLib.PointDouble(mbr.XMax, mbr.YMin),
                                              New CadLib.PointDouble(mbr.XMax, mbr.YMax), New CadLib.PointDouble(mbr.XMin, mbr.YMax)}
        If PtToMbrMinlen(pt1, mbr) = 0 OrElse PtToMbrMinlen(pt2, mbr) = 0 Then Return 0
        For i As Integer = 0 To 3
            If SegmentsCross(pt1, pt2, corners(i), corners((i + 1) Mod 4)) Then Return 0
        Next
        Dim best As Double = Math.Min(PtToMbrMinlen(pt1, mbr), PtToMbrMinlen(pt2, mbr))
        For Each c As CadLib.PointDouble In corners
            best = Math.Min(best, PtToSegment(c, pt1, pt2))
        Next
        Return best
    End Function

    Private Shared Function PtToSegment(ByVal p As CadLib.PointDouble, ByVal a As CadLib.PointDouble, ByVal b As CadLib.PointDouble) As Double
        Dim vx As Double = b.X - a.X, vy As Double = b.Y - a.Y
        Dim len2 As Double = vx * vx + vy * vy
        Dim t As Double = If(len2 = 0, 0, ((p.X - a.X) * vx + (p.Y - a.Y) * vy) / len2)
        t = Math.Max(0, Math.Min(1, t))
        Dim dx As Double = a.X + t * vx - p.X, dy As Double = a.Y + t * vy - p.Y
        Return Math.Sqrt(dx * dx + dy * dy)
    End Function

    Private Shared Function SegmentsCross(ByVal a As CadLib.PointDouble, ByVal b As CadLib.PointDouble, ByVal c As CadLib.PointDouble, ByVal d As CadLib.PointDouble) As Boolean
        Dim d1 As Double = (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)
        Dim d2 As Double = (b.X - a.X) * (d.Y - a.Y) - (b.Y - a.Y) * (d.X - a.X)
        Dim d3 As Double = (d.X - c.X) * (a.Y - c.Y) - (d.Y - c.Y) * (a.X - c.X)
        Dim d4 As Double = (d.X - c.X) * (b.Y - c.Y) - (d.Y - c.Y) * (b.X - c.X)
        Return d1 * d2 <= 0 AndAlso d3 * d4 <= 0
    End Function
End Class

Partial Public Class PaperClass
    ''' <summary>
    ''' The paper types (prj_paper_type ids) as the component library names them: the column plan (柱网平面图), the
    ''' structural plan with the beams and slabs (结构平面图) and the building plan with walls, openings,
    ''' foundations and finishes (建筑平面图), in the order the program lists them.
    ''' </summary>
    Public Enum enum_propaper
        ZHU = 1
        Liang = 2
        kuang = 3
    End Enum
End Class
