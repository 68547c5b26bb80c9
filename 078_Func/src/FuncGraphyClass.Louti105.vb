' Draws an annotated sketch of a two-flight straight staircase onto the shared Graphics `g` and
' overlays one TextBox per entry of `sizes` so each dimension can be read or edited. All geometry
' is laid out on a grid whose cells are `Length / 20` wide and `Width / 20` tall, anchored at
' `CenterPt`. The routine draws a plan on the left, a stepped section built from `GetStep`,
' `GetStep1` and `GetStep` on the right, and four detail rectangles below the section. Every
' dimension line is drawn first and then gets a TextBox placed at `GetTextPt` of its two
' endpoints. Each TextBox is added both to the panel and to `textCol`.
Imports System.Drawing.Drawing2D
Imports CadLib
Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Fills `pnlshow` with TextBoxes for `sizes(0)` to `sizes(27)`, so `sizes` must hold at least
    ''' 28 entries or an index error is raised partway through drawing. Boxes are appended to
    ''' `textCol` in drawing order, not index order: 0, 2, 1, 3, 15 to 19, 10, 5, 4, 9, 13, 6, 11,
    ''' 7, 12, 8, 14, then 20 to 27. A caller reading `textCol` by position must follow that order.
    ''' </summary>
    Private Sub louti105(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        Dim unit As Double = Length / 5
        Dim smallunit As Double = unit / 4
        Dim pt1 As PointF
        Dim pt7 As PointF
        Dim pen As Pen
        Dim i, ii As Integer
        Dim lastpt As PointF
        Dim lastpt1 As PointF
        ' `startX`/`startY` put the top-left of a `Length` by `Width` frame centred on `CenterPt`;
        ' the title and the section grid extend outside that frame.
        Dim startX As Single = CenterPt.X - Length / 2
        Dim startY As Single = CenterPt.Y - Width / 2
        Dim baseX As Single
        Dim BaseY As Single
        ' Grid cell used by almost every coordinate below; for example, `Length` = 400 and `Width`
        ' = 300 give cells 20 wide by 15 tall.
        Dim smbaseX As Single = Length / 20
        Dim smbaseY As Single = Width / 20
        Dim pt2, pt3, pt4, pt5, pt6, pt8, pt9, pt10, pt11 As PointF
        Dim pf1, pf5, pf2, pf3, pf4, pf6, pf7, pf8 As PointF
        Dim pv1, pv2 As PointF
        Dim pf As Point
        Dim pts(), pts1(), pts2() As PointF

        ' The panel is emptied before any new boxes are added, so calling this again replaces the
        ' earlier boxes instead of stacking them.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()

        pt7 = New PointF
        pt1 = New PointF
        pv1 = New PointF
        Dim tb As TextBox = Nothing
        Dim textFontSize As Integer
        pen = New Pen(Color.LawnGreen, 5)
        lastpt = New PointF
        Dim sizeIndex As Integer = 0
        ' The font size follows the cell height minus 2 and is converted to Integer. `Width` = 300
        ' gives 15 - 2 = 13, while `Width` = 40 gives 0, which the next line raises to 1 so the
        ' Font constructor gets a positive size.
        textFontSize = (Width / 20) - 2
        If (textFontSize < 1) Then textFontSize = 1
        Dim smallFont As New Font("宋体", textFontSize)
        Dim labelFont As New Font("宋体", textFontSize + 1)
        Dim titleFont As New Font("宋体", textFontSize + 2)

        ' Plan view: four landing boxes, 5 cells wide and 1 cell tall, spanning grid columns 2 to
        ' 7. TL1 sits at row 0, TL2 at row 4, TL3 at row 6 and TL4 at row 10; their labels are
        ' offset 1.5 cells in from the left edge.
        pt7 = New PointF(startX + smbaseX * 2, startY)
        pt1 = New PointF(startX + smbaseX * 7, startY)

        g.DrawRectangle(Pens.LightBlue, pt7.X, pt7.Y, smbaseX * 5, smbaseY)
        pv1 = Me.GetTextPt(pt7, pt1)
        g.DrawString("TL1", smallFont, Brushes.LightBlue, pt7.X + smbaseX * 1.5, pt7.Y)

        pt7 = New PointF(startX + smbaseX * 2, startY + smbaseY * 10)
        pt1 = New PointF(startX + smbaseX * 7, startY + smbaseY * 10)
        g.DrawRectangle(Pens.LightBlue, pt7.X, pt7.Y, smbaseX * 5, smbaseY)
        pv1 = Me.GetTextPt(pt7, pt1)
        g.DrawString("TL4", smallFont, Brushes.LightBlue, pt7.X + smbaseX * 1.5, pt7.Y)

        pt7 = New PointF(startX + smbaseX * 2, startY + smbaseY * 4)
        pt1 = New PointF(startX + smbaseX * 7, startY + smbaseY * 4)
        g.DrawRectangle(Pens.LightBlue, pt7.X, pt7.Y, smbaseX * 5, smbaseY)
        pv1 = Me.GetTextPt(pt7, pt1)
        g.DrawString("TL2", smallFont, Brushes.LightBlue, pt7.X + smbaseX * 1.5, pt7.Y)

        pt7 = New PointF(startX + smbaseX * 2, startY + smbaseY * 6)
        pt1 = New PointF(startX + smbaseX * 7, startY + smbaseY * 6)
        g.DrawRectangle(Pens.LightBlue, pt7.X, pt7.Y, smbaseX * 5, smbaseY)
        pv1 = Me.GetTextPt(pt7, pt1)
        g.DrawString("TL3", smallFont, Brushes.LightBlue, pt7.X + smbaseX * 1.5, pt7.Y)

        ' The two yellow verticals at columns 2.5 and 6.5 run from row 1 to row 10, bounding the
        ' flights between the landing boxes.
        g.DrawLine(Pens.Yellow, startX + smbaseX * 2.5, startY + smbaseY, startX + smbaseX * 2.5, startY + smbaseY * 10)
        g.DrawLine(Pens.Yellow, startX + smbaseX * 6.5, startY + smbaseY, startX + smbaseX * 6.5, startY + smbaseY * 10)

        ' Tread lines fill rows 2 to 4 and rows 7 to 9, because the loop draws row `1 + ii`; rows
        ' 5 and 6 are left clear for the TL2 and TL3 boxes.
        For ii = 1 To 3

            g.DrawLine(Pens.Yellow, startX + smbaseX * 2.5, startY + smbaseY * (1 + ii), startX + smbaseX * 6.5, startY + smbaseY * (1 + ii))

        Next
        For ii = 6 To 8

            g.DrawLine(Pens.Yellow, startX + smbaseX * 2.5, startY + smbaseY * (1 + ii), startX + smbaseX * 6.5, startY + smbaseY * (1 + ii))

        Next

        ' Red direction arrows: one runs down column 3.5 from row 1 to row 4, and one runs up
        ' column 5.5 from row 7 to row 10. Each head is a single stroke of fixed 3 by 4 pixel
        ' size, so it does not scale with `Length` or `Width`.
        g.DrawLine(Pens.Red, startX + smbaseX * 3.5, startY + smbaseY, startX + smbaseX * 3.5, startY + smbaseY * 4)
        g.DrawLine(Pens.Red, startX + smbaseX * 3.5, startY + smbaseY * 4, startX + smbaseX * 3.5 + 3, startY + smbaseY * 4 - 4)

        g.DrawLine(Pens.Red, startX + smbaseX * 5.5, startY + smbaseY * 7, startX + smbaseX * 5.5, startY + smbaseY * 10)

        g.DrawLine(Pens.Red, startX + smbaseX * 5.5, startY + smbaseY * 7, startX + smbaseX * 5.5 - 3, startY + smbaseY * 7 + 4)

        ' Width dimension under the plan, spanning columns 2.5 to 6.5 at row 12, bound to
        ' `sizes(0)`.
        pt7 = New PointF(startX + smbaseX * 2.5, startY + smbaseY * 12)
        pt1 = New PointF(startX + smbaseX * 6.5, startY + smbaseY * 12)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7)
        Me.DrawBZLine(pt1)

        sizeIndex = 0
        ' The first argument passes the one-based index as text and the second passes the current
        ' value; the box is placed at the point `GetTextPt` derives from the dimension's
        ' endpoints.
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        Dim pt As PointF = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)


        ' Three vertical dimensions sit at column 1: the full run from row 1 to row 10
        ' (`sizes(2)`), the upper part from row 1 to row 4 (`sizes(1)`) and the lower part from
        ' row 7 to row 10 (`sizes(3)`). Passing True to `DrawBZLine` marks the endpoints of these
        ' vertical lines, while the horizontal dimension above calls it without the flag.
        pt7 = New PointF(startX + smbaseX, startY + smbaseY)
        pt1 = New PointF(startX + smbaseX, startY + smbaseY * 10)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 2
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        pt7 = New PointF(startX + smbaseX, startY + smbaseY)
        pt1 = New PointF(startX + smbaseX, startY + smbaseY * 4)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 1
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)


        pt7 = New PointF(startX + smbaseX, startY + smbaseY * 7)
        pt1 = New PointF(startX + smbaseX, startY + smbaseY * 10)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 3
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)


        ' The title reads "double-run straight stair (walls on both sides)" and is drawn 4 rows
        ' above the frame.
        g.DrawString("双跑直行楼梯(双边靠墙)", titleFont, Brushes.White, startX, startY - smbaseY * 4)

        ' Text parameters sit in a column below the plan, at rows 14, 16, 18, 20 and 22: step
        ' counts n1 and n2, railing height, handrail edge distance and skirting height, bound to
        ' `sizes(15)` to `sizes(19)`. Passing the same point twice lets `GetTextPt` work on a
        ' zero-length segment at column 5.
        g.DrawString("梯段阶数n1=", labelFont, Brushes.White, startX, startY + smbaseY * 14)
        pt7 = New PointF(startX + smbaseX * 5, startY + smbaseY * 14)
        pt1 = pt7
        sizeIndex = 15
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        g.DrawString("梯段阶数n2=", labelFont, Brushes.White, startX, startY + smbaseY * 16)
        pt7 = New PointF(startX + smbaseX * 5, startY + smbaseY * 16)
        pt1 = pt7
        sizeIndex = 16
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        g.DrawString("栏杆高度:", labelFont, Brushes.White, startX, startY + smbaseY * 18)
        pt7 = New PointF(startX + smbaseX * 5, startY + smbaseY * 18)
        pt1 = pt7
        sizeIndex = 17
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        g.DrawString("扶手距边:", labelFont, Brushes.White, startX, startY + smbaseY * 20)
        pt7 = New PointF(startX + smbaseX * 5, startY + smbaseY * 20)
        pt1 = pt7
        sizeIndex = 18
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        g.DrawString("踢脚高度:", labelFont, Brushes.White, startX, startY + smbaseY * 22)
        pt7 = New PointF(startX + smbaseX * 5, startY + smbaseY * 22)
        pt1 = pt7
        sizeIndex = 19
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        ' The section view starts at the right edge of the frame, at (`startX + Length`,
        ' `startY`). `GetStep` fills `pts` through its ByRef argument; later code reads `pts(1)`,
        ' `pts(2)`, `pts(3)`, `pts(5)` and the last element, so the returned array must have at
        ' least six points.
        pf5 = New PointF(startX + Length, startY)
        pts = Nothing
        GetStep(pf5, smbaseX, smbaseY, pts, 6)

        g.DrawLines(Pens.Yellow, pts)

        ' `pf1` (the second step point) is the reference used later for the TL1 leader, for the
        ' `(n2-1)*b2` span and for the column of dimensions 2 and 3 cells to its right.
        pf1 = pts(1)
        pf2 = New PointF(pf1.X + smbaseX, pf1.Y)

        ' Outline of the first landing: from one cell right of `pf1`, down 3 rows, left 1 cell, up
        ' 1 row, then to one row below the end of the first flight.
        pf3 = New PointF(pf1.X + smbaseX, pf1.Y + smbaseY * 3)
        pf4 = New PointF(pf3.X - smbaseX, pf3.Y)
        pf5 = New PointF(pf4.X, pf4.Y - smbaseY)
        pf6 = New PointF(pts(pts.Length - 1).X, pts(pts.Length - 1).Y + smbaseY)
        g.DrawLines(Pens.Yellow, New PointF() {pf2, pf3, pf4, pf5, pf6})
        pts1 = Nothing
        ' `GetStep1` continues the profile from the last point of the first flight; its output
        ' `pts1` supplies the start of the second landing and, through `pts1(0)`, the top of the
        ' `sizes(4)` dimension.
        Me.GetStep1(pts(pts.Length - 1), smbaseX, smbaseY, pts1)
        g.DrawLines(Pens.Yellow, pts1)

        ' Reusing `pf6` joins the underside of the first landing to one cell right of the end of
        ' `pts1`.
        pf2 = pf6
        pf3 = New PointF(pts1(pts1.Length - 1).X + smbaseX, pts1(pts1.Length - 1).Y)
        g.DrawLines(Pens.Yellow, New PointF() {pf2, pf3})

        pt7 = New PointF(pf3.X, pf3.Y)
        pt1 = New PointF(pf3.X, pf3.Y - smbaseY)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        ' One-row vertical dimension at that corner, bound to `sizes(10)`; `dpt` is declared here
        ' and reused later for the two red span labels.
        sizeIndex = 10
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        Dim dpt As PointF = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(dpt.X, dpt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        pts2 = Nothing

        ' The second flight starts where `pts1` ends; `pts2` must also hold at least six points,
        ' because `pts2(2)`, `pts2(3)` and `pts2(5)` are read below.
        GetStep(pts1(pts1.Length - 1), smbaseX, smbaseY, pts2, 6)
        g.DrawLines(Pens.Yellow, pts2)

        ' Outline of the second landing: it starts where the previous outline ended, goes one cell
        ' right of the second flight's end, down 1 row, left 1 cell, and back to that end point.
        pf2 = pf3
        pf3 = New PointF(pts2(pts2.Length - 1).X + smbaseX, pts2(pts2.Length - 1).Y)
        pf4 = New PointF(pf3.X, pf3.Y + smbaseY)

        pf5 = New PointF(pf4.X - smbaseX, pf4.Y)
        pf6 = New PointF(pts2(pts2.Length - 1).X, pts2(pts2.Length - 1).Y)
        g.DrawLines(Pens.Yellow, New PointF() {pf2, pf3, pf4, pf5, pf6})


        ' `lastpt` holds the end of the second flight only until the first detail rectangle is
        ' drawn, where it is reassigned.
        lastpt = pts2(pts2.Length - 1)

        ' Two vertical dimensions sit 3 cells right of `pf1`: the first flight's height from `pf1`
        ' to the end of `pts` (`sizes(5)`), and the span from `pts1(0)` to the end of `pts2`
        ' (`sizes(4)`).
        pt7 = New PointF(pf1.X + smbaseX * 3, pf1.Y)
        pt1 = New PointF(pf1.X + smbaseX * 3, pts(pts.Length - 1).Y)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 5
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        pt7 = New PointF(pf1.X + smbaseX * 3, pts1(0).Y)
        pt1 = New PointF(pf1.X + smbaseX * 3, pts2(pts2.Length - 1).Y)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 4
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        Dim bigpt, bigpt1 As PointF
        '转角

        pt7 = pts(2)
        ' Corner marker at `pts(2)`: a short white stroke joins the points
        ' `ComponentMath.GetExtendPt` returns at angle 315 with distances 10 and -10. A leader at
        ' angle 45 with distance 20 then carries the `sizes(9)` box. These offsets are fixed
        ' numbers that do not scale with the grid.
        Dim pt2222 As CadLib.PointDouble
        Dim tmppt As New CadLib.PointDouble(pt7.X, pt7.Y)
        Dim pt1111 As CadLib.PointDouble
        pt1111 = ComponentMath.GetExtendPt(tmppt, 315, 10)
        tmppt = New CadLib.PointDouble(pt7.X, pt7.Y)
        pt2222 = ComponentMath.GetExtendPt(tmppt, 315, -10)
        g.DrawLine(Pens.White, CSng(pt1111.X), CSng(pt1111.Y), CSng(pt2222.X), CSng(pt2222.Y))

        tmppt = New CadLib.PointDouble(pt7.X, pt7.Y)
        pt1111 = ComponentMath.GetExtendPt(tmppt, 45, 20)

        g.DrawLine(Pens.White, pt7.X, pt7.Y, CSng(pt1111.X), CSng(pt1111.Y))
        '标注尺寸(转角矩形长边)
        sizeIndex = 9
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        ' The leader's far end serves as both endpoints, so the box sits at `GetTextPt` of a
        ' single point.
        pt7 = New PointF(CSng(pt1111.X), CSng(pt1111.Y))
        pt1 = pt7
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        ' The same corner marker and leader, repeated at `pts2(2)` on the second flight and bound
        ' to `sizes(13)`.
        pt7 = pts2(2)
        tmppt = New CadLib.PointDouble(pt7.X, pt7.Y)
        pt1111 = ComponentMath.GetExtendPt(tmppt, 315, 10)
        tmppt = New CadLib.PointDouble(pt7.X, pt7.Y)
        pt2222 = ComponentMath.GetExtendPt(tmppt, 315, -10)
        g.DrawLine(Pens.White, CSng(pt1111.X), CSng(pt1111.Y), CSng(pt2222.X), CSng(pt2222.Y))

        tmppt = New CadLib.PointDouble(pt7.X, pt7.Y)
        pt1111 = ComponentMath.GetExtendPt(tmppt, 45, 20)

        g.DrawLine(Pens.White, pt7.X, pt7.Y, CSng(pt1111.X), CSng(pt1111.Y))
        '标注尺寸(转角矩形长边)
        sizeIndex = 13
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt7 = New PointF(CSng(pt1111.X), CSng(pt1111.Y))
        pt1 = pt7
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        ' One-row vertical dimension 2 cells right of `pf1`, bound to `sizes(6)`.
        pt7 = New PointF(pf1.X + smbaseX * 2, pf1.Y)
        pt1 = New PointF(pf1.X + smbaseX * 2, pf1.Y + smbaseY)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 6
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        ' Tread widths: a one-cell horizontal line one row above step point 3, with only its left
        ' end marked. It is labelled b1 on the second flight (`sizes(11)`) and b2 on the first
        ' (`sizes(7)`).
        bigpt = pts2(3)
        pt7 = New PointF(bigpt.X, bigpt.Y - smbaseY)
        pt1 = New PointF(bigpt.X + smbaseX, bigpt.Y - smbaseY)
        g.DrawLine(Pens.White, pt7, pt1)
        Me.DrawBZLine(pt7)
        g.DrawString("b1=", smallFont, Brushes.White, bigpt.X - smbaseX * 2, bigpt.Y - smbaseY * 2)

        sizeIndex = 11
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        bigpt = pts(3)
        pt7 = New PointF(bigpt.X, bigpt.Y - smbaseY)
        pt1 = New PointF(bigpt.X + smbaseX, bigpt.Y - smbaseY)
        g.DrawLine(Pens.White, pt7, pt1)
        Me.DrawBZLine(pt7)
        g.DrawString("b2=", smallFont, Brushes.White, bigpt.X - smbaseX * 2, bigpt.Y - smbaseY * 2)

        sizeIndex = 7
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        ' Riser heights: a one-row vertical line rising from step point 5, with only its top
        ' marked. It is labelled h1 on the second flight (`sizes(12)`) and h2 on the first
        ' (`sizes(8)`).
        bigpt1 = pts2(5)
        pt7 = New PointF(bigpt1.X, bigpt1.Y)
        pt1 = New PointF(bigpt1.X, bigpt1.Y - smbaseY)
        g.DrawLine(Pens.White, pt7, pt1)
        Me.DrawBZLine(pt1, True)
        g.DrawString("h1=", smallFont, Brushes.White, bigpt1.X - smbaseX * 2, bigpt1.Y - smbaseY)
        sizeIndex = 12
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        bigpt1 = pts(5)
        pt7 = New PointF(bigpt1.X, bigpt1.Y)
        pt1 = New PointF(bigpt1.X, bigpt1.Y - smbaseY)
        g.DrawLine(Pens.White, pt7, pt1)
        Me.DrawBZLine(pt1, True)
        g.DrawString("h2=", smallFont, Brushes.White, bigpt1.X - smbaseX * 2, bigpt1.Y - smbaseY)
        sizeIndex = 8
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)


        ' One-row dimension one cell left of the end of the second flight, bound to `sizes(14)`.
        pt7 = New PointF(lastpt.X - smbaseX, lastpt.Y - smbaseY)
        pt1 = New PointF(lastpt.X - smbaseX, lastpt.Y)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 14
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        ' Two red span labels sit 2 rows below that end point. The first runs from one cell right
        ' of it to `pts2(0)`, and the second runs from `pf1` to the end of `pts`. Each label is
        ' drawn one cell left of the midpoint from `GetTextPt` so the text sits roughly centred on
        ' the span.
        pt7 = New PointF(lastpt.X + smbaseX, lastpt.Y + smbaseY * 2)
        pt1 = New PointF(pts2(0).X, lastpt.Y + smbaseY * 2)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7)
        Me.DrawBZLine(pt1)
        dpt = Me.GetTextPt(pt7, pt1)
        g.DrawString("(n1-1)*b1", smallFont, Brushes.Red, dpt.X - smbaseX, dpt.Y)

        pt7 = New PointF(pf1.X, lastpt.Y + smbaseY * 2)
        pt1 = New PointF(pts(pts.Length - 1).X, lastpt.Y + smbaseY * 2)

        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7)
        Me.DrawBZLine(pt1)
        dpt = Me.GetTextPt(pt7, pt1)
        g.DrawString("(n2-1)*b2", smallFont, Brushes.Red, dpt.X - smbaseX, dpt.Y)


        ' The leader lines start half a cell right of and below their anchors (`Length / 40`
        ' equals half of `smbaseX`). The one at the second flight's end drops 2 rows and is tagged
        ' TL4; the one at `pf1` drops 4 rows and is tagged TL1.
        g.DrawLine(Pens.White, lastpt.X + Length / 40, lastpt.Y + Width / 40, lastpt.X + Length / 40, lastpt.Y + smbaseY * 2 + Width / 40)

        g.DrawLine(Pens.White, pf1.X + Length / 40, pf1.Y + Width / 40, pf1.X + Length / 40, pf1.Y + smbaseY * 4 + Width / 40)


        g.DrawString("TL4", smallFont, Brushes.LightBlue, lastpt.X + Length / 40, lastpt.Y + smbaseY * 2 + Width / 40)


        g.DrawString("TL1", smallFont, Brushes.LightBlue, pf1.X + Length / 40, pf1.Y + smbaseY * 4 + Width / 40)

        ' The detail row origin is captured here because `lastpt` is overwritten after each
        ' rectangle. Keeping `baseX`/`BaseY` fixed makes all four rectangles share one top edge 7
        ' rows below the second flight's end.
        baseX = lastpt.X
        BaseY = lastpt.Y + smbaseY * 7
        lastpt1 = New PointF(baseX, BaseY)

        ' Each detail rectangle is 2 cells wide and 3 rows tall. A width dimension runs one row
        ' below it, a height dimension runs half a cell to its right, and a thick green bar (the
        ' 5-pixel pen) sits at row 5 with its TL caption.
        g.DrawRectangle(Pens.LightBlue, lastpt1.X, lastpt1.Y, smbaseX * 2, smbaseY * 3)


        pt7 = New PointF(lastpt1.X, lastpt1.Y + smbaseY * 4)
        pt1 = New PointF(lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 4)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7)
        Me.DrawBZLine(pt1)
        sizeIndex = 20
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        ' Height dimension at column offset 2.5, bound to the odd index right after the width's
        ' even index (21 after 20, 23 after 22, and so on).
        pt7 = New PointF(lastpt1.X + smbaseX * 2.5, lastpt1.Y)
        pt1 = New PointF(lastpt1.X + smbaseX * 2.5, lastpt1.Y + smbaseY * 3)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 21
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)
        g.DrawLine(pen, lastpt1.X, lastpt1.Y + smbaseY * 5, lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 5)
        ' Here `lastpt` is reused as the caption anchor; the caption is then shifted half a cell
        ' left.
        lastpt = Me.GetTextPt(New PointF(lastpt1.X, lastpt1.Y + smbaseY * 5), New PointF(lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 5))
        g.DrawString("TL1", smallFont, Brushes.LightBlue, lastpt.X - smbaseX * 0.5, lastpt.Y)

        ' The rectangles are spaced 3.5 cells apart, at offsets 0, 3.5, 7 and 10.5. That leaves
        ' 1.5 cells between neighbours, enough for the height dimension at offset 2.5.
        lastpt1 = New PointF(baseX + smbaseX * 3.5, BaseY)

        g.DrawRectangle(Pens.LightBlue, lastpt1.X, lastpt1.Y, smbaseX * 2, smbaseY * 3)

        pt7 = New PointF(lastpt1.X, lastpt1.Y + smbaseY * 4)
        pt1 = New PointF(lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 4)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7)
        Me.DrawBZLine(pt1)
        sizeIndex = 22
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        pt7 = New PointF(lastpt1.X + smbaseX * 2.5, lastpt1.Y)
        pt1 = New PointF(lastpt1.X + smbaseX * 2.5, lastpt1.Y + smbaseY * 3)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 23
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)
        g.DrawLine(pen, lastpt1.X, lastpt1.Y + smbaseY * 5, lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 5)
        lastpt = Me.GetTextPt(New PointF(lastpt1.X, lastpt1.Y + smbaseY * 5), New PointF(lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 5))
        g.DrawString("TL2", smallFont, Brushes.LightBlue, lastpt.X - smbaseX * 0.5, lastpt.Y)


        ' The third detail rectangle, tagged TL3, is bound to `sizes(24)` for width and
        ' `sizes(25)` for height.
        lastpt1 = New PointF(baseX + smbaseX * 7, BaseY)
        g.DrawRectangle(Pens.LightBlue, lastpt1.X, lastpt1.Y, smbaseX * 2, smbaseY * 3)

        pt7 = New PointF(lastpt1.X, lastpt1.Y + smbaseY * 4)
        pt1 = New PointF(lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 4)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7)
        Me.DrawBZLine(pt1)
        sizeIndex = 24
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        pt7 = New PointF(lastpt1.X + smbaseX * 2.5, lastpt1.Y)
        pt1 = New PointF(lastpt1.X + smbaseX * 2.5, lastpt1.Y + smbaseY * 3)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 25
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)
        g.DrawLine(pen, lastpt1.X, lastpt1.Y + smbaseY * 5, lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 5)
        lastpt = Me.GetTextPt(New PointF(lastpt1.X, lastpt1.Y + smbaseY * 5), New PointF(lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 5))
        g.DrawString("TL3", smallFont, Brushes.LightBlue, lastpt.X - smbaseX * 0.5, lastpt.Y)

        ' The last detail rectangle, tagged TL4, is bound to `sizes(26)` and `sizes(27)`.
        lastpt1 = New PointF(baseX + smbaseX * 10.5, BaseY)
        g.DrawRectangle(Pens.LightBlue, lastpt1.X, lastpt1.Y, smbaseX * 2, smbaseY * 3)
        pt7 = New PointF(lastpt1.X, lastpt1.Y + smbaseY * 4)

        pt1 = New PointF(lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 4)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7)
        Me.DrawBZLine(pt1)


        sizeIndex = 26
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)

        pt7 = New PointF(lastpt1.X + smbaseX * 2.5, lastpt1.Y)
        pt1 = New PointF(lastpt1.X + smbaseX * 2.5, lastpt1.Y + smbaseY * 3)
        g.DrawLine(Pens.White, pt7.X, pt7.Y, pt1.X, pt1.Y)
        Me.DrawBZLine(pt7, True)
        Me.DrawBZLine(pt1, True)
        sizeIndex = 27
        tb = GetTextBox(CStr(sizeIndex + 1), CStr(sizes(sizeIndex)))
        pt = Me.GetTextPt(pt7, pt1)
        tb.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(tb)
        textCol.Add(tb)
        g.DrawLine(pen, lastpt1.X, lastpt1.Y + smbaseY * 5, lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 5)
        lastpt = Me.GetTextPt(New PointF(lastpt1.X, lastpt1.Y + smbaseY * 5), New PointF(lastpt1.X + smbaseX * 2, lastpt1.Y + smbaseY * 5))
        g.DrawString("TL4", smallFont, Brushes.LightBlue, lastpt.X - smbaseX * 0.5, lastpt.Y)
        ' Only the fonts and the green pen created in this method are disposed; the stock `Pens`
        ' and `Brushes` objects used throughout are shared and are left alone.
        smallFont.Dispose()
        labelFont.Dispose()
        titleFont.Dispose()
        pen.Dispose()


    End Sub


End Class
