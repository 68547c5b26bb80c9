Imports CadLib
Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' Draws one of eight fixed line patterns at offset (leftx, lefty). The pattern is chosen only
    ''' by whether each of size2, size3 and size5 is zero; their magnitudes are never used. Every x
    ''' is a fraction of length and every y a fraction of width, so the figure scales with those
    ''' fields. For example, with length = 480 and width = 240 the x stops are 1/48 = 10, 1/16 = 30,
    ''' 13/48 = 130 and 15/48 = 150, and the y stops are width/4 = 60, 7/24 = 70 and 7/12 = 140.
    ''' </summary>
    Private Sub DrawRPC(ByVal size2 As Integer, ByVal size3 As Integer, ByVal size5 As Integer, ByVal leftx As Single, ByVal lefty As Single)
        ' The eight conditions cover every zero/non-zero combination once, so each call draws
        ' exactly one branch. VB's / divides in floating point, so fractions such as 13/48 of
        ' length are not truncated before CSng.
        If (size2 <> 0 And size3 <> 0 And size5 <> 0) Then 'SMT
            ' The four points trace an open dark-gray outline between 13/48 and 15/48 of length,
            ' from 7/12 of width up to width/4, across and back. DrawLines joins only consecutive
            ' points, so no edge is drawn along 7/12.
            Dim p1 As New PointF(leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
            Dim p2 As New PointF(leftx + CSng(length * 13 / 48), lefty + CSng(width / 4))
            Dim p3 As New PointF(leftx + CSng(length * 15 / 48), lefty + CSng(width / 4))
            Dim p4 As New PointF(leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 12))
            Dim myPointfsmt As PointF() = {p1, p2, p3, p4}
            g.DrawLines(Pens.DarkGray, myPointfsmt)
            ' This line and the next form the outer yellow L: its top is at width/4 and its left
            ' side at length/48, reaching to 7/12 of width.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width / 4), leftx + CSng(length / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48), lefty + CSng(width / 4), leftx + CSng(length / 48), lefty + CSng(width * 7 / 12))
            ' The second L starts at 7/24 of width, and its side sits width/24 right of the outer
            ' one (x = 20 in the example).
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 12))
            ' The third L is offset by a fixed 2 units in x and y, not scaled by length or width,
            ' so it keeps that gap at any size (x = 22, y = 72 in the example).
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 24 + 2))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 12))
        ElseIf (size2 = 0 And size3 <> 0 And size5 <> 0) Then '1zhi
            ' With size2 zero, the gray outline's top edge is at 7/24 of width instead of width/4,
            ' level with the yellow horizontal.
            Dim p1 As New PointF(leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
            Dim p2 As New PointF(leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24))
            Dim p3 As New PointF(leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 24))
            Dim p4 As New PointF(leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 12))
            Dim myPointf1zhi As PointF() = {p1, p2, p3, p4}
            g.DrawLines(Pens.DarkGray, myPointf1zhi)
            ' Three yellow verticals replace the L-shapes, at the same x positions as the L sides
            ' in the first branch; one horizontal at 7/24 of width joins them, out to length/48.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48), lefty + CSng(width * 7 / 24))
        ElseIf (size2 <> 0 And size3 = 0 And size5 <> 0) Then '1zhu
            ' With size3 zero, the gray outline shrinks to one vertical at 13/48 of length; the
            ' yellow lines repeat the first branch.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length * 13 / 48), lefty + CSng(width / 4), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width / 4), leftx + CSng(length / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48), lefty + CSng(width / 4), leftx + CSng(length / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 24 + 2))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 12))
        ElseIf (size2 <> 0 And size3 <> 0 And size5 = 0) Then '2zhu
            Dim p1 As New PointF(leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
            Dim p2 As New PointF(leftx + CSng(length * 13 / 48), lefty + CSng(width / 4))
            Dim p3 As New PointF(leftx + CSng(length * 15 / 48), lefty + CSng(width / 4))
            Dim p4 As New PointF(leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 12))
            Dim myPointfzhu As PointF() = {p1, p2, p3, p4}
            g.DrawLines(Pens.DarkGray, myPointfzhu)
            ' With size5 zero, the yellow part becomes one vertical at length/16 (30 in the
            ' example), with horizontals at width/4, 7/24 and 7/24 + 2 running to it.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 12), leftx + CSng(length / 16), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width / 4), leftx + CSng(length / 16), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 16), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length / 16), lefty + CSng(width * 7 / 24 + 2))
        ElseIf (size2 = 0 And size3 = 0 And size5 <> 0) Then '0zhu0zhi
            ' With both size2 and size3 zero, a single gray vertical runs from 7/24 of width,
            ' alongside the yellow lines of the size2-zero branch.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 24 + 2), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24))
        ElseIf (size2 = 0 And size3 <> 0 And size5 = 0) Then
            ' When only size3 is non-zero, the gray outline has its top at 7/24 of width, and one
            ' yellow L at length/16 meets it at that height.
            Dim p1 As New PointF(leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
            Dim p2 As New PointF(leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24))
            Dim p3 As New PointF(leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 24))
            Dim p4 As New PointF(leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 12))
            Dim myPointf1zhu As PointF() = {p1, p2, p3, p4}
            g.DrawLines(Pens.DarkGray, myPointf1zhu)
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 16), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 12), leftx + CSng(length / 16), lefty + CSng(width * 7 / 24))
        ElseIf (size2 <> 0 And size3 = 0 And size5 = 0) Then '1zhu0zhi
            ' When only size2 is non-zero, a single gray vertical starts at width/4, with the
            ' yellow lines of the size5-zero branch.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length * 13 / 48), lefty + CSng(width / 4), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 12), leftx + CSng(length / 16), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width / 4), leftx + CSng(length / 16), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 16), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length / 16), lefty + CSng(width * 7 / 24 + 2))
        ElseIf (size2 = 0 And size3 = 0 And size5 = 0) Then '0zhu0zhi0zhu
            ' When all three are zero, only one yellow L at length/16 and one gray vertical at
            ' 13/48 of length are drawn, both starting at 7/24 of width.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.DarkGray, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
        End If
    End Sub
End Class
