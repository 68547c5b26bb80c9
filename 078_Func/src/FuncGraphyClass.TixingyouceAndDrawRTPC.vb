' Draws a schematic of a trapezoid bay window onto the shared graphics object g and lays 11
' editable size boxes over it on the given panel. tixingyouce sets the spacing fields b and c,
' builds the boxes from sizes, and draws the grey wall outline. It then calls DrawRTPC for the
' slanted side panel, whose shape depends on sizes(3) and sizes(4), and afterwards draws the
' yellow window bands, white dimension lines and text labels. Every coordinate is a fraction of
' Length and Width added to a corner derived from CenterPt, so boxes, outline and dimension lines
' only line up when they share the same fractions.
Imports CadLib

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' sizes must hold at least 11 values (indices 0 to 10 are read). The new boxes are appended to
    ''' textCol in order, so its 1-based item k shows sizes(k-1); nothing already in textCol is
    ''' removed here.
    ''' </summary>
    Private Sub tixingyouce(pnlshow As Panel, graphyid As Integer, Length As Double, Width As Double, sizes() As Integer, ByRef textCol As Collection)
        ' b is the gap between the outline and each dimension line, and c is half the length of
        ' each end tick. Both are set before any drawing because every dimension line reads them.
        b = a / 5
        c = b / 2

        ' This corner centres the Length by Width box on CenterPt. For example, CenterPt (300,250)
        ' with Length 480 and Width 360 gives leftx 60 and lefty 70.
        Dim leftx As Single = CenterPt.X - Length / 2
        Dim lefty As Single = CenterPt.Y - Width / 2

        ClearPanelBoxes(pnlshow)
        ' The panel is emptied before the new boxes are added, so a redraw does not stack a second
        ' set of boxes on top of the old ones.
        pnlshow.Controls.Clear()
        Dim pt As Point

        ' Box i shows sizes(i-1), and its Name is the index as text. Its width is (characters + 1)
        ' * 6 pixels, so "1200" gets 30 px.
        For i As Integer = 1 To 11
            Dim txt As New TextBox
            txt.Name = i
            txt.Font = font
            txt.Text = sizes(i - 1)
            txt.Width = (txt.Text.Length + 1) * 6
            txt.BackColor = Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = Color.LawnGreen

            ' Each box sits beside the dimension segment it labels, at roughly that segment's
            ' midpoint. Box 3 at 21/48 lies between ticks at 7/24 (14/48) and 7/12 (28/48), and
            ' box 5 at 13/48 lies between 1/4 and 7/24.
            Select Case i
                Case 1
                    pt = New Point(leftx + Length / 6 - 15, lefty + Width * 7 / 9 + b + 3)
                Case 2
                    pt = New Point(leftx + Length / 6 - 13, lefty + Width * 2 / 3 + b - 15)
                Case 3
                    pt = New Point(leftx - b - 30, lefty + Width * 21 / 48 - 7)
                Case 4
                    pt = New Point(leftx + Length * 13 / 48 + Width / 48, lefty + Width / 3)
                Case 5
                    pt = New Point(leftx - b - 30, lefty + Width * 13 / 48 - 7)
                Case 6
                    pt = New Point(leftx + Length / 6 - 15, lefty + Width / 4 - b - 15)
                Case 7
                    ' Boxes 7 and 11 flank the vertical dimension at Length + b. Box 7 sits near
                    ' Width/3, inside the segment from 1/6 to 19/36, and box 11 sits at 21/36,
                    ' inside the segment from 19/36 to 23/36.
                    pt = New Point(leftx + Length + b, lefty + Width / 3 - 4)
                Case 8
                    ' Boxes 8, 9 and 10 sit left of the vertical dimension at Length*2/3 - b.
                    ' Their heights Width/12, Width/3 and Width*5/9 fall in the segments
                    ' 1/12–5/36, 5/36–19/36 and 19/36–7/12.
                    pt = New Point(leftx + Length * 2 / 3 - b - 25, lefty + Width / 12)
                Case 9
                    pt = New Point(leftx + Length * 2 / 3 - b - 25, lefty + Width / 3 - 4)
                Case 10
                    pt = New Point(leftx + Length * 2 / 3 - b - 25, lefty + Width * 5 / 9 - 4)
                Case 11
                    pt = New Point(leftx + Length + 5, lefty + Width * 21 / 36 - 5)

            End Select

            ' Point holds integers, so the Double expressions above are rounded to whole pixels.
            txt.Location = pt
            pnlshow.Controls.Add(txt)
            textCol.Add(txt)
        Next

        '绘梯形飘窗图
        g.DrawLine(Pens.DarkGray, leftx, lefty + CSng(Width * 2 / 3), leftx + CSng(Length / 3), lefty + CSng(Width * 2 / 3))
        ' The two horizontal lines at 7/12 and 2/3 across the left third form the lower wall band.
        ' The verticals below, at Length/12 and Length/4, mark the opening edges measured by the
        ' first bottom dimension.
        g.DrawLine(Pens.DarkGray, leftx, lefty + CSng(Width * 7 / 12), leftx + CSng(Length / 3), lefty + CSng(Width * 7 / 12))

        g.DrawLine(Pens.DarkGray, leftx + CSng(Length / 12), lefty + CSng(Width * 7 / 12), leftx + CSng(Length / 12), lefty + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, leftx + CSng(Length / 4), lefty + CSng(Width * 7 / 12), leftx + CSng(Length / 4), lefty + CSng(Width * 2 / 3))

        ' The side panel is drawn between the left wall band and the right wall strip, and its
        ' shape is chosen from sizes(3) and sizes(4).
        DrawRTPC(sizes(3), sizes(4), leftx, lefty)

        ' The right wall strip runs between Length*23/24 and Length, from the top down to
        ' Width*2/3. The short crossings at Width/18 and Width/6 divide its upper end.
        g.DrawLine(Pens.DarkGray, leftx + CSng(Length), lefty, leftx + CSng(Length), lefty + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, leftx + CSng(Length * 23 / 24), lefty, leftx + CSng(Length * 23 / 24), lefty + CSng(Width * 2 / 3))

        g.DrawLine(Pens.DarkGray, leftx + CSng(Length * 23 / 24), lefty + CSng(Width / 18), leftx + CSng(Length), lefty + CSng(Width / 18))
        g.DrawLine(Pens.DarkGray, leftx + CSng(Length * 23 / 24), lefty + CSng(Width / 6), leftx + CSng(Length), lefty + CSng(Width / 6))

        ' This rectangle spans Width*19/36 to 23/36, the same span as the lower segment of the
        ' dimension at Length + b that box 11 labels.
        g.DrawRectangle(Pens.Yellow, leftx + CSng(Length * 23 / 24), lefty + CSng(Width * 19 / 36), CSng(Length / 24), CSng(Width / 9))

        '添加梯形飘窗
        Dim final1Arr() As PointF

        ' When sizes(4) is nonzero, both yellow bands reach left to Length*2/3 and two verticals
        ' join them at 25/36 and 51/72. Otherwise the bands stop at Length*101/144 and a single
        ' vertical joins them. With Length 480 that is 320 px versus about 336.7 px.
        If sizes(4) <> 0 Then
            Dim windowup As New PointF(leftx + CSng(Length * 23 / 24), lefty + CSng(Width / 12))
            Dim windowup1 As New PointF(leftx + CSng(Length * 2 / 3), lefty + CSng(Width / 12))
            Dim windowup2 As New PointF(leftx + CSng(Length * 2 / 3), lefty + CSng(Width * 5 / 36))
            Dim windowup3 As New PointF(leftx + CSng(Length * 23 / 24), lefty + CSng(Width * 5 / 36))

            final1Arr = {windowup, windowup1, windowup2, windowup3}
            ' DrawLines draws an open polyline, so four points give three sides. The side at 23/24
            ' is left open because the wall line already covers it.
            g.DrawLines(Pens.Yellow, final1Arr)

            Dim windowdown As New PointF(leftx + CSng(Length * 23 / 24), lefty + CSng(Width * 19 / 36))
            Dim windowdown1 As New PointF(leftx + CSng(Length * 2 / 3), lefty + CSng(Width * 19 / 36))
            Dim windowdown2 As New PointF(leftx + CSng(Length * 2 / 3), lefty + CSng(Width * 7 / 12))
            Dim windowdown3 As New PointF(leftx + CSng(Length * 23 / 24), lefty + CSng(Width * 7 / 12))

            final1Arr = {windowdown, windowdown1, windowdown2, windowdown3}
            g.DrawLines(Pens.Yellow, final1Arr)


            g.DrawLine(Pens.Yellow, leftx + CSng(Length * 25 / 36), lefty + CSng(Width * 5 / 36), leftx + CSng(Length * 25 / 36), lefty + CSng(Width * 19 / 36))
            g.DrawLine(Pens.Yellow, leftx + CSng(Length * 51 / 72), lefty + CSng(Width * 5 / 36), leftx + CSng(Length * 51 / 72), lefty + CSng(Width * 19 / 36))
        Else
            Dim window1 As New PointF(leftx + CSng(Length * 23 / 24), lefty + CSng(Width / 12))
            Dim window2 As New PointF(leftx + CSng(Length * 101 / 144), lefty + CSng(Width / 12))
            Dim window3 As New PointF(leftx + CSng(Length * 101 / 144), lefty + CSng(Width * 5 / 36))
            Dim window4 As New PointF(leftx + CSng(Length * 23 / 24), lefty + CSng(Width * 5 / 36))

            final1Arr = {window1, window2, window3, window4}
            g.DrawLines(Pens.Yellow, final1Arr)


            Dim window5 As New PointF(leftx + CSng(Length * 23 / 24), lefty + CSng(Width * 19 / 36))
            Dim window6 As New PointF(leftx + CSng(Length * 101 / 144), lefty + CSng(Width * 19 / 36))
            Dim window7 As New PointF(leftx + CSng(Length * 101 / 144), lefty + CSng(Width * 7 / 12))
            Dim window8 As New PointF(leftx + CSng(Length * 23 / 24), lefty + CSng(Width * 7 / 12))

            final1Arr = {window5, window6, window7, window8}
            g.DrawLines(Pens.Yellow, final1Arr)

            g.DrawLine(Pens.Yellow, leftx + CSng(Length * 101 / 144), lefty + CSng(Width * 5 / 36), leftx + CSng(Length * 101 / 144), lefty + CSng(Width * 19 / 36))
        End If
        '标注尺寸线
        '底部
        g.DrawLine(Pens.White, leftx + CSng(Length / 12), lefty + CSng(Width * 2 / 3 + b), leftx + CSng(Length / 4), lefty + CSng(Width * 2 / 3 + b))
        ' Each dimension line gets end ticks reaching c on either side, so every tick is 2c long
        ' and centred on the line.
        g.DrawLine(Pens.White, leftx + CSng(Length / 12), lefty + CSng(Width * 2 / 3 + b - c), leftx + CSng(Length / 12), lefty + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, leftx + CSng(Length / 4), lefty + CSng(Width * 2 / 3 + b - c), leftx + CSng(Length / 4), lefty + CSng(Width * 2 / 3 + b + c))
        ' This dimension sits at Width/4 - b, above the side panel, and is labelled by box 6.
        g.DrawLine(Pens.White, leftx + CSng(Length * 5 / 48 + Width / 34 - 1), lefty + CSng(Width / 4 - b), leftx + CSng(Length * 11 / 48 - Width / 48 - 1), lefty + CSng(Width / 4 - b))
        g.DrawLine(Pens.White, leftx + CSng(Length * 5 / 48 + Width / 34 - 1), lefty + CSng(Width / 4 - b - c), leftx + CSng(Length * 5 / 48 + Width / 34 - 1), lefty + CSng(Width / 4 - b + c))
        g.DrawLine(Pens.White, leftx + CSng(Length * 11 / 48 - Width / 48 - 1), lefty + CSng(Width / 4 - b - c), leftx + CSng(Length * 11 / 48 - Width / 48 - 1), lefty + CSng(Width / 4 - b + c))
        ' This is the lowest dimension, at Width*7/9 + b, and box 1 is placed just below it.
        g.DrawLine(Pens.White, leftx + CSng(Length / 48 + Width / 24), lefty + CSng(Width * 7 / 9 + b), leftx + CSng(Length * 5 / 16 - Width / 24), lefty + CSng(Width * 7 / 9 + b))
        g.DrawLine(Pens.White, leftx + CSng(Length / 48 + Width / 24), lefty + CSng(Width * 7 / 9 + b - c), leftx + CSng(Length / 48 + Width / 24), lefty + CSng(Width * 7 / 9 + b + c))
        g.DrawLine(Pens.White, leftx + CSng(Length * 5 / 16 - Width / 24), lefty + CSng(Width * 7 / 9 + b - c), leftx + CSng(Length * 5 / 16 - Width / 24), lefty + CSng(Width * 7 / 9 + b + c))

        '右侧
        If sizes(4) <> 0 Then
            ' With sizes(4) nonzero, the line runs from 7/12 up to 1/4, and a middle tick at 7/24
            ' splits it into the two segments labelled by boxes 3 and 5. Otherwise only the lower
            ' segment is drawn, though box 5 is still created and shows its value.
            g.DrawLine(Pens.White, leftx - CSng(b), lefty + CSng(Width * 7 / 12), leftx - CSng(b), lefty + CSng(Width / 4))
            g.DrawLine(Pens.White, leftx - CSng(b - c), lefty + CSng(Width * 7 / 12), leftx - CSng(b + c), lefty + CSng(Width * 7 / 12))
            g.DrawLine(Pens.White, leftx - CSng(b - c), lefty + CSng(Width * 7 / 24), leftx - CSng(b + c), lefty + CSng(Width * 7 / 24))
            g.DrawLine(Pens.White, leftx - CSng(b - c), lefty + CSng(Width / 4), leftx - CSng(b + c), lefty + CSng(Width / 4))
        Else
            g.DrawLine(Pens.White, leftx - CSng(b), lefty + CSng(Width * 7 / 12), leftx - CSng(b), lefty + CSng(Width * 7 / 24))
            g.DrawLine(Pens.White, leftx - CSng(b - c), lefty + CSng(Width * 7 / 12), leftx - CSng(b + c), lefty + CSng(Width * 7 / 12))
            g.DrawLine(Pens.White, leftx - CSng(b - c), lefty + CSng(Width * 7 / 24), leftx - CSng(b + c), lefty + CSng(Width * 7 / 24))
        End If


        If sizes(3) <> 0 Then
            ' This short leader points from near box 4 toward the side panel and appears only when
            ' sizes(3) is nonzero.
            g.DrawLine(Pens.White, leftx + CSng(Length * 13 / 48 - Width / 24), lefty + CSng(Width * 5 / 12), leftx + CSng(Length * 13 / 48 + Width / 96), lefty + CSng(Width * 14 / 36))
        End If

        '顶部
        g.DrawLine(Pens.White, leftx + CSng(Length * 2 / 3 - b), lefty + CSng(Width / 12), leftx + CSng(Length * 2 / 3 - b), lefty + CSng(Width * 7 / 12))

        ' Ticks at 1/12, 5/36, 19/36 and 7/12 match the edges of the yellow window bands, giving
        ' three segments for boxes 8 to 10.
        g.DrawLine(Pens.White, leftx + CSng(Length * 2 / 3 - b - c), lefty + CSng(Width / 12), leftx + CSng(Length * 2 / 3 - b + c), lefty + CSng(Width / 12))
        g.DrawLine(Pens.White, leftx + CSng(Length * 2 / 3 - b - c), lefty + CSng(Width * 5 / 36), leftx + CSng(Length * 2 / 3 - b + c), lefty + CSng(Width * 5 / 36))
        g.DrawLine(Pens.White, leftx + CSng(Length * 2 / 3 - b - c), lefty + CSng(Width * 19 / 36), leftx + CSng(Length * 2 / 3 - b + c), lefty + CSng(Width * 19 / 36))
        g.DrawLine(Pens.White, leftx + CSng(Length * 2 / 3 - b - c), lefty + CSng(Width * 7 / 12), leftx + CSng(Length * 2 / 3 - b + c), lefty + CSng(Width * 7 / 12))


        '左侧
        g.DrawLine(Pens.White, leftx + CSng(Length + b), lefty + CSng(Width / 6), leftx + CSng(Length + b), lefty + CSng(Width * 23 / 36))
        ' Ticks at 1/6, 19/36 and 23/36 split this line into the two segments labelled by boxes 7
        ' and 11.
        g.DrawLine(Pens.White, leftx + CSng(Length + b - c), lefty + CSng(Width * 19 / 36), leftx + CSng(Length + b + c), lefty + CSng(Width * 19 / 36))
        g.DrawLine(Pens.White, leftx + CSng(Length + b - c), lefty + CSng(Width / 6), leftx + CSng(Length + b + c), lefty + CSng(Width / 6))
        g.DrawLine(Pens.White, leftx + CSng(Length + b - c), lefty + CSng(Width * 23 / 36), leftx + CSng(Length + b + c), lefty + CSng(Width * 23 / 36))


        ' Assigning the Double quotient to an Integer rounds it, so Length 480 gives 17. Any
        ' Length below 14 rounds to 0, which Font rejects, so the size is clamped to 1.
        Dim FontLength As Integer = Length / 28
        If FontLength < 1 Then
            FontLength = 1
        End If

        ' The Using block disposes the label font after the last string. Label offsets subtract
        ' multiples of FontLength so each text stays roughly centred on its part as the font
        ' scales.
        Using labelFont As New Font("宋体", FontLength)
            '窗洞
            g.DrawString("窗洞", labelFont, Brushes.White, leftx + CSng(Length / 6) - FontLength - 2, lefty + CSng(Width * 5 / 8 - FontLength / 2))
            '玻璃窗
            g.DrawString("玻璃窗", labelFont, Brushes.White, leftx + CSng(Length / 6 - FontLength * 3 / 2) - 5, lefty + CSng(Width * 7 / 24) + 4)
            '测板
            g.DrawString("侧板", labelFont, Brushes.White, leftx + CSng(Length * 13 / 48 - FontLength * 2), lefty + CSng(Width / 2) - 5)
            '顶板
            g.DrawString("顶板", labelFont, Brushes.White, leftx + CSng(Length * 5 / 6 - FontLength * 2), lefty + CSng(Width / 12) - FontLength)
            g.DrawString("底板", labelFont, Brushes.White, leftx + CSng(Length * 5 / 6 - FontLength * 2), lefty + CSng(Width * 7 / 12))
            ' The two characters are drawn as separate strings stacked vertically, so they fit
            ' inside the narrow right wall strip.
            g.DrawString("窗", labelFont, Brushes.White, leftx + CSng(Length * 23 / 24 - FontLength / 4), lefty + CSng(Width / 6) + FontLength - 1)
            g.DrawString("洞", labelFont, Brushes.White, leftx + CSng(Length * 23 / 24 - FontLength / 4), lefty + CSng(Width / 2 - FontLength * 2) + 1)
            ' The title is placed above and left of the drawing's corner, offset by the font size.
            g.DrawString("梯形飘窗（右侧板）", labelFont, Brushes.White, leftx - FontLength * 3, lefty - FontLength * 2)
        End Using

    End Sub

    ''' <summary>
    ''' Draws the slanted side panel in one of four shapes. A nonzero size4 puts the panel top at
    ''' Width/4, and zero puts it at Width*7/24. A nonzero size3 draws the panel as a four-point
    ''' grey outline, and zero draws a single grey slanted line. The scale comes from the class's
    ''' length and width members rather than from parameters, and drawing goes to the shared g.
    ''' </summary>
    Private Sub DrawRTPC(size3 As Integer, size4 As Integer, leftx As Single, lefty As Single)

        Dim final2Arr() As PointF
        If size3 <> 0 And size4 <> 0 Then

            ' Both values are nonzero. The outline's two slanted sides are Width/48 + Width/24
            ' apart; with Width 360 that is 7.5 + 15 = 22.5 px.
            Dim final21 As New PointF(leftx + CSng(length * 5 / 16 + width / 48), lefty + CSng(width * 7 / 12))
            Dim final22 As New PointF(leftx + CSng(length * 11 / 48 + width / 48), lefty + CSng(width / 4))
            Dim final23 As New PointF(leftx + CSng(length * 11 / 48 - width / 24), lefty + CSng(width / 4))
            Dim final24 As New PointF(leftx + CSng(length * 5 / 16 - width / 24), lefty + CSng(width * 7 / 12))
            final2Arr = {final21, final22, final23, final24}
            g.DrawLines(Pens.DarkGray, final2Arr)


            ' The yellow lines trace the glass frame beside the panel: a top edge at the panel top
            ' and a slant down to 7/12.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 48 - width / 24), lefty + CSng(width / 4), leftx + CSng(length * 5 / 48 - width / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 - width / 48), lefty + CSng(width / 4), leftx + CSng(length / 48 - width / 48), lefty + CSng(width * 7 / 12))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 48 - width / 34), lefty + CSng(width * 7 / 24), leftx + CSng(length * 5 / 48 + width / 48), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 + width / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 36), lefty + CSng(width * 7 / 12))

            ' These repeat the previous pair shifted by 1 to 2 px, so the inner frame edge shows
            ' as a double line.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 48 - width / 34 + 1), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length * 5 / 48 + width / 48 + 1), lefty + CSng(width * 7 / 24 + 2))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 + width / 48 + 1), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length / 48 + width / 36 + 2), lefty + CSng(width * 7 / 12))

        ElseIf size3 = 0 And size4 <> 0 Then
            ' size3 is zero and size4 is nonzero. The panel is a single grey slant from Width/4,
            ' while the frame lines match the first case.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length * 11 / 48 - width / 24), lefty + CSng(width / 4), leftx + CSng(length * 5 / 16 - width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 48 - width / 24), lefty + CSng(width / 4), leftx + CSng(length * 5 / 48 - width / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 - width / 48), lefty + CSng(width / 4), leftx + CSng(length / 48 - width / 48), lefty + CSng(width * 7 / 12))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 48 - width / 34), lefty + CSng(width * 7 / 24), leftx + CSng(length * 5 / 48 + width / 48), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 + width / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 36), lefty + CSng(width * 7 / 12))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 48 - width / 34 + 1), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length * 5 / 48 + width / 48 + 1), lefty + CSng(width * 7 / 24 + 2))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 + width / 48 + 1), lefty + CSng(width * 7 / 24 + 2), leftx + CSng(length / 48 + width / 36 + 2), lefty + CSng(width * 7 / 12))
        ElseIf size3 <> 0 And size4 = 0 Then
            ' size3 is nonzero and size4 is zero. This is the same grey outline as the first case,
            ' but its top is lowered to Width*7/24.
            Dim final21 As New PointF(leftx + CSng(length * 5 / 16 + width / 48), lefty + CSng(width * 7 / 12))
            Dim final22 As New PointF(leftx + CSng(length * 11 / 48 + width / 48), lefty + CSng(width * 7 / 24))
            Dim final23 As New PointF(leftx + CSng(length * 11 / 48 - width / 24), lefty + CSng(width * 7 / 24))
            Dim final24 As New PointF(leftx + CSng(length * 5 / 16 - width / 24), lefty + CSng(width * 7 / 12))
            final2Arr = {final21, final22, final23, final24}
            g.DrawLines(Pens.DarkGray, final2Arr)

            ' With the panel top at 7/24, the frame's outer top edge and slant start from that
            ' height too.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 - width / 36), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 - width / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 48 - width / 34), lefty + CSng(width * 7 / 24), leftx + CSng(length * 5 / 48 - width / 36), lefty + CSng(width * 7 / 24))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 + width / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 36), lefty + CSng(width * 7 / 12))

            ' This repeats the slant 2 px to the right to draw a double line.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 + width / 48 + 2), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 36 + 2), lefty + CSng(width * 7 / 12))
        ElseIf size3 = 0 And size4 = 0 Then
            ' Both values are zero: a single grey slant from 7/24, with the same frame lines as
            ' the previous case.
            g.DrawLine(Pens.DarkGray, leftx + CSng(length * 11 / 48 - width / 34), lefty + CSng(width * 7 / 24), leftx + CSng(length * 5 / 16 - width / 24), lefty + CSng(width * 7 / 12))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 - width / 36), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 - width / 48), lefty + CSng(width * 7 / 12))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 48 - width / 34), lefty + CSng(width * 7 / 24), leftx + CSng(length * 5 / 48 - width / 36), lefty + CSng(width * 7 / 24))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 + width / 48), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 36), lefty + CSng(width * 7 / 12))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 48 + width / 48 + 2), lefty + CSng(width * 7 / 24), leftx + CSng(length / 48 + width / 36 + 2), lefty + CSng(width * 7 / 12))
        End If
    End Sub
End Class
