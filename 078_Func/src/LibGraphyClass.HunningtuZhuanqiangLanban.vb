' Draws five sketches onto the shared drawing surface g, each centred on CenterPt and scaled from
' the Length and Width passed in. Every routine follows the same order: it reads the values for
' graphyid from pub_cpt_graphy_param, ordered by id, into the shared sizes array, then clears the
' child controls of pnlshow. It then draws the outline and its marks, prints the fetched values in
' LawnGreen and disposes g. Because g is disposed at the end of each successful call, a new
' surface must be assigned to g before the next routine runs. The routines also overwrite the
' shared b, c and sizes fields.
Imports CadLib
Imports System.Windows.Forms
Imports System.Data.SqlServerCe
Imports System.Math
Imports System.Drawing

Partial Public Class LibGraphyClass

    '得到后面需要使用到的变量


    ''' <summary>
    ''' 绘制L形
    ''' </summary>
    ''' <param name="graphyid">数据库中相应图形的参数设置，对应graphy_param</param>
    ''' <remarks>参数：grapid,长，宽</remarks>
    Private Sub Lzixing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim polygonpt() As PointF       '多边形点集
        ' b is set to a third of a, and c to half of b; below, b is the gap between the outline
        ' and each dimension line, and c is the half-length of the ticks across it.
        b = a / 3
        c = b / 2

        ' The outline spans two thirds of Length and Width, so starting a third back from CenterPt
        ' centres it; e.g. CenterPt (100,100), Length 90 and Width 60 give x=70, y=80 and an
        ' outline from (70,80) to (130,120).
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        Dim sizeds As DataSet = Nothing
        Dim selectsql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        ' A failed query, or a pid with no rows, returns before anything is cleared or drawn, and
        ' g is left undisposed.
        If Not g_db.QueryInterfacePara(selectsql, sizeds, "") Then Return
        If sizeds.Tables(0).Rows.Count = 0 Then Return

        ' sizes is resized to the row count and filled in id order, so index 0 holds the lowest
        ' id; this routine reads indices 0 to 3 and needs at least four rows.
        ReDim sizes(sizeds.Tables(0).Rows.Count - 1)
        For i = 0 To sizeds.Tables(0).Rows.Count - 1
            sizes(i) = sizeds.Tables(0).Rows(i).Item(0)
        Next

        pnlshow.Controls.Clear()


        Dim p1 As PointF    '左上
        Dim p2 As PointF    '左下
        Dim p3 As PointF    '右下
        Dim p3_1 As PointF  '右下上
        Dim p4 As PointF    '中上
        Dim p5 As PointF    '中下

        ' The points trace an L: a leg Length/6 wide down the left side and a bottom leg from
        ' Width*8/15 to Width*2/3; with the numbers above they are (70,80), (70,120), (130,120),
        ' (130,112), (85,112) and (85,80).
        p1 = New PointF(x, y)
        p2 = New PointF(x, y + Width * 2 / 3)
        p3 = New PointF(x + Length * 2 / 3, y + Width * 2 / 3)
        p3_1 = New PointF(x + Length * 2 / 3, y + Width * 8 / 15)
        p4 = New PointF(x + Length / 6, y + Width * 8 / 15)
        p5 = New PointF(x + Length / 6, y)

        polygonpt = {p1, p2, p3, p3_1, p4, p5}
        g.DrawPolygon(Pens.Yellow, polygonpt)

        '标注尺寸

        g.DrawLine(Pens.White, x, y + Width * 2 / 3 + b, x + Length * 2 / 3, y + Width * 2 / 3 + b)
        ' The horizontal dimension sits b below the L; its ticks at x, x+Length/6 and x+Length*2/3
        ' split it into the leg width and the remaining run.
        g.DrawLine(Pens.White, x, y + Width * 2 / 3 + b - c, x, y + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, x + Length / 6, y + Width * 2 / 3 + b - c, x + Length / 6, y + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, x + Length * 2 / 3, y + Width * 2 / 3 + b - c, x + Length * 2 / 3, y + Width * 2 / 3 + b + c)


        ' The vertical dimension sits b right of the L, with ticks at the top, at Width*8/15 where
        ' the bottom leg starts, and at the bottom edge.
        g.DrawLine(Pens.White, x + Length * 2 / 3 + b, y, x + Length * 2 / 3 + b, y + Width * 2 / 3)
        g.DrawLine(Pens.White, x + Length * 2 / 3 + b - c, y, x + Length * 2 / 3 + b + c, y)
        g.DrawLine(Pens.White, x + Length * 2 / 3 + b - c, y + Width * 8 / 15, x + Length * 2 / 3 + b + c, y + Width * 8 / 15)
        g.DrawLine(Pens.White, x + Length * 2 / 3 + b - c, y + Width * 2 / 3, x + Length * 2 / 3 + b + c, y + Width * 2 / 3)

        ' Each value goes at the middle of its span: sizes(0) at Length/12 under the leg, sizes(1)
        ' at 5*Length/12 under the rest, sizes(2) at 3*Width/5 (halfway between 8/15 and 2/3) and
        ' sizes(3) at 4*Width/15; the small constants shift the text left or up by a few units.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + Length / 12 - 10), CInt(y + Width * 2 / 3 + b + 2))
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(x + Length * 5 / 12 - 13), CInt(y + Width * 2 / 3 + b + 2))
        g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(x + Length * 2 / 3 + b + 2), CInt(y + Width * 3 / 5 - 4))
        g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(x + Length * 2 / 3 + b + 2), CInt(y + Width * 4 / 15 - 4))
        g.Dispose()

    End Sub

    ''' <summary>
    ''' 绘制混凝土墙
    ''' </summary>
    Private Sub hunningtu(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim polygonpt() As PointF

        ' Only b is reset here; c keeps whatever value an earlier routine left, and this routine
        ' does not use it.
        b = a / 3

        ' size is Length/20 converted to Integer and serves as both the caption font size and the
        ' text spacing; e.g. Length 200 gives size 10.
        Dim size As Integer = Length / 20
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        Dim sizeds As DataSet = Nothing
        Dim selectsql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(selectsql, sizeds, "") Then Return
        If sizeds.Tables(0).Rows.Count = 0 Then Return

        ReDim sizes(sizeds.Tables(0).Rows.Count - 1)
        For i = 0 To sizeds.Tables(0).Rows.Count - 1
            sizes(i) = sizeds.Tables(0).Rows(i).Item(0)
        Next

        pnlshow.Controls.Clear()

        g.DrawRectangle(Pens.Yellow, x, y, CInt(Length), CInt(Width))
        ' The arc's bounding box starts Length/4 in from the left and is Length*7/10 wide and
        ' twice Width tall. The sweep from 180 to 270 degrees draws its upper-left quarter, from
        ' (x+Length/4, y+Width) up to (x+Length*3/5, y) on the top edge.
        g.DrawArc(Pens.Yellow, CInt(x + Length / 4), CInt(y), CInt(Length * 7 / 10), CInt(Width * 2), 180, 90)

        ' The caption font is created per call and released by Using; its size follows size, so
        ' the caption scales with Length.
        Using captionFont As New Font("宋体", size)
            g.DrawString("墙厚：", captionFont, Brushes.White, x, y - b)
        End Using

        Dim p1 As PointF    '左上1
        Dim p2 As PointF    '左上2
        Dim p3 As PointF    '左上3
        Dim p4 As PointF    '右上1
        Dim p5 As PointF    '右上2
        Dim p6 As PointF    '右上3
        Dim p7 As PointF    '上1
        Dim p8 As PointF    '上2
        Dim p9 As PointF    '上3
        Dim p10 As PointF   '中1
        Dim p11 As PointF   '中2
        Dim p12 As PointF   '中3
        Dim p13 As PointF   '右1
        Dim p14 As PointF   '右2
        Dim p15 As PointF   '右3
        Dim p16 As PointF   '左中1
        Dim p17 As PointF   '左中2
        Dim p18 As PointF   '左中3
        Dim p19 As PointF   '左下1
        Dim p20 As PointF   '左下2
        Dim p21 As PointF   '左下3
        Dim p22 As PointF   '右下1
        Dim p23 As PointF   '右下2
        Dim p24 As PointF   '右下3
        Dim p25 As PointF   '右下1
        Dim p26 As PointF   '右下2
        Dim p27 As PointF   '右下3
        Dim p28 As PointF   '下1
        Dim p29 As PointF   '下2
        Dim p30 As PointF   '下3

        ' The ten triangles below are placed at fixed fractions of Length and Width, all left of
        ' the arc, so they keep their arrangement at any scale.
        p1 = New PointF(x + Length / 20, y + Width / 20)
        p2 = New PointF(x + Length / 10, y + Width / 3)
        p3 = New PointF(x + Length / 8, y + Width / 5)

        polygonpt = {p1, p2, p3}
        g.DrawPolygon(Pens.White, polygonpt)

        p4 = New PointF(x + Length / 5, y + Width / 10)
        p5 = New PointF(x + Length / 5, y + Width / 5)
        p6 = New PointF(x + Length / 4, y + Width / 5)

        polygonpt = {p4, p5, p6}
        g.DrawPolygon(Pens.White, polygonpt)

        p7 = New PointF(x + Length * 2 / 5, y + Width / 20)
        p8 = New PointF(x + Length * 3 / 10, y + Width / 5)
        p9 = New PointF(x + Length / 3, y + Width / 4)

        polygonpt = {p7, p8, p9}
        g.DrawPolygon(Pens.White, polygonpt)

        p10 = New PointF(x + Length / 6, y + Width / 4)
        p11 = New PointF(x + Length / 4, y + Width / 3)
        p12 = New PointF(x + Length / 7, y + Width / 2)

        polygonpt = {p10, p11, p12}
        g.DrawPolygon(Pens.White, polygonpt)

        p13 = New PointF(x + Length / 16, y + Width * 2 / 5)
        p14 = New PointF(x + Length / 20, y + Width * 3 / 5)
        p15 = New PointF(x + Length / 12, y + Width / 2)

        polygonpt = {p13, p14, p15}
        g.DrawPolygon(Pens.White, polygonpt)


        p16 = New PointF(x + Length / 5, y + Width / 2)
        p17 = New PointF(x + Length / 4, y + Width / 2)
        p18 = New PointF(x + Length / 6, y + Width * 2 / 3)

        polygonpt = {p16, p17, p18}
        g.DrawPolygon(Pens.White, polygonpt)

        p19 = New PointF(x + Length / 10, y + Width * 2 / 3)
        p20 = New PointF(x + Length / 7, y + Width * 2 / 3)
        p21 = New PointF(x + Length / 7, y + Width * 3 / 5)

        polygonpt = {p19, p20, p21}
        g.DrawPolygon(Pens.White, polygonpt)

        p22 = New PointF(x + Length / 5, y + Width * 3 / 4)
        p23 = New PointF(x + Length / 4, y + Width * 3 / 4)
        p24 = New PointF(x + Length * 2 / 9, y + Width * 4 / 5)

        polygonpt = {p22, p23, p24}
        g.DrawPolygon(Pens.White, polygonpt)

        p25 = New PointF(x + Length / 10, y + Width * 3 / 4)
        p26 = New PointF(x + Length / 20, y + Width * 9 / 10)
        p27 = New PointF(x + Length / 7, y + Width * 9 / 11)

        polygonpt = {p25, p26, p27}
        g.DrawPolygon(Pens.White, polygonpt)

        p28 = New PointF(x + Length / 5, y + Width * 6 / 7)
        p29 = New PointF(x + Length / 5, y + Width * 14 / 15)
        p30 = New PointF(x + Length / 10, y + Width * 14 / 15)

        polygonpt = {p28, p29, p30}
        g.DrawPolygon(Pens.White, polygonpt)

        ' The value is written on the caption's row, 4*size (about Length/5) right of x, so it
        ' follows the caption; Length 200 puts it 40 units in.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + 4 * size), CInt(y - b))

        g.Dispose()

    End Sub

    ''' <summary>
    ''' 绘制砖墙
    ''' </summary>
    ''' <param name="graphyid">数据库中相应砖墙的参数设置，对应graphy_param</param>
    ''' <remarks>参数：grapid,长，宽</remarks>
    Private Sub zhuanqiang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3

        Dim size As Integer = Length / 20
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        Dim sizeds As DataSet = Nothing
        Dim selectsql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(selectsql, sizeds, "") Then Return
        If sizeds.Tables(0).Rows.Count = 0 Then Return

        ReDim sizes(sizeds.Tables(0).Rows.Count - 1)
        For i = 0 To sizeds.Tables(0).Rows.Count - 1
            sizes(i) = sizeds.Tables(0).Rows(i).Item(0)
        Next

        pnlshow.Controls.Clear()

        g.DrawRectangle(Pens.Yellow, x, y, CInt(Length), CInt(Width))
        ' Here the bounding box starts at x-Length/10 and y-Width, which puts the ellipse centre
        ' at (x+Length/4, y) with radii Length*7/20 and Width. The sweep from 0 to 90 degrees
        ' draws the lower-right quarter, from (x+Length*3/5, y) down to (x+Length/4, y+Width).
        g.DrawArc(Pens.Yellow, CInt(x + Length / 4 - Length * 7 / 20), CInt(y - Width), CInt(Length * 7 / 10), CInt(Width * 2), 0, 90)


        Using captionFont As New Font("宋体", size)
            g.DrawString("墙厚：", captionFont, Brushes.White, x, y - b)
        End Using

        ' Each course line stops on the arc. At depth d the arc lies
        ' Length*7/20*Sqrt(1-(d/Width)^2) right of x+Length/4, so d=Width/4 gives
        ' 7*Sqrt(15)/80*Length, d=Width/2 gives 7*Sqrt(3)/40*Length and d=3*Width/4 gives
        ' 7*Sqrt(7)/80*Length.
        g.DrawLine(Pens.Yellow, x, y + Width / 4, x + 7 * Sqrt(15) / 80 * Length + Length / 4, y + Width / 4)
        g.DrawLine(Pens.Yellow, x, y + Width / 2, x + 7 * Sqrt(3) / 40 * Length + Length / 4, y + Width / 2)
        g.DrawLine(Pens.Yellow, x, y + 3 * Width / 4, x + 7 * Sqrt(7) / 80 * Length + Length / 4, y + 3 * Width / 4)

        ' Vertical joints alternate between courses: one at 3*Length/10 in the first and third
        ' rows, and two, at 3*Length/20 and 9*Length/20, in the second and fourth.
        g.DrawLine(Pens.Yellow, x + 3 * Length / 10, y, x + 3 * Length / 10, y + Width / 4)
        g.DrawLine(Pens.Yellow, x + 3 * Length / 20, y + Width / 4, x + 3 * Length / 20, y + Width / 2)
        g.DrawLine(Pens.Yellow, x + 9 * Length / 20, y + Width / 4, x + 9 * Length / 20, y + Width / 2)

        g.DrawLine(Pens.Yellow, x + 3 * Length / 10, y + Width / 2, x + 3 * Length / 10, y + Width * 3 / 4)
        g.DrawLine(Pens.Yellow, x + 3 * Length / 20, y + Width * 3 / 4, x + 3 * Length / 20, y + Width)
        ' This joint lies Length/5 right of the ellipse centre, which is 4/7 of the horizontal
        ' radius. The arc there is at depth Width*Sqrt(1-16/49) = Width*Sqrt(33)/7, so the line
        ' stops on it.
        g.DrawLine(Pens.Yellow, x + 9 * Length / 20, y + Width * 3 / 4, x + 9 * Length / 20, y + Width * Sqrt(33) / 7)


        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + 4 * size), CInt(y - b))
        g.Dispose()
    End Sub

    ''' <summary>
    ''' 绘制剪壁墙
    ''' </summary>
    ''' <param name="graphyid">数据库中相应墙的参数设置，对应graphy_param</param>
    ''' <remarks>参数：grapid,长，宽</remarks>
    Private Sub jianbiqiang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3

        Dim size As Integer = Length / 20
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        Dim sizeds As DataSet = Nothing
        Dim selectsql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(selectsql, sizeds, "") Then Return
        If sizeds.Tables(0).Rows.Count = 0 Then Return

        ReDim sizes(sizeds.Tables(0).Rows.Count - 1)
        For i = 0 To sizeds.Tables(0).Rows.Count - 1
            sizes(i) = sizeds.Tables(0).Rows(i).Item(0)
        Next

        pnlshow.Controls.Clear()

        g.DrawRectangle(Pens.Yellow, x, y, CInt(Length), CInt(Width))
        ' Same lower-right quarter arc as the brick sketch, centred at (x+Length/4, y).
        g.DrawArc(Pens.Yellow, CInt(x + Length / 4 - Length * 7 / 20), CInt(y - Width), CInt(Length * 7 / 10), CInt(Width * 2), 0, 90)

        Using captionFont As New Font("宋体", size)
            g.DrawString("墙厚：", captionFont, Brushes.White, x, y - b)
        End Using


        ' The vertical lines step by 3*Length/20. The first lies left of the arc's start at
        ' x+Length/4 and runs the full height. The second is Length/20 (1/7 of the radius) from
        ' the centre and stops at depth Width*Sqrt(48)/7 = 4*Width*Sqrt(3)/7; the third stops at
        ' Width*Sqrt(33)/7.
        g.DrawLine(Pens.Yellow, x + 3 * Length / 20, y, x + 3 * Length / 20, y + Width)
        g.DrawLine(Pens.Yellow, x + 6 * Length / 20, y, x + 6 * Length / 20, y + 4 * Width * Sqrt(3) / 7)
        g.DrawLine(Pens.Yellow, x + 9 * Length / 20, y, x + 9 * Length / 20, y + Width * Sqrt(33) / 7)

        ' The short horizontals alternate between Width/3 and Width*2/3 in successive columns. The
        ' last ends on the arc, where depth 2/3 gives an offset of Length*7/20*Sqrt(5)/3 =
        ' 7*Sqrt(5)/60*Length past x+Length/4.
        g.DrawLine(Pens.Yellow, x, y + Width / 3, x + 3 * Length / 20, y + Width / 3)
        g.DrawLine(Pens.Yellow, x + 3 * Length / 20, y + Width * 2 / 3, x + 6 * Length / 20, y + Width * 2 / 3)
        g.DrawLine(Pens.Yellow, x + 6 * Length / 20, y + Width / 3, x + 9 * Length / 20, y + Width / 3)
        g.DrawLine(Pens.Yellow, x + 9 * Length / 20, y + Width * 2 / 3, x + 7 * Sqrt(5) / 60 * Length + Length / 4, y + Width * 2 / 3)

        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + 4 * size), CInt(y - b))
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a section with a post on the left and a band across the top, dimensioned on all four
    ''' sides, using the same query and drawing steps as the routines above.
    ''' </summary>
    Private Sub lanban(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim polygonpt() As PointF       '多边形点集
        ' Here b is half of Length rather than derived from a, so the dimension offsets scale with
        ' the shape; e.g. Length 60 gives b=30, c=15 and a caption font size ff of 10.
        b = Length / 2
        c = b / 2
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        Dim sizeds As DataSet = Nothing
        Dim selectsql As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(selectsql, sizeds, "") Then Return
        If sizeds.Tables(0).Rows.Count = 0 Then Return

        ReDim sizes(sizeds.Tables(0).Rows.Count - 1)
        For i = 0 To sizeds.Tables(0).Rows.Count - 1
            sizes(i) = sizeds.Tables(0).Rows(i).Item(0)
        Next

        pnlshow.Controls.Clear()
        Dim p1 As PointF     '左上
        Dim p2 As PointF     '左下
        Dim p3 As PointF     '中下
        Dim p4 As PointF     '中上
        Dim p5 As PointF     '右上
        Dim p6 As PointF     '右下中
        ' The outline runs down the left side from Width/6 to the bottom, across half the length,
        ' up to Width/3, out to the right edge and back up to Width/6. The band between Width/6
        ' and Width/3 therefore spans the full length, while the lower part is only Length/2 wide.
        p1 = New PointF(x, y + Width / 6)
        p2 = New PointF(x, y + Width)
        p3 = New PointF(x + Length / 2, y + Width)
        p4 = New PointF(x + Length / 2, y + Width / 3)
        p5 = New PointF(x + Length, y + Width / 3)
        p6 = New PointF(x + Length, y + Width / 6)

        polygonpt = {p1, p2, p3, p4, p5, p6}

        g.DrawPolygon(Pens.Yellow, polygonpt)


        '画圆
        g.DrawLine(Pens.Yellow, x + Length * 5 / 12, y + Length / 3, x + Length * 5 / 12, y + Width / 6)
        ' The circle's diameter is Length/3; it is centred at x+Length/2 and touches y, so its
        ' bottom is at y+Length/3. These two lines, at 5/12 and 7/12 of Length, run from that
        ' level to the top edge at y+Width/6, so their ends depend on both Length and Width.
        g.DrawLine(Pens.Yellow, x + Length * 7 / 12, y + Length / 3, x + Length * 7 / 12, y + Width / 6)
        g.DrawEllipse(Pens.Yellow, x + Length / 3, y, Length / 3, Length / 3)

        '标注尺寸
        g.DrawLine(Pens.White, x - b, y + Width / 6, x - b, y + Width)
        ' Each dimension line sits b outside the outline, with ticks reaching c either side. The
        ' left one spans the height from Width/6 to the bottom and the top one the full length.
        ' The right one covers the band from Width/6 to Width/3, widened by one unit at each end,
        ' and the bottom one covers the left half.
        g.DrawLine(Pens.White, x - b + c, y + Width / 6, x - b - c, y + Width / 6)
        g.DrawLine(Pens.White, x - b + c, y + Width, x - b - c, y + Width)

        g.DrawLine(Pens.White, x, y - b, x + Length, y - b)
        g.DrawLine(Pens.White, x, y - b + c, x, y - b - c)
        g.DrawLine(Pens.White, x + Length, y - b + c, x + Length, y - b - c)

        g.DrawLine(Pens.White, x + Length + b, y + Width / 6 - 1, x + Length + b, y + Width / 3 + 1)
        g.DrawLine(Pens.White, x + Length + b - c, y + Width / 6 - 1, x + Length + b + c, y + Width / 6 - 1)
        g.DrawLine(Pens.White, x + Length + b - c, y + Width / 3 + 1, x + Length + b + c, y + Width / 3 + 1)

        g.DrawLine(Pens.White, x, y + Width + b, x + Length / 2, y + Width + b)
        g.DrawLine(Pens.White, x, y + Width + b - c, x, y + Width + b + c)
        g.DrawLine(Pens.White, x + Length / 2, y + Width + b - c, x + Length / 2, y + Width + b + c)

        ' ff is Length/6 as an Integer and sets the caption font size; the caption offsets are
        ' multiples of ff, so the text moves with the lines as Length changes.
        Dim ff As Integer = Length / 6
        Using captionFont As New Font("宋体", ff)
            g.DrawString("压顶宽度", captionFont, Brushes.White, x + Length / 2 - ff * 3, y - b - ff)
            g.DrawString("厚度", captionFont, Brushes.White, x + Length / 4 - ff * 2 / 3, y + Width + b + 2)
            ' The side captions are drawn one character per call and stacked by offsets in ff,
            ' which places them down the left and right sides.
            g.DrawString("高", captionFont, Brushes.White, x - 2 * b, y + Width * 7 / 12 - ff * 2)
            g.DrawString("度", captionFont, Brushes.White, x - 2 * b, y + Width * 7 / 12 + ff)
            g.DrawString("压", captionFont, Brushes.White, x + Length + 2 * b, y + Width / 4 - ff * 9 / 4)
            g.DrawString("顶", captionFont, Brushes.White, x + Length + 2 * b, y + Width / 4 - ff * 5 / 4)
            g.DrawString("高", captionFont, Brushes.White, x + Length + 2 * b, y + Width / 4)
            g.DrawString("度", captionFont, Brushes.White, x + Length + 2 * b, y + Width / 4 + ff * 5 / 4)
            '写栏板
            g.DrawLine(Pens.White, x + Length / 4, y + Width - b, x + Length, y + Width - b)
            g.DrawString("栏板", captionFont, Brushes.White, x + Length + 5, y + Width - b - ff / 2)
        End Using

        ' Values are placed by their dimensions: sizes(0) under the bottom-left span, sizes(1)
        ' beside the right band, sizes(2) above the top and sizes(3) left of the height line. Four
        ' rows are needed.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(x + Length / 4 - 13), CInt(y + Width + 2))
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(x + Length + 2), CInt(y + Width / 4 - 5))
        g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(x + Length / 2 - 13), CInt(y - 16))
        g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(x - b - 28), CInt(y + Width * 7 / 12 - 4))
        g.Dispose()

    End Sub

End Class
