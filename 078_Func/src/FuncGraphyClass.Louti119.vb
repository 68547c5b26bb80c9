' Draws a parameter-entry diagram for a three-flight staircase onto the shared Graphics g and
' places an editable TextBox beside each dimension. louti119 empties the panel and derives two
' drawing units from Length and Width. It then draws a plan sketch, a column of labelled values,
' three stepped flights side by side and a small rectangular section, in that order. Each
' dimension is a white line with DrawBZLine marks, and its box comes from GetTextBox(i + 1,
' sizes(i)) placed at GetTextPt of the line's ends. At the end every panel control is appended to
' textCol, so callers receive the boxes in placement order, not in index order.
Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Length and Width set the scale of the whole drawing. sizes is read at indices 0 through 31,
    ''' each exactly once, so it needs at least 32 entries. textCol is appended to and never
    ''' cleared, so the caller must pass an empty collection to get only this diagram's 32 boxes.
    ''' </summary>
    Private Sub louti119(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        BZLength = BZLengthBase / 4

        Dim pts() As PointF
        Dim sp1 As PointF
        BZLength = BZLengthBase / 4
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim pen1 As New Pen(Color.LawnGreen, 5)
        ' Everything is placed relative to this origin. Example: CenterPt (500,300), Length 400
        ' and Width 300 give xlen 100 and ylen 150.
        Dim xlen As Single = CenterPt.X - Length
        Dim ylen As Single = CenterPt.Y - Width / 2
        Dim tlx, tly As Single
        ' wid1 is the horizontal unit and wid2 the vertical unit. With Length 400 and Width 300
        ' they are 20 and 15. Some vertical offsets below use wid1, so shapes stretch when Length
        ' and Width differ.
        Dim wid1 As Single = Length / 20
        Dim wid2 As Single = Width / 20
        Dim sp2 As PointF
        Dim i As Integer = 0
        ' Assigning the Double result to an Integer rounds it, with halves going to even. Width
        ' 250 gives 12.5 - 2 = 10.5, which becomes 10.
        Dim textboxsize As Integer = Width / 20 - 2
        ' Font throws for a size of zero or less. The clamp keeps narrow panels working: Width 50
        ' gives 0.5, which rounds to 0 and is raised to 1.
        If textboxsize < 1 Then
            textboxsize = 1
        End If
        ' The three fonts step up by one point each, for labels, value captions and the title.
        ' They are created per call and disposed at the end.
        Dim labelFont As New Font("宋体", textboxsize)
        Dim labelFont1 As New Font("宋体", textboxsize + 1)
        Dim titleFont As New Font("宋体", textboxsize + 2)
        Dim textb As TextBox = Nothing

        Dim tmppt1 As New PointF
        Dim tmppt2 As New PointF

        Dim tmppt3, tmppt4 As PointF

        Dim Pta1, Pta2 As CadLib.PointDouble

        ' Plan sketch: the top and bottom edges of the left block. With the example numbers they
        ' run from x 150 to 190, at y 170 and y 210.
        g.DrawLine(Pens.Yellow, xlen + wid1 * 2.5, ylen + wid1 * 1, xlen + wid1 * 4.5, ylen + wid1 * 1)
        g.DrawLine(Pens.Yellow, xlen + wid1 * 2.5, ylen + wid1 * 3, xlen + wid1 * 4.5, ylen + wid1 * 3)

        ' Horizontal rungs at wid2 multiples 3 through 7 below the top edge, across the left
        ' block.
        For row As Integer = 3 To 7
            g.DrawLine(Pens.Yellow, xlen + wid1 * 2.5, ylen + wid1 * 1 + wid2 * row, xlen + wid1 * 4.5, ylen + wid1 * 1 + wid2 * row)
        Next

        g.DrawLine(Pens.Yellow, xlen + wid1 * 2.5, ylen + wid1 * 1, xlen + wid1 * 2.5, ylen + wid1 * 3)
        g.DrawLine(Pens.Yellow, xlen + wid1 * 4.5, ylen + wid1 * 1, xlen + wid1 * 4.5, ylen + wid1 * 3)

        ' col 2 to 5 puts vertical lines at 4.5, 5.5, 6.5 and 7.5 wid1, dividing the middle
        ' section.
        For col As Integer = 2 To 5
            g.DrawLine(Pens.Yellow, xlen + wid1 * (2.5 + col), ylen + wid1 * 1, xlen + wid1 * (2.5 + col), ylen + wid1 * 3)
        Next

        g.DrawLine(Pens.Yellow, xlen + wid1 * 2.5, ylen + wid1 * 1, xlen + wid1 * 2.5, ylen + wid1 * 3 + wid2 * 4)
        g.DrawLine(Pens.Yellow, xlen + wid1 * 4.5, ylen + wid1 * 1, xlen + wid1 * 4.5, ylen + wid1 * 3 + wid2 * 4)

        g.DrawLine(Pens.Yellow, xlen + wid1 * 2.5, ylen + wid1 * 1, xlen + wid1 * 2.5 + wid1 * 5, ylen + wid1 * 1)
        g.DrawLine(Pens.Yellow, xlen + wid1 * 2.5, ylen + wid1 * 3, xlen + wid1 * 2.5 + wid1 * 5, ylen + wid1 * 3)

        g.DrawLine(Pens.Yellow, xlen + wid1 * 7.5, ylen + wid1 * 1, xlen + wid1 * 9.5, ylen + wid1 * 1)
        g.DrawLine(Pens.Yellow, xlen + wid1 * 7.5, ylen + wid1 * 3, xlen + wid1 * 9.5, ylen + wid1 * 3)

        g.DrawLine(Pens.Yellow, xlen + wid1 * 7.5, ylen + wid1 * 1, xlen + wid1 * 7.5, ylen + wid1 * 3 + wid2 * 6)
        g.DrawLine(Pens.Yellow, xlen + wid1 * 9.5, ylen + wid1 * 1, xlen + wid1 * 9.5, ylen + wid1 * 3 + wid2 * 6)

        ' Rungs for the right block. Row 8 is skipped, leaving a gap between the rungs at rows 7
        ' and 9.
        For row As Integer = 3 To 9
            If row <> 8 Then
                g.DrawLine(Pens.Yellow, xlen + wid1 * 7.5, ylen + wid1 * 1 + wid2 * row, xlen + wid1 * 9.5, ylen + wid1 * 1 + wid2 * row)
            End If
        Next

        ' Each red pair is a shaft plus a short diagonal stroke at one end. The stroke uses fixed
        ' pixel offsets (5 and 10), so it does not scale with the drawing.
        g.DrawLine(Pens.Red, xlen + wid1 * 3.5, ylen + wid1 * 3, xlen + wid1 * 3.5, ylen + wid1 * 3 + wid2 * 4)
        g.DrawLine(Pens.Red, xlen + wid1 * 3.5, ylen + wid1 * 3, xlen + wid1 * 3.5 + 5, ylen + wid1 * 3 + 10)

        g.DrawLine(Pens.Red, xlen + wid1 * 4.5, ylen + wid1 * 2, xlen + wid1 * 2.5 + wid1 * 4, ylen + wid1 * 2)
        g.DrawLine(Pens.Red, xlen + wid1 * 2.5 + wid1 * 4, ylen + wid1 * 2, xlen + wid1 * 2.5 + wid1 * 4 - 10, ylen + wid1 * 2 + 10)

        g.DrawLine(Pens.Red, xlen + wid1 * 8.5, ylen + wid1 * 3, xlen + wid1 * 8.5, ylen + wid1 * 3 + wid2 * 4)
        g.DrawLine(Pens.Red, xlen + wid1 * 8.5, ylen + wid1 * 3 + wid2 * 4, xlen + wid1 * 8.5 + 5, ylen + wid1 * 3 + wid2 * 4 - 10)

        ' Labelled outline along the bottom of the plan, 7.5 wid1 wide and one wid2 tall. The same
        ' TL1 label appears again on the section drawn last.
        tmppt1 = New PointF(xlen + wid1 * 2, ylen + wid1 * 3 + wid2 * 6)
        tmppt2 = New PointF(xlen + wid1 * 9.5, ylen + wid1 * 3 + wid2 * 6)
        g.DrawRectangle(Pens.LightBlue, tmppt1.X, tmppt1.Y, wid1 * 7.5, wid2)
        sp1 = GetTextPt(tmppt1, tmppt2)
        g.DrawString("TL1", labelFont, Brushes.LightBlue, tmppt1.X + wid1 * 3, tmppt1.Y)

        ' Every dimension repeats this pattern: a white line, DrawBZLine at both ends (False for
        ' horizontal lines, True for vertical ones), then a TextBox for sizes(i) centred by
        ' GetTextPt. i + 1 is passed as the box's one-based number.
        tmppt1 = New PointF(xlen + wid1 * 2.5, ylen + wid1 * 3 + wid2 * 8)
        tmppt2 = New PointF(xlen + wid1 * 4.5, ylen + wid1 * 3 + wid2 * 8)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, False)
        DrawBZLine(tmppt2, False)

        i = 0

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(xlen + wid1 * 4.5, ylen + wid1 * 3 + wid2 * 8)
        tmppt2 = New PointF(xlen + wid1 * 7.5, ylen + wid1 * 3 + wid2 * 8)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, False)
        DrawBZLine(tmppt2, False)

        i = 1

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(xlen + wid1 * 7.5, ylen + wid1 * 3 + wid2 * 8)
        tmppt2 = New PointF(xlen + wid1 * 9.5, ylen + wid1 * 3 + wid2 * 8)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, False)
        DrawBZLine(tmppt2, False)

        i = 2

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        Dim pts1(), pts2(), pts3() As PointF
        Dim vp1, vp2 As PointF

        Dim p11, p22, pin, pout As PointF
        Dim pout1, p33 As PointF

        ' Vertical dimensions on the plan's left edge use indices 5 and 6, and those on the right
        ' edge use 4 and 3. Indices are assigned by position, not in sequence, and this order
        ' decides the order of textCol.
        tmppt1 = New PointF(xlen + wid1 * 1, ylen + wid1 * 1)
        tmppt2 = New PointF(xlen + wid1 * 1, ylen + wid1 * 3)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 5

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(xlen + wid1 * 1, ylen + wid1 * 3)
        tmppt2 = New PointF(xlen + wid1 * 1, ylen + wid1 * 3 + wid2 * 4)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 6

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(xlen + wid1 * 10.5, ylen + wid1 * 3)
        tmppt2 = New PointF(xlen + wid1 * 10.5, ylen + wid1 * 3 + wid2 * 4)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 4

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(xlen + wid1 * 10.5, ylen + wid1 * 3 + wid2 * 2 * 2)
        tmppt2 = New PointF(xlen + wid1 * 10.5, ylen + wid1 * 3 + wid2 * 6)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 3

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        ' The title sits four wid2 above the drawing origin.
        g.DrawString("转角三跑楼梯(类型三)", titleFont, Brushes.White, xlen, ylen - wid2 * 2 * 2)

        ' The value column starts at row 14 and steps down 1.5 wid2 per row, using indices 22 to
        ' 29. tmppt2 equals tmppt1, so GetTextPt gets a zero-length segment and the box is
        ' anchored at xlen + 5 wid1.
        g.DrawString("梯段阶数n1=", labelFont1, Brushes.White, xlen, ylen + wid2 * 14)
        tmppt1 = New PointF(xlen + wid1 * 5, ylen + wid2 * 14)
        tmppt2 = tmppt1
        i = 22

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        g.DrawString("梯段阶数n2=", labelFont1, Brushes.White, xlen, ylen + wid2 * 15.5)
        tmppt1 = New PointF(xlen + wid1 * 5, ylen + wid2 * 15.5)
        tmppt2 = tmppt1
        i = 23

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        g.DrawString("梯段阶数n3=", labelFont1, Brushes.White, xlen, ylen + wid2 * 17)
        tmppt1 = New PointF(xlen + wid1 * 5, ylen + wid2 * 17)
        tmppt2 = tmppt1
        i = 24

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        g.DrawString("板搁置长度:", labelFont1, Brushes.White, xlen, ylen + wid2 * 18.5)
        tmppt1 = New PointF(xlen + wid1 * 5, ylen + wid2 * 18.5)
        tmppt2 = tmppt1
        i = 25

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        g.DrawString("梁搁置长度:", labelFont1, Brushes.White, xlen, ylen + wid2 * 20)
        tmppt1 = New PointF(xlen + wid1 * 5, ylen + wid2 * 20)
        tmppt2 = tmppt1
        i = 26

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        g.DrawString("栏杆高度=", labelFont1, Brushes.White, xlen, ylen + wid2 * 21.5)
        tmppt1 = New PointF(xlen + wid1 * 5, ylen + wid2 * 21.5)
        tmppt2 = tmppt1
        i = 27

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        g.DrawString("扶手距边=", labelFont1, Brushes.White, xlen, ylen + wid2 * 23)
        tmppt1 = New PointF(xlen + wid1 * 5, ylen + wid2 * 23)
        tmppt2 = tmppt1
        i = 28

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        g.DrawString("踢脚高度=", labelFont1, Brushes.White, xlen, ylen + wid2 * 24.5)
        tmppt1 = New PointF(xlen + wid1 * 5, ylen + wid2 * 24.5)
        tmppt2 = tmppt1
        i = 29

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        '第一跑

        vp1 = New PointF(xlen + wid1 * 15, ylen + wid2 * 3)
        pts1 = Nothing
        Me.GetSteptype2(vp1, wid1, wid2, pts1, 10)
        g.DrawLines(Pens.Yellow, pts1)
        p11 = New PointF(pts1(0).X, pts1(0).Y)
        ' The outline leaves the first step, goes 2 wid1 left and one wid2 down, then comes back
        ' right: a block before the flight. It then drops one wid2 below the last step and rises
        ' again. p33 therefore equals the last step point.
        p22 = New PointF(p11.X - wid1 * 2, p11.Y)
        pin = New PointF(p22.X, p22.Y + wid2)
        pout = New PointF(pin.X + wid1 * 2, pin.Y)
        pout1 = New PointF(pts1(pts1.Length - 1).X, pts1(pts1.Length - 1).Y + wid2)
        p33 = New PointF(pts1(pts1.Length - 1).X, pout1.Y - wid2)

        ReDim pts(5)
        pts(0) = p11
        pts(1) = p22
        pts(2) = pin
        pts(3) = pout
        pts(4) = pout1
        pts(5) = p33
        g.DrawLines(Pens.Yellow, pts)

        ' The left rise dimension is one wid1 left of the first step and one wid2 tall (index 10).
        ' The right one spans the whole height of the flight, one wid1 past its last point (index
        ' 11).
        tmppt1 = New PointF(pts1(0).X - wid1, p11.Y)
        tmppt2 = New PointF(tmppt1.X, tmppt1.Y + wid2)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 10

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(pts1(pts1.Length - 1).X + wid1, pts1(0).Y)
        tmppt2 = New PointF(pts1(pts1.Length - 1).X + wid1, pts1(pts1.Length - 1).Y)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 11

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        ' The run dimension sits two wid2 below the last step. Its start is offset by wid2, not
        ' wid1. The formula text is shifted half a unit left so it sits roughly centred.
        tmppt1 = New PointF(pts1(0).X + wid2, pts1(pts1.Length - 1).Y + wid2 * 2)
        tmppt2 = New PointF(pts1(pts1.Length - 1).X, pts1(pts1.Length - 1).Y + wid2 * 2)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, False)
        DrawBZLine(tmppt2, False)

        sp2 = GetTextPt(tmppt1, tmppt2)
        g.DrawString("(n1-1)*b1", labelFont, Brushes.LightBlue, sp2.X - wid1 * 0.5, sp2.Y)

        '第二组

        vp1 = New PointF(xlen + wid1 * 25, ylen + wid2 * 3)
        pts2 = Nothing
        Me.GetSteptype2(vp1, wid1, wid2, pts2, 10)

        g.DrawLines(Pens.Yellow, pts2)
        p11 = New PointF(pts2(0).X, pts2(0).Y)
        ' The second flight adds a block at both ends. After dropping below the last step, the
        ' outline runs 2 wid1 right, rises one wid2 and returns, closing a second block.
        p22 = New PointF(p11.X - wid1 * 2, p11.Y)
        pin = New PointF(p22.X, p22.Y + wid2)
        pout = New PointF(pin.X + wid1 * 2, pin.Y)
        pout1 = New PointF(pts2(pts2.Length - 1).X, pts2(pts2.Length - 1).Y + wid2)
        p33 = New PointF(pout1.X + wid1 * 2, pout1.Y)
        Dim p55 As PointF = New PointF(p33.X, p33.Y - wid2)
        Dim p66 As PointF = New PointF(p55.X - wid1 * 2, p55.Y)

        ReDim pts(7)
        pts(0) = p11
        pts(1) = p22
        pts(2) = pin
        pts(3) = pout
        pts(4) = pout1
        pts(5) = p33
        pts(6) = p55
        pts(7) = p66
        g.DrawLines(Pens.Yellow, pts)

        tmppt1 = New PointF(pts2(0).X - wid1, p11.Y)
        tmppt2 = New PointF(tmppt1.X, tmppt1.Y + wid2)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 15

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(pts2(pts2.Length - 1).X + wid1, pts2(0).Y)
        tmppt2 = New PointF(pts2(pts2.Length - 1).X + wid1, pts2(pts2.Length - 1).Y)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 16

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(pts2(0).X + wid2, pts2(pts2.Length - 1).Y + wid2 * 2)
        tmppt2 = New PointF(pts2(pts2.Length - 1).X, pts2(pts2.Length - 1).Y + wid2 * 2)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, False)
        DrawBZLine(tmppt2, False)

        sp2 = GetTextPt(tmppt1, tmppt2)
        g.DrawString("(n2-1)*b2", labelFont, Brushes.LightBlue, sp2.X - wid1 * 0.5, sp2.Y)

        '第三组

        vp1 = New PointF(xlen + wid1 * 35, ylen + wid2 * 3)
        pts3 = Nothing
        Me.GetSteptype2(vp1, wid1, wid2, pts3, 10)

        g.DrawLines(Pens.Yellow, pts3)

        ' The third flight has no leading block, only a one-wid2 drop under its first point. The
        ' trailing block matches the second flight.
        p11 = New PointF(pts3(0).X, pts3(0).Y)
        p22 = New PointF(p11.X, p11.Y + wid2)

        pout1 = New PointF(pts3(pts3.Length - 1).X, pts3(pts3.Length - 1).Y + wid2)
        p33 = New PointF(pout1.X + wid1 * 2, pout1.Y)
        p55 = New PointF(p33.X, p33.Y - wid2)
        p66 = New PointF(p55.X - wid1 * 2, p55.Y)

        ReDim pts(5)
        pts(0) = p11
        pts(1) = p22
        pts(2) = pout1
        pts(3) = p33
        pts(4) = p55
        pts(5) = p66
        g.DrawLines(Pens.Yellow, pts)

        tmppt1 = New PointF(pts3(0).X - wid1, p11.Y)
        tmppt2 = New PointF(tmppt1.X, tmppt1.Y + wid2)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 20

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(pts3(pts3.Length - 1).X + wid1, pts3(0).Y)
        tmppt2 = New PointF(pts3(pts3.Length - 1).X + wid1, pts3(pts3.Length - 1).Y)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 21

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(pts3(0).X + wid2, pts3(pts3.Length - 1).Y + wid2 * 2)
        tmppt2 = New PointF(pts3(pts3.Length - 1).X, pts3(pts3.Length - 1).Y + wid2 * 2)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, False)
        DrawBZLine(tmppt2, False)

        sp2 = GetTextPt(tmppt1, tmppt2)
        g.DrawString("(n3-1)*b3", labelFont, Brushes.LightBlue, sp2.X - wid1 * 0.5, sp2.Y)

        ' Captured before the flights are reused. The section drawn last is placed relative to the
        ' first flight's left x and last-step y.
        vp2 = New PointF(pts1(0).X, pts1(pts1.Length - 1).Y)

        ' At each flight's third point, a white stroke joins the two GetExtendPt results for angle
        ' 225 with distances 10 and -10. A leader goes to the 135, 20 result, where that flight's
        ' box is placed (indices 9, 14 and 19). The distances are fixed pixels.
        tmppt3 = pts1(2)
        Pta1 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta1 = ComponentMath.GetExtendPt(Pta1, 225, 10)
        Pta2 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta2 = ComponentMath.GetExtendPt(Pta2, 225, -10)
        g.DrawLine(Pens.White, Pta1.X, Pta1.Y, Pta2.X, Pta2.Y)

        Pta1 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta1 = ComponentMath.GetExtendPt(Pta1, 135, 20)
        g.DrawLine(Pens.White, tmppt3.X, tmppt3.Y, Pta1.X, Pta1.Y)
        i = 9

        textb = GetTextBox((i + 1), sizes(i))
        tmppt1 = New PointF(Pta1.X, Pta1.Y)
        tmppt2 = tmppt1
        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt3 = pts2(2)
        Pta1 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta1 = ComponentMath.GetExtendPt(Pta1, 225, 10)
        Pta2 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta2 = ComponentMath.GetExtendPt(Pta2, 225, -10)
        g.DrawLine(Pens.White, Pta1.X, Pta1.Y, Pta2.X, Pta2.Y)

        Pta1 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta1 = ComponentMath.GetExtendPt(Pta1, 135, 20)
        g.DrawLine(Pens.White, tmppt3.X, tmppt3.Y, Pta1.X, Pta1.Y)
        i = 14

        textb = GetTextBox((i + 1), sizes(i))
        tmppt1 = New PointF(Pta1.X, Pta1.Y)
        tmppt2 = tmppt1
        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt3 = pts3(2)
        Pta1 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta1 = ComponentMath.GetExtendPt(Pta1, 225, 10)
        Pta2 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta2 = ComponentMath.GetExtendPt(Pta2, 225, -10)
        g.DrawLine(Pens.White, Pta1.X, Pta1.Y, Pta2.X, Pta2.Y)

        Pta1 = New CadLib.PointDouble(tmppt3.X, tmppt3.Y)
        Pta1 = ComponentMath.GetExtendPt(Pta1, 135, 20)
        g.DrawLine(Pens.White, tmppt3.X, tmppt3.Y, Pta1.X, Pta1.Y)
        i = 19

        textb = GetTextBox((i + 1), sizes(i))
        tmppt1 = New PointF(Pta1.X, Pta1.Y)
        tmppt2 = tmppt1
        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        ' The tread width is shown as a one-wid1 line starting one wid2 above the flight's fourth
        ' point. Only its start gets a mark. Its boxes are 7, 12 and 17, placed after the b1, b2,
        ' b3 captions.
        tmppt3 = pts1(3)
        tmppt1 = New PointF(tmppt3.X, tmppt3.Y - wid2)
        tmppt2 = New PointF(tmppt3.X + wid1, tmppt3.Y - wid2)
        g.DrawLine(Pens.White, tmppt1, tmppt2)
        DrawBZLine(tmppt1, False)

        g.DrawString("b1=", labelFont, Brushes.White, tmppt3.X - wid1 * 1.5, tmppt3.Y - wid2 * 2)

        i = 7

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt3 = pts2(3)
        tmppt1 = New PointF(tmppt3.X, tmppt3.Y - wid2)
        tmppt2 = New PointF(tmppt3.X + wid1, tmppt3.Y - wid2)
        g.DrawLine(Pens.White, tmppt1, tmppt2)
        DrawBZLine(tmppt1, False)
        g.DrawString("b2=", labelFont, Brushes.White, tmppt3.X - wid1 * 1.5, tmppt3.Y - wid2 * 2)

        i = 12

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt3 = pts3(3)
        tmppt1 = New PointF(tmppt3.X, tmppt3.Y - wid2)
        tmppt2 = New PointF(tmppt3.X + wid1, tmppt3.Y - wid2)
        g.DrawLine(Pens.White, tmppt1, tmppt2)
        DrawBZLine(tmppt1, False)
        g.DrawString("b3=", labelFont, Brushes.White, tmppt3.X - wid1 * 1.5, tmppt3.Y - wid2 * 2)

        i = 17

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        ' The riser height is a one-wid2 vertical line up from the flight's sixth point, marked
        ' only at its top. Its boxes are 8, 13 and 18.
        tmppt3 = pts1(5)
        tmppt1 = New PointF(tmppt3.X, tmppt3.Y)
        tmppt2 = New PointF(tmppt3.X, tmppt3.Y - wid2)
        g.DrawLine(Pens.White, tmppt1, tmppt2)
        DrawBZLine(tmppt2, True)

        g.DrawString("h1=", labelFont, Brushes.White, tmppt3.X - wid1 * 1.5, tmppt3.Y - wid2 * 1.0)

        i = 8

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt3 = pts2(5)
        tmppt1 = New PointF(tmppt3.X, tmppt3.Y)
        tmppt2 = New PointF(tmppt3.X, tmppt3.Y - wid2)
        g.DrawLine(Pens.White, tmppt1, tmppt2)
        DrawBZLine(tmppt2, True)
        g.DrawString("h2=", labelFont, Brushes.White, tmppt3.X - wid1 * 1.5, tmppt3.Y - wid2 * 1.0)

        i = 13

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt3 = pts3(5)
        tmppt1 = New PointF(tmppt3.X, tmppt3.Y)
        tmppt2 = New PointF(tmppt3.X, tmppt3.Y - wid2)
        g.DrawLine(Pens.White, tmppt1, tmppt2)
        DrawBZLine(tmppt2, True)
        g.DrawString("h3=", labelFont, Brushes.White, tmppt3.X - wid1 * 1.5, tmppt3.Y - wid2 * 1.0)

        i = 18

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        ' wid1, wid2 and textboxsize are recomputed from the same inputs. wid1 and wid2 are not
        ' changed earlier, so the section uses the same scale as the rest.
        wid2 = Width / 20
        wid1 = Length / 20

        textboxsize = Width / 20 - 2
        If textboxsize < 1 Then textboxsize = 1
        ' With the example values, the section's top-left corner is 3 wid1 left of vp2 and 7 wid2
        ' below it, and the section is 2 wid1 by 3 wid2.
        tlx = vp2.X - wid1 * 3
        tly = vp2.Y + wid2 * 7
        tmppt4 = New PointF(tlx, tly)

        g.DrawRectangle(Pens.LightBlue, tmppt4.X, tmppt4.Y, wid1 * 2, wid2 * 3)

        ' The width dimension, 4 wid2 below the section's top, is index 30. The height dimension,
        ' 2.5 wid1 to the right, is index 31 and is the last box placed.
        tmppt1 = New PointF(tmppt4.X, tmppt4.Y + wid2 * 4)
        tmppt2 = New PointF(tmppt4.X + wid1 * 2, tmppt4.Y + wid2 * 4)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, False)
        DrawBZLine(tmppt2, False)

        i = 30

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        tmppt1 = New PointF(tmppt4.X + wid1 * 2.5, tmppt4.Y)
        tmppt2 = New PointF(tmppt4.X + wid1 * 2.5, tmppt4.Y + wid2 * 3)
        g.DrawLine(Pens.White, tmppt1.X, tmppt1.Y, tmppt2.X, tmppt2.Y)
        DrawBZLine(tmppt1, True)
        DrawBZLine(tmppt2, True)

        i = 31

        textb = GetTextBox((i + 1), sizes(i))

        sp1 = GetTextPt(tmppt1, tmppt2)
        textb.Location = New Point(sp1.X, sp1.Y)
        pnlshow.Controls.Add(textb)

        ' The thick line is drawn with the 5-pixel pen1, under the section and labelled TL1.
        g.DrawLine(pen1, tmppt4.X, tmppt4.Y + wid2 * 5, tmppt4.X + wid1 * 2, tmppt4.Y + wid2 * 5)

        sp2 = Me.GetTextPt(New PointF(tmppt4.X, tmppt4.Y + wid2 * 5), New PointF(tmppt4.X + wid1 * 2, tmppt4.Y + wid2 * 5))

        g.DrawString("TL1", labelFont, Brushes.LightBlue, sp2.X - wid1 * 0.5, sp2.Y)

        ' Controls.Clear at the start leaves only the boxes added here, so the cast to TextBox
        ' holds for every control. Controls are indexed in Add order, so textCol receives indices
        ' 0,1,2,5,6,4,3, then 22–29, and so on, not in sizes order.
        If pnlshow.Controls.Count > 0 Then
            For idx As Integer = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(idx), TextBox))
            Next
        End If
        ' The pen and fonts are created on each call, so they are disposed here. The stock Pens
        ' and Brushes used elsewhere are shared and are not disposed.
        pen1.Dispose()
        labelFont.Dispose()
        labelFont1.Dispose()
        titleFont.Dispose()
    End Sub


End Class
