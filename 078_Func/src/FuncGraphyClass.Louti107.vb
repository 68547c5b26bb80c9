' Draws a dimensioned stair diagram onto the shared Graphics `g` and overlays editable TextBoxes
' on the panel for the dimension values. The single routine builds the picture in four regions.
' First comes a plan view centred on `CenterPt`. Below it is a label block, then a stepped section
' to the right built from five chained point arrays, and finally two small detail boxes beneath
' the section. Every box is placed from a pair of points through GetTextPt, added to the panel and
' appended to `textCol`. DrawSongtiText is the text helper that all captions use.
Imports System.Drawing.Drawing2D
Imports CadLib

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Needs `sizes` to hold at least 34 entries, since indices 0 through 33 are each read exactly
    ''' once; fewer entries throw IndexOutOfRangeException part-way through the drawing. `textCol`
    ''' receives the 34 boxes in creation order, which is not the index order of `sizes`.
    ''' </summary>
    Private Sub louti107(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)
        ' Sets the shared fields from `a`, with b a fifth of a and c a twentieth; for example a =
        ' 100 gives b = 20 and c = 5. Neither field is read again in this method.
        b = a / 5
        c = b / 4

        ' Top-left corner of the plan view, so the plan's nominal Length × Width area is centred
        ' on CenterPt; for example CenterPt (500, 400), Length 400 and Width 300 give x = 300 and
        ' y = 250.
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2

        ' Vertical grid unit for the plan. With Width 300 it is 10, so the plan's rows 1 to 17 run
        ' from y+10 to y+170.
        Dim disy As Single = Width / 30

        ' Horizontal grid unit used by both the plan and the section; with Length 400 it is 20.
        Dim rectWidth As Single = Length / 20 ' 步宽

        ' Both calls run before any box is added, so boxes left by a previous call to this method
        ' are gone when the new 34 are added.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()

        Dim ptText1 As PointF ' text 
        Dim ptText2 As PointF

        Dim pt0 As PointF

        Dim txtBox As TextBox = Nothing


        ' Only this pen is created here and so disposed at the end; the stock Pens and Brushes
        ' used elsewhere are shared system objects and are not disposed.
        Dim linePen As New Pen(Color.LawnGreen, 5)

        Dim pt3 As PointF = Nothing ' 参照点    
        Dim ptc As PointF
        Dim pts1() As PointF
        Dim pts2() As PointF
        Dim pts3() As PointF
        Dim pts4() As PointF
        Dim pts5() As PointF
        Dim ptsLine() As PointF

        Dim ptTemp1 As CadLib.PointDouble
        Dim ptTemp2 As CadLib.PointDouble
        Dim ptTemp3 As CadLib.PointDouble


        Dim pta As PointF

        Dim ptb As PointF

        Dim textFontDis As Integer
        '画休息平台
        Dim j As Integer = 0
        ' Plan caption size in points, e.g. Width 300 gives CInt(10 − 2) = 8. The clamp keeps the
        ' size at least 1, because a zero or negative font size makes the Font constructor throw;
        ' CInt rounds halves to even, so Width 45 gives CInt(−0.5) = 0, which is then clamped to
        ' 1.
        textFontDis = CInt(Width / (30) - 2)
        If textFontDis < 1 Then textFontDis = 1

        ' The TL1 box spans grid columns 2 to 7 and is one row tall at the top of the plan. Its
        ' caption is offset 1.5 columns from the left edge.
        pta = New PointF(x + rectWidth * 2, y)
        ptb = New PointF(x + rectWidth * 7, y)

        g.DrawRectangle(Pens.LightBlue, pta.X, pta.Y, rectWidth * 5, disy)

        ptText1 = GetTextPt(pta, ptb)
        DrawSongtiText("TL1", textFontDis, Brushes.LightBlue, pta.X + rectWidth * 1.5, pta.Y)

        ' The TL2 box is drawn the same way, 15 rows lower, so the stair drawn between the two
        ' boxes occupies rows 1 to 15.
        pta = New PointF(x + rectWidth * 2, y + disy * 15)
        ptb = New PointF(x + rectWidth * 7, y + disy * 15)

        g.DrawRectangle(Pens.LightBlue, pta.X, pta.Y, rectWidth * 5, disy)

        ptText1 = GetTextPt(pta, ptb)
        DrawSongtiText("TL2", textFontDis, Brushes.LightBlue, pta.X + rectWidth * 1.5, pta.Y)


        ' The two side lines of the stair run at columns 2.5 and 6.5. They are inset half a column
        ' from each box edge, which leaves the gaps dimensioned by boxes 2 and 3.
        g.DrawLine(Pens.Yellow, x + rectWidth * 2.5, y + disy, x + rectWidth * 2.5, y + disy * 15)
        g.DrawLine(Pens.Yellow, x + rectWidth * 6.5, y + disy, x + rectWidth * 6.5, y + disy * 15)

        ' These loops give three groups of three tread lines, on rows 2–4, 7–9 and 12–14; the
        ' skipped rows separate the groups.
        For i As Integer = 1 To 3
            g.DrawLine(Pens.Yellow, x + rectWidth * 2.5, y + disy * (1 + i), x + rectWidth * 6.5, y + disy * (1 + i))
        Next
        For i As Integer = 6 To 8
            g.DrawLine(Pens.Yellow, x + rectWidth * 2.5, y + disy * (1 + i), x + rectWidth * 6.5, y + disy * (1 + i))
        Next
        For i As Integer = 11 To 13
            g.DrawLine(Pens.Yellow, x + rectWidth * 2.5, y + disy * (1 + i), x + rectWidth * 6.5, y + disy * (1 + i))
        Next

        '画双跑楼梯
        g.DrawLine(Pens.Red, x + rectWidth * 3.5, y + disy, x + rectWidth * 3.5, y + disy * 9)
        ' The barbs at the arrow ends use a fixed offset of 5 by 10 drawing units, so they do not
        ' scale with Length or Width.
        g.DrawLine(Pens.Red, x + rectWidth * 3.5, y + disy * 9, x + rectWidth * 3.5 + 5, y + disy * 9 - 10)
        g.DrawLine(Pens.Red, x + rectWidth * 5.5, y + disy * 7, x + rectWidth * 5.5, y + disy * 15)
        g.DrawLine(Pens.Red, x + rectWidth * 5.5, y + disy * 7, x + rectWidth * 5.5 - 5, y + disy * 7 + 10)


        '画第一个尺寸线
        pta = New PointF(x + rectWidth * 2.5, y + disy * 17)
        ptb = New PointF(x + rectWidth * 6.5, y + disy * 17)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)

        ' 第一个文字


        j = 0
        ' Each dimension box follows this pattern. GetTextBox receives the one-based box number
        ' and the matching `sizes` entry. The box is positioned at the point GetTextPt derives
        ' from the line's two ends, truncated to an integer Point.
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        '第二个尺寸线
        pta = New PointF(x + rectWidth * 6.5, y + disy * 2)
        ptb = New PointF(x + rectWidth * 7, y + disy * 2)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)

        ' 第二个文字
        j = 1
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        '第三个尺寸线
        pta = New PointF(x + rectWidth * 2, y + disy * 2)
        ptb = New PointF(x + rectWidth * 2.5, y + disy * 2)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)

        ' 第三个文字
        j = 2
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        '第四个尺寸线
        pta = New PointF(x + rectWidth * 1, y + disy * 1)
        ptb = New PointF(x + rectWidth * 1, y + disy * 4)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        ' 第四个文字
        j = 3
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)
        '第五个尺寸线
        pta = New PointF(x + rectWidth * 1, y + disy * 4)
        ptb = New PointF(x + rectWidth * 1, y + disy * 7)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        ' 第五个文字
        j = 4
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)
        '第六个尺寸线
        pta = New PointF(x + rectWidth * 1, y + disy * 7)
        ptb = New PointF(x + rectWidth * 1, y + disy * 9)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        ' 第六个文字
        j = 5
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)
        '第七个尺寸线
        pta = New PointF(x + rectWidth * 1, y + disy * 9)
        ptb = New PointF(x + rectWidth * 1, y + disy * 12)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        ' 第七个文字
        j = 6
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)
        '第八个尺寸线
        pta = New PointF(x + rectWidth * 1, y + disy * 12)
        ptb = New PointF(x + rectWidth * 1, y + disy * 15)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        ' 第八个文字
        j = 7
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        ' From here the vertical unit becomes Width/20 for the labels, the section and the
        ' details. With Width 300 it changes from 10 to 15 and the caption size from 8 to 13.
        disy = Width / 20 ' 尺寸线的距离
        textFontDis = CInt(Width / (20) - 2)
        If textFontDis < 1 Then textFontDis = 1

        ' The title is placed four of the new units above the plan's top edge.
        DrawSongtiText("三跑直行楼梯(单边靠墙)", textFontDis + 2, Brushes.White, x, y - disy * 4)

        DrawSongtiText("梯段阶数n1=", textFontDis + 1, Brushes.White, x, y + disy * 13)
        ' Each value box for the label block is placed five columns right of its caption. pta and
        ' ptb are the same point, so GetTextPt is given a zero-length pair.
        pta = New PointF(x + rectWidth * 5, y + disy * 13)
        ptb = pta
        ' The label rows go down in steps of two units, from 13 to 23, for boxes 24 to 29. With
        ' Width 300 the first row is at y+195, below the plan's lowest dimension line at y+170.
        j = 24
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        DrawSongtiText("梯段阶数n2=", textFontDis + 1, Brushes.White, x, y + disy * 15)
        pta = New PointF(x + rectWidth * 5, y + disy * 15)
        ptb = pta
        j = 25
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        DrawSongtiText("梯段阶数n3=", textFontDis + 1, Brushes.White, x, y + disy * 17)
        pta = New PointF(x + rectWidth * 5, y + disy * 17)
        ptb = pta
        j = 26
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        DrawSongtiText("栏杆高度:", textFontDis + 1, Brushes.White, x, y + disy * 19)
        pta = New PointF(x + rectWidth * 5, y + disy * 19)
        ptb = pta
        j = 27
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        DrawSongtiText("扶手距边:", textFontDis + 1, Brushes.White, x, y + disy * 21)
        pta = New PointF(x + rectWidth * 5, y + disy * 21)
        ptb = pta
        j = 28
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        DrawSongtiText("踢脚高度:", textFontDis + 1, Brushes.White, x, y + disy * 23)
        pta = New PointF(x + rectWidth * 5, y + disy * 23)
        ptb = pta
        j = 29
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        ' The section starts three columns to the right of x + Length, at the plan's top edge.
        pt3 = New PointF(x + CSng(Length) + rectWidth * 3, y)

        pts1 = Nothing

        '准备一个步数的台阶
        GetStep(pt3, rectWidth, disy, pts1, 6)
        g.DrawLines(Pens.Yellow, pts1)
        ' The outline under the first run goes one column right of pts1(1), three units down, one
        ' column back, and one unit up. It then ends one unit below the run's last point.
        pt0 = pts1(1)

        pt3 = New PointF(pt0.X + rectWidth, pt0.Y)

        pt0 = New PointF(pt3.X, pt3.Y + disy * 3)
        pta = New PointF(pt0.X - rectWidth, pt0.Y)
        ptb = New PointF(pta.X, pta.Y - disy)
        ptc = New PointF(pts1(pts1.Length - 1).X, pts1(pts1.Length - 1).Y + disy)


        ' ReDim with upper bound 4 gives the five-element array the outline needs.
        ReDim ptsLine(4)

        ptsLine(0) = pt3
        ptsLine(1) = pt0
        ptsLine(2) = pta
        ptsLine(3) = ptb
        ptsLine(4) = ptc

        g.DrawLines(Pens.Yellow, ptsLine)



        pts3 = Nothing

        ' GetStep1 continues from the last point of pts1. Only the first and last points of pts3
        ' and pts5 are read afterwards.
        GetStep1(pts1(pts1.Length - 1), rectWidth, disy, pts3)
        g.DrawLines(Pens.Yellow, pts3)
        pt3 = ptc
        ' The underside line continues from the previous outline end (ptc) to one column right of
        ' the end of pts3.
        pt0 = New PointF(pts3(pts3.Length - 1).X + rectWidth, pts3(pts3.Length - 1).Y)

        ReDim ptsLine(1)

        ptsLine(0) = pt3
        ptsLine(1) = pt0
        g.DrawLines(Pens.Yellow, ptsLine)

        ' This one-unit vertical dimension at the end of the pts3 segment feeds box 15.
        pta = New PointF(pt0.X, pt0.Y)
        ptb = New PointF(pt0.X, pt0.Y - disy)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)


        j = 15
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)



        pts4 = Nothing

        ' The next run starts where pts3 ends. Its underside line ends one unit below the run's
        ' last point.
        GetStep(pts3(pts3.Length - 1), rectWidth, disy, pts4, 6)
        g.DrawLines(Pens.Yellow, pts4)
        pt3 = pt0
        pt0 = New PointF(pts4(pts4.Length - 1).X, pts4(pts4.Length - 1).Y + disy)

        ReDim ptsLine(1)

        ptsLine(0) = pt3
        ptsLine(1) = pt0
        g.DrawLines(Pens.Yellow, ptsLine)


        pts5 = Nothing

        ' The last GetStep1 segment starts at the end of pts4, and its underside line is carried
        ' one column past its end.
        GetStep1(pts4(pts4.Length - 1), rectWidth, disy, pts5)
        g.DrawLines(Pens.Yellow, pts5)
        pt3 = pt0
        pt0 = New PointF(pts5(pts5.Length - 1).X + rectWidth, pts5(pts5.Length - 1).Y)

        ReDim ptsLine(1)

        ptsLine(0) = pt3
        ptsLine(1) = pt0
        g.DrawLines(Pens.Yellow, ptsLine)

        ' The one-unit vertical dimension at the end of pts5 feeds box 19.
        pta = New PointF(pt0.X, pt0.Y)
        ptb = New PointF(pt0.X, pt0.Y - disy)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        j = 19
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        pts2 = Nothing

        ' The final run starts at the end of pts5, and the five-point outline closes it. The
        ' outline runs one column right, one unit down, one column back, then to the run's last
        ' point.
        GetStep(pts5(pts5.Length - 1), rectWidth, disy, pts2, 6)
        g.DrawLines(Pens.Yellow, pts2)
        pt3 = pt0
        pt0 = New PointF(pts2(pts2.Length - 1).X + rectWidth, pts2(pts2.Length - 1).Y)
        pta = New PointF(pt0.X, pt0.Y + disy)
        ptb = New PointF(pta.X - rectWidth, pta.Y)
        ptc = New PointF(pts2(pts2.Length - 1).X, pts2(pts2.Length - 1).Y)

        ReDim ptsLine(4)

        ptsLine(0) = pt3
        ptsLine(1) = pt0
        ptsLine(2) = pta
        ptsLine(3) = ptb
        ptsLine(4) = ptc

        g.DrawLines(Pens.Yellow, ptsLine)
        ' pt3 is reused from here on as the end point of the whole chain. The landing-width
        ' dimension, the red span labels, the TL leaders and both detail positions are measured
        ' from it.
        pt3 = pts2(pts2.Length - 1)


        ' Three height dimensions share column pts1(1).X + 3 columns, and each spans one run's
        ' vertical extent. pts1 feeds box 10, pts3 to pts4 feeds box 9, and pts5 to pts2 feeds box
        ' 8.
        pta = New PointF(pts1(1).X + rectWidth * 3, pts1(1).Y)
        ptb = New PointF(pts1(1).X + rectWidth * 3, pts1(pts1.Length - 1).Y)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        j = 10
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        pta = New PointF(pts1(1).X + rectWidth * 3, pts3(0).Y)
        ptb = New PointF(pts1(1).X + rectWidth * 3, pts4(pts4.Length - 1).Y)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        j = 9
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        pta = New PointF(pts1(1).X + rectWidth * 3, pts5(0).Y)
        ptb = New PointF(pts1(1).X + rectWidth * 3, pts2(pts2.Length - 1).Y)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        j = 8
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        '画踢脚高


        pt0 = pts1(2)

        ' A short tick and leader are drawn at pts1(2). The two 315° GetExtendPt calls at
        ' distances 10 and −10 supply the ends of the tick drawn through that point.
        ptTemp1 = New PointDouble(pt0.X, pt0.Y)

        ptTemp2 = ComponentMath.GetExtendPt(ptTemp1, 315, 10)
        ptTemp1 = New PointDouble(pt0.X, pt0.Y)
        ptTemp3 = ComponentMath.GetExtendPt(ptTemp1, 315, -10)

        g.DrawLine(Pens.White, CSng(ptTemp2.X), CSng(ptTemp2.Y), CSng(ptTemp3.X), CSng(ptTemp3.Y))
        ptTemp1 = New PointDouble(pt0.X, pt0.Y)
        ' A 20-unit leader at 45° from the same point; its far end is where the box is anchored.
        ptTemp2 = ComponentMath.GetExtendPt(ptTemp1, 45, 20)

        g.DrawLine(Pens.White, pt0.X, pt0.Y, CSng(ptTemp2.X), CSng(ptTemp2.Y))

        j = 14
        txtBox = GetTextBox(j + 1, sizes(j))
        ' Both ends of the pair are the leader tip, so the box is anchored at that single point;
        ' this one feeds box 14.
        pta = New PointF(ptTemp2.X, ptTemp2.Y)
        ptb = pta
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        ' The same tick and leader are drawn for the pts4 run, feeding box 18.
        pt0 = pts4(2)

        ptTemp1 = New PointDouble(pt0.X, pt0.Y)

        ptTemp2 = ComponentMath.GetExtendPt(ptTemp1, 315, 10)
        ptTemp1 = New PointDouble(pt0.X, pt0.Y)
        ptTemp3 = ComponentMath.GetExtendPt(ptTemp1, 315, -10)

        g.DrawLine(Pens.White, CSng(ptTemp2.X), CSng(ptTemp2.Y), CSng(ptTemp3.X), CSng(ptTemp3.Y))
        ptTemp1 = New PointDouble(pt0.X, pt0.Y)
        ptTemp2 = ComponentMath.GetExtendPt(ptTemp1, 45, 20)

        g.DrawLine(Pens.White, pt0.X, pt0.Y, CSng(ptTemp2.X), CSng(ptTemp2.Y))

        j = 18
        txtBox = GetTextBox(j + 1, sizes(j))
        pta = New PointF(ptTemp2.X, ptTemp2.Y)
        ptb = pta
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        ' The same tick and leader are drawn for the pts2 run, feeding box 22.
        pt0 = pts2(2)

        ptTemp1 = New PointDouble(pt0.X, pt0.Y)

        ptTemp2 = ComponentMath.GetExtendPt(ptTemp1, 315, 10)
        ptTemp1 = New PointDouble(pt0.X, pt0.Y)
        ptTemp3 = ComponentMath.GetExtendPt(ptTemp1, 315, -10)

        g.DrawLine(Pens.White, CSng(ptTemp2.X), CSng(ptTemp2.Y), CSng(ptTemp3.X), CSng(ptTemp3.Y))
        ptTemp1 = New PointDouble(pt0.X, pt0.Y)
        ptTemp2 = ComponentMath.GetExtendPt(ptTemp1, 45, 20)

        g.DrawLine(Pens.White, pt0.X, pt0.Y, CSng(ptTemp2.X), CSng(ptTemp2.Y))

        j = 22
        txtBox = GetTextBox(j + 1, sizes(j))
        pta = New PointF(ptTemp2.X, ptTemp2.Y)
        ptb = pta
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        '画宽度尺寸线
        pta = New PointF(pts1(1).X + rectWidth * 2, pts1(1).Y)
        ptb = New PointF(pts1(1).X + rectWidth * 2, pts1(1).Y + disy)


        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        j = 11
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        '画第二个踏步 b2 尺寸线

        pt0 = pts4(3)
        ' The tread-width dimension for the pts4 run is one column long and one unit above
        ' pts4(3). Only its start gets a mark, the "b2=" caption sits two columns left and two
        ' units up, and the box is 16.
        pta = New PointF(pt0.X, pt0.Y - disy)
        ptb = New PointF(pt0.X + rectWidth, pt0.Y - disy)

        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(pta, False)
        DrawSongtiText("b2=", textFontDis, Brushes.White, pt0.X - rectWidth * 2, pt0.Y - disy * 2)
        j = 16
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        'b3
        pt0 = pts1(3)
        ' The same layout is used at pts1(3) for "b3=", with box 12.
        pta = New PointF(pt0.X, pt0.Y - disy)
        ptb = New PointF(pt0.X + rectWidth, pt0.Y - disy)

        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(pta, False)
        DrawSongtiText("b3=", textFontDis, Brushes.White, pt0.X - rectWidth * 2, pt0.Y - disy * 2)

        j = 12
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        'b1
        pt0 = pts2(3)
        ' The same layout is used at pts2(3) for "b1=", with box 20.
        pta = New PointF(pt0.X, pt0.Y - disy)
        ptb = New PointF(pt0.X + rectWidth, pt0.Y - disy)

        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(pta, False)

        DrawSongtiText("b1=", textFontDis, Brushes.White, pt0.X - rectWidth * 2, pt0.Y - disy * 2)
        j = 20
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        '画第i个高度
        pt0 = pts4(5)
        ' The riser-height dimension goes one unit up from pts4(5). Only its upper end is marked,
        ' and the "h2=" caption feeds box 17.
        pta = New PointF(pt0.X, pt0.Y)
        ptb = New PointF(pt0.X, pt0.Y - disy)

        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(ptb, True)
        DrawSongtiText("h2=", textFontDis, Brushes.White, pt0.X - rectWidth * 2, pt0.Y - disy)

        j = 17
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        ' The same layout is used at pts1(5) for "h3=", with box 13.
        pt0 = pts1(5)
        pta = New PointF(pt0.X, pt0.Y)
        ptb = New PointF(pt0.X, pt0.Y - disy)

        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(ptb, True)
        DrawSongtiText("h3=", textFontDis, Brushes.White, pt0.X - rectWidth * 2, pt0.Y - disy)

        j = 13
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        ' The same layout is used at pts2(5) for "h1=", with box 21.
        pt0 = pts2(5)
        pta = New PointF(pt0.X, pt0.Y)
        ptb = New PointF(pt0.X, pt0.Y - disy)

        g.DrawLine(Pens.White, pta, ptb)
        DrawBZLine(ptb, True)
        DrawSongtiText("h1=", textFontDis, Brushes.White, pt0.X - rectWidth * 2, pt0.Y - disy)

        j = 21
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        ' 画休息平台宽


        pta = New PointF(pt3.X - rectWidth, pt3.Y - disy)
        ptb = New PointF(pt3.X - rectWidth, pt3.Y)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)

        j = 23
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        '休息平台尺寸线
        pta = New PointF(pts2(pts2.Length - 1).X + rectWidth, pt3.Y + disy * 2)
        ptb = New PointF(pts5(pts5.Length - 1).X + rectWidth, pt3.Y + disy * 2)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        ptText1 = GetTextPt(pta, ptb)
        DrawSongtiText("(n1-1)*b1", textFontDis, Brushes.Red, ptText1.X - rectWidth, ptText1.Y)

        pta = New PointF(pts4(pts4.Length - 1).X, pt3.Y + disy * 2)
        ptb = New PointF(pts3(pts3.Length - 1).X, pt3.Y + disy * 2)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        ptText1 = GetTextPt(pta, ptb)
        DrawSongtiText("(n2-1)*b2", textFontDis, Brushes.Red, ptText1.X - rectWidth, ptText1.Y)


        ' This span runs from the end of pts1 back to one column left of its start, so ptb lies
        ' left of pta.
        pta = New PointF(pts1(pts1.Length - 1).X, pt3.Y + disy * 2)
        ptb = New PointF(pts1(0).X - rectWidth, pt3.Y + disy * 2)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)
        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)

        ptText1 = GetTextPt(pta, ptb)
        DrawSongtiText("(n3-1)*b3", textFontDis, Brushes.Red, ptText1.X - rectWidth, ptText1.Y)


        ' The TL leaders start at pt3 and at pts1(1), offset by Length/40 and Width/40; with
        ' Length 400 and Width 300 that is 10 and 7.5. They drop two and four units, where the TL2
        ' and TL1 captions go.
        g.DrawLine(Pens.White, pt3.X + CSng(Length / 40), pt3.Y + CSng(Width / 40), pt3.X + CSng(Length / 40), pt3.Y + disy * 2 + CSng(Width / 40))
        g.DrawLine(Pens.White, pts1(1).X + CSng(Length / 40), pts1(1).Y + CSng(Width / 40), pts1(1).X + CSng(Length / 40), pts1(1).Y + disy * 4 + CSng(Width / 40))

        DrawSongtiText("TL2", textFontDis, Brushes.LightBlue, pt3.X + CSng(Length / 40), pt3.Y + disy * 2 + CSng(Width / 40))
        DrawSongtiText("TL1", textFontDis, Brushes.LightBlue, pts1(1).X + CSng(Length / 40), pts1(1).Y + disy * 4 + CSng(Width / 40))

        ' 画详图

        disy = Width / 20 ' 尺寸线的距离
        ' These lines recompute the same formulas already in force, so the details use the
        ' section's scale.
        rectWidth = Length / 20 ' 步宽
        textFontDis = CInt(Width / (20) - 2)
        If textFontDis < 1 Then textFontDis = 1

        ' 画休息平台一。
        x = pt3.X - rectWidth * 3
        ' The first detail box sits three columns left of pt3 and seven units below it.
        y = pt3.Y + disy * 7


        pta = New PointF(x, y)

        ' The box is two columns wide and three units tall. Its width dimension one unit below
        ' feeds box 30, and its height dimension half a column to the right feeds box 31.
        g.DrawRectangle(Pens.LightBlue, pta.X, pta.Y, rectWidth * 2, disy * 3)

        pta = New PointF(pta.X, pta.Y + disy * 4)
        ptb = New PointF(pta.X + rectWidth * 2, pta.Y)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)
        j = 30
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        pta = New PointF(x + rectWidth * 2.5, y)
        ptb = New PointF(x + rectWidth * 2.5, y + disy * 3)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        j = 31

        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        ' A thick green line five units down marks the TL1 level for this detail.
        g.DrawLine(linePen, x, y + disy * 5, x + rectWidth * 2, y + disy * 5)
        pta = New PointF(x, y + disy * 5)
        ptb = New PointF(x + rectWidth * 2, y + disy * 5)

        ptText2 = GetTextPt(pta, ptb)
        DrawSongtiText("TL1", textFontDis, Brushes.LightBlue, ptText2.X - rectWidth * 0.5, ptText2.Y)

        ' 画休息平台二。
        x = pt3.X - rectWidth * 3 + rectWidth * 3.5
        ' The second detail is 3.5 columns right of the first. That leaves a 1.5-column gap, where
        ' the first detail's height dimension at 2.5 columns falls.
        y = pt3.Y + disy * 7


        pta = New PointF(x, y)

        ' This detail has the same layout as the first, with boxes 32 and 33 and a TL2 level line.
        g.DrawRectangle(Pens.LightBlue, pta.X, pta.Y, rectWidth * 2, disy * 3)

        pta = New PointF(pta.X, pta.Y + disy * 4)
        ptb = New PointF(pta.X + rectWidth * 2, pta.Y)
        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, False)
        DrawBZLine(ptb, False)

        j = 32
        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)

        pta = New PointF(x + rectWidth * 2.5, y)
        ptb = New PointF(x + rectWidth * 2.5, y + disy * 3)

        g.DrawLine(Pens.White, pta.X, pta.Y, ptb.X, ptb.Y)

        DrawBZLine(pta, True)
        DrawBZLine(ptb, True)
        j = 33

        txtBox = GetTextBox(j + 1, sizes(j))
        ptText1 = GetTextPt(pta, ptb)
        txtBox.Location = New Point(ptText1.X, ptText1.Y)
        pnlshow.Controls.Add(txtBox)
        textCol.Add(txtBox)


        g.DrawLine(linePen, x, y + disy * 5, x + rectWidth * 2, y + disy * 5)
        pta = New PointF(x, y + disy * 5)
        ptb = New PointF(x + rectWidth * 2, y + disy * 5)

        ptText2 = GetTextPt(pta, ptb)
        DrawSongtiText("TL2", textFontDis, Brushes.LightBlue, ptText2.X - rectWidth * 0.5, ptText2.Y)

        ' The pen is disposed only after its last use at the TL2 level line.
        linePen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a caption with the shared Graphics at the given point. The size is taken in points
    ''' because the Font constructor is given no unit; callers pass sizes of at least 1 thanks to
    ''' their clamps.
    ''' </summary>
    Private Sub DrawSongtiText(ByVal s As String, ByVal size As Single, ByVal brush As Brush, ByVal px As Single, ByVal py As Single)
        ' A new Font is created for each caption and disposed right after drawing, so no font
        ' object outlives the call.
        Using f As New Font("宋体", size)
            g.DrawString(s, f, brush, px, py)
        End Using
    End Sub


End Class
