' Draws dimensioned outlines onto g around CenterPt: a T, a cross, an L, and two rectangles split
' by a quarter-ellipse arc, one filled with small triangles and one with staggered joint lines.
' Each drawing method first disposes the panel's existing controls. It then creates borderless
' black text boxes showing entries of sizes, places each beside the dimension segment it labels,
' and adds it to both the panel and textCol. The first three methods draw at two-thirds scale,
' centered by subtracting a third of each size; the last two draw at full size, centered by
' subtracting half. b and c, derived from the class field a, set the dimension-line gap and the
' tick half-length.
Option Strict Off
Option Explicit On

Imports CadLib
Imports System.Math
Imports SqlDB
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class FuncGraphyClass

    ' 移除并释放面板上的旧文本框
    Private Sub ClearPanelBoxes(ByVal pnlshow As Panel)
        ' Disposing a WinForms control also removes it from its parent's Controls collection, so
        ' index 0 always holds the next remaining box and the loop ends when the panel is empty.
        Do While pnlshow.Controls.Count > 0
            pnlshow.Controls(0).Dispose()
        Loop
    End Sub



    ' 功能：画一个图形,并生成该图形的文本框集
    Private Sub Tzixing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim L, w As Single
        ' b is the gap between the outline and each dimension line, and c is half of b, so each
        ' tick spans b centered on its line. Both are class fields and are overwritten on every
        ' call.
        b = a / 5 '图形内边间距（默认无图纸比例）
        c = b / 2 '深色边一半

        ' Subtracting a third and drawing out to two thirds centers the outline on CenterPt at
        ' two-thirds scale. For example, Length 270 gives a 180-wide T starting 90 left of
        ' CenterPt.X.
        L = CenterPt.X - Length / 3  '计算左上角起始坐标（缩小3倍）
        w = CenterPt.Y - Width / 3 '图形缩小3倍

        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear() '先清箱子

        '放文本框
        Dim p As Point
        ' sizes needs at least five entries, because box i shows sizes(i - 1). Under Option Strict
        ' Off, Name and Text take the integers as strings. Width allows 6 per character plus one
        ' spare, so "240" gives 24.
        For i As Integer = 1 To 5
            Dim myrich As New TextBox
            myrich.Name = i '给ID赋值
            myrich.Font = font
            myrich.Text = sizes(i - 1) '根据ID把尺寸赋值到框
            myrich.Width = (myrich.Text.Length + 1) * 6 '根据文本长度自动设定宽度
            myrich.BackColor = Color.Black '背景色为黑色
            myrich.BorderStyle = BorderStyle.None '无边框
            myrich.ForeColor = Color.LawnGreen '前景色为草绿色

            Select Case i '定位几个尺寸框的位置
                Case 1 '1尺寸
                    ' Boxes 1 to 3 sit just below the bottom dimension line, at the midpoints 1/9,
                    ' 3/9 and 5/9 of Length of its three segments, shifted left a few pixels.
                    ' Boxes 4 and 5 sit left of the vertical line, at the midpoints 1/9 and 4/9 of
                    ' Width of its two segments. Coordinates are rounded to Integer implicitly.
                    p = New Point(L + Length / 9 - 13, w + Width * 2 / 3 + b + 2)
                Case 2 '2尺寸
                    p = New Point(L + Length * 3 / 9 - 10, w + Width * 2 / 3 + b + 2)
                Case 3 '3尺寸
                    p = New Point(L + Length * 5 / 9 - 7, w + Width * 2 / 3 + b + 2)
                Case 4 '4尺寸
                    p = New Point(L - b - 33 + 2, w + Width / 9 - 4)
                Case 5 '5尺寸
                    p = New Point(L - b - 33 + 2, w + Width * 4 / 9 - 4)
            End Select

            myrich.Location = p '文本位置
            pnlshow.Controls.Add(myrich) '加入箱子
            ' textCol is only appended to here, so boxes from earlier calls remain in it even
            ' after they are disposed.
            textCol.Add(myrich) '加入集合

        Next

        ' The flange spans the full 2/3 of Length and is 2/9 of Width deep. The stem runs between
        ' 2/9 and 4/9 of Length, down to 2/3 of Width. With Length = Width = 270, the flange is
        ' 180 by 60 and the stem is 60 wide, reaching 180 down.
        Dim p0, p1, p11, p12, p13, p2, p3, p4 As PointF
        p0 = New PointF(L, w) : p1 = New PointF(L, w + Width * 2 / 9)  '(L,w)
        p11 = New PointF(L + Length * 2 / 9, w + Width * 2 / 9)
        p12 = New PointF(L + Length * 2 / 9, w + Width * 2 / 3)
        p13 = New PointF(L + Length * 4 / 9, w + Width * 2 / 3)
        p2 = New PointF(L + Length * 4 / 9, w + Width * 2 / 9)
        p3 = New PointF(L + Length * 2 / 3, w + Width * 2 / 9)
        p4 = New PointF(L + Length * 2 / 3, w)

        Dim points() As PointF = New PointF() {p0, p1, p11, p12, p13, p2, p3, p4} '图形实际坐标值
        g.DrawPolygon(Pens.Yellow, points) '黄线画外形轮廓
        ' The vertical dimension line lies b left of the outline. Its ticks at the top, the flange
        ' bottom and the stem bottom form the two segments that boxes 4 and 5 label.
        g.DrawLine(Pens.White, L - b, w, L - b, w + Width * 2 / 3) '画竖线
        '外框深色部分
        g.DrawLine(Pens.White, L - (b + c), w, L - (b - c), w) '左上
        g.DrawLine(Pens.White, L - (b + c), w + Width * 2 / 9, L - (b - c), w + Width * 2 / 9) '中上
        g.DrawLine(Pens.White, L - (b + c), w + Width * 2 / 3, L - (b - c), w + Width * 2 / 3) '左下(最下行)

        ' The horizontal dimension line lies b below the outline. Its ticks at 0, 2/9, 4/9 and 2/3
        ' of Length mark the left overhang, the stem and the right overhang, which boxes 1 to 3
        ' label.
        g.DrawLine(Pens.White, L, w + Width * 2 / 3 + b, L + Length * 2 / 3, w + Width * 2 / 3 + b) '画横线
        ''外框深色部分
        g.DrawLine(Pens.White, L, w + Width * 2 / 3 + b - c, L, w + Width * 2 / 3 + b + c)  '左
        g.DrawLine(Pens.White, L + Length * 2 / 9, w + Width * 2 / 3 + b - c, L + Length * 2 / 9, w + Width * 2 / 3 + b + c)  ''左中
        g.DrawLine(Pens.White, L + Length * 4 / 9, w + Width * 2 / 3 + b - c, L + Length * 4 / 9, w + Width * 2 / 3 + b + c)  ''右中
        g.DrawLine(Pens.White, L + Length * 2 / 3, w + Width * 2 / 3 + b - c, L + Length * 2 / 3, w + Width * 2 / 3 + b + c)  '右下(最右列)

    End Sub

    ' 功能：画一个图形,并生成该图形的文本框集
    Private Sub shizixing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim L, w As Single
        b = a / 5 '图形内边间距（默认无图纸比例）
        c = b / 2 '深色边一半

        ' w is derived from Width, but every vertical coordinate below is a fraction of Length.
        ' The cross is therefore a square of side 2/3 Length, and Width only shifts it vertically.
        L = CenterPt.X - Length / 3  '计算左上角起始坐标（缩小3倍）
        w = CenterPt.Y - Width / 3 '图形缩小3倍

        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear() '先清箱子

        '放文本框
        Dim p As Point
        ' sizes needs six entries. The bottom ticks at 0, 4/15, 6/15 and 10/15 of Length give
        ' midpoints 2/15, 5/15 and 8/15 for boxes 1 to 3. Box 2 sits 13 pixels lower than its
        ' neighbours, and its segment is only 2/15 of Length wide.
        For i As Integer = 1 To 6
            Dim myrich As New TextBox
            myrich.Name = i '给ID赋值
            myrich.Font = font
            myrich.Text = sizes(i - 1) '根据ID把尺寸赋值到框
            myrich.Width = (myrich.Text.Length + 1) * 6 '根据文本长度自动设定宽度
            myrich.BackColor = Color.Black '背景色为黑色
            myrich.BorderStyle = BorderStyle.None '无边框
            myrich.ForeColor = Color.LawnGreen '前景色为草绿色

            Select Case i '定位几个尺寸框的位置
                Case 1 '1尺寸
                    p = New Point(L + Length * 2 / 15 - 13, w + Length * 2 / 3 + b + 2)
                Case 2 '2尺寸
                    p = New Point(L + Length * 5 / 15 - 10, w + Length * 2 / 3 + b + 15)
                Case 3 '3尺寸
                    p = New Point(L + Length * 8 / 15 - 13, w + Length * 2 / 3 + b + 2)
                Case 4 '4尺寸
                    ' The right-side boxes count upward: box 4 at 8/15, box 5 at 5/15 and box 6 at
                    ' 2/15 of Length below w, the midpoints of the right line's three segments.
                    ' CInt rounds Y before the 4-pixel lift.
                    p = New Point(L + Length * 2 / 3 + b + 2, CInt(w + Length * 8 / 15) - 4)
                Case 5 '5尺寸
                    p = New Point(L + Length * 2 / 3 + b + 2, CInt(w + Length * 5 / 15) - 4)
                Case 6 '6尺寸
                    p = New Point(L + Length * 2 / 3 + b + 2, CInt(w + Length * 2 / 15) - 4)
            End Select

            myrich.Location = p '文本位置
            pnlshow.Controls.Add(myrich) '加入箱子
            textCol.Add(myrich) '加入集合

        Next

        ' The column and both arms are 2/15 of Length thick, lying between 4/15 and 6/15 on both
        ' axes. For example, Length 300 gives a 200 square with arms from 80 to 120.
        Dim p0, p11, p12, p2, p21, p3, p4, p41, p5, p6, p61, p31 As PointF
        p0 = New PointF(L + Length * 4 / 15, w) : p11 = New PointF(L + Length * 4 / 15, w + Length * 4 / 15)  '(L,w)
        p12 = New PointF(L, w + Length * 4 / 15)
        p2 = New PointF(L, w + Length * 2 / 5)
        p21 = New PointF(L + Length * 4 / 15, w + Length * 2 / 5)
        p3 = New PointF(L + Length * 4 / 15, w + Length * 2 / 3)
        p4 = New PointF(L + Length * 2 / 5, w + Length * 2 / 3)
        p41 = New PointF(L + Length * 2 / 5, w + Length * 2 / 5)
        p5 = New PointF(L + Length * 2 / 3, w + Length * 2 / 5)
        p6 = New PointF(L + Length * 2 / 3, w + Length * 4 / 15)
        p61 = New PointF(L + Length * 2 / 5, w + Length * 4 / 15)
        p31 = New PointF(L + Length * 2 / 5, w)

        Dim points() As PointF = New PointF() {p0, p11, p12, p2, p21, p3, p4, p41, p5, p6, p61, p31} '图形实际坐标值
        g.DrawPolygon(Pens.Yellow, points) '黄线画外形轮廓
        ' The bottom dimension line is ticked at the four x breaks of the outline: 0, 4/15, 2/5
        ' and 2/3 of Length.
        g.DrawLine(Pens.White, L, w + Length * 2 / 3 + b, L + Length * 2 / 3, w + Length * 2 / 3 + b) '画横线
        ''外框深色部分
        g.DrawLine(Pens.White, L, w + Length * 2 / 3 + b - c, L, w + Length * 2 / 3 + b + c)  '左
        g.DrawLine(Pens.White, L + Length * 4 / 15, w + Length * 2 / 3 + b - c, L + Length * 4 / 15, w + Length * 2 / 3 + b + c)  ''左中
        g.DrawLine(Pens.White, L + Length * 2 / 5, w + Length * 2 / 3 + b - c, L + Length * 2 / 5, w + Length * 2 / 3 + b + c)  ''中
        g.DrawLine(Pens.White, L + Length * 2 / 3, w + Length * 2 / 3 + b - c, L + Length * 2 / 3, w + Length * 2 / 3 + b + c)  '右下（下层右最一列）

        ' The right dimension line is ticked at the outline's y breaks, 0, 4/15, 2/5 and 2/3 of
        ' Length, matching the arm edges.
        g.DrawLine(Pens.White, L + Length * 2 / 3 + b, w, L + Length * 2 / 3 + b, w + Length * 2 / 3) '画竖线
        ''外框深色部分
        g.DrawLine(Pens.White, L + Length * 2 / 3 + b - c, w, L + Length * 2 / 3 + b + c, w)  '上
        g.DrawLine(Pens.White, L + Length * 2 / 3 + b - c, w + Length * 4 / 15, L + Length * 2 / 3 + b + c, w + Length * 4 / 15)  ''上中
        g.DrawLine(Pens.White, L + Length * 2 / 3 + b - c, w + Length * 2 / 5, L + Length * 2 / 3 + b + c, w + Length * 2 / 5)  ''下中
        g.DrawLine(Pens.White, L + Length * 2 / 3 + b - c, w + Length * 2 / 3, L + Length * 2 / 3 + b + c, w + Length * 2 / 3)  '下

        End Sub

    Private Sub Lzixing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim L, w As Single
        b = a / 5 '图形内边间距（默认无图纸比例）
        c = b / 2 '深色边一半

        L = CenterPt.X - Length / 3  '计算左上角起始坐标（缩小3倍）
        w = CenterPt.Y - Width / 3 '图形缩小3倍

        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear() '先清箱子

        '放文本框
        Dim p As Point
        ' The bottom ticks at 0, 1/6 and 2/3 of Length give midpoints 1/12 and 5/12 for boxes 1
        ' and 2. The right ticks at 0, 8/15 and 2/3 of Width give 3/5 for box 3 and 4/15 for box
        ' 4, so these boxes count upward.
        For i As Integer = 1 To 4
            Dim myrich As New TextBox
            myrich.Name = i '给ID赋值
            myrich.Font = font
            myrich.Text = sizes(i - 1) '根据ID把尺寸赋值到框
            myrich.Width = (myrich.Text.Length + 1) * 6 '根据文本长度自动设定宽度
            myrich.BackColor = Color.Black '背景色为黑色
            myrich.BorderStyle = BorderStyle.None '无边框
            myrich.ForeColor = Color.LawnGreen '前景色为草绿色

            Select Case i '定位几个尺寸框的位置
                Case 1 '1尺寸
                    p = New Point(L + Length / 12 - 10, w + Width * 2 / 3 + b + 2)
                Case 2 '2尺寸
                    p = New Point(L + Length * 5 / 12 - 5, w + Width * 2 / 3 + b + 2)
                Case 3 '3尺寸
                    p = New Point(L + Length * 2 / 3 + b + 2, w + Width * 3 / 5 - 4)
                Case 4 '4尺寸
                    p = New Point(L + Length * 2 / 3 + b + 2, w + Width * 4 / 15 - 4)
            End Select

            myrich.Location = p '文本位置
            pnlshow.Controls.Add(myrich) '加入箱子
            textCol.Add(myrich) '加入集合

        Next

        ' The L has a vertical leg Length/6 wide and a base 2/15 of Width tall. With Length =
        ' Width = 300, the outline is 200 by 200, the leg 50 wide and the base 40 tall.
        Dim p0, p1, p2, p3, p4, p5 As PointF
        p0 = New PointF(L, w) : p1 = New PointF(L, w + Width * 2 / 3)  '(L,w)
        p2 = New PointF(L + Length * 2 / 3, w + Width * 2 / 3)
        p3 = New PointF(L + Length * 2 / 3, w + Width * 8 / 15)
        p4 = New PointF(L + Length / 6, w + Width * 8 / 15)
        p5 = New PointF(L + Length / 6, w)

        Dim points() As PointF = New PointF() {p0, p1, p2, p3, p4, p5} '图形实际坐标值
        g.DrawPolygon(Pens.Yellow, points) '黄线画外形轮廓
        g.DrawLine(Pens.White, L, w + Width * 2 / 3 + b, L + Length * 2 / 3, w + Width * 2 / 3 + b) '画横线
        ''外框深色部分
        g.DrawLine(Pens.White, L, w + Width * 2 / 3 + b - c, L, w + Width * 2 / 3 + b + c)  '左
        g.DrawLine(Pens.White, L + Length / 6, w + Width * 2 / 3 + b - c, L + Length / 6, w + Width * 2 / 3 + b + c)  ''左中
        g.DrawLine(Pens.White, L + Length * 2 / 3, w + Width * 2 / 3 + b - c, L + Length * 2 / 3, w + Width * 2 / 3 + b + c)  '右下（下层右最一列）

        g.DrawLine(Pens.White, L + Length * 2 / 3 + b, w, L + Length * 2 / 3 + b, w + Width * 2 / 3) '画竖线
        ''外框深色部分
        g.DrawLine(Pens.White, L + Length * 2 / 3 + b - c, w, L + Length * 2 / 3 + b + c, w)  '上
        g.DrawLine(Pens.White, L + Length * 2 / 3 + b - c, w + Width * 8 / 15, L + Length * 2 / 3 + b + c, w + Width * 8 / 15)  ''上中
        g.DrawLine(Pens.White, L + Length * 2 / 3 + b - c, w + Width * 2 / 3, L + Length * 2 / 3 + b + c, w + Width * 2 / 3)  '下

        End Sub

    Private Sub hunningtu(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim L, w As Single
        b = a / 5 '图形内边间距（默认无图纸比例）

        '计算墙厚
        Dim wall As Integer = Length / 20 '计算墙厚度
        L = CenterPt.X - Length / 2  '计算左上角起始坐标
        w = CenterPt.Y - Width / 2

        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear() '先清箱子
        '放文本框
        Dim myrich As New TextBox
        myrich.Name = 1 '给ID赋值
        myrich.Font = font
        ' Only sizes(0) is read. The box shares the y of w - b with the label drawn at L, above
        ' the rectangle.
        myrich.Text = sizes(0) '根据ID把尺寸赋值到框
        myrich.Width = (myrich.Text.Length + 1) * 6 '根据文本长度自动设定宽度
        myrich.BackColor = Color.Black '背景色为黑色
        myrich.BorderStyle = BorderStyle.None '无边框
        myrich.ForeColor = Color.LawnGreen '前景色为草绿色
        Dim p As Point
        p = New Point(L + 4 * wall, w - b)
        myrich.Location = p '文本位置
        pnlshow.Controls.Add(myrich) '加入箱子
        textCol.Add(myrich) '加入集合

        g.DrawRectangle(Pens.Yellow, L, w, Length, Width) '画大矩形
        ' DrawArc angles run clockwise from the positive x axis. Start 180 with sweep 90 goes from
        ' the ellipse's left end to its top, from (L + Length/4, w + Width) on the bottom edge to
        ' (L + 0.6 Length, w) on the top edge, bowing toward the upper left.
        g.DrawArc(Pens.Yellow, L + Length / 4, w, Length * 7 / 10, Width * 2, 180, 90) '画圆弧
        ' Using releases the font after its single DrawString.
        Using wallFont As New Font("宋体", wall)
            g.DrawString("墙厚：", wallFont, Brushes.White, L, w - b) '写“墙厚”
        End Using

        '画内部小尖（大三角形）
        Dim Lp0, Lp1, Lp2 As PointF
        Lp0 = New PointF(L + Length / 20, w + Width / 20)
        Lp1 = New PointF(L + Length / 10, w + Width / 3)
        Lp2 = New PointF(L + Length / 8, w + Width / 5)
        Dim points() As PointF = {Lp0, Lp1, Lp2}
        g.DrawPolygon(Pens.White, points) '画大三角形
        '画较大三角形
        Dim Mp0, Mp1, Mp2 As PointF
        Mp0 = New PointF(L + Length / 5, w + Width / 10)
        Mp1 = New PointF(L + Length / 5, w + Width / 5)
        Mp2 = New PointF(L + Length / 4, w + Width / 5)
        Dim points1() As PointF = {Mp0, Mp1, Mp2}
        g.DrawPolygon(Pens.White, points1) '画中三角形
        '画中三角形
        Dim op0, op1, op2 As PointF
        op0 = New PointF(L + Length * 2 / 5, w + Width / 20)
        op1 = New PointF(L + Length * 3 / 10, w + Width / 5)
        op2 = New PointF(L + Length / 3, w + Width / 4)
        Dim points2() As PointF = {op0, op1, op2}
        g.DrawPolygon(Pens.White, points2) '中三角形
        '画较小三角形
        Dim Nm0, Nm1, Nm2 As PointF
        Nm0 = New PointF(L + Length / 6, w + Width / 4)
        Nm1 = New PointF(L + Length / 4, w + Width / 3)
        Nm2 = New PointF(L + Length / 7, w + Width / 2)
        Dim points3() As PointF = {Nm0, Nm1, Nm2}
        g.DrawPolygon(Pens.White, points3) '画较大三角形
        '画小三角形
        Dim Ni0, Ni1, Ni2 As PointF
        Ni0 = New PointF(L + Length / 16, w + Width * 2 / 5)
        Ni1 = New PointF(L + Length / 20, w + Width * 3 / 5)
        Ni2 = New PointF(L + Length / 12, w + Width / 2)
        Dim points4() As PointF = {Ni0, Ni1, Ni2}
        g.DrawPolygon(Pens.White, points4) '画小三角形
        '画较小三角形
        Dim Mp4, Mp5, Mp6 As PointF
        Mp4 = New PointF(L + Length / 5, w + Width / 2)
        Mp5 = New PointF(L + Length / 4, w + Width / 2)
        Mp6 = New PointF(L + Length / 6, w + Width * 2 / 3)
        Dim points5() As PointF = {Mp4, Mp5, Mp6}
        g.DrawPolygon(Pens.White, points5) '画较小三角形
        '画大三角形
        Dim Lp3, Lp4, Lp5 As PointF
        Lp3 = New PointF(L + Length / 10, w + Width * 2 / 3)
        Lp4 = New PointF(L + Length / 7, w + Width * 2 / 3)
        Lp5 = New PointF(L + Length / 7, w + Width * 3 / 5)
        Dim points6() As PointF = {Lp3, Lp4, Lp5}
        g.DrawPolygon(Pens.White, points6) '画大三角形
        '画中三角形
        Dim Np3, Np4, Np5 As PointF
        Np3 = New PointF(L + Length / 5, w + Width * 3 / 4)
        Np4 = New PointF(L + Length / 4, w + Width * 3 / 4)
        Np5 = New PointF(L + Length * 2 / 9, w + Width * 4 / 5)
        Dim points7() As PointF = {Np3, Np4, Np5}
        g.DrawPolygon(Pens.White, points7) '画中三角形
        ' The last two triangles extend the pattern toward the bottom edge, reaching 14/15 of
        ' Width.
        Dim Ip3, Ip4, Ip5 As PointF
        Ip3 = New PointF(L + Length / 10, w + Width * 3 / 4)
        Ip4 = New PointF(L + Length / 20, w + Width * 9 / 10)
        Ip5 = New PointF(L + Length / 7, w + Width * 9 / 11)
        Dim points8() As PointF = {Ip3, Ip4, Ip5}
        g.DrawPolygon(Pens.White, points8)
        Dim Fp3, Fp4, Fp5 As PointF
        Fp3 = New PointF(L + Length / 5, w + Width * 6 / 7)
        Fp4 = New PointF(L + Length / 5, w + Width * 14 / 15)
        Fp5 = New PointF(L + Length / 10, w + Width * 14 / 15)
        Dim points9() As PointF = {Fp3, Fp4, Fp5}
        g.DrawPolygon(Pens.White, points9)
    End Sub

    Private Sub zhuanqiang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim L, w As Single
        b = a / 5 '图形内边间距（默认无图纸比例）
        '计算墙厚
        Dim wall As Integer = Length / 20 '计算墙厚度
        L = CenterPt.X - Length / 2  '计算左上角起始坐标
        w = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear() '先清箱子
        '放文本框
        Dim myrich As New TextBox
        myrich.Name = 1 '给ID赋值
        myrich.Font = font
        myrich.Text = sizes(0) '根据ID把尺寸赋值到框
        myrich.Width = (myrich.Text.Length + 1) * 6 '根据文本长度自动设定宽度
        myrich.BackColor = Color.Black '背景色为黑色
        myrich.BorderStyle = BorderStyle.None '无边框
        myrich.ForeColor = Color.LawnGreen '前景色为草绿色
        Dim p As Point
        p = New Point(L + 4 * wall, w - b)
        myrich.Location = p '文本位置
        pnlshow.Controls.Add(myrich) '加入箱子
        textCol.Add(myrich) '加入集合

        g.DrawRectangle(Pens.Yellow, L, w, Length, Width) '画大矩形
        ' The bounding box starts at L - Length/10 and w - Width, so the ellipse is centered at (L
        ' + Length/4, w) with radii 0.35 Length and Width. Start 0 with sweep 90 runs from (L +
        ' 0.6 Length, w) to (L + Length/4, w + Width): the same endpoints as the other arc, bowing
        ' toward the lower right.
        g.DrawArc(Pens.Yellow, L + Length / 4 - Length * 7 / 20, w - Width, Length * 7 / 10, Width * 2, 0, 90) '画圆弧

        Using wallFont As New Font("宋体", wall)
            g.DrawString("墙厚：", wallFont, Brushes.White, L, w - b) '写“墙厚”
        End Using

        ' Each row line runs from the left edge to the arc, which at depth t times Width lies at x
        ' = Length/4 + 0.35 Length times sqrt(1 - t squared). So t = 1/4 gives 7 sqrt(15)/80, t =
        ' 1/2 gives 7 sqrt(3)/40, and t = 3/4 gives 7 sqrt(7)/80, all times Length.
        g.DrawLine(Pens.Yellow, L, w + Width / 4, L + (7 * System.Math.Sqrt(15) / 80 * Length + Length / 4), w + Width / 4)
        g.DrawLine(Pens.Yellow, L, w + Width / 2, L + (7 * System.Math.Sqrt(3) / 40 * Length + Length / 4), w + Width / 2)
        g.DrawLine(Pens.Yellow, L, w + Width * 3 / 4, L + (7 * System.Math.Sqrt(7) / 80 * Length + Length / 4), w + Width * 3 / 4)


        ' Joints alternate by row: 3/10 in rows one and three, and 3/20 and 9/20 in rows two and
        ' four, so joints in neighbouring rows are offset by 3/20 of Length.
        g.DrawLine(Pens.Yellow, L + Length * 3 / 10, w, L + Length * 3 / 10, w + Width / 4)
        g.DrawLine(Pens.Yellow, L + Length * 3 / 20, w + Width / 4, L + Length * 3 / 20, w + Width / 2)
        g.DrawLine(Pens.Yellow, L + Length * 9 / 20, w + Width / 4, L + Length * 9 / 20, w + Width / 2)
        g.DrawLine(Pens.Yellow, L + Length * 3 / 10, w + Width / 2, L + Length * 3 / 10, w + Width * 3 / 4)
        g.DrawLine(Pens.Yellow, L + Length * 3 / 20, w + Width * 3 / 4, L + Length * 3 / 20, w + Width)
        ' This joint stops at the arc. x = 9/20 Length is Length/5 right of the center, which is
        ' 4/7 of the radius, so the arc's depth there is sqrt(1 - 16/49) = sqrt(33)/7 of Width.
        ' The other joints end on row lines, where the arc lies further right.
        g.DrawLine(Pens.Yellow, L + Length * 9 / 20, w + Width * 3 / 4, L + Length * 9 / 20, w + Sqrt(33) / 7 * Width)
        End Sub
    End Class
