' Draws a dimensioned diagram of a three-flight corner stair onto the class's shared Graphics
' object g, and lays an editable TextBox over the panel for each of the 33 values in sizes
' (indices 0 to 32, each used once). The drawing is scaled from Length and Width and anchored on
' CenterPt. It is built in order: a plan view with tread lines and direction arrows, a column of
' labelled parameters, three side sections whose step profiles come from GetSteptype2, and a beam
' section. Every value box is made by GetTextBox, placed at the point GetTextPt returns for a
' dimension line, and added to pnlshow. Once all boxes are placed, the panel's controls are
' appended to textCol.
Imports System.Math
Imports CadLib.DxfDim
Imports XzFileDate
Imports Func.GraphySQL
Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' Every sizes index from 0 through 32 is read, so the array needs at least 33 elements or an
    ''' IndexOutOfRangeException is raised partway through, after part of the drawing and some boxes
    ''' already exist. Box names are the index plus one, from "1" to "33", so callers can match a
    ''' box to its sizes slot by name even though textCol order differs.
    ''' </summary>
    Private Sub louti120(ByVal pnlshow As Panel, ByVal graphyid As Integer, _
                ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, _
            ByRef textCol As Collection)

        c = b / 4
        Dim points() As PointF
        Dim pn As Pen


        Dim x, y, wid, hei2, hei1 As Single
        Dim pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8, pt9, pt10, pt11, pt12, pt13, ptcenter, ptStart As PointF
        Dim points2(), points3(), outline() As PointF
        Dim flightPt As PointF
        Dim AnglePt As CadLib.PointDouble
        Dim extPt As CadLib.PointDouble
        Dim pt11f As PointF
        Dim ptTextnew1, ptTextnew2 As PointF

        Dim txtdefault, txt As TextBox
        Dim i, j As Integer

        Dim hei As Single
        Dim fontsize As Integer
        ' Every position below is a multiple of these two units, each one twentieth of the overall
        ' size: with Width 400 and Length 600, hei is 20 and wid is 30.
        hei = Width / 20
        wid = Length / 20
        y = CenterPt.Y - Width / 2
        ' The origin sits a full Length left of CenterPt and half a Width above it; with Length
        ' 600 that is 20 wid units to the left, which leaves room for the plan on the left and the
        ' sections further right.
        x = CenterPt.X - Length


        ' Both clears must run before any box is added, because the loop at the end copies every
        ' control on the panel into textCol; leftover controls from an earlier diagram would
        ' otherwise be collected too.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        ptTextnew1 = Nothing
        ptTextnew2 = Nothing
        pt11f = Nothing
        txtdefault = Nothing

        pn = New Pen(Color.LawnGreen, 5)
        ptcenter = Nothing


        ' The label font tracks the drawing height, e.g. Width 400 gives 18; the floor of 1 keeps
        ' a very small Width from producing a zero or negative font size, which the Font
        ' constructor rejects.
        fontsize = CInt(Width / 20 - 2)
        If fontsize < 1 Then
            fontsize = 1
        End If
        Dim labelFont As New Font("宋体", fontsize)
        Dim labelFont1 As New Font("宋体", fontsize + 1)
        Dim titleFont As New Font("宋体", fontsize + 2)
        ' Plan view, left flight: rows 3 to 7 are tread lines between 2.5 and 4.5 wid. Their
        ' vertical start is wid-based (the top band is 2 wid deep), while the row spacing is
        ' hei-based.
        For i = 3 To 7
            g.DrawLine(Pens.Yellow, x + wid * 2.5, y + wid * 1 + hei * i, x + wid * 4.5, y + wid * 1 + hei * i)
        Next

        ' Tread lines of the top connecting run, at 5.5 and 6.5 wid across the 2-wid-deep top
        ' band.
        For i = 3 To 4
            g.DrawLine(Pens.Yellow, x + wid * (2.5 + i), y + wid * 1, x + wid * (2.5 + i), y + wid * 3)
        Next
        g.DrawLine(Pens.Yellow, x + wid * 2.5, y + wid * 1, x + wid * 2.5, y + wid * 3 + hei * 4)
        g.DrawLine(Pens.Yellow, x + wid * 4.5, y + wid * 3, x + wid * 4.5, y + wid * 3 + hei * 4)

        g.DrawLine(Pens.Yellow, x + wid * 2.5, y + wid * 1, x + wid * 2.5 + wid * 5, y + wid * 1)
        g.DrawLine(Pens.Yellow, x + wid * 2.5, y + wid * 3, x + wid * 2.5 + wid * 5, y + wid * 3)


        ' Right flight outline from 7.5 to 9.5 wid, running 6 hei below the top band, with tread
        ' rows 3 to 9 drawn next.
        g.DrawLine(Pens.Yellow, x + wid * 7.5, y + wid * 1, x + wid * 9.5, y + wid * 1)
        g.DrawLine(Pens.Yellow, x + wid * 7.5, y + wid * 3, x + wid * 9.5, y + wid * 3)
        g.DrawLine(Pens.Yellow, x + wid * 7.5, y + wid * 3, x + wid * 7.5, y + wid * 3 + hei * 6)
        g.DrawLine(Pens.Yellow, x + wid * 9.5, y + wid * 1, x + wid * 9.5, y + wid * 3 + hei * 6)

        For i = 3 To 9
            g.DrawLine(Pens.Yellow, x + wid * 7.5, y + wid * 1 + hei * i, x + wid * 9.5, y + wid * 1 + hei * i)
        Next

        ' Red walking-direction lines with a single short barb each. The barb offsets are fixed 5
        ' and 10 pixel values, so arrowheads keep the same size whatever Length and Width are.
        g.DrawLine(Pens.Red, x + wid * 3.5, y + wid * 3, x + wid * 3.5, y + wid * 3 + hei * 4)
        g.DrawLine(Pens.Red, x + wid * 3.5, y + wid * 3, x + wid * 3.5 + 5, y + wid * 3 + 10)
        g.DrawLine(Pens.Red, x + wid * 4.5, y + wid * 2, x + wid * 2.5 + wid * 4, y + wid * 2)
        g.DrawLine(Pens.Red, x + wid * 2.5 + wid * 4, y + wid * 2, x + wid * 2.5 + wid * 4 - 10, y + wid * 2 + 10)
        g.DrawLine(Pens.Red, x + wid * 8.5, y + wid * 3, x + wid * 8.5, y + wid * 3 + hei * 4)
        g.DrawLine(Pens.Red, x + wid * 8.5, y + wid * 3 + hei * 4, x + wid * 8.5 + 5, y + wid * 3 + hei * 4 - 10)


        ' Beam TL1 in plan: a rectangle 7.5 wid long and hei deep, starting half a wid left of the
        ' left flight and running past the right flight's outer edge.
        pt11f = New PointF(x + wid * 2, y + wid * 3 + hei * 6)
        ptTextnew1 = New PointF(x + wid * 9.5, y + wid * 3 + hei * 6)
        g.DrawRectangle(Pens.LightBlue, pt11f.X, pt11f.Y, wid * 7.5, hei)

        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        g.DrawString("TL1", labelFont, Brushes.LightBlue, pt11f.X + wid * 3, pt11f.Y)

        ' Five consecutive horizontal dimensions share one baseline 8 hei below the top band,
        ' splitting the span 2.5 to 9.5 wid at 4.5, 5.5, 6.5 and 7.5. They hold sizes 0 to 4 in
        ' order.
        pt11f = New PointF(x + wid * 2.5, y + wid * 3 + hei * 8)
        ptTextnew1 = New PointF(x + wid * 4.5, y + wid * 3 + hei * 8)
        g.DrawLine(Pens.White, pt11f, ptTextnew1)
        ' Throughout this method DrawBZLine is passed False at the ends of horizontal dimension
        ' lines and True at the ends of vertical ones.
        DrawBZLine(pt11f, False)
        DrawBZLine(ptTextnew1, False)

        j = 0
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        ' GetTextPt returns single-precision coordinates; building a Point from them rounds to
        ' whole pixels for the control location.
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        pt11f = New PointF(x + wid * 4.5, y + wid * 3 + hei * 8)
        ptTextnew1 = New PointF(x + wid * 5.5, y + wid * 3 + hei * 8)
        g.DrawLine(Pens.White, pt11f, ptTextnew1)
        DrawBZLine(pt11f, False)
        DrawBZLine(ptTextnew1, False)

        j = 1
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        pt11f = New PointF(x + wid * 5.5, y + wid * 3 + hei * 8)
        ptTextnew1 = New PointF(x + wid * 6.5, y + wid * 3 + hei * 8)
        g.DrawLine(Pens.White, pt11f, ptTextnew1)
        DrawBZLine(pt11f, False)
        DrawBZLine(ptTextnew1, False)

        j = 2
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        pt11f = New PointF(x + wid * 6.5, y + wid * 3 + hei * 8)
        ptTextnew1 = New PointF(x + wid * 7.5, y + wid * 3 + hei * 8)
        g.DrawLine(Pens.White, pt11f, ptTextnew1)
        DrawBZLine(pt11f, False)
        DrawBZLine(ptTextnew1, False)

        j = 3
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        pt11f = New PointF(x + wid * 7.5, y + wid * 3 + hei * 8)
        ptTextnew1 = New PointF(x + wid * 9.5, y + wid * 3 + hei * 8)
        g.DrawLine(Pens.White, pt11f, ptTextnew1)
        DrawBZLine(pt11f, False)
        DrawBZLine(ptTextnew1, False)

        j = 4
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        '标注系统尺寸
        pt11f = New PointF(x + wid, y + wid * 1)
        ptTextnew1 = New PointF(x + wid, y + wid * 3)
        g.DrawLine(Pens.White, pt11f, ptTextnew1)
        DrawBZLine(pt11f, True)
        DrawBZLine(ptTextnew1, True)
        j = 6
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        pt11f = New PointF(x + wid, y + wid * 3)
        ptTextnew1 = New PointF(x + wid, y + wid * 3 + hei * 4)
        g.DrawLine(Pens.White, pt11f, ptTextnew1)
        DrawBZLine(pt11f, True)
        DrawBZLine(ptTextnew1, True)
        j = 7
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        '标注系统尺寸
        pt11f = New PointF(x + wid * 10.5, y + wid * 3)
        ptTextnew1 = New PointF(x + wid * 10.5, y + wid * 3 + hei * 6)
        g.DrawLine(Pens.White, pt11f, ptTextnew1)
        DrawBZLine(pt11f, True)
        DrawBZLine(ptTextnew1, True)
        j = 5
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("转角三跑楼梯(类型四)", titleFont, Brushes.White, x, y - hei * 4)
        ' Parameter list: each label sits at x and its box at x + 5 wid, on rows 1.5 hei apart
        ' from 14 hei to 24.5 hei, holding sizes 23 to 30 (step counts n1 to n3, slab and beam
        ' bearing lengths, railing height, handrail offset, skirting height).
        g.DrawString("梯段阶数n1=", labelFont1, Brushes.White, x, y + hei * 14)
        pt11f = New PointF(x + wid * 5, y + hei * 14)
        ' Start and end are the same point here, so GetTextPt works from a zero-length segment
        ' rather than a dimension line.
        ptTextnew1 = pt11f
        j = 23
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        g.DrawString("梯段阶数n2=", labelFont1, Brushes.White, x, y + hei * 15.5)
        pt11f = New PointF(x + wid * 5, y + hei * 15.5)
        ptTextnew1 = pt11f
        j = 24
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        g.DrawString("梯段阶数n3=", labelFont1, Brushes.White, x, y + hei * 17)
        pt11f = New PointF(x + wid * 5, y + hei * 17)
        ptTextnew1 = pt11f
        j = 25
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("板搁置长度:", labelFont1, Brushes.White, x, y + hei * 18.5)
        pt11f = New PointF(x + wid * 5, y + hei * 18.5)
        ptTextnew1 = pt11f
        j = 26
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("梁搁置长度:", labelFont1, Brushes.White, x, y + hei * 20)
        pt11f = New PointF(x + wid * 5, y + hei * 20)
        ptTextnew1 = pt11f
        j = 27
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("栏杆高度=", labelFont1, Brushes.White, x, y + hei * 21.5)
        pt11f = New PointF(x + wid * 5, y + hei * 21.5)
        ptTextnew1 = pt11f
        j = 28
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        g.DrawString("扶手距边=", labelFont1, Brushes.White, x, y + hei * 23)
        pt11f = New PointF(x + wid * 5, y + hei * 23)
        ptTextnew1 = pt11f
        j = 29
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        g.DrawString("踢脚高度=", labelFont1, Brushes.White, x, y + hei * 24.5)
        pt11f = New PointF(x + wid * 5, y + hei * 24.5)
        ptTextnew1 = pt11f
        j = 30
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt11f, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        '上梯段
        flightPt = New PointF(x + wid * 15, y + hei * 3)


        ' GetSteptype2 fills points with the stepped profile; the code below reads indices 0, 2,
        ' 3, 5 and the last element, so the profile must have at least six points.
        GetSteptype2(flightPt, wid, hei, points, 10)
        g.DrawLines(Pens.Yellow, points)

        ' Outline of the upper flight: pt1 to pt4 form a landing slab 2 wid long and hei thick to
        ' the left of the first step. pt4 to pt5 is the underside, ending hei below the last
        ' point, and pt6 closes back up to the last point.
        pt1 = New PointF(points(0).X, points(0).Y)
        pt2 = New PointF(pt1.X - wid * 2, pt1.Y)
        pt3 = New PointF(pt2.X, pt2.Y + hei)
        pt4 = New PointF(pt3.X + wid * 2, pt3.Y)
        pt5 = New PointF(points(points.Length - 1).X, points(points.Length - 1).Y + hei)
        pt6 = New PointF(points(points.Length - 1).X, pt5.Y - hei)


        outline = New PointF() {pt1, pt2, pt3, pt4, pt5, pt6}
        g.DrawLines(Pens.Yellow, outline)


        ' Vertical dimension one hei tall, one wid left of the profile start, matching the slab
        ' thickness drawn above (sizes 11).
        pt1 = New PointF(points(0).X - wid, pt1.Y)
        pt2 = New PointF(pt1.X, pt1.Y + hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 11
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        ' Vertical dimension one wid right of the profile, from the first point's height to the
        ' last point's height, so it measures the flight's total rise (sizes 12).
        pt1 = New PointF(points(points.Length - 1).X + wid, points(0).Y)
        pt2 = New PointF(points(points.Length - 1).X + wid, points(points.Length - 1).Y)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 12
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        '标注系统尺寸
        pt1 = New PointF(points(0).X + hei, points(points.Length - 1).Y + hei * 2)
        pt2 = New PointF(points(points.Length - 1).X, points(points.Length - 1).Y + hei * 2)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        ptcenter = GetTextPt(pt1, pt2)
        g.DrawString("(n1-1)*b1", labelFont, Brushes.LightBlue, ptcenter.X - wid * 0.5, ptcenter.Y)


        '中间梯段

        flightPt = New PointF(x + wid * 25, y + hei * 3)


        ' Middle flight uses the same profile routine into points2; its outline has landing slabs
        ' at both ends.
        GetSteptype2(flightPt, wid, hei, points2, 10)
        g.DrawLines(Pens.Yellow, points2)

        pt1 = New PointF(points2(0).X, points2(0).Y)
        pt2 = New PointF(pt1.X - wid * 2, pt1.Y)
        pt3 = New PointF(pt2.X, pt2.Y + hei)
        pt4 = New PointF(pt3.X + wid * 2, pt3.Y)
        pt5 = New PointF(points2(points2.Length - 1).X, points2(points2.Length - 1).Y + hei)
        ' pt6 to pt8 add a second slab 2 wid long to the right of the last step, which the upper
        ' flight's outline lacks.
        pt6 = New PointF(pt5.X + wid * 2, pt5.Y)
        pt7 = New PointF(pt6.X, pt6.Y - hei)
        pt8 = New PointF(pt7.X - wid * 2, pt7.Y)
        outline = New PointF() {pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8}
        g.DrawLines(Pens.Yellow, outline)


        pt1 = New PointF(points2(0).X - wid, pt1.Y)
        pt2 = New PointF(pt1.X, pt1.Y + hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 16
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        pt1 = New PointF(points2(points2.Length - 1).X + wid, points2(0).Y)
        pt2 = New PointF(points2(points2.Length - 1).X + wid, points2(points2.Length - 1).Y)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 17
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        '标注系统尺寸
        pt1 = New PointF(points2(0).X + hei, points2(points2.Length - 1).Y + hei * 2)
        pt2 = New PointF(points2(points2.Length - 1).X, points2(points2.Length - 1).Y + hei * 2)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        ptcenter = GetTextPt(pt1, pt2)
        g.DrawString("(n2-1)*b2", labelFont, Brushes.LightBlue, ptcenter.X - wid * 0.5, ptcenter.Y)

        '下梯段

        flightPt = New PointF(x + wid * 35, y + hei * 3)


        ' The lower flight's outline has no left slab: pt1 drops straight down by hei to pt2
        ' before the underside, and a 2-wid slab is added only at the far end.
        GetSteptype2(flightPt, wid, hei, points3, 10)
        g.DrawLines(Pens.Yellow, points3)

        pt1 = New PointF(points3(0).X, points3(0).Y)
        pt2 = New PointF(pt1.X, pt1.Y + hei)
        pt5 = New PointF(points3(points3.Length - 1).X, points3(points3.Length - 1).Y + hei)
        pt6 = New PointF(pt5.X + wid * 2, pt5.Y)
        pt7 = New PointF(pt6.X, pt6.Y - hei)
        pt8 = New PointF(pt7.X - wid * 2, pt7.Y)
        outline = New PointF() {pt1, pt2, pt5, pt6, pt7, pt8}
        g.DrawLines(Pens.Yellow, outline)


        pt1 = New PointF(points3(0).X - wid, pt1.Y)
        pt2 = New PointF(pt1.X, pt1.Y + hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 21
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        pt1 = New PointF(points3(points3.Length - 1).X + wid, points3(0).Y)
        pt2 = New PointF(points3(points3.Length - 1).X + wid, points3(points3.Length - 1).Y)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 22
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        '标注系统尺寸
        pt1 = New PointF(points3(0).X + hei, points3(points3.Length - 1).Y + hei * 2)
        pt2 = New PointF(points3(points3.Length - 1).X, points3(points3.Length - 1).Y + hei * 2)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        ptcenter = GetTextPt(pt1, pt2)
        g.DrawString("(n3-1)*b3", labelFont, Brushes.LightBlue, ptcenter.X - wid * 0.5, ptcenter.Y)


        ' Taken from the upper flight before the later steps reuse pt1 and pt2; the beam section
        ' at the end is positioned relative to this point.
        ptStart = New PointF(points(0).X, points(points.Length - 1).Y)  '标注系统的起点


        ' At the third profile point of each flight, a short stroke is drawn between points 10
        ' units either side along the 225 direction, and a 20-unit leader along 135 carries the
        ' box for sizes 10, 15 and 20.
        pt13 = points(2)

        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        extPt = ComponentMath.GetExtendPt(AnglePt, 225, 10)
        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        Dim extPt2 As CadLib.PointDouble = ComponentMath.GetExtendPt(AnglePt, 225, -10)
        g.DrawLine(Pens.White, CSng(extPt.X), CSng(extPt.Y), CSng(extPt2.X), CSng(extPt2.Y))


        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        extPt = ComponentMath.GetExtendPt(AnglePt, 135, 20)
        g.DrawLine(Pens.White, pt13.X, pt13.Y, CSng(extPt.X), CSng(extPt.Y))
        j = 10
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ' The box is anchored at the leader's far end; passing the same point twice to GetTextPt
        ' gives it a zero-length segment.
        pt1 = New PointF(CSng(extPt.X), CSng(extPt.Y))
        ptTextnew1 = pt1
        ptTextnew2 = GetTextPt(pt1, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        pt13 = points2(2)
        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        extPt = ComponentMath.GetExtendPt(AnglePt, 225, 10)
        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        extPt2 = ComponentMath.GetExtendPt(AnglePt, 225, -10)
        g.DrawLine(Pens.White, CSng(extPt.X), CSng(extPt.Y), CSng(extPt2.X), CSng(extPt2.Y))


        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        extPt = ComponentMath.GetExtendPt(AnglePt, 135, 20)
        g.DrawLine(Pens.White, pt13.X, pt13.Y, CSng(extPt.X), CSng(extPt.Y))
        j = 15
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        pt1 = New PointF(CSng(extPt.X), CSng(extPt.Y))
        ptTextnew1 = pt1
        ptTextnew2 = GetTextPt(pt1, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        pt13 = points3(2)
        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        extPt = ComponentMath.GetExtendPt(AnglePt, 225, 10)
        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        extPt2 = ComponentMath.GetExtendPt(AnglePt, 225, -10)
        g.DrawLine(Pens.White, CSng(extPt.X), CSng(extPt.Y), CSng(extPt2.X), CSng(extPt2.Y))


        AnglePt = New CadLib.PointDouble(pt13.X, pt13.Y)
        extPt = ComponentMath.GetExtendPt(AnglePt, 135, 20)
        g.DrawLine(Pens.White, pt13.X, pt13.Y, CSng(extPt.X), CSng(extPt.Y))
        j = 20
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        pt1 = New PointF(CSng(extPt.X), CSng(extPt.Y))
        ptTextnew1 = pt1
        ptTextnew2 = GetTextPt(pt1, ptTextnew1)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        ' Tread-width dimension for each flight, one wid long, hei above the fourth profile point,
        ' with only its start tick drawn. The "b1=" to "b3=" labels sit to its left, and the boxes
        ' hold sizes 8, 13 and 18.
        pt13 = points(3)
        pt1 = New PointF(pt13.X, pt13.Y - hei)
        pt2 = New PointF(pt13.X + wid, pt13.Y - hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        g.DrawString("b1=", labelFont, Brushes.White, pt13.X - wid * 1.5, pt13.Y - hei * 2)
        j = 8
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        pt13 = points2(3)
        pt1 = New PointF(pt13.X, pt13.Y - hei)
        pt2 = New PointF(pt13.X + wid, pt13.Y - hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        g.DrawString("b2=", labelFont, Brushes.White, pt13.X - wid * 1.5, pt13.Y - hei * 2)
        j = 13
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        pt13 = points3(3)
        pt1 = New PointF(pt13.X, pt13.Y - hei)
        pt2 = New PointF(pt13.X + wid, pt13.Y - hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        g.DrawString("b3=", labelFont, Brushes.White, pt13.X - wid * 1.5, pt13.Y - hei * 2)
        j = 18
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        ' Riser dimension for each flight, one hei tall, rising from the sixth profile point with
        ' a tick only at the top. The "h1=" to "h3=" labels sit to its left, and the boxes hold
        ' sizes 9, 14 and 19.
        pt13 = points(5)
        pt1 = New PointF(pt13.X, pt13.Y)
        pt2 = New PointF(pt13.X, pt13.Y - hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt2, True)
        g.DrawString("h1=", labelFont, Brushes.White, pt13.X - wid * 1.5, pt13.Y - hei)
        j = 9
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        pt13 = points2(5)
        pt1 = New PointF(pt13.X, pt13.Y)
        pt2 = New PointF(pt13.X, pt13.Y - hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt2, True)
        g.DrawString("h2=", labelFont, Brushes.White, pt13.X - wid * 1.5, pt13.Y - hei)
        j = 14
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        pt13 = points3(5)
        pt1 = New PointF(pt13.X, pt13.Y)
        pt2 = New PointF(pt13.X, pt13.Y - hei)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt2, True)
        g.DrawString("h3=", labelFont, Brushes.White, pt13.X - wid * 1.5, pt13.Y - hei)

        j = 19
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)


        '长度宽度 高度 标注文字以及相关值幅值
        hei = Width / 20
        wid = Length / 20


        fontsize = CInt(Width / 20 - 2)
        If fontsize < 1 Then
            fontsize = 1
        End If

        ' The beam section is placed 3 wid left of and 7 hei below the upper flight's bottom start
        ' point, as a rectangle 2 wid wide and 3 hei tall.
        x = ptStart.X - wid * 3
        y = ptStart.Y + hei * 7
        ptcenter = New PointF(x, y)

        g.DrawRectangle(Pens.LightBlue, ptcenter.X, ptcenter.Y, wid * 2, hei * 3)

        ' Width dimension one hei below the rectangle (sizes 31), then height dimension half a wid
        ' to its right (sizes 32).
        pt1 = New PointF(ptcenter.X, ptcenter.Y + hei * 4)
        pt2 = New PointF(ptcenter.X + wid * 2, ptcenter.Y + hei * 4)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, False)
        DrawBZLine(pt2, False)
        j = 31
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)

        pt1 = New PointF(ptcenter.X + wid * 2.5, ptcenter.Y)
        pt2 = New PointF(ptcenter.X + wid * 2.5, ptcenter.Y + hei * 3)
        g.DrawLine(Pens.White, pt1, pt2)
        DrawBZLine(pt1, True)
        DrawBZLine(pt2, True)
        j = 32
        txt = GetTextBox(CStr(j + 1), CStr(sizes(j)))
        ptTextnew2 = GetTextPt(pt1, pt2)
        txt.Location = New Point(ptTextnew2.X, ptTextnew2.Y)
        pnlshow.Controls.Add(txt)
        g.DrawLine(pn, ptcenter.X, ptcenter.Y + hei * 5, ptcenter.X + wid * 2, ptcenter.Y + hei * 5)
        ptTextnew2 = GetTextPt(New PointF(ptcenter.X, ptcenter.Y + hei * 5), New PointF(ptcenter.X + wid * 2, ptcenter.Y + hei * 5))
        g.DrawString("TL1", labelFont, Brushes.LightBlue, ptTextnew2.X - wid * 0.5, ptTextnew2.Y)

        ' textCol is appended to, not cleared, so any entries it held before remain ahead of
        ' these. The 33 new boxes arrive in the order they were added to the panel, not in sizes
        ' index order. CType fails if the panel holds anything other than a TextBox, which the
        ' clear at the start guards against.
        If pnlshow.Controls.Count > 0 Then
            For i = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls.Item(i), TextBox))
            Next
        End If
        ' Only the pen and fonts created in this method are disposed; the shared Pens and Brushes
        ' members are system objects and are left alone.
        pn.Dispose()
        labelFont.Dispose()
        labelFont1.Dispose()
        titleFont.Dispose()

    End Sub
 
End Class
