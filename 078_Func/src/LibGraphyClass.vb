' Draws a dimensioned preview of a component shape onto a WinForms panel. Redrawgraphy centres on
' the panel, clears it, opens a Graphics on it and picks a length-to-width ratio by id. compare
' then fits a box of that ratio into the panel and fills the shared fields a, length and width. A
' per-shape routine then reads that id's dimension values from pub_cpt_graphy_param, draws the
' outline in yellow, white dimension lines with end ticks, and the values as green labels. The
' fields carry state between these steps, so compare must run after Rate is set and before a shape
' routine, and each shape routine disposes g, so every drawing needs a fresh Redrawgraphy.
Imports System.Drawing
Imports System.Windows.Forms
Imports CadLib.APIDB

Imports CadLib.APIProjgeom
Imports CadLib.APIGeo
Imports System.Math


Partial Public Class LibGraphyClass
    ''' <summary>
    ''' Half of the panel side that limits the figure, set by compare; the drawing routines derive b
    ''' and c from it.
    ''' </summary>
    Dim a As Double = 0.0             '空白
    ''' <summary>
    ''' Set to a / 3 by each drawing routine: the gap between the outline and each dimension line.
    ''' </summary>
    Dim b As Double = 0.0           '尺寸高度 
    ''' <summary>
    ''' Set to b / 2: each end tick reaches c to both sides of its dimension line, so a tick is b
    ''' long.
    ''' </summary>
    Dim c As Double = 0.0               '尺寸长度 
    ''' <summary>
    ''' Reset to the panel centre on every Redrawgraphy; each shape's box is placed so that it is
    ''' centred on this point.
    ''' </summary>
    Dim CenterPt As New CadLib.PointDouble '图形中心点
    ''' <summary>
    ''' Figure box size from compare. Shapes are drawn at two thirds of length and width, so the
    ''' outline's top-left corner sits length/3 and width/3 before CenterPt.
    ''' </summary>
    Dim length As Double = 0.0      '图形总长度
    Dim width As Double = 0.0       '图形总宽度
    ''' <summary>
    ''' Wanted length-to-width ratio of the figure box, set per id before compare.
    ''' </summary>
    Dim Rate As Double = 0.0
    ''' <summary>
    ''' Created by Redrawgraphy from pnlshow.CreateGraphics and disposed at the end of each shape
    ''' routine; what it draws is not kept by the panel, so any later repaint erases it.
    ''' </summary>
    Dim g As Graphics               'PaintBox1的Graphics物件
    Dim maxid As Integer = 0    '最大ID
    Dim Xsmall As Integer = 0       'X轴最小值
    Dim Xbig As Integer = 0     'X轴最大值
    Dim Ysmall As Integer = 0       'Y周最小值
    Dim Ybig As Integer = 0     'Y轴最大值
    Dim PictruePt As New Point            '图片的大小
    Dim ZDYlength As Integer         '自定义图片的长度
    Dim ZDYwidth As Integer         '自定义图片的宽度
    ''' <summary>
    ''' Dimension values for the current id, refilled by each shape routine in row id order; index
    ''' positions match label positions, so an id needs at least as many rows as its shape reads.
    ''' </summary>
    Dim sizes() As Integer = Nothing
    Dim font As New Font("宋体", 9)           '标注的字体格式
    Dim Ori As CadLib.PointDouble          '圆心 
    Dim R As Integer      '半径 
    Dim Sangle As Integer    '起始角度 
    Dim Eangle As Integer    '结束角度 
    ''' <summary>
    ''' The order matters: the centre is taken from the current panel size, the old Graphics is
    ''' released, Refresh repaints the panel synchronously to wipe the previous figure, and only
    ''' then is a new Graphics created, so that repaint cannot erase the new drawing. Several ids
    ''' share one routine (1, 6, 16, 17, 42, 49 and 53 all use juxing1) and differ only in the rows
    ''' their id selects.
    ''' </summary>
    Public Sub Redrawgraphy(ByVal graphyid As Integer, ByRef pnlshow As Panel)
        CenterPt.X = pnlshow.Width / 2
        CenterPt.Y = pnlshow.Height / 2
        If g IsNot Nothing Then g.Dispose()
        pnlshow.Refresh()
        g = pnlshow.CreateGraphics
        ' graphyid chooses both the ratio and the routine, and is then passed on as the pid that
        ' selects the dimension rows.
        Select Case graphyid
            Case 1
                Rate = 2 / 3
                compare(pnlshow)
                juxing1(pnlshow, graphyid, length, width)
            Case 2
                Rate = 1
                compare(pnlshow)
                yuanxing(pnlshow, graphyid, length, width)
            Case 3
                Rate = 1.25
                compare(pnlshow)
                Tzixing(pnlshow, graphyid, length, width)
            Case 4
                Rate = 1
                compare(pnlshow)
                shizixing(pnlshow, graphyid, length, width)
            Case 5
                Rate = 0.8
                compare(pnlshow)
                Lzixing(pnlshow, graphyid, length, width)
            Case 6
                Rate = 2 / 3
                compare(pnlshow)
                juxing1(pnlshow, graphyid, length, width)
            Case 7
                Rate = 1.5
                compare(pnlshow)
                hunningtu(pnlshow, graphyid, length, width)
            Case 8
                Rate = 1.5
                compare(pnlshow)
                hunningtu(pnlshow, graphyid, length, width)
            Case 9
                Rate = 1.5
                compare(pnlshow)
                hunningtu(pnlshow, graphyid, length, width)
            Case 10
                Rate = 1.5
                compare(pnlshow)
                zhuanqiang(pnlshow, graphyid, length, width)
            Case 11
                ' These ids only remove child controls; the Refresh above has wiped the panel.
                pnlshow.Controls.Clear()
            Case 12
                Rate = 1.5
                compare(pnlshow)
                jianbiqiang(pnlshow, graphyid, length, width)
            Case 13
                Rate = 1.5
                compare(pnlshow)
                zhuanqiang(pnlshow, graphyid, length, width)
            Case 14
                Rate = 1 / 3
                compare(pnlshow)
                lanban(pnlshow, graphyid, length, width)
            Case 15
                Rate = 1.5
                compare(pnlshow)
                langan(pnlshow, graphyid, length, width)
            Case 16
                Rate = 2 / 3
                compare(pnlshow)
                juxing1(pnlshow, graphyid, length, width)
            Case 17
                Rate = 2 / 3
                compare(pnlshow)
                juxing1(pnlshow, graphyid, length, width)
            Case 18
                Rate = 2 / 3
                compare(pnlshow)
                juxing2(pnlshow, graphyid, length, width)
            ' Id 100 is drawn like 19 but reads its own rows, since the query is keyed by
            ' graphyid.
            Case 19, 100
                Rate = 2 / 3
                compare(pnlshow)
                juxing2(pnlshow, graphyid, length, width)
            Case 20
                Rate = 2 / 3
                compare(pnlshow)
                juxing2(pnlshow, graphyid, length, width)
            Case 21
                Rate = 1.5
                compare(pnlshow)
                ban(pnlshow, graphyid, length, width)
            Case 22
                pnlshow.Controls.Clear()
            Case 23 '模件
                Rate = 2 / 3
                compare(pnlshow)
                menchuang1(pnlshow, graphyid, length, width)
            Case 24 '模件
                Rate = 2 / 3
                compare(pnlshow)
                menchuang2(pnlshow, graphyid, length, width)
            Case 25 '模件
                Rate = 2 / 3
                compare(pnlshow)
                menchuang3(pnlshow, graphyid, length, width)
            Case 26 '模件
                Rate = 1
                compare(pnlshow)
                menchuang4(pnlshow, graphyid, length, width)
            Case 27 '模件
                Rate = 2 / 3
                compare(pnlshow)
                menchuang5(pnlshow, graphyid, length, width)
            Case 28 '模件
                Rate = 2 / 3
                compare(pnlshow)
                menchuang6(pnlshow, graphyid, length, width)
            Case 29 '模件
                Rate = 1
                compare(pnlshow)
                menchuang4(pnlshow, graphyid, length, width)
            Case 30 '模件
                Rate = 1.5
                compare(pnlshow)
                fangjian1(pnlshow, graphyid, length, width)
            Case 31 '模件
                Rate = 1.5
                compare(pnlshow)
                fangjian2(pnlshow, graphyid, length, width)
            Case 32 '模件
                Rate = 1.5
                compare(pnlshow)
                qiang(pnlshow, graphyid, length, width)
            Case 33
                Rate = 1
                compare(pnlshow)
                tianpeng(pnlshow, graphyid, length, width)
            Case 34  '模件
                Rate = 2 / 3
                compare(pnlshow)
                zhu(pnlshow, graphyid, length, width)
            Case 35 '模件
                Rate = 1.5
                compare(pnlshow)
                qiang(pnlshow, graphyid, length, width)
            Case 36 '模件
                Rate = 1.5
                compare(pnlshow)
                wumian(pnlshow, graphyid, length, width)
            Case 37
                pnlshow.Controls.Clear()
            Case 38
                pnlshow.Controls.Clear()
            Case 39 '模件
                Rate = 2 / 3
                compare(pnlshow)
                tiaoxing(pnlshow, graphyid, length, width)
            Case 40
                Rate = 1
                compare(pnlshow)
                duli(pnlshow, graphyid, length, width)
            Case 41 '模件
                Rate = 1
                compare(pnlshow)
                mantang(pnlshow, graphyid, length, width)
            Case 42 '模件
                Rate = 2 / 3
                compare(pnlshow)
                juxing1(pnlshow, graphyid, length, width)
            Case 43 '模件
                Rate = 2 / 3
                compare(pnlshow)
                liubianxing(pnlshow, graphyid, length, width)
            Case 44 '模件
                Rate = 2 / 3
                compare(pnlshow)
                zhijiao(pnlshow, graphyid, length, width)
            Case 45 '模件
                Rate = 1
                compare(pnlshow)
                zhuixing(pnlshow, graphyid, length, width)
            Case 46  '模件
                Rate = 1
                compare(pnlshow)
                piaochuang(pnlshow, graphyid, length, width)
            Case 47  '模件
                Rate = 1
                compare(pnlshow)
                shuangceban(pnlshow, graphyid, length, width)
            Case 48
                pnlshow.Controls.Clear()
            Case 49 '模件
                Rate = 2 / 3
                compare(pnlshow)
                juxing1(pnlshow, graphyid, length, width)
            Case 50  '模件
                pnlshow.Controls.Clear()
            Case 51 '模件
                pnlshow.Controls.Clear()
            Case 52
                pnlshow.Controls.Clear()
            Case 53 '模件
                Rate = 2 / 3
                compare(pnlshow)
                juxing1(pnlshow, graphyid, length, width)
            Case 54  '模件
                Rate = 1.5
                compare(pnlshow)
                muqiang(pnlshow, graphyid, length, width)
            Case 56
                Rate = 1.5
                compare(pnlshow)
                qiang(pnlshow, graphyid, length, width)
            ' Any id not listed, 55 included, clears and repaints the panel again, then goes to
            ' GetPictrueSize and ZDY with the id; no Rate or compare step runs on this path.
            Case Else
                pnlshow.Controls.Clear()
                pnlshow.Refresh()
                GetPictrueSize(graphyid, pnlshow)
                ZDY(graphyid)

        End Select
    End Sub
    ''' <summary>
    ''' Fits a box of ratio Rate into half of the limiting panel side. Example: a 400 × 300 panel
    ''' with Rate 2/3 gives 1.33 &gt; 0.67, so height limits: a = 150, width = 150, length = 100. A
    ''' 200 × 300 panel with Rate 1.5 gives 0.67 ≤ 1.5, so a = 100, length = 100, width ≈ 66.7.
    ''' </summary>
    Private Sub compare(ByVal pnlshow As Panel)
        ' A zero height makes the ratio infinite, or NaN when width is also zero; either branch
        ' then yields zero sizes.
        If pnlshow.Size.Width / pnlshow.Size.Height > Rate Then
            a = pnlshow.Size.Height / 2
            ' width ends up as height / 2, so the drawn outline (two thirds of it) is one third of
            ' the panel height, leaving room for dimension lines and labels around it.
            width = pnlshow.Height - a
            length = width * Rate
        Else
            a = pnlshow.Size.Width / 2
            length = pnlshow.Size.Width - a
            width = length / Rate
        End If
    End Sub
    ''' <summary>
    ''' Draws a rectangle of 2/3·Length by 2/3·Width centred on CenterPt. A dimension line below
    ''' carries sizes(0) and one to the right carries sizes(1), so the id needs at least two rows.
    ''' Worked through the 400 × 300 example: b = 50, c = 25, x ≈ 166.7, y = 100. The rectangle is
    ''' 67 × 100, the lower dimension line runs at y = 250 and the right one at x ≈ 283.3.
    ''' </summary>
    Private Sub juxing1(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        ' b and c are shared fields recomputed from a, so they follow the panel size used by the
        ' last compare.
        b = a / 3
        c = b / 2
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        Dim g_ds As DataSet = Nothing
        ' Rows for this id are read ordered by id, which fixes which value becomes which label.
        Dim sql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        ' On a failed query or no rows the routine returns before drawing and before g.Dispose, so
        ' nothing is drawn after the Refresh in Redrawgraphy.
        If g_db.QueryInterfacePara(sql, g_ds, "") = False Then Return
        If g_ds.Tables(0).Rows.Count = 0 Then Return
        ReDim sizes(g_ds.Tables(0).Rows.Count - 1)
        Dim j As Integer
        For j = 0 To g_ds.Tables(0).Rows.Count - 1
            ' Each value is converted to Integer on assignment, so fractional values are rounded.
            sizes(j) = g_ds.Tables(0).Rows(j).Item(0)
        Next
        pnlshow.Controls.Clear()                                        '删除panal 中绘制的图象
        '绘制实体线

        g.DrawRectangle(Pens.Yellow, x, y, CInt(Length * 2 / 3), CInt(Width * 2 / 3))
        '绘制标注线
        '横向标注线
        g.DrawLine(Pens.White, x, CSng(y + Width * 2 / 3 + b), CSng(x + Length * 2 / 3), CSng(y + Width * 2 / 3 + b))  '横线
        ' Each end tick crosses the dimension line from c before it to c past it, at one end of
        ' the measured side.
        g.DrawLine(Pens.White, x, CSng(y + Width * 2 / 3 + b - c), x, CSng(y + Width * 2 / 3 + b + c))          '第一点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3), CSng(y + Width * 2 / 3 + b - c), CSng(x + Length * 2 / 3), CSng(y + Width * 2 / 3 + b + c))  '第2点的三角输入线
        '竖向标注线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b), y, CSng(x + Length * 2 / 3 + b), CSng(y + Width * 2 / 3)) '竖线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b - c), y, CSng(x + Length * 2 / 3 + b + c), y)         '第一点的输入三角线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b - c), CSng(y + Width * 2 / 3), CSng(x + Length * 2 / 3 + b + c), CSng(y + Width * 2 / 3)) '第二点的输入三角线

        '字符串部分
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + Length / 3 - 13), CInt(y + Width * 2 / 3 + b + 2))  '横向的标注
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(x + Length * 2 / 3 + b + 2), CInt(y + Width / 3 - 4))   '竖向的标注
        ' After this, g cannot be drawn on again until Redrawgraphy creates a new one.
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a circle of diameter 2/3·Length with a single vertical dimension on its right,
    ''' labelled sizes(0). y is computed from Width, so the circle is centred only because the id
    ''' reaching this routine sets Rate = 1, which makes Width equal Length.
    ''' </summary>
    Private Sub yuanxing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        Dim g_ds As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, g_ds, "") = False Then Return
        If g_ds.Tables(0).Rows.Count = 0 Then Return
        ReDim sizes(g_ds.Tables(0).Rows.Count - 1)
        Dim j As Integer
        For j = 0 To g_ds.Tables(0).Rows.Count - 1
            sizes(j) = g_ds.Tables(0).Rows(j).Item(0)
        Next
        pnlshow.Controls.Clear()
        '绘制大小
        g.DrawEllipse(Pens.Yellow, x, y, CInt(Length * 2 / 3), CInt(Length * 2 / 3))            '绘制实体线
        '绘制标注线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b), y, CSng(x + Length * 2 / 3 + b), CSng(y + Length * 2 / 3)) '竖线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b - c), y, CSng(x + Length * 2 / 3 + b + c), y)       '第一点的输入三角线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b - c), CSng(y + Length * 2 / 3), CSng(x + Length * 2 / 3 + b + c), CSng(y + Length * 2 / 3)) '第二点的输入三角线
        '绘制标注
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + Length * 2 / 3 + b + 2), CInt(y + Length / 3 - 4))   '竖向的标注
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a T outline: a full-width flange 2/9·Width deep on top, and a stem in the middle third
    ''' of the length (2/9 to 4/9 of Length) reaching down to 2/3·Width. A left dimension line is
    ''' split at the flange depth and a bottom one at the stem edges. It reads five values, so the
    ''' id needs at least five rows.
    ''' </summary>
    Private Sub Tzixing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        Dim pnts() As PointF
        Dim g_ds As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, g_ds, "") = False Then Return
        If g_ds.Tables(0).Rows.Count = 0 Then Return
        ReDim sizes(g_ds.Tables(0).Rows.Count - 1)
        Dim j As Integer
        For j = 0 To g_ds.Tables(0).Rows.Count - 1
            sizes(j) = g_ds.Tables(0).Rows(j).Item(0)
        Next
        pnlshow.Controls.Clear()                                        '删除panal 中绘制的图象
        '绘制实体线
        Dim Point1 As New PointF(x, y)
        Dim Point2 As New PointF(x, y + Width * 2 / 9)
        Dim Point3 As New PointF(x + Length * 2 / 9, y + Width * 2 / 9)
        Dim Point4 As New PointF(x + Length * 2 / 9, y + Width * 2 / 3)
        Dim Point5 As New PointF(x + Length * 4 / 9, y + Width * 2 / 3)
        Dim Point6 As New PointF(x + Length * 4 / 9, y + Width * 2 / 9)
        Dim Point7 As New PointF(x + Length * 2 / 3, y + Width * 2 / 9)
        Dim Point8 As New PointF(x + Length * 2 / 3, y)
        Dim pts(7) As PointF
        pts(0) = Point1
        pts(1) = Point2
        pts(2) = Point3
        pts(3) = Point4
        pts(4) = Point5
        pts(5) = Point6
        pts(6) = Point7
        pts(7) = Point8
        pnts = pts
        g.DrawPolygon(Pens.Yellow, pnts)
        '绘制标注线
        '竖向 
        g.DrawLine(Pens.White, CSng(x - b), y, CSng(x - b), CSng(y + Width * 2 / 3))                  '绘制的第一客竖线  
        g.DrawLine(Pens.White, CSng(x - (b + c)), y, CSng(x - (b - c)), y)                         '第1个点的三角输入 
        g.DrawLine(Pens.White, CSng(x - (b + c)), CSng(y + Width * 2 / 9), CSng(x - (b - c)), CSng(y + Width * 2 / 9))                '第2个点的三角输入 
        g.DrawLine(Pens.White, CSng(x - (b + c)), CSng(y + Width * 2 / 3), CSng(x - (b - c)), CSng(y + Width * 2 / 3))                '第3个点的三角输入
        '横向
        g.DrawLine(Pens.White, x, CSng(y + Width * 2 / 3 + b), CSng(x + Length * 2 / 3), CSng(y + Width * 2 / 3 + b))       '横线
        g.DrawLine(Pens.White, x, CSng(y + Width * 2 / 3 + b - c), x, CSng(y + Width * 2 / 3 + b + c))        '第1个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 9), CSng(y + Width * 2 / 3 + b - c), CSng(x + Length * 2 / 9), CSng(y + Width * 2 / 3 + b + c))        '第2个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 4 / 9), CSng(y + Width * 2 / 3 + b - c), CSng(x + Length * 4 / 9), CSng(y + Width * 2 / 3 + b + c))        '第3个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3), CSng(y + Width * 2 / 3 + b - c), CSng(x + Length * 2 / 3), CSng(y + Width * 2 / 3 + b + c))        '第4 个点的三角输入线
        '标注
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + Length / 9 - 13), CInt(y + Width * 2 / 3 + b + 2))          '横向标注
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(x + Length * 3 / 9 - 13), CInt(y + Width * 2 / 3 + b + 2))       '横向标注
        g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(x + Length * 5 / 9 - 13), CInt(y + Width * 2 / 3 + b + 2))       '横向标注
        ' Vertical labels go left of the dimension line at x - b - 31. sizes(3) sits beside the
        ' flange at Width/9, and sizes(4) beside the stem at 4/9·Width, the middle of 2/9–6/9.
        g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(x - b - 33 + 2), CInt(y + Width / 9 - 4))                '竖向标注
        g.DrawString(sizes(4), font, Brushes.LawnGreen, CInt(x - b - 33 + 2), CInt(y + Width * 4 / 9 - 4))                '竖向标注
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a plus-shaped outline inside a square of 2/3·Length, using Length on both axes, so it
    ''' stays centred only because its id sets Rate = 1. The side is split at 4/15 and 2/5 (6/15),
    ''' giving arms 4/15 long and a centre band 2/15 wide. Both dimension lines are ticked at 0,
    ''' 4/15, 6/15 and 10/15, and six values are read.
    ''' </summary>
    Private Sub shizixing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        Dim pnts() As PointF
        Dim g_ds As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, g_ds, "") = False Then Return
        If g_ds.Tables(0).Rows.Count = 0 Then Return
        ReDim sizes(g_ds.Tables(0).Rows.Count - 1)
        Dim j As Integer
        For j = 0 To g_ds.Tables(0).Rows.Count - 1
            sizes(j) = g_ds.Tables(0).Rows(j).Item(0)
        Next
        pnlshow.Controls.Clear()                                        '删除panal 中绘制的图象
        '绘制实体线
        Dim Point1 As New PointF(x + Length * 4 / 15, y)
        Dim Point2 As New PointF(x + Length * 4 / 15, y + Length * 4 / 15)
        Dim Point3 As New PointF(x, y + Length * 4 / 15)
        Dim Point4 As New PointF(x, y + Length * 2 / 5)
        Dim Point5 As New PointF(x + Length * 4 / 15, y + Length * 2 / 5)
        Dim Point6 As New PointF(x + Length * 4 / 15, y + Length * 2 / 3)
        Dim Point7 As New PointF(x + Length * 2 / 5, y + Length * 2 / 3)
        Dim Point8 As New PointF(x + Length * 2 / 5, y + Length * 2 / 5)
        Dim Point9 As New PointF(x + Length * 2 / 3, y + Length * 2 / 5)
        Dim Point10 As New PointF(x + Length * 2 / 3, y + Length * 4 / 15)
        Dim Point11 As New PointF(x + Length * 2 / 5, y + Length * 4 / 15)
        Dim Point12 As New PointF(x + Length * 2 / 5, y)
        Dim pts(11) As PointF
        pts(0) = Point1
        pts(1) = Point2
        pts(2) = Point3
        pts(3) = Point4
        pts(4) = Point5
        pts(5) = Point6
        pts(6) = Point7
        pts(7) = Point8
        pts(8) = Point9
        pts(9) = Point10
        pts(10) = Point11
        pts(11) = Point12
        pnts = pts
        g.DrawPolygon(Pens.Yellow, pnts)
        '绘制标注线
        '横向
        g.DrawLine(Pens.White, x, CSng(y + Length * 2 / 3 + b), CSng(x + Length * 2 / 3), CSng(y + Length * 2 / 3 + b))       '横线
        g.DrawLine(Pens.White, x, CSng(y + Length * 2 / 3 + b - c), x, CSng(y + Length * 2 / 3 + b + c))        '第1个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 4 / 15), CSng(y + Length * 2 / 3 + b - c), CSng(x + Length * 4 / 15), CSng(y + Length * 2 / 3 + b + c))        '第2个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 5), CSng(y + Length * 2 / 3 + b - c), CSng(x + Length * 2 / 5), CSng(y + Length * 2 / 3 + b + c))        '第3个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3), CSng(y + Length * 2 / 3 + b - c), CSng(x + Length * 2 / 3), CSng(y + Length * 2 / 3 + b + c))        '第4个点的三角输入线
        '竖向标注线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b), y, CSng(x + Length * 2 / 3 + b), CSng(y + Length * 2 / 3))      '竖线 
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b - c), y, CSng(x + Length * 2 / 3 + b + c), y)        '第1个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b - c), CSng(y + Length * 4 / 15), CSng(x + Length * 2 / 3 + b + c), CSng(y + Length * 4 / 15))        '第2个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b - c), CSng(y + Length * 2 / 5), CSng(x + Length * 2 / 3 + b + c), CSng(y + Length * 2 / 5))        '第3个点的三角输入线
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 3 + b - c), CSng(y + Length * 2 / 3), CSng(x + Length * 2 / 3 + b + c), CSng(y + Length * 2 / 3))        '第4个点的三角输入线
        '字符串部分
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + Length * 2 / 15 - 13), CInt(y + Length * 2 / 3 + b + 2))          '横向标注
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(x + Length * 5 / 15 - 10), CInt(y + Length * 2 / 3 + b + 2))          '横向标注
        g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(x + Length * 8 / 15 - 13), CInt(y + Length * 2 / 3 + b + 2))          '横向标注
        ' Vertical labels run bottom to top: sizes(3) at 8/15 beside the lower arm, sizes(4) at
        ' 5/15 beside the centre band, and sizes(5) at 2/15 beside the upper arm.
        g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(x + Length * 2 / 3 + b + 2), CInt(y + Length * 8 / 15 - 4))        '竖向标注
        g.DrawString(sizes(4), font, Brushes.LawnGreen, CInt(x + Length * 2 / 3 + b + 2), CInt(y + Length * 5 / 15 - 4))        '竖向标注
        g.DrawString(sizes(5), font, Brushes.LawnGreen, CInt(x + Length * 2 / 3 + b + 2), CInt(y + Length * 2 / 15 - 4))        '竖向标注
        ' As in the other routines, g is released here, so the next drawing needs a new
        ' Redrawgraphy.
        g.Dispose()
    End Sub
 
End Class
