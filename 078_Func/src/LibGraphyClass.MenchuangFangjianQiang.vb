' Draws schematic preview figures on the shared Graphics g, sizing and placing each figure from
' Length, Width and the shared CenterPt. The menchuang routines first set the shared spacings b
' and c from the shared a. They then load the parameter values for graphyid from
' pub_cpt_graphy_param, in id order, into the shared sizes array and clear pnlshow's child
' controls. Next they draw a frame outline, plus dimension lines labelled with sizes entries in
' the shared font. The fangjian, qiang and tianpeng routines skip the database and draw fixed line
' work at fractions of Length and Width. Each routine that reaches its end disposes g, so the
' caller must assign a fresh Graphics before the next call.
Imports CadLib.PointDouble
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing.Color
Imports System.Drawing.Pen
Imports System.Drawing.Font
Imports System.Drawing.Drawing2D
Imports CadLib.CadAPI
Imports System.Math
Partial Public Class LibGraphyClass

    ''' <summary>
    ''' Draws a round frame: a thick outer circle, an inner circle, a centred cross, and a vertical
    ''' dimension line on the right labelled with sizes(0). The circle uses Length for both axes, so
    ''' Width only shifts startY.
    ''' </summary>
    Private Sub menchuang4(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        ' The spacings come from the shared a: with a = 30, b = 10 and c = 5. b is the gap between
        ' the frame and its dimension line, and c is both the tick half-length and the total inset
        ' of the inner outline.
        b = a / 3
        c = b / 2
        Dim startX, startY As Single
        Dim ds As DataSet = Nothing
        ' The single placeholder is bound positionally to graphyid, and ordering by id decides
        ' which value lands in sizes(0) and which in sizes(1).
        Dim sql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        ' On a failed query or an empty result nothing is drawn and the panel's controls are left
        ' in place, because both exits come before the clear.
        If Not g_db.QueryInterfacePara(sql, ds, "") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        ' The figure's top-left corner sits a third of Length left of CenterPt and a third of
        ' Width above it, so a frame spanning 2/3 of each is centred. For example, CenterPt
        ' (200,150), Length 300 and Width 240 give (100,70), with the frame reaching (300,230).
        startX = CenterPt.X - Length / 3
        startY = CenterPt.Y - Width / 3

        ' ReDim without Preserve replaces sizes with one slot per returned row. Each value is
        ' converted implicitly from the row's first column.
        ReDim sizes(ds.Tables(0).Rows.Count - 1)
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sizes(i) = ds.Tables(0).Rows(i)(0)
        Next
        pnlshow.Controls.Clear()
        ' Only this 5-pixel pen is created here, so it is the only pen disposed. The thin lines
        ' use the shared stock Pens, which are not disposed.
        Dim pen As New Pen(Yellow, 5)

        ' The bounding box is a square of side Length*2/3, rounded by CInt, so with Length 300 the
        ' circle is 200 across.
        g.DrawEllipse(pen, startX, startY, CInt(Length * 2 / 3), CInt(Length * 2 / 3))
        ' The inner circle is inset by c/2 on every side, so its diameter is c smaller: 195
        ' against 200 when c is 5.
        g.DrawEllipse(Pens.Yellow, CInt(startX + c / 2), CInt(startY + c / 2), CInt(Length * 2 / 3 - c), CInt(Length * 2 / 3 - c))

        ' The cross passes through the circle centre at Length/3 from the corner and stops c/2
        ' short of the outer edge. That keeps its ends on the inner circle.
        g.DrawLine(Pens.White, startX + CSng(Length / 3), startY + CSng(c / 2), startX + CSng(Length / 3), startY + CSng(Length * 2 / 3 - c / 2))
        g.DrawLine(Pens.White, startX + CSng(c / 2), startY + CSng(Length / 3), startX + CSng(Length * 2 / 3 - c / 2), startY + CSng(Length / 3))

        '窗台
        '横向
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b), startY, startX + CSng(Length * 2 / 3 + b), startY + CSng(Length * 2 / 3))
        ' The end ticks cross the dimension line at the top and bottom of the circle, reaching c
        ' to each side (2c in total).
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b - c), startY, startX + CSng(Length * 2 / 3 + b + c), startY)
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b - c), startY + CSng(Length * 2 / 3), startX + CSng(Length * 2 / 3 + b + c), startY + CSng(Length * 2 / 3))
        ' The text sits 2 pixels right of the dimension line, and 4 pixels above mid-height to
        ' roughly centre it vertically.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(startX + Length * 2 / 3 + b + 2), CInt(startY + Length / 3 - 4))
        pen.Dispose()
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Draws an arched frame: an upper semicircle of diameter Length*2/3 on top of a rectangle
    ''' reaching down to Width*2/3. It adds an inset inner outline and a centre mullion, plus a
    ''' bottom dimension labelled sizes(0) and a right dimension labelled sizes(1).
    ''' </summary>
    Private Sub menchuang5(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim startX, startY As Single
        Dim ds As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        startX = CenterPt.X - Length / 3
        startY = CenterPt.Y - Width / 3
        ReDim sizes(ds.Tables(0).Rows.Count - 1)
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sizes(i) = ds.Tables(0).Rows(i)(0)
        Next

        pnlshow.Controls.Clear()
        Dim pen As New Pen(Yellow, 5)
        '绘制长方形

        g.DrawArc(pen, startX, startY, CInt(Length * 2 / 3), CInt(Length * 2 / 3), 180, 180)
        ' In GDI+, an arc starting at 180 degrees and sweeping 180 clockwise is the top half. Its
        ' ends lie Length/3 below startY, which is why the side walls start there.
        g.DrawLine(pen, startX, startY + CSng(Length / 3), startX, startY + CSng(Width * 2 / 3))
        g.DrawLine(pen, startX + CSng(Length * 2 / 3), startY + CSng(Length / 3), startX + CSng(Length * 2 / 3), startY + CSng(Width * 2 / 3))
        g.DrawLine(pen, startX + CSng(Length * 2 / 3), startY + CSng(Width * 2 / 3), startX, startY + CSng(Width * 2 / 3))

        ' Inset by c/2 with a diameter c smaller, the inner arc's ends land at startY + c/2 +
        ' (Length*2/3 - c)/2 = startY + Length/3. That is the same height as the outer arc's ends,
        ' so the inner rectangle can start at Length/3.
        g.DrawArc(Pens.Yellow, startX + CInt(c / 2), startY + CInt(c / 2), CInt(Length * 2 / 3 - c), CInt(Length * 2 / 3 - c), 180, 180)
        ' The height Width*2/3 - Length/3 - c/2 puts the inner bottom c/2 above the outer bottom.
        ' For example, Length 300, Width 450 and c 5 give a top at 100 and a height of 197.5,
        ' which CInt rounds to 198.
        g.DrawRectangle(Pens.Yellow, startX + CInt(c / 2), startY + CInt(Length / 3), CInt(Length * 2 / 3 - c), CInt(Width * 2 / 3 - Length / 3 - c / 2))
        ' The mullion runs down the horizontal centre, from the arc's springing line to the inner
        ' bottom edge.
        g.DrawLine(Pens.Yellow, startX + CSng(Length / 3), startY + CSng(Length / 3), startX + CSng(Length / 3), startY + CSng(Width * 2 / 3 - c / 2))
        '窗台
        '横向
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b), startY + CSng(Length / 3), startX + CSng(Length * 2 / 3 + b), startY + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b - c), startY + CSng(Length / 3), startX + CSng(Length * 2 / 3 + b + c), startY + CSng(Length / 3))
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b - c), startY + CSng(Width * 2 / 3), startX + CSng(Length * 2 / 3 + b + c), startY + CSng(Width * 2 / 3))
        '纵向
        g.DrawLine(Pens.White, startX, startY + CSng(Width * 2 / 3 + b), startX + CSng(Length * 2 / 3), startY + CSng(Width * 2 / 3 + b))
        g.DrawLine(Pens.White, startX, startY + CSng(Width * 2 / 3 + b - c), startX, startY + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3), startY + CSng(Width * 2 / 3 + b - c), startX + CSng(Length * 2 / 3), startY + CSng(Width * 2 / 3 + b + c))
        ' The text is shifted 13 pixels left of the frame's centre to roughly centre it under the
        ' line.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(startX + Length / 3 - 13), CInt(startY + Width * 2 / 3 + b + 2))
        ' Length/6 + Width/3 is the midpoint between the dimension's ends, Length/3 and Width*2/3,
        ' so the label sits halfway along the right dimension.
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(startX + Length * 2 / 3 + b + 2), CInt(startY + Length / 6 + Width / 3 - 4))
        pen.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a rectangular frame of Length*2/3 by Width*2/3 with an inset inner rectangle. It adds
    ''' a bottom dimension labelled sizes(0) and a right dimension labelled sizes(1). No pen is
    ''' created, so only g is disposed.
    ''' </summary>
    Private Sub menchuang6(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim startX, startY As Single
        Dim ds As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        startX = CenterPt.X - Length / 3
        startY = CenterPt.Y - Width / 3
        ReDim sizes(ds.Tables(0).Rows.Count - 1)
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sizes(i) = ds.Tables(0).Rows(i)(0)
        Next

        pnlshow.Controls.Clear()
        '绘制长方形

        g.DrawRectangle(Pens.Yellow, startX, startY, CInt(Length * 2 / 3), CInt(Width * 2 / 3))
        ' The inset is c/3 per side, so each dimension shrinks by 2c/3. With c = 5, CInt rounds
        ' the offset to 2 while the size shrinks by 3.33.
        g.DrawRectangle(Pens.Yellow, startX + CInt(c / 3), startY + CInt(c / 3), CInt(Length * 2 / 3 - c * 2 / 3), CInt(Width * 2 / 3 - c * 2 / 3))

        '横向
        g.DrawLine(Pens.White, startX, startY + CSng(Width * 2 / 3 + b), startX + CSng(Length * 2 / 3), startY + CSng(Width * 2 / 3 + b))
        ' The ticks at both ends of the bottom dimension are vertical and 2c long, centred on the
        ' line.
        g.DrawLine(Pens.White, startX, startY + CSng(Width * 2 / 3 + b - c), startX, startY + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3), startY + CSng(Width * 2 / 3 + b - c), startX + CSng(Length * 2 / 3), startY + CSng(Width * 2 / 3 + b + c))
        '纵向
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b), startY, startX + CSng(Length * 2 / 3 + b), startY + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b - c), startY, startX + CSng(Length * 2 / 3 + b + c), startY)
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 3 + b - c), startY + CSng(Width * 2 / 3), startX + CSng(Length * 2 / 3 + b + c), startY + CSng(Width * 2 / 3))
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(startX + Length / 3 - 13), CInt(startY + Width * 2 / 3 + b + 2))
        ' Width/3 is the frame's vertical midpoint, and the 4-pixel lift roughly centres the text
        ' on it.
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(startX + Length * 2 / 3 + b + 2), CInt(startY + Width / 3 - 4))
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a room corner in oblique view: a floor diamond, three wall edges, a three-sided
    ''' outline on the left face, a window on the right face, two diagonals and two sets of parallel
    ''' lines. Nothing is queried, and pnlshow and graphyid are not used.
    ''' </summary>
    Private Sub fangjian1(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim startX, startY As Single
        ' Here the figure fills the whole Length by Width box centred on CenterPt. For example,
        ' CenterPt (200,150), Length 200 and Width 160 give a box from (100,70) to (300,230).
        startX = CenterPt.X - Length / 2
        startY = CenterPt.Y - Width / 2
        '画结构柱菱形
        Dim pen As New Drawing.Pen(Color.White, 5)
        Dim pen1 As New Drawing.Pen(Color.White, 3)
        ' The side corners sit at 3/4 Width and the front corner at the full Width. p4 is the box
        ' centre, where the walls meet the floor.
        Dim p1 As New PointF(startX, startY + CSng(Width * 3 / 4))
        Dim p2 As New PointF(startX + CSng(Length / 2), startY + CSng(Width))
        Dim p3 As New PointF(startX + CSng(Length), startY + CSng(Width * 3 / 4))
        Dim p4 As New PointF(startX + CSng(Length / 2), startY + CSng(Width / 2))
        Dim daz() As PointF = {p1, p2, p3, p4}

        g.DrawPolygon(pen, daz)

        ' There are three vertical edges. The middle one runs from the top to the centre, and the
        ' outer two from Width/4 to 3/4 Width. The next two lines join their tops to the peak at
        ' (Length/2, startY).
        g.DrawLine(pen, startX, startY + CSng(Width / 4), startX, startY + CSng(Width * 3 / 4))
        g.DrawLine(pen, startX + CSng(Length / 2), startY, startX + CSng(Length / 2), startY + CSng(Width / 2))
        g.DrawLine(pen, startX + CSng(Length), startY + CSng(Width / 4), startX + CSng(Length), startY + CSng(Width * 3 / 4))
        g.DrawLine(pen, startX, startY + CSng(Width / 4), startX + CSng(Length / 2), startY)
        g.DrawLine(pen, startX + CSng(Length / 2), startY, startX + CSng(Length), startY + CSng(Width / 4))
        ' The left wall edge rises Width/4 over Length/2, so a step of Length/8 rises Width/16.
        ' Both verticals and their joining line keep that slope: 21/32 against 19/32 at the
        ' bottom, and 5/16 against 4/16 at the top.
        g.DrawLine(pen1, startX + CSng(Length * 3 / 16), startY + CSng(Width * 21 / 32), startX + CSng(Length * 3 / 16), startY + CSng(Width * 5 / 16))
        g.DrawLine(pen1, startX + CSng(Length * 5 / 16), startY + CSng(Width * 19 / 32), startX + CSng(Length * 5 / 16), startY + CSng(Width * 4 / 16))
        g.DrawLine(pen1, startX + CSng(Length * 3 / 16), startY + CSng(Width * 5 / 16), startX + CSng(Length * 5 / 16), startY + CSng(Width * 4 / 16))

        '画窗台
        g.DrawLine(pen, startX + CSng(Length * 2 / 3), startY + CSng(Width / 4), startX + CSng(Length * 2 / 3), startY + CSng(Width * 5 / 12))
        g.DrawLine(pen, startX + CSng(Length * 3 / 4), startY + CSng(Width * 7 / 24), startX + CSng(Length * 3 / 4), startY + CSng(Width * 11 / 24))
        g.DrawLine(pen, startX + CSng(Length * 5 / 6), startY + CSng(Width / 3), startX + CSng(Length * 5 / 6), startY + CSng(Width / 2))

        g.DrawLine(pen, startX + CSng(Length * 2 / 3), startY + CSng(Width / 4), startX + CSng(Length * 5 / 6), startY + CSng(Width / 3))
        g.DrawLine(pen, startX + CSng(Length * 2 / 3), startY + CSng(Width * 5 / 12), startX + CSng(Length * 5 / 6), startY + CSng(Width / 2))

        '画对角线
        g.DrawLine(Pens.White, startX, startY + CSng(Width / 4), startX + CSng(Length / 2), startY + CSng(Width / 2))
        ' Together with the previous line, this runs from each outer top corner to the centre.
        ' Both halves use the 1-pixel stock pen.
        g.DrawLine(Pens.White, startX + CSng(Length), startY + CSng(Width / 4), startX + CSng(Length / 2), startY + CSng(Width / 2))
        '画瓷砖
        '画第一排
        g.DrawLine(Pens.White, startX + CSng(Length / 10), startY + CSng(Width / 5), startX + CSng(Length * 3 / 5), startY + CSng(Width * 9 / 20))
        '画第二排
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 10), startY + CSng(Width * 3 / 20), startX + CSng(Length * 7 / 10), startY + CSng(Width * 8 / 20))
        '画第三排
        g.DrawLine(Pens.White, startX + CSng(Length * 3 / 10), startY + CSng(Width / 10), startX + CSng(Length * 8 / 10), startY + CSng(Width * 7 / 20))
        '画第四排
        g.DrawLine(Pens.White, startX + CSng(Length * 4 / 10), startY + CSng(Width / 20), startX + CSng(Length * 9 / 10), startY + CSng(Width * 6 / 20))

        ' This second set mirrors the first. Each line runs Length/2 across and Width/4 up, and
        ' successive starts step Length/10 right and Width/20 down. It therefore crosses the first
        ' set, which descends Width/4 over the same run, to form a grid.
        g.DrawLine(Pens.White, startX + CSng(Length / 10), startY + CSng(Width * 6 / 20), startX + CSng(Length * 3 / 5), startY + CSng(Width / 20))
        '画第二排
        g.DrawLine(Pens.White, startX + CSng(Length * 2 / 10), startY + CSng(Width * 7 / 20), startX + CSng(Length * 7 / 10), startY + CSng(Width / 10))
        '画第三排
        g.DrawLine(Pens.White, startX + CSng(Length * 3 / 10), startY + CSng(Width * 8 / 20), startX + CSng(Length * 8 / 10), startY + CSng(Width * 3 / 20))
        '画第四排
        g.DrawLine(Pens.White, startX + CSng(Length * 4 / 10), startY + CSng(Width * 9 / 20), startX + CSng(Length * 9 / 10), startY + CSng(Width / 5))

        ' Only the two pens created here are disposed; the stock Pens.White is not.
        pen.Dispose()
        pen1.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Repeats fangjian1's diamond, wall edges, left outline and window at the same fractions. In
    ''' place of the diagonals and the grid, it writes a label inside the floor diamond.
    ''' </summary>
    Private Sub fangjian2(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)

        Dim startX, startY As Single
        startX = CenterPt.X - Length / 2
        startY = CenterPt.Y - Width / 2
        '画结构柱菱形
        Dim pen As New Drawing.Pen(Color.White, 5)
        Dim pen1 As New Drawing.Pen(Color.White, 3)
        Dim p1 As New PointF(startX, startY + CSng(Width * 3 / 4))
        Dim p2 As New PointF(startX + CSng(Length / 2), startY + CSng(Width))
        Dim p3 As New PointF(startX + CSng(Length), startY + CSng(Width * 3 / 4))
        Dim p4 As New PointF(startX + CSng(Length / 2), startY + CSng(Width / 2))
        Dim daz() As PointF = {p1, p2, p3, p4}

        g.DrawPolygon(pen, daz)

        g.DrawLine(pen, startX, startY + CSng(Width / 4), startX, startY + CSng(Width * 3 / 4))
        g.DrawLine(pen, startX + CSng(Length / 2), startY, startX + CSng(Length / 2), startY + CSng(Width / 2))
        g.DrawLine(pen, startX + CSng(Length), startY + CSng(Width / 4), startX + CSng(Length), startY + CSng(Width * 3 / 4))
        g.DrawLine(pen, startX, startY + CSng(Width / 4), startX + CSng(Length / 2), startY)
        g.DrawLine(pen, startX + CSng(Length / 2), startY, startX + CSng(Length), startY + CSng(Width / 4))
        g.DrawLine(pen1, startX + CSng(Length * 3 / 16), startY + CSng(Width * 21 / 32), startX + CSng(Length * 3 / 16), startY + CSng(Width * 5 / 16))
        g.DrawLine(pen1, startX + CSng(Length * 5 / 16), startY + CSng(Width * 19 / 32), startX + CSng(Length * 5 / 16), startY + CSng(Width * 4 / 16))
        g.DrawLine(pen1, startX + CSng(Length * 3 / 16), startY + CSng(Width * 5 / 16), startX + CSng(Length * 5 / 16), startY + CSng(Width * 4 / 16))

        '画窗台
        g.DrawLine(pen, startX + CSng(Length * 2 / 3), startY + CSng(Width / 4), startX + CSng(Length * 2 / 3), startY + CSng(Width * 5 / 12))
        g.DrawLine(pen, startX + CSng(Length * 3 / 4), startY + CSng(Width * 7 / 24), startX + CSng(Length * 3 / 4), startY + CSng(Width * 11 / 24))
        g.DrawLine(pen, startX + CSng(Length * 5 / 6), startY + CSng(Width / 3), startX + CSng(Length * 5 / 6), startY + CSng(Width / 2))

        g.DrawLine(pen, startX + CSng(Length * 2 / 3), startY + CSng(Width / 4), startX + CSng(Length * 5 / 6), startY + CSng(Width / 3))
        g.DrawLine(pen, startX + CSng(Length * 2 / 3), startY + CSng(Width * 5 / 12), startX + CSng(Length * 5 / 6), startY + CSng(Width / 2))
        '写字
        Dim size As Integer = Length / 20
        Dim labelFont As New Font("宋体", size)
        ' The text starts twice the font size left of centre to roughly centre it. It sits 6
        ' pixels above 3/4 Width, which is the diamond's mid-height.
        g.DrawString("楼地面", labelFont, Brushes.Orange, startX + CSng(Length / 2 - size * 2), startY + CSng(Width * 3 / 4 - 6))
        labelFont.Dispose()
        pen.Dispose()
        pen1.Dispose()
        g.Dispose()
    End Sub


    ''' <summary>
    ''' Draws a stepped wall slab with a recess, a small inner shape split by a line, two parallel
    ''' hatch lines, and three horizontal leader lines with labels at the left. Nothing is queried.
    ''' </summary>
    Private Sub qiang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim startX, startY As Single
        startX = CenterPt.X - Length / 2
        startY = CenterPt.Y - Width / 2
        Dim pen As New Drawing.Pen(Color.White, 5)
        Dim pen1 As New Drawing.Pen(Color.White, 3)
        '画墙
        Dim p1, p2, p3, p4, p5, p6, p7, p8 As PointF
        ' Every slanted edge of this outline drops 3/4 of Width per Length, which keeps them
        ' parallel. For example, p2 to p3 spans Length/6 and Width/8, and p4 to p5 spans Length/8
        ' and 3Width/32. p4 and p5 form the top of the recess between x = Length/2 and 5Length/8.
        p1 = New PointF(startX + CSng(Length / 3), startY)
        p2 = New PointF(startX + CSng(Length / 3), startY + CSng(Width / 2))
        p3 = New PointF(startX + CSng(Length / 2), startY + CSng(Width * 5 / 8))
        p4 = New PointF(startX + CSng(Length / 2), startY + CSng(Width * 7 / 24))
        p5 = New PointF(startX + CSng(Length * 5 / 8), startY + CSng(Width * 37 / 96))
        p6 = New PointF(startX + CSng(Length * 5 / 8), startY + CSng(Width * 23 / 32))
        p7 = New PointF(startX + CSng(Length), startY + CSng(Width))
        p8 = New PointF(startX + CSng(Length), startY + CSng(Width / 2))
        Dim daz() As PointF = {p1, p2, p3, p4, p5, p6, p7, p8}

        g.DrawPolygon(pen, daz)

        Dim p11, p12, p13, p14 As PointF
        ' This shape is a parallelogram Width/6 tall between 3/4 and 7/8 Length. Its top and
        ' bottom edges drop 9/96 Width over Length/8, the same slope as the outer wall.
        p11 = New PointF(startX + CSng(Length * 3 / 4), startY + CSng(Width * 5 / 8))
        p12 = New PointF(startX + CSng(Length * 3 / 4), startY + CSng(Width * 11 / 24))
        p13 = New PointF(startX + CSng(Length * 7 / 8), startY + CSng(Width * 53 / 96))
        p14 = New PointF(startX + CSng(Length * 7 / 8), startY + CSng(Width * 23 / 32))
        Dim daz1() As PointF = {p11, p12, p13, p14}
        ' It is drawn with the 3-pixel pen. The following line, at 13/16 Length, ends at the
        ' midpoints of the slanted edges: 43/64 = (60/96 + 69/96)/2 at the bottom and 97/192 at
        ' the top. It therefore halves the parallelogram.
        g.DrawPolygon(pen1, daz1)
        '画门

        g.DrawLine(pen1, startX + CSng(Length * 13 / 16), startY + CSng(Width * 43 / 64), startX + CSng(Length * 13 / 16), startY + CSng(Width * 97 / 192))
        '画对角线
        g.DrawLine(Pens.White, startX + CSng(Length / 3), startY + CSng(Width / 3), startX + CSng(Length / 2), startY + CSng(Width * 11 / 24))

        ' Like the previous line, this drops Width*27/96 over 3Length/8, the same slope as the
        ' wall edges, so the hatch lines run parallel to them.
        g.DrawLine(Pens.White, startX + CSng(Length * 5 / 8), startY + CSng(Width * 53 / 96), startX + CSng(Length), startY + CSng(Width * 5 / 6))
        '画结构柱
        g.DrawLine(Pens.YellowGreen, startX, startY + CSng(Width / 6), startX + CSng(Length * 5 / 12), startY + CSng(Width / 6))

        ' The three leader lines run from the left edge to 5/12 Length, at Width/6, 11/24 Width
        ' and 7/12 Width.
        g.DrawLine(Pens.YellowGreen, startX, startY + CSng(Width * 11 / 24), startX + CSng(Length * 5 / 12), startY + CSng(Width * 11 / 24))

        g.DrawLine(Pens.YellowGreen, startX, startY + CSng(Width * 7 / 12), startX + CSng(Length * 5 / 12), startY + CSng(Width * 7 / 12))
        '写字
        Dim size As Integer = Length / 25
        Dim labelFont As New Font("宋体", size)
        ' Each label is raised by the font size above its leader line, so the text sits just over
        ' the line.
        g.DrawString("墙面", labelFont, Brushes.YellowGreen, startX, startY + CSng(Width / 6 - size))
        g.DrawString("墙裙", labelFont, Brushes.YellowGreen, startX, startY + CSng(Width * 11 / 24 - size))
        g.DrawString("踢脚线", labelFont, Brushes.YellowGreen, startX, startY + CSng(Width * 7 / 12 - size))

        labelFont.Dispose()
        pen.Dispose()
        pen1.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a ceiling block in oblique view. It shows an orange top diamond, thick grey vertical
    ''' edges, a peak above the diamond, a notched lower-right edge, and a split parallelogram on
    ''' the left face, with a centred label. Every vertical offset inside uses Length, so Width only
    ''' shifts startY.
    ''' </summary>
    Private Sub tianpeng(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim startX, startY As Single
        startX = CenterPt.X - Length / 2
        startY = CenterPt.Y - Width / 2
        Dim pen As New Drawing.Pen(Color.Orange, 5)
        Dim pen1 As New Drawing.Pen(Color.DarkGray, 7)
        Dim pen2 As New Drawing.Pen(Color.DarkGray, 3)
        Dim p1, p2, p3, p4 As PointF
        ' The side corners sit at Length/3, the front corner at Length/2 and the back corner at
        ' Length/6, all measured down from startY.
        p1 = New PointF(startX, startY + CSng(Length / 3))
        p2 = New PointF(startX + CSng(Length / 2), startY + CSng(Length / 2))
        p3 = New PointF(startX + CSng(Length), startY + CSng(Length / 3))
        p4 = New PointF(startX + CSng(Length / 2), startY + CSng(Length / 6))
        Dim daz() As PointF = {p1, p2, p3, p4}
        g.DrawPolygon(pen, daz)
        ' The 7-pixel verticals are the two side edges from Length/6 to 5Length/6, the front edge
        ' from Length/2 to Length, and a short post from startY up to the back corner.
        g.DrawLine(pen1, startX, startY + CSng(Length / 6), startX, startY + CSng(Length * 5 / 6))
        g.DrawLine(pen1, startX + CSng(Length / 2), startY + CSng(Length / 2), startX + CSng(Length / 2), startY + CSng(Length))
        g.DrawLine(pen1, startX + CSng(Length), startY + CSng(Length / 6), startX + CSng(Length), startY + CSng(Length * 5 / 6))
        g.DrawLine(pen1, startX + CSng(Length / 2), startY, startX + CSng(Length / 2), startY + CSng(Length / 6))
        ' Thin lines run from each side edge's top to the point (Length/2, startY), forming a peak
        ' above the diamond.
        g.DrawLine(Pens.DarkGray, startX, startY + CSng(Length / 6), startX + CSng(Length / 2), startY)
        g.DrawLine(Pens.DarkGray, startX + CSng(Length), startY + CSng(Length / 6), startX + CSng(Length / 2), startY)
        g.DrawLine(pen2, startX, startY + CSng(Length * 5 / 6), startX + CSng(Length / 2), startY + CSng(Length))

        Dim p6, p7, p8, p9, p10, p11, p12 As PointF
        ' The open polyline runs from the front bottom corner to the right bottom corner. Its
        ' lower runs and the notch top each drop Length/18 per Length/6, so they share one slope,
        ' and the notch is 6Length/18 = Length/3 deep.
        p6 = New PointF(startX + CSng(Length / 2), startY + CSng(Length))
        p7 = New PointF(startX + CSng(Length * 2 / 3), startY + CSng(Length * 17 / 18))
        p8 = New PointF(startX + CSng(Length * 2 / 3), startY + CSng(Length * 11 / 18))
        p9 = New PointF(startX + CSng(Length * 5 / 6), startY + CSng(Length * 5 / 9))
        p10 = New PointF(startX + CSng(Length * 5 / 6), startY + CSng(Length * 8 / 9))
        p11 = New PointF(startX + CSng(Length), startY + CSng(Length * 5 / 6))
        Dim daz1() As PointF = {p6, p7, p8, p9, p10, p11}
        g.DrawLines(pen2, daz1)

        ' This parallelogram is Length/6 tall between Length/8 and 3Length/8. Its edges drop
        ' Length/12 over Length/4, matching the left bottom edge's slope of Length/6 over
        ' Length/2.
        p12 = New PointF(startX + CSng(Length * 1 / 8), startY + CSng(Length * 13 / 24))
        Dim p13, p14, p15 As PointF
        p13 = New PointF(startX + CSng(Length * 1 / 8), startY + CSng(Length * 17 / 24))
        p14 = New PointF(startX + CSng(Length * 3 / 8), startY + CSng(Length * 19 / 24))
        p15 = New PointF(startX + CSng(Length * 3 / 8), startY + CSng(Length * 5 / 8))
        Dim daz2() As PointF = {p12, p13, p14, p15}
        g.DrawPolygon(pen2, daz2)

        ' The divider at Length/4 ends at 7/12 and 3/4 Length, the midpoints of the shape's top
        ' and bottom edges, so it splits the shape in half.
        g.DrawLine(pen2, startX + CSng(Length / 4), startY + CSng(Length * 7 / 12), startX + CSng(Length / 4), startY + CSng(Length * 3 / 4))
        ' The font size is Length/15 rounded; for example, Length 300 gives 20. The text is
        ' shifted left by one font size and up by half of one, to centre it on the diamond centre
        ' at (Length/2, Length/3).
        Dim size As Integer = Length / 15
        Dim labelFont As New Font("宋体", size)
        g.DrawString("天棚", labelFont, Brushes.White, startX + CSng(Length / 2 - size), startY + CSng(Length / 3 - size / 2))
        labelFont.Dispose()
        pen.Dispose()
        pen1.Dispose()
        pen2.Dispose()
        ' The three created pens and the font are released. g is disposed as well, so the next
        ' drawing call needs a new Graphics.
        g.Dispose()
    End Sub
End Class
