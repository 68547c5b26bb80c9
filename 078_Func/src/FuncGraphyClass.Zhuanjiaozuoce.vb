' Draws the diagram for the left-hand version of a corner rectangular bay window. One method
' places ten editable size boxes over a panel, then paints the outline, labels and dimension lines
' with the class's shared graphics object. Every coordinate is a fixed fraction of Length and
' Width measured from the box's top-left corner, and the shared b and c, derived from a, set tick
' and offset lengths. sizes(0), sizes(2) and sizes(4) each choose between two drawings: a zero
' value gives a shorter plate or dimension line. The same three values are passed to DrawLZJPC,
' called between the left outline and the right wall.
Option Strict Off
Option Explicit On
Imports CadLib
Partial Public Class FuncGraphyClass
    '     * 转角矩形飘窗(左侧版)
    '     * 分析:转角矩形飘窗左侧版共有9个参数:左侧长度 a,b;左侧宽度c,d;顶端宽度e,
    '     *                                                 右侧长度 f;右侧宽度g
    '     *                                                 顶端厚度 h  
    '     *                                                 底端厚度 i
    '     * 分解:总体上,分为顶部和底部,每部分又能分为左右两个矩形相加.
    '     * 
    ''' <summary>
    ''' Draws into the shared field g inside a Length by Width box centred on CenterPt. It needs g,
    ''' font, CenterPt and a set first, and sizes needs at least ten entries because box i shows
    ''' sizes(i - 1).
    ''' </summary>
    Private Sub zhuanjiaozuoce(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim i As Integer
        Dim ptStartPos As Point
        ' c is half of b and b a fifth of a, so with a = 50, b is 10 and c is 5. c is the
        ' half-length of every tick mark and the gap between an outline and its dimension line,
        ' and b + c offsets the title.
        b = a / 5
        c = b / 2
        ' x and y are the top-left corner of the drawing box: for Length 480, Width 320 and
        ' CenterPt (400, 300) they are 160 and 140.
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ' Called while the panel still holds the boxes of the previous drawing; the clear that
        ' follows removes them, so each call leaves exactly ten new boxes.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        ' textCol receives the boxes in order 1 to 10, the same order as the sizes they show.
        For i = 1 To 10
            Dim txex As New System.Windows.Forms.TextBox
            ' With Option Strict Off the number is converted to the string "1" to "10".
            txex.Name = i
            txex.Font = font
            txex.Text = sizes(i - 1)
            ' About six pixels per character plus one spare, so a value of 1200 gives a 30-pixel
            ' box.
            txex.Width = (txex.Text.Length + 1) * 6
            txex.BackColor = Color.Black
            txex.BorderStyle = BorderStyle.None
            txex.ForeColor = Color.LawnGreen

            ' Every i from 1 to 10 has a case, so ptStartPos is always set before use. Positions
            ' sit beside the dimension lines drawn further down: 1 at the left one, 2 and 3 under
            ' the horizontal one, 4 and 5 at the 19/40 line, 6 and 10 at the right one, and 7 to 9
            ' at the 11/16 line.
            Select Case i
                Case 1
                    ' Point takes integers, so these Double results are rounded on conversion;
                    ' with x 160, y 140, Width 320 and c 5, box 1 lands at (128, 383).
                    ptStartPos = New Point(x - c / 2 - 30, y + Width * 25 / 32 - 7)
                Case 2
                    ptStartPos = New Point(x + Length * 63 / 160 - 13, y + Width / 2 + (c) + 1)
                Case 3
                    ptStartPos = New Point(x + Length * 33 / 80, y + Width / 2 + (c) + 15)
                Case 4
                    ptStartPos = New Point(x + Length * 19 / 40 + c / 2, y + Width * 5 / 16 - 7)
                Case 5
                    ptStartPos = New Point(x + Length * 19 / 40 + c / 2, y + Width * 11 / 64 - 7)
                Case 6
                    ptStartPos = New Point(x + Length + c, y + Width * 31 / 64 - 7)
                Case 7
                    ptStartPos = New Point(x + Length * 11 / 16 - (c) - 10, y + Width * 5 / 32 - 18)
                Case 8
                    ptStartPos = New Point(x + Length * 11 / 16 - (c) - 30, y + Width * 31 / 64 - 7)
                Case 9
                    ptStartPos = New Point(x + Length * 11 / 16 - (c) - 25, y + Width * 13 / 16)
                Case 10
                    ptStartPos = New Point(x + Length + c, y + Width * 13 / 16 - 5)
            End Select
            txex.Location = ptStartPos
            pnlshow.Controls.Add(txex)
            textCol.Add(txex)
        Next
        ' Gray outline of the left part: a right-angled pair of lines from (Length/4, Width/2), a
        ' smaller step at 3/16 Length, and a short return at 3/8 Length.
        g.DrawLine(Pens.DarkGray, x + CSng(Length / 4), y + CSng(Width / 2), x + CSng(Length / 4), y + CSng(Width * 7 / 8))
        g.DrawLine(Pens.DarkGray, x + CSng(Length / 4), y + CSng(Width / 2), x + CSng(Length / 2), y + CSng(Width / 2))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 3 / 16), y + CSng(Width * 11 / 16), x + CSng(Length * 3 / 16), y + CSng(Width * 7 / 8))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 3 / 16), y + CSng(Width * 11 / 16), x + CSng(Length / 4), y + CSng(Width * 11 / 16))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 3 / 8), y + CSng(Width * 13 / 32), x + CSng(Length / 2), y + CSng(Width * 13 / 32))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 3 / 8), y + CSng(Width * 13 / 32), x + CSng(Length * 3 / 8), y + CSng(Width / 2))
        ' The arc's square is centred on (x + Length/4, y + Width/2), the corner of the first two
        ' lines. It sweeps 90 degrees clockwise from its right side to its bottom, marking the
        ' corner angle labelled β below.
        g.DrawArc(Pens.White, x + CSng(Length * 3 / 16), y + CSng(Width / 2 - Length / 16), CSng(Length / 8), CSng(Length / 8), 0.0F, 90.0F)
        ' Receives the first, third and fifth sizes with the box origin, but not Length or Width.
        DrawLZJPC(sizes(0), sizes(2), sizes(4), x, y)
        ' Right wall: two full-height lines at 15/16 and the full Length, crossed at Width/8 and
        ' Width/4. The yellow box between 3/4 and 7/8 of Width sits in the same strip.
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 15 / 16), y, x + CSng(Length * 15 / 16), y + CSng(Width))
        g.DrawLine(Pens.DarkGray, x + CSng(Length), y, x + CSng(Length), y + CSng(Width))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 15 / 16), y + CSng(Width / 4), x + CSng(Length), y + CSng(Width / 4))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 15 / 16), y + CSng(Width / 8), x + CSng(Length), y + CSng(Width / 8))
        g.DrawRectangle(Pens.Yellow, x + CSng(Length * 15 / 16), y + CSng(Width * 3 / 4), CSng(Length / 16), CSng(Width / 8))
        Dim pts() As PointF
        ' A nonzero fifth size draws the top and bottom plates out to 11/16 Length with three
        ' yellow uprights at 11/16, 47/64 and 49/64. Zero stops them at 47/64 with a single
        ' upright. Each plate is an open three-segment line whose fourth side is the wall line at
        ' 15/16.
        If sizes(4) <> 0 Then
            Dim p1, p2, p3, p4 As PointF
            p1 = New PointF(x + CSng(Length * 15 / 16), y + CSng(Width * 7 / 32))
            p2 = New PointF(x + CSng(Length * 11 / 16), y + CSng(Width * 7 / 32))
            p3 = New PointF(x + CSng(Length * 11 / 16), y + CSng(Width * 5 / 32))
            p4 = New PointF(x + CSng(Length * 15 / 16), y + CSng(Width * 5 / 32))

            ReDim pts(3) : pts(0) = p1 : pts(1) = p2 : pts(2) = p3 : pts(3) = p4
            g.DrawLines(Pens.Green, pts)

            Dim p5, p6, p7, p8 As PointF
            p5 = New PointF(x + CSng(Length * 15 / 16), y + CSng(Width * 3 / 4))
            p6 = New PointF(x + CSng(Length * 11 / 16), y + CSng(Width * 3 / 4))
            p7 = New PointF(x + CSng(Length * 11 / 16), y + CSng(Width * 13 / 16))
            p8 = New PointF(x + CSng(Length * 15 / 16), y + CSng(Width * 13 / 16))
            ReDim pts(3) : pts(0) = p5 : pts(1) = p6 : pts(2) = p7 : pts(3) = p8
            g.DrawLines(Pens.Green, pts)
            g.DrawLine(Pens.Yellow, x + CSng(Length * 11 / 16), y + CSng(Width * 7 / 32), x + CSng(Length * 11 / 16), y + CSng(Width * 3 / 4))
            g.DrawLine(Pens.Yellow, x + CSng(Length * 47 / 64), y + CSng(Width * 7 / 32), x + CSng(Length * 47 / 64), y + CSng(Width * 3 / 4))
            g.DrawLine(Pens.Yellow, x + CSng(Length * 49 / 64), y + CSng(Width * 7 / 32), x + CSng(Length * 49 / 64), y + CSng(Width * 3 / 4))
        Else
            Dim p1, p2, p3, p4 As PointF
            p1 = New PointF(x + CSng(Length * 15 / 16), y + CSng(Width * 7 / 32))
            p2 = New PointF(x + CSng(Length * 47 / 64), y + CSng(Width * 7 / 32))
            p3 = New PointF(x + CSng(Length * 47 / 64), y + CSng(Width * 5 / 32))
            p4 = New PointF(x + CSng(Length * 15 / 16), y + CSng(Width * 5 / 32))

            ReDim pts(3) : pts(0) = p1 : pts(1) = p2 : pts(2) = p3 : pts(3) = p4
            g.DrawLines(Pens.Green, pts)

            Dim p5, p6, p7, p8 As PointF
            p5 = New PointF(x + CSng(Length * 15 / 16), y + CSng(Width * 3 / 4))
            p6 = New PointF(x + CSng(Length * 47 / 64), y + CSng(Width * 3 / 4))
            p7 = New PointF(x + CSng(Length * 47 / 64), y + CSng(Width * 13 / 16))
            p8 = New PointF(x + CSng(Length * 15 / 16), y + CSng(Width * 13 / 16))
            ReDim pts(3) : pts(0) = p5 : pts(1) = p6 : pts(2) = p7 : pts(3) = p8
            g.DrawLines(Pens.Green, pts)
            g.DrawLine(Pens.Yellow, x + CSng(Length * 47 / 64), y + CSng(Width * 7 / 32), x + CSng(Length * 47 / 64), y + CSng(Width * 3 / 4))
        End If

        ' Label size in points follows Length, so 480 gives 20. Assigning the Double to Integer
        ' rounds half to even: Length 36 gives 2, and Length 12 gives 0, which the floor below
        ' raises to 1 because Font rejects a size of zero.
        Dim k As Integer = Length / 24
        If k < 1 Then k = 1
        ' Both fonts are disposed when the block ends; the title font is one point larger than the
        ' labels.
        Using labelFont As New Drawing.Font("宋体", k), titleFont As New Drawing.Font("宋体", k + 1)
        g.DrawString("0<β<180°", labelFont, Brushes.DarkGray, x + CSng(Length / 10), y + CSng(Width * 13 / 32))
        g.DrawString("玻璃窗", labelFont, Brushes.DarkGray, x + CSng(Length * 3 / 40) + 5, y + CSng(Width * 19 / 80) + 2)
        g.DrawString("顶板", labelFont, Brushes.DarkGray, x + CSng(Length * 25 / 32), y + CSng(Width * 2 / 32))
        g.DrawString("底板", labelFont, Brushes.DarkGray, x + CSng(Length * 25 / 32), y + CSng(Width * 13 / 16) + 1)
        g.DrawString("窗", labelFont, Brushes.DarkGray, x + CSng(Length * 15 / 16), y + CSng(Width * 3 / 8))
        g.DrawString("洞", labelFont, Brushes.DarkGray, x + CSng(Length * 15 / 16), y + CSng(Width * 5 / 8) - k)
        ' Offset above and left of the box by b + c in both directions, outside the drawn outline.
        g.DrawString("转角矩形飘窗（左侧板）", titleFont, Brushes.GreenYellow, x - CSng(b + c), y - CSng(b + c))
        End Using
        ' A nonzero third size draws a dimension line c below Width/2, from 3/8 to 19/40 Length,
        ' with ticks at 3/8, 2/5 and 19/40. Zero keeps only the 3/8 to 2/5 span. Each tick runs
        ' from Width/2 to Width/2 + 2c, centred on its line.
        If sizes(2) <> 0 Then
            g.DrawLine(Pens.White, x + CSng(Length * 3 / 8), y + CSng(Width / 2 + c), x + CSng(Length * 19 / 40), y + CSng(Width / 2 + c))
            g.DrawLine(Pens.White, x + CSng(Length * 3 / 8), y + CSng(Width / 2), x + CSng(Length * 3 / 8), y + CSng(Width / 2 + 2 * c))
            g.DrawLine(Pens.White, x + CSng(Length * 2 / 5), y + CSng(Width / 2), x + CSng(Length * 2 / 5), y + CSng(Width / 2 + 2 * c))
            g.DrawLine(Pens.White, x + CSng(Length * 19 / 40), y + CSng(Width / 2), x + CSng(Length * 19 / 40), y + CSng(Width / 2 + 2 * c))
        Else
            g.DrawLine(Pens.White, x + CSng(Length * 3 / 8), y + CSng(Width / 2 + c), x + CSng(Length * 2 / 5), y + CSng(Width / 2 + c))
            g.DrawLine(Pens.White, x + CSng(Length * 3 / 8), y + CSng(Width / 2), x + CSng(Length * 3 / 8), y + CSng(Width / 2 + 2 * c))
            g.DrawLine(Pens.White, x + CSng(Length * 2 / 5), y + CSng(Width / 2), x + CSng(Length * 2 / 5), y + CSng(Width / 2 + 2 * c))
        End If

        ' Vertical dimension line c/2 left of 11/16 Length, from 5/32 to 13/16 Width. Its ticks, c
        ' long, sit at the upper and lower edge of each green plate.
        g.DrawLine(Pens.White, x + CSng(Length * 11 / 16 - c / 2), y + CSng(Width * 5 / 32), x + CSng(Length * 11 / 16 - c / 2), y + CSng(Width * 13 / 16))
        g.DrawLine(Pens.White, x + CSng(Length * 11 / 16 - c), y + CSng(Width * 5 / 32), x + CSng(Length * 11 / 16), y + CSng(Width * 5 / 32))
        g.DrawLine(Pens.White, x + CSng(Length * 11 / 16 - c), y + CSng(Width * 7 / 32), x + CSng(Length * 11 / 16), y + CSng(Width * 7 / 32))
        g.DrawLine(Pens.White, x + CSng(Length * 11 / 16 - c), y + CSng(Width * 3 / 4), x + CSng(Length * 11 / 16), y + CSng(Width * 3 / 4))
        g.DrawLine(Pens.White, x + CSng(Length * 11 / 16 - c), y + CSng(Width * 13 / 16), x + CSng(Length * 11 / 16), y + CSng(Width * 13 / 16))

        ' Right dimension line c outside the wall, ticked at Width/4, 3/4 and 7/8, the same
        ' heights as the wall's crossing line and yellow box.
        g.DrawLine(Pens.White, x + CSng(Length + c), y + CSng(Width / 4), x + CSng(Length + c), y + CSng(Width * 7 / 8))
        g.DrawLine(Pens.White, x + CSng(Length), y + CSng(Width / 4), x + CSng(Length + 2 * c), y + CSng(Width / 4))
        g.DrawLine(Pens.White, x + CSng(Length), y + CSng(Width * 3 / 4), x + CSng(Length + 2 * c), y + CSng(Width * 3 / 4))
        g.DrawLine(Pens.White, x + CSng(Length), y + CSng(Width * 7 / 8), x + CSng(Length + 2 * c), y + CSng(Width * 7 / 8))
        ' As with the plates, the fifth size decides where the line at 19/40 Length plus c/2
        ' starts. Nonzero starts it at Width/8 with an extra tick; zero starts it at 19/80. Boxes
        ' 4 and 5 sit beside it.
        If sizes(4) <> 0 Then
            g.DrawLine(Pens.White, x + CSng(Length * 19 / 40 + c / 2), y + CSng(Width / 8), x + CSng(Length * 19 / 40 + c / 2), y + CSng(Width * 13 / 32))
            g.DrawLine(Pens.White, x + CSng(Length * 19 / 40), y + CSng(Width / 8), x + CSng(Length * 19 / 40 + c), y + CSng(Width / 8))
            g.DrawLine(Pens.White, x + CSng(Length * 19 / 40), y + CSng(Width * 19 / 80), x + CSng(Length * 19 / 40 + c), y + CSng(Width * 19 / 80))
            g.DrawLine(Pens.White, x + CSng(Length * 19 / 40), y + CSng(Width * 13 / 32), x + CSng(Length * 19 / 40 + c), y + CSng(Width * 13 / 32))
        Else
            g.DrawLine(Pens.White, x + CSng(Length * 19 / 40 + c / 2), y + CSng(Width * 19 / 80), x + CSng(Length * 19 / 40 + c / 2), y + CSng(Width * 13 / 32))
            g.DrawLine(Pens.White, x + CSng(Length * 19 / 40), y + CSng(Width * 19 / 80), x + CSng(Length * 19 / 40 + c), y + CSng(Width * 19 / 80))
            g.DrawLine(Pens.White, x + CSng(Length * 19 / 40), y + CSng(Width * 13 / 32), x + CSng(Length * 19 / 40 + c), y + CSng(Width * 13 / 32))
        End If


        ' A nonzero first size draws a left dimension line c/2 outside x, between 29/40 and 67/80
        ' Width, with two ticks. Zero leaves only the tick at 29/40, with box 1 beside that single
        ' mark.
        If sizes(0) <> 0 Then
            g.DrawLine(Pens.White, x - CSng(c / 2), y + CSng(Width * 67 / 80), x - CSng(c / 2), y + CSng(Width * 29 / 40))
            g.DrawLine(Pens.White, x - CSng(c), y + CSng(Width * 67 / 80), x, y + CSng(Width * 67 / 80))
            g.DrawLine(Pens.White, x - CSng(c), y + CSng(Width * 29 / 40), x, y + CSng(Width * 29 / 40))
        Else
            g.DrawLine(Pens.White, x - CSng(c), y + CSng(Width * 29 / 40), x, y + CSng(Width * 29 / 40))
        End If
    End Sub
End Class
