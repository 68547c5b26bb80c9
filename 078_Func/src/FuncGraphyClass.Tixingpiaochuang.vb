' Draws a dimensioned outline sketch on g inside a Length by Width area centred on CenterPt, and
' lays ten editable text boxes over it that show the values in sizes. The panel's controls are
' cleared first. The new boxes are each placed beside one of the white dimension lines drawn
' later, and each is also appended to the caller's textCol so the caller can read edited values
' back. The fourth value, sizes(3), chooses between two profiles for the outlines: nonzero gives
' brackets starting at 2/3 of Length with two joining verticals, zero gives narrower brackets
' starting at 101/144. The gray base, the white dimension lines and the red labels are drawn for
' both cases, using the fields a, CenterPt and font as they stand at the call.
Option Strict Off
Option Explicit On


Imports CadLib
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' 画提醒信息
    ''' </summary>
    Private Sub tixingpiaochuang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Single, ByVal Width As Single, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim i As Integer
        ' b is a fifth of a and c half of b. b is the gap between a shape edge and its dimension
        ' line, and c is the half-length of each end tick, so a tick spans 2c = b. For example, a
        ' = 50 gives b = 10 and c = 5.
        b = a / 5
        c = b / 2
        Dim x, y As Single
        ' x, y is the top-left corner of the area, and every coordinate below is x or y plus a
        ' fraction of Length or Width. For example, CenterPt (400, 300), Length 720 and Width 360
        ' give x = 40 and y = 120.
        x = CenterPt.X - Length / 2
        y = CenterPt.Y - Width / 2
        ' Both steps run before new boxes are added; without Controls.Clear a repeated call would
        ' stack another ten text boxes over the old ones.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim loc As Drawing.Point

        ' sizes needs at least ten entries, because box i shows entry i - 1 and a shorter array
        ' fails on the index.
        For i = 1 To 10
            Dim txt As New TextBox
            ' With Option Strict Off the counter and the Integer values convert implicitly to
            ' strings, so the boxes are named "1" to "10".
            txt.Name = i
            txt.Font = font
            txt.Text = sizes(i - 1)
            ' Width allows six pixels per character plus one spare character: a value of 250 gives
            ' (3 + 1) * 6 = 24 pixels.
            txt.Width = (txt.Text.Length + 1) * 6
            txt.BackColor = Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = Color.LawnGreen
            ' Each case puts the box next to the dimension line it labels. An offset of -14 sits
            ' above a horizontal line, +3 below it, and the horizontal offsets keep the box clear
            ' of a vertical line.
            Select Case i
                Case 1
                    ' Point narrows the Single coordinates to Integer. With the example numbers
                    ' and b = 10, box 1 lands at (40 + 120 - 13, 120 + 180 + 20 + 3) = (147, 323),
                    ' three pixels under the dimension line at y + Width / 2 + 2b.
                    loc = New Point(x + Length / 6 - 13, y + Width / 2 + 2 * b + 3)
                Case 2
                    loc = New Point(x + Length / 6 - 13, y + Width / 2 + b - 14)
                Case 3
                    ' Box 3 sits above the top dimension line drawn at y + Width / 4 - b.
                    loc = New Point(x + Length / 6 - 13, y + Width / 4 - b - 14)
                Case 4
                    ' Boxes 4 and 5 sit under the lower right dimension line at y + Width * 7 / 12
                    ' + b.
                    loc = New Point(x + Length * 49 / 72 - 10, y + Width * 7 / 12 + b + 3)
                Case 5
                    loc = New Point(x + Length * 239 / 288 - 15, y + Width * 7 / 12 + b + 3)
                Case 6
                    ' Box 6 sits right of the vertical dimension line at x + Length + b, at a
                    ' third of Width, which falls inside its upper span.
                    loc = New Point(x + Length + b, y + Width / 3 - 4)
                Case 7
                    ' Boxes 7 to 9 sit left of the vertical dimension line at x + Length * 2 / 3 -
                    ' b, one for each of its three spans.
                    loc = New Point(x + Length * 2 / 3 - b - 25, y + Width / 12)
                Case 8
                    loc = New Point(x + Length * 2 / 3 - b - 25, y + Width / 3 - 4)
                Case 9
                    loc = New Point(x + Length * 2 / 3 - b - 25, y + Width * 5 / 9 - 4)
                Case 10
                    ' Box 10 sits beside the yellow rectangle, whose vertical middle is at 21/36
                    ' of Width.
                    loc = New Point(x + Length + 5, y + Width * 21 / 36 - 5)
            End Select
            txt.Location = loc
            pnlshow.Controls.Add(txt)
            ' textCol is only appended to, so any entries already in it stay ahead of these ten.
            textCol.Add(txt)
        Next

        ' sizes(3) is an Integer used as a condition, so any nonzero value takes this branch and
        ' zero takes Else; box 4 shows the same value.
        If sizes(3) Then
            ' This is an open trapezoid from the ledge at 5/12 of Width up to 1/4 of Width and
            ' back down, with its left foot at Length / 48 and its right foot at 5 Length / 16.
            Dim point1 As New System.Drawing.PointF(x + Length / 48, y + Width * 5 / 12)
            Dim point2 As New System.Drawing.PointF(x + Length * 5 / 48, y + Width / 4)
            Dim point3 As New System.Drawing.PointF(x + Length * 11 / 48, y + Width / 4)
            Dim point4 As New System.Drawing.PointF(x + Length * 5 / 16, y + Width * 5 / 12)
            Dim pts1() As System.Drawing.PointF = {point1, point2, point3, point4}
            g.DrawLines(System.Drawing.Pens.Yellow, pts1)

            Dim point5 As New System.Drawing.PointF(x + Length / 48 + Width / 24, y + Width * 5 / 12)
            Dim point6 As New System.Drawing.PointF(x + Length / 24 + Length / 14, y + Width * 7 / 24)
            Dim point7 As New System.Drawing.PointF(x + Length * 7 / 24 - Length / 14, y + Width * 7 / 24)
            Dim point8 As New System.Drawing.PointF(x + Length * 5 / 16 - Width / 24, y + Width * 5 / 12)
            Dim pts2() As System.Drawing.PointF = {point5, point6, point7, point8}
            g.DrawLines(System.Drawing.Pens.Yellow, pts2)

            ' The third line repeats the second one 2 pixels inward, which doubles that edge.
            Dim point9 As New System.Drawing.PointF(x + Length / 48 + Width / 24 + 2, y + Width * 5 / 12)
            Dim point10 As New System.Drawing.PointF(x + Length / 24 + Length / 14 + 2, y + Width * 7 / 24 + 2)
            Dim point11 As New System.Drawing.PointF(x + Length * 7 / 24 - Length / 14 - 2, y + Width * 7 / 24 + 2)
            Dim point12 As New System.Drawing.PointF(x + Length * 5 / 16 - Width / 24 - 2, y + Width * 5 / 12)
            Dim pts3() As System.Drawing.PointF = {point9, point10, point11, point12}
            g.DrawLines(System.Drawing.Pens.Yellow, pts3)

            ' Two open brackets run from 23/24 back to 2/3 of Length. The upper one covers 1/12 to
            ' 5/36 of Width and the lower one covers 19/36 to 7/12. With Length 720 they span x +
            ' 690 to x + 480.
            Dim point13 As New System.Drawing.PointF(x + Length * 23 / 24, y + Width / 12)
            Dim point14 As New System.Drawing.PointF(x + Length * 2 / 3, y + Width / 12)
            Dim point15 As New System.Drawing.PointF(x + Length * 2 / 3, y + Width * 5 / 36)
            Dim point16 As New System.Drawing.PointF(x + Length * 23 / 24, y + Width * 5 / 36)
            Dim pts4() As System.Drawing.PointF = {point13, point14, point15, point16}
            g.DrawLines(System.Drawing.Pens.Yellow, pts4)

            Dim point17 As New System.Drawing.PointF(x + Length * 23 / 24, y + Width * 19 / 36)
            Dim point18 As New System.Drawing.PointF(x + Length * 2 / 3, y + Width * 19 / 36)
            Dim point19 As New System.Drawing.PointF(x + Length * 2 / 3, y + Width * 7 / 12)
            Dim point20 As New System.Drawing.PointF(x + Length * 23 / 24, y + Width * 7 / 12)
            Dim pts5() As System.Drawing.PointF = {point17, point18, point19, point20}
            g.DrawLines(System.Drawing.Pens.Yellow, pts5)

            ' Two verticals at 25/36 and 51/72 of Length join the brackets; with Length 720 they
            ' fall at x + 500 and x + 510.
            g.DrawLine(System.Drawing.Pens.Yellow, x + Length * 25 / 36, y + Width * 5 / 36, x + Length * 25 / 36, y + Width * 19 / 36)
            g.DrawLine(System.Drawing.Pens.Yellow, x + Length * 51 / 72, y + Width * 5 / 36, x + Length * 51 / 72, y + Width * 19 / 36)

            ' The lower right dimension starts at 2/3 of Length and has a middle tick at 101/144,
            ' which splits it into two spans. With Length 720 the ticks fall at x + 480, x + 505
            ' and x + 690.
            g.DrawLine(System.Drawing.Pens.White, x + Length * 2 / 3, y + Width * 7 / 12 + b, x + Length * 23 / 24, y + Width * 7 / 12 + b)
            g.DrawLine(System.Drawing.Pens.White, x + Length * 2 / 3, y + Width * 7 / 12 + b - c, x + Length * 2 / 3, y + Width * 7 / 12 + b + c)
            g.DrawLine(System.Drawing.Pens.White, x + Length * 101 / 144, y + Width * 7 / 12 + b - c, x + Length * 101 / 144, y + Width * 7 / 12 + b + c)
            g.DrawLine(System.Drawing.Pens.White, x + Length * 23 / 24, y + Width * 7 / 12 + b - c, x + Length * 23 / 24, y + Width * 7 / 12 + b + c)

        Else
            ' Here the outer line's top corners move inward by Width / 24 relative to the other
            ' branch.
            Dim point21 As New System.Drawing.PointF(x + Length / 48, y + Width * 5 / 12)
            Dim point22 As New System.Drawing.PointF(x + Length / 24 + Length / 14 - Width / 24, y + Width * 7 / 24)
            Dim point23 As New System.Drawing.PointF(x + Length * 7 / 24 - Length / 14 + Width / 24, y + Width * 7 / 24)
            Dim point24 As New System.Drawing.PointF(x + Length * 5 / 16, y + Width * 5 / 12)
            Dim pts1() As System.Drawing.PointF = {point21, point22, point23, point24}
            g.DrawLines(System.Drawing.Pens.Yellow, pts1)


            Dim point25 As New System.Drawing.PointF(x + Length / 48 + Width / 24, y + Width * 5 / 12)
            Dim point26 As New System.Drawing.PointF(x + Length / 24 + Length / 14, y + Width * 7 / 24)
            Dim point27 As New System.Drawing.PointF(x + Length * 7 / 24 - Length / 14, y + Width * 7 / 24)
            Dim point28 As New System.Drawing.PointF(x + Length * 5 / 16 - Width / 24, y + Width * 5 / 12)
            Dim pts2() As System.Drawing.PointF = {point25, point26, point27, point28}
            g.DrawLines(System.Drawing.Pens.Yellow, pts2)

            Dim point29 As New System.Drawing.PointF(x + Length / 48 + Width / 24 + 2, y + Width * 5 / 12)
            Dim point30 As New System.Drawing.PointF(x + Length / 24 + Length / 14 + 2, y + Width * 7 / 24 + 2)
            Dim point31 As New System.Drawing.PointF(x + Length * 7 / 24 - Length / 14 - 2, y + Width * 7 / 24 + 2)
            Dim point32 As New System.Drawing.PointF(x + Length * 5 / 16 - Width / 24 - 2, y + Width * 5 / 12)
            Dim pts3() As System.Drawing.PointF = {point29, point30, point31, point32}
            g.DrawLines(System.Drawing.Pens.Yellow, pts3)

            ' The brackets start at 101/144 of Length instead of 2/3, so this profile is narrower:
            ' x + 505 rather than x + 480 with Length 720.
            Dim point33 As New System.Drawing.PointF(x + Length * 23 / 24, y + Width / 12)
            Dim point34 As New System.Drawing.PointF(x + Length * 101 / 144, y + Width / 12)
            Dim point35 As New System.Drawing.PointF(x + Length * 101 / 144, y + Width * 5 / 36)
            Dim point36 As New System.Drawing.PointF(x + Length * 23 / 24, y + Width * 5 / 36)
            Dim pts4() As System.Drawing.PointF = {point33, point34, point35, point36}
            g.DrawLines(System.Drawing.Pens.Yellow, pts4)

            Dim point37 As New System.Drawing.PointF(x + Length * 23 / 24, y + Width * 19 / 36)
            Dim point38 As New System.Drawing.PointF(x + Length * 101 / 144, y + Width * 19 / 36)
            Dim point39 As New System.Drawing.PointF(x + Length * 101 / 144, y + Width * 7 / 12)
            Dim point40 As New System.Drawing.PointF(x + Length * 23 / 24, y + Width * 7 / 12)
            Dim pts5() As System.Drawing.PointF = {point37, point38, point39, point40}
            g.DrawLines(System.Drawing.Pens.Yellow, pts5)

            g.DrawLine(System.Drawing.Pens.Yellow, x + Length * 101 / 144, y + Width * 5 / 36, x + Length * 101 / 144, y + Width * 19 / 36)

            ' The dimension here has only end ticks, spanning 101/144 to 23/24 of Length.
            g.DrawLine(System.Drawing.Pens.White, x + Length * 101 / 144, y + Width * 7 / 12 + b, x + Length * 23 / 24, y + Width * 7 / 12 + b)
            g.DrawLine(System.Drawing.Pens.White, x + Length * 101 / 144, y + Width * 7 / 12 + b - c, x + Length * 101 / 144, y + Width * 7 / 12 + b + c)
            g.DrawLine(System.Drawing.Pens.White, x + Length * 23 / 24, y + Width * 7 / 12 + b - c, x + Length * 23 / 24, y + Width * 7 / 12 + b + c)

        End If


        ' A gray base line runs at half Width across the first third of Length. Ledges at 5/12 of
        ' Width run from x to Length / 12 and from Length / 4 to Length / 3, joined to the base by
        ' verticals, and the yellow outlines start and end on these ledges.
        g.DrawLine(System.Drawing.Pens.DarkGray, x, y + Width / 2, x + Length / 3, y + Width / 2)
        g.DrawLine(System.Drawing.Pens.DarkGray, x, y + Width * 5 / 12, x + Length / 12, y + Width * 5 / 12)
        g.DrawLine(System.Drawing.Pens.DarkGray, x + Length / 12, y + Width * 5 / 12, x + Length / 12, y + Width / 2)
        g.DrawLine(System.Drawing.Pens.DarkGray, x + Length / 4, y + Width * 5 / 12, x + Length / 3, y + Width * 5 / 12)
        g.DrawLine(System.Drawing.Pens.DarkGray, x + Length / 4, y + Width * 5 / 12, x + Length / 4, y + Width / 2)

        ' Two gray verticals at 23/24 of Length and at the full Length go down to 2/3 of Width and
        ' are crossed at Width / 18 and Width / 6. The yellow rectangle spans 19/36 to 23/36 of
        ' Width.
        g.DrawLine(System.Drawing.Pens.DarkGray, x + Length, y, x + Length, y + Width * 2 / 3)
        g.DrawLine(System.Drawing.Pens.DarkGray, x + Length * 23 / 24, y, x + Length * 23 / 24, y + Width * 2 / 3)
        g.DrawLine(System.Drawing.Pens.DarkGray, x + Length * 23 / 24, y + Width / 18, x + Length, y + Width / 18)
        g.DrawLine(System.Drawing.Pens.DarkGray, x + Length * 23 / 24, y + Width / 6, x + Length, y + Width / 6)
        g.DrawRectangle(System.Drawing.Pens.Yellow, x + Length * 23 / 24, y + Width * 19 / 36, Length / 24, Width / 9)

        ' Each white dimension is a line with perpendicular ticks of length 2c at its ends. The
        ' line at y + Width / 2 + b measures Length / 12 to Length / 4, and the one at + 2b
        ' measures the inner outline's feet.
        g.DrawLine(System.Drawing.Pens.White, x + Length / 12, y + Width / 2 + b, x + Length / 4, y + Width / 2 + b)
        g.DrawLine(System.Drawing.Pens.White, x + Length / 12, y + Width / 2 + b - c, x + Length / 12, y + Width / 2 + b + c)
        g.DrawLine(System.Drawing.Pens.White, x + Length / 4, y + Width / 2 + b - c, x + Length / 4, y + Width / 2 + b + c)
        g.DrawLine(System.Drawing.Pens.White, x + Length / 48 + Width / 24, y + Width / 2 + 2 * b, x + Length * 5 / 16 - Width / 24, y + Width / 2 + 2 * b)
        g.DrawLine(System.Drawing.Pens.White, x + Length / 48 + Width / 24, y + Width / 2 + 2 * b - c, x + Length / 48 + Width / 24, y + Width / 2 + 2 * b + c)
        g.DrawLine(System.Drawing.Pens.White, x + Length * 5 / 16 - Width / 24, y + Width / 2 + 2 * b - c, x + Length * 5 / 16 - Width / 24, y + Width / 2 + 2 * b + c)

        ' The top dimension at y + Width / 4 - b spans the inner outline's top edge.
        g.DrawLine(System.Drawing.Pens.White, x + Length / 24 + Length / 14, y + Width / 4 - b, x + Length * 7 / 24 - Length / 14, y + Width / 4 - b)
        g.DrawLine(System.Drawing.Pens.White, x + Length / 24 + Length / 14, y + Width / 4 - b - c, x + Length / 24 + Length / 14, y + Width / 4 - b + c)
        g.DrawLine(System.Drawing.Pens.White, x + Length * 7 / 24 - Length / 14, y + Width / 4 - b - c, x + Length * 7 / 24 - Length / 14, y + Width / 4 - b + c)
        ' This vertical dimension sits b left of the brackets and is ticked at their four heights:
        ' 1/12, 5/36, 19/36 and 7/12 of Width.
        g.DrawLine(System.Drawing.Pens.White, x + Length * 2 / 3 - b, y + Width / 12, x + Length * 2 / 3 - b, y + Width * 7 / 12)
        g.DrawLine(System.Drawing.Pens.White, x + Length * 2 / 3 - b - c, y + Width / 12, x + Length * 2 / 3 - b + c, y + Width / 12)
        g.DrawLine(System.Drawing.Pens.White, x + Length * 2 / 3 - b - c, y + Width * 5 / 36, x + Length * 2 / 3 - b + c, y + Width * 5 / 36)
        g.DrawLine(System.Drawing.Pens.White, x + Length * 2 / 3 - b - c, y + Width * 19 / 36, x + Length * 2 / 3 - b + c, y + Width * 19 / 36)
        g.DrawLine(System.Drawing.Pens.White, x + Length * 2 / 3 - b - c, y + Width * 7 / 12, x + Length * 2 / 3 - b + c, y + Width * 7 / 12)

        ' The outer vertical dimension runs from Width / 6 to 23/36 of Width, with a middle tick
        ' at 19/36, which is where the yellow rectangle starts.
        g.DrawLine(System.Drawing.Pens.White, x + Length + b, y + Width / 6, x + Length + b, y + Width * 23 / 36)
        g.DrawLine(System.Drawing.Pens.White, x + Length + b - c, y + Width * 19 / 36, x + Length + b + c, y + Width * 19 / 36)
        g.DrawLine(System.Drawing.Pens.White, x + Length + b - c, y + Width / 6, x + Length + b + c, y + Width / 6)
        g.DrawLine(System.Drawing.Pens.White, x + Length + b - c, y + Width * 23 / 36, x + Length + b + c, y + Width * 23 / 36)


        ' The font is created on each call, and Using disposes it after the three labels.
        Using labelFont As New System.Drawing.Font("宋体", 10)
            ' The first label sits half a b above the top dimension line: with Width 360 and b =
            ' 10 the line is at y + 80 and the label at y + 75. The others sit at y + Width / 2 +
            ' 2b and one b below the lower right dimension line.
            g.DrawString("1", labelFont, System.Drawing.Brushes.Red, x + Length * 2 / 9, y + Width / 4 - b * 3 / 2)
            g.DrawString("1", labelFont, System.Drawing.Brushes.Red, x + Length * 2 / 9, y + Width / 2 + b * 2)
            g.DrawString("1-1", labelFont, System.Drawing.Brushes.Red, x + Length * 6 / 9, y + Width * 7 / 12 + b * 2)
        End Using
    End Sub


End Class
