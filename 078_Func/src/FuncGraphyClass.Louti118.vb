' Draws a dimensioned parameter sketch of a three-flight corner staircase into the shared Graphics
' g, and lays editable TextBoxes over pnlshow at each dimension. louti118 clears the panel and
' then draws, in order, a plan view, a column of labelled fields, three tread profiles from
' GetSteptype2 with slope, tread and riser marks, and a side panel sketch. Each field comes from
' GetTextBox for one slot of sizes and is placed by GetTextPt from the end points of its dimension
' line. At the end every panel control is appended to textCol, so callers read the fields in the
' order they were added.
Imports System.Drawing
Imports System.Windows.Forms
Imports CadLib

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Requires g and CenterPt to be set, and sizes to hold at least 32 entries, because indices 0
    ''' through 31 are each read exactly once. GetTextBox receives j + 1, so the fields are numbered
    ''' 1 to 32 while sizes is read zero-based. textCol is only appended to, never replaced.
    ''' </summary>
    Private Sub louti118(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Microsoft.VisualBasic.Collection)
        Dim b As Double, c As Double, d As Double
        Dim pt1 As PointF
        Dim dw As Single
        Dim dh As Single, dhigh As Single
        Dim dblen As Single
        Dim plinecol() As PointF
        Dim greenPen As Pen
        Dim j, n As Integer
        Dim pt As PointF
        Dim pb As PointF

        b = Width
        d = Length
        c = Width / 4
        ' All geometry is in two units: dblen is Length/20 across and dhigh is Width/20 down. For
        ' example, Length 400 and Width 300 give dblen 20 and dhigh 15.
        dblen = d / 20
        ' The origin sits a full Length left of CenterPt and half a Width above it. With CenterPt
        ' (500, 300), Length 400 and Width 300, dw is 100 and dh is 150.
        dw = CenterPt.X - d
        dh = CenterPt.Y - b / 2
        dhigh = b / 20
        ' The panel is emptied before any box is added, which lets the final loop cast every
        ' control to TextBox.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        pt = New PointF
        pb = New PointF
        pt1 = New PointF
        Dim tb As TextBox = Nothing
        greenPen = New Pen(Color.LawnGreen, 5)
        Dim pf As PointF = New PointF
        j = 0
        ' n is an Integer, so the Double result is rounded on assignment. Width 300 gives 13.
        ' Width 50 gives 0.5, which rounds to 0 and is then raised to 1, because a Font with size
        ' 0 cannot be constructed.
        n = (b / 20) - 2
        If n < 1 Then n = 1
        ' The three fonts step up by one point: field labels, row captions, then the title.
        Dim labelFont As New Font("宋体", n, FontStyle.Regular)
        Dim labelFont1 As New Font("宋体", n + 1, FontStyle.Regular)
        Dim titleFont As New Font("宋体", n + 2, FontStyle.Regular)
        '   踏步1                              
        g.DrawLine(Pens.Yellow, dw + dblen * 2.5, dh + dblen * 1, dw + dblen * 4.5, dh + dblen * 1)
        g.DrawLine(Pens.Yellow, dw + dblen * 2.5, dh + dblen * 3, dw + dblen * 3.5, dh + dblen * 3)
        ' The plan view of the first flight has tread lines at 3 to 7 dhigh below its top edge,
        ' spanning 2.5 to 4.5 dblen.
        For i As Integer = 3 To 7
            g.DrawLine(Pens.Yellow, dw + dblen * 2.5, dh + dblen * 1 + dhigh * i, dw + dblen * 4.5, dh + dblen * 1 + dhigh * i)
        Next
        g.DrawLine(Pens.Yellow, dw + dblen * 2.5, dh + dblen * 1, dw + dblen * 2.5, dh + dblen * 3)
        g.DrawLine(Pens.Yellow, dw + dblen * 4.5, dh + dblen * 1, dw + dblen * 4.5, dh + dblen * 3)
        ' Vertical lines at 4.5, 5.5, 6.5 and 7.5 dblen divide the horizontal strip between dblen
        ' 1 and 3.
        For i As Integer = 2 To 5
            g.DrawLine(Pens.Yellow, dw + dblen * (2.5 + i), dh + dblen * 1, dw + dblen * (2.5 + i), dh + dblen * 3)
        Next
        g.DrawLine(Pens.Yellow, dw + dblen * 2.5, dh + dblen * 1, dw + dblen * 2.5, dh + dblen * 3 + dhigh * 4)
        g.DrawLine(Pens.Yellow, dw + dblen * 4.5, dh + dblen * 1, dw + dblen * 4.5, dh + dblen * 3 + dhigh * 4)
        g.DrawLine(Pens.Yellow, dw + dblen * 2.5, dh + dblen * 1, dw + dblen * 2.5 + dblen * 5, dh + dblen * 1)
        g.DrawLine(Pens.Yellow, dw + dblen * 2.5, dh + dblen * 3, dw + dblen * 2.5 + dblen * 5, dh + dblen * 3)
        '  踏步2
        g.DrawLine(Pens.Yellow, dw + dblen * 7.5, dh + dblen * 1, dw + dblen * 9.5, dh + dblen * 1)
        g.DrawLine(Pens.Yellow, dw + dblen * 7.5, dh + dblen * 1, dw + dblen * 7.5, dh + dblen * 3 + dhigh * 6)
        g.DrawLine(Pens.Yellow, dw + dblen * 9.5, dh + dblen * 1, dw + dblen * 9.5, dh + dblen * 3 + dhigh * 6)
        ' The second flight's plan has treads at 4 to 9 dhigh below its top, between 7.5 and 9.5
        ' dblen.
        For i As Integer = 4 To 9
            g.DrawLine(Pens.Yellow, dw + dblen * 7.5, dh + dblen * 1 + dhigh * i, dw + dblen * 9.5, dh + dblen * 1 + dhigh * i)
        Next

        '斜线
        g.DrawLine(Pens.Red, dw + dblen * 3.5, dh + dblen * 3, dw + dblen * 3.5, dh + dblen * 3 + dhigh * 4)
        ' The red walking-direction lines get short tips with fixed 5 and 10 pixel offsets, so the
        ' tips keep the same size whatever Length and Width are.
        g.DrawLine(Pens.Red, dw + dblen * 3.5, dh + dblen * 3, dw + dblen * 3.5 + 5, dh + dblen * 3 + 10)
        g.DrawLine(Pens.Red, dw + dblen * 4.5, dh + dblen * 2, dw + dblen * 2.5 + dblen * 4, dh + dblen * 2)
        g.DrawLine(Pens.Red, dw + dblen * 2.5 + dblen * 4, dh + dblen * 2, dw + dblen * 2.5 + dblen * 4 - 10, dh + dblen * 2 + 10)
        g.DrawLine(Pens.Red, dw + dblen * 8.5, dh + dblen * 3, dw + dblen * 8.5, dh + dblen * 3 + dhigh * 4)
        g.DrawLine(Pens.Red, dw + dblen * 8.5, dh + dblen * 3 + dhigh * 4, dw + dblen * 8.5 + 5, dh + dblen * 3 + dhigh * 4 - 10)

        pt = New PointF(dw + dblen * 2, dh + dblen * 3 + dhigh * 6)
        pb = New PointF(dw + dblen * 9.5, dh + dblen * 3 + dhigh * 6)
        ' The TL1 strip is one dhigh tall and 7.5 dblen long, starting at 2 dblen below the plan.
        g.DrawRectangle(Pens.LightBlue, pt.X, pt.Y, dblen * 7.5, dhigh)
        pt1 = GetTextPt(pt, pb)
        g.DrawString("TL1", labelFont, Brushes.LightBlue, pt.X + dblen * 3, pt.Y)

        pt = New PointF(dw + dblen * 2.5, dh + dblen * 3 + dhigh * 8)
        pb = New PointF(dw + dblen * 4.5, dh + dblen * 3 + dhigh * 8)
        ' The three horizontal dimensions under the plan (fields 0, 1, 2) split the run at 2.5,
        ' 4.5, 7.5 and 9.5 dblen, matching the plan segments drawn above.
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt)
        DrawBZLine(pb)
        j = 0
        ' GetTextBox supplies the field and GetTextPt turns the dimension's end points into its
        ' location. The same pattern repeats for every field below.
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(dw + dblen * 4.5, dh + dblen * 3 + dhigh * 8)
        pb = New PointF(dw + dblen * 7.5, dh + dblen * 3 + dhigh * 8)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt)
        DrawBZLine(pb)
        j = 1
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(dw + dblen * 7.5, dh + dblen * 3 + dhigh * 8)
        pb = New PointF(dw + dblen * 9.5, dh + dblen * 3 + dhigh * 8)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt)
        DrawBZLine(pb)
        j = 2
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(dw + dblen * 1, dh + dblen * 1)
        pb = New PointF(dw + dblen * 1, dh + dblen * 3)
        ' The vertical dimensions on the left use the True argument to DrawBZLine, as every
        ' vertical dimension in this method does. Fields 5 and 6 measure the strip height and the
        ' first flight's tread depth.
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, True)
        DrawBZLine(pb, True)
        j = 5
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(dw + dblen * 1, dh + dblen * 3)
        pb = New PointF(dw + dblen * 1, dh + dblen * 3 + dhigh * 4)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, True)
        DrawBZLine(pb, True)
        j = 6
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(dw + dblen * 10.5, dh + dblen * 3 + dhigh * 1)
        pb = New PointF(dw + dblen * 10.5, dh + dblen * 3 + dhigh * 6)
        ' The right-hand dimensions for fields 3 and 4 share the point 1 dhigh below the strip.
        ' Field 3 runs down from it and field 4 runs up to the strip top.
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, True)
        DrawBZLine(pb, True)
        j = 3
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(dw + dblen * 10.5, dh + dblen * 3 + dhigh * 1)
        pb = New PointF(dw + dblen * 10.5, dh + dblen * 1)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, True)
        DrawBZLine(pb, True)
        j = 4
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        '////////////////////////////////////////////////////////
        g.DrawString("转角三跑楼梯(类型二)", titleFont, Brushes.White, dw, dh - dhigh * 4)

        ' The caption rows are 1.5 dhigh apart, from 14 to 24.5 dhigh. Each field sits 5 dblen to
        ' the right, and pt equals pb, so GetTextPt receives a single point.
        g.DrawString("梯段阶数n1=", labelFont1, Brushes.White, dw, dh + dhigh * 14)
        pt = New PointF(dw + dblen * 5, dh + dhigh * 14)
        pb = pt
        j = 22
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("梯段阶数n2=", labelFont1, Brushes.White, dw, dh + dhigh * 15.5)
        pt = New PointF(dw + dblen * 5, dh + dhigh * 15.5)
        pb = pt
        j = 23
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("梯段阶数n3=", labelFont1, Brushes.White, dw, dh + dhigh * 17)
        pt = New PointF(dw + dblen * 5, dh + dhigh * 17)
        pb = pt
        j = 24
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("板搁置长度:", labelFont1, Brushes.White, dw, dh + dhigh * 18.5)
        pt = New PointF(dw + dblen * 5, dh + dhigh * 18.5)
        pb = pt
        j = 25
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("梁搁置长度:", labelFont1, Brushes.White, dw, dh + dhigh * 20)
        pt = New PointF(dw + dblen * 5, dh + dhigh * 20)
        pb = pt
        j = 26
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("栏杆高度=", labelFont1, Brushes.White, dw, dh + dhigh * 21.5)
        pt = New PointF(dw + dblen * 5, dh + dhigh * 21.5)
        pb = pt
        j = 27
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("扶手距边=", labelFont1, Brushes.White, dw, dh + dhigh * 23)
        pt = New PointF(dw + dblen * 5, dh + dhigh * 23)
        pb = pt
        j = 28
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        g.DrawString("踢脚高度=", labelFont1, Brushes.White, dw, dh + dhigh * 24.5)
        pt = New PointF(dw + dblen * 5, dh + dhigh * 24.5)
        pb = pt
        j = 29
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)
        '************************************************************************************************************
        '////第一跑楼梯////第一跑楼梯////第一跑楼梯////第一跑楼梯////第一跑楼梯////第一跑楼梯////第一跑楼梯////第一跑楼梯
        '************************************************************************************************************
        Dim grtre3() As PointF

        Dim pf1_1, pf1_3, pf1_5, pf1_7, pf1_9, pf1_11, pf1_13, pf1_15 As PointF
        ' The three profiles start at 15, 25 and 35 dblen, spaced 10 dblen apart and 3 dhigh down.
        ' GetSteptype2 fills grtre3 through ByRef. Later code reads indices 0, 2, 3, 5 and the
        ' last, so it must return at least six points.
        pf = New PointF(dw + dblen * 15, dh + dhigh * 3)
        grtre3 = Nothing
        GetSteptype2(pf, dblen, dhigh, grtre3, 10)
        g.DrawLines(Pens.Yellow, grtre3)
        pf1_1 = New PointF(grtre3(0).X, grtre3(0).Y)
        ' The outline adds a left landing 2 dblen wide and one dhigh thick, then runs to one dhigh
        ' below the last step point. pf1_11 lands exactly on the last point, which closes the
        ' outline against the profile.
        pf1_3 = New PointF(pf1_1.X - dblen * 2, pf1_1.Y)
        pf1_5 = New PointF(pf1_3.X, pf1_3.Y + dhigh * 1)
        pf1_7 = New PointF(pf1_5.X + dblen * 2, pf1_5.Y)
        pf1_9 = New PointF(grtre3(grtre3.Length - 1).X, grtre3(grtre3.Length - 1).Y + dhigh * 1)
        pf1_11 = New PointF(grtre3(grtre3.Length - 1).X, pf1_9.Y - dhigh * 1)
        Dim grtre31(5) As PointF
        grtre31(0) = pf1_1
        grtre31(1) = pf1_3
        grtre31(2) = pf1_5
        grtre31(3) = pf1_7
        grtre31(4) = pf1_9
        grtre31(5) = pf1_11
        plinecol = grtre31
        g.DrawLines(Pens.Yellow, plinecol)

        ' Field 10 measures the landing thickness, one dhigh, just left of the first point.
        pt = New PointF(grtre3(0).X - dblen * 1, pf1_1.Y)
        pb = New PointF(pt.X, pt.Y + dhigh * 1)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, vercal:=True)
        DrawBZLine(pb, vercal:=True)
        j = 10
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        ' Field 11 spans from the first point's Y to the last point's Y, one dblen right of the
        ' profile, giving the total height difference of the flight.
        pt = New PointF(grtre3(grtre3.Length - 1).X + dblen * 1, grtre3(0).Y)
        pb = New PointF(grtre3(grtre3.Length - 1).X + dblen * 1, grtre3(grtre3.Length - 1).Y)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, vercal:=True)
        DrawBZLine(pb, vercal:=True)
        j = 11
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        ' The run dimension lies 2 dhigh below the last point and carries drawn text instead of a
        ' field, since its value is the formula shown.
        pt = New PointF(grtre3(0).X + dhigh, grtre3(grtre3.Length - 1).Y + dhigh * 2)
        pb = New PointF(grtre3(grtre3.Length - 1).X, grtre3(grtre3.Length - 1).Y + dhigh * 2)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt)
        DrawBZLine(pb)
        pt1 = GetTextPt(pt, pb)
        g.DrawString("(n1-1)*b1", labelFont, Brushes.LightBlue, pt1.X - dblen / 2, pt1.Y)
        '************************************************************************************************************
        '////第二跑楼梯////第二跑楼梯////第二跑楼梯////第二跑楼梯////第二跑楼梯////第二跑楼梯////第二跑楼梯////第二跑楼梯
        '************************************************************************************************************
        Dim pf3 As PointF
        Dim grtre32() As PointF
        pf = New PointF(dw + dblen * 25, dh + dhigh * 3)
        grtre32 = Nothing
        GetSteptype2(pf, dblen, dhigh, grtre32, 10)
        g.DrawLines(Pens.Yellow, grtre32)

        pf1_1 = New PointF(grtre32(0).X, grtre32(0).Y)
        pf1_3 = New PointF(pf1_1.X - dblen * 2, pf1_1.Y)
        pf1_5 = New PointF(pf1_3.X, pf1_3.Y + dhigh * 1)
        pf1_7 = New PointF(pf1_5.X + dblen * 2, pf1_5.Y)
        pf1_9 = New PointF(grtre32(grtre32.Length - 1).X, grtre32(grtre32.Length - 1).Y + dhigh * 1)
        ' The second flight also gets a right landing, 2 dblen wide. pf1_15 returns to the last
        ' step point, so the outline has landings at both ends.
        pf1_11 = New PointF(pf1_9.X + dblen * 2, pf1_9.Y)
        pf1_13 = New PointF(pf1_11.X, pf1_11.Y - dhigh * 1)
        pf1_15 = New PointF(pf1_13.X - dblen * 2, pf1_13.Y)
        Dim grtre31a(7) As PointF
        grtre31a(0) = pf1_1
        grtre31a(1) = pf1_3
        grtre31a(2) = pf1_5
        grtre31a(3) = pf1_7
        grtre31a(4) = pf1_9
        grtre31a(5) = pf1_11
        grtre31a(6) = pf1_13
        grtre31a(7) = pf1_15
        plinecol = grtre31a
        g.DrawLines(Pens.Yellow, plinecol)

        pt = New PointF(grtre32(0).X - dblen * 1, pf1_1.Y)
        pb = New PointF(pt.X, pt.Y + dhigh * 1)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, vercal:=True)
        DrawBZLine(pb, vercal:=True)
        ' Fields 15 and 16 play the same roles for flight two that fields 10 and 11 play for
        ' flight one.
        j = 15
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(grtre32(grtre32.Length - 1).X + dblen * 1, grtre32(0).Y)
        pb = New PointF(grtre32(grtre32.Length - 1).X + dblen * 1, grtre32(grtre32.Length - 1).Y)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, vercal:=True)
        DrawBZLine(pb, vercal:=True)
        j = 16
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(grtre32(0).X + dhigh, grtre32(grtre32.Length - 1).Y + dhigh * 2)
        pb = New PointF(grtre32(grtre32.Length - 1).X, grtre32(grtre32.Length - 1).Y + dhigh * 2)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt)
        DrawBZLine(pb)
        pt1 = GetTextPt(pt, pb)
        g.DrawString("(n2-1)*b2", labelFont, Brushes.LightBlue, pt1.X - dblen / 2, pt1.Y)
        '************************************************************************************************************
        '////第三跑楼梯////第三跑楼梯////第三跑楼梯////第三跑楼梯////第三跑楼梯////第三跑楼梯////
        '************************************************************************************************************
        Dim grtre33() As PointF
        Dim pf3_1, pf3_3, pf3_5, pf3_7, pf3_9, pf3_11 As PointF
        pf = New PointF(dw + dblen * 35, dh + dhigh * 3)
        grtre33 = Nothing
        GetSteptype2(pf, dblen, dhigh, grtre33, 10)
        g.DrawLines(Pens.Yellow, grtre33)
        pf3_1 = New PointF(grtre33(0).X, grtre33(0).Y)
        ' The third flight has no left landing. The outline drops straight down one dhigh from the
        ' first point, runs under the steps and ends in a right landing back at the last point.
        pf3_3 = New PointF(pf3_1.X, pf3_1.Y + dhigh * 1)
        pf3_5 = New PointF(grtre33(grtre33.Length - 1).X, grtre33(grtre33.Length - 1).Y + dhigh * 1)
        pf3_7 = New PointF(pf3_5.X + dblen * 2, pf3_5.Y)
        pf3_9 = New PointF(pf3_7.X, pf3_7.Y - dhigh * 1)
        pf3_11 = New PointF(pf3_9.X - dblen * 2, pf3_9.Y)
        Dim grtre33a(5) As PointF
        grtre33a(0) = pf3_1
        grtre33a(1) = pf3_3
        grtre33a(2) = pf3_5
        grtre33a(3) = pf3_7
        grtre33a(4) = pf3_9
        grtre33a(5) = pf3_11
        plinecol = grtre33a
        g.DrawLines(Pens.Yellow, plinecol)

        pt = New PointF(grtre33(0).X - dblen * 1, pf3_1.Y)
        pb = New PointF(pt.X, pt.Y + dhigh * 1)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, vercal:=True)
        DrawBZLine(pb, vercal:=True)
        ' Fields 20 and 21 are flight three's thickness and height dimensions.
        j = 20
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(grtre33(grtre33.Length - 1).X + dblen * 1, grtre33(0).Y)
        pb = New PointF(grtre33(grtre33.Length - 1).X + dblen * 1, grtre33(grtre33.Length - 1).Y)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, vercal:=True)
        DrawBZLine(pb, vercal:=True)
        j = 21
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(grtre33(0).X + dhigh, grtre33(grtre33.Length - 1).Y + dhigh * 2)
        pb = New PointF(grtre33(grtre33.Length - 1).X, grtre33(grtre33.Length - 1).Y + dhigh * 2)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt)
        DrawBZLine(pb)
        pt1 = GetTextPt(pt, pb)
        g.DrawString("(n3-1)*b3", labelFont, Brushes.LightBlue, pt1.X - dblen / 2, pt1.Y)

        '************************************************************************************************************
        '**********************    楼梯的坡度线   楼梯的坡度线   楼梯的坡度线   **********************
        '************************************************************************************************************
        Dim l1pt As New PointF(grtre3(0).X, grtre3(grtre3.Length - 1).Y)
        ' l1pt pairs flight one's first X with its last Y. It is kept for anchoring the side panel
        ' sketch at the end. Each slope mark starts from the third profile point.
        pf3 = grtre3(2)
        Dim p1 As PointDouble = New PointDouble(pf3.X, pf3.Y)
        ' GetExtendPt is called with 225 and distances 10 and -10 to get the two ends of a short
        ' cross mark. It is then called with 135 and 20 to get the end of a leader line.
        Dim pe1 As PointDouble = ComponentMath.GetExtendPt(p1, 225, 10)
        Dim ptt As PointDouble = New PointDouble(pf3.X, pf3.Y)
        Dim pe2 As PointDouble = ComponentMath.GetExtendPt(ptt, 225, -10)
        g.DrawLine(Pens.White, CSng(pe1.X), CSng(pe1.Y), CSng(pe2.X), CSng(pe2.Y))
        p1 = New PointDouble(pf3.X, pf3.Y)
        pe1 = ComponentMath.GetExtendPt(p1, 135, 20)
        g.DrawLine(Pens.White, pf3.X, pf3.Y, CSng(pe1.X), CSng(pe1.Y))
        ' The slope fields 9, 14 and 19 sit at the leader's end, with pt equal to pb.
        j = 9
        tb = GetTextBox(j + 1, sizes(j))
        pt = New PointF(CSng(pe1.X), CSng(pe1.Y))
        pb = pt
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pf3 = grtre32(2)
        p1 = New PointDouble(pf3.X, pf3.Y)
        pe1 = ComponentMath.GetExtendPt(p1, 225, 10)
        ptt = New PointDouble(pf3.X, pf3.Y)
        pe2 = ComponentMath.GetExtendPt(ptt, 225, -10)
        g.DrawLine(Pens.White, CSng(pe1.X), CSng(pe1.Y), CSng(pe2.X), CSng(pe2.Y))
        p1 = New PointDouble(pf3.X, pf3.Y)
        pe1 = ComponentMath.GetExtendPt(p1, 135, 20)
        g.DrawLine(Pens.White, pf3.X, pf3.Y, CSng(pe1.X), CSng(pe1.Y))
        j = 14
        tb = GetTextBox(j + 1, sizes(j))
        pt = New PointF(CSng(pe1.X), CSng(pe1.Y))
        pb = pt
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pf3 = grtre33(2)
        p1 = New PointDouble(pf3.X, pf3.Y)
        pe1 = ComponentMath.GetExtendPt(p1, 225, 10)
        ptt = New PointDouble(pf3.X, pf3.Y)
        pe2 = ComponentMath.GetExtendPt(ptt, 225, -10)
        g.DrawLine(Pens.White, CSng(pe1.X), CSng(pe1.Y), CSng(pe2.X), CSng(pe2.Y))
        p1 = New PointDouble(pf3.X, pf3.Y)
        pe1 = ComponentMath.GetExtendPt(p1, 135, 20)
        g.DrawLine(Pens.White, pf3.X, pf3.Y, CSng(pe1.X), CSng(pe1.Y))
        j = 19
        tb = GetTextBox(j + 1, sizes(j))
        pt = New PointF(CSng(pe1.X), CSng(pe1.Y))
        pb = pt
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        '/////////////////////////////////////////////////////////////////////////////////////////
        '/////踏步宽度标注//////踏步宽度标注//////踏步宽度标注//////踏步宽度标注//////踏步宽度标注/
        '/////////////////////////////////////////////////////////////////////////////////////////
        pf = grtre3(3)
        ' Tread-width marks start at profile point index 3 and run one dblen to the right, one
        ' dhigh above it. Only the start end gets DrawBZLine. Fields 7, 12 and 17 hold b1 to b3.
        pt = New PointF(pf.X, pf.Y - dhigh)
        pb = New PointF(pf.X + dblen, pf.Y - dhigh)
        g.DrawLine(Pens.White, pt, pb)
        DrawBZLine(pt)
        g.DrawString("b1=", labelFont, Brushes.White, pf.X - dblen * 1.5, pf.Y - dhigh * 2)
        j = 7
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pf = grtre32(3)
        pt = New PointF(pf.X, pf.Y - dhigh)
        pb = New PointF(pf.X + dblen, pf.Y - dhigh)
        g.DrawLine(Pens.White, pt, pb)
        DrawBZLine(pt)
        g.DrawString("b2=", labelFont, Brushes.White, pf.X - dblen * 1.5, pf.Y - dhigh * 2)
        j = 12
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pf = grtre33(3)
        pt = New PointF(pf.X, pf.Y - dhigh)
        pb = New PointF(pf.X + dblen, pf.Y - dhigh)
        g.DrawLine(Pens.White, pt, pb)
        DrawBZLine(pt)
        g.DrawString("b3=", labelFont, Brushes.White, pf.X - dblen * 1.5, pf.Y - dhigh * 2)
        j = 17
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)
        '/////////////////////////////////////////////////////////////////////////////////////////
        '/////踏步高度标注度//////踏步宽度标注//////踏步宽度标注//////踏步宽度标注//////
        pf = grtre3(5)
        ' Riser-height marks rise one dhigh from profile point index 5, and only the top end gets
        ' DrawBZLine. Fields 8, 13 and 18 hold h1 to h3.
        pt = New PointF(pf.X, pf.Y)
        pb = New PointF(pf.X, pf.Y - dhigh)
        g.DrawLine(Pens.White, pt, pb)
        DrawBZLine(pb, True)
        g.DrawString("h1=", labelFont, Brushes.White, pf.X - dblen * 1.5, pf.Y - dhigh)
        j = 8
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pf = grtre32(5)
        pt = New PointF(pf.X, pf.Y)
        pb = New PointF(pf.X, pf.Y - dhigh)
        g.DrawLine(Pens.White, pt, pb)
        DrawBZLine(pb, True)
        g.DrawString("h2=", labelFont, Brushes.White, pf.X - dblen * 1.5, pf.Y - dhigh)
        j = 13
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pf = grtre33(5)
        pt = New PointF(pf.X, pf.Y)
        pb = New PointF(pf.X, pf.Y - dhigh)
        g.DrawLine(Pens.White, pt, pb)
        DrawBZLine(pb, True)
        g.DrawString("h3=", labelFont, Brushes.White, pf.X - dblen * 1.5, pf.Y - dhigh)
        j = 18
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        '///////////////////////////////////////////////////////////////////////////
        '//////侧板高度.///侧板高度.///侧板高度.///侧板高度.///侧板高度.///侧板高度.
        '///////////////////////////////////////////////////////////////////////////
        dhigh = b / 20
        ' dhigh and dblen have not been reassigned since the top, so these reproduce the same
        ' values. The fonts already built keep their sizes whatever n becomes here.
        dblen = d / 20
        n = (b / 20) - 2
        If n < 1 Then n = 1

        '=======================================================
        '====第一跑楼右边侧梯段=====================
        '=======================================================
        dw = l1pt.X - dblen * 3
        ' The side panel sketch is placed from l1pt: 3 dblen left of flight one's first X and 7
        ' dhigh below its last Y.
        dh = l1pt.Y + dhigh * 7
        Dim pft10 As PointF = New PointF(dw, dh)
        ' The panel is 2 dblen wide and 3 dhigh tall. Field 30 measures its width one dhigh below
        ' it, and field 31 measures its height half a dblen to its right.
        g.DrawRectangle(Pens.LightBlue, pft10.X, pft10.Y, dblen * 2, dhigh * 3)
        pt = New PointF(pft10.X, pft10.Y + dhigh * 4)
        pb = New PointF(pft10.X + dblen * 2, pft10.Y + dhigh * 4)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt)
        DrawBZLine(pb)
        j = 30
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        pt = New PointF(pft10.X + dblen * 2.5, pft10.Y)
        pb = New PointF(pft10.X + dblen * 2.5, pft10.Y + dhigh * 3)
        g.DrawLine(Pens.White, pt.X, pt.Y, pb.X, pb.Y)
        DrawBZLine(pt, True)
        DrawBZLine(pb, True)
        j = 31
        tb = GetTextBox(j + 1, sizes(j))
        pt1 = GetTextPt(pt, pb)
        tb.Location = New System.Drawing.Point(pt1.X, pt1.Y)
        pnlshow.Controls.Add(tb)

        g.DrawLine(greenPen, pft10.X, pft10.Y + dhigh * 5, pft10.X + dblen * 2, pft10.Y + dhigh * 5)
        pt1 = GetTextPt(New PointF(pft10.X, pft10.Y + dhigh * 5), New PointF(pft10.X + dblen * 2, pft10.Y + dhigh * 5))
        g.DrawString("TL1", labelFont, Brushes.LightBlue, pt1.X - dblen * 0.5, pt1.Y)

        ' Controls are read in insertion order, so textCol receives fields 0, 1, 2, 5, 6, 3, 4, 22
        ' to 29, 10, 11, 15, 16, 20, 21, 9, 14, 19, 7, 12, 17, 8, 13, 18, 30, 31, not in index
        ' order. The cast holds because only GetTextBox results were added after the panel was
        ' cleared.
        If pnlshow.Controls.Count > 0 Then
            For i As Integer = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(i), TextBox))
            Next
        End If
        ' Only the pen and fonts created in this method are disposed. g and the stock Pens and
        ' Brushes are left alone.
        greenPen.Dispose()
        labelFont.Dispose()
        labelFont1.Dispose()
        titleFont.Dispose()
    End Sub

End Class
