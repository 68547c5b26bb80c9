' Draws a schematic figure with System.Drawing pens on the class's drawing surface g. It is scaled
' from the class's length and width values and offset by leftx and lefty. One method picks one of
' eight layouts from whether each of three integer arguments is zero. size6 decides whether the
' left side is a full dark-gray band or only its inner edge, size3 does the same for the right
' side, and size4 decides whether the figure rises to width/4 with three yellow lines across the
' gap or stops at width*7/24 with one. Nothing is stored, and each call only issues draw commands.
Imports CadLib.Consts
Imports CadLib.MyMath
Imports SqlDB.SqlClasses

Partial Public Class FuncGraphyClass

#Region " DrawDTPС "
    ''' <summary>
    ''' Every coordinate is a fraction of length along x and of width along y, added to leftx and
    ''' lefty, so the figure scales with those two values. With length 480 and width 240 at the
    ''' origin, the x stations are 10, 50, 110 and 150 and the y levels are 60, 70 and 140. Each
    ''' argument is only tested against zero, so any nonzero value, negative included, draws the
    ''' same.
    ''' </summary>
    Private Sub DrawDTPC(ByVal size3 As Integer, ByVal size4 As Integer, ByVal size6 As Integer, ByVal leftx As Single, ByVal lefty As Single)
        ' The eight branches cover every zero/nonzero combination of the three arguments, so
        ' exactly one of them runs. And evaluates all three comparisons, which has no side effect
        ' here.
        If size3 <> 0 And size4 <> 0 And size6 <> 0 Then
            ' The left band is open at its bottom: its outer edge runs up, its top edge runs
            ' across and its inner edge runs down. In the example it runs (5,140), (45,60),
            ' (60,60), (20,140).
            Dim pts1(3) As PointF
            pts1(0) = New PointF(leftx + CSng(length / 48.0 - width / 48.0), lefty + CSng(width * 7 / 12.0))
            pts1(1) = New PointF(leftx + CSng(length * 5 / 48.0 - width / 48.0), lefty + CSng(width / 4.0))
            pts1(2) = New PointF(leftx + CSng(length * 5 / 48.0 + width / 24.0), lefty + CSng(width / 4.0))
            pts1(3) = New PointF(leftx + CSng(length / 48.0 + width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLines(Drawing.Pens.DarkGray, pts1)

            ' The right band mirrors the left across the gap, at (155,140), (115,60), (100,60),
            ' (140,140) in the example. The two top edges therefore end at x 60 and 100, where the
            ' first yellow line joins them.
            Dim pts As PointF() = New PointF(3) {}
            pts(0) = New PointF(leftx + CSng(length * 5 / 16.0 + width / 48.0), lefty + CSng(width * 7 / 12.0))
            pts(1) = New PointF(leftx + CSng(length * 11 / 48.0 + width / 48.0), lefty + CSng(width / 4.0))
            pts(2) = New PointF(leftx + CSng(length * 11 / 48.0 - width / 24.0), lefty + CSng(width / 4.0))
            pts(3) = New PointF(leftx + CSng(length * 5 / 16.0 - width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLines(Drawing.Pens.DarkGray, pts)

            'opening

            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 24.0), lefty + CSng(width / 4.0), leftx + CSng(length * 11 / 48.0 - width / 24.0), lefty + CSng(width / 4.0))
            ' This yellow line sits at width*7/24 and is inset by width/34 from the band stations,
            ' running from 57.06 to 102.94 at y 70 in the example.
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))
            ' This is the same line two units lower and one unit longer at each end, which gives a
            ' doubled stroke. These offsets are in drawing units, so unlike the rest of the figure
            ' they do not scale with length or width.
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0 - 1), lefty + CSng(width * 7 / 24.0 + 2), leftx + CSng(length * 11 / 48.0 - width / 34.0 + 1), lefty + CSng(width * 7 / 24.0 + 2))

        ElseIf size3 = 0 And size4 <> 0 And size6 <> 0 Then
            ' This branch reduces the right side: the left band is drawn in full, exactly as in
            ' the first branch.
            Dim pts2(3) As PointF
            pts2(0) = New PointF(leftx + CSng(length / 48.0 - width / 48.0), lefty + CSng(width * 7 / 12.0))
            pts2(1) = New PointF(leftx + CSng(length * 5 / 48.0 - width / 48.0), lefty + CSng(width / 4.0))
            pts2(2) = New PointF(leftx + CSng(length * 5 / 48.0 + width / 24.0), lefty + CSng(width / 4.0))
            pts2(3) = New PointF(leftx + CSng(length / 48.0 + width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLines(Drawing.Pens.DarkGray, pts2)

            ' Only the right band's inner edge is kept here, from its top corner (100,60) down to
            ' (140,140) in the example, so the gap still has a border on both sides.
            g.DrawLine(Drawing.Pens.DarkGray, leftx + CSng(length * 11 / 48.0 - width / 24.0), lefty + CSng(width / 4.0), leftx + CSng(length * 5 / 16.0 - width / 24.0), lefty + CSng(width * 7 / 12.0))

            'opening

            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 24.0), lefty + CSng(width / 4.0), leftx + CSng(length * 11 / 48.0 - width / 24.0), lefty + CSng(width / 4.0))
            ' The yellow lines match the first branch because size4 is nonzero here too.
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0 - 1), lefty + CSng(width * 7 / 24.0 + 2), leftx + CSng(length * 11 / 48.0 - width / 34.0 + 1), lefty + CSng(width * 7 / 24.0 + 2))

        ElseIf size3 <> 0 And size4 = 0 And size6 <> 0 Then
            ' With size4 zero, the band tops drop to width*7/24 and the top edge is width/16 wide,
            ' ending where the yellow line starts. In the example the points are (5,140),
            ' (42.06,70), (57.06,70), (20,140).
            Dim pts3(3) As PointF
            pts3(0) = New PointF(leftx + CSng(length / 48.0 - width / 48.0), lefty + CSng(width * 7 / 12.0))
            pts3(1) = New PointF(leftx + CSng(length * 5 / 48.0 + width / 34.0 - width / 16.0), lefty + CSng(width * 7 / 24.0))
            pts3(2) = New PointF(leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0))
            pts3(3) = New PointF(leftx + CSng(length / 48.0 + width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLines(Drawing.Pens.DarkGray, pts3)

            ' The right band is mirrored at the lower height, at (155,140), (117.94,70),
            ' (102.94,70), (140,140) in the example.
            Dim pts As PointF() = New PointF(3) {}
            pts(0) = New PointF(leftx + CSng(length * 5 / 16.0 + width / 48.0), lefty + CSng(width * 7 / 12.0))
            pts(1) = New PointF(leftx + CSng(length * 11 / 48.0 - width / 34.0 + width / 16.0), lefty + CSng(width * 7 / 24.0))
            pts(2) = New PointF(leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))
            pts(3) = New PointF(leftx + CSng(length * 5 / 16.0 - width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLines(Drawing.Pens.DarkGray, pts)

            'opening
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))

        ElseIf size3 <> 0 And size4 <> 0 And size6 = 0 Then
            ' This branch reduces the left side: the right band is drawn in full at full height,
            ' and the left band becomes a single inner edge below.
            Dim pts5(3) As PointF
            pts5(0) = New PointF(leftx + CSng(length * 5 / 16.0 + width / 48.0), lefty + CSng(width * 7 / 12.0))
            pts5(1) = New PointF(leftx + CSng(length * 11 / 48.0 + width / 48.0), lefty + CSng(width / 4.0))
            pts5(2) = New PointF(leftx + CSng(length * 11 / 48.0 - width / 24.0), lefty + CSng(width / 4.0))
            pts5(3) = New PointF(leftx + CSng(length * 5 / 16.0 - width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLines(Drawing.Pens.DarkGray, pts5)

            ' This is the inner edge of the left band, from (60,60) down to (20,140) in the
            ' example, which is the same segment the full band ends with.
            g.DrawLine(Drawing.Pens.DarkGray, leftx + CSng(length * 5 / 48.0 + width / 24.0), lefty + CSng(width / 4.0), leftx + CSng(length / 48.0 + width / 24.0), lefty + CSng(width * 7 / 12.0))

            'opening

            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 24.0), lefty + CSng(width / 4.0), leftx + CSng(length * 11 / 48.0 - width / 24.0), lefty + CSng(width / 4.0))
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0 - 1), lefty + CSng(width * 7 / 24.0 + 2), leftx + CSng(length * 11 / 48.0 - width / 34.0 + 1), lefty + CSng(width * 7 / 24.0 + 2))

        ElseIf size3 = 0 And size4 = 0 And size6 <> 0 Then
            ' This branch uses the lower height with the right side reduced, so the left band
            ' matches the lower-height form and the right side is drawn after the yellow line.
            Dim pts7(3) As PointF
            pts7(0) = New PointF(leftx + CSng(length / 48.0 - width / 48.0), lefty + CSng(width * 7 / 12.0))
            pts7(1) = New PointF(leftx + CSng(length * 5 / 48.0 + width / 34.0 - width / 16.0), lefty + CSng(width * 7 / 24.0))
            pts7(2) = New PointF(leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0))
            pts7(3) = New PointF(leftx + CSng(length / 48.0 + width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLines(Drawing.Pens.DarkGray, pts7)

            'opening
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))
            ' This is the right inner edge at the lower height, from (140,140) up to the yellow
            ' line's end at (102.94,70) in the example.
            g.DrawLine(Drawing.Pens.DarkGray, leftx + CSng(length * 5 / 16.0 - width / 24.0), lefty + CSng(width * 7 / 12.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))

        ElseIf size3 = 0 And size4 <> 0 And size6 = 0 Then
            ' With both sides reduced at full height, only the two inner edges remain, right then
            ' left. Their top corners (100,60) and (60,60) are still bridged by the first yellow
            ' line.
            g.DrawLine(Drawing.Pens.DarkGray, leftx + CSng(length * 11 / 48.0 - width / 24.0), lefty + CSng(width / 4.0), leftx + CSng(length * 5 / 16.0 - width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLine(Drawing.Pens.DarkGray, leftx + CSng(length * 5 / 48.0 + width / 24.0), lefty + CSng(width / 4.0), leftx + CSng(length / 48.0 + width / 24.0), lefty + CSng(width * 7 / 12.0))

            'opening


            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 24.0), lefty + CSng(width / 4.0), leftx + CSng(length * 11 / 48.0 - width / 24.0), lefty + CSng(width / 4.0))
            ' These yellow lines are identical to the first branch, since the height depends only
            ' on size4.
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0 - 1), lefty + CSng(width * 7 / 24.0 + 2), leftx + CSng(length * 11 / 48.0 - width / 34.0 + 1), lefty + CSng(width * 7 / 24.0 + 2))

        ElseIf size3 <> 0 And size4 = 0 And size6 = 0 Then
            ' This branch uses the lower height with the left side reduced, so the right band
            ' matches the lower-height form used when only size4 is zero.
            Dim pts8(3) As PointF
            pts8(0) = New PointF(leftx + CSng(length * 5 / 16.0 + width / 48.0), lefty + CSng(width * 7 / 12.0))
            pts8(1) = New PointF(leftx + CSng(length * 11 / 48.0 - width / 34.0 + width / 16.0), lefty + CSng(width * 7 / 24.0))
            pts8(2) = New PointF(leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))
            pts8(3) = New PointF(leftx + CSng(length * 5 / 16.0 - width / 24.0), lefty + CSng(width * 7 / 12.0))
            g.DrawLines(Drawing.Pens.DarkGray, pts8)
            ' This is the left inner edge at the lower height, from the yellow line's start
            ' (57.06,70) down to (20,140) in the example.
            g.DrawLine(Drawing.Pens.DarkGray, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length / 48.0 + width / 24.0), lefty + CSng(width * 7 / 12.0))


            'opening
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))

        ElseIf size3 = 0 And size4 = 0 And size6 = 0 Then
            ' When all three are zero, only the two lower-height inner edges and one yellow line
            ' are drawn, which makes this the sparsest of the eight layouts.
            g.DrawLine(Drawing.Pens.DarkGray, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length / 48.0 + width / 24.0), lefty + CSng(width * 7 / 12.0))
            ' This is the right inner edge, drawn bottom to top, from (140,140) to (102.94,70) in
            ' the example.
            g.DrawLine(Drawing.Pens.DarkGray, leftx + CSng(length * 5 / 16.0 - width / 24.0), lefty + CSng(width * 7 / 12.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))



            'opening
            g.DrawLine(Drawing.Pens.Yellow, leftx + CSng(length * 5 / 48.0 + width / 34.0), lefty + CSng(width * 7 / 24.0), leftx + CSng(length * 11 / 48.0 - width / 34.0), lefty + CSng(width * 7 / 24.0))
        End If
    End Sub
#End Region
End Class
