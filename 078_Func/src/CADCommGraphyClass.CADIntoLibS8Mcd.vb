' What 069 CADIntoLibIxreVik's door/window recognition (MCDLogicServe) calls on RebarChange.CADCommGraphyClass and the tree
' lacks: whether two drawing lines meet (TowGrapsIsIntersect) and the two farthest of some points (GetMaxLen2PointByPs);
' written from that caller. The tolerance 1 (drawing units) is chosen here.
Imports CadLib

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>
        ''' Whether the two drawing objects meet: a segment of one crosses or touches (within 1) a segment of the other. A
        ''' polyline gives its segments, any other object the segment between its two ends.
        ''' </summary>
        Public Shared Function TowGrapsIsIntersect(ByVal graphy1 As GraphicsBlock, ByVal graphy2 As GraphicsBlock) As Boolean
            If graphy1 Is Nothing OrElse graphy2 Is Nothing Then Return False
            For Each s1 In Segments(graphy1)
                For Each s2 In Segments(graphy2)
                    If SegmentsMeet(s1(0), s1(1), s2(0), s2(1), 1) Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>The two points of ps that lie farthest apart, in the order they stand in ps.</summary>
        Public Shared Function GetMaxLen2PointByPs(ByVal ps() As PointDouble) As PointDouble()
            If ps Is Nothing OrElse ps.Length < 2 Then Return ps
            Dim a As Integer = 0, b As Integer = 1, best As Double = -1
            For i As Integer = 0 To ps.Length - 2
                For j As Integer = i + 1 To ps.Length - 1
                    Dim d As Double = (ps(i).X - ps(j).X) ^ 2 + (ps(i).Y - ps(j).Y) ^ 2
                    If d > best Then best = d : a = i : b = j
                Next
            Next
            Return New PointDouble() {ps(a), ps(b)}
        End Function

        Private Shared Function Segments(ByVal graphy As GraphicsBlock) As List(Of PointDouble())
            Dim result As New List(Of PointDouble())
            Dim poly = TryCast(graphy, PolyLineBlock)
            If poly IsNot Nothing AndAlso poly.ps IsNot Nothing AndAlso poly.ps.Length >= 2 Then
                For i As Integer = 0 To poly.ps.Length - 2
                    result.Add(New PointDouble() {poly.ps(i), poly.ps(i + 1)})
                Next
            Else
                Dim s As New PointDouble, e As New PointDouble
                graphy.GetBegEndPoint(s, e)
                result.Add(New PointDouble() {s, e})
            End If
            Return result
        End Function

        ''' <summary>Whether segments a-b and c-d cross, or come within the tolerance of each other.</summary>
        Private Shared Function SegmentsMeet(ByVal a As PointDouble, ByVal b As PointDouble, ByVal c As PointDouble, ByVal d As PointDouble, ByVal tolerance As Double) As Boolean
            Dim d1 As Double = Cross(c, d, a), d2 As Double = Cross(c, d, b)
            Dim d3 As Double = Cross(a, b, c), d4 As Double = Cross(a, b, d)
            If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then Return True
            Return PtToSegment(a, c, d) <= tolerance OrElse PtToSegment(b, c, d) <= tolerance OrElse
                   PtToSegment(c, a, b) <= tolerance OrElse PtToSegment(d, a, b) <= tolerance
        End Function

        Private Shared Function Cross(ByVal o As PointDouble, ByVal p As PointDouble, ByVal q As PointDouble) As Double
            Return (p.X - o.X) * (q.Y - o.Y) - (p.Y - o.Y) * (q.X - o.X)
        End Function

        Private Shared Function PtToSegment(ByVal p As PointDouble, ByVal a As PointDouble, ByVal b As PointDouble) As Double
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim len2 As Double = dx * dx + dy * dy
            Dim t As Double = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2)))
            Return Math.Sqrt((p.X - a.X - t * dx) ^ 2 + (p.Y - a.Y - t * dy) ^ 2)
        End Function
    End Class
End Namespace
