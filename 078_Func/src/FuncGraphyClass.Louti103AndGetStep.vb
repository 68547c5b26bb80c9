' Draws a dimensioned plan, section and detail diagram of a single-flight straight stair onto the
' shared Graphics `g`, and lays 17 editable size boxes over it on a panel. The helpers below build
' label positions, stepped point outlines and styled text boxes. `louti103` reads field `a`,
' `CenterPt`, `font` and `g`, and overwrites `b` and `c`, so `a` and `g` must be ready before it
' runs. Every coordinate is a fraction of `Length` and `Width` measured from the top-left corner
' (`Lx`, `Ly`), so the boxes and the drawing scale together.
Imports VB = Microsoft.VisualBasic

Partial Public Class FuncGraphyClass
    ' a, b, c: the fields declared in FuncGraphyClass.vb (Single, as this half declared them)
    ''' <summary>
    ''' ''造型103单跑平直楼梯
    ''' </summary>
    ''' <remarks>
    ''' Length 长度
    ''' Width 宽度
    ''' </remarks>
    Private Sub louti103(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Single, ByVal Width As Single, ByVal sizes() As Integer, ByRef textCol As VB.Collection)
        ' Lx, Ly is the top-left of a Length by Width frame centred on CenterPt; for example,
        ' CenterPt (400,300) with Length 320 and Width 256 gives Lx 240 and Ly 172.
        Dim Lx!, Ly!
        ' b is the outward offset of the dimension lines and c is half a tick length, since ticks
        ' are drawn from -c to +c; for example, a = 100 gives b = 20 and c = 5.
        b = a / 5
        c = b / 4
        Lx = CenterPt.X - Length / 2
        Ly = CenterPt.Y - Width / 2
        ' Both clears run before the 17 new boxes are added, so redrawing does not stack
        ' duplicates on the panel; textCol is not cleared here, so the boxes are appended to
        ' whatever it already holds.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        ' sizes must hold at least 17 values (indexes 0 to 16), or the loop throws; box i gets
        ' Name i as text and shows sizes(i - 1), and it is appended to textCol in order 1 to 17.
        For i As Integer = 1 To 17
            Dim text As New TextBox
            text.Name = i
            text.Font = font
            text.Text = sizes(i - 1)
            ' Width allows about 6 pixels per character plus one spare character; for example,
            ' "1500" gives 30 pixels.
            text.Width = (text.Text.Length + 1) * 6
            text.BackColor = Color.Black
            text.BorderStyle = BorderStyle.None
            text.ForeColor = Color.LawnGreen
            Dim pt As Point
            ' Each case puts its box beside the dimension line or caption it edits, drawn further
            ' down; the Single expressions are rounded to whole pixels by the Point constructor.
            Select Case i
                Case 1
                    ' Box 1 sits under the flight-width dimension at Width*9/16 + b, and boxes 2
                    ' and 3 sit right and left of the short gap dimensions at Width/16 + c.
                    pt = New Point(Lx + Length / 4 - 15, Ly + Width * 9 / 16 + b + 1)
                Case 2
                    pt = New Point(Lx + Length * 11 / 32 + 1, Ly + Width / 16 + c + 1)
                Case 3
                    pt = New Point(Lx + Length * 5 / 32 - 31, Ly + Width / 16 + c + 1)
                Case 4
                    ' Box 4 is left of the flight-length dimension at x = Length/8 - b, box 5 is
                    ' right of the overall-height dimension at Length + c + b, and box 6 is at the
                    ' end of the leader drawn from the step corner.
                    pt = New Point(Lx + Length / 8 - b - 20, Ly + Width * 9 / 32 - 7)
                Case 5
                    pt = New Point(Lx + Length + b + c, Ly + Width / 8 - 7)
                Case 6
                    pt = New Point(Lx + Length * 40 / 48, Ly + Width * 5 / 48 + 1)
                Case 7
                    ' Box 7 labels the top-step dimension at x = Length + c, boxes 8 and 9 follow
                    ' the "b1=" and "h1=" captions, and box 10 labels the step-height dimension at
                    ' x = Length/2 - c.
                    pt = New Point(Lx + Length + c + 1, Ly - Width / 8 + 1)
                Case 8
                    pt = New Point(Lx + Length * 11 / 16 - 32, Ly + Width * 3 / 16 - 2 * c - 18)
                Case 9
                    pt = New Point(Lx + Length * 10 / 16 - c - 32, Ly + Width * 3 / 16 - 2)
                Case 10
                    pt = New Point(Lx + Length / 2 - c - 30, Ly + Width * 11 / 32 - 7)
                Case 11
                    ' Boxes 11 to 14 label the width and height dimensions of the two detail
                    ' squares, offset by Width/16 or Width/8 so they follow the squares' size.
                    pt = New Point(Lx + Length * 18 / 32 + Width / 16 - 15, Ly + Width * 13 / 16 + Length / 16 + c + 1)
                Case 12
                    pt = New Point(Lx + Length * 19 / 32 + Width / 8 + c + 1, Ly + Width * 12 / 16 + Length / 32 - 7)
                Case 13
                    pt = New Point(Lx + Length * 28 / 32 + Width / 16 - 15, Ly + Width * 13 / 16 + Length / 16 + c + 1)
                Case 14
                    pt = New Point(Lx + Length * 29 / 32 + Width / 8 + c + 1, Ly + Width * 12 / 16 + Length / 32 - 7)
                Case 15
                    ' Boxes 15 to 17 share their y with the three white captions drawn later, so
                    ' each value appears after its caption text.
                    pt = New Point(Lx + Width * 7 / 16, Ly + Width * 26 / 32 - 2)
                Case 16
                    pt = New Point(Lx + Width * 7 / 16, Ly + Width * 29 / 32 - 2)
                Case 17
                    pt = New Point(Lx + Width * 7 / 16, Ly + Width * 32 / 32 - 2)
            End Select
            text.Location = pt
            pnlshow.Controls.Add(text)
            textCol.Add(text)
        Next
        ' Plan view: two rectangles labelled TL1 and TL2 at y 0 and Width/2, joined by the flight
        ' edges at x 5/32 and 11/32 of Length.
        g.DrawRectangle(Pens.LightBlue, Lx + Length / 8, Ly, Length / 4, Width / 16)
        g.DrawRectangle(Pens.LightBlue, Lx + Length / 8, Ly + Width / 2, Length / 4, Width / 16)
        g.DrawLine(Pens.Yellow, Lx + Length * 5 / 32, Ly + Width / 16, Lx + Length * 5 / 32, Ly + Width / 2)
        g.DrawLine(Pens.Yellow, Lx + Length * 11 / 32, Ly + Width / 16, Lx + Length * 11 / 32, Ly + Width / 2)
        ' i = 1 to 6 draws cross lines at Width*2/16 to Width*7/16, so with the edges at 1/16 and
        ' 8/16 the flight is split into 7 bands, each Width/16 tall.
        For i As Integer = 1 To 6
            g.DrawLine(Pens.Yellow, Lx + Length * 5 / 32, Ly + Width * (1 + i) / 16, Lx + Length * 11 / 32, Ly + Width * (1 + i) / 16)
        Next
        ' Each red direction line gets a single 3-by-4 pixel barb, at the lower end for the first
        ' line and at the upper end for the second.
        g.DrawLine(Pens.Red, Lx + Length * 5 / 16, Ly - Width * 2 / 16, Lx + Length * 5 / 16, Ly + Width * 3 / 16)
        g.DrawLine(Pens.Red, Lx + Length * 5 / 16, Ly + Width * 3 / 16, Lx + Length * 5 / 16 + 3, Ly + Width * 3 / 16 - 4)
        g.DrawLine(Pens.Red, Lx + Length * 3 / 16, Ly + Width * 6 / 16, Lx + Length * 3 / 16, Ly + Width * 11 / 16)
        g.DrawLine(Pens.Red, Lx + Length * 3 / 16, Ly + Width * 6 / 16, Lx + Length * 3 / 16 - 3, Ly + Width * 6 / 16 + 4)
        Dim fs As Integer
        ' Font size follows Width; for example, Width 256 gives 14, and any Width below 48 is
        ' clamped to 1 so Font gets a positive size.
        fs = Width / 16 - 2
        If fs < 1 Then fs = 1
        Dim fnt As New Font("宋体", fs)
        Dim fnt1 As New Font("宋体", fs + 1)
        Dim fnt2 As New Font("宋体", fs + 2)
        g.DrawString("TL1", fnt, Brushes.LightBlue, Lx + Length / 4 - CInt(Width / 16), Ly)
        g.DrawString("TL2", fnt, Brushes.LightBlue, Lx + Length / 4 - CInt(Width / 16), Ly + Width / 2)
        ' Section view: a closed stepped outline with steps Length/16 wide and Width/16 tall.
        Dim p1, p2, p3, p4, p5, p6, p7 As PointF
        Dim p8, p9, p10, p11, p12, p13, p14 As PointF
        Dim p15, p16, p17 As PointF
        p1 = New PointF(Lx + Length, Ly - Width / 8)
        p9 = New PointF(Lx + Length * 15 / 16, Ly - Width / 8)
        p10 = New PointF(Lx + Length * 15 / 16, Ly - Width / 16)
        p11 = New PointF(Lx + Length * 14 / 16, Ly - Width / 16)
        p12 = New PointF(Lx + Length * 14 / 16, Ly)
        p13 = New PointF(Lx + Length * 13 / 16, Ly)
        p14 = New PointF(Lx + Length * 13 / 16, Ly + Width / 16)
        p2 = New PointF(Lx + Length * 12 / 16, Ly + Width / 16)
        p3 = New PointF(Lx + Length * 12 / 16, Ly + Width * 2 / 16)
        p4 = New PointF(Lx + Length * 11 / 16, Ly + Width * 2 / 16)
        p5 = New PointF(Lx + Length * 11 / 16, Ly + Width * 3 / 16)
        p6 = New PointF(Lx + Length * 10 / 16, Ly + Width * 3 / 16)
        p7 = New PointF(Lx + Length * 10 / 16, Ly + Width * 4 / 16)
        p8 = New PointF(Lx + Length * 9 / 16, Ly + Width * 4 / 16)
        p15 = New PointF(Lx + Length * 9 / 16, Ly + Width * 5 / 16)
        p16 = New PointF(Lx + Length * 8 / 16, Ly + Width * 5 / 16)
        p17 = New PointF(Lx + Length * 8 / 16, Ly + Width * 7 / 16)
        Dim p18, p19 As PointF
        Dim p20, p21, p22 As PointF
        p18 = New PointF(Lx + Length * 9 / 16, Ly + Width * 7 / 16)
        p19 = New PointF(Lx + Length * 9 / 16, Ly + Width * 6 / 16)
        p20 = New PointF(Lx + Length * 15 / 16, Ly)
        p21 = New PointF(Lx + Length * 15 / 16, Ly + Width / 16)
        p22 = New PointF(Lx + Length, Ly + Width / 16)
        ' The ps order is the walking order, not the numeric order: p1, p9 to p14, p2 to p8, then
        ' p15 to p22. DrawPolygon joins the points in this sequence and closes p22 back to p1, so
        ' reordering them would cross the outline.
        Dim ps(21) As PointF
        ps(0) = p1
        ps(1) = p9
        ps(2) = p10
        ps(3) = p11
        ps(4) = p12
        ps(5) = p13
        ps(6) = p14
        ps(7) = p2
        ps(8) = p3
        ps(9) = p4
        ps(10) = p5
        ps(11) = p6
        ps(12) = p7
        ps(13) = p8
        ps(14) = p15
        ps(15) = p16
        ps(16) = p17
        ps(17) = p18
        ps(18) = p19
        ps(19) = p20
        ps(20) = p21
        ps(21) = p22
        g.DrawPolygon(Pens.Yellow, ps)
        ' Short white leaders tie the TL1 and TL2 tags to the section outline.
        g.DrawLine(Pens.White, Lx + Length * 9 / 16 + 5, Ly + Width * 6 / 16 + 2, Lx + Length * 17 / 32, Ly + Width * 6 / 16)
        g.DrawLine(Pens.White, Lx + Length * 15 / 16 + 8, Ly + Width / 16 + 5, Lx + Length * 31 / 32, Ly - Width / 32)
        g.DrawString("TL1", fnt, Brushes.LightBlue, Lx + Length * 9 / 16 + 5, Ly + Width * 6 / 16 + 2)
        g.DrawString("TL2", fnt, Brushes.LightBlue, Lx + Length * 15 / 16 + 8, Ly + Width / 16 + 5)
        ' The two detail squares each have side Length/16 + Width/8, and the thick green bars
        ' below them span the same width.
        g.DrawRectangle(Pens.LightBlue, Lx + Length * 17 / 32, Ly + Width * 11 / 16, Length / 16 + Width / 8, Length / 16 + Width / 8)
        g.DrawRectangle(Pens.LightBlue, Lx + Length * 27 / 32, Ly + Width * 11 / 16, Length / 16 + Width / 8, Length / 16 + Width / 8)
        Dim ppp1 As New Pen(Color.LawnGreen, 5)
        g.DrawLine(ppp1, Lx + Length * 17 / 32, Ly + Width * 17 / 16, Lx + Length * 19 / 32 + Width / 8, Ly + Width * 17 / 16)
        g.DrawLine(ppp1, Lx + Length * 27 / 32, Ly + Width * 17 / 16, Lx + Length * 29 / 32 + Width / 8, Ly + Width * 17 / 16)
        ' The pen, fnt1 and fnt2 are disposed once their last use is past; fnt stays alive until
        ' the h1/b1 captions because the later labels still use it.
        ppp1.Dispose()
        ' The square's centre x is Length*17/32 + (Length/16 + Width/8)/2 = Length*9/16 +
        ' Width/16; subtracting fs*3/2 roughly centres the three-character tag under it.
        g.DrawString("TL1", fnt, Brushes.LightBlue, Lx + Length * 9 / 16 + Width / 16 - fs * 3 / 2, Ly + Width * 17 / 16 + 2)
        g.DrawString("TL2", fnt, Brushes.LightBlue, Lx + Length * 14 / 16 + Width / 16 - fs * 3 / 2, Ly + Width * 17 / 16 + 2)
        g.DrawString("单跑直行楼梯(无墙)", fnt2, Brushes.White, Lx, Ly - Width * 3 / 16)
        g.DrawString("梯段阶数n1=", fnt1, Brushes.White, Lx, Ly + Width * 26 / 32)
        g.DrawString("楼梯栏杆高度:", fnt1, Brushes.White, Lx, Ly + Width * 29 / 32)
        g.DrawString("扶手距边:", fnt1, Brushes.White, Lx, Ly + Width * 32 / 32)
        fnt1.Dispose()
        fnt2.Dispose()
        ' Dimension pattern: a line set b outside the edge, plus a 2c tick centred on each end;
        ' this one measures the flight from Width/16 to Width/2.
        g.DrawLine(Pens.White, Lx + Length / 8 - b, Ly + Width / 16, Lx + Length / 8 - b, Ly + Width / 2)
        g.DrawLine(Pens.White, Lx + Length / 8 - b + c, Ly + Width / 16, Lx + Length / 8 - b - c, Ly + Width / 16)
        g.DrawLine(Pens.White, Lx + Length / 8 - b + c, Ly + Width / 2, Lx + Length / 8 - b - c, Ly + Width / 2)
        ' These are the horizontal gaps from the rectangle edges (x 1/8 and 3/8) to the flight
        ' edges (x 5/32 and 11/32), drawn at height c with a single end tick each.
        g.DrawLine(Pens.White, Lx + Length / 8, Ly + Width / 16 + c, Lx + Length * 5 / 32, Ly + Width / 16 + c)
        g.DrawLine(Pens.White, Lx + Length / 8, Ly + Width / 16, Lx + Length / 8, Ly + Width / 16 + 2 * c)
        g.DrawLine(Pens.White, Lx + Length * 3 / 8, Ly + Width / 16 + c, Lx + Length * 11 / 32, Ly + Width / 16 + c)
        g.DrawLine(Pens.White, Lx + Length * 3 / 8, Ly + Width / 16, Lx + Length * 3 / 8, Ly + Width / 16 + 2 * c)
        ' Flight-width dimension from x 5/32 to 11/32, placed b below the lower rectangle.
        g.DrawLine(Pens.White, Lx + Length * 5 / 32, Ly + Width * 9 / 16 + b, Lx + Length * 11 / 32, Ly + Width * 9 / 16 + b)
        g.DrawLine(Pens.White, Lx + Length * 5 / 32, Ly + Width * 9 / 16 + b - c, Lx + Length * 5 / 32, Ly + Width * 9 / 16 + b + c)
        g.DrawLine(Pens.White, Lx + Length * 11 / 32, Ly + Width * 9 / 16 + b - c, Lx + Length * 11 / 32, Ly + Width * 9 / 16 + b + c)
        ' Step-height dimension of Width/16, from 5/16 to 6/16, set c left of x = Length/2.
        g.DrawLine(Pens.White, Lx + Length * 8 / 16 - c, Ly + Width * 5 / 16, Lx + Length * 8 / 16 - c, Ly + Width * 6 / 16)
        g.DrawLine(Pens.White, Lx + Length * 8 / 16, Ly + Width * 5 / 16, Lx + Length * 8 / 16 - 2 * c, Ly + Width * 5 / 16)
        g.DrawLine(Pens.White, Lx + Length * 8 / 16, Ly + Width * 6 / 16, Lx + Length * 8 / 16 - 2 * c, Ly + Width * 6 / 16)
        ' On the right side, the inner dimension measures the top step (-Width/8 to -Width/16),
        ' and the outer one, set b further out, spans from -Width/8 down to Width*6/16.
        g.DrawLine(Pens.White, Lx + Length + c, Ly - Width / 8, Lx + Length + c, Ly - Width / 16)
        g.DrawLine(Pens.White, Lx + Length, Ly - Width / 8, Lx + Length + 2 * c, Ly - Width / 8)
        g.DrawLine(Pens.White, Lx + Length, Ly - Width / 16, Lx + Length + 2 * c, Ly - Width / 16)
        g.DrawLine(Pens.White, Lx + Length + c + b, Ly - Width / 8, Lx + Length + c + b, Ly + Width * 6 / 16)
        g.DrawLine(Pens.White, Lx + Length + b, Ly + Width * 6 / 16, Lx + Length + 2 * c + b, Ly + Width * 6 / 16)
        g.DrawLine(Pens.White, Lx + Length + b, Ly - Width / 8, Lx + Length + 2 * c + b, Ly - Width / 8)
        ' The run dimension from 9/16 to 15/16 covers 6 steps of Length/16; its text starts 3*fs
        ' left of the midpoint at 3/4 of Length.
        g.DrawLine(Pens.White, Lx + Length * 9 / 16, Ly + Width * 7 / 16 + b, Lx + Length * 15 / 16, Ly + Width * 7 / 16 + b)
        g.DrawLine(Pens.White, Lx + Length * 9 / 16, Ly + Width * 7 / 16 + b - c, Lx + Length * 9 / 16, Ly + Width * 7 / 16 + b + c)
        g.DrawLine(Pens.White, Lx + Length * 15 / 16, Ly + Width * 7 / 16 + b - c, Lx + Length * 15 / 16, Ly + Width * 7 / 16 + b + c)
        g.DrawString("(n1-1)*b1", fnt, Brushes.Red, Lx + Length * 3 / 4 - 3 * fs, Ly + Width * 7 / 16 + b - fs - 3)
        ' h1 and b1 mark one riser and one tread of the stepped outline at x 10/16 and 11/16 of
        ' Length.
        g.DrawLine(Pens.White, Lx + Length * 10 / 16 - c, Ly + Width * 3 / 16, Lx + Length * 10 / 16 - c, Ly + Width * 4 / 16)
        g.DrawLine(Pens.White, Lx + Length * 10 / 16, Ly + Width * 3 / 16, Lx + Length * 10 / 16 - 2 * c, Ly + Width * 3 / 16)
        g.DrawLine(Pens.White, Lx + Length * 10 / 16, Ly + Width * 3 / 16 - c, Lx + Length * 11 / 16, Ly + Width * 3 / 16 - c)
        g.DrawLine(Pens.White, Lx + Length * 10 / 16, Ly + Width * 3 / 16, Lx + Length * 10 / 16, Ly + Width * 3 / 16 - 2 * c)
        g.DrawString("h1=", fnt, Brushes.White, Lx + Length * 10 / 16 - c - 32 - 3 * fs, Ly + Width * 3 / 16)
        g.DrawString("b1=", fnt, Brushes.White, Lx + Length * 11 / 16 - 32 - 3 * fs, Ly + Width * 3 / 16 - 2 * c - 16)
        fnt.Dispose()
        ' The leader runs from the p14 corner to where box 6 sits, with a short crossing stroke.
        g.DrawLine(Pens.White, Lx + Length * 13 / 16, Ly + Width / 16, Lx + Length * 40 / 48, Ly + Width * 5 / 48)
        g.DrawLine(Pens.White, Lx + Length * 40 / 48, Ly + Width * 4 / 96, Lx + Length * 38 / 48, Ly + Width * 8 / 96)
        ' Each detail square gets a width dimension below it (at Length/16 + c under Width*13/16)
        ' and a height dimension c to its right, drawn with the same tick pattern.
        g.DrawLine(Pens.White, Lx + Length * 17 / 32, Ly + Width * 13 / 16 + Length / 16 + c, Lx + Length * 19 / 32 + Width / 8, Ly + Width * 13 / 16 + Length / 16 + c)
        g.DrawLine(Pens.White, Lx + Length * 17 / 32, Ly + Width * 13 / 16 + Length / 16, Lx + Length * 17 / 32, Ly + Width * 13 / 16 + Length / 16 + 2 * c)
        g.DrawLine(Pens.White, Lx + Length * 19 / 32 + Width / 8, Ly + Width * 13 / 16 + Length / 16, Lx + Length * 19 / 32 + Width / 8, Ly + Width * 13 / 16 + Length / 16 + 2 * c)
        g.DrawLine(Pens.White, Lx + Length * 27 / 32, Ly + Width * 13 / 16 + Length / 16 + c, Lx + Length * 29 / 32 + Width / 8, Ly + Width * 13 / 16 + Length / 16 + c)
        g.DrawLine(Pens.White, Lx + Length * 27 / 32, Ly + Width * 13 / 16 + Length / 16, Lx + Length * 27 / 32, Ly + Width * 13 / 16 + Length / 16 + 2 * c)
        g.DrawLine(Pens.White, Lx + Length * 29 / 32 + Width / 8, Ly + Width * 13 / 16 + Length / 16, Lx + Length * 29 / 32 + Width / 8, Ly + Width * 13 / 16 + Length / 16 + 2 * c)
        g.DrawLine(Pens.White, Lx + Length * 19 / 32 + Width / 8 + c, Ly + Width * 11 / 16, Lx + Length * 19 / 32 + Width / 8 + c, Ly + Width * 13 / 16 + Length / 16)
        g.DrawLine(Pens.White, Lx + Length * 19 / 32 + Width / 8, Ly + Width * 11 / 16, Lx + Length * 19 / 32 + Width / 8 + 2 * c, Ly + Width * 11 / 16)
        g.DrawLine(Pens.White, Lx + Length * 19 / 32 + Width / 8, Ly + Width * 13 / 16 + Length / 16, Lx + Length * 19 / 32 + Width / 8 + 2 * c, Ly + Width * 13 / 16 + Length / 16)
        g.DrawLine(Pens.White, Lx + Length * 29 / 32 + Width / 8 + c, Ly + Width * 11 / 16, Lx + Length * 29 / 32 + Width / 8 + c, Ly + Width * 13 / 16 + Length / 16)
        g.DrawLine(Pens.White, Lx + Length * 29 / 32 + Width / 8, Ly + Width * 11 / 16, Lx + Length * 29 / 32 + Width / 8 + 2 * c, Ly + Width * 11 / 16)
        g.DrawLine(Pens.White, Lx + Length * 29 / 32 + Width / 8, Ly + Width * 13 / 16 + Length / 16, Lx + Length * 29 / 32 + Width / 8 + 2 * c, Ly + Width * 13 / 16 + Length / 16)
    End Sub
    ''' <summary>
    ''' Draws a centred tick of length Len through pt, horizontal when issp is True; for example, pt
    ''' (100,50) with Len 20 gives (90,50) to (110,50).
    ''' </summary>
    Private Sub DrawBZLine(ByVal pt As PointF, ByVal Len As Single, ByVal issp As Boolean)
        If issp Then
            g.DrawLine(Pens.White, pt.X - Len / 2, pt.Y, pt.X + Len / 2, pt.Y)
        Else
            g.DrawLine(Pens.White, pt.X, pt.Y - Len / 2, pt.X, pt.Y + Len / 2)
        End If
    End Sub
    ''' <summary>
    ''' This is the same as the overload above, with a fixed length of 20 pixels (vertical unless vercal).
    ''' </summary>
    Private Sub DrawBZLine(ByVal pt As PointF, Optional ByVal vercal As Boolean = False)
        ' The branches match the overload above, so vercal = True gives a horizontal span of pt.X
        ' ± 10.
        Dim Len As Single = 20
        If vercal Then
            g.DrawLine(Pens.White, pt.X - Len / 2, pt.Y, pt.X + Len / 2, pt.Y)
        Else
            g.DrawLine(Pens.White, pt.X, pt.Y - Len / 2, pt.X, pt.Y + Len / 2)
        End If
    End Sub
    ''' <summary>
    ''' Returns the midpoint of pt1 and pt2, nudged for a label: 5 right when the points coincide, 1
    ''' right and 5 up for a vertical segment (|dx| &lt; 0.1), and otherwise 5 left and 1 down; for
    ''' example, (0,0)-(100,0) gives (45,1).
    ''' </summary>
    Private Function GetTextPt(ByVal pt1 As PointF, ByVal pt2 As PointF) As PointF
        Dim f As PointF
        f = New PointF((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
        If ComponentMath.IsSamePoint(pt1, pt2) Then
            f.X = f.X + 5
            Return f
        End If
        If Math.Abs(pt1.X - pt2.X) < 0.1 Then
            f.X = f.X + 1
            f.Y = f.Y - 5
        Else
            f.X = f.X - 5
            f.Y = f.Y + 1
        End If
        Return f
    End Function
    ''' <summary>
    ''' Same midpoint idea, with the side chosen by IsLeftUp; for example, a vertical segment
    ''' (50,0)-(50,100) gives (40,50) when IsLeftUp is set and (55,50) when it is not, while
    ''' (0,0)-(100,0) gives (45,-15) or (45,1).
    ''' </summary>
    Private Function GetTextPt1(ByVal pt1 As PointF, ByVal pt2 As PointF, ByVal IsLeftUp As Boolean) As PointF
        Dim f As PointF
        f = New PointF((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
        If ComponentMath.IsSamePoint(pt1, pt2) Then
            If IsLeftUp Then
                f.X = f.X - 10
                Return f
            Else
                f.X = f.X + 10
                Return f
            End If

        End If
        ' The vertical case without IsLeftUp does not return early; it falls through to the final
        ' Return with only X shifted.
        If Math.Abs(pt1.X - pt2.X) < 0.1 Then
            If IsLeftUp Then
                f.X = f.X - 10
                Return f
            Else
                f.X = f.X + 5
            End If

        Else
            If IsLeftUp Then
                f.X = f.X - 5
                f.Y = f.Y - 15
                Return f
            Else
                f.X = f.X - 5
                f.Y = f.Y + 1

            End If
        End If
        Return f
    End Function
    ''' <summary>
    ''' Replaces Ps with count + 1 points that step left and down: odd indexes move left by
    ''' LengthPart and even ones move down by widthPart. For example, pt (100,0), LengthPart 10 and
    ''' widthPart 5 give (100,0),(90,0),(90,5),(80,5),(80,10),(70,10),(70,15); count 0 yields only
    ''' pt.
    ''' </summary>
    Private Sub GetStep(ByVal pt As PointF, ByVal LengthPart As Single, ByVal widthPart As Single, ByRef Ps() As PointF, Optional ByVal count As Integer = 6)
        ReDim Ps(count)
        For i As Integer = 0 To count
            If i = 0 Then
                Ps(0) = pt
            ElseIf i Mod 2 = 0 Then
                Ps(i).X = Ps(i - 1).X
                Ps(i).Y = Ps(i - 1).Y + widthPart
            Else
                Ps(i).X = Ps(i - 1).X - LengthPart
                Ps(i).Y = Ps(i - 1).Y

            End If
        Next
    End Sub
    ''' <summary>
    ''' Same stepping as GetStep, but each odd index moves right by LengthPart, so the same input
    ''' gives (100,0),(110,0),(110,5),(120,5) and so on.
    ''' </summary>
    Private Sub GetSteptype2(ByVal pt As PointF, ByVal LengthPart As Single, ByVal widthPart As Single, ByRef Ps() As PointF, Optional ByVal count As Integer = 6)
        ReDim Ps(count)
        For i As Integer = 0 To count
            If i = 0 Then
                Ps(0) = pt
            ElseIf i Mod 2 = 0 Then
                Ps(i).X = Ps(i - 1).X
                Ps(i).Y = Ps(i - 1).Y + widthPart
            Else
                Ps(i).X = Ps(i - 1).X + LengthPart
                Ps(i).Y = Ps(i - 1).Y

            End If
        Next
    End Sub
    ''' <summary>
    ''' Three points: from pt, left by 2*LengthPart, then down by widthPart; for example, (100,0)
    ''' with 10 and 5 gives (100,0),(80,0),(80,5).
    ''' </summary>
    Private Sub GetStep1(ByVal pt As PointF, ByVal LengthPart As Single, ByVal widthPart As Single, ByRef Ps() As PointF)
        ReDim Ps(2)
        Ps(0) = pt
        Ps(1).X = Ps(0).X - LengthPart * 2
        Ps(1).Y = Ps(0).Y
        Ps(2).X = Ps(1).X
        Ps(2).Y = Ps(1).Y + widthPart
    End Sub
    ''' <summary>
    ''' Nine fixed moves from pt; with pt (0,0), LengthPart 10 and widthPart 5 they trace
    ''' (0,0),(30,0),(30,10),(20,10),(20,5),(15,5),(15,10),(5,10),(5,5).
    ''' </summary>
    Private Sub GetStep2(ByVal pt As PointF, ByVal LengthPart As Single, ByVal widthPart As Single, ByRef Ps() As PointF)
        ReDim Ps(8)
        Ps(0) = pt
        Ps(1).X = Ps(0).X + LengthPart * 3
        Ps(1).Y = Ps(0).Y
        Ps(2).X = Ps(1).X
        Ps(2).Y = Ps(1).Y + widthPart * 2
        Ps(3).X = Ps(2).X - LengthPart
        Ps(3).Y = Ps(2).Y
        Ps(4).X = Ps(3).X
        Ps(4).Y = Ps(3).Y - widthPart
        Ps(5).X = Ps(4).X - widthPart
        Ps(5).Y = Ps(4).Y
        Ps(6).X = Ps(5).X
        Ps(6).Y = Ps(5).Y + widthPart
        Ps(7).X = Ps(6).X - LengthPart
        Ps(7).Y = Ps(6).Y
        Ps(8).X = Ps(7).X
        Ps(8).Y = Ps(7).Y - widthPart
    End Sub
    ''' <summary>
    ''' Builds a box styled like those in louti103, using the same width rule, but leaves Location
    ''' unset and does not add it to any panel; the caller does both.
    ''' </summary>
    Private Function GetTextBox(ByVal name As String, ByVal text As String) As TextBox
        Dim textb As New TextBox
        textb.Name = name
        textb.Font = font
        textb.Text = text
        textb.Width = (textb.Text.Length + 1) * 6
        textb.BackColor = Color.Black
        textb.BorderStyle = BorderStyle.None
        textb.ForeColor = Color.LawnGreen
        Return textb
    End Function

End Class
