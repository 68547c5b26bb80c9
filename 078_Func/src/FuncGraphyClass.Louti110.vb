' Draws a fixed schematic of a two-flight stair onto the shared Graphics g and places one editable
' TextBox per dimension value on the panel. The plan view is on the left. The section view starts
' 15 layout units to the right and is built by chaining GetSteptype2, GetStep2 and GetStep, each
' starting at the last point of the previous one. Three beam cross-section boxes sit below the
' section. Every textbox comes from GetTextBox and is positioned with GetTextPt; afterwards all
' panel controls are handed back to the caller through textCol.
Imports CadLib
Imports System.Math

Partial Public Class FuncGraphyClass

#Region "楼梯图类"

#Region "楼梯出图类"


    ''' <summary>
    ''' Needs sizes to hold at least 22 values, because indices 0 through 21 are each read once; a
    ''' shorter array throws before any text box reaches textCol. Each box gets the 1-based key
    ''' index+1 and the text of sizes(index). The drawing uses the field g and centres on CenterPt,
    ''' so both must be set before the call.
    ''' </summary>
    Private Sub louti110(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim Height As Double
        Height = Length / 5
        Dim h1 As Double
        h1 = Height / 4
        '//起始点
        Dim StartX As Single = CenterPt.X - Length / 2
        Dim StartY As Single = CenterPt.Y - Width / 2
        ' Every coordinate below is a multiple of these layout units: one twentieth of Length
        ' horizontally and of Width vertically. For example, Length 400 and Width 300 give x=20
        ' and y=15, so a position at "row 4" lies 60 pixels below StartY.
        Dim x As Single = Length / 20
        Dim y As Single = Width / 20
        ' The panel is emptied first because the loop at the end casts every control on it to
        ' TextBox. Only the boxes added here may be present when that loop runs.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim p1 As New System.Drawing.PointF
        Dim p2 As New System.Drawing.PointF
        Dim ptText As New System.Drawing.PointF
        Dim textBox As TextBox = Nothing
        Dim pen As New Pen(Color.LawnGreen, 5)
        Dim point As New System.Drawing.PointF
        Dim index As Integer = 0
        '//确定字符大小
        Dim FontSize As Integer = Width / 20 - 2
        ' Assigning the Double to an Integer rounds it, so Width 300 gives 15-2=13. A small Width
        ' such as 40 gives 0, which is raised to 1 so Font creation gets a positive size.
        If FontSize < 1 Then FontSize = 1
        Dim fontNormal As New Font("宋体", FontSize)
        Dim fontLabel As New Font("宋体", FontSize + 1)
        Dim fontTitle As New Font("宋体", FontSize + 2)

        '//楼板
        p1 = New System.Drawing.PointF(StartX + x * 2, StartY)
        ' Plan view: the three beams are drawn as rectangles 5.5x wide and one y tall at rows 0, 3
        ' and 10. Each label is placed 2x right of the rectangle's left edge.
        p2 = New System.Drawing.PointF(StartX + x * 7.5, StartY)
        g.DrawRectangle(Pens.LightBlue, p1.X, p1.Y, x * 5.5, y)
        ptText = GetTextPt(p1, p2)
        g.DrawString("TL3", fontNormal, Brushes.LightBlue, p1.X + x * 2, p1.Y)

        p1 = New System.Drawing.PointF(StartX + x * 2, StartY + y * 3)
        p2 = New System.Drawing.PointF(StartX + x * 7.5, StartY + y * 3)
        g.DrawRectangle(Pens.LightBlue, p1.X, p1.Y, x * 5.5, y)
        ptText = GetTextPt(p1, p2)
        g.DrawString("TL1", fontNormal, Brushes.LightBlue, p1.X + x * 2, p1.Y)

        p1 = New System.Drawing.PointF(StartX + x * 2, StartY + y * 10)
        p2 = New System.Drawing.PointF(StartX + x * 7, StartY + y * 10)
        g.DrawRectangle(Pens.LightBlue, p1.X, p1.Y, x * 5.5, y)
        ptText = GetTextPt(p1, p2)
        g.DrawString("TL2", fontNormal, Brushes.LightBlue, p1.X + x * 2, p1.Y)

        '//休息平台
        '//左支撑线
        g.DrawLine(Pens.White, StartX + x * 2.5, StartY + y, StartX + x * 2.5, StartY + y * 3)
        ' Together with the line above, this gives two vertical edges at 2.5x and 7x from row 1 to
        ' row 3, which bound the landing between TL3 and TL1.
        g.DrawLine(Pens.White, StartX + x * 7, StartY + y, StartX + x * 7, StartY + y * 3)
        p1 = New System.Drawing.PointF(StartX + x * 2, StartY + y * 1.5)
        p2 = New System.Drawing.PointF(StartX + x * 7.5, StartY + y * 1.5)
        ptText = GetTextPt(p1, p2)
        g.DrawString("休息平台", fontNormal, Brushes.LightBlue, p1.X + x * 0.5, p1.Y)

        '//梯段1
        g.DrawLine(Pens.Yellow, StartX + x * 2.5, StartY + y * 4, StartX + x * 2.5, StartY + y * 10)
        ' The two flights are lanes from 2.5x to 4.5x and from 5x to 7x, both running rows 4 to
        ' 10, with a 0.5x gap between them.
        g.DrawLine(Pens.Yellow, StartX + x * 4.5, StartY + y * 4, StartX + x * 4.5, StartY + y * 10)

        g.DrawLine(Pens.Yellow, StartX + x * 5, StartY + y * 4, StartX + x * 5, StartY + y * 10)
        g.DrawLine(Pens.Yellow, StartX + x * 7, StartY + y * 4, StartX + x * 7, StartY + y * 10)
        ' i from 3 to 8 puts tread lines at rows 4 through 9 in both lanes. Row 10 is already
        ' closed by the TL2 rectangle's top edge.
        For i As Integer = 3 To 8
            g.DrawLine(Pens.Yellow, StartX + x * 2.5, StartY + y * (1 + i), StartX + x * 4.5, StartY + y * (1 + i))
            g.DrawLine(Pens.Yellow, StartX + x * 5, StartY + y * (1 + i), StartX + x * 7, StartY + y * (1 + i))
        Next
        '//左右不同时起点梯面线
        g.DrawLine(Pens.Red, StartX + x * 3.5, StartY + y * 4, StartX + x * 3.5, StartY + y * 7)
        ' The arrow ticks use fixed pixel offsets (5 and 10), not x or y, so they keep the same
        ' size at any scale. The left arrow covers rows 4 to 7 and the right one (below) covers
        ' rows 7 to 10.
        g.DrawLine(Pens.Red, StartX + x * 3.5, StartY + y * 7, StartX + x * 3.5 + 5, StartY + y * 7 - 10)

        g.DrawLine(Pens.Red, StartX + x * 5.5, StartY + y * 7, StartX + x * 5.5, StartY + y * 10)
        g.DrawLine(Pens.Red, StartX + x * 5.5, StartY + y * 7, StartX + x * 5.5 - 5, StartY + y * 7 + 10)

        '//士升
        p1 = New System.Drawing.PointF(StartX + x * 2.5, StartY + y * 12)
        ' Every dimension follows the same pattern: draw the line, mark both ends with DrawBZLine,
        ' then place the box at GetTextPt of the ends. DrawBZLine is passed False for horizontal
        ' runs and True for vertical ones. This first one (index 0) spans both flights from 2.5x
        ' to 7x at row 12.
        p2 = New System.Drawing.PointF(StartX + x * 7, StartY + y * 12)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, False)
        DrawBZLine(p2, False)
        index = 0

        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)


        ' Index 1 measures the 0.5x gap between the two flights, at row 7.
        p1 = New System.Drawing.PointF(StartX + x * 4.5, StartY + y * 7)
        p2 = New System.Drawing.PointF(StartX + x * 5, StartY + y * 7)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, False)
        DrawBZLine(p2, False)
        index = 1
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        ' Index 2 is a vertical run at 1x covering rows 1 to 4, the landing depth. Index 3 below
        ' continues from row 4 to row 10 along the flight.
        p1 = New System.Drawing.PointF(StartX + x, StartY + y)
        p2 = New System.Drawing.PointF(StartX + x, StartY + y * 4)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        index = 2
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        p1 = New System.Drawing.PointF(StartX + x, StartY + y * 4)
        p2 = New System.Drawing.PointF(StartX + x, StartY + y * 10)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        index = 3
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        '//标输出注
        g.DrawString("标准双跑楼梯(类型一)", fontTitle, Brushes.White, StartX, StartY - y * 4)
        ' Label column for indices 10 to 15. Each box is set at StartX+5x on the label's row (14,
        ' 15.5, 17, 18.5, 21, 23.5). p2 equals p1, so GetTextPt is given a zero-length segment.
        g.DrawString("梯段阶数n1=", fontLabel, Brushes.White, StartX, StartY + y * 14)
        p1 = New System.Drawing.PointF(StartX + x * 5, StartY + y * 14)
        p2 = p1
        index = 10
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)


        g.DrawString("板搁置长度=", fontLabel, Brushes.White, StartX, StartY + y * 15.5)
        p1 = New System.Drawing.PointF(StartX + x * 5, StartY + y * 15.5)
        p2 = p1
        index = 11
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)


        g.DrawString("梁搁置长度=", fontLabel, Brushes.White, StartX, StartY + y * 17)
        p1 = New System.Drawing.PointF(StartX + x * 5, StartY + y * 17)
        p2 = p1
        index = 12
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        g.DrawString("扶手高度=", fontLabel, Brushes.White, StartX, StartY + y * 18.5)
        p1 = New System.Drawing.PointF(StartX + x * 5, StartY + y * 18.5)
        p2 = p1
        index = 13
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        g.DrawString("扶手距边=", fontLabel, Brushes.White, StartX, StartY + y * 21)
        p1 = New System.Drawing.PointF(StartX + x * 5, StartY + y * 21)
        p2 = p1
        index = 14
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        g.DrawString("踢脚高度=", fontLabel, Brushes.White, StartX, StartY + y * 23.5)
        p1 = New System.Drawing.PointF(StartX + x * 5, StartY + y * 23.5)
        p2 = p1
        index = 15
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        Dim gr1() As PointF = Nothing
        ' Section view: its origin is 15x right of StartX at StartY. GetSteptype2 fills gr1
        ' through its ByRef argument, so gr1 is Nothing until that call returns.
        Dim startPt As New PointF(StartX + x * 15, StartY)
        GetSteptype2(startPt, x, y, gr1, 10)
        g.DrawLines(Pens.Yellow, gr1)

        '//TL2底文字
        p1 = New System.Drawing.PointF(gr1(0).X - x, gr1(0).Y + y)
        ' The TL2 tag sits one x left of and one y below the first point of the first flight.
        p2 = New System.Drawing.PointF(p1.X, p2.Y)
        ptText = GetTextPt(p1, p2)
        g.DrawString("TL2", fontNormal, Brushes.LightBlue, p1.X, p1.Y)
        '//下平台n1*h1
        p1 = New System.Drawing.PointF(gr1(gr1.Length - 1).X + x * 5, gr1(0).Y)
        p2 = New System.Drawing.PointF(p1.X, gr1(gr1.Length - 1).Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        ptText = GetTextPt(p1, p2)
        g.DrawString("n1*h1", fontLabel, Brushes.White, ptText.X, ptText.Y)
        ' These five points trace the underside of the first flight. From the start the outline
        ' drops 3y, steps right one x, rises one y, then runs to one y below gr1's last point,
        ' giving the sloped slab a thickness of y.
        Dim p01 As New PointF(gr1(0).X, gr1(0).Y)
        Dim p02 As New PointF(gr1(0).X, gr1(0).Y + y * 3)
        Dim p03 As New PointF(p02.X + x, p02.Y)
        Dim p04 As New PointF(p03.X, p03.Y - y)
        Dim p05 As New PointF(gr1(gr1.Length - 1).X, gr1(gr1.Length - 1).Y + y)
        Dim p2s(4) As PointF
        p2s(0) = p01
        p2s(1) = p02
        p2s(2) = p03
        p2s(3) = p04
        p2s(4) = p05
        g.DrawLines(Pens.Yellow, p2s)
        Dim gr2() As PointF = Nothing
        ' The second profile starts at gr1's last point, so the two polylines join. Later code
        ' reads gr2(0), gr2(1), gr2(7) and gr2's last point, so gr2 must hold at least 8 points.
        GetStep2(gr1(gr1.Length - 1), x, y, gr2)
        g.DrawLines(Pens.Yellow, gr2)
        '//中平台文字
        p1 = New System.Drawing.PointF(gr2(1).X, gr2(1).Y)
        ' The TL3 tag is drawn at gr2(1).
        p2 = New System.Drawing.PointF(p1.X, p2.Y)
        ptText = GetTextPt(p1, p2)
        g.DrawString("TL3", fontNormal, Brushes.LightBlue, p1.X, p1.Y)
        '//梯面线
        p1 = New System.Drawing.PointF(gr2(7).X + x, gr2(7).Y)
        ' The TL1 tag sits one x right of gr2(7). Index 7, which follows, is a one-y vertical
        ' dimension one x right of gr2(0).
        p2 = New System.Drawing.PointF(p1.X, p2.Y)
        ptText = GetTextPt(p1, p2)
        g.DrawString("TL1", fontNormal, Brushes.LightBlue, p1.X, p1.Y)
        p1 = New System.Drawing.PointF(gr2(0).X + x, gr2(0).Y)
        p2 = New System.Drawing.PointF(p1.X, p1.Y + y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        index = 7
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        Dim gr3() As PointF = Nothing
        ' The third profile continues from gr2's last point. gr3 is later read at indices 2, 3 and
        ' 5, so it needs at least 6 points.
        GetStep(gr2(gr2.Length - 1), x, y, gr3, 10)
        g.DrawLines(Pens.Yellow, gr3)

        '//下平台n1*h1
        p01 = New System.Drawing.PointF(gr3(0).X, gr3(0).Y + y)
        ' This is the underside of the third profile. It runs one y below gr3's first and last
        ' points and then rises to the last point itself.
        p02 = New System.Drawing.PointF(gr3(gr3.Length - 1).X, gr3(gr3.Length - 1).Y + y)
        p03 = New System.Drawing.PointF(gr3(gr3.Length - 1).X, gr3(gr3.Length - 1).Y)
        Dim p3s(2) As PointF
        p3s(0) = p01
        p3s(1) = p02
        p3s(2) = p03
        g.DrawLines(Pens.Yellow, p3s)
        '//斜线s
        p1 = New System.Drawing.PointF(gr1(gr1.Length - 1).X + x * 5, gr1(gr1.Length - 1).Y)
        ' Index 9 shares its X with the n1*h1 line, 5x right of gr1's end. It runs from gr1's end
        ' down to gr3's end, so the two dimensions stack on one vertical.
        p2 = New System.Drawing.PointF(p1.X, gr3(gr3.Length - 1).Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        index = 9

        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        ' ptBL (gr3's last point) anchors the (n1-1)*b1 line and the section boxes. ptBR (gr3(2))
        ' anchors the tick and leader for index 6.
        Dim ptBL As PointF = gr3(gr3.Length - 1)
        Dim ptBR As PointF = gr3(2)

        ' GetExtendPt is called at angle 315 with distances 10 and -10, and the two results are
        ' joined into a tick through ptBR. A 20-unit leader at 45 then sets where the index 6 box
        ' goes. These lengths are fixed and do not scale with x or y.
        Dim p_11 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(ptBR.X, ptBR.Y), 315, 10)
        Dim p_22 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(ptBR.X, ptBR.Y), 315, -10)
        g.DrawLine(Pens.White, CSng(p_11.X), CSng(p_11.Y), CSng(p_22.X), CSng(p_22.Y))
        Dim p_33 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(ptBR.X, ptBR.Y), 45, 20)
        g.DrawLine(Pens.White, ptBR.X, ptBR.Y, CSng(p_33.X), CSng(p_33.Y))
        index = 6
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        p1 = New PointF(p_33.X, p_33.Y)
        p2 = p1
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        '//标b1,h1
        Dim ptTL As PointF = gr3(3)
        ' b1 is a horizontal run one x wide, one y above gr3(3), with only its left end marked.
        ' Its "b1=" caption is 2x left and 2y up.
        p1 = New PointF(ptTL.X, ptTL.Y - y)
        p2 = New PointF(ptTL.X + x, ptTL.Y - y)
        g.DrawLine(Pens.White, p1, p2)
        DrawBZLine(p1, False)
        g.DrawString("b1=", fontNormal, Brushes.White, ptTL.X - x * 2, ptTL.Y - y * 2)
        index = 4
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        Dim pRight0 As PointF = gr3(5)
        ' h1 is a vertical run one y tall rising from gr3(5), with only its top end marked. Its
        ' caption is 2x to the left.
        p1 = New PointF(pRight0.X, pRight0.Y)
        p2 = New PointF(pRight0.X, pRight0.Y - y)
        g.DrawLine(Pens.White, p1, p2)
        DrawBZLine(p2, True)
        g.DrawString("h1=", fontNormal, Brushes.White, pRight0.X - x * 2, pRight0.Y - y)
        index = 5
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        '//楼面
        p1 = New PointF(gr1(0).X - x * 2, gr1(0).Y)
        ' The floor block is 2x wide and 0.5y thick, placed immediately left of the section's
        ' first point. Its label uses the class-level font, not one of the fonts made in this
        ' method, and is shifted one x left of the block's bottom-edge midpoint.
        p2 = New PointF(gr1(0).X, gr1(0).Y)
        g.DrawRectangle(Pens.Brown, p1.X, p1.Y, x * 2, y * 0.5)
        p1 = New System.Drawing.PointF(gr1(0).X - x * 2, gr1(0).Y + y * 0.5)
        p2 = New System.Drawing.PointF(gr1(0).X, gr1(0).Y + y * 0.5)
        ptText = GetTextPt(p1, p2)
        g.DrawString("楼面", font, Brushes.Red, ptText.X - x, ptText.Y)
        '//标h
        p1 = New PointF(gr1(0).X - x, gr1(0).Y)
        ' Index 8 measures the floor block's 0.5y thickness on a vertical one x left of gr1(0).
        p2 = New PointF(p1.X, p1.Y + y * 0.5)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        index = 8
        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        '//(n1-1)*b1
        p1 = New PointF(gr3(gr3.Length - 1).X, ptBL.Y + y * 2)
        ' This horizontal line runs 2y below ptBL, from gr3's last X to gr2's last X. It carries
        ' only the (n1-1)*b1 text and no box.
        p2 = New PointF(gr2(gr2.Length - 1).X, ptBL.Y + y * 2)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, False)
        DrawBZLine(p2, False)
        ptText = GetTextPt(p1, p2)
        g.DrawString("(n1-1)*b1", fontNormal, Brushes.Red, ptText.X - x, ptText.Y)
        '//设置小方块
        y = Width / 20
        x = Length / 20
        FontSize = Width / 20 - 2
        If FontSize < 1 Then FontSize = 1
        ' The three beam boxes start 3x left of and 7y below ptBL, at offsets 0, 3.5x and 7x. Each
        ' box is 2x wide and 3y tall, with a width dimension one y below it and a height dimension
        ' 0.5x to its right.
        Dim StartX1 As Single = ptBL.X - x * 3
        Dim StartY1 As Single = ptBL.Y + y * 7
        Dim ptBox As New System.Drawing.PointF(StartX1, StartY1)
        g.DrawRectangle(Pens.LightBlue, ptBox.X, ptBox.Y, x * 2, y * 3)
        p1 = New System.Drawing.PointF(ptBox.X, ptBox.Y + y * 4)
        p2 = New System.Drawing.PointF(ptBox.X + x * 2, ptBox.Y + y * 4)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, False)
        DrawBZLine(p2, False)
        index = 16

        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        p1 = New PointF(ptBox.X + x * 2.5, ptBox.Y)
        p2 = New System.Drawing.PointF(ptBox.X + x * 2.5, ptBox.Y + y * 3)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        index = 17

        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        '//标tl1
        g.DrawLine(pen, ptBox.X, ptBox.Y + y * 5, ptBox.X + x * 2, ptBox.Y + y * 5)
        ' A 5-pixel green bar 2y under each box, plus the tag above it, tells which beam the box
        ' shows. Indices 16 and 17 belong to TL1, 18 and 19 to TL2, and 20 and 21 to TL3.
        point = GetTextPt(New PointF(ptBox.X, ptBox.Y + y * 5), New PointF(ptBox.X + x * 2, ptBox.Y + y * 5))
        g.DrawString("TL1", fontNormal, Brushes.LightBlue, point.X - x * 0.5, point.Y)

        ptBox = New System.Drawing.PointF(StartX1 + x * 3.5, StartY1)
        g.DrawRectangle(Pens.LightBlue, ptBox.X, ptBox.Y, x * 2, y * 3)
        p1 = New System.Drawing.PointF(ptBox.X, ptBox.Y + y * 4)
        p2 = New System.Drawing.PointF(ptBox.X + x * 2, ptBox.Y + y * 4)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, False)
        DrawBZLine(p2, False)
        index = 18

        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        p1 = New PointF(ptBox.X + x * 2.5, ptBox.Y)
        p2 = New System.Drawing.PointF(ptBox.X + x * 2.5, ptBox.Y + y * 3)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        index = 19

        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        '//标tl2
        g.DrawLine(pen, ptBox.X, ptBox.Y + y * 5, ptBox.X + x * 2, ptBox.Y + y * 5)
        point = GetTextPt(New PointF(ptBox.X, ptBox.Y + y * 5), New PointF(ptBox.X + x * 2, ptBox.Y + y * 5))
        g.DrawString("TL2", fontNormal, Brushes.LightBlue, point.X - x * 0.5, point.Y)

        ptBox = New System.Drawing.PointF(StartX1 + x * 7, StartY1)
        g.DrawRectangle(Pens.LightBlue, ptBox.X, ptBox.Y, x * 2, y * 3)
        p1 = New System.Drawing.PointF(ptBox.X, ptBox.Y + y * 4)
        p2 = New System.Drawing.PointF(ptBox.X + x * 2, ptBox.Y + y * 4)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, False)
        DrawBZLine(p2, False)
        index = 20

        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)

        p1 = New PointF(ptBox.X + x * 2.5, ptBox.Y)
        p2 = New System.Drawing.PointF(ptBox.X + x * 2.5, ptBox.Y + y * 3)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        DrawBZLine(p1, True)
        DrawBZLine(p2, True)
        index = 21

        textBox = GetTextBox(CStr(index + 1), CStr(sizes(index)))
        ptText = GetTextPt(p1, p2)
        textBox.Location = New Point(ptText.X, ptText.Y)
        pnlshow.Controls.Add(textBox)
        '//标tl3
        g.DrawLine(pen, ptBox.X, ptBox.Y + y * 5, ptBox.X + x * 2, ptBox.Y + y * 5)
        point = GetTextPt(New PointF(ptBox.X, ptBox.Y + y * 5), New PointF(ptBox.X + x * 2, ptBox.Y + y * 5))
        g.DrawString("TL3", fontNormal, Brushes.LightBlue, point.X - x * 0.5, point.Y)

        ' Controls keeps insertion order, so textCol receives the boxes in drawing order, not by
        ' index: 0-3, 10-15, 7, 9, 6, 4, 5, 8, 16-21. The boxes are appended to whatever textCol
        ' already holds.
        If pnlshow.Controls.Count > 0 Then
            For i As Integer = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(i), TextBox))
            Next

        End If

        ' Only the pen and fonts created here are disposed. The stock Pens and Brushes used above
        ' are shared objects and stay alive.
        pen.Dispose()
        fontNormal.Dispose()
        fontLabel.Dispose()
        fontTitle.Dispose()
    End Sub

#End Region
#End Region

End Class
