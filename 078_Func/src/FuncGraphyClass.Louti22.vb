' Draws a detail sheet for a single straight-run stair with one side against a wall. The sheet
' holds a plan of two rectangles labelled TL1 and TL2 joined by tread lines, a stepped section
' outline, two square cross sections, dimension lines and captions. Every coordinate is a fraction
' of a Length by Width frame centred on CenterPt. The routine first places 18 editable text boxes
' holding the sizes values, each beside the dimension line or caption it belongs to, and appends
' them to the caller's collection. It then strokes the geometry through g.
Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' sizes must hold at least 18 entries, since boxes 1 to 18 read sizes(0) to sizes(17). textCol
    ''' is only appended to and is never cleared, so repeated calls keep adding boxes.
    ''' </summary>
    Private Sub louti22(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Microsoft.VisualBasic.Collection)
        ' b and c are set here before any placement or drawing uses them. c is half the length of
        ' every dimension tick. For example, a = 100 gives b = 20 and c = 5, so ticks are 10 long.
        b = a / 5 '梯段宽
        c = b / 4 '扶手宽度
        ' px, py is the frame's top-left corner. For example, CenterPt (400,300) with Length 640
        ' and Width 320 gives px 80 and py 140. The drawing spills outside the frame: up to 3W/16
        ' above it, right by b+2c, and down to about 35W/32.
        Dim px As Single = CenterPt.X - Length / 2
        Dim py As Single = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim textBox As TextBox '添加文本控件
        For i As Integer = 1 To 18
            textBox = New TextBox
            ' The integer i becomes the name "1" to "18", so a box's name is its sizes index plus
            ' one.
            textBox.Name = i
            textBox.Font = font
            textBox.Text = sizes(i - 1)
            ' The width grows with the text. For example, "120" gives (3+1)*6 = 24 pixels.
            textBox.Width = (textBox.Text.Length + 1) * 6
            textBox.BackColor = Color.Black
            textBox.BorderStyle = BorderStyle.None
            textBox.ForeColor = Color.LawnGreen
            Dim loc As Point
            ' Each case puts a box next to the drawn element it measures. The Single and Double
            ' sums are rounded to integers by Point.
            Select Case i
                Case 1
                    ' Box 1 sits just under the dimension line drawn at y = 9W/16 + b, which spans
                    ' the tread width below TL2.
                    loc = New Point(px + Length / 4 - 15, py + Width * 9 / 16 + b + 1)
                Case 2
                    loc = New Point(px + Length * 11 / 32 + 1, py + Width / 16 + c + 1)
                Case 3
                    loc = New Point(px + Length * 5 / 32 - 31, py + Width / 16 + c + 1)
                Case 4
                    ' Box 4 sits left of the vertical dimension at x = L/8 - b. The value 9W/32 is
                    ' the midpoint of that line's span, W/16 to W/2.
                    loc = New Point(px + Length / 8 - b - 20, py + Width * 9 / 32 - 7)
                Case 5
                    ' Box 5 sits right of the long dimension at x = L + b + c. Its span runs from
                    ' -W/8 to 6W/16, and the midpoint is W/8.
                    loc = New Point(px + Length + b + c, py + Width / 8 - 7)
                Case 6
                    ' Box 6 sits at the end of the leader line drawn to (40L/48, 5W/48).
                    loc = New Point(px + Length * 40 / 48, py + Width * 5 / 48 + 1)
                Case 7
                    loc = New Point(px + Length + c + 1, py - Width / 8 + 1)
                Case 8
                    ' Boxes 8 and 9 follow the "b1=" and "h1=" captions, which are drawn
                    ' 3*lenTextSmall further left at nearly the same heights.
                    loc = New Point(px + Length * 11 / 16 - 32, py + Width * 3 / 16 - 2 * c - 18)
                Case 9
                    loc = New Point(px + Length * 10 / 16 - c - 32, py + Width * 3 / 16 - 2)
                Case 10
                    loc = New Point(px + Length / 2 - c - 30, py + Width * 11 / 32 - 7)
                Case 11
                    ' Boxes 11 and 13 sit under the width dimensions of the two squares, at y =
                    ' 13W/16 + L/16 + c.
                    loc = New Point(px + Length * 18 / 32 + Width / 16 - 15, py + Width * 13 / 16 + Length / 16 + c + 1)
                Case 12
                    ' Boxes 12 and 14 sit beside the height dimensions of the squares. 12W/16 +
                    ' L/32 is the midpoint of 11W/16 and 13W/16 + L/16.
                    loc = New Point(px + Length * 19 / 32 + Width / 8 + c + 1, py + Width * 12 / 16 + Length / 32 - 7)
                Case 13
                    loc = New Point(px + Length * 28 / 32 + Width / 16 - 15, py + Width * 13 / 16 + Length / 16 + c + 1)
                Case 14
                    loc = New Point(px + Length * 29 / 32 + Width / 8 + c + 1, py + Width * 12 / 16 + Length / 32 - 7)
                Case 15
                    ' Boxes 15 to 18 follow the four captions drawn at x = px with the same y
                    ' fractions. Their x is taken from Width, not Length.
                    loc = New Point(px + Width * 7 / 16, py + Width * 26 / 32 - 2)
                Case 16
                    loc = New Point(px + Width * 7 / 16, py + Width * 29 / 32 - 2)
                Case 17
                    loc = New Point(px + Width * 7 / 16, py + Width * 32 / 32 - 2)
                Case 18
                    loc = New Point(px + Width * 7 / 16, py + Width * 35 / 32 - 2)
            End Select
            textBox.Location = loc
            pnlshow.Controls.Add(textBox)
            textCol.Add(textBox) '添加文本到文本集合
        Next

        '画大样图形
        g.DrawRectangle(Pens.LightBlue, px + CSng(Length / 8), py, CSng(Length / 4), CSng(Width / 16))
        g.DrawRectangle(Pens.LightBlue, px + CSng(Length / 8), py + CSng(Width / 2), CSng(Length / 4), CSng(Width / 16))
        ' Two vertical lines at 5L/32 and 11L/32 bound the treads in the gap between the two
        ' rectangles.
        g.DrawLine(Pens.Yellow, px + CSng(Length * 5 / 32), py + CSng(Width / 16), px + CSng(Length * 5 / 32), py + CSng(Width / 2))
        g.DrawLine(Pens.Yellow, px + CSng(Length * 11 / 32), py + CSng(Width / 16), px + CSng(Length * 11 / 32), py + CSng(Width / 2))
        ' i = 1 to 6 gives tread lines at y = 2W/16 through 7W/16, each W/16 apart.
        For i = 1 To 6
            g.DrawLine(Pens.Yellow, px + CSng(Length * 5 / 32), py + CSng(Width * (1 + i) / 16), px + CSng(Length * 11 / 32), py + CSng(Width * (1 + i) / 16))
        Next
        ' Each red pair is a shaft plus a short stroke forming an arrowhead. The first head is at
        ' the lower end and the second at the upper end.
        g.DrawLine(Pens.Red, px + CSng(Length * 5 / 16), py - CSng(Width * 2 / 16), px + CSng(Length * 5 / 16), py + CSng(Width * 3 / 16))
        g.DrawLine(Pens.Red, px + CSng(Length * 5 / 16), py + CSng(Width * 3 / 16), px + CSng(Length * 5 / 16) + 3, py + CSng(Width * 3 / 16) - 4)
        g.DrawLine(Pens.Red, px + CSng(Length * 3 / 16), py + CSng(Width * 6 / 16), px + CSng(Length * 3 / 16), py + CSng(Width * 11 / 16))
        g.DrawLine(Pens.Red, px + CSng(Length * 3 / 16), py + CSng(Width * 6 / 16), px + CSng(Length * 3 / 16) - 3, py + CSng(Width * 6 / 16) + 4)
        ' The size is rounded to an integer and clamped to 1, because a Font size must be
        ' positive. For example, Width 320 gives 18, so the fonts are 18, 19 and 20. Width 16
        ' would give -1, which is raised to 1.
        Dim lenTextSmall As Integer = Width / 16 - 2
        If lenTextSmall < 1 Then lenTextSmall = 1
        Dim fontSmall As New Font("宋体", lenTextSmall)
        Dim fontMid As New Font("宋体", lenTextSmall + 1)
        Dim fontTitle As New Font("宋体", lenTextSmall + 2)
        g.DrawString("TL1", fontSmall, Brushes.LightBlue, px + CSng(Length / 4 - CInt(Width / 16)), py + 0) '梯形1
        g.DrawString("TL2", fontSmall, Brushes.LightBlue, px + CSng(Length / 4 - CInt(Width / 16)), py + CSng(Width / 2)) '梯形2

        ' The outline starts at the top right and steps down-left seven times, each step L/16
        ' across and W/16 down, to p16. It drops to p17, returns through p18 and p19, and rises
        ' diagonally to p21 before closing at p23 and back to p1.
        Dim p1 As New PointF(px + CSng(Length), py - CSng(Width / 8))
        Dim p3 As New PointF(px + CSng(Length * 15 / 16), py - CSng(Width / 8))
        Dim p4 As New PointF(px + CSng(Length * 15 / 16), py - CSng(Width / 16))
        Dim p5 As New PointF(px + CSng(Length * 14 / 16), py - CSng(Width / 16))
        Dim p6 As New PointF(px + CSng(Length * 14 / 16), py)
        Dim p7 As New PointF(px + CSng(Length * 13 / 16), py)
        Dim p8 As New PointF(px + CSng(Length * 13 / 16), py + CSng(Width / 16))
        Dim p9 As New PointF(px + CSng(Length * 12 / 16), py + CSng(Width / 16))
        Dim p10 As New PointF(px + CSng(Length * 12 / 16), py + CSng(Width * 2 / 16))
        Dim p2 As New PointF(px + CSng(Length * 11 / 16), py + CSng(Width * 2 / 16))
        Dim p11 As New PointF(px + CSng(Length * 11 / 16), py + CSng(Width * 3 / 16))
        Dim p12 As New PointF(px + CSng(Length * 10 / 16), py + CSng(Width * 3 / 16))
        Dim p13 As New PointF(px + CSng(Length * 10 / 16), py + CSng(Width * 4 / 16))
        Dim p14 As New PointF(px + CSng(Length * 9 / 16), py + CSng(Width * 4 / 16))
        Dim p15 As New PointF(px + CSng(Length * 9 / 16), py + CSng(Width * 5 / 16))
        Dim p16 As New PointF(px + CSng(Length * 8 / 16), py + CSng(Width * 5 / 16))
        Dim p17 As New PointF(px + CSng(Length * 8 / 16), py + CSng(Width * 7 / 16))
        Dim p18 As New PointF(px + CSng(Length * 9 / 16), py + CSng(Width * 7 / 16))
        Dim p19 As New PointF(px + CSng(Length * 9 / 16), py + CSng(Width * 6 / 16))
        Dim p21 As New PointF(px + CSng(Length * 15 / 16), py)
        Dim p22 As New PointF(px + CSng(Length * 15 / 16), py + CSng(Width / 16))
        Dim p23 As New PointF(px + CSng(Length), py + CSng(Width / 16))
        ' The array order defines the outline, which is why p2 comes after p10 and not in name
        ' order.
        Dim polygonPts() As PointF = {p1, p3, p4, p5, p6, p7, p8, p9, p10, p2, p11, p12, p13, p14, p15, p16, p17, p18, p19, p21, p22, p23}
        g.DrawPolygon(Pens.Yellow, polygonPts)
        ' The white leaders point from each "TL" caption back to the section.
        g.DrawLine(Pens.White, px + CSng(Length * 9 / 16) + 5, py + CSng(Width * 6 / 16) + 2, px + CSng(Length * 17 / 32), py + CSng(Width * 6 / 16)) '引出指向标高
        g.DrawLine(Pens.White, px + CSng(Length * 15 / 16) + 8, py + CSng(Width / 16) + 5, px + CSng(Length * 31 / 32), py - CSng(Width / 32)) '引出指向标高
        g.DrawString("TL1", fontSmall, Brushes.LightBlue, px + CSng(Length * 9 / 16) + 5, py + CSng(Width * 6 / 16) + 2) '梯形1
        g.DrawString("TL2", fontSmall, Brushes.LightBlue, px + CSng(Length * 15 / 16) + 8, py + CSng(Width / 16) + 5) '梯形2
        ' Both squares have side L/16 + W/8. For example, L = 640 and W = 320 give 80.
        g.DrawRectangle(Pens.LightBlue, px + CSng(Length * 17 / 32), py + CSng(Width * 11 / 16), CSng(Length / 16 + Width / 8), CSng(Length / 16 + Width / 8)) '中部梯形1
        g.DrawRectangle(Pens.LightBlue, px + CSng(Length * 27 / 32), py + CSng(Width * 11 / 16), CSng(Length / 16 + Width / 8), CSng(Length / 16 + Width / 8)) '中部梯形2
        Dim myPen As New Pen(Color.LawnGreen, 5)
        ' The thick line is exactly one square width long and is drawn at y = 17W/16.
        g.DrawLine(myPen, px + CSng(Length * 17 / 32), py + CSng(Width * 17 / 16), px + CSng(Length * 19 / 32 + Width / 8), py + CSng(Width * 17 / 16)) '两梯形同一边
        g.DrawLine(myPen, px + CSng(Length * 27 / 32), py + CSng(Width * 17 / 16), px + CSng(Length * 29 / 32 + Width / 8), py + CSng(Width * 17 / 16)) '两梯形同一边
        ' The captions are shifted left by about 1.5 font sizes so they sit roughly centred under
        ' the squares.
        g.DrawString("TL1", fontSmall, Brushes.LightBlue, px + CSng(Length * 9 / 16 + Width / 16 - lenTextSmall * 3 / 2), py + CSng(Width * 17 / 16) + 2) '中部梯形1标注
        g.DrawString("TL2", fontSmall, Brushes.LightBlue, px + CSng(Length * 14 / 16 + Width / 16 - lenTextSmall * 3 / 2), py + CSng(Width * 17 / 16) + 2) '中部梯形2标注
        myPen.Dispose()

        '标注
        g.DrawString("单跑直行楼梯(一边靠墙)", fontTitle, Brushes.White, px, py - CSng(Width * 3 / 16))
        ' The four captions at 26/32 to 35/32 of Width line up with text boxes 15 to 18.
        g.DrawString("梯段阶数n1=", fontMid, Brushes.White, px, py + CSng(Width * 26 / 32))
        g.DrawString("栏杆高度:", fontMid, Brushes.White, px, py + CSng(Width * 29 / 32))
        g.DrawString("扶手距边:", fontMid, Brushes.White, px, py + CSng(Width * 32 / 32))
        g.DrawString("踢脚高度:", fontMid, Brushes.White, px, py + CSng(Width * 35 / 32))

        ' Each dimension is a main line plus two cross ticks of length 2c centred on its ends.
        ' This first one spans the tread run, W/16 to W/2.
        g.DrawLine(Pens.White, px + CSng(Length / 8 - b), py + CSng(Width / 16), px + CSng(Length / 8 - b), py + CSng(Width / 2))
        g.DrawLine(Pens.White, px + CSng(Length / 8 - b + c), py + CSng(Width / 16), px + CSng(Length / 8 - b - c), py + CSng(Width / 16))
        g.DrawLine(Pens.White, px + CSng(Length / 8 - b + c), py + CSng(Width / 2), px + CSng(Length / 8 - b - c), py + CSng(Width / 2))
        ' These two short dimensions cover the gaps from the rectangle edges, L/8 and 3L/8, to the
        ' tread lines. Boxes 3 and 2 show their values.
        g.DrawLine(Pens.White, px + CSng(Length / 8), py + CSng(Width / 16 + c), px + CSng(Length * 5 / 32), py + CSng(Width / 16 + c))
        g.DrawLine(Pens.White, px + CSng(Length / 8), py + CSng(Width / 16), px + CSng(Length / 8), py + CSng(Width / 16 + 2 * c))
        g.DrawLine(Pens.White, px + CSng(Length * 3 / 8), py + CSng(Width / 16 + c), px + CSng(Length * 11 / 32), py + CSng(Width / 16 + c))
        g.DrawLine(Pens.White, px + CSng(Length * 3 / 8), py + CSng(Width / 16), px + CSng(Length * 3 / 8), py + CSng(Width / 16 + 2 * c))
        ' This dimension spans the tread width, 5L/32 to 11L/32, below TL2. It has vertical ticks
        ' at both ends.
        g.DrawLine(Pens.White, px + CSng(Length * 5 / 32), py + CSng(Width * 9 / 16 + b), px + CSng(Length * 11 / 32), py + CSng(Width * 9 / 16 + b))
        g.DrawLine(Pens.White, px + CSng(Length * 5 / 32), py + CSng(Width * 9 / 16 + b - c), px + CSng(Length * 5 / 32), py + CSng(Width * 9 / 16 + b + c))
        g.DrawLine(Pens.White, px + CSng(Length * 11 / 32), py + CSng(Width * 9 / 16 + b - c), px + CSng(Length * 11 / 32), py + CSng(Width * 9 / 16 + b + c))
        ' This vertical dimension covers 5W/16 to 6W/16 at x = L/2 - c. Box 10 shows its value.
        g.DrawLine(Pens.White, px + CSng(Length * 8 / 16 - c), py + CSng(Width * 5 / 16), px + CSng(Length * 8 / 16 - c), py + CSng(Width * 6 / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 8 / 16), py + CSng(Width * 5 / 16), px + CSng(Length * 8 / 16 - 2 * c), py + CSng(Width * 5 / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 8 / 16), py + CSng(Width * 6 / 16), px + CSng(Length * 8 / 16 - 2 * c), py + CSng(Width * 6 / 16))
        ' On the right, a short dimension covers -W/8 to -W/16 (box 7). A long one at x = L + c +
        ' b covers -W/8 to 6W/16 (box 5).
        g.DrawLine(Pens.White, px + CSng(Length + c), py - CSng(Width / 8), px + CSng(Length + c), py - CSng(Width / 16))
        g.DrawLine(Pens.White, px + CSng(Length), py - CSng(Width / 8), px + CSng(Length + 2 * c), py - CSng(Width / 8))
        g.DrawLine(Pens.White, px + CSng(Length), py - CSng(Width / 16), px + CSng(Length + 2 * c), py - CSng(Width / 16))
        g.DrawLine(Pens.White, px + CSng(Length + c + b), py - CSng(Width / 8), px + CSng(Length + c + b), py + CSng(Width * 6 / 16))
        g.DrawLine(Pens.White, px + CSng(Length + b), py + CSng(Width * 6 / 16), px + CSng(Length + 2 * c + b), py + CSng(Width * 6 / 16))
        g.DrawLine(Pens.White, px + CSng(Length + b), py - CSng(Width / 8), px + CSng(Length + 2 * c + b), py - CSng(Width / 8))
        ' This horizontal dimension spans 9L/16 to 15L/16, six step runs, and carries the
        ' "(n1-1)*b1" caption.
        g.DrawLine(Pens.White, px + CSng(Length * 9 / 16), py + CSng(Width * 7 / 16 + b), px + CSng(Length * 15 / 16), py + CSng(Width * 7 / 16 + b))
        g.DrawLine(Pens.White, px + CSng(Length * 9 / 16), py + CSng(Width * 7 / 16 + b - c), px + CSng(Length * 9 / 16), py + CSng(Width * 7 / 16 + b + c))
        g.DrawLine(Pens.White, px + CSng(Length * 15 / 16), py + CSng(Width * 7 / 16 + b - c), px + CSng(Length * 15 / 16), py + CSng(Width * 7 / 16 + b + c))
        g.DrawString("(n1-1)*b1", fontSmall, Brushes.Red, px + CSng(Length * 3 / 4) - lenTextSmall * 3, py + CSng(Width * 7 / 16 + b) - lenTextSmall - 3)
        ' One step of the section is dimensioned here. The vertical line measures the rise (h1,
        ' box 9) and the horizontal line measures the run (b1, box 8).
        g.DrawLine(Pens.White, px + CSng(Length * 10 / 16 - c), py + CSng(Width * 3 / 16), px + CSng(Length * 10 / 16 - c), py + CSng(Width * 4 / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 10 / 16), py + CSng(Width * 3 / 16), px + CSng(Length * 10 / 16 - 2 * c), py + CSng(Width * 3 / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 10 / 16), py + CSng(Width * 3 / 16 - c), px + CSng(Length * 11 / 16), py + CSng(Width * 3 / 16 - c))
        g.DrawLine(Pens.White, px + CSng(Length * 10 / 16), py + CSng(Width * 3 / 16), px + CSng(Length * 10 / 16), py + CSng(Width * 3 / 16 - 2 * c))
        g.DrawString("h1=", fontSmall, Brushes.White, px + CSng(Length * 10 / 16 - c - 32 - lenTextSmall * 3), py + CSng(Width * 3 / 16))
        g.DrawString("b1=", fontSmall, Brushes.White, px + CSng(Length * 11 / 16 - 32 - lenTextSmall * 3), py + CSng(Width * 3 / 16 - 2 * c - 16))
        ' The fonts are disposed only after the last DrawString. The lines below draw only
        ' strokes.
        fontSmall.Dispose()
        fontMid.Dispose()
        fontTitle.Dispose()
        ' This leader runs from the step corner at (13L/16, W/16) to box 6, and the next line adds
        ' a short stroke near it.
        g.DrawLine(Pens.White, px + CSng(Length * 13 / 16), py + CSng(Width / 16), px + CSng(Length * 40 / 48), py + CSng(Width * 5 / 48))
        g.DrawLine(Pens.White, px + CSng(Length * 40 / 48), py + CSng(Width * 4 / 96), px + CSng(Length * 38 / 48), py + CSng(Width * 8 / 96))
        ' These are the width dimensions under each square, one square side long, with end ticks.
        g.DrawLine(Pens.White, px + CSng(Length * 17 / 32), py + CSng(Width * 13 / 16 + Length / 16 + c), px + CSng(Length * 19 / 32 + Width / 8), py + CSng(Width * 13 / 16 + Length / 16 + c))
        g.DrawLine(Pens.White, px + CSng(Length * 17 / 32), py + CSng(Width * 13 / 16 + Length / 16), px + CSng(Length * 17 / 32), py + CSng(Width * 13 / 16 + Length / 16 + 2 * c))
        g.DrawLine(Pens.White, px + CSng(Length * 19 / 32 + Width / 8), py + CSng(Width * 13 / 16 + Length / 16), px + CSng(Length * 19 / 32 + Width / 8), py + CSng(Width * 13 / 16 + Length / 16 + 2 * c))
        g.DrawLine(Pens.White, px + CSng(Length * 27 / 32), py + CSng(Width * 13 / 16 + Length / 16 + c), px + CSng(Length * 29 / 32 + Width / 8), py + CSng(Width * 13 / 16 + Length / 16 + c))
        g.DrawLine(Pens.White, px + CSng(Length * 27 / 32), py + CSng(Width * 13 / 16 + Length / 16), px + CSng(Length * 27 / 32), py + CSng(Width * 13 / 16 + Length / 16 + 2 * c))
        g.DrawLine(Pens.White, px + CSng(Length * 29 / 32 + Width / 8), py + CSng(Width * 13 / 16 + Length / 16), px + CSng(Length * 29 / 32 + Width / 8), py + CSng(Width * 13 / 16 + Length / 16 + 2 * c))
        ' These are the height dimensions beside each square, from 11W/16 to 13W/16 + L/16,
        ' matching the square side.
        g.DrawLine(Pens.White, px + CSng(Length * 19 / 32 + Width / 8 + c), py + CSng(Width * 11 / 16), px + CSng(Length * 19 / 32 + Width / 8 + c), py + CSng(Width * 13 / 16 + Length / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 19 / 32 + Width / 8), py + CSng(Width * 11 / 16), px + CSng(Length * 19 / 32 + Width / 8 + 2 * c), py + CSng(Width * 11 / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 19 / 32 + Width / 8), py + CSng(Width * 13 / 16 + Length / 16), px + CSng(Length * 19 / 32 + Width / 8 + 2 * c), py + CSng(Width * 13 / 16 + Length / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 29 / 32 + Width / 8 + c), py + CSng(Width * 11 / 16), px + CSng(Length * 29 / 32 + Width / 8 + c), py + CSng(Width * 13 / 16 + Length / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 29 / 32 + Width / 8), py + CSng(Width * 11 / 16), px + CSng(Length * 29 / 32 + Width / 8 + 2 * c), py + CSng(Width * 11 / 16))
        g.DrawLine(Pens.White, px + CSng(Length * 29 / 32 + Width / 8), py + CSng(Width * 13 / 16 + Length / 16), px + CSng(Length * 29 / 32 + Width / 8 + 2 * c), py + CSng(Width * 13 / 16 + Length / 16))
    End Sub
End Class
