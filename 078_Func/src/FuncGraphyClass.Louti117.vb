' Draws a labelled diagram of a three-flight turning staircase and places an input text box beside
' each dimension so the user can type values. All positions come from CenterPt and from Length and
' Width cut into twentieths, so the whole figure scales with those two arguments. Each dimension
' pairs a drawn white line, marked at its ends by DrawBZLine, with a text box from GetTextBox
' placed at GetTextPt's result. The boxes are added to the panel as they are made and then copied
' into the caller's collection in that order. The panel is emptied first, so the final copy sees
' only these boxes.
Partial Public Class FuncGraphyClass


    ''' <summary>
    ''' Draws everything in one pass. sizes must hold at least 31 entries, because indices 0 through
    ''' 30 are each read once. A shorter array throws IndexOutOfRangeException partway through,
    ''' after some boxes are already on the panel. Length and Width set the scale, and textCol
    ''' receives the created boxes.
    ''' </summary>
    Private Sub louti117(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)
        c = b / 4
        Dim ptLines As PointF()
        ' The origin sits one full Length left of the centre and half a Width above it. For
        ' example, CenterPt (500, 300) with Length 400 and Width 200 gives startX 100 and startY
        ' 200.
        Dim startX As Single = CSng(CenterPt.X - Length)
        Dim ptnX As Single
        Dim startY As Single = CSng(CenterPt.Y - Width / 2)
        Dim ptnY As Single
        ' The horizontal unit is a twentieth of Length. Length 400 gives unitL 20, so the flights
        ' anchored at 15, 25 and 35 units start 300, 500 and 700 pixels right of startX.
        Dim unitL As Single = CSng(Length / 20)
        Dim expt0, expt01, expt02, expt03, expt04, expt05, expt06, expt07 As PointF
        Dim eptb, htpt4, epta1, ptn1 As PointF
        Dim eptbext, eptbext2 As CadLib.PointDouble
        ' The vertical unit for step spacing is a twentieth of Width. Width 200 gives unitW 10.
        Dim unitW As Single = CSng(Width / 20)
        ' After this the panel holds only the boxes added below, which the final loop relies on
        ' when it casts every control to TextBox.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim pt1 As New PointF
        Dim pt2 As New PointF
        Dim pt As New PointF
        Dim txt As TextBox = Nothing
        Dim tlPen As New Pen(Color.LawnGreen, 5)
        Dim textPt As New PointF
        Dim mypara As Integer = 0
        ' Font size follows Width. Width 200 gives CInt(10 - 2) = 8, while a narrow Width such as
        ' 40 gives 0. That is clamped to 1 because Font rejects a size that is not positive.
        Dim fontSize As Integer = CInt(Width / 20 - 2)
        If fontSize < 1 Then
            fontSize = 1
        End If
        ' Three fonts one point apart, used for labels, the parameter list and the title.
        Dim labelFont As New Font("宋体", fontSize)
        Dim labelFont1 As New Font("宋体", fontSize + 1)
        Dim titleFont As New Font("宋体", fontSize + 2)

        '第一梯段
        g.DrawLine(Pens.Yellow, startX + unitL * 2.5F, startY + unitL * 1, startX + unitL * 4.5F, startY + unitL * 1)
        g.DrawLine(Pens.Yellow, startX + unitL * 2.5F, startY + unitL * 3, startX + unitL * 4.5F, startY + unitL * 3)
        ' Five step lines, from 3 to 7 unitW below the box's top edge, across the left part.
        For stepNo As Integer = 3 To 7
            g.DrawLine(Pens.Yellow, startX + unitL * 2.5F, startY + unitL * 1 + unitW * stepNo, startX + unitL * 4.5F, startY + unitL * 1 + unitW * stepNo)
        Next
        g.DrawLine(Pens.Yellow, startX + unitL * 2.5F, startY + unitL * 1, startX + unitL * 2.5F, startY + unitL * 3)
        g.DrawLine(Pens.Yellow, startX + unitL * 4.5F, startY + unitL * 1, startX + unitL * 4.5F, startY + unitL * 3)
        ' Vertical divisions at 2.5 + stepNo units, so stepNo 2 gives 4.5 and stepNo 5 gives 7.5,
        ' splitting the top box between the two parts.
        For stepNo As Integer = 2 To 5
            g.DrawLine(Pens.Yellow, startX + unitL * CSng(2.5 + stepNo), startY + unitL * 1, startX + unitL * CSng(2.5 + stepNo), startY + unitL * 3)
        Next
        g.DrawLine(Pens.Yellow, startX + unitL * 2.5F, startY + unitL * 1, startX + unitL * 2.5F, startY + unitL * 3 + unitW * 4)
        g.DrawLine(Pens.Yellow, startX + unitL * 4.5F, startY + unitL * 1, startX + unitL * 4.5F, startY + unitL * 3 + unitW * 4)
        g.DrawLine(Pens.Yellow, startX + unitL * 2.5F, startY + unitL * 1, startX + unitL * 2.5F + unitL * 5, startY + unitL * 1)
        g.DrawLine(Pens.Yellow, startX + unitL * 2.5F, startY + unitL * 3, startX + unitL * 2.5F + unitL * 5, startY + unitL * 3)
        ' The right part repeats the left one, but its side lines run 6 unitW below the box
        ' instead of 4.
        g.DrawLine(Pens.Yellow, startX + unitL * 7.5F, startY + unitL * 1, startX + unitL * 9.5F, startY + unitL * 1)
        g.DrawLine(Pens.Yellow, startX + unitL * 7.5F, startY + unitL * 3, startX + unitL * 9.5F, startY + unitL * 3)
        g.DrawLine(Pens.Yellow, startX + unitL * 7.5F, startY + unitL * 1, startX + unitL * 7.5F, startY + unitL * 3 + unitW * 6)
        g.DrawLine(Pens.Yellow, startX + unitL * 9.5F, startY + unitL * 1, startX + unitL * 9.5F, startY + unitL * 3 + unitW * 6)
        ' Seven step lines, from 3 to 9 unitW down, matching the longer right-hand sides.
        For stepNo As Integer = 3 To 9
            g.DrawLine(Pens.Yellow, startX + unitL * 7.5F, startY + unitL * 1 + unitW * stepNo, startX + unitL * 9.5F, startY + unitL * 1 + unitW * stepNo)
        Next
        ' Each red direction arrow is a shaft plus one short stroke at its tip. The tip offsets
        ' are fixed pixel amounts (5 and 10) and do not scale with Length or Width.
        g.DrawLine(Pens.Red, startX + unitL * 3.5F, startY + unitL * 3, startX + unitL * 3.5F, startY + unitL * 3 + unitW * 4)
        g.DrawLine(Pens.Red, startX + unitL * 3.5F, startY + unitL * 3, startX + unitL * 3.5F + 5, startY + unitL * 3 + 10)
        g.DrawLine(Pens.Red, startX + unitL * 4.5F, startY + unitL * 2, startX + unitL * 2.5F + unitL * 4, startY + unitL * 2)
        g.DrawLine(Pens.Red, startX + unitL * 2.5F + unitL * 4, startY + unitL * 2, startX + unitL * 2.5F + unitL * 4 - 10, startY + unitL * 2 + 10)
        g.DrawLine(Pens.Red, startX + unitL * 8.5F, startY + unitL * 3, startX + unitL * 8.5F, startY + unitL * 3 + unitW * 4)
        g.DrawLine(Pens.Red, startX + unitL * 8.5F, startY + unitL * 3 + unitW * 4, startX + unitL * 8.5F + 5, startY + unitL * 3 + unitW * 4 - 10)

        ' The TL1 strip spans 2 to 9.5 units across and is one unitW tall, lying just below the
        ' right-hand sides. Its label is placed directly 3 units in, not at pt.
        pt1 = New PointF(startX + unitL * 2, startY + unitL * 3 + unitW * 6)
        pt2 = New PointF(startX + unitL * 9.5F, startY + unitL * 3 + unitW * 6)
        g.DrawRectangle(Pens.LightBlue, pt1.X, pt1.Y, unitL * 7.5F, unitW)
        pt = GetTextPt(pt1, pt2)
        g.DrawString("TL1", labelFont, Brushes.LightBlue, pt1.X + unitL * 3, pt1.Y)

        ' Each dimension below follows one pattern: a white line from pt1 to pt2, DrawBZLine at
        ' both ends, then a text box at GetTextPt(pt1, pt2). DrawBZLine is passed 0 where the ends
        ' share Y and 1 where they share X. The number given to GetTextBox is always mypara + 1,
        ' while its size comes from sizes(mypara).
        pt1 = New PointF(startX + unitL * 2.5F, startY + unitL * 3 + unitW * 8)
        pt2 = New PointF(startX + unitL * 4.5F, startY + unitL * 3 + unitW * 8)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 0)
        DrawBZLine(pt2, 0)
        mypara = 0
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        ' The Single coordinates convert to the Integer fields of Point, so the box lands on the
        ' nearest whole pixel.
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        pt1 = New PointF(startX + unitL * 4.5F, startY + unitL * 3 + unitW * 8)
        pt2 = New PointF(startX + unitL * 7.5F, startY + unitL * 3 + unitW * 8)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 0)
        DrawBZLine(pt2, 0)
        mypara = 1
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        pt1 = New PointF(startX + unitL * 7.5F, startY + unitL * 3 + unitW * 8)
        pt2 = New PointF(startX + unitL * 9.5F, startY + unitL * 3 + unitW * 8)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 0)
        DrawBZLine(pt2, 0)
        mypara = 2
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        ' The vertical dimensions use indices 4, 5 and then 3. The panel's control order, and so
        ' textCol's order, does not follow the index order.
        pt1 = New PointF(startX + unitL, startY + unitL * 1)
        pt2 = New PointF(startX + unitL, startY + unitL * 3)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 4
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        pt1 = New PointF(startX + unitL, startY + unitL * 3)
        pt2 = New PointF(startX + unitL, startY + unitL * 3 + unitW * 4)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 5
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        ' This vertical dimension covers the 6-unitW sides of the right part, drawn 10.5 units
        ' across.
        pt1 = New PointF(startX + unitL * 10.5F, startY + unitL * 3)
        pt2 = New PointF(startX + unitL * 10.5F, startY + unitL * 3 + unitW * 6)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 3
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        ' The title sits four unitW above startY, so it lies above the figure.
        g.DrawString("转角三跑楼梯(类型一)", titleFont, Brushes.White, startX, startY - unitW * 4)

        ' The parameter list stacks its labels every 1.5 unitW, from 14 to 24.5 unitW down, with
        ' each box 5 unitL to the right. pt1 and pt2 are the same point, so GetTextPt gets a
        ' zero-length segment.
        g.DrawString("梯段阶数n1=", labelFont1, Brushes.White, startX, startY + unitW * 14)
        pt1 = New PointF(startX + unitL * 5, startY + unitW * 14)
        pt2 = pt1
        mypara = 21
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("梯段阶数n2=", labelFont1, Brushes.White, startX, startY + unitW * 15.5F)
        pt1 = New PointF(startX + unitL * 5, startY + unitW * 15.5F)
        pt2 = pt1
        mypara = 22
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("梯段阶数n3=", labelFont1, Brushes.White, startX, startY + unitW * 17)
        pt1 = New PointF(startX + unitL * 5, startY + unitW * 17)
        pt2 = pt1
        mypara = 23
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("板搁置长度:", labelFont1, Brushes.White, startX, startY + unitW * 18.5F)
        pt1 = New PointF(startX + unitL * 5, startY + unitW * 18.5F)
        pt2 = pt1
        mypara = 24
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("梁搁置长度:", labelFont1, Brushes.White, startX, startY + unitW * 20)
        pt1 = New PointF(startX + unitL * 5, startY + unitW * 20)
        pt2 = pt1
        mypara = 25
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("栏杆高度=", labelFont1, Brushes.White, startX, startY + unitW * 21.5F)
        pt1 = New PointF(startX + unitL * 5, startY + unitW * 21.5F)
        pt2 = pt1
        mypara = 26
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        '扶手距边距离
        g.DrawString("扶手距边=", labelFont1, Brushes.White, startX, startY + unitW * 23)
        pt1 = New PointF(startX + unitL * 5, startY + unitW * 23)
        pt2 = pt1
        mypara = 27
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        '踢脚线高度
        g.DrawString("踢脚高度=", labelFont1, Brushes.White, startX, startY + unitW * 24.5F)
        pt1 = New PointF(startX + unitL * 5, startY + unitW * 24.5F)
        pt2 = pt1
        mypara = 28
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        '第二梯段
        Dim textjiao As New PointF(startX + unitL * 15, startY + unitW * 3)
        Dim ptarr As PointF() = Nothing
        Me.GetSteptype2(textjiao, unitL, unitW, ptarr, 10)
        g.DrawLines(Pens.Yellow, ptarr)
        ' The outline goes 2 unitL left of the first point, down one unitW and back right. It then
        ' runs to one unitW below the last point and up to that point, giving the flight a strip
        ' one unitW deep with a tab at the start.
        expt0 = New PointF(ptarr(0).X, ptarr(0).Y)
        expt01 = New PointF(expt0.X - unitL * 2, expt0.Y)
        expt02 = New PointF(expt01.X, expt01.Y + unitW)
        expt03 = New PointF(expt02.X + unitL * 2, expt02.Y)
        expt04 = New PointF(ptarr(ptarr.Length - 1).X, ptarr(ptarr.Length - 1).Y + unitW)
        expt05 = New PointF(ptarr(ptarr.Length - 1).X, expt04.Y - unitW)
        ptLines = New PointF() {expt0, expt01, expt02, expt03, expt04, expt05}
        g.DrawLines(Pens.Yellow, ptLines)

        ' This dimension gives the start tab's depth, one unitL left of the first point.
        pt1 = New PointF(ptarr(0).X - unitL, expt0.Y)
        pt2 = New PointF(pt1.X, pt1.Y + unitW)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 9
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        ' This dimension gives the total rise from the first point's Y to the last point's Y,
        ' measured one unitL right of the last point.
        pt1 = New PointF(ptarr(ptarr.Length - 1).X + unitL, ptarr(0).Y)
        pt2 = New PointF(ptarr(ptarr.Length - 1).X + unitL, ptarr(ptarr.Length - 1).Y)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 10
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        ' The horizontal run dimension lies two unitW below the last point and starts one unitW
        ' right of the first point. It carries a fixed formula label instead of a text box.
        pt1 = New PointF(ptarr(0).X + unitW, ptarr(ptarr.Length - 1).Y + unitW * 2)
        pt2 = New PointF(ptarr(ptarr.Length - 1).X, ptarr(ptarr.Length - 1).Y + unitW * 2)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 0)
        DrawBZLine(pt2, 0)
        textPt = GetTextPt(pt1, pt2)
        g.DrawString("(n1-1)*b1", labelFont, Brushes.LightBlue, textPt.X - unitL * 0.5F, textPt.Y)

        '第三梯段
        textjiao = New PointF(startX + unitL * 25, startY + unitW * 3)
        Dim ptarr2 As PointF() = Nothing
        Me.GetSteptype2(textjiao, unitL, unitW, ptarr2, 10)
        g.DrawLines(Pens.Yellow, ptarr2)
        expt0 = New PointF(ptarr2(0).X, ptarr2(0).Y)
        expt01 = New PointF(expt0.X - unitL * 2, expt0.Y)
        expt02 = New PointF(expt01.X, expt01.Y + unitW)
        expt03 = New PointF(expt02.X + unitL * 2, expt02.Y)
        expt04 = New PointF(ptarr2(ptarr2.Length - 1).X, ptarr2(ptarr2.Length - 1).Y + unitW)
        expt05 = New PointF(expt04.X + unitL * 2, expt04.Y)
        expt06 = New PointF(expt05.X, expt05.Y - unitW)
        expt07 = New PointF(expt06.X - unitL * 2, expt06.Y)
        ptLines = New PointF() {expt0, expt01, expt02, expt03, expt04, expt05, expt06, expt07}
        g.DrawLines(Pens.Yellow, ptLines)

        pt1 = New PointF(ptarr2(0).X - unitL, expt0.Y)
        pt2 = New PointF(pt1.X, pt1.Y + unitW)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 14
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        pt1 = New PointF(ptarr2(ptarr2.Length - 1).X + unitL, ptarr2(0).Y)
        pt2 = New PointF(ptarr2(ptarr2.Length - 1).X + unitL, ptarr2(ptarr2.Length - 1).Y)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 15
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        pt1 = New PointF(ptarr2(0).X + unitW, ptarr2(ptarr2.Length - 1).Y + unitW * 2)
        pt2 = New PointF(ptarr2(ptarr2.Length - 1).X, ptarr2(ptarr2.Length - 1).Y + unitW * 2)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 0)
        DrawBZLine(pt2, 0)
        textPt = GetTextPt(pt1, pt2)
        g.DrawString("(n2-1)*b2", labelFont, Brushes.LightBlue, textPt.X - unitL * 0.5F, textPt.Y)

        '第四梯段
        textjiao = New PointF(startX + unitL * 35, startY + unitW * 3)
        Dim ptarr3 As PointF() = Nothing
        Me.GetSteptype2(textjiao, unitL, unitW, ptarr3, 10)
        g.DrawLines(Pens.Yellow, ptarr3)
        expt0 = New PointF(ptarr3(0).X, ptarr3(0).Y)
        expt01 = New PointF(expt0.X, expt0.Y + unitW)
        expt04 = New PointF(ptarr3(ptarr3.Length - 1).X, ptarr3(ptarr3.Length - 1).Y + unitW)
        expt05 = New PointF(expt04.X + unitL * 2, expt04.Y)
        expt06 = New PointF(expt05.X, expt05.Y - unitW)
        expt07 = New PointF(expt06.X - unitL * 2, expt06.Y)
        ptLines = New PointF() {expt0, expt01, expt04, expt05, expt06, expt07}
        g.DrawLines(Pens.Yellow, ptLines)

        pt1 = New PointF(ptarr3(0).X - unitL, expt0.Y)
        pt2 = New PointF(pt1.X, pt1.Y + unitW)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 19
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        pt1 = New PointF(ptarr3(ptarr3.Length - 1).X + unitL, ptarr3(0).Y)
        pt2 = New PointF(ptarr3(ptarr3.Length - 1).X + unitL, ptarr3(ptarr3.Length - 1).Y)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 20
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        pt1 = New PointF(ptarr3(0).X + unitW, ptarr3(ptarr3.Length - 1).Y + unitW * 2)
        pt2 = New PointF(ptarr3(ptarr3.Length - 1).X, ptarr3(ptarr3.Length - 1).Y + unitW * 2)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 0)
        DrawBZLine(pt2, 0)
        textPt = GetTextPt(pt1, pt2)
        g.DrawString("(n3-1)*b3", labelFont, Brushes.LightBlue, textPt.X - unitL * 0.5F, textPt.Y)

        '踏步
        Dim epta As New PointF(ptarr(0).X, ptarr(ptarr.Length - 1).Y)

        ' The tread marker sits at the third point of each flight. Two GetExtendPt calls at 225
        ' differ only in the sign of the distance and give the ends of a short line through that
        ' point. A third call at 135 with distance 20 gives the leader end, where the text box
        ' goes. These distances are fixed and do not scale.
        eptb = ptarr(2)
        eptbext = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 225, 10)
        eptbext2 = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 225, -10)
        g.DrawLine(Pens.White, CSng(eptbext.X), CSng(eptbext.Y), CSng(eptbext2.X), CSng(eptbext2.Y))
        eptbext = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 135, 20)
        g.DrawLine(Pens.White, eptb.X, eptb.Y, CSng(eptbext.X), CSng(eptbext.Y))
        mypara = 8
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt1 = New PointF(CSng(eptbext.X), CSng(eptbext.Y))
        pt2 = pt1
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        eptb = ptarr2(2)
        eptbext = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 225, 10)
        eptbext2 = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 225, -10)
        g.DrawLine(Pens.White, CSng(eptbext.X), CSng(eptbext.Y), CSng(eptbext2.X), CSng(eptbext2.Y))
        eptbext = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 135, 20)
        g.DrawLine(Pens.White, eptb.X, eptb.Y, CSng(eptbext.X), CSng(eptbext.Y))
        mypara = 13
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt1 = New PointF(CSng(eptbext.X), CSng(eptbext.Y))
        pt2 = pt1
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        eptb = ptarr3(2)
        eptbext = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 225, 10)
        eptbext2 = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 225, -10)
        g.DrawLine(Pens.White, CSng(eptbext.X), CSng(eptbext.Y), CSng(eptbext2.X), CSng(eptbext2.Y))
        eptbext = ComponentMath.GetExtendPt(New CadLib.PointDouble(eptb.X, eptb.Y), 135, 20)
        g.DrawLine(Pens.White, eptb.X, eptb.Y, CSng(eptbext.X), CSng(eptbext.Y))
        mypara = 18
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt1 = New PointF(CSng(eptbext.X), CSng(eptbext.Y))
        pt2 = pt1
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        'b1
        htpt4 = ptarr(3)
        pt1 = New PointF(htpt4.X, htpt4.Y - unitW)
        pt2 = New PointF(htpt4.X + unitL, htpt4.Y - unitW)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, 0)
        g.DrawString("b1=", labelFont, Brushes.White, htpt4.X - unitL * 1.5F, htpt4.Y - unitW * 2)
        mypara = 6
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        htpt4 = ptarr2(3)
        pt1 = New PointF(htpt4.X, htpt4.Y - unitW)
        pt2 = New PointF(htpt4.X + unitL, htpt4.Y - unitW)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, 0)
        g.DrawString("b2=", labelFont, Brushes.White, htpt4.X - unitL * 1.5F, htpt4.Y - unitW * 2)
        mypara = 11
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        htpt4 = ptarr3(3)
        pt1 = New PointF(htpt4.X, htpt4.Y - unitW)
        pt2 = New PointF(htpt4.X + unitL, htpt4.Y - unitW)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, 0)
        g.DrawString("b3=", labelFont, Brushes.White, htpt4.X - unitL * 1.5F, htpt4.Y - unitW * 2)
        mypara = 16
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        '高度
        epta1 = ptarr(5)
        pt1 = New PointF(epta1.X, epta1.Y)
        pt2 = New PointF(epta1.X, epta1.Y - unitW)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt2, 1)
        g.DrawString("h1=", labelFont, Brushes.White, epta1.X - unitL * 1.5F, epta1.Y - unitW)
        mypara = 7
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        epta1 = ptarr2(5)
        pt1 = New PointF(epta1.X, epta1.Y)
        pt2 = New PointF(epta1.X, epta1.Y - unitW)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt2, 1)
        g.DrawString("h2=", labelFont, Brushes.White, epta1.X - unitL * 1.5F, epta1.Y - unitW)
        mypara = 12
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        epta1 = ptarr3(5)
        pt1 = New PointF(epta1.X, epta1.Y)
        pt2 = New PointF(epta1.X, epta1.Y - unitW)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt2, 1)
        g.DrawString("h3=", labelFont, Brushes.White, epta1.X - unitL * 1.5F, epta1.Y - unitW)
        mypara = 17
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        'TL1
        unitW = CSng(Width / 20)
        unitL = CSng(Length / 20)
        fontSize = CInt(Width / 20 - 2)
        If fontSize < 1 Then
            fontSize = 1
        End If

        ' The TL1 detail sits 3 unitL left of epta and 7 unitW below it. For example, unitL 20 and
        ' unitW 10 place it 60 pixels left and 70 pixels down.
        ptnX = epta.X - unitL * 3
        ptnY = epta.Y + unitW * 7
        ptn1 = New PointF(ptnX, ptnY)
        '矩形
        g.DrawRectangle(Pens.LightBlue, ptn1.X, ptn1.Y, unitL * 2, unitW * 3)

        ' The width dimension lies 4 unitW below the rectangle's top, one unitW under its bottom
        ' edge.
        pt1 = New PointF(ptn1.X, ptn1.Y + unitW * 4)
        pt2 = New PointF(ptn1.X + unitL * 2, ptn1.Y + unitW * 4)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 0)
        DrawBZLine(pt2, 0)
        mypara = 29
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        ' The height dimension lies half a unitL right of the rectangle and spans its full 3
        ' unitW.
        pt1 = New PointF(ptn1.X + unitL * 2.5F, ptn1.Y)
        pt2 = New PointF(ptn1.X + unitL * 2.5F, ptn1.Y + unitW * 3)
        g.DrawLine(Pens.White, pt1.X, pt1.Y, pt2.X, pt2.Y)
        DrawBZLine(pt1, 1)
        DrawBZLine(pt2, 1)
        mypara = 30
        txt = GetTextBox((mypara + 1), sizes(mypara))
        pt = GetTextPt(pt1, pt2)
        txt.Location = New Point(pt.X, pt.Y)
        pnlshow.Controls.Add(txt)

        g.DrawLine(tlPen, ptn1.X, ptn1.Y + unitW * 5, ptn1.X + unitL * 2, ptn1.Y + unitW * 5)

        textPt = Me.GetTextPt(New PointF(ptn1.X, ptn1.Y + unitW * 5), New PointF(ptn1.X + unitL * 2, ptn1.Y + unitW * 5))
        g.DrawString("TL1", labelFont, Brushes.LightBlue, textPt.X - unitL * 0.5F, textPt.Y)

        ' Every control on the panel was added above as a TextBox after the panel was cleared, so
        ' each cast matches. The collection receives all 31 boxes in the order they were added,
        ' not in index order.
        If pnlshow.Controls.Count > 0 Then
            For j As Integer = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(j), TextBox))
            Next
        End If
        ' The pen and fonts were created in this method and are disposed once drawing ends. The
        ' shared Pens and Brushes used above are not disposed.
        tlPen.Dispose()
        labelFont.Dispose()
        labelFont1.Dispose()
        titleFont.Dispose()
    End Sub

End Class
