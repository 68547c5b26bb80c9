' Draws a set of schematic figures with g, each routine taking the same parameter list: a panel,
' an id, a Length and Width, a sizes array and a collection. Every routine empties the panel's
' controls and computes a top-left corner (x, y) so that the Length×Width figure is centered. It
' then draws edges as fixed fractions of Length and Width. MLC123 and MLC124 center on the panel's
' own size and place one text box per dimension line, reading sizes in order and appending the
' boxes to textCol. The other routines center on CenterPt, only draw, and leave textCol as it was.
Imports System.Drawing
Imports System.Drawing.Image
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports System.Data.OleDb
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient
Imports System.Math
Imports System.Windows.Forms
Imports SqlDB.SqlHelper
Imports SqlDB.DBSetup

Imports CadLib


Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Draws a stepped outline from two rectangles. The left half of the length is drawn at half
    ''' the width, against the top edge, and the right half at full width. It then adds four
    ''' dimension lines, each with a text box: bottom-left, bottom-right, right-lower and
    ''' right-upper. sizes needs at least four entries. Example: a 400×300 panel with Length 200 and
    ''' Width 100 gives x=100 and y=100, a 100×50 and a 100×100 rectangle, bottom dimension lines at
    ''' y=220 and the side ones at x=320.
    ''' </summary>
    Private Sub MLC123(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim pen1 As Pen
        Dim n As Integer
        Dim p2 As PointF
        Dim pt0, pt1 As PointF
        Dim center As PointF
        Dim obj As TextBox = Nothing
        pen1 = New Pen(Color.LawnGreen, 5)
        p2 = New PointF
        n = 0
        '计算中心点坐标
        Dim x As Single = CSng(pnlshow.Size.Width - Length) / 2
        Dim y As Single = CSng(pnlshow.Size.Height - Width) / 2
        ' The panel's controls are emptied before any box is added, so boxes from an earlier
        ' figure do not stay next to these; doing it after the adds would remove the new boxes
        ' too.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, x, y, CSng(Length / 2), CSng(Width / 2))
        g.DrawRectangle(Pens.Yellow, x + CSng(Length / 2), y, CSng(Length / 2), CSng(Width))
        ' Dimension lines sit 20 units outside the shape. DrawBZLine gets False at both ends of
        ' the horizontal lines and True at both ends of the vertical ones.
        pt0 = New PointF(x + Length / 2, y + Width + 20)
        pt1 = New PointF(x, y + Width + 20)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, False)
        DrawBZLine(pt1, False)
        n = 0
        ' Box number n+1 shows sizes(n). Because textCol is a one-based Collection, the boxes
        ' added here follow the order of sizes.
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        ' The midpoint from GetTextPt is Single, and it is converted to whole pixels for the
        ' control's location.
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        pt0 = New PointF(x + Length / 2, y + Width + 20)
        pt1 = New PointF(x + Length, y + Width + 20)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, False)
        DrawBZLine(pt1, False)
        n = 1
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        ' The right side is split at y+Width/2, the height of the step, so the lower and upper
        ' parts are dimensioned separately.
        pt0 = New PointF(x + Length + 20, y + Width)
        pt1 = New PointF(x + Length + 20, y + Width / 2)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, True)
        DrawBZLine(pt1, True)
        n = 2
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        pt0 = New PointF(x + Length + 20, y)
        pt1 = New PointF(x + Length + 20, y + Width / 2)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, True)
        DrawBZLine(pt1, True)
        n = 3
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        pen1.Dispose()
    End Sub
    ''' <summary>
    ''' Same scheme as MLC123 with three columns of Length/3. The outer two are half the width and
    ''' against the top edge, and the middle one is full width. This gives three bottom dimension
    ''' lines and two side ones, so sizes needs at least five entries. Example: Length 300 puts the
    ''' column breaks at x+100 and x+200.
    ''' </summary>
    Private Sub MLC124(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim pen1 As Pen
        Dim n As Integer
        Dim p2 As PointF
        Dim pt0, pt1 As PointF
        Dim center As PointF
        Dim obj As TextBox = Nothing
        pen1 = New Pen(Color.LawnGreen, 5)
        p2 = New PointF
        n = 0
        '计算中心点坐标
        Dim x As Single = CSng(pnlshow.Size.Width - Length) / 2
        Dim y As Single = CSng(pnlshow.Size.Height - Width) / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, x, y, CSng(Length / 3), CSng(Width / 2))
        g.DrawRectangle(Pens.Yellow, x + CSng(Length / 3), y, CSng(Length / 3), CSng(Width))
        g.DrawRectangle(Pens.Yellow, x + CSng(Length / 3 * 2), y, CSng(Length / 3), CSng(Width / 2))
        ' The bottom dimension lines run left to right across the three columns, so sizes(0) to
        ' sizes(2) label the left, middle and right column widths.
        pt0 = New PointF(x + Length / 3, y + Width + 20)
        pt1 = New PointF(x, y + Width + 20)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, False)
        DrawBZLine(pt1, False)
        n = 0
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        pt0 = New PointF(x + Length / 3, y + Width + 20)
        pt1 = New PointF(x + Length / 3 * 2, y + Width + 20)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, False)
        DrawBZLine(pt1, False)
        n = 1
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        pt0 = New PointF(x + Length / 3 * 2, y + Width + 20)
        pt1 = New PointF(x + Length, y + Width + 20)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, False)
        DrawBZLine(pt1, False)
        n = 2
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        ' The side lines use the same half-width split as MLC123, and sizes(3) and sizes(4) label
        ' the lower and upper halves.
        pt0 = New PointF(x + Length + 20, y + Width)
        pt1 = New PointF(x + Length + 20, y + Width / 2)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, True)
        DrawBZLine(pt1, True)
        n = 3
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        pt0 = New PointF(x + Length + 20, y)
        pt1 = New PointF(x + Length + 20, y + Width / 2)
        g.DrawLine(Pens.White, pt0.X, pt0.Y, pt1.X, pt1.Y)
        DrawBZLine(pt0, True)
        DrawBZLine(pt1, True)
        n = 4
        obj = GetTextBox(n + 1, sizes(n))
        center = GetTextPt(pt0, pt1)
        obj.Location = New Point(center.X, center.Y)
        pnlshow.Controls.Add(obj)
        textCol.Add(obj)
        pen1.Dispose()
    End Sub


    ''' <summary>
    ''' Draws a box seen at an angle and labels its lower face. The lower face is a diamond with
    ''' vertices at the left (y+3W/4), bottom (y+W), right and top (y+W/2). The upper diamond runs
    ''' from (x, y+W/4) through (x+L/2, y) to (x+L, y+W/4) and closes at (x+L/2, y+W/2). Three
    ''' verticals join the two diamonds.
    ''' </summary>
    Private Sub jianzhuArea(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim p5 As PointF()
        Dim p0, p1, p2, p3 As PointF
        Dim x As Single = CSng(CenterPt.X - Length / 2)
        Dim y As Single = CSng(CenterPt.Y - Width / 2)
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim pen1 = New Pen(Color.White, 5)
        Dim pen2 = New Pen(Color.White, 3)
        p0 = New PointF(x, y + CSng(Width * 3 / 4))
        p1 = New PointF(x + CSng(Length / 2), y + CSng(Width))
        p2 = New PointF(x + CSng(Length), y + CSng(Width * 3 / 4))
        p3 = New PointF(x + CSng(Length / 2), y + CSng(Width / 2))
        p5 = New PointF(3) {p0, p1, p2, p3}
        g.DrawPolygon(pen1, p5)
        g.DrawLine(pen1, x, y + CSng(Width / 4), x, y + CSng(Width * 3 / 4))
        g.DrawLine(pen1, x + CSng(Length / 2), y, x + CSng(Length / 2), y + CSng(Width / 2))
        g.DrawLine(pen1, x + CSng(Length), y + CSng(Width / 4), x + CSng(Length), y + CSng(Width * 3 / 4))
        g.DrawLine(pen1, x, y + CSng(Width / 4), x + CSng(Length / 2), y)
        g.DrawLine(pen1, x + CSng(Length / 2), y, x + CSng(Length), y + CSng(Width / 4))
        ' The 3-pixel pen draws a smaller three-sided frame between 3L/16 and 5L/16, with a
        ' slanted top. The 5-pixel pen then draws a four-sided frame between 2L/3 and 5L/6 whose
        ' top and bottom follow the slope of the right face.
        g.DrawLine(pen2, x + CSng(Length * 3 / 16), y + CSng(Width * 21 / 32), x + CSng(Length * 3 / 16), y + CSng(Width * 5 / 16))
        g.DrawLine(pen2, x + CSng(Length * 5 / 16), y + CSng(Width * 19 / 32), x + CSng(Length * 5 / 16), y + CSng(Width * 4 / 16))
        g.DrawLine(pen2, x + CSng(Length * 3 / 16), y + CSng(Width * 5 / 16), x + CSng(Length * 5 / 16), y + CSng(Width * 4 / 16))
        g.DrawLine(pen1, x + CSng(Length * 2 / 3), y + CSng(Width / 4), x + CSng(Length * 2 / 3), y + CSng(Width * 5 / 12))
        g.DrawLine(pen1, x + CSng(Length * 3 / 4), y + CSng(Width * 7 / 24), x + CSng(Length * 3 / 4), y + CSng(Width * 11 / 24))
        g.DrawLine(pen1, x + CSng(Length * 5 / 6), y + CSng(Width / 3), x + CSng(Length * 5 / 6), y + CSng(Width / 2))
        g.DrawLine(pen1, x + CSng(Length * 2 / 3), y + CSng(Width / 4), x + CSng(Length * 5 / 6), y + CSng(Width / 3))
        g.DrawLine(pen1, x + CSng(Length * 2 / 3), y + CSng(Width * 5 / 12), x + CSng(Length * 5 / 6), y + CSng(Width / 2))
        ' Only the pens created here are disposed, and only after their last use. The lines that
        ' follow use the shared stock pen Pens.White, which is not disposed.
        pen1.Dispose()
        pen2.Dispose()
        ' These two thin lines close the upper diamond at its bottom vertex, whose two upper edges
        ' were drawn thick above.
        g.DrawLine(Pens.White, x, y + CSng(Width / 4), x + CSng(Length / 2), y + CSng(Width / 2))
        g.DrawLine(Pens.White, x + CSng(Length), y + CSng(Width / 4), x + CSng(Length / 2), y + CSng(Width / 2))
        ' Hatches the upper diamond into a five-by-five grid. Each line starts on one edge at a
        ' fifth step and runs parallel to the opposite pair of edges. For example, the first line
        ' starts at (L/10, W/5), which is one fifth along the edge from (0, W/4) to (L/2, 0), and
        ' moves by (L/2, W/4).
        g.DrawLine(Pens.White, x + CSng(Length / 10), y + CSng(Width / 5), x + CSng(Length * 3 / 5), y + CSng(Width * 9 / 20))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 10), y + CSng(Width * 3 / 20), x + CSng(Length * 7 / 10), y + CSng(Width * 8 / 20))
        g.DrawLine(Pens.White, x + CSng(Length * 3 / 10), y + CSng(Width / 10), x + CSng(Length * 8 / 10), y + CSng(Width * 7 / 20))
        g.DrawLine(Pens.White, x + CSng(Length * 4 / 10), y + CSng(Width / 20), x + CSng(Length * 9 / 10), y + CSng(Width * 6 / 20))
        g.DrawLine(Pens.White, x + CSng(Length / 10), y + CSng(Width * 6 / 20), x + CSng(Length * 3 / 5), y + CSng(Width / 20))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 10), y + CSng(Width * 7 / 20), x + CSng(Length * 7 / 10), y + CSng(Width / 10))
        g.DrawLine(Pens.White, x + CSng(Length * 3 / 10), y + CSng(Width * 8 / 20), x + CSng(Length * 8 / 10), y + CSng(Width * 3 / 20))
        g.DrawLine(Pens.White, x + CSng(Length * 4 / 10), y + CSng(Width * 9 / 20), x + CSng(Length * 9 / 10), y + CSng(Width / 5))

        ' The label size scales with the width: Width 160 gives high=10 and a 15-point font. The
        ' text starts 45 units left of the center line and is vertically centered on y+3W/4. A
        ' width under 16 rounds high to 0, which is lifted to 1.
        Dim high As Integer = CInt(Width / 16)
        If high < 1 Then high = 1
        Using labelFont As New Font("宋体", CSng(high + 5))
            g.DrawString("建筑面积", labelFont, Brushes.LawnGreen, x + CSng(Length / 2) - 3 * (high + 5), y + CSng(Width * 3 / 4 - (high + 5) / 2))
        End Using
    End Sub
    ''' <summary>
    ''' Draws a slab outline in yellow: a front rectangle of L/4×W/2 in the lower-left and a slanted
    ''' top face from (x, y+W/2) to the top edge between 3L/4 and L. A filled orange-red band is
    ''' drawn alongside it.
    ''' </summary>
    Private Sub liangcezhuangshi(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim p0, p1, p2, p3 As PointF
        Dim p5 As PointF()
        Dim p6, p7, p8, p9 As PointF
        Dim p10 As PointF()
        Dim x As Single = CSng(CenterPt.X - Length / 2)
        Dim y As Single = CSng(CenterPt.Y - Width / 2)
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        ' Width and height are rounded with CInt while x and y stay Single, so this rectangle can
        ' differ by up to half a unit from the slanted lines.
        g.DrawRectangle(Pens.Yellow, x, y + CSng(Width / 2), CInt(Length / 4), CInt(Width / 2))

        p0 = New PointF(x, y + CSng(Width / 2))
        p1 = New PointF(x + CSng(Length * 3 / 4), y)
        p2 = New PointF(x + CSng(Length), y)
        p3 = New PointF(x + CSng(Length / 4), y + CSng(Width / 2))
        p5 = New PointF(3) {p0, p1, p2, p3}
        g.DrawLines(Pens.Yellow, p5)

        ' The short orange-red ticks join the yellow front corners to the band, which starts L/20
        ' further right.
        g.DrawLine(Pens.OrangeRed, x + CSng(Length / 4), y + CSng(Width / 2), x + CSng(Length * 3 / 10), y + CSng(Width / 2))
        g.DrawLine(Pens.OrangeRed, x + CSng(Length / 4), y + CSng(Width), x + CSng(Length * 3 / 10), y + CSng(Width))
        g.DrawLine(Pens.OrangeRed, x + CSng(Length), y, x + CSng(Length * 21 / 20), y)


        ' The band's two long edges run parallel to the yellow slope. It reaches x+21L/20, so it
        ' extends L/20 past the nominal Length; with Length 200 it ends at x+210.
        p6 = New PointF(x + CSng(Length * 3 / 10), y + CSng(Width / 2))
        p7 = New PointF(x + CSng(Length * 21 / 20), y)
        p8 = New PointF(x + CSng(Length * 21 / 20), y + CSng(Width / 2))
        p9 = New PointF(x + CSng(Length * 3 / 10), y + CSng(Width))
        p10 = New PointF(3) {p6, p7, p8, p9}
        g.FillPolygon(Brushes.OrangeRed, p10)
    End Sub
    ''' <summary>
    ''' Draws a wall rectangle whose lower-left area is cut by a quarter ellipse and laid in courses
    ''' with staggered joints. To its right it draws a white frame with two uprights and crossing
    ''' braces.
    ''' </summary>
    Private Sub waiqiangjiaoshoujia(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        b = a / 5
        Dim p0, p1, p2, p3, p4, p5, p6, p7 As PointF
        Dim p8, p9 As PointF()
        Dim _r As Integer = CInt(Length / 20)
        Dim x As Single = CSng(CenterPt.X - Length / 2)
        Dim y As Single = CSng(CenterPt.Y - Width / 2)
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, x, y, CInt(Length), CInt(Width))
        ' The bounding box puts the ellipse center at (x+L/4, y) with semi-axes 7L/20 and W.
        ' Sweeping 0 to 90 degrees draws the quarter from (x+3L/5, y) down to (x+L/4, y+W).
        g.DrawArc(Pens.Yellow, CInt(x + Length / 4 - Length * 7 / 20), CInt(y - Width), CInt(Length * 7 / 10), CInt(Width * 2), 0, 90)
        ' Each course line stops on the ellipse. At a drop of W/4 the ellipse half-width is
        ' 7L/20·√(1−1/16) = 7√15/80·L. For W/2 and 3W/4 the same formula gives 7√3/40·L and
        ' 7√7/80·L.
        g.DrawLine(Pens.Yellow, x, y + CSng(Width / 4), x + CSng(7 * Sqrt(15) / 80 * Length + Length / 4), y + CSng(Width / 4))
        g.DrawLine(Pens.Yellow, x, y + CSng(Width / 2), x + CSng(7 * Sqrt(3) / 40 * Length + Length / 4), y + CSng(Width / 2))
        g.DrawLine(Pens.Yellow, x, y + CSng(Width * 3 / 4), x + CSng(7 * Sqrt(7) / 80 * Length + Length / 4), y + CSng(Width * 3 / 4))
        ' The joints alternate by course: one at 3L/10 in the first and third courses, and two at
        ' 3L/20 and 9L/20 in the second and fourth.
        g.DrawLine(Pens.Yellow, x + CSng(Length * 3 / 10), y, x + CSng(Length * 3 / 10), y + CSng(Width / 4))
        g.DrawLine(Pens.Yellow, x + CSng(Length * 3 / 20), y + CSng(Width / 4), x + CSng(Length * 3 / 20), y + CSng(Width / 2))
        g.DrawLine(Pens.Yellow, x + CSng(Length * 9 / 20), y + CSng(Width / 4), x + CSng(Length * 9 / 20), y + CSng(Width / 2))
        g.DrawLine(Pens.Yellow, x + CSng(Length * 3 / 10), y + CSng(Width / 2), x + CSng(Length * 3 / 10), y + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, x + CSng(Length * 3 / 20), y + CSng(Width * 3 / 4), x + CSng(Length * 3 / 20), y + CSng(Width))
        ' The last joint stops on the ellipse. At x+9L/20 the offset from the center is L/5, which
        ' is 4/7 of the semi-axis, so the depth is W·√(1−16/49) = √33/7·W.
        g.DrawLine(Pens.Yellow, x + CSng(Length * 9 / 20), y + CSng(Width * 3 / 4), x + CSng(Length * 9 / 20), y + CSng(Sqrt(33) / 7 * Width))

        Dim mPen = New Pen(Color.White, 2)
        ' The base lies at y+6W/5, and the uprights at 5L/8 and 7L/8 rise to y−W/5. The frame
        ' therefore extends a fifth of the width beyond the rectangle at both top and bottom.
        g.DrawLine(mPen, x + CSng(Length / 2), y + CSng(Width * 6 / 5), x + CSng(Length), y + CSng(Width * 6 / 5))
        g.DrawLine(mPen, x + CSng(Length * 5 / 8), y + CSng(Width * 6 / 5), x + CSng(Length * 5 / 8), y - CSng(Width / 5))
        g.DrawLine(mPen, x + CSng(Length * 7 / 8), y + CSng(Width * 6 / 5), x + CSng(Length * 7 / 8), y - CSng(Width / 5))


        p0 = New PointF(x + CSng(Length * 5 / 8), y + CSng(Width * 2 / 25))
        p1 = New PointF(x + CSng(Length * 5 / 8), y + CSng(Width * 9 / 25))
        p2 = New PointF(x + CSng(Length * 5 / 8), y + CSng(Width * 16 / 25))
        p3 = New PointF(x + CSng(Length * 5 / 8), y + CSng(Width * 23 / 25))

        p4 = New PointF(x + CSng(Length * 7 / 8), y + CSng(Width * 2 / 25))
        p5 = New PointF(x + CSng(Length * 7 / 8), y + CSng(Width * 9 / 25))
        p6 = New PointF(x + CSng(Length * 7 / 8), y + CSng(Width * 16 / 25))
        p7 = New PointF(x + CSng(Length * 7 / 8), y + CSng(Width * 23 / 25))

        ' Both polylines step between the uprights at heights 2/25, 9/25, 16/25 and 23/25 of the
        ' width, in opposite phases. Together they form three X braces.
        p8 = New PointF(3) {p0, p5, p2, p7}
        p9 = New PointF(3) {p4, p1, p6, p3}
        g.DrawLines(mPen, p8)
        g.DrawLines(mPen, p9)
        mPen.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a diamond through the midpoints of the Length×Width box. Two pairs of lines divide it
    ''' into a three-by-three grid.
    ''' </summary>
    Private Sub pinzhengchangdi(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        b = a / 5
        Dim p0, p1, p2, p3 As PointF
        Dim p8 As PointF()
        Dim _r As Integer = CInt(Length / 20)
        Dim x As Single = CSng(CenterPt.X - Length / 2)
        Dim y As Single = CSng(CenterPt.Y - Width / 2)
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()

        p0 = New PointF(x + CSng(Length / 2), y)
        p1 = New PointF(x, y + CSng(Width / 2))
        p2 = New PointF(x + CSng(Length / 2), y + CSng(Width))
        p3 = New PointF(x + CSng(Length), y + CSng(Width / 2))
        p8 = New PointF(3) {p0, p1, p2, p3}
        Dim mPen = New Pen(Color.White, 2)
        g.DrawPolygon(mPen, p8)
        mPen.Dispose()
        ' Each line starts one third along one edge and ends one third along the opposite edge.
        ' For example, (L/6, W/3) lies on the edge from (0, W/2) to (L/2, 0), and (2L/3, 5W/6)
        ' lies on the edge from (L/2, W) to (L, W/2).
        g.DrawLine(Pens.White, x + CSng(Length / 6), y + CSng(Width / 3), x + CSng(Length * 2 / 3), y + CSng(Width * 5 / 6))
        g.DrawLine(Pens.White, x + CSng(Length / 3), y + CSng(Width / 6), x + CSng(Length * 5 / 6), y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3), y + CSng(Width / 6), x + CSng(Length / 6), y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, x + CSng(Length * 5 / 6), y + CSng(Width / 3), x + CSng(Length / 3), y + CSng(Width * 5 / 6))
    End Sub
    ''' <summary>
    ''' Uses the same yellow slab outline as liangcezhuangshi. On top of it, it draws an orange-red
    ''' layer of horizontal thickness L/16 along the lower part of the slanted face, shown as a
    ''' small prism.
    ''' </summary>
    Private Sub liangbaowen(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim p0, p1, p2, p3 As PointF
        Dim p5 As PointF()
        Dim p6, p7, p8, p9 As PointF
        Dim p10 As PointF()
        Dim x As Single = CSng(CenterPt.X - Length / 2)
        Dim y As Single = CSng(CenterPt.Y - Width / 2)
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, x, y + CSng(Width / 2), CInt(Length / 4), CInt(Width / 2))

        p0 = New PointF(x, y + CSng(Width / 2))
        p1 = New PointF(x + CSng(Length * 3 / 4), y)
        p2 = New PointF(x + CSng(Length), y)
        p3 = New PointF(x + CSng(Length / 4), y + CSng(Width / 2))
        p5 = New PointF(3) {p0, p1, p2, p3}
        g.DrawLines(Pens.Yellow, p5)

        ' The front end of the layer is L/16 wide and covers the lowest quarter of the width, from
        ' y+3W/4 to y+W.
        g.DrawRectangle(Pens.OrangeRed, x + CSng(Length / 4), y + CSng(Width * 3 / 4), CInt(Length / 16), CInt(Width / 4))

        ' The top face of the layer, from (L/4, 3W/4) to (L, W/4) and on to (17L/16, W/4), runs
        ' parallel to the yellow slope from (x, y+W/2) to (3L/4, y).
        p6 = New PointF(x + CSng(Length / 4), y + CSng(Width * 3 / 4))
        p7 = New PointF(x + CSng(Length), y + CSng(Width / 4))
        p8 = New PointF(x + CSng(Length * 17 / 16), y + CSng(Width / 4))
        p9 = New PointF(x + CSng(Length * 5 / 16), y + CSng(Width * 3 / 4))
        p10 = New PointF(3) {p6, p7, p8, p9}
        g.DrawLines(Pens.OrangeRed, p10)

        g.DrawLine(Pens.Yellow, x + CSng(Length), y, x + CSng(Length), y + CSng(Width / 4))
        ' The far end of the layer drops a quarter of the width at 17L/16. Its lower edge returns
        ' parallel to the slope to (5L/16, W), closing the prism L/16 beyond the nominal Length.
        g.DrawLine(Pens.OrangeRed, x + CSng(Length * 17 / 16), y + CSng(Width / 4), x + CSng(Length * 17 / 16), y + CSng(Width / 2))
        g.DrawLine(Pens.OrangeRed, x + CSng(Length * 17 / 16), y + CSng(Width / 2), x + CSng(Length * 5 / 16), y + CSng(Width))

    End Sub
End Class
