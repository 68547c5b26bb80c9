' Draws the parameter sketch for a corner two-flight stair onto the class-level Graphics g and
' overlays one editable TextBox for each of the 24 values in sizes. The drawing is laid out on a
' 20 by 20 grid centred on CenterPt and has four parts: a plan of the two runs and landing at the
' top left, a column of labelled parameters below it, a side elevation of both flights on the
' right, and two beam cross-sections at the bottom. Each dimension line is paired with a box built
' by GetTextBox and positioned by GetTextPt. When drawing is finished, every box on the panel is
' appended to textCol so the caller can read the edited values back.
Imports System.Math
Imports CadLib.CadOperation
Imports CadLib
Imports CadLib.Cad
Imports SqlDB

Partial Public Class FuncGraphyClass

#Region "楼梯类"
    ''' <summary>
    ''' Caller must pass sizes with at least 24 elements, because indices 0 to 23 are each read
    ''' exactly once; fewer raises IndexOutOfRangeException partway through, after some lines and
    ''' boxes are already on screen. textCol is only appended to, never cleared, so earlier contents
    ''' remain. Length and Width are the size in pixels of the drawing area around CenterPt.
    ''' </summary>
    Private Sub louti116(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        '----初始画图----'
        Dim xleft = Cell / 4 '左边最小间距
        Dim i As Integer
        Dim j As Integer
        ' Top-left corner of a Length by Width box centred on CenterPt; with Length 400 and Width
        ' 300 it sits 200 left and 150 above the centre.
        Dim LeftTopStartPt As PointF = New PointF(CenterPt.X - Length / 2, CenterPt.Y - Width / 2)
        ' Every position below is a multiple of these grid steps; Length 400 and Width 300 give
        ' CellW 20 and CellH 15.
        Dim CellW As Single = Length / 20 '横格间段
        Dim CellH As Single = Width / 20 '纵格间段

        ' Both clears run before anything is added, so by the end the panel holds only the boxes
        ' created here, which the TextBox cast at the end relies on.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim StartPt, EndPt, ptTemp As PointF
        Dim tb As TextBox = Nothing
        Dim pen As Pen
        pen = New Pen(Color.LawnGreen, 5)

        Dim ptclass As PointF = New PointF

        j = 0
        Dim intFont As Integer
        ' Font size follows the grid height: Width 300 gives 15 - 2 = 13. Assigning to an Integer
        ' rounds, so Width 50 gives 0.5, which rounds to 0 and is then raised to the minimum of 1.
        intFont = (Width / 20) - 2
        If intFont < 1 Then intFont = 1
        ' The three fonts step up by one point each (13, 14 and 15 for Width 300) and are disposed
        ' at the end of the method.
        Dim labelFont As New Font("宋体", intFont)
        Dim labelFont1 As New Font("宋体", intFont + 1)
        Dim titleFont As New Font("宋体", intFont + 2)
        '****画楼梯****'
        '第一跑
        g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 1, LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 1)
        g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 3, LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 3)
        ' Tread lines of the first run, one CellH apart below the top strip. Their vertical offset
        ' starts from CellW * 1, so their height on screen depends on both Length and Width.
        For i = 3 To 7
            g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 1 + CellH * i, LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 1 + CellH * i)
        Next

        ' The ends of the strip that holds the turning steps, which runs from CellW * 1 to CellW *
        ' 3 down the page.
        g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 1, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 3)
        g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 1, LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 3)

        ' With i from 2 to 5 these sit at 4.5 to 7.5 CellW from the left, splitting the top strip
        ' into the second run's treads.
        For i = 2 To 5
            g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * (2.5 + i), LeftTopStartPt.Y + CellW * 1, LeftTopStartPt.X + CellW * (2.5 + i), LeftTopStartPt.Y + CellW * 3)
        Next
        ' The outer sides of the first run reach down a further 4 CellH to the landing.
        g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 1, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 3 + CellH * 4)
        g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 1, LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 3 + CellH * 4)
        g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 1, LeftTopStartPt.X + CellW * 2.5 + CellW * 5, LeftTopStartPt.Y + CellW * 1)
        g.DrawLine(Pens.Yellow, LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 3, LeftTopStartPt.X + CellW * 2.5 + CellW * 5, LeftTopStartPt.Y + CellW * 3)

        ' Red walking-direction arrows. The arrowhead ticks use fixed offsets of 5 and 10 pixels,
        ' so they do not scale with Length or Width.
        g.DrawLine(Pens.Red, LeftTopStartPt.X + CellW * 3.5, LeftTopStartPt.Y + CellW * 3, LeftTopStartPt.X + CellW * 3.5, LeftTopStartPt.Y + CellW * 3 + CellH * 4)
        g.DrawLine(Pens.Red, LeftTopStartPt.X + CellW * 3.5, LeftTopStartPt.Y + CellW * 3, LeftTopStartPt.X + CellW * 3.5 + 5, LeftTopStartPt.Y + CellW * 3 + 10)
        g.DrawLine(Pens.Red, LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 2, LeftTopStartPt.X + CellW * 2.5 + CellW * 4, LeftTopStartPt.Y + CellW * 2)
        g.DrawLine(Pens.Red, LeftTopStartPt.X + CellW * 2.5 + CellW * 4, LeftTopStartPt.Y + CellW * 2, LeftTopStartPt.X + CellW * 2.5 + CellW * 4 - 10, LeftTopStartPt.Y + CellW * 2 + 10)

        '休息平台
        StartPt = New PointF(LeftTopStartPt.X + CellW * 2, LeftTopStartPt.Y + CellW * 3 + CellH * 4)
        EndPt = New PointF(LeftTopStartPt.X + CellW * 5, LeftTopStartPt.Y + CellW * 3 + CellH * 4)
        ' The landing is 3 CellW wide and one CellH high, directly below the first run.
        g.DrawRectangle(Pens.LightBlue, StartPt.X, StartPt.Y, CellW * 3, CellH)
        ptclass = GetTextPt(StartPt, EndPt)
        g.DrawString("TL1", labelFont, Brushes.LightBlue, StartPt.X + CellW * 2, StartPt.Y)

        StartPt = New PointF(LeftTopStartPt.X + CellW * 2.5 + CellW * 5, LeftTopStartPt.Y + CellW * 0.5)
        EndPt = New PointF(LeftTopStartPt.X + CellW * 3 + CellW * 5, LeftTopStartPt.Y + CellW * 0.5)
        ' A narrow 0.5 CellW by 3 CellW rectangle beside the far end of the second run, labelled
        ' TL2.
        g.DrawRectangle(Pens.LightBlue, StartPt.X, StartPt.Y, CellW * 0.5, CellW * 3)
        ptclass = GetTextPt(StartPt, EndPt)
        ' This uses the class font member rather than the local fonts, so its size does not follow
        ' intFont.
        g.DrawString("TL2", font, Brushes.LightBlue, StartPt.X, StartPt.Y + CellH * 2)


        '画梯段尺寸标注线
        StartPt = New PointF(LeftTopStartPt.X + CellW * 2, LeftTopStartPt.Y + (CellH * 1.5))
        EndPt = New PointF(LeftTopStartPt.X + CellW * 7.5, LeftTopStartPt.Y + (CellH * 1.5))
        ptclass = GetTextPt(StartPt, EndPt)
        g.DrawString("休息平台", font, Brushes.LightBlue, StartPt.X + CellW * 0.5, StartPt.Y)

        '第一跑
        StartPt = New PointF(LeftTopStartPt.X + CellW * 2.5, LeftTopStartPt.Y + CellW * 3 + CellH * 6)
        EndPt = New PointF(LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 3 + CellH * 6)
        ' Width of the first run, edited through sizes(0). Horizontal dimensions call DrawBZLine
        ' with one argument; vertical ones below pass True.
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt)
        DrawBZLine(EndPt)
        j = 0
        ' The first argument is the 1-based parameter number (j + 1) and the second is the current
        ' value sizes(j) as text.
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        ' Point takes Integers, so the Single coordinates from GetTextPt are rounded here.
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        '第二跑
        StartPt = New PointF(LeftTopStartPt.X + CellW * 4.5, LeftTopStartPt.Y + CellW * 3 + CellH * 6)
        ' The second run's dimension continues from the end of the first one on the same baseline,
        ' edited through sizes(1).
        EndPt = New PointF(LeftTopStartPt.X + CellW * 2.5 + CellW * 5, LeftTopStartPt.Y + CellW * 3 + CellH * 6)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt)
        DrawBZLine(EndPt)
        j = 1
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)


        '画踢脚线
        '第二跑上面
        StartPt = New PointF(LeftTopStartPt.X + CellW * 7, LeftTopStartPt.Y + CellW * 0.5)
        EndPt = New PointF(LeftTopStartPt.X + CellW * 7, LeftTopStartPt.Y + CellW * 1)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        ' The upper gap is bound to sizes(3) and is added before sizes(2), so the boxes are not
        ' added to the panel in index order.
        j = 3
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        StartPt = New PointF(LeftTopStartPt.X + CellW * 7, LeftTopStartPt.Y + CellW * 3)
        EndPt = New PointF(LeftTopStartPt.X + CellW * 7, LeftTopStartPt.Y + CellW * 3.5)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        j = 2
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        '第一跑左边
        StartPt = New PointF(LeftTopStartPt.X + CellW * 1, LeftTopStartPt.Y + CellW * 1)
        ' Two vertical dimensions stacked on the left edge: CellW 1 to 3 for sizes(4), then down
        ' to the landing for sizes(5).
        EndPt = New PointF(LeftTopStartPt.X + CellW * 1, LeftTopStartPt.Y + CellW * 3)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        j = 4
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        '第一跑左边
        StartPt = New PointF(LeftTopStartPt.X + CellW * 1, LeftTopStartPt.Y + CellW * 3)
        EndPt = New PointF(LeftTopStartPt.X + CellW * 1, LeftTopStartPt.Y + CellW * 3 + CellH * 4)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        j = 5
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)


        ' The title sits 4 CellH above the drawing area. The parameter rows below are spaced 1.5
        ' CellH apart, starting 14 CellH down (22.5 px per row when CellH is 15).
        g.DrawString("转角双跑楼梯(无墙)", titleFont, Brushes.White, LeftTopStartPt.X, LeftTopStartPt.Y - CellH * 4)
        g.DrawString("梯段阶数n1=", labelFont1, Brushes.White, LeftTopStartPt.X, LeftTopStartPt.Y + CellH * 14)
        StartPt = New PointF(LeftTopStartPt.X + CellW * 5, LeftTopStartPt.Y + CellH * 14)
        ' There is no dimension line here, so StartPt and EndPt are the same point, set CellW * 5
        ' to the right of the label.
        EndPt = StartPt
        j = 15
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        g.DrawString("梯段阶数n2=", labelFont1, Brushes.White, LeftTopStartPt.X, LeftTopStartPt.Y + CellH * 15.5)
        StartPt = New PointF(LeftTopStartPt.X + CellW * 5, LeftTopStartPt.Y + CellH * 15.5)
        EndPt = StartPt
        j = 16
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("栏杆高度=", labelFont1, Brushes.White, LeftTopStartPt.X, LeftTopStartPt.Y + CellH * 17)
        StartPt = New PointF(LeftTopStartPt.X + CellW * 5, LeftTopStartPt.Y + CellH * 17)
        EndPt = StartPt
        j = 17
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("扶手距边=", labelFont1, Brushes.White, LeftTopStartPt.X, LeftTopStartPt.Y + CellH * 18.5)
        StartPt = New PointF(LeftTopStartPt.X + CellW * 5, LeftTopStartPt.Y + CellH * 18.5)
        EndPt = StartPt
        j = 18
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("踢脚高度=", labelFont1, Brushes.White, LeftTopStartPt.X, LeftTopStartPt.Y + CellH * 20)
        StartPt = New PointF(LeftTopStartPt.X + CellW * 5, LeftTopStartPt.Y + CellH * 20)
        EndPt = StartPt
        j = 19
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        '反转梯
        '第二跑
        Dim stairStartPt As PointF = New PointF(LeftTopStartPt.X + CellW * 16, LeftTopStartPt.Y + CellH * 3)
        Dim allStep() As PointF = Nothing
        ' GetStep fills allStep through its ByRef argument. The code below reads indices 0, 2, 3
        ' and 5 and also Length - 3 and Length - 1, so it needs at least six points.
        GetStep(stairStartPt, CellW, CellH, allStep, 10) '阶数

        g.DrawLines(Pens.Yellow, allStep)
        StartPt = New PointF(allStep(0).X, allStep(0).Y)
        EndPt = New PointF(StartPt.X + CellW * 2, StartPt.Y)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        ' A brown block 2 CellW wide and 3 CellH high rises from the first step point, with lines
        ' one CellH apart. The top line overhangs by one CellW on each side.
        For i = 1 To 3
            g.DrawLine(Pens.Brown, StartPt.X, StartPt.Y - CellH * i, EndPt.X, StartPt.Y - CellH * i)
        Next
        g.DrawLine(Pens.Brown, StartPt.X, StartPt.Y, StartPt.X, StartPt.Y - CellH * 3)
        g.DrawLine(Pens.Brown, EndPt.X, StartPt.Y, EndPt.X, StartPt.Y - CellH * 3)
        g.DrawLine(Pens.Brown, StartPt.X - CellW, StartPt.Y - CellH * 3, EndPt.X + CellW, StartPt.Y - CellH * 3)

        ' Outline under the first flight: down one CellH from the block's right edge, back 2
        ' CellW, across to one CellH below the third-last step point, down a further CellH, left
        ' one CellW, then to the last step point.
        Dim lx1p As PointF = New PointF(EndPt.X, EndPt.Y)
        Dim lx1p1 As PointF = New PointF(EndPt.X, EndPt.Y + CellH)
        Dim lx1p2 As PointF = New PointF(lx1p1.X - CellW * 2, lx1p1.Y)
        Dim lx1p3 As PointF = New PointF(allStep(allStep.Length - 3).X, allStep(allStep.Length - 3).Y + CellH)
        Dim lx1p4 As PointF = New PointF(lx1p3.X, lx1p3.Y + CellH)
        Dim lx1p5 As PointF = New PointF(lx1p4.X - CellW, lx1p4.Y)
        Dim lx1p6 As PointF = New PointF(allStep(allStep.Length - 1).X, allStep(allStep.Length - 1).Y)

        Dim allLines() As PointF = {lx1p, lx1p1, lx1p2, lx1p3, lx1p4, lx1p5, lx1p6}
        g.DrawLines(Pens.Yellow, allLines)

        ' Vertical dimension one CellH high, set one CellW right of the first step point, for
        ' sizes(10).
        StartPt = New PointF(allStep(0).X + CellW, allStep(0).Y)
        EndPt = New PointF(allStep(0).X + CellW, allStep(0).Y + CellH)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        j = 10
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        ' The matching dimension one CellW left of the last step point, for sizes(6).
        StartPt = New PointF(allStep(allStep.Length - 1).X - CellW, allStep(allStep.Length - 1).Y - CellH)
        EndPt = New PointF(allStep(allStep.Length - 1).X - CellW, allStep(allStep.Length - 1).Y)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        j = 6
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        ' Total height of the upper flight, from 2 CellH below to 3 CellH above the first step, 11
        ' CellW to the right. It is shown as the formula n2*h2 in red, with no box.
        StartPt = New PointF(allStep(0).X + CellW * 11, allStep(0).Y + CellH * 2)
        EndPt = New PointF(allStep(0).X + CellW * 11, allStep(0).Y - CellH * 3)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        ptclass = GetTextPt(StartPt, EndPt)
        g.DrawString("n2*h2", labelFont, Brushes.Red, ptclass.X, ptclass.Y)
        ' Total height of the lower flight, from the first to the last step point, 3 CellW right,
        ' shown as n1*h1.
        StartPt = New PointF(allStep(0).X + CellW * 3, allStep(0).Y)
        EndPt = New PointF(allStep(0).X + CellW * 3, allStep(allStep.Length - 1).Y)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        ptclass = GetTextPt(StartPt, EndPt)
        g.DrawString("n1*h1", labelFont, Brushes.Red, ptclass.X, ptclass.Y)
        '突出部分
        Dim lx2p As PointF = New PointF(allStep(0).X + CellW * 5, allStep(0).Y - CellH * 3)
        Dim allStep2() As PointF = Nothing
        GetSteptype2(lx2p, CellW, CellH, allStep2, 10) '阶数

        g.DrawLines(Pens.Yellow, allStep2)
        ' Mirror of the first block, hanging down from the last point of allStep2. This loop
        ' starts at 0, so the block's top edge is drawn as well.
        StartPt = New PointF(allStep2(allStep2.Length - 1).X, allStep2(allStep2.Length - 1).Y)
        EndPt = New PointF(StartPt.X + CellW * 2, StartPt.Y)
        For i = 0 To 3
            g.DrawLine(Pens.Brown, StartPt.X, StartPt.Y + CellH * i, EndPt.X, StartPt.Y + CellH * i)
        Next
        g.DrawLine(Pens.Brown, StartPt.X, StartPt.Y, StartPt.X, StartPt.Y + CellH * 3)
        g.DrawLine(Pens.Brown, EndPt.X, StartPt.Y, EndPt.X, StartPt.Y + CellH * 3)
        g.DrawLine(Pens.Brown, StartPt.X - CellW, StartPt.Y + CellH * 3, EndPt.X + CellW, StartPt.Y + CellH * 3)

        '画扶手
        StartPt = New PointF(allStep2(0).X, allStep2(0).Y)
        EndPt = New PointF(StartPt.X, StartPt.Y)
        Dim lx2p1 As New PointF(StartPt.X, StartPt.Y)
        Dim lx2p12 As New PointF(EndPt.X, EndPt.Y)
        Dim lx2p2 As New PointF(lx2p12.X, lx2p12.Y + CellH * 3)
        Dim lx2p3 As New PointF(lx2p2.X + CellW, lx2p2.Y)
        Dim lx2p4 As New PointF(lx2p3.X, lx2p3.Y - CellH)
        Dim lx2p5 As PointF = New PointF(allStep2(allStep2.Length - 1).X, allStep2(allStep2.Length - 1).Y + CellH)

        Dim allLinessd() As PointF = {lx2p1, lx2p12, lx2p2, lx2p3, lx2p4, lx2p5}
        g.DrawLines(Pens.Yellow, allLinessd)
        '突出位置的扶手
        Dim lx3p1 As PointF = New PointF(stairStartPt.X, allStep(allStep.Length - 1).Y + CellH)
        StartPt = New PointF(allStep2(0).X - CellW, allStep2(0).Y)
        EndPt = New PointF(allStep2(0).X - CellW, allStep2(0).Y + CellH)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        j = 14
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        '画坡度线

        Dim lx5p As PointF = allStep(2)
        Dim lx5p1 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(lx5p.X, lx5p.Y), 315, 10)
        Dim lx5p2 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(lx5p.X, lx5p.Y), 315, -10)
        g.DrawLine(Pens.White, CSng(lx5p1.X), CSng(lx5p1.Y), CSng(lx5p2.X), CSng(lx5p2.Y))

        Dim lx5p3 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(lx5p.X, lx5p.Y), 45, 20)
        g.DrawLine(Pens.White, lx5p.X, lx5p.Y, CSng(lx5p3.X), CSng(lx5p3.Y))
        j = 9
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        StartPt = New PointF(lx5p3.X, lx5p3.Y)
        EndPt = StartPt
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        ' Same marker on the second flight with 225 and 135 degrees instead of 315 and 45,
        ' mirroring it about the vertical because this flight runs the other way.
        lx5p = allStep2(2)
        lx5p1 = ComponentMath.GetExtendPt(New PointDouble(lx5p.X, lx5p.Y), 225, 10)
        lx5p2 = ComponentMath.GetExtendPt(New PointDouble(lx5p.X, lx5p.Y), 225, -10)
        g.DrawLine(Pens.White, CSng(lx5p1.X), CSng(lx5p1.Y), CSng(lx5p2.X), CSng(lx5p2.Y))

        lx5p3 = ComponentMath.GetExtendPt(New PointDouble(lx5p.X, lx5p.Y), 135, 20)
        g.DrawLine(Pens.White, lx5p.X, lx5p.Y, CSng(lx5p3.X), CSng(lx5p3.Y))
        j = 13
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        StartPt = New PointF(lx5p3.X, lx5p3.Y)
        EndPt = StartPt
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        '画踢脚线b2
        Dim lx6p As PointF = allStep2(3)
        StartPt = New PointF(lx6p.X, lx6p.Y - CellH)
        EndPt = New PointF(lx6p.X + CellW, lx6p.Y - CellH)
        g.DrawLine(Pens.White, StartPt, EndPt)
        DrawBZLine(StartPt)
        g.DrawString("b2=", labelFont, Brushes.White, lx6p.X - CellW * 1.5, lx6p.Y - CellH * 2)
        j = 11
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        '踢脚线b1
        lx6p = allStep(3)
        StartPt = New PointF(lx6p.X, lx6p.Y - CellH)
        EndPt = New PointF(lx6p.X + CellW, lx6p.Y - CellH)
        g.DrawLine(Pens.White, StartPt, EndPt)
        DrawBZLine(StartPt)
        g.DrawString("b1=", labelFont, Brushes.White, lx6p.X - CellW * 1.5, lx6p.Y - CellH * 2)
        j = 7
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        '标注梯段高h2
        Dim lx7p As PointF = allStep2(5)
        StartPt = New PointF(lx7p.X, lx7p.Y)
        EndPt = New PointF(lx7p.X, lx7p.Y - CellH)
        g.DrawLine(Pens.White, StartPt, EndPt)
        DrawBZLine(EndPt, True)
        g.DrawString("h2=", labelFont, Brushes.White, lx7p.X - CellW * 1.5, lx7p.Y - CellH)
        j = 12
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        '标注梯段高h1
        lx7p = allStep(5)
        StartPt = New PointF(lx7p.X, lx7p.Y)
        EndPt = New PointF(lx7p.X, lx7p.Y - CellH)
        g.DrawLine(Pens.White, StartPt, EndPt)
        DrawBZLine(EndPt, True)
        g.DrawString("h1=", labelFont, Brushes.White, lx7p.X - CellW * 1.5, lx7p.Y - CellH)
        j = 8
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        '---标注显示，梯段宽b-----'
        StartPt = New PointF(allStep(allStep.Length - 3).X, lx3p1.Y + CellH * 2)
        EndPt = New PointF(allStep(0).X, lx3p1.Y + CellH * 2)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt)
        DrawBZLine(EndPt)
        ptclass = GetTextPt(StartPt, EndPt)
        g.DrawString("(n1-1)*b1", labelFont, Brushes.Red, ptclass.X - CellW, ptclass.Y)

        ' Horizontal run of the second flight at the height of the brown block's top, from one
        ' CellW right of its first point to its last point.
        StartPt = New PointF(allStep2(0).X + CellW, allStep2(0).Y - CellH * 3)
        EndPt = New PointF(allStep2(allStep2.Length - 1).X, StartPt.Y)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt)
        DrawBZLine(EndPt)
        ptclass = GetTextPt(StartPt, EndPt)
        g.DrawString("(n2-1)*b2", labelFont, Brushes.Red, ptclass.X - CellW, ptclass.Y)

        '---latheight---'
        CellH = Width / 20
        CellW = Length / 20
        intFont = (Width / 20) - 2
        If intFont < 1 Then intFont = 1
        '重定义休息平台的top
        Dim latox As Single = lx3p1.X - CellW * 3
        Dim latoy As Single = lx3p1.Y + CellH * 7
        Dim latop As New PointF(latox, latoy)

        ' Section of TL1, 2 CellW by 3 CellH, with its width bound to sizes(20) one CellH below it
        ' and its height to sizes(21) half a CellW to its right.
        g.DrawRectangle(Pens.LightBlue, latop.X, latop.Y, CellW * 2, CellH * 3)
        StartPt = New PointF(latop.X, latop.Y + CellH * 4)
        EndPt = New PointF(latop.X + CellW * 2, latop.Y + CellH * 4)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt)
        DrawBZLine(EndPt)
        j = 20
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        StartPt = New PointF(latop.X + CellW * 2.5, latop.Y)
        EndPt = New PointF(latop.X + CellW * 2.5, latop.Y + CellH * 3)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        j = 21
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)
        ' The 5-pixel LawnGreen pen draws a bar 5 CellH below the section's top edge, with the
        ' beam name centred on it.
        g.DrawLine(pen, latop.X, latop.Y + CellH * 5, latop.X + CellW * 2, latop.Y + CellH * 5)
        ptTemp = GetTextPt(New PointF(latop.X, latop.Y + CellH * 5), New PointF(latop.X + CellW * 2, latop.Y + CellH * 5))
        g.DrawString("TL1", labelFont, Brushes.LightBlue, ptTemp.X - CellW * 0.5, ptTemp.Y)


        ' The TL2 section is 3.5 CellW to the right: the 2 CellW of the first section, its height
        ' dimension at 2.5, and a gap. Its width and height are bound to sizes(22) and sizes(23).
        latop = New PointF(latox + CellW * 3.5, latoy)
        g.DrawRectangle(Pens.LightBlue, latop.X, latop.Y, CellW * 2, CellH * 3)
        StartPt = New PointF(latop.X, latop.Y + CellH * 4)
        EndPt = New PointF(latop.X + CellW * 2, latop.Y + CellH * 4)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt)
        DrawBZLine(EndPt)
        j = 22
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        StartPt = New PointF(latop.X + CellW * 2.5, latop.Y)
        EndPt = New PointF(latop.X + CellW * 2.5, latop.Y + CellH * 3)
        g.DrawLine(Pens.White, StartPt.X, StartPt.Y, EndPt.X, EndPt.Y)
        DrawBZLine(StartPt, True)
        DrawBZLine(EndPt, True)
        j = 23
        tb = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptclass = GetTextPt(StartPt, EndPt)
        tb.Location = New Point(ptclass.X, ptclass.Y)
        pnlshow.Controls.Add(tb)

        g.DrawLine(pen, latop.X, latop.Y + CellH * 5, latop.X + CellW * 2, latop.Y + CellH * 5)
        ptTemp = GetTextPt(New PointF(latop.X, latop.Y + CellH * 5), New PointF(latop.X + CellW * 2, latop.Y + CellH * 5))
        g.DrawString("TL2", labelFont, Brushes.LightBlue, ptTemp.X - CellW * 0.5, ptTemp.Y)


        ' The panel holds the 24 boxes in the order they were added (0, 1, 3, 2, 4, 5, 15 and
        ' onward), not by sizes index, so positions in textCol do not equal j.
        If pnlshow.Controls.Count > 0 Then
            For i = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls.Item(i), TextBox))
            Next
        End If
        ' Only the pen and fonts created here are disposed; the stock Pens and Brushes objects
        ' belong to the framework.
        pen.Dispose()
        labelFont.Dispose()
        labelFont1.Dispose()
        titleFont.Dispose()

    End Sub
#End Region


End Class
