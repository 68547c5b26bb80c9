' Draws a dimensioned schematic of a two-flight straight staircase onto the shared Graphics g and
' lays editable TextBoxes over its dimension positions. All geometry comes from a 20 by 20 grid
' over a Length by Width box centred on CenterPt. The left part is a plan with treads, break lines
' and the two TL beams. The right part is a stepped profile built from point arrays returned by
' GetStep and GetStep1, plus two platform slabs below it. Each dimension follows one pattern: a
' white line, DrawBZLine marks at its ends, and a TextBox from GetTextBox placed at the point
' GetTextPt gives for the same two ends, added to both the panel and textCol.
Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Reads sizes at every index from 0 to 24, so sizes must hold at least 25 entries. textCol
    ''' receives 25 TextBoxes numbered 1 to 25 by GetTextBox, but in drawing order rather than index
    ''' order: 0, 1, 2, 4, 3, 5, 17 to 20, 12, 7, 6, 11, 15, 8, 13, 9, 14, 10, 16, then 21 to 24.
    ''' graphyid is not read here.
    ''' </summary>
    Private Sub louti106(ByVal pnlshow As System.Windows.Forms.Panel, _
                       ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, _
                       ByVal sizes() As Integer, ByRef textCol As Collection)
        ' k is both the sizes index and, plus one, the number passed to GetTextBox for each box.
        Dim k As Integer
        Dim spt, pt1, pt2, pt3, pt4, pt5 As PointF

        ' Shared fields derived from baseSize, for example baseSize 100 gives slotWidth 20 and
        ' slotDepth 5.
        slotWidth = baseSize / 5 '槽宽 
        slotDepth = slotWidth / 4 '槽深

        Dim x As Single, y As Single
        ' Top-left corner of the Length by Width box centred on CenterPt, for example CenterPt
        ' (300,300) with Length 400 gives x = 100.
        x = CenterPt.X - Length / 2
        y = CenterPt.Y - Width / 2
        Dim dx As Single, dy As Single
        ' One grid cell is a twentieth of each side, so Length 400 and Width 300 give dx 20 and dy
        ' 15. Every coordinate below is a multiple of these.
        dx = Length / 20
        dy = Width / 20

        k = 0

        Dim pen As Pen
        ' ClearPanelBoxes runs before Controls.Clear so it still sees the TextBoxes left from the
        ' previous drawing.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim ept1, ept2, ptCoolWay As PointF
        Dim tb As TextBox = Nothing
        pen = New Pen(Color.LawnGreen, 5)
        Dim ptSpan As PointF
        ptSpan = New PointF()
        Dim tbSize As Integer
        ' The Double is converted to Integer when assigned, so Width 300 gives 15 - 2 = 13. Any
        ' Width below 60 drops under 1 and is clamped, because a Font size must be positive.
        tbSize = (Width / 20 - 2)
        If tbSize < 1 Then
            tbSize = 1
        End If
        ' Three sizes are used: fnt for small labels, fnt1 for the parameter captions and fnt2 for
        ' the heading. All three are disposed at the end of the method.
        Dim fnt As New Font("宋体", tbSize)
        Dim fnt1 As New Font("宋体", tbSize + 1)
        Dim fnt2 As New Font("宋体", tbSize + 2)

        '画走道TL1
        ept1 = New PointF(x + dx * 2, y)
        ' The TL1 rectangle spans grid columns 2 to 7 along the top row. The TL2 rectangle sits on
        ' row 10, directly below the stair plan.
        ept2 = New PointF(x + dx * 7, y)
        g.DrawRectangle(Pens.LightBlue, ept1.X, ept1.Y, dx * 5, dy)
        ptCoolWay = GetTextPt(ept1, ept2)
        g.DrawString("TL1", fnt, Brushes.LightBlue, ept1.X + dx * 1.5F, ept1.Y)

        '画走道TL2
        ept1 = New PointF(x + dx * 2, y + dy * (1 + 1 + 6 + 2))
        ept2 = New PointF(x + dx * 7, y + dy * (1 + 1 + 6 + 2))
        g.DrawRectangle(Pens.LightBlue, ept1.X, ept1.Y, dx * 5, dy)
        ptCoolWay = GetTextPt(ept1, ept2)
        g.DrawString("TL2", fnt, Brushes.LightBlue, ept1.X + dx * 1.5F, ept1.Y)

        '画楼梯段
        g.DrawLine(Pens.Yellow, x + dx * (1 + 1.5F), y + dy * (1), x + dx * (1 + 1.5F), y + dy * (1 + 1 + 6 + 2))
        g.DrawLine(Pens.Yellow, x + dx * (1 + 5.5F), y + dy * (1), x + dx * (1 + 5.5F), y + dy * (1 + 1 + 6 + 2))
        Dim ii As Integer
        ' ii from 1 to 3 draws treads on rows 2 to 4 for the upper flight.
        For ii = 1 To 3
            g.DrawLine(Pens.Yellow, x + dx * (1 + 1.5F), y + dy * (1 + ii), x + dx * (1 + 5.5F), y + dy * (1 + ii))
        Next
        Dim jj As Integer
        ' jj from 6 to 8 draws treads on rows 7 to 9, which leaves rows 5 and 6 open between the
        ' flights.
        For jj = (1 + 5) To (1 + 5 + 2)
            g.DrawLine(Pens.Yellow, x + dx * (1 + 1.5F), y + dy * (1 + jj), x + dx * (1 + 5.5F), y + dy * (1 + jj))
        Next

        '画上跑折断线
        g.DrawLine(Pens.Red, x + dx * (1 + 1 + 1.5F), y + dy * (1), x + dx * (1 + 1 + 1.5F), y + dy * (1 + 3))
        g.DrawLine(Pens.Red, x + dx * (1 + 1 + 1.5F), y + dy * (1 + 3), x + dx * (1 + 1 + 1.5F) + 3, y + dy * (1 + 3) - 4)

        '画下跑折断线
        g.DrawLine(Pens.Red, x + dx * (1 + 4.5F), y + dy * (1 + 6), x + dx * (1 + 4.5F), y + dy * (1 + 6 + 3))
        g.DrawLine(Pens.Red, x + dx * (1 + 4.5F), y + dy * (1 + 6), x + dx * (1 + 4.5F) - 3, y + dy * (1 + 6) + 4)

        ' The horizontal dimension on row 12 spans the flight width between the two edge lines and
        ' gets the TextBox for sizes(0).
        ept1 = New PointF(x + dx * (1 + 1.5F), y + dy * (12))
        ept2 = New PointF(x + dx * (1 + 5.5F), y + dy * (12))
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        ' Across this method, DrawBZLine is passed False for horizontal dimension lines and True
        ' for vertical ones.
        DrawBZLine(ept1, False)
        DrawBZLine(ept2, False)
        k = 0
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画1-2跨中线
        ept1 = New PointF(x + dx * (1 + 5.5F), y + dy * (2))
        ept2 = New PointF(x + dx * (1 + 6), y + dy * (2))
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, False)
        DrawBZLine(ept2, False)
        k = 1
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画左墙
        ept1 = New PointF(x + dx * (1 + 1), y + dy * 2)
        ept2 = New PointF(x + dx * (1 + 1.5F), y + dy * (2))
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, False)
        DrawBZLine(ept2, False)
        k = 2
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画上检修尺寸线
        ept1 = New PointF(x + dx * 1, y + dy * 1)
        ept2 = New PointF(x + dx * 1, y + dy * 10)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 4
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画下检修尺寸线
        ept1 = New PointF(x + dx * 1, y + dy * 1)
        ept2 = New PointF(x + dx * 1, y + dy * (4))
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 3
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画下左检修尺寸线
        ept1 = New PointF(x + dx * 1, y + dy * (1 + 6))
        ept2 = New PointF(x + dx * 1, y + dy * (10))
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 5
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        ' The heading is placed four rows above the box, outside the Length by Width area.
        g.DrawString("双跑直行楼梯(无墙)", fnt2, Brushes.White, x, y - dy * 4)

        ' For caption fields ept2 equals ept1, so GetTextPt receives a zero-length segment at
        ' column 5 of the caption row. The caption rows are 14, 16, 18 and 20, two rows apart.
        g.DrawString("梯段阶数n1=", fnt1, Brushes.White, x, y + dy * (8 + 6))
        ept1 = New PointF(x + dx * 5, y + dy * (8 + 6))
        ept2 = ept1
        k = 17
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        g.DrawString("梯段阶数n2=", fnt1, Brushes.White, x, y + dy * (8 + 8))
        ept1 = New PointF(x + dx * 5, y + dy * (8 + 8))
        ept2 = ept1
        k = 18
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        g.DrawString("栏杆高度:", fnt1, Brushes.White, x, y + dy * (8 + 10))
        ept1 = New PointF(x + dx * 5, y + dy * (8 + 10))
        ept2 = ept1
        k = 19
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        g.DrawString("扶手距边:", fnt1, Brushes.White, x, y + dy * (8 + 12))
        ept1 = New PointF(x + dx * 5, y + dy * (8 + 12))
        ept2 = ept1
        k = 20
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        Dim spt1 As PointF
        ' The profile starts at the top-right corner of the box, x + Length.
        spt1 = New PointF(x + CSng(Length), y)
        Dim ptsetps() As PointF = Nothing
        ' GetStep fills ptsetps by reference. The code below reads indices 1, 2, 3, 5 and the last
        ' index, so the array must hold at least six points.
        GetStep(spt1, dx, dy, ptsetps, 6)

        g.DrawLines(Pens.Yellow, ptsetps)

        '画1-4号梯段平台板
        pt4 = ptsetps(1)
        pt1 = New PointF(pt4.X + dx, pt4.Y)
        pt2 = New PointF(pt4.X + dx, pt4.Y + dy * 3)
        pt3 = New PointF(pt2.X - dx, pt2.Y)
        pt5 = New PointF(pt3.X, pt3.Y - dy)
        ' spt is one row below the last upper-flight point. It closes this outline and also starts
        ' the line drawn after GetStep1.
        spt = New PointF(ptsetps(ptsetps.Length - 1).X, ptsetps(ptsetps.Length - 1).Y + dy)
        Dim pts(4) As PointF
        pts(0) = pt1
        pts(1) = pt2
        pts(2) = pt3
        pts(3) = pt5
        pts(4) = spt
        g.DrawLines(Pens.Yellow, pts)


        '画2-5号梯段平台板
        Dim ptbs() As PointF = Nothing
        ' The second stepped run continues from the last point of the upper flight, so the three
        ' arrays chain end to end.
        GetStep1(ptsetps(ptsetps.Length - 1), dx, dy, ptbs)
        g.DrawLines(Pens.Yellow, ptbs)

        '画3-6号梯段平台板
        pt1 = spt
        ' pt2 sits one column right of the end of ptbs. It is reused as pt1 of the last slab
        ' outline, so this assignment must stay ahead of that one.
        pt2 = New PointF(ptbs(ptbs.Length - 1).X + dx, ptbs(ptbs.Length - 1).Y)
        ReDim pts(1)
        pts(0) = pt1
        pts(1) = pt2
        g.DrawLines(Pens.Yellow, pts)
        ept1 = New PointF(pt2.X, pt2.Y)
        ept2 = New PointF(pt2.X, pt2.Y - dy)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 12
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)
        '画下梯段阶
        Dim ptsetps2() As PointF = Nothing
        ' The lower flight starts where ptbs ends and has the same step count as the upper flight.
        GetStep(ptbs(ptbs.Length - 1), dx, dy, ptsetps2, 6)
        g.DrawLines(Pens.Yellow, ptsetps2)

        '画4-7号楼梯平台板
        pt1 = pt2
        pt2 = New PointF(ptsetps2(ptsetps2.Length - 1).X + dx, ptsetps2(ptsetps2.Length - 1).Y)
        pt3 = New PointF(pt2.X, pt2.Y + dy)
        pt5 = New PointF(pt3.X - dx, pt3.Y)
        spt = New PointF(ptsetps2(ptsetps2.Length - 1).X, ptsetps2(ptsetps2.Length - 1).Y)
        ReDim pts(4)
        pts(0) = pt1
        pts(1) = pt2
        pts(2) = pt3
        pts(3) = pt5
        pts(4) = spt
        g.DrawLines(Pens.Yellow, pts)

        Dim ptLast As PointF
        ' ptLast is the final lower-flight point. It anchors the right wall dimension, both span
        ' lines and the platform plans.
        ptLast = ptsetps2(ptsetps2.Length - 1)

        '画上平台板高度
        ept1 = New PointF(pt4.X + dx * 3, pt4.Y)
        ept2 = New PointF(pt4.X + dx * 3, ptsetps(ptsetps.Length - 1).Y)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 7
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画下平台板高度
        ept1 = New PointF(pt4.X + dx * 3, ptbs(0).Y)
        ept2 = New PointF(pt4.X + dx * 3, ptsetps2(ptsetps2.Length - 1).Y)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 6
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '上梯段引出标注
        Dim pt9 As PointF
        ' The leader on the third profile point uses the same angle, 315, with distances 10 and
        ' -10, giving the ends of a short slash through the point.
        pt9 = ptsetps(2)
        Dim pp10, pp11 As CadLib.PointDouble
        Dim pp As New CadLib.PointDouble(pt9.X, pt9.Y)
        pp10 = ComponentMath.GetExtendPt(pp, 315, 10)
        pp = New CadLib.PointDouble(pt9.X, pt9.Y)
        pp11 = ComponentMath.GetExtendPt(pp, 315, -10)
        g.DrawLine(Pens.White, CSng(pp10.X), CSng(pp10.Y), CSng(pp11.X), CSng(pp11.Y))
        pp = New CadLib.PointDouble(pt9.X, pt9.Y)
        ' A 20-unit leader at angle 45 leads from the step point, and the TextBox is placed at its
        ' far end.
        pp10 = ComponentMath.GetExtendPt(pp, 45, 20)
        g.DrawLine(Pens.White, pt9.X, pt9.Y, CSng(pp10.X), CSng(pp10.Y))
        k = 11
        tb = GetTextBox(k + 1, sizes(k))
        ept1 = New PointF(CSng(pp10.X), CSng(pp10.Y))
        ept2 = ept1
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '下梯段引出标注
        pt9 = ptsetps2(2)
        pp = New CadLib.PointDouble(pt9.X, pt9.Y)
        pp10 = ComponentMath.GetExtendPt(pp, 315, 10)
        pp = New CadLib.PointDouble(pt9.X, pt9.Y)
        pp11 = ComponentMath.GetExtendPt(pp, 315, -10)
        g.DrawLine(Pens.White, CSng(pp10.X), CSng(pp10.Y), CSng(pp11.X), CSng(pp11.Y))
        pp = New CadLib.PointDouble(pt9.X, pt9.Y)
        pp10 = ComponentMath.GetExtendPt(pp, 45, 20)
        g.DrawLine(Pens.White, pt9.X, pt9.Y, CSng(pp10.X), CSng(pp10.Y))
        k = 15
        tb = GetTextBox(k + 1, sizes(k))
        ept1 = New PointF(CSng(pp10.X), CSng(pp10.Y))
        ept2 = ept1
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画短尺寸线
        ept1 = New PointF(pt4.X + dx * 2, pt4.Y)
        ept2 = New PointF(pt4.X + dx * 2, pt4.Y + dy)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 8
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        'b1
        Dim ptCorner As PointF
        ' b1 is measured on the fourth lower-flight point and b2 on the fourth upper-flight point.
        ' Each is a one-column horizontal line one row above, with a single end mark.
        ptCorner = ptsetps2(3)
        ept1 = New PointF(ptCorner.X, ptCorner.Y - dy)
        ept2 = New PointF(ptCorner.X + dx, ptCorner.Y - dy)
        g.DrawLine(Pens.White, ept1, ept2)
        DrawBZLine(ept1, False)
        g.DrawString("b1=", fnt, Brushes.White, ptCorner.X - dx * 2, ptCorner.Y - dy * 2)
        k = 13
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        'b2
        ptCorner = ptsetps(3)
        ept1 = New PointF(ptCorner.X, ptCorner.Y - dy)
        ept2 = New PointF(ptCorner.X + dx, ptCorner.Y - dy)
        g.DrawLine(Pens.White, ept1, ept2)
        DrawBZLine(ept1, False)
        g.DrawString("b2=", fnt, Brushes.White, ptCorner.X - dx * 2, ptCorner.Y - dy * 2)

        k = 9
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        'h1
        Dim ptHeight As PointF
        ' h1 and h2 are one-row verticals rising from the sixth point of each flight, marked only
        ' at the upper end.
        ptHeight = ptsetps2(5)
        ept1 = New PointF(ptHeight.X, ptHeight.Y)
        ept2 = New PointF(ptHeight.X, ptHeight.Y - dy)
        g.DrawLine(Pens.White, ept1, ept2)
        DrawBZLine(ept2, True)
        g.DrawString("h1=", fnt, Brushes.White, ptHeight.X - dx * 2, ptHeight.Y - dy)

        k = 14
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)
        'h2
        ptHeight = ptsetps(5)
        ept1 = New PointF(ptHeight.X, ptHeight.Y)
        ept2 = New PointF(ptHeight.X, ptHeight.Y - dy)
        g.DrawLine(Pens.White, ept1, ept2)
        DrawBZLine(ept2, True)
        g.DrawString("h2=", fnt, Brushes.White, ptHeight.X - dx * 2, ptHeight.Y - dy)

        k = 10
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画上右墙尺寸线
        ept1 = New PointF(ptLast.X - dx, ptLast.Y - dy)
        ept2 = New PointF(ptLast.X - dx, ptLast.Y)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 16
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '(n1-1)*b1
        ept1 = New PointF(ptLast.X + dx, ptLast.Y + dy * 2)
        ept2 = New PointF(ptsetps2(0).X, ptLast.Y + dy * 2)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, False)
        DrawBZLine(ept2, False)
        ptCoolWay = GetTextPt(ept1, ept2)
        g.DrawString("(n1-1)*b1", fnt, Brushes.Red, ptCoolWay.X - dx, ptCoolWay.Y)

        '(n2-1)*b2
        ept1 = New PointF(pt4.X, ptLast.Y + dy * 2)
        ept2 = New PointF(ptsetps(ptsetps.Length - 1).X, ptLast.Y + dy * 2)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, False)
        DrawBZLine(ept2, False)
        ptCoolWay = GetTextPt(ept1, ept2)
        g.DrawString("(n2-1)*b2", fnt, Brushes.Red, ptCoolWay.X - dx, ptCoolWay.Y)

        '画探出的引出尺寸线
        g.DrawLine(Pens.White, ptLast.X + CSng(Length / 40), ptLast.Y + CSng(Width / 40), ptLast.X + CSng(Length / 40), ptLast.Y + dy * 2 + CSng(Width / 40))
        g.DrawLine(Pens.White, pt4.X + CSng(Length / 40), pt4.Y + CSng(Width / 40), pt4.X + CSng(Length / 40), pt4.Y + dy * 4 + CSng(Width / 40))
        g.DrawString("TL2", fnt, Brushes.LightBlue, ptLast.X + CSng(Length / 40), ptLast.Y + dy * 2 + CSng(Width / 40))
        g.DrawString("TL1", fnt, Brushes.LightBlue, pt4.X + CSng(Length / 40), pt4.Y + dy * 4 + CSng(Width / 40))

        '画上1-2跨楼梯间平台板
        Dim x2 As Single, y2 As Single
        ' The first platform plan's top-left corner is seven rows below ptLast, and the plan is 2
        ' by 3 cells. Its width dimension sits one row below it and its depth dimension half a
        ' column to its right.
        x2 = ptLast.X
        y2 = ptLast.Y + dy * 7
        Dim ptdc1 As PointF
        ptdc1 = New PointF(x2, y2) '左上角点
        g.DrawRectangle(Pens.LightBlue, ptdc1.X, ptdc1.Y, dx * 2, dy * 3)

        '画上楼梯间平面图尺寸标注
        ept1 = New PointF(ptdc1.X, ptdc1.Y + dy * 4)
        ept2 = New PointF(ptdc1.X + dx * 2, ptdc1.Y + dy * 4)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, False)
        DrawBZLine(ept2, False)
        k = 21
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画上1-2跨楼梯间平面图尺寸标注
        ept1 = New PointF(ptdc1.X + dx * 2.5F, ptdc1.Y)
        ept2 = New PointF(ptdc1.X + dx * 2.5F, ptdc1.Y + dy * 3)

        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 22
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画上走道处断面不开门的TL1编号
        g.DrawLine(pen, ptdc1.X, ptdc1.Y + dy * 5, ptdc1.X + dx * 2, ptdc1.Y + dy * 5)
        ptSpan = GetTextPt(New PointF(ptdc1.X, ptdc1.Y + dy * 5), New PointF(ptdc1.X + dx * 2, ptdc1.Y + dy * 5))
        g.DrawString("TL1", fnt, Brushes.LightBlue, ptSpan.X - dx * 0.5F, ptSpan.Y)

        '画上2-5跨楼梯间平台板
        ptdc1 = New PointF(x2 + dx * (1 + 2 + 0.5F), y2) '左上角点
        g.DrawRectangle(Pens.LightBlue, ptdc1.X, ptdc1.Y, dx * 2, dy * 3)

        '画上楼梯间平面图尺寸标注
        ept1 = New PointF(ptdc1.X, ptdc1.Y + dy * 4)
        ept2 = New PointF(ptdc1.X + dx * 2, ptdc1.Y + dy * 4)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, False)
        DrawBZLine(ept2, False)
        k = 23
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画上楼梯间平面图尺寸标注
        ept1 = New PointF(ptdc1.X + dx * 2.5F, ptdc1.Y)
        ept2 = New PointF(ptdc1.X + dx * 2.5F, ptdc1.Y + dy * 3)
        g.DrawLine(Pens.White, ept1.X, ept1.Y, ept2.X, ept2.Y)
        DrawBZLine(ept1, True)
        DrawBZLine(ept2, True)
        k = 24
        tb = GetTextBox(k + 1, sizes(k))
        ptCoolWay = GetTextPt(ept1, ept2)
        tb.Location = New Point(ptCoolWay.X, ptCoolWay.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb, Nothing, Nothing, Nothing)

        '画上走道处断面不开门的TL2编号
        g.DrawLine(pen, ptdc1.X, ptdc1.Y + dy * 5, ptdc1.X + dx * 2, ptdc1.Y + dy * 5)
        ptSpan = GetTextPt(New PointF(ptdc1.X, ptdc1.Y + dy * 5), New PointF(ptdc1.X + dx * 2, ptdc1.Y + dy * 5))
        g.DrawString("TL2", fnt, Brushes.LightBlue, ptSpan.X - dx * 0.5F, ptSpan.Y)
        ' Only objects created here are disposed; the shared Pens and Brushes members are left
        ' alone.
        fnt.Dispose()
        fnt1.Dispose()
        fnt2.Dispose()
        pen.Dispose()


    End Sub

End Class
