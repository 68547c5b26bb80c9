' Builds the sizing view for one window layout. It empties the panel, then places eleven
' borderless text boxes showing sizes(0) to sizes(10), each beside the dimension line that its
' value measures. It then draws the outline, dimension lines, markers and labels inside a Length
' by Width area centred on CenterPt. Each box is also appended to textCol so the caller can reach
' it later. Zero values in sizes(1), sizes(3) and sizes(4) decide which segments are drawn and
' which are left out.
Partial Public Class FuncGraphyClass

    Private Sub shuangceban(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' b is the gap between the outline and a dimension line, and c is half the length of a
        ' tick mark (so a tick is b long). They are stored in fields, not locals, so they keep
        ' these values after the call returns.
        b = a / 5
        c = b / 2
        Dim x, y As Single

        ' Top-left corner of the drawing area, centred on CenterPt and narrowed to Single. For
        ' example, CenterPt (300,250) with Length 480 and Width 360 gives x=60 and y=70.
        x = CenterPt.X - Length / 2
        y = CenterPt.Y - Width / 2
        ' Runs before Controls.Clear, so it still sees the boxes from the previous call on the
        ' panel.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim pt As Point

        ' Reads sizes(0) to sizes(10), so sizes needs at least eleven elements or this loop
        ' throws. textCol is only appended to, so earlier entries stay in it.
        For i As Integer = 1 To 11
            Dim txt As New TextBox
            txt.Name = i.ToString
            txt.Font = font
            txt.Text = sizes(i - 1)
            ' The box width grows 6 px per character plus one spare. For example, "1200" gives
            ' (4+1)*6 = 30 px.
            txt.Width = (txt.Text.Length + 1) * 6
            txt.BackColor = System.Drawing.Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = System.Drawing.Color.LawnGreen

            ' Each position sits at the midpoint of a dimension-line segment drawn below. Box 1
            ' sits under the 1/12–1/4 line. Boxes 4, 3 and 2 sit above the 1/48–1/16, 1/16–13/48
            ' and 13/48–5/16 segments; box 3's Length/6 is the midpoint (1/16+13/48)/2. Boxes 5
            ' and 6 sit left of the Width/4–7/24 and 7/24–7/12 segments. Boxes 8, 9 and 10 sit
            ' beside the 1/12–5/36, 5/36–19/36 and 19/36–7/12 segments at Length*2/3. Boxes 7 and
            ' 11 sit right of the outline.
            Select Case i
                Case 1
                    pt = New Point(CInt(x + Length / 6 - 13), CInt(y + Width * 2 / 3 + b + 3))
                Case 2
                    pt = New Point(CInt(x + Length * 29 / 96 - 7), CInt(y + Width / 4 - b - 16))
                Case 3
                    pt = New Point(CInt(x + Length / 6 - 8), CInt(y + Width / 4 - b - 16))
                Case 4
                    pt = New Point(CInt(x + Length / 24 - 4), CInt(y + Width / 4 - b - 16))
                Case 5
                    pt = New Point(CInt(x + Length / 48 - b - 16), CInt(y + Width / 4 - 10))
                Case 6
                    pt = New Point(CInt(x + Length / 48 - b - 16), CInt(y + Width * 7 / 16 - 5))
                Case 7
                    pt = New Point(CInt(x + Length + b), CInt(y + Width / 3 - 4))
                Case 8
                    pt = New Point(CInt(x + Length * 2 / 3 - b - 25), CInt(y + Width / 12))
                Case 9
                    pt = New Point(CInt(x + Length * 2 / 3 - b - 25), CInt(y + Width / 3 - 4))
                Case 10
                    pt = New Point(CInt(x + Length * 2 / 3 - b - 25), CInt(y + Width * 5 / 9 - 4))
                Case 11
                    pt = New Point(CInt(x + Length + 5), CInt(y + Width * 21 / 36 - 5))
            End Select
            txt.Location = pt
            pnlshow.Controls.Add(txt)
            textCol.Add(txt)
        Next


        ' Grey band between heights 7/12 and 2/3 of Width across the left third. Its verticals at
        ' Length/12 and Length/4 bound the span that sizes(0) measures.
        g.DrawLine(Pens.DarkGray, x, y + CSng(Width * 2 / 3), x + CSng(Length / 3), y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, x, y + CSng(Width * 7 / 12), x + CSng(Length / 3), y + CSng(Width * 7 / 12))
        g.DrawLine(Pens.DarkGray, x + CSng(Length / 12), y + CSng(Width * 7 / 12), x + CSng(Length / 12), y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, x + CSng(Length / 4), y + CSng(Width * 7 / 12), x + CSng(Length / 4), y + CSng(Width * 2 / 3))

        ' Receives the same three values that switch the dimension-line variants further down.
        DrawDPC(sizes(1), sizes(3), sizes(4), x, y)

        ' Grey strip between Length*23/24 and Length on the right, with cross lines at Width/18
        ' and Width/6.
        g.DrawLine(Pens.DarkGray, x + CSng(Length), y, x + CSng(Length), y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 23 / 24), y, x + CSng(Length * 23 / 24), y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 23 / 24), y + CSng(Width / 18), x + CSng(Length), y + CSng(Width / 18))
        g.DrawLine(Pens.DarkGray, x + CSng(Length * 23 / 24), y + CSng(Width / 6), x + CSng(Length), y + CSng(Width / 6))

        ' Yellow box from Width*19/36 to 19/36+4/36 = 23/36, the span that sizes(10) measures on
        ' the right.
        g.DrawRectangle(Pens.Yellow, CInt(x + Length * 23 / 24), CInt(y + Width * 19 / 36), CInt(Length / 24), CInt(Width / 9))

        ' DrawLines leaves each polyline open, so the side at 23/24 is closed by the grey strip.
        ' With sizes(4) non-zero, the top band (1/12–5/36) and bottom band (19/36–7/12) reach
        ' Length*2/3 and get two verticals. With sizes(4) zero, the bands stop at Length*101/144
        ' with a single vertical there. 101/144 lies midway between 25/36 (100/144) and 51/72
        ' (102/144).
        If sizes(4) <> 0 Then
            Dim pt1 As New PointF(x + CSng(Length * 23 / 24), y + CSng(Width / 12))
            Dim pt2 As New PointF(x + CSng(Length * 2 / 3), y + CSng(Width / 12))
            Dim pt3 As New PointF(x + CSng(Length * 2 / 3), y + CSng(Width * 5 / 36))
            Dim pt4 As New PointF(x + CSng(Length * 23 / 24), y + CSng(Width * 5 / 36))
            Dim apt(3) As PointF
            apt(0) = pt1
            apt(1) = pt2
            apt(2) = pt3
            apt(3) = pt4
            g.DrawLines(Pens.Yellow, apt)
            Dim pt5 As New PointF(x + CSng(Length * 23 / 24), y + CSng(Width * 19 / 36))
            Dim pt6 As New PointF(x + CSng(Length * 2 / 3), y + CSng(Width * 19 / 36))
            Dim pt7 As New PointF(x + CSng(Length * 2 / 3), y + CSng(Width * 7 / 12))
            Dim pt8 As New PointF(x + CSng(Length * 23 / 24), y + CSng(Width * 7 / 12))
            Dim apt2(3) As PointF
            apt2(0) = pt5
            apt2(1) = pt6
            apt2(2) = pt7
            apt2(3) = pt8
            g.DrawLines(Pens.Yellow, apt2)

            g.DrawLine(Pens.Yellow, x + CSng(Length * 25 / 36), y + CSng(Width * 5 / 36), x + CSng(Length * 25 / 36), y + CSng(Width * 19 / 36))
            g.DrawLine(Pens.Yellow, x + CSng(Length * 51 / 72), y + CSng(Width * 5 / 36), x + CSng(Length * 51 / 72), y + CSng(Width * 19 / 36))

        Else
            Dim pt1 As New PointF(x + CSng(Length * 23 / 24), y + CSng(Width / 12))
            Dim pt2 As New PointF(x + CSng(Length * 101 / 144), y + CSng(Width / 12))
            Dim pt3 As New PointF(x + CSng(Length * 101 / 144), y + CSng(Width * 5 / 36))
            Dim pt4 As New PointF(x + CSng(Length * 23 / 24), y + CSng(Width * 5 / 36))
            Dim apt(3) As PointF
            apt(0) = pt1
            apt(1) = pt2
            apt(2) = pt3
            apt(3) = pt4
            g.DrawLines(Pens.Yellow, apt)
            Dim pt5 As New PointF(x + CSng(Length * 23 / 24), y + CSng(Width * 19 / 36))
            Dim pt6 As New PointF(x + CSng(Length * 101 / 144), y + CSng(Width * 19 / 36))
            Dim pt7 As New PointF(x + CSng(Length * 101 / 144), y + CSng(Width * 7 / 12))
            Dim pt8 As New PointF(x + CSng(Length * 23 / 24), y + CSng(Width * 7 / 12))
            Dim apt2(3) As PointF
            apt2(0) = pt5
            apt2(1) = pt6
            apt2(2) = pt7
            apt2(3) = pt8
            g.DrawLines(Pens.Yellow, apt2)

            g.DrawLine(Pens.Yellow, x + CSng(Length * 101 / 144), y + CSng(Width * 5 / 36), x + CSng(Length * 101 / 144), y + CSng(Width * 19 / 36))

        End If

        ' Dimension line for sizes(0), drawn b below the grey band, with a tick at each end.
        g.DrawLine(Pens.White, x + CSng(Length / 12), y + CSng(Width * 2 / 3 + b), x + CSng(Length / 4), y + CSng(Width * 2 / 3 + b))
        g.DrawLine(Pens.White, x + CSng(Length / 12), y + CSng(Width * 2 / 3 + b - c), x + CSng(Length / 12), y + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, x + CSng(Length / 4), y + CSng(Width * 2 / 3 + b - c), x + CSng(Length / 4), y + CSng(Width * 2 / 3 + b + c))

        ' The four branches cover every zero/non-zero combination of sizes(1) and sizes(3), so
        ' exactly one runs. A zero value drops its outer segment and tick: 13/48–5/16 for sizes(1)
        ' and 1/48–1/16 for sizes(3). The 1/16–13/48 segment for sizes(2) is always drawn.
        If (sizes(1) <> 0 And sizes(3) <> 0) Then
            g.DrawLine(Pens.White, x + CSng(Length / 48), y + CSng(Width / 4 - b), x + CSng(Length * 5 / 16), y + CSng(Width / 4 - b))
            g.DrawLine(Pens.White, x + CSng(Length / 48), y + CSng(Width / 4 - b - c), x + CSng(Length / 48), y + CSng(Width / 4 - b + c))
            g.DrawLine(Pens.White, x + CSng(Length / 16), y + CSng(Width / 4 - b - c), x + CSng(Length / 16), y + CSng(Width / 4 - b + c))
            g.DrawLine(Pens.White, x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b - c), x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b + c))
            g.DrawLine(Pens.White, x + CSng(Length * 5 / 16), y + CSng(Width / 4 - b - c), x + CSng(Length * 5 / 16), y + CSng(Width / 4 - b + c))
        ElseIf (sizes(1) = 0 And sizes(3) <> 0) Then
            g.DrawLine(Pens.White, x + CSng(Length / 48), y + CSng(Width / 4 - b), x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b))
            g.DrawLine(Pens.White, x + CSng(Length / 48), y + CSng(Width / 4 - b - c), x + CSng(Length / 48), y + CSng(Width / 4 - b + c))
            g.DrawLine(Pens.White, x + CSng(Length / 16), y + CSng(Width / 4 - b - c), x + CSng(Length / 16), y + CSng(Width / 4 - b + c))
            g.DrawLine(Pens.White, x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b - c), x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b + c))
        ElseIf (sizes(1) <> 0 And sizes(3) = 0) Then
            g.DrawLine(Pens.White, x + CSng(Length / 16), y + CSng(Width / 4 - b), x + CSng(Length * 5 / 16), y + CSng(Width / 4 - b))
            g.DrawLine(Pens.White, x + CSng(Length / 16), y + CSng(Width / 4 - b - c), x + CSng(Length / 16), y + CSng(Width / 4 - b + c))
            g.DrawLine(Pens.White, x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b - c), x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b + c))
            g.DrawLine(Pens.White, x + CSng(Length * 5 / 16), y + CSng(Width / 4 - b - c), x + CSng(Length * 5 / 16), y + CSng(Width / 4 - b + c))
        ElseIf (sizes(1) = 0 And sizes(3) = 0) Then
            g.DrawLine(Pens.White, x + CSng(Length / 16), y + CSng(Width / 4 - b), x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b))
            g.DrawLine(Pens.White, x + CSng(Length / 16), y + CSng(Width / 4 - b - c), x + CSng(Length / 16), y + CSng(Width / 4 - b + c))
            g.DrawLine(Pens.White, x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b - c), x + CSng(Length * 13 / 48), y + CSng(Width / 4 - b + c))
        End If

        ' Vertical dimension line b left of Length/48. When sizes(4) is zero, its Width/4–7/24
        ' segment and top tick are dropped, leaving only the 7/24–7/12 span for sizes(5). Text box
        ' 5 is still placed either way.
        If sizes(4) <> 0 Then
            g.DrawLine(Pens.White, x + CSng(Length / 48 - b), y + CSng(Width / 4), x + CSng(Length / 48 - b), y + CSng(Width * 7 / 12))
            g.DrawLine(Pens.White, x + CSng(Length / 48 - b - c), y + CSng(Width / 4), x + CSng(Length / 48 - b + c), y + CSng(Width / 4))
            g.DrawLine(Pens.White, x + CSng(Length / 48 - b - c), y + CSng(Width * 7 / 24), x + CSng(Length / 48 - b + c), y + CSng(Width * 7 / 24))
            g.DrawLine(Pens.White, x + CSng(Length / 48 - b - c), y + CSng(Width * 7 / 12), x + CSng(Length / 48 - b + c), y + CSng(Width * 7 / 12))
        Else
            g.DrawLine(Pens.White, x + CSng(Length / 48 - b), y + CSng(Width * 7 / 24), x + CSng(Length / 48 - b), y + CSng(Width * 7 / 12))
            g.DrawLine(Pens.White, x + CSng(Length / 48 - b - c), y + CSng(Width * 7 / 24), x + CSng(Length / 48 - b + c), y + CSng(Width * 7 / 24))
            g.DrawLine(Pens.White, x + CSng(Length / 48 - b - c), y + CSng(Width * 7 / 12), x + CSng(Length / 48 - b + c), y + CSng(Width * 7 / 12))
        End If

        ' One line with ticks at 1/12, 5/36, 19/36 and 7/12 of Width, splitting it into the spans
        ' for sizes(7), sizes(8) and sizes(9). It sits b left of Length*2/3.
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 - b), y + CSng(Width / 12), x + CSng(Length * 2 / 3 - b), y + CSng(Width * 7 / 12))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 - b - c), y + CSng(Width / 12), x + CSng(Length * 2 / 3 - b + c), y + CSng(Width / 12))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 - b - c), y + CSng(Width * 5 / 36), x + CSng(Length * 2 / 3 - b + c), y + CSng(Width * 5 / 36))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 - b - c), y + CSng(Width * 19 / 36), x + CSng(Length * 2 / 3 - b + c), y + CSng(Width * 19 / 36))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 - b - c), y + CSng(Width * 7 / 12), x + CSng(Length * 2 / 3 - b + c), y + CSng(Width * 7 / 12))

        ' Right-hand line b past the outline, with ticks at Width/6, 19/36 and 23/36 for sizes(6)
        ' and sizes(10).
        g.DrawLine(Pens.White, x + CSng(Length + b), y + CSng(Width / 6), x + CSng(Length + b), y + CSng(Width * 23 / 36))
        g.DrawLine(Pens.White, x + CSng(Length + b - c), y + CSng(Width * 19 / 36), x + CSng(Length + b + c), y + CSng(Width * 19 / 36))
        g.DrawLine(Pens.White, x + CSng(Length + b - c), y + CSng(Width / 6), x + CSng(Length + b + c), y + CSng(Width / 6))
        g.DrawLine(Pens.White, x + CSng(Length + b - c), y + CSng(Width * 23 / 36), x + CSng(Length + b + c), y + CSng(Width * 23 / 36))


        Dim li_text As Integer
        ' The label font size scales with Length, and CInt rounds to the nearest whole number. It
        ' is clamped to 1 because a Font constructor rejects a size of zero or less. For example,
        ' Length 480 gives 20, while Length 10 rounds 0.42 to 0 and is raised to 1.
        li_text = CInt(Length / 24)
        If li_text < 1 Then
            li_text = 1
        End If
        ' Both fonts are disposed when the Using block ends. Only the labels use the scaled size;
        ' the red markers keep 10 pt.
        Using fntMark As New System.Drawing.Font("宋体", 10), fntText As New System.Drawing.Font("宋体", li_text)
            ' Red markers placed at x+Length*29/96, the same x as text box 2, plus "1-1" under the
            ' right-hand drawing.
            g.DrawString("1", fntMark, Brushes.Red, x + CSng(Length * 29 / 96) - 5, y + CSng(Width / 4 - b * 3 / 2))
            g.DrawString("1", fntMark, Brushes.Red, x + CSng(Length * 29 / 96) - 5, y + CSng(Width / 2 + b))
            g.DrawString("1-1", fntMark, Brushes.Red, x + CSng(Length * 13 / 18), y + CSng(Width * 7 / 12 + b))

            ' Offsets in multiples of li_text roughly centre each label on its part. Because
            ' li_text is the font size, the labels shift with it as Length changes.
            g.DrawString("窗洞", fntText, Brushes.White, x + CSng(Length / 6) - li_text - 2, y + CSng(Width * 5 / 8 - li_text / 2))
            g.DrawString("玻璃窗", fntText, Brushes.White, x + CSng(Length / 6 - (li_text * 3) / 2) - 5, y + CSng(Width * 7 / 24) + 4)
            g.DrawString("侧板", fntText, Brushes.White, x + CSng(Length / 16 - li_text), y + CSng(Width / 2) - 5)
            g.DrawString("侧板", fntText, Brushes.White, x + CSng(Length * 13 / 48 - li_text * 2), y + CSng(Width / 2) - 5)
            g.DrawString("顶板", fntText, Brushes.White, x + CSng(Length * 5 / 6 - li_text * 2), y + CSng(Width / 12) - li_text)
            g.DrawString("底板", fntText, Brushes.White, x + CSng(Length * 5 / 6 - li_text * 2), y + CSng(Width * 7 / 12))
            g.DrawString("窗", fntText, Brushes.White, x + CSng(Length * 23 / 24 - li_text / 4), y + CSng(Width / 6) + li_text - 1)
            g.DrawString("洞", fntText, Brushes.White, x + CSng(Length * 23 / 24 - li_text / 4), y + CSng(Width / 2 - li_text * 2) + 1)

            ' Heading drawn above and left of the drawing area, offset by three font sizes across
            ' and two down.
            g.DrawString("矩形飘窗（双侧板）", fntText, Brushes.White, x - li_text * 3, y - li_text * 2)
        End Using
    End Sub
End Class
