' Draws a fixed, dimensioned stair diagram whose every coordinate is a fraction of Length and
' Width measured from the top-left corner of a Length by Width box centred on CenterPt. It first
' rebuilds the panel's sixteen borderless value boxes, then draws outlines, a stepped polygon,
' dimension lines with end ticks and captions through g. Each box is placed at or beside the
' midpoint of a dimension line or caption drawn later, so the Select Case positions and the
' drawing calls must change together. The offsets b and c are derived from a at the start, and
' every tick and label gap depends on them.
Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' sizes must hold at least 16 entries, since box i reads sizes(i - 1). The drawing spills
    ''' outside the Length by Width box: the title sits at beginY - 3/16 Width, the right dimensions
    ''' reach Length + b + 2c, and the caption rows end near 35/32 Width.
    ''' </summary>
    Private Sub louti102(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        b = a / 5 '标注字符串偏移量
        ' c works out to a / 20. With a = 40, b = 8 and c = 2, so each end tick spans 2c = 4 px.
        ' Both stay set in the class fields after the call.
        c = b / 4 '标注小短线长度
        Dim beginX As Single '原点所在X轴坐标
        Dim beginY As Single '原点所在y轴坐标
        ' Example: with CenterPt at (400, 300), Length 320 and Width 160, beginX = 240 and beginY
        ' = 220.
        beginX = CenterPt.X - Length / 2 '原点所在X轴坐标
        beginY = CenterPt.Y - Width / 2  '原点所在y轴坐标
        ' This removes and disposes the boxes from the last draw. textCol is only appended to here
        ' and never cleared.
        ClearPanelBoxes(pnlshow)
        ' Any control still on the panel is removed, so the sixteen boxes below are the panel's
        ' only controls after this call.
        pnlshow.Controls.Clear()
        For i As Integer = 1 To 16
            Dim txt As New TextBox
            ' Name gets "1" to "16" and Text gets the integer value, both by implicit conversion
            ' to String.
            txt.Name = i
            txt.Font = font
            txt.Text = sizes(i - 1)
            ' Width allows 6 px per character plus one spare, so a value of 300 gives (3 + 1) * 6
            ' = 24 px.
            txt.Width = (txt.Text.Length + 1) * 6
            Dim pt As New Point
            txt.BackColor = Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = Color.LawnGreen
            ' The Double expressions are rounded to whole pixels when the Point is built. The
            ' examples below use Length 320, Width 160 and b = 8.
            Select Case i
                Case 1
                    ' The x position centres the box on the span from 5/32 to 11/32 Length drawn
                    ' just below the lower rectangle, which has its midpoint at Length/4. Example:
                    ' x = 240 + 80 - 15 = 305 and y = 220 + 90 + 8 + 1 = 319.
                    pt = New Point(beginX + Length / 4 - 15, beginY + Width * 9 / 16 + b + 1)
                Case 2
                    ' Sits left of the vertical dimension at Length/8 - b, at the midpoint of its
                    ' span from Width/16 to Width/2, which is 9/32 Width.
                    pt = New Point(beginX + Length / 8 - b - 20, beginY + Width * 9 / 32 - 7)
                Case 3
                    ' Beside the tall right-hand dimension, which runs from -Width/8 to 6/16 Width
                    ' and so has its midpoint at Width/8.
                    pt = New Point(beginX + Length + b + c, beginY + Width / 8 - 7)
                Case 4
                    ' Placed at the far end of the leader line drawn from the polygon's step at
                    ' 13/16 Length.
                    pt = New Point(beginX + Length * 40 / 48, beginY + Width * 5 / 48 + 1)
                Case 5
                    ' Beside the short dimension at Length + c, which runs from -Width/8 to
                    ' -Width/16.
                    pt = New Point(beginX + Length + c + 1, beginY - Width / 8 + 1)
                Case 6
                    ' Boxes 6 and 7 follow the "b1=" and "h1=" captions, which are drawn 3 *
                    ' i_size further left at almost the same height.
                    pt = New Point(beginX + Length * 11 / 16 - 32, beginY + Width * 3 / 16 - 2 * c - 18)
                Case 7
                    pt = New Point(beginX + Length * 10 / 16 - c - 32, beginY + Width * 3 / 16 - 2)
                Case 8
                    ' Centred on the vertical dimension from 5/16 to 6/16 Width, whose midpoint is
                    ' 11/32 Width.
                    pt = New Point(beginX + Length / 2 - c - 30, beginY + Width * 11 / 32 - 7)
                Case 9
                    ' A square's centre x is 17/32 Length + (Length/16 + Width/8) / 2 = 18/32
                    ' Length + Width/16. The y value is just below the dimension line under the
                    ' square.
                    pt = New Point(beginX + Length * 18 / 32 + Width / 16 - 15, beginY + Width * 13 / 16 + Length / 16 + c + 1)
                Case 10
                    ' Boxes 10 and 12 sit at the midpoint of the vertical dimensions beside each
                    ' square: (11/16 Width + 13/16 Width + Length/16) / 2 = 12/16 Width +
                    ' Length/32.
                    pt = New Point(beginX + Length * 19 / 32 + Width / 8 + c + 1, beginY + Width * 12 / 16 + Length / 32 - 7)
                Case 11
                    pt = New Point(beginX + Length * 28 / 32 + Width / 16 - 15, beginY + Width * 13 / 16 + Length / 16 + c + 1)
                Case 12
                    pt = New Point(beginX + Length * 29 / 32 + Width / 8 + c + 1, beginY + Width * 12 / 16 + Length / 32 - 7)
                Case 13
                    ' Boxes 13 to 16 use the same row heights as the four captions drawn at beginX
                    ' further down, shifted right by Width * 7/16 so that each value follows its
                    ' caption.
                    pt = New Point(beginX + Width * 7 / 16, beginY + Width * 26 / 32 - 2)
                Case 14
                    pt = New Point(beginX + Width * 7 / 16, beginY + Width * 29 / 32 - 2)
                Case 15
                    pt = New Point(beginX + Width * 7 / 16, beginY + Width * 32 / 32 - 2)
                Case 16
                    pt = New Point(beginX + Width * 7 / 16, beginY + Width * 35 / 32 - 2)

            End Select
            txt.Location = pt
            pnlshow.Controls.Add(txt)
            ' The boxes are collected in textCol so that the caller can reach them after the
            ' method returns.
            textCol.Add(txt)
        Next
        '---样式一 
        g.DrawRectangle(Pens.LightBlue, beginX + Length / 8, beginY, Length / 4, Width / 16)
        g.DrawRectangle(Pens.LightBlue, beginX + Length / 8, beginY + Width / 2, Length / 4, Width / 16)
        g.DrawLine(Pens.Yellow, beginX + Length * 5 / 32, beginY + Width / 16, beginX + Length * 5 / 32, beginY + Width / 2)
        g.DrawLine(Pens.Yellow, beginX + Length * 11 / 32, beginY + Width / 16, beginX + Length * 11 / 32, beginY + Width / 2)
        ' These are six rungs at Width * 2/16 through 7/16. With Width 160 they sit 20, 30, 40,
        ' 50, 60 and 70 px below beginY.
        For i As Integer = 1 To 6
            g.DrawLine(Pens.Yellow, beginX + Length * 5 / 32, beginY + Width * (1 + i) / 16, beginX + Length * 11 / 32, beginY + Width * (1 + i) / 16)
        Next
        ' A red line with a short stroke at its lower end, 3 px right and 4 px up. The next pair
        ' repeats this with the stroke at the upper end.
        g.DrawLine(Pens.Red, beginX + Length * 5 / 16, beginY - Width * 2 / 16, beginX + Length * 5 / 16, beginY + Width * 3 / 16)
        g.DrawLine(Pens.Red, beginX + Length * 5 / 16, beginY + Width * 3 / 16, beginX + Length * 5 / 16 + 3, beginY + Width * 3 / 16 - 4)
        g.DrawLine(Pens.Red, beginX + Length * 3 / 16, beginY + Width * 6 / 16, beginX + Length * 3 / 16, beginY + Width * 11 / 16)
        g.DrawLine(Pens.Red, beginX + Length * 3 / 16, beginY + Width * 6 / 16, beginX + Length * 3 / 16 - 3, beginY + Width * 6 / 16 + 4)
        '标注TL
        Dim i_size As Integer = (Width / 16 - 2) '段落字体高度
        ' The Font constructor throws ArgumentException for a size that is not positive, so the
        ' minimum of 1 keeps small drawings from failing.
        If i_size < 1 Then i_size = 1
        Dim textFont As New Font("宋体", i_size)
        Dim textFont1 As New Font("宋体", i_size + 1)
        Dim textFont2 As New Font("宋体", i_size + 2)
        g.DrawString("TL1", textFont, Brushes.LightBlue, beginX + Length / 4 - CInt(Width / 16), beginY)
        g.DrawString("TL2", textFont, Brushes.LightBlue, beginX + Length / 4 - CInt(Width / 16), beginY + Width / 2)

        '第二道梯梁
        Dim TLstart1 = New PointF(beginX + Length, beginY - Width / 8)
        Dim TLstart2 = New PointF(beginX + Length * 15 / 16, beginY - Width / 8)
        Dim TLstart3 = New PointF(beginX + Length * 15 / 16, beginY - Width / 16)
        Dim TLstart4 = New PointF(beginX + Length * 14 / 16, beginY - Width / 16)
        Dim TLstart5 = New PointF(beginX + Length * 14 / 16, beginY)
        Dim TLstart6 = New PointF(beginX + Length * 13 / 16, beginY)
        Dim TLstart7 = New PointF(beginX + Length * 13 / 16, beginY + Width / 16)
        Dim TLstart8 = New PointF(beginX + Length * 12 / 16, beginY + Width / 16)
        Dim TLstart9 = New PointF(beginX + Length * 12 / 16, beginY + Width * 2 / 16)
        Dim LTstart10 = New PointF(beginX + Length * 11 / 16, beginY + Width * 2 / 16)
        Dim LTstart11 = New PointF(beginX + Length * 11 / 16, beginY + Width * 3 / 16)
        Dim LTstart12 = New PointF(beginX + Length * 10 / 16, beginY + Width * 3 / 16)
        Dim LTstart13 = New PointF(beginX + Length * 10 / 16, beginY + Width * 4 / 16)
        Dim LTstart14 = New PointF(beginX + Length * 9 / 16, beginY + Width * 4 / 16)
        Dim LTstart15 = New PointF(beginX + Length * 9 / 16, beginY + Width * 5 / 16)
        Dim LTstart16 = New PointF(beginX + Length * 8 / 16, beginY + Width * 5 / 16)
        Dim LTstart17 = New PointF(beginX + Length * 8 / 16, beginY + Width * 7 / 16)
        Dim LTstart18 = New PointF(beginX + Length * 9 / 16, beginY + Width * 7 / 16)
        Dim LTstart19 = New PointF(beginX + Length * 9 / 16, beginY + Width * 6 / 16)
        ' Going from LTstart19 to this point draws the diagonal underside back up to beginY.
        ' DrawPolygon itself closes the last point back to the first.
        Dim LTstart20 = New PointF(beginX + Length * 15 / 16, beginY)
        Dim LTstart21 = New PointF(beginX + Length * 15 / 16, beginY + Width / 16)
        Dim LTstart22 = New PointF(beginX + Length, beginY + Width / 16)
        Dim pfList() As PointF = {TLstart1, TLstart2, TLstart3, TLstart4, TLstart5, TLstart6, TLstart7, TLstart8, TLstart9,
                                    LTstart10, LTstart11, LTstart12, LTstart13, LTstart14, LTstart15, LTstart16, LTstart17,
                                    LTstart18, LTstart19, LTstart20, LTstart21, LTstart22}
        g.DrawPolygon(Pens.Yellow, pfList)

        ' Leader lines start exactly where the TL1 and TL2 captions are drawn, so the lines and
        ' the text must move together.
        g.DrawLine(Pens.White, beginX + Length * 9 / 16 + 5, beginY + Width * 6 / 16 + 2, beginX + Length * 17 / 32, beginY + Width * 6 / 16)
        g.DrawLine(Pens.White, beginX + Length * 15 / 16 + 8, beginY + Width / 16 + 5, beginX + Length * 31 / 32, beginY - Width / 32)
        g.DrawString("TL1", textFont, Brushes.LightBlue, beginX + Length * 9 / 16 + 5, beginY + Width * 6 / 16 + 2)
        g.DrawString("TL2", textFont, Brushes.LightBlue, beginX + Length * 15 / 16 + 8, beginY + Width / 16 + 5)

        ' The same expression is used for both width and height, so each outline is a square with
        ' side Length/16 + Width/8.
        g.DrawRectangle(Pens.LightBlue, beginX + Length * 17 / 32, beginY + Width * 11 / 16, Length / 16 + Width / 8, Length / 16 + Width / 8)
        g.DrawRectangle(Pens.LightBlue, beginX + Length * 27 / 32, beginY + Width * 11 / 16, Length / 16 + Width / 8, Length / 16 + Width / 8)

        Dim p As New Pen(Color.LawnGreen, 5)
        ' The 5 px line spans the same x range as its square: 17/32 Length + Length/16 + Width/8 =
        ' 19/32 Length + Width/8.
        g.DrawLine(p, beginX + Length * 17 / 32, beginY + Width * 17 / 16, beginX + Length * 19 / 32 + Width / 8, beginY + Width * 17 / 16)
        g.DrawLine(p, beginX + Length * 27 / 32, beginY + Width * 17 / 16, beginX + Length * 29 / 32 + Width / 8, beginY + Width * 17 / 16)
        p.Dispose()
        '标注TL
        g.DrawString("TL1", textFont, Brushes.LightBlue, beginX + Length * 9 / 16 + Width / 16 - (i_size * 3 / 2), beginY + Width * 17 / 16 + 2)
        g.DrawString("TL2", textFont, Brushes.LightBlue, beginX + Length * 14 / 16 + Width / 16 - i_size * 3 / 2, beginY + Width * 17 / 16 + 2)
        '标注文字

        g.DrawString("单跑直行楼梯(双侧靠墙)", textFont2, Brushes.White, beginX, beginY - Width * 3 / 16)
        g.DrawString("梯段阶数n1=", textFont1, Brushes.White, beginX, beginY + Width * 26 / 32)
        g.DrawString("梁搁置长度:", textFont1, Brushes.White, beginX, beginY + Width * 29 / 32)
        g.DrawString("扶手距边:", textFont1, Brushes.White, beginX, beginY + Width * 32 / 32)
        g.DrawString("踢脚高度:", textFont1, Brushes.White, beginX, beginY + Width * 35 / 32)

        ' Every dimension uses this pattern: a main line plus two perpendicular ticks of length 2c
        ' at its ends.
        g.DrawLine(Pens.White, beginX + Length / 8 - b, beginY + Width / 16, beginX + Length / 8 - b, beginY + Width / 2)
        g.DrawLine(Pens.White, beginX + Length / 8 - b + c, beginY + Width / 16, beginX + Length / 8 - b - c, beginY + Width / 16)
        g.DrawLine(Pens.White, beginX + Length / 8 - b + c, beginY + Width / 2, beginX + Length / 8 - b - c, beginY + Width / 2)

        ' These are short dimensions from the rectangle edge at Length/8 to the yellow line at
        ' 5/32 Length, and, below, from 3/8 to 11/32 Length.
        g.DrawLine(Pens.White, beginX + Length / 8, beginY + Width / 16 + c, beginX + Length * 5 / 32, beginY + Width / 16 + c)
        g.DrawLine(Pens.White, beginX + Length / 8, beginY + Width / 16, beginX + Length / 8, beginY + Width / 16 + 2 * c)

        g.DrawLine(Pens.White, beginX + Length * 3 / 8, beginY + Width / 16 + c, beginX + Length * 11 / 32, beginY + Width / 16 + c)
        g.DrawLine(Pens.White, beginX + Length * 3 / 8, beginY + Width / 16, beginX + Length * 3 / 8, beginY + Width / 16 + 2 * c)
        ' This span between the two yellow verticals is the line that box 1 is centred under.
        g.DrawLine(Pens.White, beginX + Length * 5 / 32, beginY + Width * 9 / 16 + b, beginX + Length * 11 / 32, beginY + Width * 9 / 16 + b)
        g.DrawLine(Pens.White, beginX + Length * 5 / 32, beginY + Width * 9 / 16 + b - c, beginX + Length * 5 / 32, beginY + Width * 9 / 16 + b + c)
        g.DrawLine(Pens.White, beginX + Length * 11 / 32, beginY + Width * 9 / 16 + b - c, beginX + Length * 11 / 32, beginY + Width * 9 / 16 + b + c)

        ' The step dimension sits c left of the polygon's 8/16 Length edge and covers 5/16 to 6/16
        ' Width, matching box 8.
        g.DrawLine(Pens.White, beginX + Length * 8 / 16 - c, beginY + Width * 5 / 16, beginX + Length * 8 / 16 - c, beginY + Width * 6 / 16)
        g.DrawLine(Pens.White, beginX + Length * 8 / 16, beginY + Width * 5 / 16, beginX + Length * 8 / 16 - 2 * c, beginY + Width * 5 / 16)
        g.DrawLine(Pens.White, beginX + Length * 8 / 16, beginY + Width * 6 / 16, beginX + Length * 8 / 16 - 2 * c, beginY + Width * 6 / 16)

        g.DrawLine(Pens.White, beginX + Length + c, beginY - Width / 8, beginX + Length + c, beginY - Width / 16)
        g.DrawLine(Pens.White, beginX + Length, beginY - Width / 8, beginX + Length + 2 * c, beginY - Width / 8)
        g.DrawLine(Pens.White, beginX + Length, beginY - Width / 16, beginX + Length + 2 * c, beginY - Width / 16)

        ' This line is offset b beyond the short right dimension so that the two parallel lines do
        ' not overlap.
        g.DrawLine(Pens.White, beginX + Length + c + b, beginY - Width / 8, beginX + Length + c + b, beginY + Width * 6 / 16)
        g.DrawLine(Pens.White, beginX + Length + b, beginY + Width * 6 / 16, beginX + Length + 2 * c + b, beginY + Width * 6 / 16)
        g.DrawLine(Pens.White, beginX + Length + b, beginY - Width / 8, beginX + Length + 2 * c + b, beginY - Width / 8)

        ' The run of the steps, from 9/16 to 15/16 Length, is drawn b below the polygon's lowest
        ' edge.
        g.DrawLine(Pens.White, beginX + Length * 9 / 16, beginY + Width * 7 / 16 + b, beginX + Length * 15 / 16, beginY + Width * 7 / 16 + b)
        g.DrawLine(Pens.White, beginX + Length * 9 / 16, beginY + Width * 7 / 16 + b - c, beginX + Length * 9 / 16, beginY + Width * 7 / 16 + b + c)
        g.DrawLine(Pens.White, beginX + Length * 15 / 16, beginY + Width * 7 / 16 + b - c, beginX + Length * 15 / 16, beginY + Width * 7 / 16 + b + c)
        ' The formula text is centred at 3/4 Length, the midpoint of that run, and raised by one
        ' text height so that it sits above the line.
        g.DrawString("(n1-1)*b1", textFont, Brushes.Red, beginX + Length * 3 / 4 - 3 * i_size, beginY + Width * 7 / 16 + b - i_size - 3)

        '标注三个标识符
        g.DrawLine(Pens.White, beginX + Length * 10 / 16 - c, beginY + Width * 3 / 16, beginX + Length * 10 / 16 - c, beginY + Width * 4 / 16)
        g.DrawLine(Pens.White, beginX + Length * 10 / 16, beginY + Width * 3 / 16, beginX + Length * 10 / 16 - 2 * c, beginY + Width * 3 / 16)
        g.DrawLine(Pens.White, beginX + Length * 10 / 16, beginY + Width * 3 / 16 - c, beginX + Length * 11 / 16, beginY + Width * 3 / 16 - c)
        g.DrawLine(Pens.White, beginX + Length * 10 / 16, beginY + Width * 3 / 16, beginX + Length * 10 / 16, beginY + Width * 3 / 16 - 2 * c)
        g.DrawString("h1=", textFont, Brushes.White, beginX + Length * 10 / 16 - c - 32 - 3 * i_size, beginY + Width * 3 / 16)
        g.DrawString("b1=", textFont, Brushes.White, beginX + Length * 11 / 16 - 32 - 3 * i_size, beginY + Width * 3 / 16 - 2 * c - 16)

        '标注扶手
        g.DrawLine(Pens.White, beginX + Length * 13 / 16, beginY + Width / 16, beginX + Length * 40 / 48, beginY + Width * 5 / 48)
        g.DrawLine(Pens.White, beginX + Length * 40 / 48, beginY + Width * 4 / 96, beginX + Length * 38 / 48, beginY + Width * 8 / 96)

        '标注台阶高度
        g.DrawLine(Pens.White, beginX + Length * 17 / 32, beginY + Width * 13 / 16 + Length / 16 + c, beginX + Length * 19 / 32 + Width / 8, beginY + Width * 13 / 16 + Length / 16 + c)
        g.DrawLine(Pens.White, beginX + Length * 17 / 32, beginY + Width * 13 / 16 + Length / 16, beginX + Length * 17 / 32, beginY + Width * 13 / 16 + Length / 16 + 2 * c)
        g.DrawLine(Pens.White, beginX + Length * 19 / 32 + Width / 8, beginY + Width * 13 / 16 + Length / 16, beginX + Length * 19 / 32 + Width / 8, beginY + Width * 13 / 16 + Length / 16 + 2 * c)
        g.DrawLine(Pens.White, beginX + Length * 27 / 32, beginY + Width * 13 / 16 + Length / 16 + c, beginX + Length * 29 / 32 + Width / 8, beginY + Width * 13 / 16 + Length / 16 + c)
        g.DrawLine(Pens.White, beginX + Length * 27 / 32, beginY + Width * 13 / 16 + Length / 16, beginX + Length * 27 / 32, beginY + Width * 13 / 16 + Length / 16 + 2 * c)
        g.DrawLine(Pens.White, beginX + Length * 29 / 32 + Width / 8, beginY + Width * 13 / 16 + Length / 16, beginX + Length * 29 / 32 + Width / 8, beginY + Width * 13 / 16 + Length / 16 + 2 * c)

        ' The height dimensions sit c right of each square and span its full side, from 11/16
        ' Width to its bottom.
        g.DrawLine(Pens.White, beginX + Length * 19 / 32 + Width / 8 + c, beginY + Width * 11 / 16, beginX + Length * 19 / 32 + Width / 8 + c, beginY + Width * 13 / 16 + Length / 16)
        g.DrawLine(Pens.White, beginX + Length * 19 / 32 + Width / 8, beginY + Width * 11 / 16, beginX + Length * 19 / 32 + Width / 8 + 2 * c, beginY + Width * 11 / 16)
        g.DrawLine(Pens.White, beginX + Length * 19 / 32 + Width / 8, beginY + Width * 13 / 16 + Length / 16, beginX + Length * 19 / 32 + Width / 8 + 2 * c, beginY + Width * 13 / 16 + Length / 16)

        g.DrawLine(Pens.White, beginX + Length * 29 / 32 + Width / 8 + c, beginY + Width * 11 / 16, beginX + Length * 29 / 32 + Width / 8 + c, beginY + Width * 13 / 16 + Length / 16)
        g.DrawLine(Pens.White, beginX + Length * 29 / 32 + Width / 8, beginY + Width * 11 / 16, beginX + Length * 29 / 32 + Width / 8 + 2 * c, beginY + Width * 11 / 16)
        g.DrawLine(Pens.White, beginX + Length * 29 / 32 + Width / 8, beginY + Width * 13 / 16 + Length / 16, beginX + Length * 29 / 32 + Width / 8 + 2 * c, beginY + Width * 13 / 16 + Length / 16)
        ' Only the three fonts created here are disposed. The Pens and Brushes members are shared
        ' stock objects.
        textFont.Dispose()
        textFont1.Dispose()
        textFont2.Dispose()

    End Sub

End Class
