' Draws a dimensioned schematic of a rectangular bay window on a panel and overlays it with 11
' editable size boxes. Every coordinate is a fraction of Length and Width, measured from the
' top-left corner, which is found by centring the figure on the class field CenterPt. The branches
' on sizes(2), sizes(3) and sizes(5) choose between layout variants: a value of zero drops or
' shortens parts of the outline and their dimension lines. The method sets the fields b and c at
' its start and reads them for every dimension offset and tick, so they must be set before
' anything is drawn.
Imports CadLib

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' sizes must hold at least 11 values, because indexes 0 to 10 are read. textCol is only
    ''' appended to, so the caller decides whether earlier boxes are cleared first. For example,
    ''' Length 480, Width 360 and CenterPt (400,300) give Sx 160 and Sy 120.
    ''' </summary>
    Private Sub youceban(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Single, ByVal Width As Single, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' b is the gap between the outline and each dimension line, and c is half the length of a
        ' tick mark. With a = 50, b is 10 and c is 5.
        b = a / 5
        c = b / 2
        Dim Sx As Single = CenterPt.X - Length / 2
        Dim Sy As Single = CenterPt.Y - Width / 2

        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim loc As Point
        ' Box i shows sizes(i - 1) and is named with the string form of i. Each Case from 1 to 11
        ' assigns loc, so no box reuses the previous position. The Single coordinates are rounded
        ' to Integer when each Point is built.
        For i = 1 To 11
            Dim txt As New TextBox
            txt.Name = i
            txt.Font = font
            txt.Text = sizes(i - 1)
            ' The width allows about 6 pixels per character plus one spare, so "1200" gets a width
            ' of 30.
            txt.Width = (txt.Text.Length + 1) * 6
            txt.BackColor = Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = Color.LawnGreen
            Select Case i
                Case 1
                    ' In the example with b = 10, box 1 lands at (227, 373), just below the
                    ' dimension line under the opening, which is drawn at Sy + 2W/3 + b.
                    loc = New Point(Sx + Length / 6 - 13, Sy + Width * 2 / 3 + b + 3)
                Case 2
                    loc = New Point(Sx - b - 30, Sy + Width * 21 / 48 - 7)
                Case 3
                    loc = New Point(Sx - b - 30, Sy + Width * 13 / 48 - 7)
                Case 4
                    loc = New Point(Sx + Length * 7 / 24 - 10, Sy + Width / 4 - b - 16)
                Case 5
                    loc = New Point(Sx + Length / 6 - 15, Sy + Width / 4 - b - 16)
                Case 6
                    loc = New Point(Sx + Length / 48 - 5, Sy + Width / 4 - b - 16)
                Case 7
                    loc = New Point(Sx + Length + b, Sy + Width / 3 - 4)
                Case 8
                    loc = New Point(Sx + Length * 2 / 3 - b - 25, Sy + Width / 12)
                Case 9
                    loc = New Point(Sx + Length * 2 / 3 - b - 25, Sy + Width / 3 - 4)
                Case 10
                    loc = New Point(Sx + Length * 2 / 3 - b - 25, Sy + Width * 5 / 9 - 4)
                Case 11
                    loc = New Point(Sx + Length + 5, Sy + Width * 21 / 36 - 5)
            End Select
            txt.Location = loc
            pnlshow.Controls.Add(txt)
            textCol.Add(txt)
        Next

        ' A grey band runs across the first third of the length, between 7W/12 and 2W/3, with the
        ' opening marked between L/12 and L/4.
        g.DrawLine(Pens.DarkGray, Sx, Sy + Width * 2 / 3, Sx + Length / 3, Sy + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, Sx, Sy + Width * 7 / 12, Sx + Length / 3, Sy + Width * 7 / 12)
        g.DrawLine(Pens.DarkGray, Sx + Length / 12, Sy + Width * 7 / 12, Sx + Length / 12, Sy + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, Sx + Length / 4, Sy + Width * 7 / 12, Sx + Length / 4, Sy + Width * 2 / 3)

        ' DrawRPC is given the three sizes that also decide the branches below, together with the
        ' same origin.
        DrawRPC(sizes(2), sizes(3), sizes(5), Sx, Sy)

        ' A narrow strip runs from 23L/24 to L and from the top down to 2W/3. The yellow rectangle
        ' inside it spans 19W/36 to 23W/36, and that same span is measured at the far right below.
        g.DrawLine(Pens.DarkGray, Sx + Length, Sy, Sx + Length, Sy + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, Sx + Length * 23 / 24, Sy, Sx + Length * 23 / 24, Sy + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, Sx + Length * 23 / 24, Sy + Width / 18, Sx + Length, Sy + Width / 18)
        g.DrawLine(Pens.DarkGray, Sx + Length * 23 / 24, Sy + Width / 6, Sx + Length, Sy + Width / 6)
        g.DrawRectangle(Pens.Yellow, Sx + Length * 23 / 24, Sy + Width * 19 / 36, Length / 24, Width / 9)

        ' The top piece (W/12 to 5W/36) and the bottom piece (19W/36 to 7W/12) start at 2L/3 and
        ' get two verticals when sizes(2) is non-zero. When it is zero they start further right,
        ' at 101L/144, and get a single vertical.
        If sizes(2) <> 0 Then
            Dim p1 As New PointF(Sx + Length * 23 / 24, Sy + Width / 12)
            Dim p2 As New PointF(Sx + Length * 2 / 3, Sy + Width / 12)
            Dim p3 As New PointF(Sx + Length * 2 / 3, Sy + Width * 5 / 36)
            Dim p4 As New PointF(Sx + Length * 23 / 24, Sy + Width * 5 / 36)
            g.DrawLines(Pens.Yellow, {p1, p2, p3, p4})
            Dim p11 As New PointF(Sx + Length * 23 / 24, Sy + Width * 19 / 36)
            Dim p22 As New PointF(Sx + Length * 2 / 3, Sy + Width * 19 / 36)
            Dim p33 As New PointF(Sx + Length * 2 / 3, Sy + Width * 7 / 12)
            Dim p44 As New PointF(Sx + Length * 23 / 24, Sy + Width * 7 / 12)
            g.DrawLines(Pens.Yellow, {p11, p22, p33, p44})
            g.DrawLine(Pens.Yellow, Sx + Length * 25 / 36, Sy + Width * 5 / 36, Sx + Length * 25 / 36, Sy + Width * 19 / 36)

            g.DrawLine(Pens.Yellow, Sx + Length * 51 / 72, Sy + Width * 5 / 36, Sx + Length * 51 / 72, Sy + Width * 19 / 36)
        Else
            Dim p1 As New PointF(Sx + Length * 23 / 24, Sy + Width / 12)
            Dim p2 As New PointF(Sx + Length * 101 / 144, Sy + Width / 12)
            Dim p3 As New PointF(Sx + Length * 101 / 144, Sy + Width * 5 / 36)
            Dim p4 As New PointF(Sx + Length * 23 / 24, Sy + Width * 5 / 36)
            g.DrawLines(Pens.Yellow, {p1, p2, p3, p4})
            Dim p11 As New PointF(Sx + Length * 23 / 24, Sy + Width * 19 / 36)
            Dim p22 As New PointF(Sx + Length * 101 / 144, Sy + Width * 19 / 36)
            Dim p33 As New PointF(Sx + Length * 101 / 144, Sy + Width * 7 / 12)
            Dim p44 As New PointF(Sx + Length * 23 / 24, Sy + Width * 7 / 12)
            g.DrawLines(Pens.Yellow, {p11, p22, p33, p44})
            g.DrawLine(Pens.Yellow, Sx + Length * 101 / 144, Sy + Width * 5 / 36, Sx + Length * 101 / 144, Sy + Width * 19 / 36)

        End If

        ' Horizontal dimension under the opening, from L/12 to L/4, with ticks ±c at both ends.
        g.DrawLine(Pens.White, Sx + Length / 12, Sy + Width * 2 / 3 + b, Sx + Length / 4, Sy + Width * 2 / 3 + b)
        g.DrawLine(Pens.White, Sx + Length / 12, Sy + Width * 2 / 3 + b - c, Sx + Length / 12, Sy + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, Sx + Length / 4, Sy + Width * 2 / 3 + b - c, Sx + Length / 4, Sy + Width * 2 / 3 + b + c)

        ' The four branches cover every zero and non-zero combination of sizes(3) and sizes(5). A
        ' non-zero sizes(5) extends the line left to L/48, and a non-zero sizes(3) extends it
        ' right to 15L/48. The inner ticks at L/16 and 13L/48 are drawn in every branch, while
        ' boxes 4 to 6 are placed whatever the branch.
        If sizes(3) <> 0 And sizes(5) <> 0 Then
            g.DrawLine(Pens.White, Sx + Length / 48, Sy + Width / 4 - b, Sx + Length * 15 / 48, Sy + Width / 4 - b)
            g.DrawLine(Pens.White, Sx + Length / 48, Sy + Width / 4 - b - c, Sx + Length / 48, Sy + Width / 4 - b + c)
            g.DrawLine(Pens.White, Sx + Length / 16, Sy + Width / 4 - b - c, Sx + Length / 16, Sy + Width / 4 - b + c)
            g.DrawLine(Pens.White, Sx + Length * 13 / 48, Sy + Width / 4 - b - c, Sx + Length * 13 / 48, Sy + Width / 4 - b + c)
            g.DrawLine(Pens.White, Sx + Length * 15 / 48, Sy + Width / 4 - b - c, Sx + Length * 15 / 48, Sy + Width / 4 - b + c)
        ElseIf sizes(3) = 0 And sizes(5) <> 0 Then
            g.DrawLine(Pens.White, Sx + Length / 48, Sy + Width / 4 - b, Sx + Length * 13 / 48, Sy + Width / 4 - b)
            g.DrawLine(Pens.White, Sx + Length / 48, Sy + Width / 4 - b - c, Sx + Length / 48, Sy + Width / 4 - b + c)
            g.DrawLine(Pens.White, Sx + Length / 16, Sy + Width / 4 - b - c, Sx + Length / 16, Sy + Width / 4 - b + c)
            g.DrawLine(Pens.White, Sx + Length * 13 / 48, Sy + Width / 4 - b - c, Sx + Length * 13 / 48, Sy + Width / 4 - b + c)
        ElseIf sizes(3) <> 0 And sizes(5) = 0 Then
            g.DrawLine(Pens.White, Sx + Length / 16, Sy + Width / 4 - b, Sx + Length * 15 / 48, Sy + Width / 4 - b)
            g.DrawLine(Pens.White, Sx + Length / 16, Sy + Width / 4 - b - c, Sx + Length / 16, Sy + Width / 4 - b + c)
            g.DrawLine(Pens.White, Sx + Length * 13 / 48, Sy + Width / 4 - b - c, Sx + Length * 13 / 48, Sy + Width / 4 - b + c)
            g.DrawLine(Pens.White, Sx + Length * 15 / 48, Sy + Width / 4 - b - c, Sx + Length * 15 / 48, Sy + Width / 4 - b + c)
        ElseIf sizes(3) = 0 And sizes(5) = 0 Then
            g.DrawLine(Pens.White, Sx + Length / 16, Sy + Width / 4 - b, Sx + Length * 13 / 48, Sy + Width / 4 - b)
            g.DrawLine(Pens.White, Sx + Length / 16, Sy + Width / 4 - b - c, Sx + Length / 16, Sy + Width / 4 - b + c)
            g.DrawLine(Pens.White, Sx + Length * 13 / 48, Sy + Width / 4 - b - c, Sx + Length * 13 / 48, Sy + Width / 4 - b + c)
        End If

        ' Left vertical dimension at x = L/48 - b. With sizes(2) non-zero it starts at W/4 with an
        ' extra tick at 7W/24; otherwise it starts at 7W/24.
        If sizes(2) <> 0 Then
            g.DrawLine(Pens.White, Sx + Length / 48 - b, Sy + Width / 4, Sx + Length / 48 - b, Sy + Width * 7 / 12)
            g.DrawLine(Pens.White, Sx + Length / 48 - b - c, Sy + Width / 4, Sx + Length / 48 - b + c, Sy + Width / 4)
            g.DrawLine(Pens.White, Sx + Length / 48 - b - c, Sy + Width * 7 / 24, Sx + Length / 48 - b + c, Sy + Width * 7 / 24)
            g.DrawLine(Pens.White, Sx + Length / 48 - b - c, Sy + Width * 7 / 12, Sx + Length / 48 - b + c, Sy + Width * 7 / 12)
        Else
            g.DrawLine(Pens.White, Sx + Length / 48 - b, Sy + Width * 7 / 24, Sx + Length / 48 - b, Sy + Width * 7 / 12)
            g.DrawLine(Pens.White, Sx + Length / 48 - b - c, Sy + Width * 7 / 24, Sx + Length / 48 - b + c, Sy + Width * 7 / 24)
            g.DrawLine(Pens.White, Sx + Length / 48 - b - c, Sy + Width * 7 / 12, Sx + Length / 48 - b + c, Sy + Width * 7 / 12)
        End If

        ' Ticks at W/12, 5W/36, 19W/36 and 7W/12 mark the edges of the top and bottom pieces,
        ' which boxes 8 to 10 sit beside.
        g.DrawLine(Pens.White, Sx + Length * 2 / 3 - b, Sy + Width / 12, Sx + Length * 2 / 3 - b, Sy + Width * 7 / 12)
        g.DrawLine(Pens.White, Sx + Length * 2 / 3 - b - c, Sy + Width / 12, Sx + Length * 2 / 3 - b + c, Sy + Width / 12)
        g.DrawLine(Pens.White, Sx + Length * 2 / 3 - b - c, Sy + Width * 5 / 36, Sx + Length * 2 / 3 - b + c, Sy + Width * 5 / 36)
        g.DrawLine(Pens.White, Sx + Length * 2 / 3 - b - c, Sy + Width * 19 / 36, Sx + Length * 2 / 3 - b + c, Sy + Width * 19 / 36)
        g.DrawLine(Pens.White, Sx + Length * 2 / 3 - b - c, Sy + Width * 7 / 12, Sx + Length * 2 / 3 - b + c, Sy + Width * 7 / 12)

        ' Right-side dimension b beyond the figure, from W/6 to 23W/36, with a middle tick at
        ' 19W/36 where the yellow rectangle begins.
        g.DrawLine(Pens.White, Sx + Length + b, Sy + Width / 6, Sx + Length + b, Sy + Width * 23 / 36)
        g.DrawLine(Pens.White, Sx + Length + b - c, Sy + Width * 19 / 36, Sx + Length + b + c, Sy + Width * 19 / 36)
        g.DrawLine(Pens.White, Sx + Length + b - c, Sy + Width / 6, Sx + Length + b + c, Sy + Width / 6)
        g.DrawLine(Pens.White, Sx + Length + b - c, Sy + Width * 23 / 36, Sx + Length + b + c, Sy + Width * 23 / 36)


        ' The label size follows Length, so Length 480 gives 20. It is kept at least 1 because a
        ' Font cannot be created with a size of zero.
        Dim size As Integer = Length / 24
        If size < 1 Then size = 1
        Using labelFont As New Font("宋体", size)
        ' Offsets that are multiples of size shift each label left or up, so it stays roughly
        ' centred as the figure scales.
        g.DrawString("窗洞", labelFont, Brushes.White, Sx + Length / 6 - size - 2, Sy + Width * 5 / 8 - size / 2)
        g.DrawString("玻璃窗", labelFont, Brushes.White, Sx + Length / 6 - size * 3 / 2 - 5, Sy + Width * 7 / 24 + 4)

        g.DrawString("侧板", labelFont, Brushes.White, Sx + Length * 13 / 48 - size * 2, Sy + Width / 2 - 5)
        g.DrawString("顶板", labelFont, Brushes.White, Sx + Length * 5 / 6 - size * 2, Sy + Width / 12 - size)
        g.DrawString("底板", labelFont, Brushes.White, Sx + Length * 5 / 6 - size * 2, Sy + Width * 7 / 12)

        ' The two characters are drawn separately, one above the other, so the label fits the
        ' narrow strip at 23L/24.
        g.DrawString("窗", labelFont, Brushes.White, Sx + Length * 23 / 24 - size / 4, Sy + Width / 6 + size - 1)
        g.DrawString("洞", labelFont, Brushes.White, Sx + Length * 23 / 24 - size / 4, Sy + Width / 2 - size * 2 + 1)


        ' The title is drawn above and left of the figure's corner, and the font is disposed when
        ' the Using block ends.
        g.DrawString("矩形飘窗（右侧板）", labelFont, Brushes.White, Sx - size * 3, Sy - size * 2)
        End Using

    End Sub


End Class
