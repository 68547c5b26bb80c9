' Draws four schematic diagrams with GDI+ on the class-level Graphics g. Each diagram is scaled to
' a Length × Width box centred on CenterPt, and every method first computes that box's top-left
' corner (m, n). Only shuangceban reads the database: it loads the value rows of
' pub_cpt_graphy_param for the given pid, in id order, into the shared sizes array and prints them
' beside white dimension lines. muqiang draws a rectangle cut by an arc, with dot markers, and
' liangbaowen and zhubaowen each draw two prism outlines as a front rectangle plus slanted top and
' side edges. shuangceban and muqiang dispose g when they finish, so g must be supplied again
' before any further drawing.
Imports CadLib
Imports System.Math
Imports SqlDB

Partial Public Class LibGraphyClass
    ''' <summary>
    ''' Builds two views from fixed fractions of Length and Width. With Length 480, Width 360 and
    ''' CenterPt (400, 300), m = 160 and n = 120, so the left view spans x 160 to 310 and the
    ''' right-hand strip sits at x 620 to 640.
    ''' </summary>
    Private Sub shuangceban(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        ' b is the gap between a drawn edge and its white dimension line, and c is half the length
        ' of each end tick. If a were 30, b = 6 and c = 3, so each tick spans 6 pixels across its
        ' line.
        b = a / 5
        c = b / 2
        Dim m As Single = CenterPt.X - Length / 2
        Dim n As Single = CenterPt.Y - Width / 2
        Dim dsParam As DataSet = Nothing
        Dim sql As String = "select value from pub_cpt_graphy_param where pid=? " & _
                        " order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)

        ' A failed query or an empty result returns before the panel's controls are cleared or
        ' anything is drawn.
        If Not g_db.QueryInterfacePara(sql, dsParam, "") Then
            Return
        End If
        If dsParam.Tables(0).Rows.Count = 0 Then Return
        ' sizes is resized to the row count, but the labels later read sizes(0) through sizes(10).
        ' The query must therefore return at least eleven rows, or indexing past the end throws.
        ReDim sizes(0 To dsParam.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To dsParam.Tables(0).Rows.Count - 1
            sizes(i) = dsParam.Tables(0).Rows(i)(0)
        Next

        pnlshow.Controls.Clear()
        ' Left view: horizontal lines at 2/3 and 7/12 of Width, closed by verticals at Length/12
        ' and Length/4, form the small rectangle whose width, Length/6, is labelled by sizes(0).
        g.DrawLine(Pens.DarkGray, m, n + CSng(Width * 2 / 3), m + CSng(Length / 3), n + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, m, n + CSng(Width * 7 / 12), m + CSng(Length / 3), n + CSng(Width * 7 / 12))
        g.DrawLine(Pens.DarkGray, m + CSng(Length / 12), n + CSng(Width * 7 / 12), m + CSng(Length / 12), n + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, m + CSng(Length / 4), n + CSng(Width * 7 / 12), m + CSng(Length / 4), n + CSng(Width * 2 / 3))

        ' Each four-point polyline is an open U (left, top and right edges) whose open end rests
        ' on the 7/12 line. This one spans Length/48 to Length/16 and the next spans 13/48 to
        ' 15/48, both rising to Width/4.
        Dim p1 As PointF = New PointF(m + CSng(Length / 48), n + CSng(Width * 7 / 12))
        Dim p4 As PointF = New PointF(m + CSng(Length / 48), n + CSng(Width / 4))
        Dim p5 As PointF = New PointF(m + CSng(Length / 16), n + CSng(Width / 4))
        Dim p6 As PointF = New PointF(m + CSng(Length / 16), n + CSng(Width * 7 / 12))
        g.DrawLines(Pens.DarkGray, {p1, p4, p5, p6})

        Dim p7 As PointF = New PointF(m + CSng(Length * 13 / 48), n + CSng(Width * 7 / 12))
        Dim p8 As PointF = New PointF(m + CSng(Length * 13 / 48), n + CSng(Width / 4))
        Dim p9 As PointF = New PointF(m + CSng(Length * 15 / 48), n + CSng(Width / 4))
        Dim p10 As PointF = New PointF(m + CSng(Length * 15 / 48), n + CSng(Width * 7 / 12))
        g.DrawLines(Pens.DarkGray, {p7, p8, p9, p10})
        g.DrawLine(Pens.Yellow, m + CSng(Length / 16), n + CSng(Width / 4), m + CSng(Length * 13 / 48), n + CSng(Width / 4))
        g.DrawLine(Pens.Yellow, m + CSng(Length / 16), n + CSng(Width * 7 / 24), m + CSng(Length * 13 / 48), n + CSng(Width * 7 / 24))
        g.DrawLine(Pens.Yellow, m + CSng(Length / 16), n + CSng(Width * 7 / 24) + 2, m + CSng(Length * 13 / 48), n + CSng(Width * 7 / 24) + 2)

        ' Right view: a strip Length/24 wide along the right edge, from n down to 2/3 of Width,
        ' crossed at 1/18, 1/6, 1/2 and 11/18 of Width.
        g.DrawLine(Pens.DarkGray, m + CSng(Length), n, m + CSng(Length), n + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, m + CSng(Length * 23 / 24), n, m + CSng(Length * 23 / 24), n + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, m + CSng(Length * 23 / 24), n + CSng(Width / 18), m + CSng(Length), n + CSng(Width / 18))
        g.DrawLine(Pens.DarkGray, m + CSng(Length * 23 / 24), n + CSng(Width / 6), m + CSng(Length), n + CSng(Width / 6))
        g.DrawLine(Pens.DarkGray, m + CSng(Length * 23 / 24), n + CSng(Width / 2), m + CSng(Length), n + CSng(Width / 2))
        g.DrawLine(Pens.DarkGray, m + CSng(Length * 23 / 24), n + CSng(Width * 11 / 18), m + CSng(Length), n + CSng(Width * 11 / 18))
        ' Two yellow U shapes open to the right reach left to 2/3 of Length: the upper one between
        ' Width/12 and 5/36, the lower one between 19/36 and 7/12. The two verticals that follow
        ' join those bands at 25/36 and 51/72 of Length.
        Dim p11 As PointF = New PointF(m + CSng(Length * 23 / 24), n + CSng(Width / 12))
        Dim p12 As PointF = New PointF(m + CSng(Length * 2 / 3), n + CSng(Width / 12))
        Dim p13 As PointF = New PointF(m + CSng(Length * 2 / 3), n + CSng(Width * 5 / 36))
        Dim p14 As PointF = New PointF(m + CSng(Length * 23 / 24), n + CSng(Width * 5 / 36))
        g.DrawLines(Pens.Yellow, {p11, p12, p13, p14})
        Dim p15 As PointF = New PointF(m + CSng(Length * 23 / 24), n + CSng(Width * 19 / 36))
        Dim p16 As PointF = New PointF(m + CSng(Length * 2 / 3), n + CSng(Width * 19 / 36))
        Dim p17 As PointF = New PointF(m + CSng(Length * 2 / 3), n + CSng(Width * 7 / 12))
        Dim p18 As PointF = New PointF(m + CSng(Length * 23 / 24), n + CSng(Width * 7 / 12))
        g.DrawLines(Pens.Yellow, {p15, p16, p17, p18})
        g.DrawLine(Pens.Yellow, m + CSng(Length * 25 / 36), n + CSng(Width * 5 / 36), m + CSng(Length * 25 / 36), n + CSng(Width * 19 / 36))
        g.DrawLine(Pens.Yellow, m + CSng(Length * 51 / 72), n + CSng(Width * 5 / 36), m + CSng(Length * 51 / 72), n + CSng(Width * 19 / 36))

        ' Each white dimension is a line offset by b from the edge it measures, with a cross tick
        ' of length 2c at each end. This one runs from Length/12 to Length/4, b below the 2/3
        ' line.
        g.DrawLine(Pens.White, m + CSng(Length / 12), n + CSng(Width * 2 / 3 + b), m + CSng(Length / 4), n + CSng(Width * 2 / 3 + b))
        g.DrawLine(Pens.White, m + CSng(Length / 12), n + CSng(Width * 2 / 3 + b - c), m + CSng(Length / 12), n + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, m + CSng(Length / 4), n + CSng(Width * 2 / 3 + b - c), m + CSng(Length / 4), n + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, m + CSng(Length / 48), n + CSng(Width / 4 - b), m + CSng(Length * 5 / 16), n + CSng(Width / 4 - b))
        g.DrawLine(Pens.White, m + CSng(Length / 48), n + CSng(Width / 4 - b - c), m + CSng(Length / 48), n + CSng(Width / 4 - b + c))
        g.DrawLine(Pens.White, m + CSng(Length / 16), n + CSng(Width / 4 - b - c), m + CSng(Length / 16), n + CSng(Width / 4 - b + c))
        g.DrawLine(Pens.White, m + CSng(Length * 13 / 48), n + CSng(Width / 4 - b - c), m + CSng(Length * 13 / 48), n + CSng(Width / 4 - b + c))
        g.DrawLine(Pens.White, m + CSng(Length * 5 / 16), n + CSng(Width / 4 - b - c), m + CSng(Length * 5 / 16), n + CSng(Width / 4 - b + c))
        ' Left of the left view, at Length/48 − b, ticks at Width/4, 7/24 and 7/12 mark the two
        ' segments labelled by sizes(4) and sizes(5).
        g.DrawLine(Pens.White, m + CSng(Length / 48 - b), n + CSng(Width / 4), m + CSng(Length / 48 - b), n + CSng(Width * 7 / 12))
        g.DrawLine(Pens.White, m + CSng(Length / 48 - b - c), n + CSng(Width / 4), m + CSng(Length / 48 - b + c), n + CSng(Width / 4))
        g.DrawLine(Pens.White, m + CSng(Length / 48 - b - c), n + CSng(Width * 7 / 24), m + CSng(Length / 48 - b + c), n + CSng(Width * 7 / 24))
        g.DrawLine(Pens.White, m + CSng(Length / 48 - b - c), n + CSng(Width * 7 / 12), m + CSng(Length / 48 - b + c), n + CSng(Width * 7 / 12))
        ' Left of the right view, at 2/3 of Length − b, ticks at 1/12, 5/36, 19/36 and 7/12 of
        ' Width mark the three segments labelled by sizes(7), sizes(8) and sizes(10).
        g.DrawLine(Pens.White, m + CSng(Length * 2 / 3 - b), n + CSng(Width / 12), m + CSng(Length * 2 / 3 - b), n + CSng(Width * 7 / 12))
        g.DrawLine(Pens.White, m + CSng(Length * 2 / 3 - b - c), n + CSng(Width / 12), m + CSng(Length * 2 / 3 - b + c), n + CSng(Width / 12))
        g.DrawLine(Pens.White, m + CSng(Length * 2 / 3 - b - c), n + CSng(Width * 5 / 36), m + CSng(Length * 2 / 3 - b + c), n + CSng(Width * 5 / 36))
        g.DrawLine(Pens.White, m + CSng(Length * 2 / 3 - b - c), n + CSng(Width * 19 / 36), m + CSng(Length * 2 / 3 - b + c), n + CSng(Width * 19 / 36))
        g.DrawLine(Pens.White, m + CSng(Length * 2 / 3 - b - c), n + CSng(Width * 7 / 12), m + CSng(Length * 2 / 3 - b + c), n + CSng(Width * 7 / 12))
        ' Right of the strip, b beyond Length, a dimension from Width/6 to Width/2 is labelled by
        ' sizes(6) at its midpoint, Width/3.
        g.DrawLine(Pens.White, m + CSng(Length + b), n + CSng(Width / 6), m + CSng(Length + b), n + CSng(Width / 2))
        g.DrawLine(Pens.White, m + CSng(Length + b - c), n + CSng(Width / 2), m + CSng(Length + b + c), n + CSng(Width / 2))
        g.DrawLine(Pens.White, m + CSng(Length + b - c), n + CSng(Width / 6), m + CSng(Length + b + c), n + CSng(Width / 6))
        ' Below the right view, a dimension spans 2/3 to 25/36 of Length, and sizes(9) is labelled
        ' there.
        g.DrawLine(Pens.White, m + CSng(Length * 2 / 3), n + CSng(Width * 7 / 12 + b), m + CSng(Length * 25 / 36), n + CSng(Width * 7 / 12 + b))
        g.DrawLine(Pens.White, m + CSng(Length * 2 / 3), n + CSng(Width * 7 / 12 + b - c), m + CSng(Length * 2 / 3), n + CSng(Width * 7 / 12 + b + c))
        g.DrawLine(Pens.White, m + CSng(Length * 25 / 36), n + CSng(Width * 7 / 12 + b - c), m + CSng(Length * 25 / 36), n + CSng(Width * 7 / 12 + b + c))

        ' f serves as both font size and text offset, and assigning to Integer rounds to even.
        ' Length 300 gives 12.5, which becomes 12, while Length 480 gives 20.
        Dim f As Integer = Length / 24
        ' The red section marks use a fixed 10-point font, which is disposed before the
        ' size-dependent font is created.
        Dim fnt10 As Drawing.Font = New Drawing.Font("宋体", 10)
        g.DrawString("1", fnt10, Brushes.Red, m + CSng(Length * 29 / 96) - 5, n + CSng(Width / 4 - b * 3 / 2))
        g.DrawString("1", fnt10, Brushes.Red, m + CSng(Length * 29 / 96) - 5, n + CSng(Width / 2 + b))
        g.DrawString("1-1", fnt10, Brushes.Red, m + CSng(Length * 13 / 18), n + CSng(Width * 7 / 12 + b))
        fnt10.Dispose()
        Dim fntF As Drawing.Font = New Drawing.Font("宋体", f)
        g.DrawString("窗洞", fntF, Brushes.White, m + CSng(Length / 6) - f - 2, n + CSng(Width * 5 / 8 - f / 2))
        g.DrawString("玻璃窗", fntF, Brushes.White, m + CSng(Length / 6 - f * 3 / 2) - 5, n + CSng(Width * 7 / 24) + 4)
        g.DrawString("侧板", fntF, Brushes.White, m + CSng(Length / 16 - f), n + CSng(Width / 2) - 5)
        g.DrawString("侧板", fntF, Brushes.White, m + CSng(Length * 13 / 48 - f * 2), n + CSng(Width / 2) - 5)
        g.DrawString("顶板", fntF, Brushes.White, m + CSng(Length * 5 / 6 - f * 2), n + CSng(Width / 12) - f)
        g.DrawString("底板", fntF, Brushes.White, m + CSng(Length * 5 / 6 - f * 2), n + CSng(Width * 7 / 12))
        g.DrawString("窗", fntF, Brushes.White, m + CSng(Length * 23 / 24 - f / 4), n + CSng(Width / 6) + f - 1)
        g.DrawString("洞", fntF, Brushes.White, m + CSng(Length * 23 / 24 - f / 4), n + CSng(Width / 2 - f * 2) + 1)
        g.DrawString("矩形飘窗（双侧板）", fntF, Brushes.White, m - f * 3, n - f * 2)
        fntF.Dispose()
        ' Each value sits near the midpoint of its dimension line. For example, sizes(5) at 7/16
        ' of Width is midway between 7/24 and 7/12, and sizes(9) at 49/72 of Length is midway
        ' between 2/3 and 25/36. The row order by id therefore decides which measurement each
        ' value labels.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(m + Length / 6 - 13), CInt(n + Width * 2 / 3 + b + 3))
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(m + Length * 29 / 96 - 7), CInt(n + Width / 4 - b + 2))
        g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(m + Length / 6 - 8), CInt(n + Width / 4 - b + 2))
        g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(m + Length / 24 - 4), CInt(n + Width / 4 - b + 2))
        g.DrawString(sizes(4), font, Brushes.LawnGreen, CInt(m + Length / 48 - b - 16), CInt(n + Width / 4 - 10))
        g.DrawString(sizes(5), font, Brushes.LawnGreen, CInt(m + Length / 48 - b - 16), CInt(n + Width * 7 / 16 - 5))
        g.DrawString(sizes(6), font, Brushes.LawnGreen, CInt(m + Length + b), CInt(n + Width / 3 - 4))
        g.DrawString(sizes(7), font, Brushes.LawnGreen, CInt(m + Length * 2 / 3 - b - 25), CInt(n + Width / 12))
        g.DrawString(sizes(8), font, Brushes.LawnGreen, CInt(m + Length * 2 / 3 - b - 25), CInt(n + Width / 3 - 4))
        g.DrawString(sizes(9), font, Brushes.LawnGreen, CInt(m + Length * 49 / 72 - 10), CInt(n + Width * 7 / 12 + b + 3))
        g.DrawString(sizes(10), font, Brushes.LawnGreen, CInt(m + Length * 2 / 3 - b - 25), CInt(n + Width * 5 / 9 - 4))
        ' Once g is disposed, a new Graphics must be assigned before the next drawing method runs.
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a Length × Width rectangle, a quarter-ellipse arc inside it, three lines that end
    ''' exactly on that arc, and thick circular markers.
    ''' </summary>
    Private Sub muqiang(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        Dim m As Single = CenterPt.X - Length / 2
        Dim n As Single = CenterPt.Y - Width / 2
        g.DrawRectangle(Pens.Yellow, m, n, CInt(Length), CInt(Width))
        ' The arc's bounding box gives it centre (m + Length/4, n) and semi-axes 7·Length/20 and
        ' Width. Sweeping 0° to 90° clockwise, it runs from (m + 6·Length/10, n) down to (m +
        ' Length/4, n + Width).
        g.DrawArc(Pens.Yellow, CInt(m - Length / 10), CInt(n - Width), CInt(Length * 7 / 10), CInt(Width * 2), 0, 90)
        ' At x = 3·Length/10 the offset from the arc's centre is Length/20, which is 1/7 of the
        ' horizontal semi-axis. So y = Width·√(1 − 1/49) = 4√3·Width/7, and the line stops on the
        ' arc.
        g.DrawLine(Pens.Yellow, m + CInt(Length * 6 / 20), n, m + CInt(Length * 6 / 20), n + CInt(Width * 4 * Sqrt(3) / 7))
        ' At y = 2·Width/3 the ellipse gives an x offset of 7·Length/20·√(1 − 4/9) =
        ' 7√5·Length/60, added to the centre's Length/4. The following line does the same at
        ' Width/3, giving 7√2·Length/30.
        g.DrawLine(Pens.Yellow, m, n + CInt(Width * 2 / 3), m + CInt(Length * 7 * Sqrt(5) / 60 + Length / 4), n + CInt(Width * 2 / 3))
        g.DrawLine(Pens.Yellow, m, n + CInt(Width / 3), m + CInt(Length * 7 * Sqrt(2) / 30 + Length / 4), n + CInt(Width / 3))
        ' d is Width/18 rounded to Integer and serves as both pen width and circle size. With
        ' Width 360, d = 20, each circle is 22 across, and it is inset 15 from the near cell edges
        ' and 15 from the far ones (37 − 22).
        Dim d As Integer = Width / 18
        Dim p As Pen = New Pen(Color.Yellow, d)
        ' Markers sit in a grid of cells 3/10 of Length wide and Width/3 high. The first twelve
        ' mark all four corners of each of the three cells in the left column.
        g.DrawEllipse(p, m + CInt(d * 3 / 4), n + CInt(d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(d * 3 / 4), n + CInt(Width / 3 - d * 7 / 4) - 2, d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 - d * 7 / 4) - 2, n + CInt(d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 - d * 7 / 4) - 2, n + CInt(Width / 3 - d * 7 / 4) - 2, d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(d * 3 / 4), n + CInt(Width / 3 + d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(d * 3 / 4), n + CInt(Width * 2 / 3 - d * 7 / 4) - 2, d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 - d * 7 / 4) - 2, n + CInt(Width / 3 + d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 - d * 7 / 4) - 2, n + CInt(Width * 2 / 3 - d * 7 / 4) - 2, d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(d * 3 / 4), n + CInt(Width * 2 / 3 + d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(d * 3 / 4), n + CInt(Width - d * 7 / 4) - 2, d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 - d * 7 / 4) - 2, n + CInt(Width * 2 / 3 + d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 - d * 7 / 4) - 2, n + CInt(Width - d * 7 / 4) - 2, d + 2, d + 2)

        ' The second column (3/10 to 6/10 of Length) gets all four corners in its top cell, only
        ' the two left corners in its middle cell, and only the top-left corner in its bottom
        ' cell.
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 + d * 3 / 4), n + CInt(d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 + d * 3 / 4), n + CInt(Width / 3 - d * 7 / 4) - 2, d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 6 / 10 - d * 7 / 4) - 2, n + CInt(d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 6 / 10 - d * 7 / 4) - 2, n + CInt(Width / 3 - d * 7 / 4) - 2, d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 + d * 3 / 4), n + CInt(Width / 3 + d * 3 / 4), d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 + d * 3 / 4), n + CInt(Width * 2 / 3 - d * 7 / 4) - 2, d + 2, d + 2)
        g.DrawEllipse(p, m + CInt(Length * 3 / 10 + d * 3 / 4), n + CInt(Width * 2 / 3 + d * 3 / 4), d + 2, d + 2)
        p.Dispose()
        g.Dispose()
    End Sub
    ''' <summary>
    ''' The yellow prism's front face is the Length/4 × Width/2 rectangle at the lower left, and its
    ''' top face slants up to the box top between 3/4 of Length and full Length. The orange-red
    ''' prism's front face, Length/16 × Width/4, sits just right of that one, and its top edge
    ''' reaches 17/16 of Length, past the box's right side.
    ''' </summary>
    Private Sub liangbaowen(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim m As Single = CenterPt.X - Length / 2
        Dim n As Single = CenterPt.Y - Width / 2
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, m, n + CSng(Width / 2), CInt(Length / 4), CInt(Width / 2))
        Dim p1 As PointF = New PointF(m, n + CSng(Width / 2))
        Dim p2 As PointF = New PointF(m + CSng(Length * 3 / 4), n)
        Dim p3 As PointF = New PointF(m + CSng(Length), n)
        Dim p4 As PointF = New PointF(m + CSng(Length / 4), n + CSng(Width / 2))
        g.DrawLines(Pens.Yellow, {p1, p2, p3, p4})
        g.DrawRectangle(Pens.OrangeRed, m + CSng(Length / 4), n + CSng(Width * 3 / 4), CInt(Length / 16), CInt(Width / 4))
        Dim p5 As PointF = New PointF(m + CSng(Length / 4), n + CSng(Width * 3 / 4))
        Dim p6 As PointF = New PointF(m + CSng(Length), n + CSng(Width / 4))
        Dim p7 As PointF = New PointF(m + CSng(Length * 17 / 16), n + CSng(Width / 4))
        Dim p8 As PointF = New PointF(m + CSng(Length * 5 / 16), n + CSng(Width * 3 / 4))
        g.DrawLines(Pens.OrangeRed, {p5, p6, p7, p8})
        ' The yellow back edge stops at Width/4, where the orange-red top face meets it.
        g.DrawLine(Pens.Yellow, m + CSng(Length), n, m + CSng(Length), n + CSng(Width / 4))
        ' These last two lines are the orange-red back edge and the receding bottom edge, which
        ' returns to the front rectangle's lower-right corner at (5/16 of Length, Width).
        g.DrawLine(Pens.OrangeRed, m + CSng(Length * 17 / 16), n + CSng(Width / 4), m + CSng(Length * 17 / 16), n + CSng(Width / 2))
        g.DrawLine(Pens.OrangeRed, m + CSng(Length * 17 / 16), n + CSng(Width / 2), m + CSng(Length * 5 / 16), n + CSng(Width))
    End Sub
    ''' <summary>
    ''' Uses the same construction as liangbaowen with other proportions. The yellow front face is
    ''' Length/2 × 3/4 of Width with its top receding to Width/8. The orange-red front face is
    ''' Length/8 × 3/8 of Width, and its back reaches 9/8 of Length.
    ''' </summary>
    Private Sub zhubaowen(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim m As Single = CenterPt.X - Length / 2
        Dim n As Single = CenterPt.Y - Width / 2
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, m + CSng(Length / 4), n + CSng(Width / 4), CInt(Length / 2), CInt(Width * 3 / 4))
        Dim p1 As PointF = New PointF(m + CSng(Length / 4), n + CSng(Width / 4))
        Dim p2 As PointF = New PointF(m + CSng(Length / 2), n + CSng(Width / 8))
        Dim p3 As PointF = New PointF(m + CSng(Length), n + CSng(Width / 8))
        Dim p4 As PointF = New PointF(m + CSng(Length * 3 / 4), n + CSng(Width / 4))
        g.DrawLines(Pens.Yellow, {p1, p2, p3, p4})
        g.DrawRectangle(Pens.OrangeRed, m + CSng(Length * 3 / 4), n + CSng(Width * 5 / 8), CInt(Length / 8), CInt(Width * 3 / 8))
        Dim p5 As PointF = New PointF(m + CSng(Length * 3 / 4), n + CSng(Width * 5 / 8))
        Dim p6 As PointF = New PointF(m + CSng(Length), n + CSng(Width / 2))
        Dim p7 As PointF = New PointF(m + CSng(Length * 9 / 8), n + CSng(Width / 2))
        Dim p8 As PointF = New PointF(m + CSng(Length * 7 / 8), n + CSng(Width * 5 / 8))
        g.DrawLines(Pens.OrangeRed, {p5, p6, p7, p8})
        ' The yellow back edge stops at Width/2, where the orange-red top face begins.
        g.DrawLine(Pens.Yellow, m + CSng(Length), n + CSng(Width / 8), m + CSng(Length), n + CSng(Width / 2))
        g.DrawLine(Pens.OrangeRed, m + CSng(Length * 9 / 8), n + CSng(Width / 2), m + CSng(Length * 9 / 8), n + CSng(Width * 7 / 8))
        ' The bottom edge runs from the back corner (9/8, 7/8) to the front rectangle's
        ' lower-right corner (7/8 of Length, Width).
        g.DrawLine(Pens.OrangeRed, m + CSng(Length * 9 / 8), n + CSng(Width * 7 / 8), m + CSng(Length * 7 / 8), n + CSng(Width))
    End Sub
End Class
