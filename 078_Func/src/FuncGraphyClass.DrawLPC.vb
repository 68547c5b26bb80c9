' Draws one outline figure on the drawing surface g, placed at (leftx, lefty) and scaled by the
' class fields length and width. The three counts matter only as zero or nonzero, and the eight
' If/ElseIf branches cover every combination, so exactly one branch runs per call. A nonzero size5
' adds a dark-gray open bracket on the left; otherwise only a single gray vertical is drawn. A
' nonzero size2 raises the top from width*7/24 to width/4 and adds doubled horizontals, while a
' nonzero size3 moves the yellow right edge from length*13/48 out to length*15/48 with nested
' verticals.
Partial Public Class FuncGraphyClass
    Private Sub DrawLPC(ByVal size2 As Integer, ByVal size3 As Integer, ByVal size5 As Integer, ByVal leftx As Single, ByVal lefty As Single)
        '2,3,5 main cards
        'have cards
        If size2 <> 0 And size3 <> 0 And size5 <> 0 Then
            ' Worked example with length=480 and width=240, relative to the offset: A(10,140),
            ' B(10,60), C(30,60), D(30,140). In VB "/" is floating division, so fractions are kept
            ' until CSng converts them.
            Dim A As New PointF(leftx + CSng(length / 48), lefty + CSng(width * 7 / 12))
            Dim B As New PointF(leftx + CSng(length / 48), lefty + CSng(width / 4))
            Dim C As New PointF(leftx + CSng(length / 16), lefty + CSng(width / 4))
            Dim D As New PointF(leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            Dim p() As PointF = {A, B, C, D}
            ' DrawLines joins consecutive points without closing the path, so the bracket stays
            ' open along the bottom between A and D.
            g.DrawLines(Pens.DarkGray, p)
            'line C
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width / 4), leftx + CSng(length * 15 / 48), lefty + CSng(width / 4))
            ' The outer right edge at length*15/48 (150 in the example) runs from the top down to
            ' the shared bottom at width*7/12 (140).
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48), lefty + CSng(width / 4), leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 12))
            ' The first inner L is inset by width/24 (10, so x=140) from the right edge and starts
            ' at width*7/24 (70), just below the top at 60.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 12))
            ' The 2 is a fixed pixel offset, not scaled by length or width, so this second L stays
            ' 2 px inside the first at any size (x=138, y=72 in the example).
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 24 + 2))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 12))
        ElseIf size2 = 0 And size3 <> 0 And size5 <> 0 Then
            ' Same bracket as when all counts are nonzero, but with the top lowered to width*7/24
            ' because size2 is zero (70 instead of 60 in the example).
            Dim A As New PointF(leftx + CSng(length / 48), lefty + CSng(width * 7 / 12))
            Dim B As New PointF(leftx + CSng(length / 48), lefty + CSng(width * 7 / 24))
            Dim C As New PointF(leftx + CSng(length / 16), lefty + CSng(width * 7 / 24))
            Dim D As New PointF(leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            Dim p() As PointF = {A, B, C, D}
            g.DrawLines(Pens.DarkGray, p)
            'line B
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 12))
            ' The three verticals at 150, 140 and 138 share the same top and bottom; unlike the
            ' size2 branches, no horizontals run between them.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 12))
            ' A single top edge caps all three verticals and meets the gray bracket at length/16.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 24))
        ElseIf size2 <> 0 And size3 = 0 And size5 <> 0 Then
            ' The bracket matches the all-nonzero case; a zero size3 changes only the yellow part.
            Dim A As New PointF(leftx + CSng(length / 48), lefty + CSng(width * 7 / 12))
            Dim B As New PointF(leftx + CSng(length / 48), lefty + CSng(width / 4))
            Dim C As New PointF(leftx + CSng(length / 16), lefty + CSng(width / 4))
            Dim D As New PointF(leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            Dim p() As PointF = {A, B, C, D}
            g.DrawLines(Pens.DarkGray, p)
            'line A-D
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12), leftx + CSng(length * 13 / 48), lefty + CSng(width / 4))
            ' With size3 zero the right edge sits at length*13/48 (130 in the example), and the
            ' three horizontals at width/4, width*7/24 and width*7/24+2 span the full width with
            ' no inner verticals.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width / 4), leftx + CSng(length * 13 / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24 + 2))
        ElseIf size2 <> 0 And size3 <> 0 And size5 = 0 Then
            ' With size5 zero the gray bracket shrinks to its right side, a single vertical at
            ' length/16 starting at width/4.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length / 16), lefty + CSng(width / 4), leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            'line C
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width / 4), leftx + CSng(length * 15 / 48), lefty + CSng(width / 4))
            ' This yellow part repeats the all-nonzero case, so a change to one should be made to
            ' both.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48), lefty + CSng(width / 4), leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 24 + 2))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 12))
        ElseIf size2 = 0 And size3 = 0 And size5 <> 0 Then
            ' The bracket uses the lowered top at width*7/24 because size2 is zero.
            Dim A As New PointF(leftx + CSng(length / 48), lefty + CSng(width * 7 / 12))
            Dim B As New PointF(leftx + CSng(length / 48), lefty + CSng(width * 7 / 24))
            Dim C As New PointF(leftx + CSng(length / 16), lefty + CSng(width * 7 / 24))
            Dim D As New PointF(leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            Dim p() As PointF = {A, B, C, D}
            g.DrawLines(Pens.DarkGray, p)
            'line B
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24))
            ' This is the simplest yellow part: one horizontal and one vertical at length*13/48,
            ' ending at the shared bottom.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
        ElseIf size2 = 0 And size3 <> 0 And size5 = 0 Then
            ' The gray vertical starts at width*7/24 rather than width/4 because size2 is zero.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48 - width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 24), leftx + CSng(length * 15 / 48 - width / 24 - 2), lefty + CSng(width * 7 / 12))
            ' This segment is drawn right to left; for a single line the direction does not change
            ' the result.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 15 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 16), lefty + CSng(width * 7 / 24))
        ElseIf size2 <> 0 And size3 = 0 And size5 = 0 Then
            ' The gray vertical reaches up to width/4 because size2 is nonzero.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length / 16), lefty + CSng(width / 4), leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12), leftx + CSng(length * 13 / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width / 4), leftx + CSng(length * 13 / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24 + 2))
        ElseIf size2 = 0 And size3 = 0 And size5 = 0 Then
            ' All counts zero gives the smallest figure: a short gray vertical plus one yellow L
            ' from width*7/24 down to width*7/12.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length / 16), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length * 13 / 48), lefty + CSng(width * 7 / 12))
        End If
    End Sub
End Class
