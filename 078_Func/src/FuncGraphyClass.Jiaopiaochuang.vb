' Draws a dimensioned sketch onto a panel inside a Length by Width box centred on CenterPt. It
' first places ten editable text boxes holding the values in sizes, then draws outlines, spans
' with end ticks, and red markers, all at fixed fractions of that box. The first, third and fourth
' values of sizes are shown as numbers but are also read as flags, where non-zero counts as true.
' They pick between alternative outlines and tick layouts and are passed to DrawZJPC. Each text
' box goes both onto the panel and into the caller's textCol.
Imports CadLib.CAD2D
Imports CadLib.Element


Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' 画矫槽宽图
    ''' </summary>
    Private Sub jiaopiaochuang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Single, ByVal Width As Single, ByVal sizes() As Integer, ByRef textCol As Collection)

        ' c is a tenth of a, as b is a fifth and c half of that. It sets the tick length and label
        ' offsets of the white spans; for example, a = 100 gives b = 20 and c = 10.
        b = a / 5
        c = b / 2

        Dim x, y As Single, fontsize As Integer
        ' x and y are the top-left corner of the box, and every coordinate below is a fraction of
        ' Length or Width added to them. For example, CenterPt (300, 200) with Length 400 and
        ' Width 240 gives x = 100 and y = 80.
        x = CenterPt.X - Length / 2
        y = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        ' All controls are removed before the ten boxes are added, so repeated calls do not pile
        ' old boxes onto the panel.
        pnlshow.Controls.Clear()

        Dim newpoint As Point
        ' sizes must hold at least ten values: box i shows sizes(i - 1), and its Name is i as
        ' text.
        For i As Integer = 1 To 10
            Dim tb = New TextBox
            tb.Name = i
            tb.Font = font
            tb.Text = sizes(i - 1)
            ' For example, a value of 120 has 3 characters and gets a width of 24 pixels.
            tb.Width = (tb.Text.Length + 1) * 6 '字体不匹配，宽度自适应
            tb.BackColor = Color.Black
            tb.BorderStyle = BorderStyle.None
            tb.ForeColor = Color.LawnGreen
            ' Each box sits at the middle of the span it labels, shifted a few pixels. Box 4 at
            ' 23/32 of Length is halfway between the ticks at 11/16 and 3/4 drawn lower down, and
            ' box 5 at 27/32 is halfway between 3/4 and 15/16.
            Select Case i
                Case 1
                    newpoint = New Point(CInt(x - c / 2 - 30), CInt(y + Width * 25 / 32 - 7))
                Case 2
                    newpoint = New Point(CInt(x + Length * 63 / 160 - 13), CInt(y + Width / 2 + c + 1))
                Case 3
                    newpoint = New Point(CInt(x + Length * 33 / 80), CInt(y + Width / 2 + c + 15))
                Case 4
                    newpoint = New Point(CInt(x + Length * 23 / 32 - 10), CInt(y + Width * 13 / 16 + c + 1))
                Case 5
                    newpoint = New Point(CInt(x + Length * 27 / 32 - 7), CInt(y + Width * 13 / 16 + c + 1))
                Case 6
                    newpoint = New Point(CInt(x + Length + c), CInt(y + Width * 31 / 64 - 7))
                Case 7
                    newpoint = New Point(CInt(x + Length * 11 / 16 - c - 10), CInt(y + Width * 5 / 32 - 18))
                Case 8
                    newpoint = New Point(CInt(x + Length * 11 / 16 - c - 30), CInt(y + Width * 31 / 64 - 7))
                Case 9
                    newpoint = New Point(CInt(x + Length * 11 / 16 - c - 25), CInt(y + Width * 13 / 16 - 8))
                Case 10
                    newpoint = New Point(CInt(x + Length + c), CInt(y + Width * 13 / 16 - 5))
            End Select
            tb.Location = newpoint
            pnlshow.Controls.Add(tb)
            ' textCol is only appended to, so boxes from earlier calls stay in it unless the
            ' caller empties it.
            textCol.Add(tb)
        Next
        ' The first two lines meet at (x + Length/4, y + Width/2), one running down and one
        ' running right.
        g.DrawLine(Pens.DarkGray, x + Length / 4, y + Width / 2, x + Length / 4, y + Width * 7 / 8)
        g.DrawLine(Pens.DarkGray, x + Length / 4, y + Width / 2, x + Length / 2, y + Width / 2)
        g.DrawLine(Pens.DarkGray, x + Length * 3 / 16, y + Width * 11 / 16, x + Length * 3 / 16, y + Width * 7 / 8)
        g.DrawLine(Pens.DarkGray, x + Length * 3 / 16, y + Width * 11 / 16, x + Length / 4, y + Width * 11 / 16)
        g.DrawLine(Pens.DarkGray, x + Length * 3 / 8, y + Width * 13 / 32, x + Length / 2, y + Width * 13 / 32)
        g.DrawLine(Pens.DarkGray, x + Length * 3 / 8, y + Width * 13 / 32, x + Length * 3 / 8, y + Width / 2)
        ' The arc has centre (x + Length/4, y + Width/2) and radius Length/16. Sweeping 90 degrees
        ' from 0 runs from the right-going line to the downward one, next to the β label drawn
        ' below.
        g.DrawArc(Pens.White, x + Length * 3 / 16, y + Width / 2 - Length / 16, Length / 8, Length / 8, 0, 90)
        ' DrawZJPC receives the same three values that choose the bracket and tick layouts further
        ' down.
        DrawZJPC(sizes(0), sizes(2), sizes(3), x, y)
        ' The right-hand strip runs from 15/16 of Length to the full Length, with cross lines at
        ' Width/8 and Width/4 and a yellow box from 3/4 to 7/8 of Width.
        g.DrawLine(Pens.DarkGray, x + Length * 15 / 16, y, x + Length * 15 / 16, y + Width)
        g.DrawLine(Pens.DarkGray, x + Length, y, x + Length, y + Width)
        g.DrawLine(Pens.DarkGray, x + Length * 15 / 16, y + Width / 4, x + Length, y + Width / 4)
        g.DrawLine(Pens.DarkGray, x + Length * 15 / 16, y + Width / 8, x + Length, y + Width / 8)
        g.DrawRectangle(Pens.Yellow, CInt(x + Length * 15 / 16), CInt(y + Width * 3 / 4), CInt(Length / 16), CInt(Width / 8))
        ' A non-zero fourth value stretches both green outlines to 11/16 of Length and draws
        ' yellow lines at 47/64 and 49/64. Zero stops them at 3/4 with one yellow line there. The
        ' bottom ticks repeat this choice.
        If sizes(3) Then
            Dim m1, m2, m3, m4 As PointF
            m1 = New PointF(x + Length * 15 / 16, y + Width * 7 / 32)
            m2 = New PointF(x + Length * 11 / 16, y + Width * 7 / 32)
            m3 = New PointF(x + Length * 11 / 16, y + Width * 5 / 32)
            m4 = New PointF(x + Length * 15 / 16, y + Width * 5 / 32)
            Dim m As PointF() = {m1, m2, m3, m4}
            g.DrawLines(Pens.Green, m)

            Dim n1, n2, n3, n4 As PointF
            n1 = New PointF(x + Length * 15 / 16, y + Width * 3 / 4)
            n2 = New PointF(x + Length * 11 / 16, y + Width * 3 / 4)
            n3 = New PointF(x + Length * 11 / 16, y + Width * 13 / 16)
            n4 = New PointF(x + Length * 15 / 16, y + Width * 13 / 16)
            Dim n As PointF() = {n1, n2, n3, n4}
            g.DrawLines(Pens.Green, n)
            g.DrawLine(Pens.Yellow, x + Length * 47 / 64, y + Width * 7 / 32, x + Length * 47 / 64, y + Width * 3 / 4)
            g.DrawLine(Pens.Yellow, x + Length * 49 / 64, y + Width * 7 / 32, x + Length * 49 / 64, y + Width * 3 / 4)
        Else
            Dim m1, m2, m3, m4 As PointF
            m1 = New PointF(x + Length * 15 / 16, y + Width * 7 / 32)
            m2 = New PointF(x + Length * 3 / 4, y + Width * 7 / 32)
            m3 = New PointF(x + Length * 3 / 4, y + Width * 5 / 32)
            m4 = New PointF(x + Length * 15 / 16, y + Width * 5 / 32)
            Dim m As PointF() = {m1, m2, m3, m4}
            g.DrawLines(Pens.Green, m)

            Dim n1, n2, n3, n4 As PointF
            n1 = New PointF(x + Length * 15 / 16, y + Width * 3 / 4)
            n2 = New PointF(x + Length * 3 / 4, y + Width * 3 / 4)
            n3 = New PointF(x + Length * 3 / 4, y + Width * 13 / 16)
            n4 = New PointF(x + Length * 15 / 16, y + Width * 13 / 16)
            Dim n As PointF() = {n1, n2, n3, n4}
            g.DrawLines(Pens.Green, n)
            g.DrawLine(Pens.Yellow, x + Length * 3 / 4, y + Width * 7 / 32, x + Length * 3 / 4, y + Width * 3 / 4)
        End If
        ' The label size follows Length: 400 / 24 = 16.67, which rounds to 17. A Length of 12 or
        ' less rounds to 0 or below, which the Font constructor rejects.
        fontsize = CInt(Length / 24)
        Using angleFont As New Font("宋体", fontsize)
            g.DrawString("0<β<180°", angleFont, Brushes.DarkGray, x + Length / 10, y + Width * 13 / 32)
        End Using
        '画括号
        If sizes(0) Then
            ' A non-zero first value draws a bracket from 29/40 to 67/80 of Width around box 1 at
            ' 25/32. Zero draws only the lower tick.
            g.DrawLine(Pens.White, x - c / 2, y + Width * 67 / 80, x - c / 2, y + Width * 29 / 40)
            g.DrawLine(Pens.White, x - c, y + Width * 67 / 80, x, y + Width * 67 / 80)
            g.DrawLine(Pens.White, x - c, y + Width * 29 / 40, x, y + Width * 29 / 40)
        Else
            g.DrawLine(Pens.White, x - c, y + Width * 29 / 40, x, y + Width * 29 / 40)
        End If

        ' A non-zero third value adds a tick at 19/40, so box 2 (63/160) lies between 3/8 = 60/160
        ' and 2/5 = 64/160. Box 3 at 33/80 = 66/160 lies between 2/5 and 19/40.
        If sizes(2) Then
            g.DrawLine(Pens.White, x + Length * 3 / 8, y + Width / 2 + c, x + Length * 19 / 40, y + Width / 2 + c)
            g.DrawLine(Pens.White, x + Length * 3 / 8, y + Width / 2, x + Length * 3 / 8, y + Width / 2 + 2 * c)
            g.DrawLine(Pens.White, x + Length * 2 / 5, y + Width / 2, x + Length * 2 / 5, y + Width / 2 + 2 * c)
            g.DrawLine(Pens.White, x + Length * 19 / 40, y + Width / 2, x + Length * 19 / 40, y + Width / 2 + 2 * c)
        Else
            g.DrawLine(Pens.White, x + Length * 3 / 8, y + Width / 2 + c, x + Length * 2 / 5, y + Width / 2 + c)
            g.DrawLine(Pens.White, x + Length * 3 / 8, y + Width / 2, x + Length * 3 / 8, y + Width / 2 + 2 * c)
            g.DrawLine(Pens.White, x + Length * 2 / 5, y + Width / 2, x + Length * 2 / 5, y + Width / 2 + 2 * c)
        End If
        ' This span has ticks at 5/32, 7/32, 3/4 and 13/16 of Width. Box 8 at 31/64 is the
        ' midpoint of 7/32 and 3/4.
        g.DrawLine(Pens.White, x + Length * 11 / 16 - c, y + Width * 5 / 32, x + Length * 11 / 16 - c, y + Width * 13 / 16)
        g.DrawLine(Pens.White, x + Length * 11 / 16 - 2 * c, y + Width * 5 / 32, x + Length * 11 / 16, y + Width * 5 / 32)
        g.DrawLine(Pens.White, x + Length * 11 / 16 - 2 * c, y + Width * 7 / 32, x + Length * 11 / 16, y + Width * 7 / 32)
        g.DrawLine(Pens.White, x + Length * 11 / 16 - 2 * c, y + Width * 3 / 4, x + Length * 11 / 16, y + Width * 3 / 4)
        g.DrawLine(Pens.White, x + Length * 11 / 16 - 2 * c, y + Width * 13 / 16, x + Length * 11 / 16, y + Width * 13 / 16)

        ' When non-zero, there are three ticks at 11/16, 3/4 and 15/16; when zero, there are two,
        ' at 3/4 and 15/16. The 15/16 tick is drawn one pixel left, onto the strip edge.
        If sizes(3) Then
            g.DrawLine(Pens.White, x + Length * 15 / 16, y + Width * 13 / 16 + c, x + Length * 11 / 16, y + Width * 13 / 16 + c)
            g.DrawLine(Pens.White, x + Length * 11 / 16, y + Width * 13 / 16, x + Length * 11 / 16, y + Width * 13 / 16 + 2 * c)
            g.DrawLine(Pens.White, x + Length * 3 / 4, y + Width * 13 / 16, x + Length * 3 / 4, y + Width * 13 / 16 + 2 * c)
            g.DrawLine(Pens.White, x + Length * 15 / 16 - 1, y + Width * 13 / 16, x + Length * 15 / 16 - 1, y + Width * 13 / 16 + 2 * c)
        Else
            g.DrawLine(Pens.White, x + Length * 15 / 16, y + Width * 13 / 16 + c, x + Length * 3 / 4, y + Width * 13 / 16 + c)
            g.DrawLine(Pens.White, x + Length * 3 / 4, y + Width * 13 / 16, x + Length * 3 / 4, y + Width * 13 / 16 + 2 * c)
            g.DrawLine(Pens.White, x + Length * 15 / 16 - 1, y + Width * 13 / 16, x + Length * 15 / 16 - 1, y + Width * 13 / 16 + 2 * c)
        End If

        ' This outer span has ticks at 1/4, 3/4 and 7/8 of Width. Box 10 at 13/16 is midway
        ' between 3/4 and 7/8, and box 6 at 31/64 is just above the middle of 1/4 and 3/4.
        g.DrawLine(Pens.White, x + Length + c, y + Width / 4, x + Length + c, y + Width * 7 / 8)
        g.DrawLine(Pens.White, x + Length, y + Width / 4, x + Length + 2 * c, y + Width / 4)
        g.DrawLine(Pens.White, x + Length, y + Width * 3 / 4, x + Length + 2 * c, y + Width * 3 / 4)
        g.DrawLine(Pens.White, x + Length, y + Width * 7 / 8, x + Length + 2 * c, y + Width * 7 / 8)

        ' The two markers labelled 1 are 12-pixel strokes at x + Length/4, one just below 7/8 and
        ' one just above 1/8 of Width. The 1-1 label sits on a 30-pixel line beneath the bottom
        ' ticks.
        g.DrawLine(Pens.Red, x + Length / 4, y + Width * 7 / 8 + 13, x + Length / 4, y + Width * 7 / 8 + 1)
        Using markFont As New Font("宋体", 10)
            g.DrawString("1", markFont, Brushes.Red, x + Length / 4 + 3, y + Width * 7 / 8 + 2)
            g.DrawLine(Pens.Red, x + Length / 4, y + Width / 8 - 13, x + Length / 4, y + Width / 8 - 1)
            g.DrawString("1", markFont, Brushes.Red, x + Length / 4 + 3, y + Width / 8 - 12)
            g.DrawLine(Pens.Red, x + Length * 11 / 16, y + Width * 13 / 16 + 2 * c + 13, x + Length * 11 / 16 + 30, y + Width * 13 / 16 + 2 * c + 13)
            g.DrawString("1-1", markFont, Brushes.Red, x + Length * 11 / 16 + 1, y + Width * 13 / 16 + 2 * c + 1)
        End Using
    End Sub

End Class
