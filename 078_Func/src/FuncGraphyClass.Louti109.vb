' Draws a parameter sketch for a three-flight straight stair and overlays a text box for each
' dimension. The plan view is on the left, the section is to its right, and two landing
' cross-section blocks sit below the section. Every coordinate comes from CenterPt, Length and
' Width through two grid units. The section is built as a chain: each GetStep or GetStep1 call
' starts from the last point of the array before it, so flights and landings must be computed in
' the order shown. Each box is created from textid + 1 and sizes(textid), placed at a GetTextPt
' point, and handed back through textCol.
Imports CadLib.Lib2D
Imports Func.ComponentMath

Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' Uses textids 0 to 32 exactly once each, so sizes needs at least 33 entries or the call fails
    ''' partway through drawing. Boxes are created in drawing order, not textid order. textCol
    ''' receives the panel's controls in collection order, which follows the Add calls rather than
    ''' the textids.
    ''' </summary>
    Private Sub louti109(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)
        ' Size1 and Size2 are class-level values reset on every call; a BaseSize of 100 gives a
        ' Size1 of 20 and a Size2 of 5.
        Size1 = BaseSize / 5
        Size2 = Size1 / 4
        Dim pts(), pt0 As PointF
        Dim pen1 As Pen
        Dim textid As Integer
        Dim pt1, pt2 As PointF
        ' l and w are the top-left corner of a Length by Width area centred on CenterPt; with
        ' CenterPt (500, 400), Length 400 and Width 300, they are 300 and 250.
        Dim l As Single = CenterPt.X - Length / 2
        Dim l2 As Single
        Dim w As Single = CenterPt.Y - Width / 2
        Dim w2 As Single
        ' size01 is the horizontal grid unit, one twentieth of Length (20 for Length 400); every x
        ' offset below is a multiple of it.
        Dim size01 As Single = Length / 20
        Dim p1, p2, p3, p4, p5, p6, p7, p8, p9, p10 As PointF
        Dim ptsl1, ptsTL1, ptsl2, ptsTL2, ptsl3 As PointF()
        Dim pt4, pt33 As CadLib.PointDouble
        Dim pta, ptb, ptc As PointF
        Dim txtbox As TextBox

        ' size02 starts as the finer plan-view unit, Width / 30 (10 for Width 300), and is
        ' switched to Width / 20 once the labels begin.
        Dim size02 As Single = Width / 30
        ' The panel is emptied before any box is added, which keeps earlier boxes out of textCol
        ' at the end.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        pta = Nothing
        ptb = Nothing
        ptc = Nothing
        txtbox = Nothing
        pen1 = New Pen(Color.LawnGreen, 5)
        pt1 = Nothing
        textid = 0
        ' Assigning the Double to an Integer rounds to the nearest whole number (Width 300 gives
        ' 10 - 2 = 8). The clamp keeps a small Width from producing a zero or negative size, which
        ' Font rejects.
        Dim fontsize As Integer = Width / 30 - 2
        If fontsize < 1 Then fontsize = 1
        Dim fntPlan As New Font("宋体", fontsize)
        ' In the plan view, TL1 is a rectangle from 2 to 7 size01 across and one size02 tall at
        ' the top edge, with its name 1.5 size01 in. TL2 is the same shape 15 size02 lower. With
        ' the example numbers, TL1 sits at (340, 250) and is 100 by 10.
        pta = New PointF(l + size01 * 2, w)
        ptb = New PointF(l + size01 * 7, w)
        g.DrawRectangle(Pens.LightBlue, pta.X, pta.Y, size01 * 5, size02)
        ptc = GetTextPt(pta, ptb)
        g.DrawString("TL1", fntPlan, Brushes.LightBlue, pta.X + size01 * 1.5F, pta.Y)
        pta = New PointF(l + size01 * 2, w + size02 * 15)
        ptb = New PointF(l + size01 * 7, w + size02 * 15)
        g.DrawRectangle(Pens.LightBlue, pta.X, pta.Y, size01 * 5, size02)
        ptc = GetTextPt(pta, ptb)
        g.DrawString("TL2", fntPlan, Brushes.LightBlue, pta.X + size01 * 1.5F, pta.Y)

        ' The flight sides run at 2.5 and 6.5 size01 between the two landings. The three loops
        ' draw tread lines at rows 2-4, 7-9 and 12-14 size02, leaving rows 5-6 and 10-11 open
        ' between the flights.
        g.DrawLine(Pens.Yellow, l + size01 * 2.5F, w + size02, l + size01 * 2.5F, w + size02 * 15)
        g.DrawLine(Pens.Yellow, l + size01 * 6.5F, w + size02, l + size01 * 6.5F, w + size02 * 15)
        For i As Integer = 1 To 3
            g.DrawLine(Pens.Yellow, l + size01 * 2.5F, w + size02 * (1 + i), l + size01 * 6.5F, w + size02 * (1 + i))
        Next
        For i As Integer = 6 To 8
            g.DrawLine(Pens.Yellow, l + size01 * 2.5F, w + size02 * (1 + i), l + size01 * 6.5F, w + size02 * (1 + i))
        Next
        For i As Integer = 11 To 13
            g.DrawLine(Pens.Yellow, l + size01 * 2.5F, w + size02 * (1 + i), l + size01 * 6.5F, w + size02 * (1 + i))
        Next

        ' The first walking arrow runs down from row 1 to row 9 with its head at the bottom. The
        ' second runs from row 7 to row 15 with its head at the top. The head offsets are fixed at
        ' 5 and 10 pixels, so they do not scale with Length or Width.
        g.DrawLine(Pens.Red, l + size01 * 3.5F, w + size02, l + size01 * 3.5F, w + size02 * 9)
        g.DrawLine(Pens.Red, l + size01 * 3.5F, w + size02 * 9, l + size01 * 3.5F + 5, w + size02 * 9 - 10)
        g.DrawLine(Pens.Red, l + size01 * 5.5F, w + size02 * 7, l + size01 * 5.5F, w + size02 * 15)
        g.DrawLine(Pens.Red, l + size01 * 5.5F, w + size02 * 7, l + size01 * 5.5F - 5, w + size02 * 7 + 10)


        ' The plan width chain runs along row 17, below TL2. textid 0 spans the flight from 2.5 to
        ' 6.5 size01, textid 1 spans the strip from 6.5 to 7, and textid 2 spans the strip from 2
        ' to 2.5. Horizontal dimensions in this method pass False to DrawBZLine and vertical ones
        ' pass True.
        pta = New PointF(l + size01 * 2.5F, w + size02 * 17)
        ptb = New PointF(l + size01 * 6.5F, w + size02 * 17)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        textid = 0
        ' sizes is indexed by textid while GetTextBox receives textid + 1, so the box number is
        ' always one ahead of the array index; every box below uses the same pairing.
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        pta = New PointF(l + size01 * 6.5F, w + size02 * 2)
        ptb = New PointF(l + size01 * 7, w + size02 * 2)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        textid = 1
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        pta = New PointF(l + size01 * 2, w + size02 * 2)
        ptb = New PointF(l + size01 * 2.5F, w + size02 * 2)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        textid = 2
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' A vertical chain at x = l + size01 splits the plan height at rows 1, 4, 7, 9, 12 and 15
        ' size02, using textids 3 to 7 from top to bottom.
        pta = New PointF(l + size01, w + size02)
        ptb = New PointF(l + size01, w + size02 * 4)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 3
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        pta = New PointF(l + size01, w + size02 * 4)
        ptb = New PointF(l + size01, w + size02 * 7)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 4
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        pta = New PointF(l + size01, w + size02 * 7)
        ptb = New PointF(l + size01, w + size02 * 9)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 5
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        pta = New PointF(l + size01, w + size02 * 9)
        ptb = New PointF(l + size01, w + size02 * 12)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 6
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        pta = New PointF(l + size01, w + size02 * 12)
        ptb = New PointF(l + size01, w + size02 * 15)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 7
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' From here size02 is Width / 20 (15 for Width 300), and the three new fonts are sized
        ' from it; fntPlan keeps its smaller size.
        size02 = Width / 20
        fontsize = Width / 20 - 2
        If fontsize < 1 Then fontsize = 1
        Dim fnt As New Font("宋体", fontsize)
        Dim fntLabel As New Font("宋体", fontsize + 1)
        Dim fntTitle As New Font("宋体", fontsize + 2)

        ' The title is placed four size02 rows above w, so it is drawn above the sketch area.
        g.DrawString("三跑直行楼梯(无墙)", fntTitle, Brushes.White, l, w - size02 * 4)

        ' The step-count, railing-height and handrail-offset inputs (textids 24 to 28) sit in a
        ' label column at l, two size02 apart starting at row 13. pta and ptb are the same point,
        ' so GetTextPt receives a zero-length segment at l + 5 size01.
        g.DrawString("梯段阶数n1=", fntLabel, Brushes.White, l, w + size02 * 13)
        pta = New PointF(l + size01 * 5, w + size02 * 13)
        ptb = pta
        textid = 24
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        g.DrawString("梯段阶数n2=", fntLabel, Brushes.White, l, w + size02 * 15)
        pta = New PointF(l + size01 * 5, w + size02 * 15)
        ptb = pta
        textid = 25
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        g.DrawString("梯段阶数n3=", fntLabel, Brushes.White, l, w + size02 * 17)
        pta = New PointF(l + size01 * 5, w + size02 * 17)
        ptb = pta
        textid = 26
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        g.DrawString("栏杆高度:", fntLabel, Brushes.White, l, w + size02 * 19)
        pta = New PointF(l + size01 * 5, w + size02 * 19)
        ptb = pta
        textid = 27
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        g.DrawString("扶手距边:", fntLabel, Brushes.White, l, w + size02 * 21)
        pta = New PointF(l + size01 * 5, w + size02 * 21)
        ptb = pta
        textid = 28
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' The section starts three size01 past the right edge of the area, at (l + Length + 3
        ' size01, w); with the example numbers, that is x 760.
        p10 = New PointF(l + CSng(Length) + size01 * 3, w)
        ptsl1 = Nothing

        ' ptsl1 is read straight after this call, so GetStep must fill it. The code below reads
        ' indices 1, 2, 3, 5 and the last one, so the outline needs at least six points.
        GetStep(p10, size01, size02, ptsl1, 6)
        g.DrawLines(Pens.Yellow, ptsl1)
        ' pt0, the second point of the first flight, anchors the slab under that flight and the
        ' height column at pt0.X + 3 size01. p1 to p5 go from one size01 right of pt0 down three
        ' size02, back to pt0.X, up one size02, then to one size02 below the flight's last point.
        pt0 = ptsl1(1)
        p1 = New PointF(pt0.X + size01, pt0.Y)
        p2 = New PointF(pt0.X + size01, pt0.Y + size02 * 3)
        p3 = New PointF(p2.X - size01, p2.Y)
        p4 = New PointF(p3.X, p3.Y - size02)
        p5 = New PointF(ptsl1(ptsl1.Length - 1).X, ptsl1(ptsl1.Length - 1).Y + size02)
        pts = New PointF() {p1, p2, p3, p4, p5}
        g.DrawLines(Pens.Yellow, pts)
        ptsTL1 = Nothing
        ' The first landing starts at the first flight's last point. The following segment joins
        ' p5 to one size01 past the landing's last point, closing its underside.
        GetStep1(ptsl1(ptsl1.Length - 1), size01, size02, ptsTL1)

        g.DrawLines(Pens.Yellow, ptsTL1)
        p1 = p5
        p2 = New PointF(ptsTL1(ptsTL1.Length - 1).X + size01, ptsTL1(ptsTL1.Length - 1).Y)
        pts = New PointF() {p1, p2}
        g.DrawLines(Pens.Yellow, pts)

        ' The landing-thickness dimension (textid 19) rises one size02 from that underside corner.
        pta = New PointF(p2.X, p2.Y)
        ptb = New PointF(p2.X, p2.Y - size02)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 19
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ptsl2 = Nothing
        ' The second flight starts at the end of TL1, and the second landing starts at the end of
        ' that flight. Each new p1 carries on from the previous underside corner, so the slab
        ' outline stays continuous.
        GetStep(ptsTL1(ptsTL1.Length - 1), size01, size02, ptsl2, 6)
        g.DrawLines(Pens.Yellow, ptsl2)
        p1 = p2
        p2 = New PointF(ptsl2(ptsl2.Length - 1).X, ptsl2(ptsl2.Length - 1).Y + size02)
        pts = New PointF() {p1, p2}
        g.DrawLines(Pens.Yellow, pts)
        ptsTL2 = Nothing
        GetStep1(ptsl2(ptsl2.Length - 1), size01, size02, ptsTL2)
        g.DrawLines(Pens.Yellow, ptsTL2)
        p1 = p2
        p2 = New PointF(ptsTL2(ptsTL2.Length - 1).X + size01, ptsTL2(ptsTL2.Length - 1).Y)
        pts = New PointF() {p1, p2}
        g.DrawLines(Pens.Yellow, pts)

        pta = New PointF(p2.X, p2.Y)
        ptb = New PointF(p2.X, p2.Y - size02)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        ' textid 23 repeats the landing-thickness dimension for TL2.
        textid = 23
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ptsl3 = Nothing
        ' The third flight starts at the end of TL2. The closing outline runs from the last slab
        ' corner to one size01 past the flight end, down one size02, back one size01, and up to
        ' the flight end. pt2, that last point, anchors the lower dimensions, the TL2 leader and
        ' the detail blocks.
        GetStep(ptsTL2(ptsTL2.Length - 1), size01, size02, ptsl3, 6)
        g.DrawLines(Pens.Yellow, ptsl3)

        p1 = p2
        p2 = New PointF(ptsl3(ptsl3.Length - 1).X + size01, ptsl3(ptsl3.Length - 1).Y)
        p3 = New PointF(p2.X, p2.Y + size02)
        p4 = New PointF(p3.X - size01, p3.Y)
        p5 = New PointF(ptsl3(ptsl3.Length - 1).X, ptsl3(ptsl3.Length - 1).Y)
        pts = New PointF() {p1, p2, p3, p4, p5}
        g.DrawLines(Pens.Yellow, pts)
        pt2 = ptsl3(ptsl3.Length - 1)

        ' The height column at pt0.X + 3 size01 has three dimensions. textid 10 spans the first
        ' flight. textid 9 spans from TL1's first point to the second flight's end. textid 8 spans
        ' from TL2's first point to the third flight's end.
        pta = New PointF(pt0.X + size01 * 3, pt0.Y)
        ptb = New PointF(pt0.X + size01 * 3, ptsl1(ptsl1.Length - 1).Y)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 10
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        pta = New PointF(pt0.X + size01 * 3, ptsTL1(0).Y)
        ptb = New PointF(pt0.X + size01 * 3, ptsl2(ptsl2.Length - 1).Y)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 9
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        pta = New PointF(pt0.X + size01 * 3, ptsTL2(0).Y)
        ptb = New PointF(pt0.X + size01 * 3, ptsl3(ptsl3.Length - 1).Y)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 8
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' Each flight's third point gets a short tick between the GetExtendPt results for 315 with
        ' 10 and with -10. It also gets a line toward 45 with length 20, and the box sits at that
        ' line's end. pt3 is rebuilt from p6 before every call so each call starts from the step
        ' point. The boxes are textid 14, 18 and 22 for flights one to three.
        p6 = ptsl1(2)
        Dim pt3 As CadLib.PointDouble = New CadLib.PointDouble(p6.X, p6.Y)
        pt4 = GetExtendPt(pt3, 315, 10)
        pt3 = New CadLib.PointDouble(p6.X, p6.Y)
        pt33 = GetExtendPt(pt3, 315, -10)
        g.DrawLine(Pens.White, CSng(pt4.X), CSng(pt4.Y), CSng(pt33.X), CSng(pt33.Y))
        pt3 = New CadLib.PointDouble(p6.X, p6.Y)
        pt4 = GetExtendPt(pt3, 45, 20)
        g.DrawLine(Pens.White, p6.X, p6.Y, CSng(pt4.X), CSng(pt4.Y))
        textid = 14
        txtbox = GetTextBox(textid + 1, sizes(textid))
        pta = New PointF(CSng(pt4.X), CSng(pt4.Y))
        ptb = pta
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        p6 = ptsl2(2)
        pt3 = New CadLib.PointDouble(p6.X, p6.Y)
        pt4 = GetExtendPt(pt3, 315, 10)
        pt3 = New CadLib.PointDouble(p6.X, p6.Y)
        pt33 = GetExtendPt(pt3, 315, -10)
        g.DrawLine(Pens.White, CSng(pt4.X), CSng(pt4.Y), CSng(pt33.X), CSng(pt33.Y))
        pt3 = New CadLib.PointDouble(p6.X, p6.Y)
        pt4 = GetExtendPt(pt3, 45, 20)
        g.DrawLine(Pens.White, p6.X, p6.Y, CSng(pt4.X), CSng(pt4.Y))
        textid = 18
        txtbox = GetTextBox(textid + 1, sizes(textid))
        pta = New PointF(CSng(pt4.X), CSng(pt4.Y))
        ptb = pta
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        p6 = ptsl3(2)
        pt3 = New CadLib.PointDouble(p6.X, p6.Y)
        pt4 = GetExtendPt(pt3, 315, 10)
        pt3 = New CadLib.PointDouble(p6.X, p6.Y)
        pt33 = GetExtendPt(pt3, 315, -10)
        g.DrawLine(Pens.White, CSng(pt4.X), CSng(pt4.Y), CSng(pt33.X), CSng(pt33.Y))
        pt3 = New CadLib.PointDouble(p6.X, p6.Y)
        pt4 = GetExtendPt(pt3, 45, 20)
        g.DrawLine(Pens.White, p6.X, p6.Y, CSng(pt4.X), CSng(pt4.Y))
        textid = 22
        txtbox = GetTextBox(textid + 1, sizes(textid))
        pta = New PointF(CSng(pt4.X), CSng(pt4.Y))
        ptb = pta
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' textid 11 has end ticks but no dimension line. It spans one size02 down from pt0, one
        ' size01 beyond the slab edge.
        pta = New PointF(pt0.X + size01 * 2, pt0.Y)
        ptb = New PointF(pt0.X + size01 * 2, pt0.Y + size02)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 11
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' Tread-width dimensions sit one size02 above each flight's fourth point, are one size01
        ' long, and have a tick at the start only. The names run against drawing order: the second
        ' flight is b2 (textid 16), the first is b3 (textid 12) and the third is b1 (textid 20).
        ' This matches the n3, n2 and n1 formulas along the bottom.
        p7 = ptsl2(3)
        pta = New PointF(p7.X, p7.Y - size02)
        ptb = New PointF(p7.X + size01, p7.Y - size02)
        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(pta, False)
        g.DrawString("b2=", fnt, Brushes.White, p7.X - size01 * 2, p7.Y - size02 * 2)
        textid = 16
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        p7 = ptsl1(3)
        pta = New PointF(p7.X, p7.Y - size02)
        ptb = New PointF(p7.X + size01, p7.Y - size02)
        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(pta, False)
        g.DrawString("b3=", fnt, Brushes.White, p7.X - size01 * 2, p7.Y - size02 * 2)
        textid = 12
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        p7 = ptsl3(3)
        pta = New PointF(p7.X, p7.Y - size02)
        ptb = New PointF(p7.X + size01, p7.Y - size02)
        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(pta, False)
        g.DrawString("b1=", fnt, Brushes.White, p7.X - size01 * 2, p7.Y - size02 * 2)
        textid = 20
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' Riser-height dimensions rise one size02 from each flight's sixth point, with a tick at
        ' the top only. Again the first flight is h3 (textid 13), the second is h2 (17) and the
        ' third is h1 (21).
        p8 = ptsl2(5)
        pta = New PointF(p8.X, p8.Y)
        ptb = New PointF(p8.X, p8.Y - size02)
        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(ptb, True)
        g.DrawString("h2=", fnt, Brushes.White, p8.X - size01 * 2, p8.Y - size02)

        textid = 17
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        p8 = ptsl1(5)
        pta = New PointF(p8.X, p8.Y)
        ptb = New PointF(p8.X, p8.Y - size02)
        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(ptb, True)
        g.DrawString("h3=", fnt, Brushes.White, p8.X - size01 * 2, p8.Y - size02)

        textid = 13
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        p8 = ptsl3(5)
        pta = New PointF(p8.X, p8.Y)
        ptb = New PointF(p8.X, p8.Y - size02)
        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(ptb, True)
        g.DrawString("h1=", fnt, Brushes.White, p8.X - size01 * 2, p8.Y - size02)

        textid = 21
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' textid 15 measures one size02 upward, at one size01 before the third flight's end.
        pta = New PointF(pt2.X - size01, pt2.Y - size02)
        ptb = New PointF(pt2.X - size01, pt2.Y)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 15
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)

        ' The horizontal run dimensions share a row two size02 below pt2. The third flight's run
        ' spans from its end plus one size01 to TL2's end plus one size01. The second spans from
        ' its end to TL1's end. The first spans from its end to one size01 before its start. These
        ' show red formula text instead of boxes.
        pta = New PointF(ptsl3(ptsl3.Length - 1).X + size01, pt2.Y + size02 * 2)
        ptb = New PointF(ptsTL2(ptsTL2.Length - 1).X + size01, pt2.Y + size02 * 2)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        ptc = GetTextPt(pta, ptb)
        g.DrawString("(n1-1)*b1", fnt, Brushes.Red, ptc.X - size01, ptc.Y)

        pta = New PointF(ptsl2(ptsl2.Length - 1).X, pt2.Y + size02 * 2)
        ptb = New PointF(ptsTL1(ptsTL1.Length - 1).X, pt2.Y + size02 * 2)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        ptc = GetTextPt(pta, ptb)
        g.DrawString("(n2-1)*b2", fnt, Brushes.Red, ptc.X - size01, ptc.Y)

        pta = New PointF(ptsl1(ptsl1.Length - 1).X, pt2.Y + size02 * 2)
        ptb = New PointF(ptsl1(0).X - size01, pt2.Y + size02 * 2)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        ptc = GetTextPt(pta, ptb)
        g.DrawString("(n3-1)*b3", fnt, Brushes.Red, ptc.X - size01, ptc.Y)


        ' Short lines offset by Length / 40 and Width / 40 from pt2 and pt0 carry the TL2 and TL1
        ' names; the TL1 line is four size02 long and the TL2 line is two.
        g.DrawLine(Pens.White, pt2.X + CSng(Length / 40), pt2.Y + CSng(Width / 40), pt2.X + CSng(Length / 40), pt2.Y + size02 * 2 + CSng(Width / 40))
        g.DrawLine(Pens.White, pt0.X + CSng(Length / 40), pt0.Y + CSng(Width / 40), pt0.X + CSng(Length / 40), pt0.Y + size02 * 4 + CSng(Width / 40))
        g.DrawString("TL2", fnt, Brushes.LightBlue, pt2.X + CSng(Length / 40), pt2.Y + size02 * 2 + CSng(Width / 40))
        g.DrawString("TL1", fnt, Brushes.LightBlue, pt0.X + CSng(Length / 40), pt0.Y + size02 * 4 + CSng(Width / 40))

        size02 = Width / 20
        size01 = Length / 20
        fontsize = Width / 20 - 2
        If fontsize < 1 Then fontsize = 1
        ' The two landing blocks sit three size01 left of pt2 and seven size02 below it, and the
        ' second block is 3.5 size01 right of the first. Each is a 2 by 3 unit rectangle with a
        ' width dimension one size02 below it (textids 29 and 31) and a height dimension half a
        ' size01 to its right (30 and 32). A thick green bar with the landing name sits two size02
        ' below each rectangle.
        l2 = pt2.X - size01 * 3
        w2 = pt2.Y + size02 * 7
        p9 = New PointF(l2, w2)
        g.DrawRectangle(Pens.LightBlue, p9.X, p9.Y, size01 * 2, size02 * 3)
        pta = New PointF(p9.X, p9.Y + size02 * 4)
        ptb = New PointF(p9.X + size01 * 2, p9.Y + size02 * 4)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        textid = 29
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        pta = New PointF(p9.X + size01 * 2.5F, p9.Y)
        ptb = New PointF(p9.X + size01 * 2.5F, p9.Y + size02 * 3)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 30
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        g.DrawLine(pen1, p9.X, p9.Y + size02 * 5, p9.X + size01 * 2, p9.Y + size02 * 5)
        pt1 = GetTextPt(New PointF(p9.X, p9.Y + size02 * 5), New PointF(p9.X + size01 * 2, p9.Y + size02 * 5))
        g.DrawString("TL1", fnt, Brushes.LightBlue, pt1.X - size01 * 0.5F, pt1.Y)
        p9 = New PointF(l2 + size01 * 3.5F, w2)
        g.DrawRectangle(Pens.LightBlue, p9.X, p9.Y, size01 * 2, size02 * 3)
        pta = New PointF(p9.X, p9.Y + size02 * 4)
        ptb = New PointF(p9.X + size01 * 2, p9.Y + size02 * 4)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        textid = 31
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        pta = New PointF(p9.X + size01 * 2.5F, p9.Y)
        ptb = New PointF(p9.X + size01 * 2.5F, p9.Y + size02 * 3)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        textid = 32
        txtbox = GetTextBox(textid + 1, sizes(textid))
        ptc = GetTextPt(pta, ptb)
        txtbox.Location = New Point(ptc.X, ptc.Y)
        pnlshow.Controls.Add(txtbox)
        g.DrawLine(pen1, p9.X, p9.Y + size02 * 5, p9.X + size01 * 2, p9.Y + size02 * 5)
        pt1 = GetTextPt(New PointF(p9.X, p9.Y + size02 * 5), New PointF(p9.X + size01 * 2, p9.Y + size02 * 5))
        g.DrawString("TL2", fnt, Brushes.LightBlue, pt1.X - size01 * 0.5F, pt1.Y)
        ' Only the pen and fonts created here are disposed; the Pens and Brushes members are
        ' shared stock objects and are left alone.
        pen1.Dispose()
        fntPlan.Dispose()
        fnt.Dispose()
        fntLabel.Dispose()
        fntTitle.Dispose()
        ' The cast to TextBox holds because the panel was cleared at the start and only TextBox
        ' values were added afterwards.
        If pnlshow.Controls.Count > 0 Then
            For i As Integer = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(i), TextBox))
            Next
        End If
    End Sub
End Class
