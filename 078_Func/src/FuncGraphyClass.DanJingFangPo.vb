' Draws a dimensioned outline of two matching profiles and a side view onto the shared Graphics g,
' and overlays twelve editable size values on a panel. DanJingFangPo first builds twelve TextBoxes
' from sizes, adding each to both pnlshow and textCol. It then draws, in order, the side view with
' its tooth and groove marks, the two profiles, the captions, the dimension lines with their
' ticks, and the angle arcs. Every coordinate is a fixed fraction of Length or Width measured from
' startx and starty, so the whole drawing scales with those two values. The class fields g, font,
' CenterPt and a are read but never set here.
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class FuncGraphyClass
    '单晶法兰盘外形轮廓图
    ''' <summary>
    ''' Draws the flange outline centred on CenterPt and adds twelve size labels to pnlshow. sizes
    ''' must hold at least twelve entries, since sizes(0) to sizes(11) are read. The outline reaches
    ''' past the Length box on both sides, from startx - Length / 5 to startx + 7/6 Length.
    ''' </summary>
    Private Sub DanJingFangPo(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, _
                           ByVal sizes() As Integer, ByRef textCol As Collection)
        ' c is recomputed on every call as a tenth of a. From here on it sets the gap between each
        ' dimension line and the edge it measures, the length of the end ticks and the offsets of
        ' the size boxes.
        c = a / 10.0F
        Dim startx As Single, starty As Single
        ' startx and starty are the top-left of a Length by Width box centred on CenterPt; for
        ' example, CenterPt (300, 200), Length 360 and Width 240 give (120, 80).
        startx = CenterPt.X - Length / 2.0F
        starty = CenterPt.Y - Width / 2.0F
        ClearPanelBoxes(pnlshow)
        ' Removing the panel's controls keeps boxes from an earlier call from staying on screen
        ' under the new ones.
        pnlshow.Controls.Clear()

        Dim fontsize As Integer
        ' Caption size scales with Length, so 360 gives 12. CInt rounds halves to even, so any
        ' Length up to 15 gives 0, and the clamp lifts that to 1 because a Font of size 0 cannot
        ' be built.
        fontsize = CInt(Length / 30.0F)
        If fontsize < 1 Then
            fontsize = 1
        End If
        Dim p1, p2, p3, p4, p, p5, p6, p7, p8, p9, p10, p11 As System.Drawing.PointF
        Dim pt1, pt2 As CadLib.PointDouble, angle As Double
        Dim Middle As New System.Drawing.Point

        For i As Integer = 1 To 12
            Dim txt As New System.Windows.Forms.TextBox
            ' The Name is the digit string of i, "1" to "12", matching the slot that the Select
            ' Case below gives the box.
            txt.Name = i
            txt.Font = Me.font
            txt.Text = sizes(i - 1)
            ' The width allows six pixels per character plus one spare; a value of 150 gives (3 +
            ' 1) * 6 = 24 pixels.
            txt.Width = (txt.Text.Length + 1) * 6
            txt.BackColor = Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = Color.LawnGreen
            ' Each box sits beside the dimension line its value belongs to. Box 1 is under the
            ' inner rectangle's width line and box 2 right of its height line. Boxes 3 and 4 are
            ' at W*11/24 and W*5/6, the midpoints of the two chained vertical spans. Boxes 5 to 8
            ' are under the four bottom spans, whose midpoints are 7/16, 9/16, 15/16 and 17/16 of
            ' Length, shifted 10 pixels left. Boxes 9 to 12 are 25 pixels above the bottom edge,
            ' next to the angle arcs.
            Select Case i
                Case 1
                    ' Point holds Integer coordinates, so each Single sum is rounded to a whole
                    ' pixel when it is converted.
                    Middle = New System.Drawing.Point(startx - 13, starty + Width * 2.0F / 3.0F + c + 2)
                Case 2
                    Middle = New System.Drawing.Point(startx + Length / 18.0F + c + 2, starty + Width / 2.0F - 5)
                Case 3
                    Middle = New System.Drawing.Point(startx + Length * 11.0F / 24.0F + c + 2, starty + Width * 11.0F / 24.0F - 5)
                Case 4
                    Middle = New System.Drawing.Point(startx + Length * 11.0F / 24.0F + c + 2, starty + Width * 5.0F / 6.0F - 5)
                Case 5
                    Middle = New System.Drawing.Point(startx + Length * 7.0F / 16.0F - 10, starty + Width + c + 2)
                Case 6
                    Middle = New System.Drawing.Point(startx + Length * 9.0F / 16.0F - 10, starty + Width + c + 2)
                Case 7
                    Middle = New System.Drawing.Point(startx + Length * 15.0F / 16.0F - 10, starty + Width + c + 2)
                Case 8
                    Middle = New System.Drawing.Point(startx + Length * 17.0F / 16.0F - 10, starty + Width + c + 2)
                Case 9
                    Middle = New System.Drawing.Point(startx + Length / 3.0F, starty + Width - 25)
                Case 10
                    Middle = New System.Drawing.Point(startx + Length * 5.0F / 8.0F, starty + Width - 25)
                Case 11
                    Middle = New System.Drawing.Point(startx + Length * 5.0F / 6.0F, starty + Width - 25)
                Case 12
                    Middle = New System.Drawing.Point(startx + Length * 9.0F / 8.0F, starty + Width - 25)
            End Select
            txt.Location = Middle '添加文字基准点
            pnlshow.Controls.Add(txt)
            ' textCol receives the same box objects placed on the panel. The call only appends, so
            ' entries from earlier calls remain unless the caller empties the collection.
            textCol.Add(txt)
        Next

        '画内视图
        g.DrawRectangle(Pens.Yellow, startx - Length / 6.0F, starty, Length / 3.0F, Width)
        ' Both rectangles are centred horizontally on startx. The outer one runs from startx - L/6
        ' to startx + L/6 at full Width; the inner one is L/9 wide and covers the middle third of
        ' Width.
        g.DrawRectangle(Pens.Yellow, startx - Length / 18.0F, starty + Width / 3.0F, Length / 9.0F, Width / 3.0F)

        '画齿
        Dim pn1, pn2, pn3, pn4 As System.Drawing.PointF
        ' The mark is an open polyline crossing the outer rectangle's top edge at startx: from pn1
        ' on the edge up to pn2, W/15 above, straight down to pn3, W/15 below, then back to pn4 on
        ' the edge, making a Z shape.
        pn1 = New System.Drawing.PointF(startx - CSng(Length / 60.0F), starty)
        pn2 = New System.Drawing.PointF(startx, starty - CSng(Width / 15.0F))
        pn3 = New System.Drawing.PointF(startx, starty + CSng(Width / 15.0F))
        pn4 = New System.Drawing.PointF(startx + CSng(Length / 60.0F), starty)
        ' New PointF(3) creates a four-element array, and DrawLines does not join the last point
        ' back to the first.
        Dim pnts As System.Drawing.PointF() = New System.Drawing.PointF(3) {pn1, pn2, pn3, pn4}
        g.DrawLines(Pens.White, pnts)

        ' The same Z mark is placed on the bottom edge, spanning W*14/15 to W*16/15.
        pn1 = New System.Drawing.PointF(startx - CSng(Length / 60.0F), starty + CSng(Width))
        pn2 = New System.Drawing.PointF(startx, starty + CSng(Width * 14.0F / 15.0F))
        pn3 = New System.Drawing.PointF(startx, starty + CSng(Width * 16.0F / 15.0F))
        pn4 = New System.Drawing.PointF(startx + CSng(Length / 60.0F), starty + CSng(Width))
        pnts = New System.Drawing.PointF(3) {pn1, pn2, pn3, pn4}
        g.DrawLines(Pens.White, pnts)

        '画槽
        pn1 = New System.Drawing.PointF(startx - CSng(Length / 6.0F), starty + CSng(Width * 9.0F / 20.0F))
        ' Both ends of the groove mark lie on the outer rectangle's left edge, at W*9/20 and
        ' W*11/20. pn2 sits inside the edge at 2/15 of Length from startx and pn3 outside it at
        ' 1/5, so the zigzag crosses the edge at mid height.
        pn2 = New System.Drawing.PointF(startx - CSng(Length * 2.0F / 15.0F), starty + CSng(Width / 2.0F))
        pn3 = New System.Drawing.PointF(startx - CSng(Length / 5.0F), starty + CSng(Width / 2.0F))
        pn4 = New System.Drawing.PointF(startx - CSng(Length / 6.0F), starty + CSng(Width * 11.0F / 20.0F))
        pnts = New System.Drawing.PointF(3) {pn1, pn2, pn3, pn4}
        g.DrawLines(Pens.White, pnts)

        ' The right-hand groove mark is the left one mirrored about startx.
        pn1 = New System.Drawing.PointF(startx + CSng(Length / 6.0F), starty + CSng(Width * 9.0F / 20.0F))
        pn2 = New System.Drawing.PointF(startx + CSng(Length / 5.0F), starty + CSng(Width / 2.0F))
        pn3 = New System.Drawing.PointF(startx + CSng(Length * 2.0F / 15.0F), starty + CSng(Width / 2.0F))
        pn4 = New System.Drawing.PointF(startx + CSng(Length / 6.0F), starty + CSng(Width * 11.0F / 20.0F))
        pnts = New System.Drawing.PointF(3) {pn1, pn2, pn3, pn4}
        g.DrawLines(Pens.White, pnts)

        '画螺栓孔
        p1 = New System.Drawing.PointF(startx + CSng(Length / 3.0F), starty + CSng(Width / 4.0F))
        ' The outline follows the array order below, not the variable names. It runs from p1 at
        ' (L/3, W/4) down to mid height, along the sloped side p6 to p7 on the bottom edge, across
        ' to p8 and up the mirrored side to p11. It then returns along W/4 through a slot from
        ' 11/24 to 13/24 of Length that drops to W*2/3, giving a shape symmetric about L/2.
        p5 = New System.Drawing.PointF(startx + CSng(Length / 3.0F), starty + CSng(Width / 2.0F))
        p6 = New System.Drawing.PointF(startx + CSng(Length * 3.0F / 8.0F), starty + CSng(Width / 2.0F))
        p7 = New System.Drawing.PointF(startx + CSng(Length * 5.0F / 12.0F), starty + CSng(Width))
        p8 = New System.Drawing.PointF(startx + CSng(Length * 7.0F / 12.0F), starty + CSng(Width))
        p9 = New System.Drawing.PointF(startx + CSng(Length * 5.0F / 8.0F), starty + CSng(Width / 2.0F))
        p10 = New System.Drawing.PointF(startx + CSng(Length * 2.0F / 3.0F), starty + CSng(Width / 2.0F))
        p11 = New System.Drawing.PointF(startx + CSng(Length * 2.0F / 3.0F), starty + CSng(Width / 4.0F))
        p2 = New System.Drawing.PointF(startx + CSng(Length * 13.0F / 24.0F), starty + CSng(Width / 4.0F))
        p4 = New System.Drawing.PointF(startx + CSng(Length * 13.0F / 24.0F), starty + CSng(Width * 2.0F / 3.0F))
        p3 = New System.Drawing.PointF(startx + CSng(Length * 11.0F / 24.0F), starty + CSng(Width * 2.0F / 3.0F))
        p = New System.Drawing.PointF(startx + CSng(Length * 11.0F / 24.0F), starty + CSng(Width / 4.0F))
        pnts = New System.Drawing.PointF(11) {p1, p5, p6, p7, p8, p9, p10, p11, p2, p4, p3, p}
        ' DrawPolygon closes the path from p back to p1, which draws the top edge between L/3 and
        ' 11/24 of Length.
        g.DrawPolygon(Pens.Yellow, pnts)

        ' The second profile is the first shifted right by Length/2, with the same point order:
        ' 1/3 + 1/2 = 5/6, 13/24 + 12/24 = 25/24, and so on.
        p1 = New System.Drawing.PointF(startx + CSng(Length * 5.0F / 6.0F), starty + CSng(Width / 4.0F))
        p5 = New System.Drawing.PointF(startx + CSng(Length * 5.0F / 6.0F), starty + CSng(Width / 2.0F))
        p6 = New System.Drawing.PointF(startx + CSng(Length * 7.0F / 8.0F), starty + CSng(Width / 2.0F))
        p7 = New System.Drawing.PointF(startx + CSng(Length * 11.0F / 12.0F), starty + CSng(Width))
        p8 = New System.Drawing.PointF(startx + CSng(Length * 13.0F / 12.0F), starty + CSng(Width))
        p9 = New System.Drawing.PointF(startx + CSng(Length * 9.0F / 8.0F), starty + CSng(Width / 2.0F))
        p10 = New System.Drawing.PointF(startx + CSng(Length * 7.0F / 6.0F), starty + CSng(Width / 2.0F))
        p11 = New System.Drawing.PointF(startx + CSng(Length * 7.0F / 6.0F), starty + CSng(Width / 4.0F))
        p2 = New System.Drawing.PointF(startx + CSng(Length * 25.0F / 24.0F), starty + CSng(Width / 4.0F))
        p4 = New System.Drawing.PointF(startx + CSng(Length * 25.0F / 24.0F), starty + CSng(Width * 2.0F / 3.0F))
        p3 = New System.Drawing.PointF(startx + CSng(Length * 23.0F / 24.0F), starty + CSng(Width * 2.0F / 3.0F))
        p = New System.Drawing.PointF(startx + CSng(Length * 23.0F / 24.0F), starty + CSng(Width / 4.0F))
        pnts = New System.Drawing.PointF(11) {p1, p5, p6, p7, p8, p9, p10, p11, p2, p4, p3, p}
        g.DrawPolygon(Pens.Yellow, pnts)
        ' One Font at fontsize is built for these strings, rather than the shared font used by the
        ' labels.
        Using labelFont As New Font("宋体", fontsize)
            ' The "1" marks stand outside the groove marks and the "2|" marks above and below the
            ' tooth marks, while "1-1" and "2-2" sit under the two profiles. Each "-" or "---" is
            ' one fontsize lower; with fontsize 12, the left "1" starts at startx - L/5 - 12 and
            ' its "-" is 12 pixels below it.
            g.DrawString("1", labelFont, System.Drawing.Brushes.GreenYellow, startx - Length / 5.0F - fontsize, starty + Width / 2.0F - fontsize / 2)
            g.DrawString("1", labelFont, System.Drawing.Brushes.GreenYellow, startx + Length / 5.0F, starty + Width / 2.0F - fontsize / 2)
            g.DrawString("2|", labelFont, System.Drawing.Brushes.GreenYellow, startx - fontsize / 2, starty - fontsize * 2)
            g.DrawString("2|", labelFont, System.Drawing.Brushes.GreenYellow, startx - fontsize / 2, starty + Width + 5)
            g.DrawString("-", labelFont, System.Drawing.Brushes.GreenYellow, startx - Length / 5.0F - fontsize, starty + Width / 2.0F + fontsize / 2)
            g.DrawString("-", labelFont, System.Drawing.Brushes.GreenYellow, startx + Length / 5.0F, starty + Width / 2.0F + fontsize / 2)
            g.DrawString("1-1", labelFont, System.Drawing.Brushes.GreenYellow, startx + Length / 2.0F - fontsize, starty + Width + 5)
            g.DrawString("---", labelFont, System.Drawing.Brushes.GreenYellow, startx + Length / 2.0F - fontsize, starty + Width + fontsize + 5)
            g.DrawString("2-2", labelFont, System.Drawing.Brushes.GreenYellow, startx + Length - fontsize, starty + Width + 5)
            g.DrawString("---", labelFont, System.Drawing.Brushes.GreenYellow, startx + Length - fontsize, starty + Width + fontsize + 5)
        End Using
        '画标注线和文字
        g.DrawLine(Pens.White, startx - Length / 18.0F, starty + Width * 2.0F / 3.0F + c, startx + Length / 18.0F, starty + Width * 2.0F / 3.0F + c)
        g.DrawLine(Pens.White, startx - Length / 18.0F, starty + Width * 2.0F / 3.0F + c / 2.0F, startx - Length / 18.0F, starty + Width * 2.0F / 3.0F + c * 3.0F / 2.0F)
        g.DrawLine(Pens.White, startx + Length / 18.0F, starty + Width * 2.0F / 3.0F + c / 2.0F, startx + Length / 18.0F, starty + Width * 2.0F / 3.0F + c * 3.0F / 2.0F)
        ' The inner rectangle's height, W/3 to 2W/3, is drawn c to the right of its right edge,
        ' with horizontal ticks at both ends.
        g.DrawLine(Pens.White, startx + Length / 18.0F + c, starty + Width / 3.0F, startx + Length / 18.0F + c, starty + Width * 2.0F / 3.0F)
        g.DrawLine(Pens.White, startx + Length / 18.0F + c / 2.0F, starty + Width / 3.0F, startx + Length / 18.0F + c * 3.0F / 2.0F, starty + Width / 3.0F)
        g.DrawLine(Pens.White, startx + Length / 18.0F + c / 2.0F, starty + Width * 2.0F / 3.0F, startx + Length / 18.0F + c * 3.0F / 2.0F, starty + Width * 2.0F / 3.0F)

        ' One line carries two chained sizes, W/4 to 2W/3 and 2W/3 to W. The three ticks that
        ' follow are slashes, each rising c across a width of c.
        g.DrawLine(Pens.White, startx + Length * 11.0F / 24.0F + c, starty + CSng(Width / 4.0F), startx + Length * 11.0F / 24.0F + c, starty + Width) '宽度尺寸
        g.DrawLine(Pens.White, startx + Length * 11.0F / 24.0F + c / 2.0F, starty + CSng(Width / 4.0F), startx + Length * 11.0F / 24.0F + c * 3.0F / 2.0F, starty + CSng(Width / 4.0F))
        g.DrawLine(Pens.White, startx + Length * 11.0F / 24.0F + c / 2.0F, starty + CSng(Width / 4.0F) + c / 2.0F, startx + Length * 11.0F / 24.0F + c * 3.0F / 2.0F, starty + CSng(Width / 4.0F) - c / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 11.0F / 24.0F + c / 2.0F, starty + Width * 2.0F / 3.0F + c / 2.0F, startx + Length * 11.0F / 24.0F + c * 3.0F / 2.0F, starty + Width * 2.0F / 3.0F - c / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 11.0F / 24.0F + c / 2.0F, starty + Width + c / 2.0F, startx + Length * 11.0F / 24.0F + c * 3.0F / 2.0F, starty + Width - c / 2.0F)

        ' Four horizontal sizes lie c below the bottom edge, each from a bottom corner of a
        ' profile (p7 or p8) to the nearer side of its slot, for example 5/12 to 11/24 of Length.
        ' Each is followed by its two end ticks.
        g.DrawLine(Pens.White, startx + Length * 5.0F / 12.0F, starty + Width + c, startx + Length * 11.0F / 24.0F, starty + Width + c)
        g.DrawLine(Pens.White, startx + Length * 5.0F / 12.0F, starty + Width + c / 2.0F, startx + Length * 5.0F / 12.0F, starty + Width + c * 3.0F / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 11.0F / 24.0F, starty + Width + c / 2.0F, startx + Length * 11.0F / 24.0F, starty + Width + c * 3.0F / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 7.0F / 12.0F, starty + Width + c, startx + Length * 13.0F / 24.0F, starty + Width + c)
        g.DrawLine(Pens.White, startx + Length * 7.0F / 12.0F, starty + Width + c / 2.0F, startx + Length * 7.0F / 12.0F, starty + Width + c * 3.0F / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 13.0F / 24.0F, starty + Width + c / 2.0F, startx + Length * 13.0F / 24.0F, starty + Width + c * 3.0F / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 11.0F / 12.0F, starty + Width + c, startx + Length * 23.0F / 24.0F, starty + Width + c)
        g.DrawLine(Pens.White, startx + Length * 11.0F / 12.0F, starty + Width + c / 2.0F, startx + Length * 11.0F / 12.0F, starty + Width + c * 3.0F / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 23.0F / 24.0F, starty + Width + c / 2.0F, startx + Length * 23.0F / 24.0F, starty + Width + c * 3.0F / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 13.0F / 12.0F, starty + Width + c, startx + Length * 25.0F / 24.0F, starty + Width + c)
        g.DrawLine(Pens.White, startx + Length * 13.0F / 12.0F, starty + Width + c / 2.0F, startx + Length * 13.0F / 12.0F, starty + Width + c * 3.0F / 2.0F)
        g.DrawLine(Pens.White, startx + Length * 25.0F / 24.0F, starty + Width + c / 2.0F, startx + Length * 25.0F / 24.0F, starty + Width + c * 3.0F / 2.0F)

        ' These lines extend the bottom edge outward from each bottom corner to the x of that
        ' profile's top corner, giving each arc below a base line to start from.
        g.DrawLine(Pens.White, startx + Length * 5.0F / 12.0F, starty + Width, startx + Length / 3.0F, starty + Width)
        g.DrawLine(Pens.White, startx + Length * 7.0F / 12.0F, starty + Width, startx + Length * 2.0F / 3.0F, starty + Width)
        g.DrawLine(Pens.White, startx + Length * 11.0F / 12.0F, starty + Width, startx + Length * 5.0F / 6.0F, starty + Width)
        g.DrawLine(Pens.White, startx + Length * 13.0F / 12.0F, starty + Width, startx + Length * 7.0F / 6.0F, starty + Width)

        '画说明圆弧
        pt1 = New CadLib.PointDouble
        pt2 = New CadLib.PointDouble
        ' The angle comes only from the first profile's left sloped side, p7 to p6. The other
        ' three corners reuse it because the second profile is a shifted copy and each right side
        ' mirrors its left.
        pt1.X = startx + CSng(Length * 3.0F / 8.0F)
        pt1.Y = starty + CSng(Width / 2.0F)
        pt2.X = startx + CSng(Length * 5.0F / 12.0F)
        pt2.Y = starty + CSng(Width)
        angle = ComponentMath.GetLineAngle(pt2, pt1)
        ' Each arc's box is L/12 by W/4, centred on a bottom corner, here (5/12 L, W), so the arc
        ' is circular only when Length is three times Width. It starts at 180 degrees, pointing
        ' left along the extension line, and sweeps angle.
        g.DrawArc(Pens.White, startx + Length * 3.0F / 8.0F, starty + Width * 7.0F / 8.0F, Length / 12.0F, Width / 4.0F, 180, angle)
        ' Right-hand corners start at 0 degrees and sweep -angle, so the arc turns the mirrored
        ' way; this one is centred at (7/12 L, W).
        g.DrawArc(Pens.White, startx + Length * 13.0F / 24.0F, starty + Width * 7.0F / 8.0F, Length / 12.0F, Width / 4.0F, 0, -angle)
        ' The same pair is repeated for the second profile, centred at 11/12 and 13/12 of Length.
        g.DrawArc(Pens.White, startx + Length * 7.0F / 8.0F, starty + Width * 7.0F / 8.0F, Length / 12.0F, Width / 4.0F, 180, angle)
        g.DrawArc(Pens.White, startx + Length * 25.0F / 24.0F, starty + Width * 7.0F / 8.0F, Length / 12.0F, Width / 4.0F, 0, -angle)
    End Sub

End Class
