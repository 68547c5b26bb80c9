' Draws three line figures through the class member g, each placed by fixed fractions of a length
' and a width so that it scales with them. DrawDPC draws two open brackets joined by yellow lines,
' choosing the shape by which of three sizes are zero. It uses the class fields length and width
' from a corner the caller gives. muqiang and baowenceng take Length and Width as arguments and
' centre their figures on CenterPt. Both first empty the panel with ClearPanelBoxes and
' Controls.Clear, so controls from an earlier figure are removed before drawing; only muqiang adds
' a text box back.
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' 绘制地平层图形
    ''' </summary>
    ''' <param name="size1">2 号</param>
    ''' <param name="size3">4 号</param>
    ''' <param name="size4">5 号</param>
    ''' <param name="leftx">地平图的最左上角的坐标</param>
    ''' <param name="lefty">地平图的最左上角的坐标</param>
    Private Sub DrawDPC(ByVal size1 As Integer, ByVal size3 As Integer, ByVal size4 As Integer, ByVal leftx As Single, ByVal lefty As Single)
        ' Only whether each size is zero matters, and the eight branches cover every zero/nonzero
        ' combination. size3 picks the left bracket or a lone vertical at length/16, and size1
        ' picks the middle bracket or a lone vertical at 13/48. size4 picks a top at width/4 with
        ' three yellow lines, or a lower top at 7/24 with one.
        If size1 <> 0 And size3 <> 0 And size4 <> 0 Then
            ' With length 480 and width 240, the left bracket spans leftx+10 to leftx+30 and
            ' lefty+140 up to lefty+60. It is one polyline (up, across, back down), so its bottom
            ' stays open.
            Dim left_p1 As PointF = New PointF(leftx + length / 48, lefty + width * 7 / 12)
            Dim left_p2 As PointF = New PointF(leftx + length / 48, lefty + width / 4)
            Dim left_p3 As PointF = New PointF(leftx + length / 16, lefty + width / 4)
            Dim left_p4 As PointF = New PointF(leftx + length / 16, lefty + width * 7 / 12)
            Dim leftPArray() As PointF = {left_p1, left_p2, left_p3, left_p4}
            g.DrawLines(Pens.DarkGray, leftPArray)

            ' The middle bracket spans 13/48 to 15/48 of length (130 to 150 in the example), so
            ' the gap between the brackets runs from length/16 to 13/48 (30 to 130).
            Dim mid_p1 As PointF = New PointF(leftx + length * 13 / 48, lefty + width * 7 / 12)
            Dim mid_p2 As PointF = New PointF(leftx + length * 13 / 48, lefty + width / 4)
            Dim mid_p3 As PointF = New PointF(leftx + length * 15 / 48, lefty + width / 4)
            Dim mid_p4 As PointF = New PointF(leftx + length * 15 / 48, lefty + width * 7 / 12)
            Dim midPArray() As PointF = {mid_p1, mid_p2, mid_p3, mid_p4}
            g.DrawLines(Pens.DarkGray, midPArray)

            ' Three yellow lines cross the gap: at the top (y 60 in the example), at 7/24 of width
            ' (70), and 2 pixels below that (72) to give a doubled line. The 2-pixel step does not
            ' scale with width.
            g.DrawLine(Pens.Yellow, New PointF(leftx + length / 16, lefty + width / 4), New PointF(leftx + length * 13 / 48, lefty + width / 4))
            g.DrawLine(Pens.Yellow, New PointF(leftx + length / 16, lefty + width * 7 / 24), New PointF(leftx + length * 13 / 48, lefty + width * 7 / 24))
            g.DrawLine(Pens.Yellow, New PointF(leftx + length / 16, lefty + width * 7 / 24 + 2), New PointF(leftx + length * 13 / 48, lefty + width * 7 / 24 + 2))

        ElseIf size1 = 0 And size3 <> 0 And size4 <> 0 Then
            Dim left_p1 As PointF = New PointF(leftx + length / 48, lefty + width * 7 / 12)
            Dim left_p2 As PointF = New PointF(leftx + length / 48, lefty + width / 4)
            Dim left_p3 As PointF = New PointF(leftx + length / 16, lefty + width / 4)
            Dim left_p4 As PointF = New PointF(leftx + length / 16, lefty + width * 7 / 12)
            Dim leftPArray() As PointF = {left_p1, left_p2, left_p3, left_p4}
            g.DrawLines(Pens.DarkGray, leftPArray)

            ' With size1 zero, the middle bracket shrinks to its left edge, still from width/4 to
            ' 7/12, so the yellow lines still end on a vertical.
            g.DrawLine(Pens.DarkGray, leftx + length * 13 / 48, lefty + width / 4, leftx + length * 13 / 48, lefty + width * 7 / 12)

            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width / 4, leftx + length * 13 / 48, lefty + width / 4)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 24)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24 + 2, leftx + length * 13 / 48, lefty + width * 7 / 24 + 2)
        ElseIf size1 <> 0 And size3 = 0 And size4 <> 0 Then
            Dim mid_p1 As PointF = New PointF(leftx + length * 13 / 48, lefty + width * 7 / 12)
            Dim mid_p2 As PointF = New PointF(leftx + length * 13 / 48, lefty + width / 4)
            Dim mid_p3 As PointF = New PointF(leftx + length * 15 / 48, lefty + width / 4)
            Dim mid_p4 As PointF = New PointF(leftx + length * 15 / 48, lefty + width * 7 / 12)
            Dim midPArray() As PointF = {mid_p1, mid_p2, mid_p3, mid_p4}
            g.DrawLines(Pens.DarkGray, midPArray)


            ' With size3 zero, the left bracket shrinks to its right edge at length/16, where the
            ' yellow lines start.
            g.DrawLine(Pens.DarkGray, leftx + length / 16, lefty + width / 4, leftx + length / 16, lefty + width * 7 / 12)

            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width / 4, leftx + length * 13 / 48, lefty + width / 4)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 24)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24 + 2, leftx + length * 13 / 48, lefty + width * 7 / 24 + 2)
        ElseIf size1 <> 0 And size3 <> 0 And size4 = 0 Then
            ' With size4 zero, both brackets start at 7/24 instead of width/4 (70 rather than 60
            ' in the example), and only the single yellow line at that height is drawn.
            Dim leftUp As PointF = New PointF(leftx + length / 48, lefty + width * 7 / 12)
            Dim leftDown As PointF = New PointF(leftx + length / 48, lefty + width * 7 / 24)
            Dim leftLeft As PointF = New PointF(leftx + length / 16, lefty + width * 7 / 24)
            Dim leftRight As PointF = New PointF(leftx + length / 16, lefty + width * 7 / 12)
            Dim leftPArray() As PointF = {leftUp, leftDown, leftLeft, leftRight}
            g.DrawLines(Pens.DarkGray, leftPArray)
            Dim midUp As PointF = New PointF(leftx + length * 13 / 48, lefty + width * 7 / 12)
            Dim midDown As PointF = New PointF(leftx + length * 13 / 48, lefty + width * 7 / 24)
            Dim midLeft As PointF = New PointF(leftx + length * 15 / 48, lefty + width * 7 / 24)
            Dim midRight As PointF = New PointF(leftx + length * 15 / 48, lefty + width * 7 / 12)
            Dim midPArray() As PointF = {midUp, midDown, midLeft, midRight}
            g.DrawLines(Pens.DarkGray, midPArray)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 24)
        ElseIf size1 = 0 And size3 = 0 And size4 <> 0 Then
            ' Both brackets reduce to their inner verticals, but the top stays at width/4 because
            ' size4 is nonzero, so all three yellow lines remain.
            g.DrawLine(Pens.DarkGray, leftx + length * 13 / 48, lefty + width / 4, leftx + length * 13 / 48, lefty + width * 7 / 12)
            g.DrawLine(Pens.DarkGray, leftx + length / 16, lefty + width / 4, leftx + length / 16, lefty + width * 7 / 12)

            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width / 4, leftx + length * 13 / 48, lefty + width / 4)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 24)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24 + 2, leftx + length * 13 / 48, lefty + width * 7 / 24 + 2)
        ElseIf size1 = 0 And size3 <> 0 And size4 = 0 Then
            Dim leftUp As PointF = New PointF(leftx + length / 48, lefty + width * 7 / 12)
            Dim leftDown As PointF = New PointF(leftx + length / 48, lefty + width * 7 / 24)
            Dim leftLeft As PointF = New PointF(leftx + length / 16, lefty + width * 7 / 24)
            Dim leftRight As PointF = New PointF(leftx + length / 16, lefty + width * 7 / 12)
            Dim leftPArray() As PointF = {leftUp, leftDown, leftLeft, leftRight}
            g.DrawLines(Pens.DarkGray, leftPArray)

            ' The lone vertical starts at 7/24 here, matching the lowered bracket top used
            ' whenever size4 is zero.
            g.DrawLine(Pens.DarkGray, leftx + length * 13 / 48, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 12)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 24)
        ElseIf size1 <> 0 And size3 = 0 And size4 = 0 Then
            Dim midUp As PointF = New PointF(leftx + length * 13 / 48, lefty + width * 7 / 12)
            Dim midDown As PointF = New PointF(leftx + length * 13 / 48, lefty + width * 7 / 24)
            Dim midLeft As PointF = New PointF(leftx + length * 15 / 48, lefty + width * 7 / 24)
            Dim midRight As PointF = New PointF(leftx + length * 15 / 48, lefty + width * 7 / 12)
            Dim midPArray() As PointF = {midUp, midDown, midLeft, midRight}
            g.DrawLines(Pens.DarkGray, midPArray)

            g.DrawLine(Pens.DarkGray, leftx + length / 16, lefty + width * 7 / 24, leftx + length / 16, lefty + width * 7 / 12)

            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 24)
        ElseIf size1 = 0 And size3 = 0 And size4 = 0 Then
            ' All sizes zero gives the smallest form: two inner verticals from 7/24 to 7/12 and
            ' one yellow line between them.
            g.DrawLine(Pens.DarkGray, leftx + length * 13 / 48, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 12)
            g.DrawLine(Pens.DarkGray, leftx + length / 16, lefty + width * 7 / 24, leftx + length / 16, lefty + width * 7 / 12)
            g.DrawLine(Pens.Yellow, leftx + length / 16, lefty + width * 7 / 24, leftx + length * 13 / 48, lefty + width * 7 / 24)
        End If

    End Sub

    ''' <summary>
    ''' 绘制墙体
    ''' </summary>
    ''' <param name="pnlshow">显示图形的panel</param>
    ''' <param name="graphyid">图形ID</param>
    ''' <param name="Length">村长</param>
    ''' <param name="Width">村宽</param>
    ''' <param name="sizes">所有尺寸</param>
    ''' <param name="textCol">所有textBox的集合</param>
    Private Sub muqiang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        b = a / 5
        ' fontSize is Length/20 converted to Integer (Length 200 gives 10). It sets both the label
        ' font size and the offset of the text box.
        Dim fontSize As Integer = Length / 20
        ' x, y is the top-left corner of a Length by Width figure centred on CenterPt.
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ' After both clears, the panel holds only the box added below.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim W1 As TextBox = New TextBox
        W1.Name = "1"
        W1.Font = font
        ' Only sizes(0) gets a box here. The box is 6 pixels wide per character plus one spare
        ' character, so "240" gives 24 pixels.
        W1.Text = sizes(0)
        W1.Width = (W1.Text.Length + 1) * 6
        W1.BackColor = Color.Black
        W1.BorderStyle = BorderStyle.None
        W1.ForeColor = Color.LawnGreen
        ' The box sits 4*fontSize right of where the label starts, at the same height y-b, above
        ' the rectangle's top edge.
        W1.Location = New Point(x + 4 * fontSize, y - b)
        pnlshow.Controls.Add(W1)
        ' textCol receives the same box that was put on the panel.
        textCol.Add(W1)
        ' The Using block disposes the label font right after the string is drawn.
        Using labelFont As Font = New Font("宋体", fontSize)
            g.DrawString("墙厚：", labelFont, Brushes.White, x, y - b)
        End Using
        Dim xoy As Integer '材料宽

        g.DrawRectangle(Pens.Yellow, x, y, CInt(Length), CInt(Width))
        ' The arc is the lower-right quarter of an ellipse centred at (x+Length/4, y), with
        ' half-axes 7*Length/20 and Width. It runs from (x+3*Length/5, y) on the top edge down to
        ' (x+Length/4, y+Width) on the bottom edge.
        g.DrawArc(Pens.Yellow, CInt(x - Length / 10), CInt(y - Width), CInt(Length * 7 / 10), CInt(Width * 2), 0, 90)
        ' The vertical at 3/10 of Length ends on the arc. It is Length/20 right of the ellipse
        ' centre, so its depth is Width*sqrt(1-1/49) = Width*4*sqrt(3)/7. With Width 140 that is
        ' about 138.6, which CInt makes 139.
        g.DrawLine(Pens.Yellow, x + CInt(Length * 6 / 20), y, x + CInt(Length * 6 / 20), y + CInt(Width * 4 * System.Math.Sqrt(3.0) / 7))
        ' The row line at 2/3 of Width also ends on the arc: at that depth the arc lies
        ' 7*Length/20*sqrt(5/9) = 7*Length*sqrt(5)/60 right of the centre. Any change to the arc
        ' box means recomputing these end points.
        g.DrawLine(Pens.Yellow, x, y + CInt(Width * 2 / 3), x + CInt(Length * 7 * System.Math.Sqrt(5.0) / 60 + Length / 4), y + CInt(Width * 2 / 3))
        ' At 1/3 of Width the factor is sqrt(8/9), which gives 7*Length*sqrt(2)/30.
        g.DrawLine(Pens.Yellow, x, y + CInt(Width / 3), x + CInt(Length * 7 * System.Math.Sqrt(2.0) / 30 + Length / 4), y + CInt(Width / 3))
        ' xoy is Width/18 converted to Integer (Width 140 gives 8). It is the pen width and also
        ' the base for ring size and insets.
        xoy = Width / 18
        Dim pen As Pen = New Pen(Color.Yellow, xoy)
        ' Each ring's square is xoy+2 wide. It is placed xoy*3/4 in from a cell's left or top
        ' line, or xoy*7/4+2 in from its right or bottom line, which leaves it xoy*3/4 from either
        ' side. Cells are the three Width/3 rows of the columns 0 to 3/10 and 3/10 to 6/10 of
        ' Length.
        g.DrawEllipse(pen, x + CInt(xoy * 3 / 4), y + CInt(xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(xoy * 3 / 4), y + CInt(Width / 3 - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 - xoy * 7 / 4) - 2, y + CInt(xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 - xoy * 7 / 4) - 2, y + CInt(Width / 3 - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(xoy * 3 / 4), y + CInt(Width / 3 + xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(xoy * 3 / 4), y + CInt(Width * 2 / 3 - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 - xoy * 7 / 4) - 2, y + CInt(Width / 3 + xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 - xoy * 7 / 4) - 2, y + CInt(Width * 2 / 3 - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(xoy * 3 / 4), y + CInt(Width * 2 / 3 + xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(xoy * 3 / 4), y + CInt(Width - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 - xoy * 7 / 4) - 2, y + CInt(Width * 2 / 3 + xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 - xoy * 7 / 4) - 2, y + CInt(Width - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        ' In the second column only some corners get rings: all four in the top row, the two left
        ' ones in the middle row, and the top-left one in the bottom row.
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 + xoy * 3 / 4), y + CInt(xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 + xoy * 3 / 4), y + CInt(Width / 3 - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 6 / 10 - xoy * 7 / 4) - 2, y + CInt(xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 6 / 10 - xoy * 7 / 4) - 2, y + CInt(Width / 3 - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 + xoy * 3 / 4), y + CInt(Width / 3 + xoy * 3 / 4), xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 + xoy * 3 / 4), y + CInt(Width * 2 / 3 - xoy * 7 / 4) - 2, xoy + 2, xoy + 2)
        g.DrawEllipse(pen, x + CInt(Length * 3 / 10 + xoy * 3 / 4), y + CInt(Width * 2 / 3 + xoy * 3 / 4), xoy + 2, xoy + 2)
        ' The pen was created here, so it is disposed here; the shared Pens and Brushes are not.
        pen.Dispose()
    End Sub


    ''' <summary>
    ''' 绘制保温层
    ''' </summary>
    ''' <param name="pnlshow">显示图形的panel</param>
    ''' <param name="graphyid">图形ID</param>
    ''' <param name="Length">村长</param>
    ''' <param name="Width">村宽</param>
    ''' <param name="sizes">所有尺寸</param>
    ''' <param name="textCol">所有textBox的集合</param>
    Private Sub baowenceng(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' x, y is the top-left corner of a Length by Width figure centred on CenterPt.
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ' No control is added afterwards, so the panel is left empty.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        ' The outline goes up the left side (5/6 to 1/3 of Width), then to the top point at 13/15
        ' of Length, then to the right corner (Length, Width/9). It then comes back to the near
        ' corner (2*Length/15, 4*Width/9) and down to (2*Length/15, 17*Width/18).
        Dim P1 As PointF = New PointF(x, y + Width * 5 / 6)
        Dim P2 As PointF = New PointF(x, y + Width / 3)
        Dim P3 As PointF = New PointF(x + Length * 13 / 15, y)
        Dim P4 As PointF = New PointF(x + Length, y + Width / 9)
        Dim P5 As PointF = New PointF(x + Length * 2 / 15, y + Width * 8 / 18)
        Dim P6 As PointF = New PointF(x + Length * 2 / 15, y + Width * 17 / 18)
        Dim pa() As PointF = {P1, P2, P3, P4, P5, P6}
        g.DrawPolygon(Pens.Yellow, pa)
        ' P2 to P5 splits the outline into a left end face and a top face. P5 to P4 drops Width/3
        ' over 13*Length/15, and every later slanted line is parallel to it.
        g.DrawLine(Pens.Yellow, x, y + Width / 3, x + Length * 2 / 15, y + Width * 8 / 18)
        ' The right edge drops to 37/90 of Width, which is 3*Width/10 below P4, to meet the line
        ' drawn further down.
        g.DrawLine(Pens.Yellow, x + Length, y + Width / 9, x + Length, y + Width * 7 / 15 - Width / 18)
        ' The orange-red part repeats the lower front shifted by (Length/15, Width/18). Its short
        ' edges join the yellow figure to front corners at x+Length/5 and x+16*Length/15.
        g.DrawLine(Pens.OrangeRed, x + Length * 2 / 15, y + Width * 17 / 18, x + Length / 5, y + Width)

        ' It starts at 67/90 of Width, which is 3*Width/10 below P5.
        g.DrawLine(Pens.OrangeRed, x + Length * 2 / 15, y + Width * 17 / 18 - Width / 5, x + Length / 5, y + Width * 4 / 5)
        ' The shifted front face is Width/5 tall, from 4/5 to the full Width.
        g.DrawLine(Pens.OrangeRed, x + Length / 5, y + Width, x + Length / 5, y + Width * 4 / 5)
        ' Both long orange-red edges fall Width/3 over 13*Length/15, the same slope as P5 to P4.
        g.DrawLine(Pens.OrangeRed, x + Length / 5, y + Width, x + Length * 16 / 15, y + Width * 2 / 3)
        g.DrawLine(Pens.OrangeRed, x + Length / 5, y + Width * 4 / 5, x + Length * 16 / 15, y + Width * 7 / 15)

        ' This line is parallel to P5 to P4 and lies 3*Width/10 below it, running from 67/90 to
        ' 37/90 of Width.
        g.DrawLine(Pens.OrangeRed, x + Length * 2 / 15, y + Width * 4 / 5 - Width / 18, x + Length, y + Width * 7 / 15 - Width / 18)

        ' This is the right end of the shifted face, from 2/3 up to 7/15 of Width.
        g.DrawLine(Pens.OrangeRed, x + Length * 16 / 15, y + Width * 2 / 3, x + Length * 16 / 15, y + Width * 7 / 15)
        g.DrawLine(Pens.OrangeRed, x + Length, y + Width * 7 / 15 - Width / 18, x + Length * 16 / 15, y + Width * 7 / 15)

        ' This line lies 3*Width/20 below P5 to P4, halfway to the line at 3*Width/10, and splits
        ' the front into two courses.
        g.DrawLine(Pens.Yellow, x + Length * 2 / 15, y + Width * 8 / 18 + Width * 3 / 20, x + Length, y + Width / 9 + Width * 3 / 20)

        ' Upper joints sit at 1/4, 1/2 and 3/4 of the way along P5 to P4 and start on that edge.
        ' For example, at 17*Length/30 the edge is at 5*Width/18, and the joint drops 3*Width/20
        ' to the middle line.
        g.DrawLine(Pens.Yellow, x + Length * 17 / 30, y + Width * 5 / 18, x + Length * 17 / 30, y + Width * 5 / 18 + Width * 3 / 20)
        g.DrawLine(Pens.Yellow, x + Length * 21 / 60, y + Width * 13 / 36, x + Length * 21 / 60, y + Width * 13 / 36 + Width * 3 / 20)
        g.DrawLine(Pens.Yellow, x + Length * 47 / 60, y + Width * 7 / 36, x + Length * 47 / 60, y + Width * 7 / 36 + Width * 3 / 20)

        ' Lower joints sit at 1/8, 3/8, 5/8 and 7/8 along the edge, halfway between the upper
        ' ones, so the two courses are staggered. They run from 3*Width/20 to 3*Width/10 below the
        ' edge.
        g.DrawLine(Pens.Yellow, x + Length * 29 / 120, y + Width * 29 / 72 + Width * 3 / 20, x + Length * 29 / 120, y + Width * 29 / 72 + Width * 3 / 10)
        g.DrawLine(Pens.Yellow, x + Length * 55 / 120, y + Width * 23 / 72 + Width * 3 / 20, x + Length * 55 / 120, y + Width * 23 / 72 + Width * 3 / 10)
        g.DrawLine(Pens.Yellow, x + Length * 27 / 40, y + Width * 17 / 72 + Width * 3 / 20, x + Length * 27 / 40, y + Width * 17 / 72 + Width * 3 / 10)
        g.DrawLine(Pens.Yellow, x + Length * 107 / 120, y + Width * 11 / 72 + Width * 3 / 20, x + Length * 107 / 120, y + Width * 11 / 72 + Width * 3 / 10)

    End Sub

End Class
