' Draws schematic preview figures onto the shared graphics surface g, one private routine per
' figure, each placed around CenterPt and scaled from the Length and Width passed in. Every
' routine first empties the panel of its child controls, then draws outlines and leader lines with
' pens it creates and disposes itself. Most then write text labels in a font sized as a fixed
' fraction of Length. Only tiaoxing puts controls back: five borderless textboxes holding the
' values from sizes, placed beside the dimension lines it draws and also appended to textCol.
Imports System.Drawing
Imports System.Windows.Forms
Imports CadLib


Partial Public Class FuncGraphyClass


#Region "8 tiaoxing-1"

#End Region


    ''' <summary>
    ''' Draws an isometric box: a diamond base face, vertical edges at left, centre and right, and
    ''' two top edges meeting at the centre top point. It adds an open frame on the left face, a
    ''' closed frame on the right face and a label near the base; both pens are white and differ
    ''' only in width.
    ''' </summary>
    Private Sub fangjian2(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, sizes As Integer(), ByRef textCol As Collection)


        Dim points() As PointF

        Dim font1size As Integer

        ' x,y is the top-left of a Length by Width area centred on CenterPt; e.g. CenterPt
        ' (200,150), Length 200, Width 160 gives x=100, y=70.
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ' Panel children are removed before drawing so textboxes that tiaoxing added for an
        ' earlier figure do not stay over this one.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim bluepen As New Pen(Color.White, 5)
        Dim whitepen As New Pen(Color.White, 3)
        Dim pt1, pt2, pt3, pt4 As PointF

        ' Base diamond: left and right corners at three quarters of Width, bottom corner at full
        ' Width and back corner at half Width.
        pt1 = New PointF(x, y + (Width * 3 / 4))
        pt2 = New PointF(x + (Length / 2), y + (Width))
        pt3 = New PointF(x + Length, y + (Width * 3 / 4))
        pt4 = New PointF(x + (Length / 2), y + (Width / 2))

        points = New PointF() {pt1, pt2, pt3, pt4}
        g.DrawPolygon(bluepen, points)

        ' Side verticals run from Width/4 to 3/4 and the centre one from 0 to Width/2, joining the
        ' diamond corners to the top edges.
        g.DrawLine(bluepen, x, y + (Width / 4), x, y + (Width * 3 / 4))
        g.DrawLine(bluepen, x + (Length / 2), y, x + (Length / 2), y + (Width / 2))
        g.DrawLine(bluepen, x + Length, y + (Width / 4), x + Length, y + (Width * 3 / 4))
        g.DrawLine(bluepen, x, y + (Width / 4), x + (Length / 2), y)
        g.DrawLine(bluepen, x + (Length / 2), y, x + Length, y + (Width / 4))


        ' Three sides of a slanted frame on the left face, open at the bottom; the right vertical
        ' is shorter and higher than the left.
        g.DrawLine(whitepen, x + (Length * 3 / 16), y + (Width * 21 / 32), x + (Length * 3 / 16), y + (Width * 5 / 16))
        g.DrawLine(whitepen, x + (Length * 5 / 16), y + (Width * 19 / 32), x + (Length * 5 / 16), y + (Width * 4 / 16))
        g.DrawLine(whitepen, x + (Length * 3 / 16), y + (Width * 5 / 16), x + (Length * 5 / 16), y + (Width * 4 / 16))


        ' Closed frame on the right face; its top and bottom edges each drop Width/12 across
        ' Length/6, following the face's slope.
        g.DrawLine(bluepen, x + (Length * 2 / 3), y + (Width / 4), x + (Length * 2 / 3), y + (Width * 5 / 12))
        g.DrawLine(bluepen, x + (Length * 3 / 4), y + (Width * 7 / 24), x + (Length * 3 / 4), y + (Width * 11 / 24))
        g.DrawLine(bluepen, x + (Length * 5 / 6), y + (Width / 3), x + (Length * 5 / 6), y + (Width / 2))
        g.DrawLine(bluepen, x + (Length * 2 / 3), y + (Width / 4), x + (Length * 5 / 6), y + (Width / 3))
        g.DrawLine(bluepen, x + (Length * 2 / 3), y + (Width * 5 / 12), x + (Length * 5 / 6), y + (Width / 2))

        ' Pens are released before the text step, which uses a stock brush that is not disposed.
        bluepen.Dispose()
        whitepen.Dispose()
        ' Assigning to Integer rounds Length/20, e.g. Length 200 gives size 10; Length must be
        ' large enough for this to round to at least 1, as Font rejects a size of zero.
        font1size = Length / 20
        Using font1 As New Font("宋体", font1size)
            ' The label starts two font sizes left of the centre line and 6 pixels above the front
            ' corner at three quarters of Width.
            g.DrawString("楼地面", font1, Brushes.Orange, x + (Length / 2 - font1size * 2), y + (Width * 3 / 4 - 6))
        End Using

    End Sub


    ''' <summary>
    ''' Draws a stepped wall profile as one eight-point outline with a frame on its lower right
    ''' part, then leader lines and labels whose set depends on graphyid.
    ''' </summary>
    Private Sub qiang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, sizes As Integer(), ByRef textCol As Collection)

        Dim points1() As PointF

        Dim points2() As PointF
        Dim font1size As Integer

        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim bluepen As New Pen(Color.White, 5)
        Dim whitepen As New Pen(Color.White, 3)
        Dim pt1, pt2, pt3, pt4, pt5, pt6, pt7, p4, p5, p6, p7 As PointF

        ' Every sloped edge of the outline falls 3/4 of Width per Length; e.g. pt4 to pt5 drops
        ' 37/96 - 28/96 = 9/96 of Width over Length/8, and p4 to pt1 drops Width/2 over 2/3 of
        ' Length.
        pt1 = New PointF(x + (Length / 3), y)
        pt2 = New PointF(x + (Length / 3), y + (Width / 2))
        pt3 = New PointF(x + (Length / 2), y + (Width * 5 / 8))
        pt4 = New PointF(x + (Length / 2), y + (Width * 7 / 24))
        pt5 = New PointF(x + (Length * 5 / 8), y + (Width * 37 / 96))
        pt6 = New PointF(x + (Length * 5 / 8), y + (Width * 23 / 32))
        pt7 = New PointF(x + Length, y + Width)
        p4 = New PointF(x + Length, y + (Width / 2))

        points1 = New PointF() {pt1, pt2, pt3, pt4, pt5, pt6, pt7, p4}
        g.DrawPolygon(bluepen, points1)


        ' p4 is reused as the frame's fourth corner; the outer polygon has already been drawn with
        ' its earlier value.
        p5 = New PointF(x + (Length * 3 / 4), y + (Width * 5 / 8))
        p6 = New PointF(x + (Length * 3 / 4), y + (Width * 11 / 24))
        p7 = New PointF(x + (Length * 7 / 8), y + (Width * 53 / 96))
        p4 = New PointF(x + (Length * 7 / 8), y + (Width * 23 / 32))
        points2 = New PointF() {p5, p6, p7, p4}
        g.DrawPolygon(whitepen, points2)

        ' The divider at 13/16 of Length ends exactly on the frame's sloped edges: 43/64 is the
        ' midpoint of 23/32 and 5/8, and 97/192 the midpoint of 11/24 and 53/96.
        g.DrawLine(whitepen, x + (Length * 13 / 16), y + (Width * 43 / 64), x + (Length * 13 / 16), y + (Width * 97 / 192))
        ' Two thin lines with the same 3/4 slope cross the left and right parts of the outline.
        g.DrawLine(Pens.White, x + (Length * 1 / 3), y + (Width * 1 / 3), x + (Length * 1 / 2), y + (Width * 11 / 24))
        g.DrawLine(Pens.White, x + (Length * 5 / 8), y + (Width * 53 / 96), x + Length, y + (Width * 5 / 6))

        ' Length 250 gives size 10.
        font1size = Length / 25
        Dim labelFont As New Font("宋体", font1size)

        ' graphyid 56 gets one leader at 7/12 of Width with one label; any other id gets leaders
        ' at 1/6 and 11/24 of Width, each with its own label. Labels start at x, one font size
        ' above their line.
        If graphyid = 56 Then

            g.DrawLine(Pens.YellowGreen, x, y + (Width * 7 / 12), x + (Length * 5 / 12), y + (Width * 7 / 12))

            g.DrawString("踢脚线", labelFont, Brushes.YellowGreen, x, y + (Width * 7 / 12 - font1size))
        Else

            g.DrawLine(Pens.YellowGreen, x, y + (Width / 6), x + (Length * 5 / 12), y + (Width / 6))
            g.DrawLine(Pens.YellowGreen, x, y + (Width * 11 / 24), x + (Length * 5 / 12), y + (Width * 11 / 24))

            g.DrawString("墙面", labelFont, Brushes.YellowGreen, x, y + (Width / 6 - font1size))
            g.DrawString("墙裙", labelFont, Brushes.YellowGreen, x, y + (Width * 11 / 24 - font1size))

        End If
        labelFont.Dispose()
        bluepen.Dispose()
        whitepen.Dispose()
    End Sub


    ''' <summary>
    ''' Draws an isometric box with an orange diamond top, thick grey edges, a stepped open line on
    ''' the right face and a small split frame on the left face. All vertical positions are
    ''' fractions of Length, so the figure is Length tall from y; Width only affects where y starts.
    ''' </summary>
    Private Sub tianpeng(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, sizes As Integer(), ByRef textCol As Collection)

        Dim points1() As PointF

        Dim points2() As PointF

        Dim points3() As PointF

        Dim font1size As Integer

        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim redPen As New Pen(Color.Orange, 5)
        Dim coralpen As New Pen(Color.DarkGray, 7)
        Dim lightpen As New Pen(Color.DarkGray, 3)
        Dim pt1, pt2, pt3, pt4, pb1, pb2, pb3, pb4, pb5, pb6, pt5 As PointF

        ' Diamond corners lie Length/6, /3 and /2 below y; e.g. Length 180 puts them at 30, 60 and
        ' 90.
        pt1 = New PointF(x, y + (Length / 3))
        pt2 = New PointF(x + (Length / 2), y + (Length / 2))
        pt3 = New PointF(x + Length, y + (Length / 3))
        pt4 = New PointF(x + (Length / 2), y + (Length / 6))

        points1 = New PointF() {pt1, pt2, pt3, pt4}
        g.DrawPolygon(redPen, points1)

        g.DrawLine(coralpen, x, y + (Length / 6), x, y + (Length * 5 / 6))
        g.DrawLine(coralpen, x + (Length / 2), y + (Length / 2), x + (Length / 2), y + (Length))
        g.DrawLine(coralpen, x + (Length), y + (Length / 6), x + (Length), y + (Length * 5 / 6))
        g.DrawLine(coralpen, x + (Length / 2), y + (0), x + (Length / 2), y + (Length / 6))

        g.DrawLine(Pens.DarkGray, x, y + (Length / 6), x + (Length / 2), y + (0))
        g.DrawLine(Pens.DarkGray, x + (Length), y + (Length / 6), x + (Length / 2), y + (0))

        g.DrawLine(lightpen, x, y + (Length * 5 / 6), x + (Length / 2), y + (Length))

        ' Open polyline from the bottom front corner to the right corner, stepping up and down at
        ' 2/3 and 5/6 of Length; DrawLines leaves it unclosed.
        pb1 = New PointF(x + (Length / 2), y + (Length))
        pb2 = New PointF(x + (Length * 2 / 3), y + (Length * 17 / 18))
        pb3 = New PointF(x + (Length * 2 / 3), y + (Length * 11 / 18))
        pb4 = New PointF(x + (Length * 5 / 6), y + (Length * 5 / 9))
        pb5 = New PointF(x + (Length * 5 / 6), y + (Length * 8 / 9))
        pb6 = New PointF(x + (Length), y + (Length * 5 / 6))

        points2 = New PointF() {pb1, pb2, pb3, pb4, pb5, pb6}
        g.DrawLines(lightpen, points2)


        ' The centre line at Length/4 meets this frame's edges at their midpoints, 7/12 and 3/4 of
        ' Length.
        pb1 = New PointF(x + (Length / 8), y + (Length * 13 / 24))
        pb2 = New PointF(x + (Length / 8), y + (Length * 17 / 24))
        pb3 = New PointF(x + (Length * 3 / 8), y + (Length * 19 / 24))
        pb4 = New PointF(x + (Length * 3 / 8), y + (Length * 5 / 8))

        points3 = New PointF() {pb1, pb2, pb3, pb4}
        g.DrawPolygon(lightpen, points3)
        g.DrawLine(lightpen, x + (Length / 4), y + (Length * 7 / 12), x + (Length / 4), y + (Length * 3 / 4))

        ' Length 150 gives size 10; the label is moved one size left and half a size up from the
        ' diamond's centre at (Length/2, Length/3).
        font1size = Length / 15
        Using labelFont As New Font("宋体", font1size)
            g.DrawString("天棚", labelFont, Brushes.White, x + (Length / 2 - font1size), y + (Length / 3 - font1size / 2))
        End Using

        redPen.Dispose()
        coralpen.Dispose()
        lightpen.Dispose()
    End Sub


    ''' <summary>
    ''' Draws a column with a diamond top face, V-shaped bottom and three vertical edges. It then
    ''' adds three horizontal leader lines, each with a label one font size above it.
    ''' </summary>
    Private Sub zhu(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, sizes As Integer(), ByRef textCol As Collection)

        Dim points() As PointF
        Dim font1size As Integer


        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim coralpen As New Pen(Color.DarkGray, 5)
        Dim pt1, pt2, pt3, pt4 As PointF

        ' The top diamond spans Length/2 to Length and 0 to Width/6, so the column occupies the
        ' right half and leaves the left half for labels.
        pt1 = New PointF(x + (Length / 2), y + (Width / 12))
        pt2 = New PointF(x + (Length * 3 / 4), y + (Width / 6))
        pt3 = New PointF(x + Length, y + (Width / 12))
        pt4 = New PointF(x + (Length * 3 / 4), y)

        points = New PointF() {pt1, pt2, pt3, pt4}
        g.DrawPolygon(coralpen, points)

        g.DrawLine(coralpen, x + (Length / 2), y + (Width * 11 / 12), x + (Length * 3 / 4), y + Width)
        g.DrawLine(coralpen, x + Length, y + (Width * 11 / 12), x + (Length * 3 / 4), y + Width)
        g.DrawLine(coralpen, x + (Length / 2), y + (Width / 12), x + (Length / 2), y + (Width * 11 / 12))

        g.DrawLine(coralpen, x + (Length * 3 / 4), y + (Width / 6), x + (Length * 3 / 4), y + (Width))
        g.DrawLine(coralpen, x + Length, y + (Width / 12), x + (Length), y + (Width * 11 / 12))

        ' A chevron across both faces, dropping Width/12 like the bottom edges (23/36 to 26/36).
        g.DrawLine(Pens.DarkGray, x + (Length / 2), y + (Width * 23 / 36), x + (Length * 3 / 4), y + (Width * 13 / 18))
        g.DrawLine(Pens.DarkGray, x + (Length), y + (Width * 23 / 36), x + (Length * 3 / 4), y + (Width * 13 / 18))

        ' Leaders run from Length/6 to 5/8 of Length, just past the column's left edge at
        ' Length/2.
        g.DrawLine(Pens.White, x + (Length / 6), y + (Width * 29 / 72), x + (Length * 5 / 8), y + (Width * 29 / 72))
        g.DrawLine(Pens.White, x + (Length / 6), y + (Width * 59 / 72), x + (Length * 5 / 8), y + (Width * 59 / 72))
        g.DrawLine(Pens.White, x + (Length / 6), y + (Width * 23 / 24), x + (Length * 5 / 8), y + (Width * 23 / 24))

        ' Length 120 gives 10; the third label starts two sizes left of Length/6 and the others
        ' half a size, so it begins 1.5 sizes further left.
        font1size = Length / 12
        Dim labelFont As New Font("宋体", font1size)

        g.DrawString("柱面", labelFont, Brushes.White, x + (Length / 6 - font1size / 2), y + (Width * 29 / 72 - font1size))
        g.DrawString("柱裙", labelFont, Brushes.White, x + (Length / 6 - font1size / 2), y + (Width * 59 / 72 - font1size))
        g.DrawString("柱踢脚", labelFont, Brushes.White, x + (Length / 6 - font1size * 2), y + (Width * 23 / 24 - font1size))


        labelFont.Dispose()
        coralpen.Dispose()
    End Sub


    ''' <summary>
    ''' Draws a flat yellow box whose depth edges slope up and right, white lines along its far edge
    ''' and blue curves joined by an upper half circle. Each slanted edge moves 3/8 of Width right
    ''' while rising 3/4 of Width, so horizontal positions mix Width and Length.
    ''' </summary>
    Private Sub wumian(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, sizes As Integer(), ByRef textCol As Collection)

        Dim pa1, pa2, pa3, pa4, pa5, pa6 As PointF

        Dim points3() As PointF

        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim yellowpen As New Pen(Color.Yellow, 2)
        Dim bluepen As New Pen(Color.DarkGray, 2)


        ' Rectangle sizes go through CInt; e.g. Length 200, Width 160 gives 150 by 20, starting
        ' 140 below y.
        g.DrawRectangle(yellowpen, x, y + (Width * 7 / 8), CInt(Length * 3 / 4), CInt(Width / 8))
        g.DrawLine(yellowpen, x, y + (Width * 7 / 8), x + (Width * 3 / 8), y + (Width / 8))
        g.DrawLine(yellowpen, x + (Length * 3 / 4), y + (Width * 7 / 8), x + (Width * 3 / 8) + (Length * 3 / 4), y + (Width / 8))
        g.DrawLine(yellowpen, x + (Length * 3 / 4), y + (Width), x + (Width * 3 / 8) + (Length * 3 / 4), y + (Width / 4))
        g.DrawLine(yellowpen, x + (Width * 3 / 8) + (Length * 3 / 4), y + (Width / 8), x + (Width * 3 / 8) + (Length * 3 / 4), y + (Width / 4))
        g.DrawLine(Pens.White, x + (Width * 2 / 8), y + (Width / 8), x + (Width * 3 / 8) + (Length * 5 / 16), y + (Width / 8))
        g.DrawLine(Pens.White, x + (Width * 3 / 8 + Length * 7 / 16), y + (Width / 8), x + (Length + Width / 8), y + (Width / 8))
        ' These three lines share the x position 3/8 Width + 3/8 Length: a vertical stroke from y
        ' to Width/4 is met by one slanted line from each side, and the horizontal far-edge line
        ' breaks around it.
        g.DrawLine(Pens.White, x + (Width * 3 / 8 + Length * 5 / 16), y + (Width / 8), x + (Width * 3 / 8 + Length * 3 / 8), y)
        g.DrawLine(Pens.White, x + (Width * 3 / 8 + Length * 7 / 16), y + (Width / 8), x + (Width * 3 / 8 + Length * 3 / 8), y + (Width * 2 / 8))
        g.DrawLine(Pens.White, x + (Width * 3 / 8 + Length * 3 / 8), y + 0, x + (Width * 3 / 8 + Length * 3 / 8), y + (Width * 2 / 8))


        ' Blue lines are inset 4 pixels from the yellow outline.
        g.DrawLine(bluepen, x + 4, y + (Width * 7 / 8 - 4), x + (Width * 3 / 8 + 4), y + (Width / 8))
        g.DrawLine(bluepen, x + 4, y + (Width * 7 / 8 - 4), x + (Length * 3 / 8), y + (Width * 7 / 8 - 4))
        g.DrawLine(bluepen, x + (Length * 3 / 4 + Width * 3 / 16 - 4), y + (Width / 2), x + (Width * 3 / 8 + Length * 3 / 4 - 4), y + (Width / 8))

        pa1 = New PointF(x + (Length * 3 / 8), y + (Width * 7 / 8 - 4))
        pa2 = New PointF(x + (Length * 5 / 8), y + (Width * 3 / 4))
        pa3 = New PointF(x + (Length * 3 / 4 + Width * 3 / 16 - 4), y + (Width / 2))

        points3 = New PointF() {pa1, pa2, pa3}

        ' DrawCurve fits a cardinal spline through the three points, ending at pa3.
        g.DrawCurve(bluepen, points3)
        ' The arc's square is Length/4 on a side, centred vertically at Width/2; its left and
        ' right ends land on pa6 and pa3. Start 180 with sweep 180 draws the upper half, since
        ' GDI+ measures angles clockwise with y pointing down.
        g.DrawArc(bluepen, x + CInt(Length * 2 / 4 + Width * 3 / 16) - 4, y + CInt(Width / 2) - CInt(Length / 8), CInt(Length / 4), CInt(Length / 4), 180, 180)
        pa4 = New PointF(x + (Length * 3 / 8), y + (Width * 7 / 8 - 4))
        pa5 = New PointF(x + (Length / 2 + Width * 1 / 32), y + (Width * 11 / 16))
        pa6 = New PointF(x + (Length * 2 / 4 + Width * 3 / 16 - 4), y + (Width / 2))

        points3 = New PointF() {pa4, pa5, pa6}

        g.DrawCurve(bluepen, points3)


        yellowpen.Dispose()
        bluepen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a stepped profile with a blue axis and arrowhead, bottom and right dimension lines
    ''' with ticks, and five textboxes showing sizes between the ticks.
    ''' </summary>
    Private Overloads Sub tiaoxing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, sizes As Integer(), ByRef textCol As Collection)

        Dim points1() As PointF
        Dim points2() As PointF

        ' b is the gap from the outline to each dimension line and c half a tick's length; e.g. a
        ' of 50 gives b 10 and c 5. Both are overwritten on every call.
        b = a / 5
        c = b / 2


        ' Offsetting by a third centres the outline, which spans two thirds of Length and Width,
        ' on CenterPt.
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim yellowpen As New Pen(Color.Yellow, 1)
        Dim bluepen As New Pen(Color.Blue, 1)
        Dim pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8 As PointF
        Dim point2line As New Drawing.Point

        'dimension textboxes
        For i = 1 To 5
            Dim t As New TextBox
            t.Name = i
            t.Font = Me.font
            ' sizes needs at least five elements, read in order into boxes 1 to 5.
            t.Text = sizes(i - 1)
            ' Allows 6 pixels per character plus one, e.g. "120" gives 24.
            t.Width = (t.Text.Length + 1) * 6
            t.BackColor = Color.Black
            t.BorderStyle = BorderStyle.None
            t.ForeColor = Color.LawnGreen

            Select Case i

                ' Bottom boxes sit under the midpoints of the bottom tick spans, 1/3 between L/4
                ' and 5L/12 and 13/24 between 5L/12 and 2L/3, moved 10 pixels left; box 2 is also
                ' 14 pixels lower.
                Case 1
                    point2line = New Drawing.Point(x + Length / 3 - 10, y + Width * 2 / 3 + b + 2)

                Case 2
                    point2line = New Drawing.Point(x + Length * 13 / 24 - 10, y + Width * 2 / 3 + b + 2 + 14)


                ' Right boxes sit beside the midpoints of the right tick spans: 5/9 between 12/27
                ' and 2/3, 10/27 between 8/27 and 12/27, and 2/9 between 4/27 and 8/27 of Width.
                Case 3
                    point2line = New Drawing.Point(x + Length * 2 / 3 + b + 2, y + Width * 5 / 9 - 4)


                Case 4
                    point2line = New Drawing.Point(x + Length * 2 / 3 + b + 2, y + Width * 10 / 27 - 4)


                Case 5
                    point2line = New Drawing.Point(x + Length * 2 / 3 + b + 2, y + Width * 2 / 9 - 4)

            End Select

            t.Location = point2line
            pnlshow.Controls.Add(t)
            ' The same box goes to the panel and to textCol, so the caller's collection refers to
            ' the shown controls.
            textCol.Add(t)

        Next

        ' Corner heights 4/27, 8/27, 12/27 and 2/3 of Width are the tick levels on the right
        ' dimension line.
        pt1 = New PointF(x + (Length / 4), y + (Width * 4 / 27))
        pt2 = New PointF(x + (Length / 4), y + (Width * 8 / 27))
        pt3 = New PointF(x, y + (Width * 12 / 27))
        pt4 = New PointF(x, y + (Width * 2 / 3))
        pt5 = New PointF(x + (Length * 2 / 3), y + (Width * 2 / 3))
        pt6 = New PointF(x + (Length * 2 / 3), y + (Width * 12 / 27))
        pt7 = New PointF(x + (Length * 5 / 12), y + (Width * 8 / 27))
        pt8 = New PointF(x + (Length * 5 / 12), y + (Width * 4 / 27))

        points1 = New PointF() {pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8}
        g.DrawPolygon(yellowpen, points1)

        ' The axis at Length/3 runs the full height; the triangle widens Length/24 to each side at
        ' 4/81 of Width down, forming its arrowhead.
        g.DrawLine(bluepen, x + CInt(Length / 3), y, x + CInt(Length / 3), y + CInt(Width * 2 / 3))

        Dim pd3, pd4, pd5 As PointF

        pd3 = New PointF(x + (Length / 3), y)
        pd4 = New PointF(x + (Length * 7 / 24), y + (Width * 4 / 81))
        pd5 = New PointF(x + (Length * 3 / 8), y + (Width * 4 / 81))

        points2 = New PointF() {pd3, pd4, pd5}
        g.DrawPolygon(bluepen, points2)

        ' The bottom dimension line lies b below the outline; extension lines run c past it, and
        ' the right end tick spans c either side.
        g.DrawLine(Pens.White, x + (Length / 4), y + (Width * 2 / 3 + b), x + (Length * 2 / 3), y + (Width * 2 / 3 + b))
        g.DrawLine(Pens.White, x + (Length / 4), y + (Width * 4 / 9), x + (Length / 4), y + (Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, x + (Length * 5 / 12), y + (Width * 4 / 9), x + (Length * 5 / 12), y + (Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, x + (Length * 2 / 3), y + (Width * 2 / 3 + b - c), x + (Length * 2 / 3), y + (Width * 2 / 3 + b + c))
        ' The right dimension line lies b right of the outline, with a tick 2c wide at each corner
        ' height.
        g.DrawLine(Pens.White, x + (Length * 2 / 3 + b), y + (Width * 4 / 27), x + (Length * 2 / 3 + b), y + (Width * 2 / 3))
        g.DrawLine(Pens.White, x + (Length * 2 / 3 + b - c), y + (Width * 4 / 27), x + (Length * 2 / 3 + b + c), y + (Width * 4 / 27))
        g.DrawLine(Pens.White, x + (Length * 2 / 3 + b - c), y + (Width * 8 / 27), x + (Length * 2 / 3 + b + c), y + (Width * 8 / 27))
        g.DrawLine(Pens.White, x + (Length * 2 / 3 + b - c), y + (Width * 12 / 27), x + (Length * 2 / 3 + b + c), y + (Width * 12 / 27))
        g.DrawLine(Pens.White, x + (Length * 2 / 3 + b - c), y + (Width * 2 / 3), x + (Length * 2 / 3 + b + c), y + (Width * 2 / 3))

        yellowpen.Dispose()
        bluepen.Dispose()
    End Sub

End Class
