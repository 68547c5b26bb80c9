' What 069 CADIntoLibIxreVik's door/window recognition (MCDLogicServe) calls on RebarChange.CADCommGraphyClass and the tree
' lacks: whether two drawing lines meet (TowGrapsIsIntersect) and the two farthest of some points (GetMaxLen2PointByPs);
' written from that caller.
Imports CadLib

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>Whether the two drawing objects meet (078's LayerObjectClass.IsIntersection: a segment of the first
        ''' crosses or runs along an edge of the second).</summary>
        Public Shared Function TowGrapsIsIntersect(ByVal graphy1 As GraphicsBlock, ByVal graphy2 As GraphicsBlock) As Boolean
            Return Global.Func.LayerObjectClass.IsIntersection(graphy1, graphy2)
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
    End Class
End Namespace
