' Draws the input diagram for a two-flight turning staircase onto the shared graphics surface g,
' and lays a text box over it for each entry of sizes. The one method first clears the panel and
' builds a grid from Length and Width around CenterPt. It then draws, in order, a plan of the
' landing and flights, a column of labelled parameter rows, a side section built from the point
' lists GetStep and GetSteptype2 return, and two beam cross-sections. Each dimension is a white
' line with DrawBZLine marks at its ends, plus a text box placed where GetTextPt puts it. At the
' end every panel control is appended to textCol.
Imports CadLib
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' sizes must hold at least 24 entries, because indices 0 through 23 are each read once. A
    ''' shorter array throws IndexOutOfRangeException partway through, after some drawing and some
    ''' boxes are already done. textCol is only appended to, so the caller's existing items stay in
    ''' it.
    ''' </summary>
    Private Sub louti114(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        ' bili is set from picWidth for the shared state; nothing below reads it.
        bili = picWidth / 4
        Dim pts() As PointF
        Dim ipen As Pen
        Dim ii As Integer, ij As Integer

        Dim ipt21, ipt22, ipt23, ipt24, ipt26 As PointF

        Dim ipt27 As PointF


        Dim x1, y1, x2, y2 As Single


        Dim xBZ, yBZ As Single
        Dim ipt16, ipt20, ipt25 As PointF

        Dim ipt28 As PointF

        Dim ipt29 As PointF
        Dim ipt30 As PointF
        Dim ipt As PointF
        Dim pt1, pt2 As PointF
        Dim bzs() As PointF, bts() As PointF
        Dim mptd As PointDouble, edpt As PointDouble
        Dim bzPtD As PointDouble
        Dim pt3, pt4, pt5 As PointF
        Dim tb As TextBox

        '开始四个点
        x1 = CenterPt.X - length / 2
        y1 = CenterPt.Y - width / 2
        '将长宽划分20等分
        x2 = length / 20
        ' VB names ignore case, so length and Length are the same parameter. Example: Length 400,
        ' Width 300 and CenterPt (200,150) give x1=0, y1=0, x2=20 and y2=15. Every later offset is
        ' a multiple of these units.
        y2 = width / 20

        ' Both clears run before any box is added, so the final loop over pnlshow.Controls sees
        ' only the boxes added by this call, and its DirectCast to TextBox depends on that.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()

        ipt21 = New PointF
        ipt22 = New PointF
        ipt = New PointF
        tb = Nothing


        ' The 5-pixel pen is used only for the thick lines under the two beam sections and is
        ' disposed at the end.
        ipen = New Pen(Color.LawnGreen, 5)


        ipt20 = New PointF
        ij = 0
        ' Font size is Width/20 - 2 converted to Integer, with a floor of 1. Width 300 gives 13,
        ' and Width 40 gives 0, which is raised to 1. fntII1 and fntII2 are one and two points
        ' larger, for row labels and the title.
        ii = (Width / 20) - 2
        If ii < 1 Then ii = 1
        Dim fntII As New Font("宋体", ii)
        Dim fntII1 As New Font("宋体", (ii + 1))
        Dim fntII2 As New Font("宋体", (ii + 2))

        ' The plan view starts here. With the example numbers, the band between the two horizontal
        ' lines spans y 20 to 60, and the loop adds lines at y 65, 80, 95, 110 and 125.
        g.DrawLine(Pens.Yellow, x1 + x2 * 2.5, y1 + x2 * 1, x1 + x2 * 4.5, y1 + x2 * 1)
        g.DrawLine(Pens.Yellow, x1 + x2 * 2.5, y1 + x2 * 3, x1 + x2 * 4.5, y1 + x2 * 3)
        For i As Integer = 3 To 7
            g.DrawLine(Pens.Yellow, x1 + x2 * 2.5, y1 + x2 * 1 + y2 * i, x1 + x2 * 4.5, y1 + x2 * 1 + y2 * i)
        Next


        g.DrawLine(Pens.Yellow, x1 + x2 * 2.5, y1 + x2 * 1, x1 + x2 * 2.5, y1 + x2 * 3)
        g.DrawLine(Pens.Yellow, x1 + x2 * 4.5, y1 + x2 * 1, x1 + x2 * 4.5, y1 + x2 * 3)
        ' i runs 2 to 5, so the cross lines sit at x1 + x2 * 4.5, 5.5, 6.5 and 7.5, which is x 90,
        ' 110, 130 and 150 in the example.
        For i As Integer = 2 To 5
            g.DrawLine(Pens.Yellow, x1 + x2 * (2.5 + i), y1 + x2 * 1, x1 + x2 * (2.5 + i), y1 + x2 * 3)
        Next

        g.DrawLine(Pens.Yellow, x1 + x2 * 2.5, y1 + x2 * 1, x1 + x2 * 2.5, y1 + x2 * 3 + y2 * 4)
        g.DrawLine(Pens.Yellow, x1 + x2 * 4.5, y1 + x2 * 1, x1 + x2 * 4.5, y1 + x2 * 3 + y2 * 4)

        g.DrawLine(Pens.Yellow, x1 + x2 * 2.5, y1 + x2 * 1, x1 + x2 * 2.5 + x2 * 5, y1 + x2 * 1)
        g.DrawLine(Pens.Yellow, x1 + x2 * 2.5, y1 + x2 * 3, x1 + x2 * 2.5 + x2 * 5, y1 + x2 * 3)

        ' The red lines are direction arrows: a shaft plus one short stroke whose offsets (5,10
        ' and -10,10) are fixed pixels, so the tips do not scale with x2.
        g.DrawLine(Pens.Red, x1 + x2 * 3.5, y1 + x2 * 3, x1 + x2 * 3.5, y1 + x2 * 3 + y2 * 4)
        g.DrawLine(Pens.Red, x1 + x2 * 3.5, y1 + x2 * 3, x1 + x2 * 3.5 + 5, y1 + x2 * 3 + 10)

        g.DrawLine(Pens.Red, x1 + x2 * 4.5, y1 + x2 * 2, x1 + x2 * 2.5 + x2 * 4, y1 + x2 * 2)
        g.DrawLine(Pens.Red, x1 + x2 * 2.5 + x2 * 4, y1 + x2 * 2, x1 + x2 * 2.5 + x2 * 4 - 10, y1 + x2 * 2 + 10)

        '平台
        ipt21 = New PointF(x1 + x2 * 2, y1 + x2 * 3 + y2 * 4)
        ipt22 = New PointF(x1 + x2 * 5, y1 + x2 * 3 + y2 * 4)
        ' This rectangle is 3*x2 wide and y2 tall. It sits at the foot of the plan's lower lines
        ' and is labelled TL1.
        g.DrawRectangle(Pens.LightBlue, ipt21.X, ipt21.Y, x2 * 3, y2)

        ipt = GetTextPt(ipt21, ipt22)
        g.DrawString("TL1", fntII, Brushes.LightBlue, ipt21.X + x2 * 2, ipt21.Y)

        ' This narrow rectangle, x2/2 wide and 3*x2 tall, stands right of the plan band and is
        ' labelled TL2 in the shared font.
        ipt21 = New PointF(x1 + x2 * 2.5 + x2 * 5, y1 + (x2 * 0.5))
        ipt22 = New PointF(x1 + x2 * 3 + x2 * 5, y1 + (x2 * 0.5))
        g.DrawRectangle(Pens.LightBlue, ipt21.X, ipt21.Y, x2 * 0.5, x2 * 3)

        ipt = GetTextPt(ipt21, ipt22)
        g.DrawString("TL2", font, Brushes.LightBlue, ipt21.X, ipt21.Y + y2 * 2)

        ipt21 = New PointF(x1 + x2 * 2, y1 + y2 * 1.5)
        ipt22 = New PointF(x1 + x2 * 7.5, y1 + y2 * 1.5)

        ipt = GetTextPt(ipt21, ipt22)
        g.DrawString("休息平台", font, Brushes.LightBlue, ipt21.X + x2 * 0.5, ipt21.Y)

        ' Each dimension follows the same steps: a white line, a DrawBZLine mark at each end
        ' (False for horizontal dimensions and True for vertical ones throughout), then a box for
        ' sizes(ij), given ij + 1, placed at GetTextPt of the two ends. Later blocks change only
        ' the endpoints and ij.
        ipt21 = New PointF(x1 + x2 * 2.5, y1 + x2 * 3 + y2 * 6)
        ipt22 = New PointF(x1 + x2 * 4.5, y1 + x2 * 3 + y2 * 6)

        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)

        DrawBZLine(ipt21, False) ' 边长
        DrawBZLine(ipt22, False) ' 边

        ij = 0
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ipt21 = New PointF(x1 + x2 * 4.5, y1 + x2 * 3 + y2 * 6)
        ipt22 = New PointF(x1 + x2 * 2.5 + x2 * 5, y1 + x2 * 3 + y2 * 6)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, False) ' 边长
        DrawBZLine(ipt22, False) ' 边

        ij = 1
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ' These vertical dimensions run at x1 + x2, left of the plan. Index 2 spans the band
        ' between y1+x2 and y1+3*x2, and index 3 continues 4*y2 below it.
        ipt21 = New PointF(x1 + x2 * 1, y1 + x2 * 1)
        ipt22 = New PointF(x1 + x2 * 1, y1 + x2 * 3)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边

        ij = 2
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ipt21 = New PointF(x1 + x2 * 1, y1 + x2 * 3)
        ipt22 = New PointF(x1 + x2 * 1, y1 + x2 * 3 + y2 * 4)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边

        ij = 3
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ' Below the title, each parameter row puts its label at x1 and its box at x1 + 5*x2 on the
        ' same Y. Rows are 1.5*y2 apart, from 14*y2 to 23*y2, and use indices 13 to 19. Passing
        ' the same point twice gives GetTextPt a zero-length segment.
        g.DrawString("转角双跑楼梯(双侧靠墙)", fntII2, Brushes.White, x1, y1 - y2 * 4)
        g.DrawString("梯段阶数n1=", fntII1, Brushes.White, x1, y1 + y2 * 14)
        ipt21 = New PointF(x1 + x2 * 5, y1 + y2 * 14)
        ipt22 = ipt21
        ij = 13
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("梯段阶数n2=", fntII1, Brushes.White, x1, y1 + y2 * 15.5)

        ipt21 = New PointF(x1 + x2 * 5, y1 + y2 * 15.5)
        ipt22 = ipt21
        ij = 14
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("板搁置长度:", fntII1, Brushes.White, x1, y1 + y2 * 17)

        ipt21 = New PointF(x1 + x2 * 5, y1 + y2 * 17)
        ipt22 = ipt21
        ij = 15
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("梁搁置长度:", fntII1, Brushes.White, x1, y1 + y2 * 18.5)

        ipt21 = New PointF(x1 + x2 * 5, y1 + y2 * 18.5)
        ipt22 = ipt21
        ij = 16
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("栏杆高度=", fntII1, Brushes.White, x1, y1 + y2 * 20)

        ipt21 = New PointF(x1 + x2 * 5, y1 + y2 * 20)
        ipt22 = ipt21
        ij = 17
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("扶手距边=", fntII1, Brushes.White, x1, y1 + y2 * 21.5)

        ipt21 = New PointF(x1 + x2 * 5, y1 + y2 * 21.5)
        ipt22 = ipt21
        ij = 18
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("踢脚高度=", fntII1, Brushes.White, x1, y1 + y2 * 23)

        ipt21 = New PointF(x1 + x2 * 5, y1 + y2 * 23)
        ipt22 = ipt21
        ij = 19
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ' The section view begins at x1 + 16*x2, y1 + 3*y2, which is (320,45) in the example. The
        ' code later reads bzs(0), 2, 3, 5, Length-3 and Length-1, so GetStep must return at least
        ' six points.
        ipt25 = New PointF(x1 + x2 * 16, y1 + y2 * 3)
        bzs = Nothing
        Call GetStep(ipt25, x2, y2, bzs, 10)
        g.DrawLines(Pens.Yellow, bzs)

        ipt21 = bzs(0)

        ' The landing slab at the first flight's start is a brown block 2*x2 wide, built from
        ' three y2 layers upward. Its top line reaches x2 past each side.
        ipt22 = New PointF(ipt21.X + (x2 * 2), ipt21.Y)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)

        For jj As Integer = 1 To 3
            g.DrawLine(Pens.Brown, ipt21.X, ipt21.Y - y2 * jj, ipt22.X, ipt21.Y - y2 * jj)
        Next
        g.DrawLine(Pens.Brown, ipt21.X, ipt21.Y, ipt21.X, ipt21.Y - y2 * 3)
        g.DrawLine(Pens.Brown, ipt22.X, ipt21.Y, ipt22.X, ipt21.Y - y2 * 3)
        g.DrawLine(Pens.Brown, ipt21.X - x2, ipt21.Y - y2 * 3, ipt22.X + x2, ipt21.Y - y2 * 3)

        ' This outline traces the first flight's underside: from the slab's right edge down y2,
        ' left 2*x2, then to y2 below bzs(Length-3), down another y2, left x2, and up to the last
        ' bzs point.
        pt1 = New PointF(ipt22.X, ipt22.Y)
        pt2 = New PointF(ipt22.X, ipt22.Y + y2)

        pt3 = New PointF(pt2.X - x2 * 2, pt2.Y)
        pt4 = New PointF(bzs(bzs.Length - 3).X, bzs(bzs.Length - 3).Y + y2)
        pt5 = New PointF(pt4.X, pt4.Y + y2)
        ipt29 = New PointF(pt5.X - x2, pt5.Y)
        ipt30 = New PointF(bzs(bzs.Length - 1).X, bzs(bzs.Length - 1).Y)
        pts = {pt1, pt2, pt3, pt4, pt5, ipt29, ipt30}
        g.DrawLines(Pens.Yellow, pts)

        ' Index 8 is a one-y2 vertical at x2 right of bzs(0). Index 4 is a one-y2 vertical ending
        ' at the last bzs point, x2 to its left.
        ipt21 = New PointF(bzs(0).X + x2, bzs(0).Y)
        ipt22 = New PointF(bzs(0).X + x2, bzs(0).Y + y2)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边

        ij = 8
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ipt21 = New PointF(bzs(bzs.Length - 1).X - x2, bzs(bzs.Length - 1).Y - y2)
        ipt22 = New PointF(bzs(bzs.Length - 1).X - x2, bzs(bzs.Length - 1).Y)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边

        ij = 4
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ' The overall heights are labelled in red text, with no box. n2*h2 runs at 11*x2 right of
        ' bzs(0), from 2*y2 below to 3*y2 above it. n1*h1 runs at 3*x2, from bzs(0) down to the
        ' last point's level.
        ipt21 = New PointF(bzs(0).X + x2 * 11, bzs(0).Y + y2 * 2)
        ipt22 = New PointF(bzs(0).X + x2 * 11, bzs(0).Y - y2 * 3)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边
        ipt = GetTextPt(ipt21, ipt22)
        g.DrawString("n2*h2", fntII, Brushes.Red, ipt.X, ipt.Y)

        ipt21 = New PointF(bzs(0).X + x2 * 3, bzs(0).Y)
        ipt22 = New PointF(bzs(0).X + x2 * 3, bzs(bzs.Length - 1).Y)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边
        ipt = GetTextPt(ipt21, ipt22)
        g.DrawString("n1*h1", fntII, Brushes.Red, ipt.X, ipt.Y)


        ' The second flight starts 5*x2 right of bzs(0) and 3*y2 up, level with the top of the
        ' first slab. bts is read at 0, 2, 3, 5 and its last index, so it needs at least six
        ' points.
        ipt28 = New PointF(bzs(0).X + x2 * 5, bzs(0).Y - y2 * 3)
        bts = Nothing
        Call GetSteptype2(ipt28, x2, y2, bts, 10)
        g.DrawLines(Pens.Yellow, bts)

        ' Unlike the first slab, this one hangs downward from the last bts point, with lines at 0
        ' to 3 y2 below it.
        ipt21 = New PointF(bts(bts.Length - 1).X, bts(bts.Length - 1).Y)
        ipt22 = New PointF(ipt21.X + (x2 * 2), ipt21.Y)

        For jj As Integer = 0 To 3
            g.DrawLine(Pens.Brown, ipt21.X, ipt21.Y + y2 * jj, ipt22.X, ipt21.Y + y2 * jj)
        Next
        g.DrawLine(Pens.Brown, ipt21.X, ipt21.Y, ipt21.X, ipt21.Y + y2 * 3)
        g.DrawLine(Pens.Brown, ipt22.X, ipt21.Y, ipt22.X, ipt21.Y + y2 * 3)
        g.DrawLine(Pens.Brown, ipt21.X - x2, ipt21.Y + y2 * 3, ipt22.X + x2, ipt21.Y + y2 * 3)

        ' ipt21 and ipt22 are equal here, so pt1 and pt2 coincide. The outline drops 3*y2 from
        ' bts(0), steps right x2 and up y2, then joins y2 below the last bts point.
        ipt21 = New PointF(bts(0).X, bts(0).Y)
        ipt22 = New PointF(ipt21.X, ipt21.Y)

        pt1 = New PointF(ipt21.X, ipt21.Y)
        pt2 = New PointF(ipt22.X, ipt22.Y)

        pt3 = New PointF(pt2.X, pt2.Y + y2 * 3)
        pt4 = New PointF(pt3.X + x2, pt3.Y)
        pt5 = New PointF(pt4.X, pt4.Y - y2)
        ipt29 = New PointF(bts(bts.Length - 1).X, bts(bts.Length - 1).Y + y2)

        pts = {pt1, pt2, pt3, pt4, pt5, ipt29}

        g.DrawLines(Pens.Yellow, pts)

        ' ipt27 shares the section origin's X and sits one y2 below the first flight's last point.
        ' The bottom run dimension and the beam sections hang off it.
        ipt27 = New PointF(ipt25.X, bzs(bzs.Length - 1).Y + y2)

        ipt21 = New PointF(bts(0).X - x2, bts(0).Y)
        ipt22 = New PointF(bts(0).X - x2, bts(0).Y + y2)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边

        ij = 12
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ' The slope mark at bzs(2) is a white line through the GetExtendPt points at 315 degrees
        ' for distances 10 and -10, in fixed pixels. A 20-pixel leader at 45 degrees carries box
        ' 7. The block after it mirrors this at bts(2) with 225 and 135 degrees for box 11.
        ipt26 = bzs(2)

        mptd = New PointDouble(ipt26.X, ipt26.Y)
        bzPtD = ComponentMath.GetExtendPt(mptd, 315, 10)
        mptd = New PointDouble(ipt26.X, ipt26.Y)
        edpt = ComponentMath.GetExtendPt(mptd, 315, -10)
        g.DrawLine(Pens.White, bzPtD.X, bzPtD.Y, edpt.X, edpt.Y)

        mptd = New PointDouble(ipt26.X, ipt26.Y)
        bzPtD = ComponentMath.GetExtendPt(mptd, 45, 20)
        g.DrawLine(Pens.White, ipt26.X, ipt26.Y, bzPtD.X, bzPtD.Y)
        ij = 7
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt21 = New PointF(bzPtD.X, bzPtD.Y)
        ipt22 = ipt21
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ipt26 = bts(2)
        mptd = New PointDouble(ipt26.X, ipt26.Y)
        bzPtD = ComponentMath.GetExtendPt(mptd, 225, 10)
        mptd = New PointDouble(ipt26.X, ipt26.Y)
        edpt = ComponentMath.GetExtendPt(mptd, 225, -10)
        g.DrawLine(Pens.White, bzPtD.X, bzPtD.Y, edpt.X, edpt.Y)

        mptd = New PointDouble(ipt26.X, ipt26.Y)
        bzPtD = ComponentMath.GetExtendPt(mptd, 135, 20)
        g.DrawLine(Pens.White, ipt26.X, ipt26.Y, bzPtD.X, bzPtD.Y)
        ij = 11
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt21 = New PointF(bzPtD.X, bzPtD.Y)
        ipt22 = ipt21
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ' The tread widths b2 (box 9 at bts(3)) and b1 (box 5 at bzs(3)) are x2-long horizontals
        ' y2 above the point. Only their start gets a DrawBZLine mark.
        ipt23 = bts(3)
        ipt21 = New PointF(ipt23.X, ipt23.Y - y2)
        ipt22 = New PointF(ipt23.X + (x2), ipt23.Y - y2)
        g.DrawLine(Pens.White, ipt21, ipt22)
        DrawBZLine(ipt21, False) ' 边长
        g.DrawString("b2=", fntII, Brushes.White, ipt23.X - x2 * 1.5, ipt23.Y - y2 * 2)
        ij = 9
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ipt23 = bzs(3)
        ipt21 = New PointF(ipt23.X, ipt23.Y - y2)
        ipt22 = New PointF(ipt23.X + (x2), ipt23.Y - y2)
        g.DrawLine(Pens.White, ipt21, ipt22)
        DrawBZLine(ipt21, False) ' 边长
        g.DrawString("b1=", fntII, Brushes.White, ipt23.X - x2 * 1.5, ipt23.Y - y2 * 2)
        ij = 5
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ' The riser heights h2 (box 10 at bts(5)) and h1 (box 6 at bzs(5)) are y2-tall verticals
        ' rising from the point. Only the upper end is marked.
        ipt24 = bts(5)
        ipt21 = New PointF(ipt24.X, ipt24.Y)
        ipt22 = New PointF(ipt24.X, ipt24.Y - y2)
        g.DrawLine(Pens.White, ipt21, ipt22)
        DrawBZLine(ipt22, True) ' 边长
        g.DrawString("h2=", fntII, Brushes.White, ipt24.X - x2 * 1.5, ipt24.Y - y2)
        ij = 10
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ipt24 = bzs(5)
        ipt21 = New PointF(ipt24.X, ipt24.Y)
        ipt22 = New PointF(ipt24.X, ipt24.Y - y2)
        g.DrawLine(Pens.White, ipt21, ipt22)
        DrawBZLine(ipt22, True) ' 边长
        g.DrawString("h1=", fntII, Brushes.White, ipt24.X - x2 * 1.5, ipt24.Y - y2)
        ij = 6
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ' The red run labels are also text only. (n1-1)*b1 spans bzs(Length-3) to bzs(0), 2*y2
        ' below ipt27. (n2-1)*b2 spans x2 right of bts(0) to the last bts point, 3*y2 above
        ' bts(0).
        ipt21 = New PointF(bzs(bzs.Length - 3).X, ipt27.Y + (y2 * 2))
        ipt22 = New PointF(bzs(0).X, ipt27.Y + (y2 * 2))
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, False) ' 边长
        DrawBZLine(ipt22, False) ' 边
        ipt = GetTextPt(ipt21, ipt22)
        g.DrawString("(n1-1)*b1", fntII, Brushes.Red, ipt.X - (x2), ipt.Y)

        ipt21 = New PointF(bts(0).X + (x2), bts(0).Y - (y2 * 3))
        ipt22 = New PointF(bts(bts.Length - 1).X, ipt21.Y)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, False) ' 边长
        DrawBZLine(ipt22, False) ' 边
        ipt = GetTextPt(ipt21, ipt22)
        g.DrawString("(n2-1)*b2", fntII, Brushes.Red, ipt.X - (x2), ipt.Y)

        ' Length and Width have not changed, so these lines reproduce the x2, y2 and ii values set
        ' at the top.
        y2 = width / 20
        x2 = length / 20

        ii = (Width / 20) - 2
        If ii < 1 Then ii = 1

        xBZ = ipt27.X - x2 * 3
        yBZ = ipt27.Y + y2 * 7
        ipt16 = New PointF(xBZ, yBZ)
        g.DrawRectangle(Pens.LightBlue, ipt16.X, ipt16.Y, x2 * 2, y2 * 3)

        ipt21 = New PointF(ipt16.X, ipt16.Y + y2 * 4)
        ipt22 = New PointF(ipt16.X + x2 * 2, ipt16.Y + y2 * 4)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, False) ' 边长
        DrawBZLine(ipt22, False) ' 边
        ij = 20
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ipt21 = New PointF(ipt16.X + x2 * 2.5, ipt16.Y)
        ipt22 = New PointF(ipt16.X + x2 * 2.5, ipt16.Y + y2 * 3)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边
        ij = 21
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        g.DrawLine(ipen, ipt16.X, ipt16.Y + y2 * 5, ipt16.X + x2 * 2, ipt16.Y + y2 * 5)

        ipt20 = GetTextPt(New PointF(ipt16.X, ipt16.Y + y2 * 5), New PointF(ipt16.X + x2 * 2, ipt16.Y + y2 * 5))
        g.DrawString("TL1", fntII, Brushes.LightBlue, ipt20.X - x2 * 0.5, ipt20.Y)

        ' The second beam section sits 3.5*x2 to the right. It repeats the same layout with boxes
        ' 22 and 23 and the label TL2.
        ipt16 = New PointF(xBZ + x2 * 3.5, yBZ)
        g.DrawRectangle(Pens.LightBlue, ipt16.X, ipt16.Y, x2 * 2, y2 * 3)

        ipt21 = New PointF(ipt16.X, ipt16.Y + y2 * 4)
        ipt22 = New PointF(ipt16.X + x2 * 2, ipt16.Y + y2 * 4)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, False) ' 边长
        DrawBZLine(ipt22, False) ' 边
        ij = 22
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        ipt21 = New PointF(ipt16.X + x2 * 2.5, ipt16.Y)
        ipt22 = New PointF(ipt16.X + x2 * 2.5, ipt16.Y + y2 * 3)
        g.DrawLine(Pens.White, ipt21.X, ipt21.Y, ipt22.X, ipt22.Y)
        DrawBZLine(ipt21, True) ' 边长
        DrawBZLine(ipt22, True) ' 边
        ij = 23
        tb = GetTextBox((ij + 1), sizes(ij))
        ipt = GetTextPt(ipt21, ipt22)
        tb.Location = New System.Drawing.Point(ipt.X, ipt.Y)
        pnlshow.Controls.Add(tb)

        g.DrawLine(ipen, ipt16.X, ipt16.Y + y2 * 5, ipt16.X + x2 * 2, ipt16.Y + y2 * 5)

        ipt20 = GetTextPt(New PointF(ipt16.X, ipt16.Y + y2 * 5), New PointF(ipt16.X + x2 * 2, ipt16.Y + y2 * 5))
        g.DrawString("TL2", fntII, Brushes.LightBlue, ipt20.X - x2 * 0.5, ipt20.Y)


        ' Boxes enter textCol in placement order, not index order: 0 to 3, 13 to 19, 8, 4, 12, 7,
        ' 11, 9, 5, 10, 6, then 20 to 23. Callers reading the collection by position get this
        ' sequence.
        If pnlshow.Controls.Count > 0 Then
            For jj As Integer = 0 To pnlshow.Controls.Count - 1
                textCol.Add(DirectCast(pnlshow.Controls.Item(jj), TextBox))
            Next
        End If

        ' Only the pen and the three fonts created here are disposed. The stock Pens and Brushes
        ' and the shared font are not owned by this method.
        ipen.Dispose()
        fntII.Dispose()
        fntII1.Dispose()
        fntII2.Dispose()

    End Sub

End Class
