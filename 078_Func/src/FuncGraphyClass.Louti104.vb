' Draws a parameter sketch of a two-flight straight stair, with one side against a wall, onto the
' shared graphics surface g. Editable text boxes are laid over the sketch, one for each dimension.
' A plan view goes in the upper left, and labelled entry rows go below it. A section through both
' flights and the landing hangs from the right edge of the area, with two beam cross-sections
' under it. Every position scales from the area given by Length and Width around CenterPt. Each
' box is added to both the panel and textCol.
Imports CadLib
Imports SqlDB
Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Length and Width are the drawing area size. sizes must hold at least 26 entries, because
    ''' slots 0 through 25 are each read once. textCol receives the boxes in drawing order, not slot
    ''' order (0, 1, 2, 4, 3, 5, 17 and so on). Nothing here clears textCol first, so callers that
    ''' read it by position rely on that order.
    ''' </summary>
    Private Sub louti104(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' The area is a 20 by 20 grid, where hei is one row and FirstWid is one column. For Length
        ' 400 and Width 300, FirstWid is 20 and hei is 15. startX and startY put the top-left
        ' corner at CenterPt minus half of each size.
        Dim hei As Single = Width / 20
        Dim FirstWid As Single = Length / 20
        Dim startX As Single = CenterPt.X - Length / 2
        Dim startY As Single = CenterPt.Y - Width / 2
        Dim c_AberID As Integer
        Dim fontsize As Integer
        Dim pt0, pt1, pt2, pt3, pt4 As PointF
        Dim firstPt As PointF
        Dim pts(), pts1(), pts2(), pts3() As PointF
        Dim pt As PointF
        Dim pt_1, pt_2 As PointDouble
        Dim loc1, loc2, textpt As PointF
        Dim txt As TextBox
        '清空
        ClearPanelBoxes(pnlshow)
        ' The panel loses all earlier boxes before new ones are added, so after the call only this
        ' layout's boxes are on it.
        pnlshow.Controls.Clear()
        loc1 = Nothing
        loc2 = Nothing
        textpt = Nothing
        txt = Nothing

        Dim redpen As New Pen(Color.LawnGreen, 5)
        Dim mPt As PointF, LastPt As PointF
        LastPt = Nothing
        c_AberID = 0
        ' Font size follows the row height: Width 300 gives 15 - 2 = 13. The Double is rounded on
        ' assignment to Integer. A small area, such as Width 30 giving -0.5 which rounds to 0, is
        ' clamped to 1 so Font gets a positive size. Labels use one point more and the title two.
        fontsize = Width / 20 - 2
        If fontsize < 1 Then fontsize = 1
        Dim txtFont As New Font("宋体", fontsize)
        Dim labelFont As New Font("宋体", fontsize + 1)
        Dim titleFont As New Font("宋体", fontsize + 2)
        Dim i As Integer
        '标准层平面图
        loc1 = New PointF(startX + FirstWid * 2, startY)
        loc2 = New PointF(startX + FirstWid * 7, startY)
        g.DrawRectangle(Pens.LightBlue, loc1.X, loc1.Y, FirstWid * 5, hei)
        textpt = GetTextPt(loc1, loc2)
        g.DrawString("TL1", txtFont, Brushes.LightBlue, loc1.X + FirstWid * 1.5, loc1.Y)
        loc1 = New PointF(startX + FirstWid * 2, startY + hei * 10)
        loc2 = New PointF(startX + FirstWid * 7, startY + hei * 10)
        g.DrawRectangle(Pens.LightBlue, loc1.X, loc1.Y, FirstWid * 5, hei)
        textpt = GetTextPt(loc1, loc2)
        g.DrawString("TL2", txtFont, Brushes.LightBlue, loc1.X + FirstWid * 1.5, loc1.Y)
        ' Walls run between the beams at columns 2.5 and 6.5. The loops add tread lines at rows 2
        ' to 4 and 7 to 9, leaving rows 5 and 6 open for the landing.
        g.DrawLine(Pens.Yellow, startX + FirstWid * 2.5, startY + hei, startX + FirstWid * 2.5, startY + hei * 10)
        g.DrawLine(Pens.Yellow, startX + FirstWid * 6.5, startY + hei, startX + FirstWid * 6.5, startY + hei * 10)
        For i = 1 To 3
            g.DrawLine(Pens.Yellow, startX + FirstWid * 2.5, startY + hei * (1 + i), startX + FirstWid * 6.5, startY + hei * (1 + i))
        Next
        For i = 6 To 8
            g.DrawLine(Pens.Yellow, startX + FirstWid * 2.5, startY + hei * (1 + i), startX + FirstWid * 6.5, startY + hei * (1 + i))
        Next
        '标准层上行箭头
        g.DrawLine(Pens.Red, startX + FirstWid * 3.5, startY + hei, startX + FirstWid * 3.5, startY + hei * 4)
        ' The up arrow ends at row 4 on column 3.5. Its head is a single fixed 3 by 4 pixel tick
        ' that does not grow with the area.
        g.DrawLine(Pens.Red, startX + FirstWid * 3.5, startY + hei * 4, startX + FirstWid * 3.5 + 3, startY + hei * 4 - 4)
        '标准层下行箭头
        g.DrawLine(Pens.Red, startX + FirstWid * 5.5, startY + hei * 7, startX + FirstWid * 5.5, startY + hei * 10)
        ' The down arrow starts at row 7 on column 5.5, with the same fixed-size tick at its top
        ' end.
        g.DrawLine(Pens.Red, startX + FirstWid * 5.5, startY + hei * 7, startX + FirstWid * 5.5 - 3, startY + hei * 7 + 4)
        '梯顶平台线
        loc1 = New PointF(startX + FirstWid * 2.5, startY + hei * 12)
        loc2 = New PointF(startX + FirstWid * 6.5, startY + hei * 12)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, False)
        DrawBZLine(loc2, False)
        c_AberID = 0
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '梯顶栏杆和扶手尺寸
        loc1 = New PointF(startX + FirstWid * 6.5, startY + hei * 2)
        loc2 = New PointF(startX + FirstWid * 7, startY + hei * 2)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, False)
        DrawBZLine(loc2, False)
        c_AberID = 1
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        loc1 = New PointF(startX + FirstWid * 2, startY + hei * 2)
        loc2 = New PointF(startX + FirstWid * 2.5, startY + hei * 2)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, False)
        DrawBZLine(loc2, False)
        c_AberID = 2
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        '标准层高
        loc1 = New PointF(startX + FirstWid, startY + hei)
        loc2 = New PointF(startX + FirstWid, startY + hei * 10)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 4
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '第一跑高
        loc1 = New PointF(startX + FirstWid, startY + hei)
        loc2 = New PointF(startX + FirstWid, startY + hei * 4)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 3
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '第二跑高
        loc1 = New PointF(startX + FirstWid, startY + hei * 7)
        loc2 = New PointF(startX + FirstWid, startY + hei * 10)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 5
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        ' The title sits four rows above the area. The labels below the plan go every two rows
        ' from row 14 to row 22, each with its box at column 5. Because loc2 equals loc1,
        ' GetTextPt gets a zero-length segment and places the box from that single point.
        g.DrawString("双跑直行楼梯(单边靠墙)", titleFont, Brushes.White, startX, startY - hei * 4)
        g.DrawString("梯段阶数n1=", labelFont, Brushes.White, startX, startY + hei * 14)
        loc1 = New PointF(startX + FirstWid * 5, startY + hei * 14)
        loc2 = loc1
        c_AberID = 17
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        g.DrawString("梯段阶数n2=", labelFont, Brushes.White, startX, startY + hei * 16)
        loc1 = New PointF(startX + FirstWid * 5, startY + hei * 16)
        loc2 = loc1
        c_AberID = 18
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        g.DrawString("栏杆高度:", labelFont, Brushes.White, startX, startY + hei * 18)
        loc1 = New PointF(startX + FirstWid * 5, startY + hei * 18)
        loc2 = loc1
        c_AberID = 19
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        g.DrawString("扶手距边:", labelFont, Brushes.White, startX, startY + hei * 20)
        loc1 = New PointF(startX + FirstWid * 5, startY + hei * 20)
        loc2 = loc1
        c_AberID = 20
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        g.DrawString("踢脚高度:", labelFont, Brushes.White, startX, startY + hei * 22)
        loc1 = New PointF(startX + FirstWid * 5, startY + hei * 22)
        loc2 = loc1
        c_AberID = 21
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)



        '第一跑
        mPt = New PointF(startX + Length, startY)
        pts1 = Nothing
        GetStep(mPt, FirstWid, hei, pts1, 6)
        g.DrawLines(Pens.Yellow, pts1)
        firstPt = pts1(1)


        '第一跑标注
        pt0 = New PointF(firstPt.X + FirstWid, firstPt.Y)
        pt1 = New PointF(firstPt.X + FirstWid, firstPt.Y + hei * 3)
        pt2 = New PointF(pt1.X - FirstWid, pt1.Y)
        pt3 = New PointF(pt2.X, pt2.Y - hei)
        pt4 = New PointF(pts1(pts1.Length - 1).X, pts1(pts1.Length - 1).Y + hei)
        pts = {pt0, pt1, pt2, pt3, pt4}
        g.DrawLines(Pens.Yellow, pts)

        '楼梯平台
        pts3 = Nothing
        ' The landing begins at the first flight's last point. A closing line runs from pt4 to one
        ' column right of the landing's end. That point, pt1, is where slot 12's one-row height
        ' mark is drawn.
        GetStep1(pts1(pts1.Length - 1), FirstWid, hei, pts3)
        g.DrawLines(Pens.Yellow, pts3)
        pt0 = pt4
        pt1 = New PointF(pts3(pts3.Length - 1).X + FirstWid, pts3(pts3.Length - 1).Y)
        pts = {pt0, pt1}
        g.DrawLines(Pens.Yellow, pts)
        '楼梯平台上标高
        loc1 = New PointF(pt1.X, pt1.Y)
        loc2 = New PointF(pt1.X, pt1.Y - hei)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 12
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        '第二跑
        pts2 = Nothing
        ' The second flight starts at the landing's last point. pts1, pts3 and pts2 therefore form
        ' one chain, and moving any of them shifts the ones after it.
        GetStep(pts3(pts3.Length - 1), FirstWid, hei, pts2, 6)
        g.DrawLines(Pens.Yellow, pts2)
        '第二跑标注
        pt0 = pt1
        pt1 = New PointF(pts2(pts2.Length - 1).X + FirstWid, pts2(pts2.Length - 1).Y)
        pt2 = New PointF(pt1.X, pt1.Y + hei)
        pt3 = New PointF(pt2.X - FirstWid, pt2.Y)
        pt4 = New PointF(pts2(pts2.Length - 1).X, pts2(pts2.Length - 1).Y)
        pts = {pt0, pt1, pt2, pt3, pt4}
        g.DrawLines(Pens.Yellow, pts)
        mPt = pts2(pts2.Length - 1)

        '第一跑上宽度标注
        loc1 = New PointF(firstPt.X + FirstWid * 3, firstPt.Y)
        loc2 = New PointF(firstPt.X + FirstWid * 3, pts1(pts1.Length - 1).Y)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 7
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '第二跑宽度标注
        loc1 = New PointF(firstPt.X + FirstWid * 3, pts3(0).Y)
        loc2 = New PointF(firstPt.X + FirstWid * 3, pts2(pts2.Length - 1).Y)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 6
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '总下标高
        pt = pts1(2)
        pt_1 = ComponentMath.GetExtendPt(New PointDouble(pt.X, pt.Y), 315, 10)
        pt_2 = ComponentMath.GetExtendPt(New PointDouble(pt.X, pt.Y), 315, -10)
        g.DrawLine(Pens.White, CSng(pt_1.X), CSng(pt_1.Y), CSng(pt_2.X), CSng(pt_2.Y))
        pt_1 = ComponentMath.GetExtendPt(New PointDouble(pt.X, pt.Y), 45, 20)
        g.DrawLine(Pens.White, pt.X, pt.Y, CSng(pt_1.X), CSng(pt_1.Y))
        c_AberID = 11
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        loc1 = New PointF(pt_1.X, pt_1.Y)
        loc2 = loc1
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        '总上标高
        pt = pts2(2)
        pt_1 = ComponentMath.GetExtendPt(New PointDouble(pt.X, pt.Y), 315, 10)
        pt_2 = ComponentMath.GetExtendPt(New PointDouble(pt.X, pt.Y), 315, -10)
        g.DrawLine(Pens.White, CSng(pt_1.X), CSng(pt_1.Y), CSng(pt_2.X), CSng(pt_2.Y))
        pt_1 = ComponentMath.GetExtendPt(New PointDouble(pt.X, pt.Y), 45, 20)
        g.DrawLine(Pens.White, pt.X, pt.Y, CSng(pt_1.X), CSng(pt_1.Y))
        c_AberID = 15
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        loc1 = New PointF(pt_1.X, pt_1.Y)
        loc2 = loc1
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '第一跑高
        loc1 = New PointF(firstPt.X + FirstWid * 2, firstPt.Y)
        loc2 = New PointF(firstPt.X + FirstWid * 2, firstPt.Y + hei)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 8
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '三步高标注
        pt = pts2(3)
        loc1 = New PointF(pt.X, pt.Y - hei)
        loc2 = New PointF(pt.X + FirstWid, pt.Y - hei)
        g.DrawLine(Pens.White, loc1, loc2)
        DrawBZLine(loc1, False)
        g.DrawString("b1=", txtFont, Brushes.White, pt.X - FirstWid * 2, pt.Y - hei * 2)
        c_AberID = 9
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '三步宽标注
        pt = pts1(3)
        loc1 = New PointF(pt.X, pt.Y - hei)
        loc2 = New PointF(pt.X + FirstWid, pt.Y - hei)
        g.DrawLine(Pens.White, loc1, loc2)
        DrawBZLine(loc1, False)
        g.DrawString("b2=", txtFont, Brushes.White, pt.X - FirstWid * 2, pt.Y - hei * 2)
        c_AberID = 13
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)


        '第一跑平台高
        pt = pts2(5)
        loc1 = New PointF(pt.X, pt.Y)
        loc2 = New PointF(pt.X, pt.Y - hei)
        g.DrawLine(Pens.White, loc1, loc2)
        DrawBZLine(loc2, True)
        g.DrawString("h1=", txtFont, Brushes.White, pt.X - FirstWid * 2, pt.Y - hei)
        c_AberID = 10
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '第二跑平台高
        pt = pts1(5)
        loc1 = New PointF(pt.X, pt.Y)
        loc2 = New PointF(pt.X, pt.Y - hei)
        g.DrawLine(Pens.White, loc1, loc2)
        DrawBZLine(loc2, True)
        g.DrawString("h2=", txtFont, Brushes.White, pt.X - FirstWid * 2, pt.Y - hei)
        c_AberID = 14
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)

        '第一跑长度标注
        loc1 = New PointF(mPt.X - FirstWid, mPt.Y - hei)
        loc2 = New PointF(mPt.X - FirstWid, mPt.Y)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 16
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        '第二跑长度标注
        loc1 = New PointF(mPt.X + FirstWid, mPt.Y + hei * 2)
        loc2 = New PointF(pts2(0).X, mPt.Y + hei * 2)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, False)
        DrawBZLine(loc2, False)
        textpt = GetTextPt(loc1, loc2)
        g.DrawString("(n1-1)*b1", txtFont, Brushes.Red, textpt.X - FirstWid, textpt.Y)
        '第二跑宽标注
        loc1 = New PointF(firstPt.X, mPt.Y + hei * 2)
        loc2 = New PointF(pts1(pts1.Length - 1).X, mPt.Y + hei * 2)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, False)
        DrawBZLine(loc2, False)
        textpt = GetTextPt(loc1, loc2)
        g.DrawString("(n2-1)*b2", txtFont, Brushes.Red, textpt.X - FirstWid, textpt.Y)
        ' The offsets Length/40 and Width/40 equal half a column and half a row. Leaders drop two
        ' rows from mPt and four rows from firstPt to the TL2 and TL1 names.
        g.DrawLine(Pens.White, mPt.X + Length / 40, mPt.Y + Width / 40, mPt.X + Length / 40, mPt.Y + hei * 2 + Width / 40)
        g.DrawLine(Pens.White, firstPt.X + Length / 40, firstPt.Y + Width / 40, firstPt.X + Length / 40, firstPt.Y + hei * 4 + Width / 40)
        g.DrawString("TL2", txtFont, Brushes.LightBlue, mPt.X + Length / 40, mPt.Y + hei * 2 + Width / 40)
        g.DrawString("TL1", txtFont, Brushes.LightBlue, firstPt.X + Length / 40, firstPt.Y + hei * 4 + Width / 40)
        '边梁平台
        startX = mPt.X
        startY = mPt.Y + hei * 7

        loc1 = New PointF(startX, startY)
        g.DrawRectangle(Pens.LightBlue, loc1.X, loc1.Y, FirstWid * 2, hei * 3)
        loc1 = New PointF(loc1.X, loc1.Y + hei * 4)
        loc2 = New PointF(loc1.X + FirstWid * 2, loc1.Y)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, False)
        DrawBZLine(loc2, False)
        c_AberID = 22
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        ' loc1.X still equals startX here. The height line therefore lands at startX plus 2.5
        ' columns, half a column past the rectangle.
        loc1 = New PointF(loc1.X + FirstWid * 2.5, startY)
        loc2 = New PointF(loc1.X, loc1.Y + hei * 3)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 23
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        ' A 5-pixel LawnGreen bar at row 5 below the block carries the beam name. The name is
        ' placed half a column left of the bar's midpoint from GetTextPt.
        g.DrawLine(redpen, startX, startY + hei * 5, startX + FirstWid * 2, startY + hei * 5)
        LastPt = GetTextPt(New PointF(startX, startY + hei * 5), New PointF(startX + FirstWid * 2, startY + hei * 5))
        g.DrawString("TL1", txtFont, Brushes.LightBlue, LastPt.X - FirstWid * 0.5, LastPt.Y)

        ' The second block reuses the same offsets from a start moved 3.5 columns right, and fills
        ' slots 24 and 25.
        startX = mPt.X + FirstWid * 3.5
        startY = mPt.Y + hei * 7

        loc1 = New PointF(startX, startY)
        g.DrawRectangle(Pens.LightBlue, loc1.X, loc1.Y, FirstWid * 2, hei * 3)
        loc1 = New PointF(loc1.X, loc1.Y + hei * 4)
        loc2 = New PointF(loc1.X + FirstWid * 2, loc1.Y)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, False)
        DrawBZLine(loc2, False)
        c_AberID = 24
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        loc1 = New PointF(loc1.X + FirstWid * 2.5, startY)
        loc2 = New PointF(loc1.X, loc1.Y + hei * 3)
        g.DrawLine(Pens.White, loc1.X, loc1.Y, loc2.X, loc2.Y)
        DrawBZLine(loc1, True)
        DrawBZLine(loc2, True)
        c_AberID = 25
        txt = GetTextBox(c_AberID + 1, sizes(c_AberID))
        textpt = GetTextPt(loc1, loc2)
        txt.Location = New Point(textpt.X, textpt.Y)
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        g.DrawLine(redpen, startX, startY + hei * 5, startX + FirstWid * 2, startY + hei * 5)
        LastPt = GetTextPt(New PointF(startX, startY + hei * 5), New PointF(startX + FirstWid * 2, startY + hei * 5))
        g.DrawString("TL2", txtFont, Brushes.LightBlue, LastPt.X - FirstWid * 0.5, LastPt.Y)
        ' The pen and fonts are created in this call and released here, after their last use. Any
        ' drawing added later must go above these lines.
        redpen.Dispose()
        txtFont.Dispose()
        labelFont.Dispose()
        titleFont.Dispose()


    End Sub

End Class
