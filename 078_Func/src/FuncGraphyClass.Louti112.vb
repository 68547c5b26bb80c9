' Draws a fixed, dimensioned stair diagram and places editable text boxes on it, one for each
' entry of sizes, each at the dimension it belongs to. All geometry comes from CenterPt and two
' units: gh is a twentieth of Width and stepWidth is a twentieth of Length, so the picture scales
' with the size passed in. Drawing runs in this order: elevation tags and a plan sketch on the
' left, a section built from three step polylines on the right, a column of captioned fields under
' the plan, and three platform blocks under the section. Each box comes from GetTextBox, is placed
' at the point GetTextPt returns for its dimension's two ends, and is added to pnlshow. When
' drawing is done, every panel control is appended to textCol.
Imports CadLib

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Reads sizes(0) through sizes(28), each exactly once, so sizes needs at least 29 elements.
    ''' With fewer, an IndexOutOfRangeException is raised partway through, after some shapes and
    ''' boxes already exist. The numbers passed to GetTextBox are j+1, so they run from 1 to 29.
    ''' textCol is only appended to and never cleared, so reusing one collection across calls
    ''' accumulates boxes.
    ''' </summary>
    Private Sub louti112(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim i As Integer
        Dim j As Integer
        Dim idx As Integer
        Dim labelPt As PointF
        Dim ptEnd As PointF
        Dim rgf As PointF()
        Dim rgf2 As PointF()
        Dim rgfD As PointF()
        Dim rgpts As PointF()
        Dim linePen As Pen
        Dim x0 As Single
        Dim x01 As Single
        Dim y0 As Single
        Dim y01 As Single
        Dim stepWidth As Single
        Dim gh As Single
        Dim pt1 As PointF
        Dim pt2 As PointF
        Dim edge1 As PointF
        Dim edge2 As PointF
        Dim edge3 As PointF
        Dim edge4 As PointF
        Dim edge5 As PointF
        Dim edge6 As PointF
        Dim edge7 As PointF
        Dim edge8 As PointF
        Dim platformPt As PointF
        Dim ptStart As PointF
        Dim basePt As PointDouble
        Dim extPt1 As PointDouble
        Dim extPt2 As PointDouble
        Dim pt9 As PointF
        Dim pt10 As PointF
        Dim pt11 As PointF
        Dim pt12 As PointF
        Dim txtbox As TextBox
        Dim labelFont As Font
        Dim labelFont1 As Font
        Dim titleFont As Font

        b = a / 5
        c = b / 4
        ''''楼梯尺寸线
        gh = Width / 20
        ''''踏步宽度
        stepWidth = Length / 20
        ''''清空面板
        ClearPanelBoxes(pnlshow)
        ' Clearing the panel removes boxes left from an earlier drawing. The collection loop at
        ' the end depends on this, because it casts every panel control to TextBox.
        pnlshow.Controls.Clear()
        ''''初始化
        pt1 = New PointF(0, 0)
        pt2 = New PointF(0, 0)
        pt11 = New PointF(0, 0)
        txtbox = Nothing

        ' Used only for the three thick level lines under the platform blocks at the end, and
        ' disposed there.
        linePen = New Pen(Color.LawnGreen, 5)
        labelPt = New PointF(0, 0)
        j = 0
        Dim fontsize As Integer

        ' Assigning the Double result to an Integer rounds to the nearest value, and to even on
        ' .5. Width 400 gives 18. Width 50 gives 0.5, which rounds to 0 and is then clamped to 1.
        ' The three fonts step up one size each: tags, field captions and title.
        fontsize = Width / 20 - 2
        If fontsize < 1 Then
            fontsize = 1
        End If
        labelFont = New Font("宋体", fontsize)
        labelFont1 = New Font("宋体", fontsize + 1)
        titleFont = New Font("宋体", fontsize + 2)


        ' x0, y0 is the top-left corner of a Length by Width box centred on CenterPt. With Length
        ' 600 and Width 400, stepWidth is 30 and gh is 20, so x0 + stepWidth * 7.5 lies 225 pixels
        ' right of that corner.
        x0 = CenterPt.X - Length / 2
        y0 = CenterPt.Y - Width / 2
        '''''上折标高
        pt1 = New PointF(x0 + stepWidth * 2, y0)
        pt2 = New PointF(x0 + stepWidth * 7.5, y0)
        g.DrawRectangle(Pens.LightBlue, pt1.X, pt1.Y, stepWidth * 5.5, gh)
        pt11 = GetTextPt(pt1, pt2)
        g.DrawString("TL3", labelFont, Brushes.LightBlue, pt1.X + stepWidth * 2, pt1.Y)
        '''''休息平台一标高
        pt1 = New PointF(x0 + stepWidth * 2, y0 + gh * 3)
        pt2 = New PointF(x0 + stepWidth * 7.5, y0 + gh * 3)
        g.DrawRectangle(Pens.LightBlue, pt1.X, pt1.Y, stepWidth * 5.5, gh)
        pt11 = GetTextPt(pt1, pt2)
        g.DrawString("TL1", labelFont, Brushes.LightBlue, pt1.X + stepWidth * 2, pt1.Y)
        '''''下层休息平台标高
        pt1 = New PointF(x0 + stepWidth * 2, y0 + gh * 8)
        pt2 = New PointF(x0 + stepWidth * 7, y0 + gh * 8)
        g.DrawRectangle(Pens.LightBlue, pt1.X, pt1.Y, stepWidth * 5.5, gh)
        pt11 = GetTextPt(pt1, pt2)
        g.DrawString("TL2", labelFont, Brushes.LightBlue, pt1.X + stepWidth * 2, pt1.Y)
        '''''休息平台尺寸
        g.DrawLine(Pens.White, x0 + stepWidth * 2.5, y0 + gh, x0 + stepWidth * 2.5, y0 + gh * 3)
        g.DrawLine(Pens.White, x0 + stepWidth * 7, y0 + gh, x0 + stepWidth * 7, y0 + gh * 3)
        pt1 = New PointF(x0 + stepWidth * 2, y0 + gh * 1.5)
        pt2 = New PointF(x0 + stepWidth * 7.5, y0 + gh * 1.5)
        pt11 = GetTextPt(pt1, pt2)
        g.DrawString("休息平台", labelFont, Brushes.LightBlue, pt1.X + stepWidth * 0.5, pt1.Y)
        '''''辅助对话框尺寸
        g.DrawLine(Pens.Yellow, x0 + stepWidth * 2.5, y0 + gh * 4, x0 + stepWidth * 2.5, y0 + gh * 11)
        g.DrawLine(Pens.Yellow, x0 + stepWidth * 4.5, y0 + gh * 4, x0 + stepWidth * 4.5, y0 + gh * 11)
        g.DrawLine(Pens.Yellow, x0 + stepWidth * 5, y0 + gh * 4, x0 + stepWidth * 5, y0 + gh * 8)
        g.DrawLine(Pens.Yellow, x0 + stepWidth * 7, y0 + gh * 4, x0 + stepWidth * 7, y0 + gh * 8)
        ' With i from 3 to 11, the rungs fall at gh * (1 + i), giving nine rungs across the left
        ' column from gh * 4 to gh * 12. Only i = 5 and 6 also draw rungs across the right column,
        ' at gh * 6 and gh * 7.
        For i = 3 To 11
            g.DrawLine(Pens.Yellow, x0 + stepWidth * 2.5, y0 + gh * (1 + i), x0 + stepWidth * 4.5, y0 + gh * (1 + i))
            If i <= 6 And i >= 5 Then
                g.DrawLine(Pens.Yellow, x0 + stepWidth * 5, y0 + gh * (1 + i), x0 + stepWidth * 7, y0 + gh * (1 + i))
            End If
        Next
        ' Two red arrows. The first runs down the left column from gh * 4 to gh * 7 with a head
        ' stroke of +5, -10 pixels. The second runs from gh * 7 to gh * 10 in the right column
        ' with a stroke of -5, +10. The head offsets are fixed pixels, so they do not scale with
        ' Length or Width.
        g.DrawLine(Pens.Red, x0 + stepWidth * 3.5, y0 + gh * 4, x0 + stepWidth * 3.5, y0 + gh * 7)
        g.DrawLine(Pens.Red, x0 + stepWidth * 3.5, y0 + gh * 7, x0 + stepWidth * 3.5 + 5, y0 + gh * 7 - 10)
        g.DrawLine(Pens.Red, x0 + stepWidth * 5.5, y0 + gh * 7, x0 + stepWidth * 5.5, y0 + gh * 10)
        g.DrawLine(Pens.Red, x0 + stepWidth * 5.5, y0 + gh * 7, x0 + stepWidth * 5.5 - 5, y0 + gh * 7 + 10)
        ' Each dimension block follows the same pattern. It draws a white line from pt1 to pt2 and
        ' calls DrawBZLine at both ends: with True where the line is vertical and False where it
        ' is horizontal. It then places the box for sizes(j) at GetTextPt(pt1, pt2). This block
        ' spans the plan width at gh * 12.
        pt1 = New PointF(x0 + stepWidth * 2.5, y0 + gh * 12)
        pt2 = New PointF(x0 + stepWidth * 7, y0 + gh * 12)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        j = 0
        ' j is set out of order (0, 3, 2, 1, 4, 5 and so on) because it follows the sizes entry
        ' for each dimension, not the drawing order. Panel and textCol order therefore follows
        ' drawing order, not index order.
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' These two vertical dimensions sit right of the plan at 7.5 stepWidth. The one from gh *
        ' 4 to gh * 6 takes sizes(3), and the one from gh * 6 to gh * 8 takes sizes(2).
        pt1 = New PointF(x0 + stepWidth * 7.5, y0 + gh * 4)
        pt2 = New PointF(x0 + stepWidth * 7.5, y0 + gh * 6)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 3
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        pt1 = New PointF(x0 + stepWidth * 7.5, y0 + gh * 6)
        pt2 = New PointF(x0 + stepWidth * 7.5, y0 + gh * 8)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 2
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' This horizontal dimension covers the half-stepWidth gap between the two plan columns at
        ' gh * 7 and takes sizes(1).
        pt1 = New PointF(x0 + stepWidth * 4.5, y0 + gh * 7)
        pt2 = New PointF(x0 + stepWidth * 5, y0 + gh * 7)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        j = 1
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' These two vertical dimensions sit one stepWidth right of x0. The one from gh to gh * 4
        ' takes sizes(4), and the one running the left column's height from gh * 4 to gh * 11
        ' takes sizes(5).
        pt1 = New PointF(x0 + stepWidth, y0 + gh)
        pt2 = New PointF(x0 + stepWidth, y0 + gh * 4)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 4
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        pt1 = New PointF(x0 + stepWidth, y0 + gh * 4)
        pt2 = New PointF(x0 + stepWidth, y0 + gh * 11)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 5
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        '''''标题及底部文字
        g.DrawString("标准双跑楼梯(类型三)", titleFont, Brushes.White, x0, y0 - gh * 4)
        ' Seven caption rows follow, gh * 1.5 apart from gh * 14 to gh * 23, each with its box at
        ' x0 + stepWidth * 5 for sizes(16) through sizes(22). Here pt2 equals pt1, so GetTextPt
        ' receives a zero-length segment.
        g.DrawString("梯段阶数n1=", labelFont1, Brushes.White, x0, y0 + gh * 14)
        pt1 = New PointF(x0 + stepWidth * 5, y0 + gh * 14)
        pt2 = pt1
        j = 16
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        g.DrawString("梯段阶数n2=", labelFont1, Brushes.White, x0, y0 + gh * 15.5)
        pt1 = New PointF(x0 + stepWidth * 5, y0 + gh * 15.5)
        pt2 = pt1
        j = 17
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        g.DrawString("板搁置长度=", labelFont1, Brushes.White, x0, y0 + gh * 17)
        pt1 = New PointF(x0 + stepWidth * 5, y0 + gh * 17)
        pt2 = pt1
        j = 18
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        g.DrawString("梁搁置长度=", labelFont1, Brushes.White, x0, y0 + gh * 18.5)
        pt1 = New PointF(x0 + stepWidth * 5, y0 + gh * 18.5)
        pt2 = pt1
        j = 19
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        g.DrawString("扶手高度=", labelFont1, Brushes.White, x0, y0 + gh * 20)
        pt1 = New PointF(x0 + stepWidth * 5, y0 + gh * 20)
        pt2 = pt1
        j = 20
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        g.DrawString("扶手距边=", labelFont1, Brushes.White, x0, y0 + gh * 21.5)
        pt1 = New PointF(x0 + stepWidth * 5, y0 + gh * 21.5)
        pt2 = pt1
        j = 21
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        g.DrawString("踢脚高度=", labelFont1, Brushes.White, x0, y0 + gh * 23)
        pt1 = New PointF(x0 + stepWidth * 5, y0 + gh * 23)
        pt2 = pt1
        j = 22
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        '''''绘制上下层
        ptStart = New PointF(x0 + stepWidth * 14, y0)
        rgf = Nothing
        GetSteptype2(ptStart, stepWidth, gh, rgf, 6)
        g.DrawLines(Pens.Yellow, rgf)
        pt1 = New PointF(rgf(0).X - stepWidth * 4, rgf(0).Y + gh)
        pt2 = New PointF(pt1.X, pt2.Y)
        pt11 = GetTextPt(pt1, pt2)
        g.DrawString("TL2", labelFont, Brushes.LightBlue, pt1.X, pt1.Y)
        ' This vertical dimension stands 5 stepWidth right of rgf's last point and runs from
        ' rgf(0).Y to that point's Y; it takes sizes(15).
        pt1 = New PointF(rgf(rgf.Length - 1).X + stepWidth * 5, rgf(0).Y)
        pt2 = New PointF(pt1.X, rgf(rgf.Length - 1).Y)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 15
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' The outline goes up one gh from rgf(0), left one stepWidth, down three gh, then right
        ' back to rgf(0)'s X. That encloses a block one stepWidth wide and three gh tall. edge6
        ' returns to rgf(0), and the path then drops one gh and runs parallel to the flight, one
        ' gh below it, to its last point.
        edge1 = New PointF(rgf(0).X, rgf(0).Y)
        edge2 = New PointF(rgf(0).X, rgf(0).Y - gh)
        edge3 = New PointF(edge2.X - stepWidth, edge2.Y)
        edge4 = New PointF(edge3.X, edge3.Y + gh * 3)
        edge5 = New PointF(edge4.X + stepWidth, edge4.Y)
        edge6 = New PointF(edge1.X, edge1.Y)
        edge7 = New PointF(edge6.X, edge6.Y + gh)
        edge8 = New PointF(rgf(rgf.Length - 1).X, rgf(rgf.Length - 1).Y + gh)
        rgpts = New PointF() {edge1, edge2, edge3, edge4, edge5, edge6, edge7, edge8}
        g.DrawLines(Pens.Yellow, rgpts)
        rgfD = Nothing
        ' GetStep2 continues from rgf's last point into rgfD. Later reads of rgfD(0), rgfD(1) and
        ' rgfD(7) need at least eight points.
        GetStep2(rgf(rgf.Length - 1), stepWidth, gh, rgfD)
        g.DrawLines(Pens.Yellow, rgfD)
        pt1 = New PointF(rgfD(1).X, rgfD(1).Y)
        pt2 = New PointF(pt1.X, pt2.Y)
        pt11 = GetTextPt(pt1, pt2)
        ' Tags are drawn at rgfD(1) and one stepWidth right of rgfD(7).
        g.DrawString("TL3", labelFont, Brushes.LightBlue, pt1.X, pt1.Y)
        pt1 = New PointF(rgfD(7).X + stepWidth, rgfD(7).Y)
        pt2 = New PointF(pt1.X, pt2.Y)
        pt11 = GetTextPt(pt1, pt2)
        g.DrawString("TL1", labelFont, Brushes.LightBlue, pt1.X, pt1.Y)
        ' This one-gh vertical dimension starts one stepWidth right of rgfD(0) and takes sizes(9).
        pt1 = New PointF(rgfD(0).X + stepWidth, rgfD(0).Y)
        pt2 = New PointF(pt1.X, pt1.Y + gh)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 9
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        rgf2 = Nothing
        ' The third polyline, count 10, continues from rgfD's last point. The three-point path
        ' after it draws the underside: from one gh below rgf2(0), to one gh below rgf2's last
        ' point, then up to that point.
        GetStep(rgfD(rgfD.Length - 1), stepWidth, gh, rgf2, 10)
        g.DrawLines(Pens.Yellow, rgf2)
        edge1 = New PointF(rgf2(0).X, rgf2(0).Y + gh)
        edge2 = New PointF(rgf2(rgf2.Length - 1).X, rgf2(rgf2.Length - 1).Y + gh)
        edge3 = New PointF(rgf2(rgf2.Length - 1).X, rgf2(rgf2.Length - 1).Y)
        rgpts = New PointF() {edge1, edge2, edge3}
        g.DrawLines(Pens.Yellow, rgpts)
        ' This dimension shares the column of the sizes(15) dimension and starts at rgf's last Y,
        ' so the two stack end to end; it runs down to rgf2's last Y and takes sizes(14).
        pt1 = New PointF(rgf(rgf.Length - 1).X + stepWidth * 5, rgf(rgf.Length - 1).Y)
        pt2 = New PointF(pt1.X, rgf2(rgf2.Length - 1).Y)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 14
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' ptEnd is kept because it anchors both the bottom dimension and the platform row below.
        ptEnd = rgf2(rgf2.Length - 1)
        ' At rgf2(2), a short white tick is drawn through the points GetExtendPt gives for
        ' distances 10 and -10 at 315 degrees. A leader of length 20 at 45 degrees follows, and
        ' its end positions the box for sizes(8). All these lengths are fixed and do not scale.
        pt9 = rgf2(2)
        basePt = New PointDouble(pt9.X, pt9.Y)
        extPt1 = ComponentMath.GetExtendPt(basePt, 315, 10)
        basePt = New PointDouble(pt9.X, pt9.Y)
        extPt2 = ComponentMath.GetExtendPt(basePt, 315, -10)
        g.DrawLine(Pens.White, CSng(extPt1.X), CSng(extPt1.Y), CSng(extPt2.X), CSng(extPt2.Y))
        basePt = New PointDouble(pt9.X, pt9.Y)
        extPt1 = ComponentMath.GetExtendPt(basePt, 45, 20)
        g.DrawLine(Pens.White, pt9.X, pt9.Y, CSng(extPt1.X), CSng(extPt1.Y))
        j = 8
        txtbox = GetTextBox(j + 1, sizes(j))
        ' PointDouble coordinates are narrowed to Single implicitly here.
        pt1 = New PointF(extPt1.X, extPt1.Y)
        pt2 = pt1
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' This mirrors the block above at rgf(2), using angles 225 and 135, and places the box for
        ' sizes(12).
        pt9 = rgf(2)
        basePt = New PointDouble(pt9.X, pt9.Y)
        extPt1 = ComponentMath.GetExtendPt(basePt, 225, 10)
        basePt = New PointDouble(pt9.X, pt9.Y)
        extPt2 = ComponentMath.GetExtendPt(basePt, 225, -10)
        g.DrawLine(Pens.White, CSng(extPt1.X), CSng(extPt1.Y), CSng(extPt2.X), CSng(extPt2.Y))
        basePt = New PointDouble(pt9.X, pt9.Y)
        extPt1 = ComponentMath.GetExtendPt(basePt, 135, 20)
        g.DrawLine(Pens.White, pt9.X, pt9.Y, CSng(extPt1.X), CSng(extPt1.Y))
        j = 12
        txtbox = GetTextBox(j + 1, sizes(j))
        pt1 = New PointF(extPt1.X, extPt1.Y)
        pt2 = pt1
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' The b1 dimension is one stepWidth wide and sits one gh above rgf2(3). DrawBZLine marks
        ' only its start. The caption goes up and to the left of it, and the box takes sizes(6).
        pt12 = rgf2(3)
        pt1 = New PointF(pt12.X, pt12.Y - gh)
        pt2 = New PointF(pt12.X + stepWidth, pt12.Y - gh)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        g.DrawString("b1=", labelFont, Brushes.White, pt12.X - stepWidth * 1.5, pt12.Y - gh * 2)
        j = 6
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' The same layout at rgf(3) gives b2, which takes sizes(10).
        pt12 = rgf(3)
        pt1 = New PointF(pt12.X, pt12.Y - gh)
        pt2 = New PointF(pt12.X + stepWidth, pt12.Y - gh)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        g.DrawString("b2=", labelFont, Brushes.White, pt12.X - stepWidth * 1.5, pt12.Y - gh * 2)
        j = 10
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' The h1 dimension rises one gh from rgf2(5), with a mark only at its top end, and takes
        ' sizes(7). The same layout at rgf(5) gives h2, which takes sizes(11).
        pt10 = rgf2(5)
        pt1 = New PointF(pt10.X, pt10.Y)
        pt2 = New PointF(pt10.X, pt10.Y - gh)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt2, True)
        g.DrawString("h1=", labelFont, Brushes.White, pt10.X - stepWidth * 1.5, pt10.Y - gh)
        j = 7
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        pt10 = rgf(5)
        pt1 = New PointF(pt10.X, pt10.Y)
        pt2 = New PointF(pt10.X, pt10.Y - gh)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt2, True)
        g.DrawString("h2=", labelFont, Brushes.White, pt10.X - stepWidth * 1.5, pt10.Y - gh)
        j = 11
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        '''''梯段1画楼面
        pt1 = New PointF(rgf(0).X - stepWidth * 3, rgf(0).Y - gh)
        pt2 = New PointF(rgf(0).X - stepWidth * 3, rgf(0).Y - gh)
        g.DrawRectangle(Pens.Brown, pt1.X, pt1.Y, stepWidth * 2, gh * 0.5)
        pt1 = New PointF(rgf(0).X - stepWidth * 3, rgf(0).Y - gh * 0.5)
        pt2 = New PointF(rgf(0).X - stepWidth * 2, rgf(0).Y - gh * 0.5)
        pt11 = GetTextPt(pt1, pt2)
        ' This caption uses the class-level font rather than the local fonts, so the disposal at
        ' the end does not touch it.
        g.DrawString("楼面", font, Brushes.Red, pt11.X - stepWidth, pt11.Y)
        ' This vertical dimension is half a gh long, drawn through the floor block's middle, and
        ' takes sizes(13).
        pt1 = New PointF(rgf(0).X - stepWidth * 2, rgf(0).Y - gh)
        pt2 = New PointF(pt1.X, pt1.Y + gh * 0.5)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 13
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        '''''底部平台尺寸画线
        pt1 = New PointF(rgf2(rgf2.Length - 1).X, ptEnd.Y + gh * 2)
        pt2 = New PointF(rgfD(rgfD.Length - 1).X, ptEnd.Y + gh * 2)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        pt11 = GetTextPt(pt1, pt2)
        g.DrawString("(n1-1)*b1", labelFont, Brushes.Red, pt11.X - stepWidth, pt11.Y)
        pt1 = New PointF(rgf(0).X + stepWidth, rgf(0).Y - gh * 3)
        pt2 = New PointF(rgf(rgf.Length - 1).X, pt1.Y)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        pt11 = GetTextPt(pt1, pt2)
        g.DrawString("(n2-1)*b2", labelFont, Brushes.Red, pt11.X - stepWidth, pt11.Y)
        ''''绘制平台
        gh = Width / 20
        ''''踏步宽度
        stepWidth = Length / 20

        fontsize = Width / 20 - 2
        If fontsize < 1 Then
            fontsize = 1
        End If

        ' The platform row starts three stepWidth left of ptEnd and seven gh below it. Each of the
        ' three blocks is a rectangle 2 stepWidth by 3 gh, with a width dimension one gh under it,
        ' a height dimension half a stepWidth to its right, and a level line at gh * 5. With
        ' stepWidth 30, blocks begin at x01, x01 + 105 and x01 + 210. That leaves 45-pixel gaps,
        ' with each height dimension 15 pixels into its gap.
        x01 = ptEnd.X - stepWidth * 3
        y01 = ptEnd.Y + gh * 7
        platformPt = New PointF(x01, y01)
        g.DrawRectangle(Pens.LightBlue, platformPt.X, platformPt.Y, stepWidth * 2, gh * 3)
        pt1 = New PointF(platformPt.X, platformPt.Y + gh * 4)
        pt2 = New PointF(platformPt.X + stepWidth * 2, platformPt.Y + gh * 4)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        j = 23
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        ' The first block's width and height dimensions take sizes(23) and sizes(24).
        pnlshow.Controls.Add(txtbox)
        pt1 = New PointF(platformPt.X + stepWidth * 2.5, platformPt.Y)
        pt2 = New PointF(platformPt.X + stepWidth * 2.5, platformPt.Y + gh * 3)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 24
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' ''' Line
        g.DrawLine(linePen, platformPt.X, platformPt.Y + gh * 5, platformPt.X + stepWidth * 2, platformPt.Y + gh * 5)
        labelPt = GetTextPt(New PointF(platformPt.X, platformPt.Y + gh * 5), New PointF(platformPt.X + stepWidth * 2, platformPt.Y + gh * 5))
        g.DrawString("TL1", labelFont, Brushes.LightBlue, labelPt.X - stepWidth * 0.5, labelPt.Y)

        ' The second block, 3.5 stepWidth to the right, uses sizes(25) and sizes(26).
        platformPt = New PointF(x01 + stepWidth * 3.5, y01)
        g.DrawRectangle(Pens.LightBlue, platformPt.X, platformPt.Y, stepWidth * 2, gh * 3)
        pt1 = New PointF(platformPt.X, platformPt.Y + gh * 4)
        pt2 = New PointF(platformPt.X + stepWidth * 2, platformPt.Y + gh * 4)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        j = 25
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        pt1 = New PointF(platformPt.X + stepWidth * 2.5, platformPt.Y)
        pt2 = New PointF(platformPt.X + stepWidth * 2.5, platformPt.Y + gh * 3)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 26
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' ''' Line
        g.DrawLine(linePen, platformPt.X, platformPt.Y + gh * 5, platformPt.X + stepWidth * 2, platformPt.Y + gh * 5)
        labelPt = GetTextPt(New PointF(platformPt.X, platformPt.Y + gh * 5), New PointF(platformPt.X + stepWidth * 2, platformPt.Y + gh * 5))
        g.DrawString("TL2", labelFont, Brushes.LightBlue, labelPt.X - stepWidth * 0.5, labelPt.Y)

        ' The third block, 7 stepWidth to the right, uses sizes(27) and sizes(28).
        platformPt = New PointF(x01 + stepWidth * 7, y01)
        g.DrawRectangle(Pens.LightBlue, platformPt.X, platformPt.Y, stepWidth * 2, gh * 3)
        pt1 = New PointF(platformPt.X, platformPt.Y + gh * 4)
        pt2 = New PointF(platformPt.X + stepWidth * 2, platformPt.Y + gh * 4)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        j = 27
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        pt1 = New PointF(platformPt.X + stepWidth * 2.5, platformPt.Y)
        pt2 = New PointF(platformPt.X + stepWidth * 2.5, platformPt.Y + gh * 3)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 28
        txtbox = GetTextBox(j + 1, sizes(j))
        pt11 = GetTextPt(pt1, pt2)
        txtbox.Location = New Point(pt11.X, pt11.Y)
        pnlshow.Controls.Add(txtbox)
        ' ''' Line
        g.DrawLine(linePen, platformPt.X, platformPt.Y + gh * 5, platformPt.X + stepWidth * 2, platformPt.Y + gh * 5)
        labelPt = GetTextPt(New PointF(platformPt.X, platformPt.Y + gh * 5), New PointF(platformPt.X + stepWidth * 2, platformPt.Y + gh * 5))
        g.DrawString("TL3", labelFont, Brushes.LightBlue, labelPt.X - stepWidth * 0.5, labelPt.Y)

        ''''收集文本框
        If pnlshow.Controls.Count > 0 Then
            For idx = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(idx), TextBox))
            Next
        End If
        ' This disposes only the pen and fonts created here. The stock Pens and Brushes and the
        ' class-level font used for the floor caption are not disposed.
        linePen.Dispose()
        labelFont.Dispose()
        labelFont1.Dispose()
        titleFont.Dispose()

    End Sub

End Class
