' Draws a dimensioned diagram and places one editable text box on the panel for each of sizes(0)
' through sizes(29). All positions come from a grid of twentieths of Length and Width around
' CenterPt, and the drawing has three parts: a plan view on the left, a stepped section on the
' right built from point arrays returned by GetSteptype2, GetStep2 and GetStep, and three small
' rectangle details placed under the section. Each dimension is drawn the same way: a white line,
' end marks from DrawBZLine, then a box from GetTextBox placed at the point GetTextPt gives for
' that line. The panel is emptied first, and once every box exists its controls are appended to
' textCol.
Imports CadLib

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Requires sizes to have at least 30 elements, because indexes 0 to 29 are each read exactly
    ''' once and a shorter array throws IndexOutOfRangeException part way through, after some boxes
    ''' are already on the panel. The three section arrays are filled through ByRef arguments, so
    ''' their lengths depend on the helpers. Every index read from them below must exist.
    ''' </summary>
    Private Sub louti111(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' Chained scaling: for H = 200, H2 becomes 40 and b2 becomes 10. Both values are written
        ' before any drawing starts.
        H2 = H / 5
        b2 = H2 / 4

        Dim ponintRollSteps1() As PointF
        Dim ponintRollSteps11() As PointF
        Dim ponintRollSteps() As PointF
        Dim ponintLast() As PointF
        Dim textBox1 As TextBox
        Dim pen1 As Pen
        Dim index1 As Integer
        Dim i As Integer
        Dim p1, p2 As PointF

        ' rectX and rectY are the top-left corner of a Length by Width box centred on CenterPt.
        ' step1 and step2 split that box into a 20 by 20 grid. For example, Length 400, Width 300
        ' and CenterPt (300, 200) give rectX 100, rectY 50, step1 20 and step2 15.
        Dim rectX As Single = CenterPt.X - Length / 2
        Dim rectY As Single = CenterPt.Y - Width / 2
        Dim step1 As Single
        Dim step2 As Single
        step1 = Length / 20
        step2 = Width / 20

        Dim p00, p11, p12, p13, p14, p15, p16, p17, p18, p19 As PointF

        Dim extPt1, extPt2, extPt3, extPt4 As PointDouble

        Dim p21, p22, p23 As PointF

        Dim ptt1 As PointF

        ' ClearPanelBoxes is handed the panel while the previous boxes are still attached, and
        ' only then is the Controls collection emptied. After this, the panel holds nothing but
        ' the boxes added below.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        p1 = Nothing
        p2 = Nothing
        ptt1 = Nothing

        textBox1 = Nothing
        pen1 = New Pen(Color.LawnGreen, 5.0F)
        index1 = 0
        ' The label font size tracks the grid height and is clamped to at least 1, since Font
        ' rejects a zero or negative size. Width 300 gives 13, and Width 40 gives 0, which is
        ' raised to 1. The two larger fonts are one and two points bigger.
        i = CInt(Width / 20 - 2)
        If i < 1 Then i = 1
        Dim lblFont As New Font("宋体", i)
        Dim lblFont1 As New Font("宋体", i + 1)
        Dim lblFont2 As New Font("宋体", i + 2)

        ' Plan view: three light blue rectangles, each 5.5 grid units wide and one unit tall, at
        ' grid rows 0, 3 and 8, each labelled two units in from its left edge.
        p1 = New PointF(rectX + step1 * 2, rectY)
        p2 = New PointF(rectX + step1 * 7.5, rectY)
        g.DrawRectangle(Pens.LightBlue, p1.X, p1.Y, step1 * 5.5, step2)

        ptt1 = GetTextPt(p1, p2)
        g.DrawString("TL3", lblFont, Brushes.LightBlue, p1.X + step1 * 2, p1.Y)

        p1 = New PointF(rectX + step1 * 2, rectY + step2 * 3)
        p2 = New PointF(rectX + step1 * 7.5, rectY + step2 * 3)
        g.DrawRectangle(Pens.LightBlue, p1.X, p1.Y, step1 * 5.5, step2)

        ptt1 = GetTextPt(p1, p2)
        g.DrawString("TL1", lblFont, Brushes.LightBlue, p1.X + step1 * 2, p1.Y)

        p1 = New PointF(rectX + step1 * 2, rectY + step2 * 8)
        p2 = New PointF(rectX + step1 * 7, rectY + step2 * 8)
        g.DrawRectangle(Pens.LightBlue, p1.X, p1.Y, step1 * 5.5, step2)
        ptt1 = GetTextPt(p1, p2)
        g.DrawString("TL2", lblFont, Brushes.LightBlue, p1.X + step1 * 2, p1.Y)


        ' Two white verticals join the top rectangle to the second one between rows 1 and 3, at
        ' columns 2.5 and 7, and a label is drawn between them.
        g.DrawLine(Pens.White, rectX + step1 * 2.5, rectY + step2 * 1, rectX + step1 * 2.5, rectY + step2 * 3)
        g.DrawLine(Pens.White, rectX + step1 * 7, rectY + step2 * 1, rectX + step1 * 7, rectY + step2 * 3)
        p1 = New PointF(rectX + step1 * 2, rectY + step2 * 1.5)
        p2 = New PointF(rectX + step1 * 7.5, rectY + step2 * 1.5)
        ptt1 = GetTextPt(p1, p2)
        g.DrawString("休息平台", lblFont, Brushes.LightBlue, p1.X + step1 * 0.5, p1.Y)


        ' Tread lines for the plan view. The left strip between columns 2.5 and 4.5 gets a cross
        ' line at every row from 4 to 12. The right strip between columns 5 and 7 only gets lines
        ' at rows 4 to 6, because the loop draws its lines only while rowIndex is at most 5.
        g.DrawLine(Pens.Yellow, rectX + step1 * 2.5, rectY + step2 * 4, rectX + step1 * 2.5, rectY + step2 * 11)
        g.DrawLine(Pens.Yellow, rectX + step1 * 4.5, rectY + step2 * 4, rectX + step1 * 4.5, rectY + step2 * 11)
        g.DrawLine(Pens.Yellow, rectX + step1 * 5, rectY + step2 * 4, rectX + step1 * 5, rectY + step2 * 8)
        g.DrawLine(Pens.Yellow, rectX + step1 * 7, rectY + step2 * 4, rectX + step1 * 7, rectY + step2 * 8)
        For rowIndex As Integer = 3 To 11
            g.DrawLine(Pens.Yellow, rectX + step1 * 2.5, rectY + step2 * (1 + rowIndex), rectX + step1 * 4.5, rectY + step2 * (1 + rowIndex))
            If rowIndex <= 5 Then g.DrawLine(Pens.Yellow, rectX + step1 * 5.0, rectY + step2 * (1 + rowIndex), rectX + step1 * 7.0, rectY + step2 * (1 + rowIndex))
        Next

        ' Red direction marks. Each is a vertical run with a short slanted stroke at one end. The
        ' strokes use fixed offsets of 5 and 10 units rather than grid steps, so they keep the
        ' same size at any scale.
        g.DrawLine(Pens.Red, rectX + step1 * 3.5, rectY + step2 * 4, rectX + step1 * 3.5, rectY + step2 * 7)
        g.DrawLine(Pens.Red, rectX + step1 * 3.5, rectY + step2 * 7, rectX + step1 * 3.5 + 5, rectY + step2 * 7 - 10)

        g.DrawLine(Pens.Red, rectX + step1 * 5.5, rectY + step2 * 7, rectX + step1 * 5.5, rectY + step2 * 10)
        g.DrawLine(Pens.Red, rectX + step1 * 5.5, rectY + step2 * 7, rectX + step1 * 5.5 - 5, rectY + step2 * 7 + 10)


        ' Plan dimensions start here. In every DrawBZLine call in this routine, the flag is False
        ' for a horizontal line and True for a vertical one.
        p1 = New PointF(rectX + step1 * 2.5, rectY + step2 * 12)
        p2 = New PointF(rectX + step1 * 7, rectY + step2 * 12)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, False)
        Call DrawBZLine(p2, False)

        index1 = 0
        ' The box name is the one-based index, and its text is the matching sizes entry as a
        ' string. Here sizes(0) gets the name "1".
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' Two vertical dimensions are stacked at column 7.5, covering rows 4 to 6 and 6 to 8. They
        ' carry sizes(3) and sizes(2), so the panel order does not follow the index order.
        p1 = New PointF(rectX + step1 * 7.5, rectY + step2 * 4)
        p2 = New PointF(rectX + step1 * 7.5, rectY + step2 * 6)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)

        index1 = 3
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        p1 = New PointF(rectX + step1 * 7.5, rectY + step2 * 6)
        p2 = New PointF(rectX + step1 * 7.5, rectY + step2 * 8)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 2
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' A short horizontal dimension spans the gap between the two tread strips, from column 4.5
        ' to 5 at row 7, and carries sizes(1).
        p1 = New PointF(rectX + step1 * 4.5, rectY + step2 * 7)
        p2 = New PointF(rectX + step1 * 5, rectY + step2 * 7)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, False)
        Call DrawBZLine(p2, False)
        index1 = 1
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' Two vertical dimensions at column 1 run along the left side of the plan, covering rows 1
        ' to 4 and 4 to 11. They carry sizes(4) and sizes(5).
        p1 = New PointF(rectX + step1, rectY + step2 * 1)
        p2 = New PointF(rectX + step1, rectY + step2 * 4)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)

        index1 = 4
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        p1 = New PointF(rectX + step1, rectY + step2 * 4)
        p2 = New PointF(rectX + step1, rectY + step2 * 11)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 5
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)
        ' The title is drawn four grid rows above the box's top edge.
        g.DrawString("标准双跑楼梯(类型二)", lblFont2, Brushes.White, rectX, rectY - step2 * 4)

        ' A labelled parameter list starts at row 14 and continues at every 1.5 rows, with boxes
        ' at column 5 for sizes(17) to sizes(23). p2 is set equal to p1, so GetTextPt gets a
        ' zero-length segment at the box position.
        g.DrawString("梯段阶数n1=", lblFont1, Brushes.White, rectX, rectY + step2 * 14)
        p1 = New PointF(rectX + step1 * 5, rectY + step2 * 14)
        p2 = p1
        index1 = 17
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        g.DrawString("梯段阶数n2=", lblFont1, Brushes.White, rectX, rectY + step2 * 15.5)
        p1 = New PointF(rectX + step1 * 5, rectY + step2 * 15.5)
        p2 = p1
        index1 = 18
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)
        g.DrawString("板搁置长度=", lblFont1, Brushes.White, rectX, rectY + step2 * 17)
        p1 = New PointF(rectX + step1 * 5, rectY + step2 * 17)
        p2 = p1
        index1 = 19
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        g.DrawString("梁搁置长度=", lblFont1, Brushes.White, rectX, rectY + step2 * 18.5)
        p1 = New PointF(rectX + step1 * 5, rectY + step2 * 18.5)
        p2 = p1
        index1 = 20
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)


        g.DrawString("扶手高度=", lblFont1, Brushes.White, rectX, rectY + step2 * 20)
        p1 = New PointF(rectX + step1 * 5, rectY + step2 * 20)
        p2 = p1
        index1 = 21
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        g.DrawString("扶手距边=", lblFont1, Brushes.White, rectX, rectY + step2 * 21.5)
        p1 = New PointF(rectX + step1 * 5, rectY + step2 * 21.5)
        p2 = p1
        index1 = 22
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        g.DrawString("踢脚高度=", lblFont1, Brushes.White, rectX, rectY + step2 * 23)
        p1 = New PointF(rectX + step1 * 5, rectY + step2 * 23)
        p2 = p1
        index1 = 23
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' Section view: the first profile starts at column 14 of the top row. The array is reset
        ' to Nothing and then filled by GetSteptype2 with a count argument of 6. Later code reads
        ' indexes 0, 2, 3 and 5 and the last index of this array.
        p19 = New PointF(rectX + step1 * 14, rectY)
        ponintRollSteps = Nothing
        Call GetSteptype2(p19, step1, step2, ponintRollSteps, 6)
        g.DrawLines(Pens.Yellow, ponintRollSteps)

        ' The p2 built here reuses the Y of the previous p2. Only p1 decides where the label goes.
        p1 = New PointF(ponintRollSteps(0).X - step1 * 4, ponintRollSteps(0).Y + step2)
        p2 = New PointF(p1.X, p2.Y)
        ptt1 = GetTextPt(p1, p2)
        g.DrawString("TL2", lblFont, Brushes.LightBlue, p1.X, p1.Y)

        p1 = New PointF(ponintRollSteps(ponintRollSteps.Length - 1).X + step1 * 5, ponintRollSteps(0).Y)
        p2 = New PointF(p1.X, ponintRollSteps(ponintRollSteps.Length - 1).Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 16
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' One-unit vertical dimension just left of the profile's start, carrying sizes(13). Its X
        ' is offset with step2, not step1.
        p1 = New PointF(ponintRollSteps(0).X - step2 * 2, ponintRollSteps(0).Y)
        p2 = New PointF(p1.X, ponintRollSteps(0).Y + step2)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 13
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' Outline under the first profile. It starts at the profile's first point, goes three
        ' columns left, two rows down, step2 right, one row up and two columns right. It ends one
        ' row below the profile's last point, and the whole seven-point path is drawn as a single
        ' polyline.
        p11 = New PointF(ponintRollSteps(0).X, ponintRollSteps(0).Y)
        p12 = New PointF(ponintRollSteps(0).X - step1 * 3, ponintRollSteps(0).Y)
        p13 = New PointF(p12.X, p12.Y + step2 * 2)
        p14 = New PointF(p13.X + step2, p13.Y)
        p15 = New PointF(p14.X, p14.Y - step2)
        p16 = New PointF(p15.X + step1 * 2, p15.Y)
        p17 = New PointF(ponintRollSteps(ponintRollSteps.Length - 1).X, ponintRollSteps(ponintRollSteps.Length - 1).Y + step2)

        ponintRollSteps1 = {p11, p12, p13, p14, p15, p16, p17}
        g.DrawLines(Pens.Yellow, ponintRollSteps1)

        ponintRollSteps11 = Nothing
        ' The second profile continues from the last point of the first. Indexes 0, 1 and 7 and
        ' the last index of the returned array are read below, so GetStep2 must return at least
        ' eight points.
        Call GetStep2(ponintRollSteps(ponintRollSteps.Length - 1), step1, step2, ponintRollSteps11)
        g.DrawLines(Pens.Yellow, ponintRollSteps11)

        p1 = New PointF(ponintRollSteps11(1).X, ponintRollSteps11(1).Y)
        p2 = New PointF(p1.X, p2.Y)
        ptt1 = GetTextPt(p1, p2)
        g.DrawString("TL3", lblFont, Brushes.LightBlue, p1.X, p1.Y)

        p1 = New PointF(ponintRollSteps11(7).X + step1, ponintRollSteps11(7).Y)
        p2 = New PointF(p1.X, p2.Y)
        ptt1 = GetTextPt(p1, p2)
        g.DrawString("TL1", lblFont, Brushes.LightBlue, p1.X, p1.Y)

        ' One-unit vertical dimension one column right of the second profile's first point,
        ' carrying sizes(9).
        p1 = New PointF(ponintRollSteps11(0).X + step1, ponintRollSteps11(0).Y)
        p2 = New PointF(p1.X, p1.Y + step2)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 9
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)


        ponintLast = Nothing
        ' The third profile starts at the last point of the second, with a count argument of 10.
        ' It is then underlined by a three-point path one row below its first and last points,
        ' which closes back up to its last point.
        Call GetStep(ponintRollSteps11(ponintRollSteps11.Length - 1), step1, step2, ponintLast, 10)
        g.DrawLines(Pens.Yellow, ponintLast)
        p11 = New PointF(ponintLast(0).X, ponintLast(0).Y + step2)
        p12 = New PointF(ponintLast(ponintLast.Length - 1).X, ponintLast(ponintLast.Length - 1).Y + step2)
        p13 = New PointF(ponintLast(ponintLast.Length - 1).X, ponintLast(ponintLast.Length - 1).Y)

        ponintRollSteps1 = {p11, p12, p13}
        g.DrawLines(Pens.Yellow, ponintRollSteps1)

        p1 = New PointF(ponintRollSteps(ponintRollSteps.Length - 1).X + step1 * 5, ponintRollSteps(ponintRollSteps.Length - 1).Y)
        p2 = New PointF(p1.X, ponintLast(ponintLast.Length - 1).Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 15
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)


        ' p18 keeps the third profile's end point, which later anchors the bottom horizontal
        ' dimension and the origin of the detail drawings.
        p18 = ponintLast(ponintLast.Length - 1)
        p22 = ponintLast(2)
        ' GetExtendPt is called twice from ponintLast(2), with angle 315 and distances 10 and -10,
        ' and the white line joins the two results. A third call at angle 45 and distance 20 gives
        ' the far end of a leader from p22, and the box for sizes(8) is placed at that end.
        extPt3 = New PointDouble(p22.X, p22.Y)
        extPt1 = ComponentMath.GetExtendPt(extPt3, 315, 10)
        extPt3 = New PointDouble(p22.X, p22.Y)
        extPt2 = ComponentMath.GetExtendPt(extPt3, 315, -10)
        g.DrawLine(Pens.White, CSng(extPt1.X), CSng(extPt1.Y), CSng(extPt2.X), CSng(extPt2.Y))

        extPt3 = New PointDouble(p22.X, p22.Y)
        extPt4 = ComponentMath.GetExtendPt(extPt3, 45, 20)

        g.DrawLine(Pens.White, p22.X, p22.Y, CSng(extPt4.X), CSng(extPt4.Y))
        index1 = 8
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        p1 = New PointF(CSng(extPt4.X), CSng(extPt4.Y))
        p2 = p1
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)


        ' The same mark-and-leader pattern is drawn at the first profile's point 2, using angles
        ' 225 and 135, and the box there carries sizes(12).
        p22 = ponintRollSteps(2)
        extPt3 = New PointDouble(p22.X, p22.Y)
        extPt1 = ComponentMath.GetExtendPt(extPt3, 225, 10)
        extPt3 = New PointDouble(p22.X, p22.Y)
        extPt2 = ComponentMath.GetExtendPt(extPt3, 225, -10)
        g.DrawLine(Pens.White, CSng(extPt1.X), CSng(extPt1.Y), CSng(extPt2.X), CSng(extPt2.Y))

        extPt3 = New PointDouble(p22.X, p22.Y)
        extPt4 = ComponentMath.GetExtendPt(extPt3, 135, 20)

        g.DrawLine(Pens.White, p22.X, p22.Y, CSng(extPt4.X), CSng(extPt4.Y))

        index1 = 12
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        p1 = New PointF(CSng(extPt4.X), CSng(extPt4.Y))
        p2 = p1
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' One-column horizontal dimension one row above ponintLast(3), with an end mark only at
        ' its left end. The label sits to its left, and the box carries sizes(6).
        p21 = ponintLast(3)
        p1 = New PointF(p21.X, p21.Y - step2)
        p2 = New PointF(p21.X + step1, p21.Y - step2)
        g.DrawLine(Pens.White, p1, p2)
        Call DrawBZLine(p1, False)
        g.DrawString("b1=", lblFont, Brushes.White, p21.X - step1 * 1.5, p21.Y - step2 * 2)

        index1 = 6
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' Matching dimension above the first profile's point 3, carrying sizes(10).
        p21 = ponintRollSteps(3)
        p1 = New PointF(p21.X, p21.Y - step2)
        p2 = New PointF(p21.X + step1, p21.Y - step2)
        g.DrawLine(Pens.White, p1, p2)
        Call DrawBZLine(p1, False)
        g.DrawString("b2=", lblFont, Brushes.White, p21.X - step1 * 1.5, p21.Y - step2 * 2)

        index1 = 10
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' One-row vertical dimension rising from ponintLast(5), with an end mark only at its top.
        ' The box carries sizes(7), and the block after it repeats this on the first profile's
        ' point 5 for sizes(11).
        p23 = ponintLast(5)
        p1 = New PointF(p23.X, p23.Y)
        p2 = New PointF(p23.X, p23.Y - step2)
        g.DrawLine(Pens.White, p1, p2)
        Call DrawBZLine(p2, True)
        g.DrawString("h1=", lblFont, Brushes.White, p23.X - step1 * 1.5, p23.Y - step2)

        index1 = 7
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        p23 = ponintRollSteps(5)
        p1 = New PointF(p23.X, p23.Y)
        p2 = New PointF(p23.X, p23.Y - step2)
        g.DrawLine(Pens.White, p1, p2)
        Call DrawBZLine(p2, True)
        g.DrawString("h2=", lblFont, Brushes.White, p23.X - step1 * 1.5, p23.Y - step2)

        index1 = 11
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        ' Brown rectangle two columns wide and half a row tall, placed five columns left of the
        ' first profile's start. Its label uses the class font Me.font and is centred on its lower
        ' edge, one column to the left.
        p1 = New PointF(ponintRollSteps(0).X - step1 * 5, ponintRollSteps(0).Y)
        p2 = New PointF(ponintRollSteps(0).X - step1 * 5, ponintRollSteps(0).Y)

        g.DrawRectangle(Pens.Brown, p1.X, p1.Y, step1 * 2, step2 * 0.5)

        p1 = New PointF(ponintRollSteps(0).X - step1 * 5, ponintRollSteps(0).Y + step2 * 0.5)
        p2 = New PointF(ponintRollSteps(0).X - step1 * 3, ponintRollSteps(0).Y + step2 * 0.5)
        ptt1 = GetTextPt(p1, p2)
        g.DrawString("楼面", Me.font, Brushes.Red, ptt1.X - step1, ptt1.Y)


        ' Half-row vertical dimension through that rectangle's height, carrying sizes(14).
        p1 = New PointF(ponintRollSteps(0).X - step1 * 4, ponintRollSteps(0).Y)
        p2 = New PointF(p1.X, p1.Y + step2 * 0.5)

        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 14
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)


        p1 = New PointF(ponintLast(ponintLast.Length - 1).X, p18.Y + step2 * 2)
        p2 = New PointF(ponintRollSteps11(ponintRollSteps11.Length - 1).X, p18.Y + step2 * 2)

        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, False)
        Call DrawBZLine(p2, False)
        ptt1 = GetTextPt(p1, p2)
        g.DrawString("(n1-1)*b1", lblFont, Brushes.Red, ptt1.X - step1, ptt1.Y)

        p1 = New PointF(ponintRollSteps(0).X + step1, ponintRollSteps(0).Y - step2 * 3)
        p2 = New PointF(ponintRollSteps(ponintRollSteps.Length - 1).X, p1.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, False)
        Call DrawBZLine(p2, False)
        ptt1 = GetTextPt(p1, p2)
        g.DrawString("(n2-1)*b2", lblFont, Brushes.Red, ptt1.X - step1, ptt1.Y)

        ' These recompute the same values as before, because Length and Width have not changed.
        ' The fonts already created keep their sizes.
        step2 = Width / 20
        step1 = Length / 20

        i = CInt(Width / 20 - 2)
        If i < 1 Then i = 1

        ' The origin for the details moves to three columns left of and seven rows below the third
        ' profile's end. With step1 = 20, step2 = 15 and p18 at (500, 300), the first detail
        ' starts at (440, 405).
        rectX = p18.X - step1 * 3
        rectY = p18.Y + step2 * 7

        ' Each of the three details is a 2 by 3 grid rectangle with three parts: a horizontal
        ' dimension one row below it, a vertical dimension half a column to its right, and a thick
        ' green line with a label five rows below its top.
        p00 = New PointF(rectX, rectY)
        g.DrawRectangle(Pens.LightBlue, p00.X, p00.Y, step1 * 2, step2 * 3)

        p1 = New PointF(p00.X, p00.Y + step2 * 4)
        p2 = New PointF(p00.X + step1 * 2, p00.Y + step2 * 4)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, False)
        Call DrawBZLine(p2, False)
        ' The first detail carries sizes(24) and sizes(25). The next two, starting 3.5 and 7
        ' columns to the right, carry sizes(26)-sizes(27) and sizes(28)-sizes(29).
        index1 = 24
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)


        p1 = New PointF(p00.X + step1 * 2.5, p00.Y)
        p2 = New PointF(p00.X + step1 * 2.5, p00.Y + step2 * 3)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 25
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        g.DrawLine(pen1, p00.X, p00.Y + step2 * 5, p00.X + step1 * 2, p00.Y + step2 * 5)
        ptt1 = GetTextPt(New PointF(p00.X, p00.Y + step2 * 5), New PointF(p00.X + step1 * 2, p00.Y + step2 * 5))
        g.DrawString("TL1", lblFont, Brushes.LightBlue, ptt1.X - step1 * 0.5, ptt1.Y)

        p00 = New PointF(rectX + step1 * 3.5, rectY)
        g.DrawRectangle(Pens.LightBlue, p00.X, p00.Y, step1 * 2, step2 * 3)

        p1 = New PointF(p00.X, p00.Y + step2 * 4)
        p2 = New PointF(p00.X + step1 * 2, p00.Y + step2 * 4)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, False)
        Call DrawBZLine(p2, False)
        index1 = 26
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        p1 = New PointF(p00.X + step1 * 2.5, p00.Y)
        p2 = New PointF(p00.X + step1 * 2.5, p00.Y + step2 * 3)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 27
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        g.DrawLine(pen1, p00.X, p00.Y + step2 * 5, p00.X + step1 * 2, p00.Y + step2 * 5)
        ptt1 = GetTextPt(New PointF(p00.X, p00.Y + step2 * 5), New PointF(p00.X + step1 * 2, p00.Y + step2 * 5))
        g.DrawString("TL2", lblFont, Brushes.LightBlue, ptt1.X - step1 * 0.5, ptt1.Y)

        p00 = New PointF(rectX + step1 * 7, rectY)
        g.DrawRectangle(Pens.LightBlue, p00.X, p00.Y, step1 * 2, step2 * 3)

        p1 = New PointF(p00.X, p00.Y + step2 * 4)
        p2 = New PointF(p00.X + step1 * 2, p00.Y + step2 * 4)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, False)
        Call DrawBZLine(p2, False)
        index1 = 28
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        p1 = New PointF(p00.X + step1 * 2.5, p00.Y)
        p2 = New PointF(p00.X + step1 * 2.5, p00.Y + step2 * 3)
        g.DrawLine(Pens.White, p1.X, p1.Y, p2.X, p2.Y)
        Call DrawBZLine(p1, True)
        Call DrawBZLine(p2, True)
        index1 = 29
        textBox1 = Me.GetTextBox(CStr(index1 + 1), CStr(sizes(index1)))
        ptt1 = GetTextPt(p1, p2)
        textBox1.Location = New System.Drawing.Point(CInt(ptt1.X), CInt(ptt1.Y))
        pnlshow.Controls.Add(textBox1)

        g.DrawLine(pen1, p00.X, p00.Y + step2 * 5, p00.X + step1 * 2, p00.Y + step2 * 5)
        ptt1 = GetTextPt(New PointF(p00.X, p00.Y + step2 * 5), New PointF(p00.X + step1 * 2, p00.Y + step2 * 5))
        g.DrawString("TL3", lblFont, Brushes.LightBlue, ptt1.X - step1 * 0.5, ptt1.Y)

        ' Every control added to the panel came from GetTextBox, so the cast succeeds. The boxes
        ' are appended in the order they were added (0, 3, 2, 1, 4, 5, 17 and so on), not in index
        ' order. textCol is not cleared here, so they follow whatever it already held.
        If pnlshow.Controls.Count > 0 Then
            For index1 = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(index1), TextBox))
            Next
        End If

        ' Only the pen and the fonts created in this routine are disposed, and only after the last
        ' DrawString that uses them. The stock Pens and Brushes objects are shared and are not
        ' disposed.
        pen1.Dispose()
        lblFont.Dispose()
        lblFont1.Dispose()
        lblFont2.Dispose()

    End Sub

End Class
