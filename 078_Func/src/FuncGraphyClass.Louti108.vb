' Draws a labelled diagram of a three-flight straight staircase with walls on both sides, and
' places one editable TextBox on the panel for each value in sizes, next to the dimension it
' shows. The single routine works through four zones in a fixed order. First comes a left-hand
' block of TL1 to TL6 rectangles with grid and red marker lines. Below it is a block of labelled
' single-value fields. To the right, the flights are built by chaining GetStep and GetStep1, so
' each flight starts at the last point of the one before. Last comes a row of six beam sections
' under the flights. Each dimension is drawn as a white line with DrawBZLine end marks and a
' TextBox placed through GetTextPt, and every box is then copied into textCol.
Imports CadLib
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Math

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Length and Width set the whole scale: baseL = Length/20 is the horizontal unit and b (first
    ''' Width/30, later Width/20) is the vertical one. sizes must hold at least 40 entries, because
    ''' each index from 0 to 39 is read exactly once. A shorter array throws
    ''' IndexOutOfRangeException part-way through, after some drawing and some controls already
    ''' exist. textCol is only appended to here and is never cleared.
    ''' </summary>
    Private Sub louti108(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)
        Dim d As Single = Length / 5.0
        Dim e As Single = d / 4.0
        Dim step1Pts As PointF()
        Dim stepFirstPt As PointF
        Dim stepLast2Pt As PointF
        Dim beamPen As Pen
        Dim index As Integer
        Dim pt1 As PointF
        Dim pt2 As PointF
        ' baseX and baseY are the top-left corner of a Length by Width box centred on CenterPt.
        ' For example, CenterPt (500,400) with Length 400 and Width 300 gives (300,250) and baseL
        ' 20, and b below starts at 10.
        Dim baseX As Single = CenterPt.X - Length / 2.0
        Dim baseY As Single = CenterPt.Y - Width / 2.0
        Dim baseL As Single = Length / 20.0
        Dim lastStepPt As PointF
        Dim beamPt As PointF

        Dim pts As PointF()
        Dim pts2 As PointF()
        Dim pts3 As PointF()
        Dim pts4 As PointF()
        Dim pts5 As PointF()

        Dim extendPt1 As PointDouble
        Dim extendPt2 As PointDouble

        Dim tmpPt1 As PointF
        Dim tmpPt2 As PointF
        Dim tmpPt3 As PointF
        Dim topPt As PointF
        Dim downPt As PointF
        Dim textPt1 As PointF
        Dim sizeTextBox As TextBox

        ' This first unit applies only to the left-hand block; b is reassigned to Width/20 before
        ' the label block, so everything drawn after that uses the larger unit.
        Dim b As Single = Width / 30.0

        ' The panel is emptied first so that the collecting loop at the end of the method sees
        ' only the TextBoxes created in this call.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        topPt = Nothing
        downPt = Nothing
        textPt1 = Nothing
        sizeTextBox = Nothing


        ' The 5-px pen draws the beam lines in the bottom row thicker than the 1-px stock pens; it
        ' is created here and disposed at the end of the method.
        beamPen = New Pen(Color.LawnGreen, 5)

        Dim beamTextPt As PointF = Nothing

        Dim sizeIndex As Integer = 0

        ' The Double result is rounded when assigned to Integer and then clamped to 1, so Font
        ' never gets zero or a negative size. Width 300 gives 8, while Width 60 gives 0, which is
        ' raised to 1.
        Dim fontSize As Integer = Width / 30.0 - 2
        If fontSize < 1 Then
            fontSize = 1
        End If
        Dim columnFont As Font = New Font("宋体", fontSize)

        '最左边的参数
        topPt = New PointF(baseX + baseL * 2, baseY)
        downPt = New PointF(baseX + baseL * 7, baseY)
        ' Each TL box is 5*baseL wide and one b high, starting 2*baseL from the left edge. The
        ' boxes are drawn at rows 0, 15, 4, 6, 9 and 11 of b, so TL6 is drawn second but sits
        ' lowest. Each label is inset a fixed 1.5*baseL from the box's left edge.
        g.DrawRectangle(Pens.LightBlue, topPt.X, topPt.Y, baseL * 5, b)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("TL1", columnFont, Brushes.LightBlue, topPt.X + baseL * 1.5F, topPt.Y)

        topPt = New PointF(baseX + baseL * 2, baseY + b * 15)
        downPt = New PointF(baseX + baseL * 7, baseY + b * 15)
        g.DrawRectangle(Pens.LightBlue, topPt.X, topPt.Y, baseL * 5, b)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("TL6", columnFont, Brushes.LightBlue, topPt.X + baseL * 1.5F, topPt.Y)

        topPt = New PointF(baseX + baseL * 2, baseY + b * 4)
        downPt = New PointF(baseX + baseL * 7, baseY + b * 4)
        g.DrawRectangle(Pens.LightBlue, topPt.X, topPt.Y, baseL * 5, b)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("TL2", columnFont, Brushes.LightBlue, topPt.X + baseL * 1.5F, topPt.Y)

        topPt = New PointF(baseX + baseL * 2, baseY + b * 6)
        downPt = New PointF(baseX + baseL * 7, baseY + b * 6)
        g.DrawRectangle(Pens.LightBlue, topPt.X, topPt.Y, baseL * 5, b)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("TL3", columnFont, Brushes.LightBlue, topPt.X + baseL * 1.5F, topPt.Y)

        topPt = New PointF(baseX + baseL * 2, baseY + b * 9)
        downPt = New PointF(baseX + baseL * 7, baseY + b * 9)
        g.DrawRectangle(Pens.LightBlue, topPt.X, topPt.Y, baseL * 5, b)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("TL4", columnFont, Brushes.LightBlue, topPt.X + baseL * 1.5F, topPt.Y)

        topPt = New PointF(baseX + baseL * 2, baseY + b * 11)
        downPt = New PointF(baseX + baseL * 7, baseY + b * 11)
        g.DrawRectangle(Pens.LightBlue, topPt.X, topPt.Y, baseL * 5, b)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("TL5", columnFont, Brushes.LightBlue, topPt.X + baseL * 1.5F, topPt.Y)

        ' Two yellow verticals at 2.5 and 6.5 baseL run from row 1 to row 15. The three loops add
        ' rungs at row 1 + i, which gives rows 2-4, 7-9 and 12-14 and leaves no rungs at rows 5,
        ' 6, 10 and 11.
        g.DrawLine(Pens.Yellow, baseX + baseL * 2.5F, baseY + b * 1, baseX + baseL * 2.5F, baseY + b * 15)
        g.DrawLine(Pens.Yellow, baseX + baseL * 6.5F, baseY + b * 1, baseX + baseL * 6.5F, baseY + b * 15)
        For i As Integer = 1 To 3
            g.DrawLine(Pens.Yellow, baseX + baseL * 2.5F, baseY + b * (1 + i), baseX + baseL * 6.5F, baseY + b * (1 + i))
        Next
        For i As Integer = 6 To 8
            g.DrawLine(Pens.Yellow, baseX + baseL * 2.5F, baseY + b * (1 + i), baseX + baseL * 6.5F, baseY + b * (1 + i))
        Next
        For i As Integer = 11 To 13
            g.DrawLine(Pens.Yellow, baseX + baseL * 2.5F, baseY + b * (1 + i), baseX + baseL * 6.5F, baseY + b * (1 + i))
        Next

        ' The two red lines overlap between rows 7 and 9. The first runs from row 1 down to row 9
        ' and ends in a stroke 5 px right and 10 px up. The second runs from row 7 to row 15 with
        ' a stroke 5 px left and 10 px down from its top. These strokes are fixed in pixels, not
        ' scaled by b.
        g.DrawLine(Pens.Red, baseX + baseL * 3.5F, baseY + b * 1, baseX + baseL * 3.5F, baseY + b * 9)
        g.DrawLine(Pens.Red, baseX + baseL * 3.5F, baseY + b * 9, baseX + baseL * 3.5F + 5, baseY + b * 9 - 10)
        g.DrawLine(Pens.Red, baseX + baseL * 5.5F, baseY + b * 7, baseX + baseL * 5.5F, baseY + b * 15)
        g.DrawLine(Pens.Red, baseX + baseL * 5.5F, baseY + b * 7, baseX + baseL * 5.5F - 5, baseY + b * 7 + 10)

        ' sizes(0) measures the span between the two yellow verticals and is drawn at row 17,
        ' below the block. GetTextBox always receives sizeIndex + 1, so its first argument is
        ' one-based while sizes is read zero-based.
        topPt = New PointF(baseX + baseL * 2.5F, baseY + b * 17)
        downPt = New PointF(baseX + baseL * 6.5F, baseY + b * 17)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt)
        DrawBZLine(downPt)
        sizeIndex = 0
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        ' Point takes Integers, so the Single coordinates from GetTextPt are rounded when the box
        ' is placed; the same conversion happens for every TextBox below.
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        ' sizes(1) to sizes(5) are stacked vertical dimensions at baseX + baseL covering rows 1-4,
        ' 4-7, 7-9, 9-12 and 12-15. Neighbouring segments share an endpoint, so together they span
        ' rows 1 to 15. Throughout this method, every vertical dimension passes True to DrawBZLine
        ' and every horizontal one passes False or omits the argument.
        topPt = New PointF(baseX + baseL, baseY + b)
        downPt = New PointF(baseX + baseL, baseY + b * 4)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 1
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        topPt = New PointF(baseX + baseL, baseY + b * 4)
        downPt = New PointF(baseX + baseL, baseY + b * 7)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 2
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        topPt = New PointF(baseX + baseL, baseY + b * 7)
        downPt = New PointF(baseX + baseL, baseY + b * 9)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 3
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        topPt = New PointF(baseX + baseL, baseY + b * 9)
        downPt = New PointF(baseX + baseL, baseY + b * 12)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 4
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        topPt = New PointF(baseX + baseL, baseY + b * 12)
        downPt = New PointF(baseX + baseL, baseY + b * 15)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 5
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        '次要边框
        b = Width / 20.0
        ' From here b is Width/20 (15 for Width 300) while baseL stays Length/20. The fonts are
        ' rebuilt from the new unit, with the title and label fonts 2 and 1 points larger than
        ' textFont.
        fontSize = Width / 20.0 - 2
        If fontSize < 1 Then
            fontSize = 1
        End If
        Dim titleFont As Font = New Font("宋体", fontSize + 2)
        Dim labelFont As Font = New Font("宋体", fontSize + 1)
        Dim textFont As Font = New Font("宋体", fontSize)
        ' The title sits 4*b above baseY, outside the Width box. The label rows start at row 13 of
        ' the new unit and step down by 2*b.
        g.DrawString("三跑直行楼梯(双边靠墙)", titleFont, Brushes.White, baseX, baseY - b * 4)
        g.DrawString("梯段阶数n1=", labelFont, Brushes.White, baseX, baseY + b * 13)
        ' For single-value fields, topPt and downPt are the same point, so the TextBox is placed
        ' from GetTextPt over a zero-length span at baseL*5, to the right of the label text.
        ' sizes(22) to sizes(27) fill the six fields in label order.
        topPt = New PointF(baseX + baseL * 5, baseY + b * 13)
        downPt = topPt
        sizeIndex = 22
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        g.DrawString("梯段阶数n2=", labelFont, Brushes.White, baseX, baseY + b * 15)
        topPt = New PointF(baseX + baseL * 5, baseY + b * 15)
        downPt = topPt
        sizeIndex = 23
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        g.DrawString("梯段阶数n3=", labelFont, Brushes.White, baseX, baseY + b * 17)
        topPt = New PointF(baseX + baseL * 5, baseY + b * 17)
        downPt = topPt
        sizeIndex = 24
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        g.DrawString("梁搁置长度:", labelFont, Brushes.White, baseX, baseY + b * 19)
        topPt = New PointF(baseX + baseL * 5, baseY + b * 19)
        downPt = topPt
        sizeIndex = 25
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        g.DrawString("扶手距边:", labelFont, Brushes.White, baseX, baseY + b * 21)
        topPt = New PointF(baseX + baseL * 5, baseY + b * 21)
        downPt = topPt
        sizeIndex = 26
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        g.DrawString("踢脚高度:", labelFont, Brushes.White, baseX, baseY + b * 23)
        topPt = New PointF(baseX + baseL * 5, baseY + b * 23)
        downPt = topPt
        sizeIndex = 27
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)


        '第一段梯段
        lastStepPt = New PointF(baseX + CSng(Length) + baseL * 3, baseY)
        ' The flights are drawn to the right of the Width box, starting 3*baseL past its right
        ' edge at baseY. step1Pts is passed to GetStep as Nothing and is indexed right afterwards,
        ' so the code relies on GetStep filling it. Later code reads index 5, so each array
        ' GetStep returns must hold at least six points.
        step1Pts = Nothing
        GetStep(lastStepPt, baseL, b, step1Pts, 6)
        g.DrawLines(Pens.Yellow, step1Pts)
        ' stepFirstPt, element 1 of the first flight, anchors the first closing outline and also
        ' the width, tread and extension-line dimensions further down.
        stepFirstPt = step1Pts(1)

        ' The five-point outline goes baseL right of stepFirstPt, down 3*b, back left baseL, up b,
        ' and then across to one b below the last step point. That last point, tmpPt3, becomes the
        ' start of the connector drawn after the second flight.
        pt1 = New PointF(stepFirstPt.X + baseL, stepFirstPt.Y)
        pt2 = New PointF(stepFirstPt.X + baseL, stepFirstPt.Y + b * 3)
        tmpPt1 = New PointF(pt2.X - baseL, pt2.Y)
        tmpPt2 = New PointF(tmpPt1.X, tmpPt1.Y - b)
        tmpPt3 = New PointF(step1Pts(step1Pts.Length - 1).X, step1Pts(step1Pts.Length - 1).Y + b)

        pts = New PointF() {pt1, pt2, tmpPt1, tmpPt2, tmpPt3}
        g.DrawLines(Pens.Yellow, pts)


        '第二个梯段
        pts2 = Nothing
        ' Each flight starts at the last point of the previous array (step1Pts, pts2, pts3 and
        ' pts4 in turn), so the flights must be built in this order. Unlike GetStep, GetStep1 is
        ' called without a count.
        GetStep1(step1Pts(step1Pts.Length - 1), baseL, b, pts2)
        g.DrawLines(Pens.Yellow, pts2)

        ' pt2, the point baseL right of the end of pts2, is kept and becomes the start of the next
        ' connector, so the blocks that follow depend on this assignment.
        pt1 = tmpPt3
        pt2 = New PointF(pts2(pts2.Length - 1).X + baseL, pts2(pts2.Length - 1).Y)
        pts = New PointF() {pt1, pt2}
        g.DrawLines(Pens.Yellow, pts)

        ' sizes(13) is a vertical dimension one b tall, rising from pt2.
        topPt = New PointF(pt2.X, pt2.Y)
        downPt = New PointF(pt2.X, pt2.Y - b)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 13
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)


        '第3个梯段
        pts3 = Nothing
        GetStep(pts2(pts2.Length - 1), baseL, b, pts3, 6)
        g.DrawLines(Pens.Yellow, pts3)
        ' pt1 takes the previous pt2 before pt2 is overwritten. If these two lines were swapped,
        ' the connector would have zero length.
        pt1 = pt2
        pt2 = New PointF(pts3(pts3.Length - 1).X, pts3(pts3.Length - 1).Y + b)
        pts = New PointF() {pt1, pt2}
        g.DrawLines(Pens.Yellow, pts)

        pts4 = Nothing
        GetStep1(pts3(pts3.Length - 1), baseL, b, pts4)
        g.DrawLines(Pens.Yellow, pts4)

        ' This is the same hand-over as before, now ending baseL right of the last point of pts4.
        ' sizes(17) then measures one b upward from that point.
        pt1 = pt2
        pt2 = New PointF(pts4(pts4.Length - 1).X + baseL, pts4(pts4.Length - 1).Y)
        pts = New PointF() {pt1, pt2}
        g.DrawLines(Pens.Yellow, pts)

        topPt = New PointF(pt2.X, pt2.Y)
        downPt = New PointF(pt2.X, pt2.Y - b)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 17
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        '第4个梯段
        pts5 = Nothing
        ' The final flight is closed with the mirror of the first outline: baseL right of the end
        ' of pts5, down b, left baseL, and back to that end. stepLast2Pt keeps the end point for
        ' the overall-length and beam sections below.
        GetStep(pts4(pts4.Length - 1), baseL, b, pts5, 6)
        g.DrawLines(Pens.Yellow, pts5)
        pt1 = pt2
        pt2 = New PointF(pts5(pts5.Length - 1).X + baseL, pts5(pts5.Length - 1).Y)
        tmpPt1 = New PointF(pt2.X, pt2.Y + b)
        tmpPt2 = New PointF(tmpPt1.X - baseL, tmpPt1.Y)
        tmpPt3 = New PointF(pts5(pts5.Length - 1).X, pts5(pts5.Length - 1).Y)

        pts = New PointF() {pt1, pt2, tmpPt1, tmpPt2, tmpPt3}
        g.DrawLines(Pens.Yellow, pts)
        stepLast2Pt = pts5(pts5.Length - 1)


        '画尺寸标注
        '第一段梯段
        '第一段梯段宽度
        topPt = New PointF(stepFirstPt.X + baseL * 3, stepFirstPt.Y)
        ' All three flight-width dimensions share x = stepFirstPt.X + 3*baseL, one column right of
        ' the outlines. The indices run opposite to the drawing order: sizes(8) is for the first
        ' flight drawn, sizes(7) spans pts2 to pts3, and sizes(6) spans pts4 to pts5.
        downPt = New PointF(stepFirstPt.X + baseL * 3, step1Pts(step1Pts.Length - 1).Y)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 8
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        '第2段梯段宽度
        topPt = New PointF(stepFirstPt.X + baseL * 3, pts2(0).Y)
        downPt = New PointF(stepFirstPt.X + baseL * 3, pts3(pts3.Length - 1).Y)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 7
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        '第3段梯段宽度
        topPt = New PointF(stepFirstPt.X + baseL * 3, pts4(0).Y)
        downPt = New PointF(stepFirstPt.X + baseL * 3, pts5(pts5.Length - 1).Y)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 6
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        '第一段梯段宽度计算线
        tmpPt3 = step1Pts(2)
        ' The tick is drawn between the points GetExtendPt returns for distances 10 and -10 at 315
        ' degrees from the third point of the flight. A 20-unit leader at 45 degrees holds the
        ' TextBox at its far end. These lengths are fixed and do not scale with Length or Width.
        ' The same pattern marks pts3(2) with sizes(16) and pts5(2) with sizes(20).
        extendPt1 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 315, 10)
        extendPt2 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 315, -10)
        g.DrawLine(Pens.White, CSng(extendPt1.X), CSng(extendPt1.Y), CSng(extendPt2.X), CSng(extendPt2.Y))

        extendPt1 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 45, 20)
        g.DrawLine(Pens.White, tmpPt3.X, tmpPt3.Y, CSng(extendPt1.X), CSng(extendPt1.Y))
        sizeIndex = 12
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        topPt = New PointF(extendPt1.X, extendPt1.Y)
        downPt = topPt
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        tmpPt3 = pts3(2)
        extendPt1 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 315, 10)
        extendPt2 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 315, -10)
        g.DrawLine(Pens.White, CSng(extendPt1.X), CSng(extendPt1.Y), CSng(extendPt2.X), CSng(extendPt2.Y))

        extendPt1 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 45, 20)
        g.DrawLine(Pens.White, tmpPt3.X, tmpPt3.Y, CSng(extendPt1.X), CSng(extendPt1.Y))
        sizeIndex = 16
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        topPt = New PointF(extendPt1.X, extendPt1.Y)
        downPt = topPt
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        tmpPt3 = pts5(2)
        extendPt1 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 315, 10)
        extendPt2 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 315, -10)
        g.DrawLine(Pens.White, CSng(extendPt1.X), CSng(extendPt1.Y), CSng(extendPt2.X), CSng(extendPt2.Y))

        extendPt1 = ComponentMath.GetExtendPt(New PointDouble(tmpPt3.X, tmpPt3.Y), 45, 20)
        g.DrawLine(Pens.White, tmpPt3.X, tmpPt3.Y, CSng(extendPt1.X), CSng(extendPt1.Y))
        sizeIndex = 20
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        topPt = New PointF(extendPt1.X, extendPt1.Y)
        downPt = topPt
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        '第一段梯段台阶宽度
        topPt = New PointF(stepFirstPt.X + baseL * 2, stepFirstPt.Y)
        ' sizes(9) has end marks but no connecting line. It spans one b down from stepFirstPt,
        ' 2*baseL to its right.
        downPt = New PointF(stepFirstPt.X + baseL * 2, stepFirstPt.Y + b)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 9
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        ' Tread labels use the fourth point of each flight: a baseL-wide line one b above it, one
        ' end mark, and a text label 2*baseL left and 2*b up. The numbering runs against the
        ' drawing order, with pts5 as b1, pts3 as b2 and step1Pts as b3, matching the n1 to n3
        ' length dimensions below.
        tmpPt3 = pts3(3)
        topPt = New PointF(tmpPt3.X, tmpPt3.Y - b)
        downPt = New PointF(tmpPt3.X + baseL, tmpPt3.Y - b)
        g.DrawLine(Pens.White, topPt, downPt)
        DrawBZLine(topPt)
        g.DrawString("b2=", textFont, Brushes.White, tmpPt3.X - baseL * 2, tmpPt3.Y - b * 2)
        sizeIndex = 14
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        tmpPt3 = step1Pts(3)
        topPt = New PointF(tmpPt3.X, tmpPt3.Y - b)
        downPt = New PointF(tmpPt3.X + baseL, tmpPt3.Y - b)
        g.DrawLine(Pens.White, topPt, downPt)
        DrawBZLine(topPt)
        g.DrawString("b3=", textFont, Brushes.White, tmpPt3.X - baseL * 2, tmpPt3.Y - b * 2)

        sizeIndex = 10
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        tmpPt3 = pts5(3)
        topPt = New PointF(tmpPt3.X, tmpPt3.Y - b)
        downPt = New PointF(tmpPt3.X + baseL, tmpPt3.Y - b)
        g.DrawLine(Pens.White, topPt, downPt)
        DrawBZLine(topPt)
        g.DrawString("b1=", textFont, Brushes.White, tmpPt3.X - baseL * 2, tmpPt3.Y - b * 2)
        sizeIndex = 18
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)


        ' Riser heights use index 5 of each flight: a line one b upward, with an end mark only at
        ' its upper end. h2 is pts3 with sizes(15), h3 is step1Pts with sizes(11), and h1 is pts5
        ' with sizes(19).
        tmpPt3 = pts3(5)
        topPt = New PointF(tmpPt3.X, tmpPt3.Y)
        downPt = New PointF(tmpPt3.X, tmpPt3.Y - b)
        g.DrawLine(Pens.White, topPt, downPt)
        DrawBZLine(downPt, True)
        g.DrawString("h2=", textFont, Brushes.White, tmpPt3.X - baseL * 2, tmpPt3.Y - b)
        sizeIndex = 15
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)


        tmpPt3 = step1Pts(5)
        topPt = New PointF(tmpPt3.X, tmpPt3.Y)
        downPt = New PointF(tmpPt3.X, tmpPt3.Y - b)
        g.DrawLine(Pens.White, topPt, downPt)
        DrawBZLine(downPt, True)
        g.DrawString("h3=", textFont, Brushes.White, tmpPt3.X - baseL * 2, tmpPt3.Y - b)
        sizeIndex = 11
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)


        tmpPt3 = pts5(5)
        topPt = New PointF(tmpPt3.X, tmpPt3.Y)
        downPt = New PointF(tmpPt3.X, tmpPt3.Y - b)
        g.DrawLine(Pens.White, topPt, downPt)
        DrawBZLine(downPt, True)
        g.DrawString("h1=", textFont, Brushes.White, tmpPt3.X - baseL * 2, tmpPt3.Y - b)
        sizeIndex = 19
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        ' sizes(21) measures one b upward, baseL to the left of the final flight's end point.
        topPt = New PointF(stepLast2Pt.X - baseL, stepLast2Pt.Y - b)
        downPt = New PointF(stepLast2Pt.X - baseL, stepLast2Pt.Y)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 21
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        ' The three overall-length dimensions share y = stepLast2Pt.Y + 2*b, and each red formula
        ' is drawn baseL left of the GetTextPt midpoint. (n1-1)*b1 runs between the ends of pts5
        ' and pts4, both shifted baseL right. (n2-1)*b2 runs between the ends of pts3 and pts2.
        ' (n3-1)*b3 runs from the end of step1Pts to baseL left of its first point.
        topPt = New PointF(pts5(pts5.Length - 1).X + baseL, stepLast2Pt.Y + b * 2)
        downPt = New PointF(pts4(pts4.Length - 1).X + baseL, stepLast2Pt.Y + b * 2)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("(n1-1)*b1", textFont, Brushes.Red, textPt1.X - baseL, textPt1.Y)

        topPt = New PointF(pts3(pts3.Length - 1).X, stepLast2Pt.Y + b * 2)
        downPt = New PointF(pts2(pts2.Length - 1).X, stepLast2Pt.Y + b * 2)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("(n2-1)*b2", textFont, Brushes.Red, textPt1.X - baseL, textPt1.Y)

        topPt = New PointF(step1Pts(step1Pts.Length - 1).X, stepLast2Pt.Y + b * 2)
        downPt = New PointF(step1Pts(0).X - baseL, stepLast2Pt.Y + b * 2)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        textPt1 = GetTextPt(topPt, downPt)
        g.DrawString("(n3-1)*b3", textFont, Brushes.Red, textPt1.X - baseL, textPt1.Y)

        '画尺寸的延长线
        g.DrawLine(Pens.White, stepLast2Pt.X + CSng(Length / 40.0), stepLast2Pt.Y + CSng(Width / 40.0), stepLast2Pt.X + CSng(Length / 40.0), stepLast2Pt.Y + b * 2 + CSng(Width / 40.0))
        ' With the line before it, this draws extension lines that start Length/40 right of and
        ' Width/40 below their anchor; Length 400 and Width 300 give offsets of 10 and 7.5. The
        ' line from stepLast2Pt is 2*b long and ends at TL6, and the line from stepFirstPt is 4*b
        ' long and ends at TL1.
        g.DrawLine(Pens.White, stepFirstPt.X + CSng(Length / 40.0), stepFirstPt.Y + CSng(Width / 40.0), stepFirstPt.X + CSng(Length / 40.0), stepFirstPt.Y + b * 4 + CSng(Width / 40.0))
        g.DrawString("TL6", textFont, Brushes.LightBlue, stepLast2Pt.X + CSng(Length / 40.0), stepLast2Pt.Y + b * 2 + CSng(Width / 40.0))
        g.DrawString("TL1", textFont, Brushes.LightBlue, stepFirstPt.X + CSng(Length / 40.0), stepFirstPt.Y + b * 4 + CSng(Width / 40.0))

        '第一跑的支撑梁
        b = Width / 20.0
        ' b and baseL are recomputed with the formulas already in effect, so the beam row keeps
        ' the same scale as the flights.
        baseL = Length / 20.0
        fontSize = Width / 20.0 - 2
        If fontSize < 1 Then
            fontSize = 1
        End If

        ' The beam row starts 3*baseL left of the final flight's end and 7*b below it; with baseL
        ' 20 and b 15, that is 60 left and 105 down.
        baseX = stepLast2Pt.X - baseL * 3
        baseY = stepLast2Pt.Y + b * 7

        '第一阶的第一个支撑梁
        beamPt = New PointF(baseX, baseY)
        g.DrawRectangle(Pens.LightBlue, beamPt.X, beamPt.Y, baseL * 2, b * 3)
        topPt = New PointF(beamPt.X, beamPt.Y + b * 4)
        downPt = New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 4)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        sizeIndex = 28
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)

        topPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y)
        downPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y + b * 3)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 29
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        g.DrawLine(beamPen, beamPt.X, beamPt.Y + b * 5, beamPt.X + baseL * 2, beamPt.Y + b * 5)
        beamTextPt = GetTextPt(New PointF(beamPt.X, beamPt.Y + b * 5), New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 5))
        g.DrawString("TL1", textFont, Brushes.LightBlue, beamTextPt.X - baseL * 0.5F, beamTextPt.Y)


        '第一阶的第2个支撑梁
        beamPt = New PointF(baseX + baseL * 3.5F, baseY)
        ' Beam offsets from baseX are 0, 3.5, 7, 10.5, 13.5 and 16.5 baseL. Since each beam is
        ' 2*baseL wide, the first three gaps are 1.5*baseL and the last two are baseL.
        g.DrawRectangle(Pens.LightBlue, beamPt.X, beamPt.Y, baseL * 2, b * 3)
        topPt = New PointF(beamPt.X, beamPt.Y + b * 4)
        downPt = New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 4)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        sizeIndex = 30
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        topPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y)
        downPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y + b * 3)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 31
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        g.DrawLine(beamPen, beamPt.X, beamPt.Y + b * 5, beamPt.X + baseL * 2, beamPt.Y + b * 5)
        beamTextPt = GetTextPt(New PointF(beamPt.X, beamPt.Y + b * 5), New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 5))
        g.DrawString("TL2", textFont, Brushes.LightBlue, beamTextPt.X - baseL * 0.5F, beamTextPt.Y)


        '第一阶的第3个支撑梁
        beamPt = New PointF(baseX + baseL * 7, baseY)
        g.DrawRectangle(Pens.LightBlue, beamPt.X, beamPt.Y, baseL * 2, b * 3)
        topPt = New PointF(beamPt.X, beamPt.Y + b * 4)
        downPt = New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 4)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        sizeIndex = 32
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        topPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y)
        downPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y + b * 3)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 33
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        g.DrawLine(beamPen, beamPt.X, beamPt.Y + b * 5, beamPt.X + baseL * 2, beamPt.Y + b * 5)
        beamTextPt = GetTextPt(New PointF(beamPt.X, beamPt.Y + b * 5), New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 5))
        g.DrawString("TL3", textFont, Brushes.LightBlue, beamTextPt.X - baseL * 0.5F, beamTextPt.Y)

        '第一阶的第4个支撑梁
        beamPt = New PointF(baseX + baseL * 10.5F, baseY)
        g.DrawRectangle(Pens.LightBlue, beamPt.X, beamPt.Y, baseL * 2, b * 3)
        topPt = New PointF(beamPt.X, beamPt.Y + b * 4)
        downPt = New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 4)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        sizeIndex = 34
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        topPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y)
        downPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y + b * 3)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 35
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        g.DrawLine(beamPen, beamPt.X, beamPt.Y + b * 5, beamPt.X + baseL * 2, beamPt.Y + b * 5)
        beamTextPt = GetTextPt(New PointF(beamPt.X, beamPt.Y + b * 5), New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 5))
        g.DrawString("TL4", textFont, Brushes.LightBlue, beamTextPt.X - baseL * 0.5F, beamTextPt.Y)

        '第一阶的第5个支撑梁
        beamPt = New PointF(baseX + baseL * 13.5F, baseY)
        ' The fifth beam starts 3*baseL after the fourth and uses sizes(36) and sizes(37).
        g.DrawRectangle(Pens.LightBlue, beamPt.X, beamPt.Y, baseL * 2, b * 3)
        topPt = New PointF(beamPt.X, beamPt.Y + b * 4)
        downPt = New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 4)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        sizeIndex = 36
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        topPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y)
        downPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y + b * 3)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 37
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        g.DrawLine(beamPen, beamPt.X, beamPt.Y + b * 5, beamPt.X + baseL * 2, beamPt.Y + b * 5)
        beamTextPt = GetTextPt(New PointF(beamPt.X, beamPt.Y + b * 5), New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 5))
        g.DrawString("TL5", textFont, Brushes.LightBlue, beamTextPt.X - baseL * 0.5F, beamTextPt.Y)

        '第一阶的第6个支撑梁
        beamPt = New PointF(baseX + baseL * 16.5F, baseY)
        ' The sixth beam reads sizes(38) and sizes(39), the highest indices this method needs.
        g.DrawRectangle(Pens.LightBlue, beamPt.X, beamPt.Y, baseL * 2, b * 3)
        topPt = New PointF(beamPt.X, beamPt.Y + b * 4)
        downPt = New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 4)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, False)
        DrawBZLine(downPt, False)
        sizeIndex = 38
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        topPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y)
        downPt = New PointF(beamPt.X + baseL * 2.5F, beamPt.Y + b * 3)
        g.DrawLine(Pens.White, topPt.X, topPt.Y, downPt.X, downPt.Y)
        DrawBZLine(topPt, True)
        DrawBZLine(downPt, True)
        sizeIndex = 39
        sizeTextBox = GetTextBox(sizeIndex + 1, sizes(sizeIndex))
        textPt1 = GetTextPt(topPt, downPt)
        sizeTextBox.Location = New Point(textPt1.X, textPt1.Y)
        pnlshow.Controls.Add(sizeTextBox)
        g.DrawLine(beamPen, beamPt.X, beamPt.Y + b * 5, beamPt.X + baseL * 2, beamPt.Y + b * 5)
        beamTextPt = GetTextPt(New PointF(beamPt.X, beamPt.Y + b * 5), New PointF(beamPt.X + baseL * 2, beamPt.Y + b * 5))
        g.DrawString("TL6", textFont, Brushes.LightBlue, beamTextPt.X - baseL * 0.5F, beamTextPt.Y)


        ' Each control on the panel is cast to TextBox. The panel was emptied at the start, and
        ' the only controls added since are GetTextBox results, one for each sizes index 0 to 39,
        ' so they reach textCol in the order they were added. Any other control type on the panel
        ' would make CType throw InvalidCastException.
        If pnlshow.Controls.Count > 0 Then
            For index = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(index), TextBox))
            Next
        End If
        ' Only the pen and fonts created in this method are disposed; the stock Pens and Brushes
        ' used throughout are shared instances and are left alone.
        beamPen.Dispose()
        columnFont.Dispose()
        titleFont.Dispose()
        labelFont.Dispose()
        textFont.Dispose()
    End Sub

End Class
