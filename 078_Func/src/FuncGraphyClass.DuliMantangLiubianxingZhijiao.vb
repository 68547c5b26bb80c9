' Draws four schematic foundation diagrams onto g and lays editable size boxes over them on a
' panel. Each routine follows the same path: it finds a top-left origin by offsetting CenterPt and
' empties the panel. It then creates one borderless green-on-black TextBox per value in sizes,
' places it beside the span it labels, and adds it to both the panel and textCol. Last, it draws
' the outline, white dimension lines with tick marks, and text labels. duli, liubianxing and
' zhijiao reset the fields b and c from a before drawing, and their dimension lines and box
' positions depend on them; mantang leaves b and c untouched, draws filled shapes and adds a
' single box.
Imports CadLib

Partial Public Class FuncGraphyClass

#Region "全局变量"

    '控件字体

#End Region

    ''' <summary>
    ''' 矩立方
    ''' </summary>
    Private Sub duli(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' b, a fifth of a, is the gap between an outline and its dimension line; c, half of b, is
        ' the half-length of each tick mark. Both are fields, so they keep these values after the
        ' routine returns.
        Me.b = a / 5
        Me.c = Me.b / 2
        ' The origin sits a third of Length left of CenterPt and a third of Width above it. The
        ' drawing below scales only with Length, so Width moves the picture but does not resize
        ' it; Length 300 gives a figure 200 wide and 200 tall.
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        Dim tbpt As Point, Text As TextBox
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        For i As Integer = 1 To 3
            Text = New TextBox
            ' Name and Text receive Integers converted implicitly to strings. Box i takes sizes(i
            ' - 1) and is added to textCol at position i, so sizes needs at least three entries or
            ' the indexing throws.
            Text.Name = i
            Text.Font = font
            Text.Text = sizes(i - 1)
            ' The box is six pixels per character plus one spare character: the value 1200 has
            ' four characters and gets a 30-pixel box.
            Text.Width = (Text.Text.Length + 1) * 6
            Text.BackColor = Color.Black
            Text.BorderStyle = BorderStyle.None
            Text.ForeColor = Color.LawnGreen
            ' Each box sits at the midpoint of the span it labels: box 1 under the bottom
            ' dimension line at Length/3, box 2 beside the lower rectangle at 14/27 (between 10/27
            ' and 18/27), box 3 beside the upper one at 1/9 (between 0 and 2/9). Point takes
            ' integers, so these Double coordinates are rounded to whole pixels.
            Select Case i
                Case 1 : tbpt = New Point(x + Length / 3 - 13, y + Length * 2 / 3 + Me.b + 2)
                Case 2 : tbpt = New Point(x + Length * 2 / 3 + Me.b + 2, y + Length * 14 / 27 - 4)
                Case 3 : tbpt = New Point(x + Length * 2 / 3 + Me.b + 2, y + Length / 9 - 4)
            End Select
            Text.Location = tbpt
            pnlshow.Controls.Add(Text)
            textCol.Add(Text)
        Next

        ' The upper rectangle is 2/3 Length wide and 2/9 tall; with Length 300 it is 200 by 67
        ' after CInt rounds 66.67.
        Me.g.DrawRectangle(System.Drawing.Pens.Yellow, _
                            x, _
                            y, _
                            CInt(Length * 2 / 3), _
                            CInt(Length * 2 / 9))
        ' The lower rectangle starts at 10/27 Length, leaving a gap under the upper one, and is
        ' 8/27 tall, so its bottom lands on 2/3 Length. With Length 300 its top is at 111 and its
        ' height is 89.
        Me.g.DrawRectangle(System.Drawing.Pens.Yellow, _
                             x, _
                             y + CInt(Length * 10 / 27), _
                             CInt(Length * 2 / 3), _
                             CInt(Length * 8 / 27))
        ' The horizontal dimension line runs b below the shapes across the full 2/3 width, and the
        ' next two lines put vertical ticks 2c long at its ends.
        Me.g.DrawLine(System.Drawing.Pens.White, x, y + CSng(Length * 2 / 3 + Me.b), x + CSng(Length * 2 / 3), y + CSng(Length * 2 / 3 + Me.b))
        Me.g.DrawLine(Pens.White, x, y + CSng(Length * 2 / 3 + Me.b - Me.c), x, y + CSng(Length * 2 / 3 + Me.b + Me.c))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3), y + CSng(Length * 2 / 3 + Me.b - Me.c), x + CSng(Length * 2 / 3), y + CSng(Length * 2 / 3 + Me.b + Me.c))
        ' The vertical dimension for the upper rectangle sits b to its right, from the top to 2/9,
        ' with horizontal ticks at both ends.
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b), y, x + CSng(Length * 2 / 3 + Me.b), y + CSng(Length * 2 / 9))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y, x + CSng(Length * 2 / 3 + Me.b + Me.c), y)
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Length * 2 / 9), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Length * 2 / 9))
        ' The same dimension for the lower rectangle, from 10/27 to 2/3.
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b), y + CSng(Length * 10 / 27), x + CSng(Length * 2 / 3 + Me.b), y + CSng(Length * 2 / 3))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Length * 10 / 27), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Length * 10 / 27))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Length * 2 / 3), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Length * 2 / 3))
        ' The font size is Length/20 converted to Integer, so Length 300 gives 15; a Length of 10
        ' or less gives size 0, which Font rejects.
        Dim fs As Integer = Length / 20
        Dim labelFont As New Font("宋体", fs)

        ' The caption is moved two font sizes left of Length/3 and half a font size above the
        ' upper rectangle's middle height.
        Me.g.DrawString("剖面图", labelFont, System.Drawing.Brushes.White, x + CSng(Length / 3 - fs * 2), y + CSng(Length / 9 - fs / 2))
        ' The four characters are stacked one per line at the right edge, starting one font height
        ' above the top.
        Me.g.DrawString("承", labelFont, System.Drawing.Brushes.White, x + CSng(Length * 2 / 3), y - fs)
        Me.g.DrawString("台", labelFont, System.Drawing.Brushes.White, x + CSng(Length * 2 / 3), y + CSng(Length * 2 / 27 - fs))
        Me.g.DrawString("厚", labelFont, System.Drawing.Brushes.White, x + CSng(Length * 2 / 3), y + CSng(Length * 4 / 27 - fs / 2))
        Me.g.DrawString("度", labelFont, System.Drawing.Brushes.White, x + CSng(Length * 2 / 3), y + CSng(Length * 2 / 9 + 1))
        labelFont.Dispose()
    End Sub

    ''' <summary>
    ''' 满堂基础
    ''' </summary>
    Private Sub mantang(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        ' The origin is half of Length and half of Width from CenterPt, not a third as in the
        ' other routines; only Length scales the shapes.
        Dim x As Single = CenterPt.X - Length / 2
        Dim y As Single = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim Text As TextBox
        Text = New TextBox
        ' A single box named 1 shows sizes(0) at the top-left corner, so sizes needs only one
        ' entry here.
        Text.Name = 1
        Text.Font = font
        Text.Text = sizes(0)
        Text.Width = (Text.Text.Length + 1) * 6
        Text.BackColor = Color.Black
        Text.BorderStyle = BorderStyle.None
        Text.ForeColor = Color.LawnGreen
        Dim tbpt As New Point(x + 2, y)
        Text.Location = tbpt
        pnlshow.Controls.Add(Text)
        textCol.Add(Text)
        ' The orange diamond has its top at Length/2, its side corners at 2/5 Length and its
        ' bottom at 4/5. Length 240 puts the corners at (120,0), (0,96), (120,192) and (240,96).
        Dim p1 As New PointF(x + CSng(Length / 2), y)
        Dim p2 As New PointF(x, y + CSng(Length * 2 / 5))
        Dim p3 As New PointF(x + CSng(Length / 2), y + CSng(Length * 4 / 5))
        Dim p4 As New PointF(x + CSng(Length), y + CSng(Length * 2 / 5))
        Dim fill1() As PointF = {p1, p2, p3, p4}

        Me.g.FillPolygon(System.Drawing.Brushes.Orange, fill1)

        ' Upper half-disks (start 180, sweep 180) of diameter Length/10 round the left and right
        ' corners; the first starts Length/30 left of x, the second at 14/15 Length.
        Me.g.FillPie(System.Drawing.Brushes.Orange, x - CInt(Length / 30), y + CInt(Length * 2 / 5), CInt(Length / 10), CInt(Length / 10), 180, 180)
        Me.g.FillPie(System.Drawing.Brushes.Orange, x + CInt(Length * 14 / 15), y + CInt(Length * 2 / 5), CInt(Length / 10), CInt(Length / 10), 180, 180)

        ' The orange triangle's top edge lies just below the side corners at 9/20 Length, reaches
        ' Length/30 past each side, and its apex is at 17/20.
        Dim p5 As New PointF(x - CSng(Length / 30), y + CSng(Length * 9 / 20 - 1))
        Dim p6 As New PointF(x + CSng(Length * 31 / 30), y + CSng(Length * 9 / 20 - 1))
        Dim p7 As New PointF(x + CSng(Length / 2), y + CSng(Length * 17 / 20))
        Dim fill2() As PointF = {p5, p6, p7}

        Me.g.FillPolygon(System.Drawing.Brushes.Orange, fill2)

        ' Gray half-disks sit on the outer sides: the left one sweeps from 90 to 270 (the left
        ' half) and the right one from 270 to 90 (the right half).
        Me.g.FillPie(System.Drawing.Brushes.DarkGray, x - CInt(Length / 12) + 1, y + CInt(Length * 9 / 20), CInt(Length / 10), CInt(Length / 10), 90, 180)
        Me.g.FillPie(System.Drawing.Brushes.DarkGray, x + CInt(Length * 59 / 60), y + CInt(Length * 9 / 20), CInt(Length / 10), CInt(Length / 10), 270, 180)

        ' p8, p12 and p13 equal p5, p6 and p7 (62/60 is 31/30). This six-point gray shape is
        ' therefore a band under the triangle's lower edges, 1/10 Length thick, ending at 19/20.
        Dim p8 As New PointF(x - CSng(Length / 30), y + CSng(Length * 9 / 20 - 1))
        Dim p9 As New PointF(x - CSng(Length * 11 / 240), y + CSng(Length * 11 / 20))
        Dim p10 As New PointF(x + CSng(Length / 2), y + CSng(Length * 19 / 20))
        Dim p11 As New PointF(x + CSng(Length * 127 / 120), y + CSng(Length * 11 / 20))
        Dim p12 As New PointF(x + CSng(Length * 62 / 60), y + CSng(Length * 9 / 20 - 1))
        Dim p13 As New PointF(x + CSng(Length / 2), y + CSng(Length * 17 / 20))
        Dim fill3() As PointF = {p8, p9, p10, p11, p12, p13}

        Me.g.FillPolygon(System.Drawing.Brushes.DarkGray, fill3)
        ' The font size is Length/12 as an Integer, and Using disposes the font even if DrawString
        ' throws. The caption starts three font sizes left of the centre, at the diamond's middle
        ' height.
        Dim fs As Integer = Length / 12
        Using labelFont As New Font("宋体", fs)
            Me.g.DrawString("满堂基础", labelFont, System.Drawing.Brushes.White, x + CSng(Length / 2 - fs * 3), y + CSng(Length * 2 / 5 - fs / 2))
        End Using
    End Sub

    ''' <summary>
    ''' 六边形图
    ''' </summary>
    Private Sub liubianxing(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' b and c are set as in duli, but here vertical positions scale with Width and horizontal
        ' ones with Length.
        Me.b = a / 5
        Me.c = Me.b / 2
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        Dim tbpt As Point, Text As TextBox
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        For i As Integer = 1 To 6
            Text = New TextBox
            Text.Name = i
            Text.Font = font
            Text.Text = sizes(i - 1)
            Text.Width = (Text.Text.Length + 1) * 6
            Text.BackColor = Color.Black
            Text.BorderStyle = BorderStyle.None
            Text.ForeColor = Color.LawnGreen
            ' Boxes 1-3 label the three bottom spans, centred at Length/9, 3/9 and 5/9; box 2 sits
            ' above the line and boxes 1 and 3 sit below it. Boxes 4-6 sit at the right-side
            ' midpoints 8/15, 1/3 and 1/15 of Width, so sizes needs six entries.
            Select Case i
                Case 1 : tbpt = New Point(x + Length / 9 - 10, y + Width * 2 / 3 + Me.b + 2)
                Case 2 : tbpt = New Point(x + Length / 3 - 10, y + Width * 2 / 3 + Me.b - 14)
                Case 3 : tbpt = New Point(x + Length * 5 / 9 - 10, y + Width * 2 / 3 + Me.b + 2)
                Case 4 : tbpt = New Point(x + Length * 2 / 3 + Me.b + 2, y + Width * 8 / 15 - 4)
                Case 5 : tbpt = New Point(x + Length * 2 / 3 + Me.b + 2, y + Width / 3 - 4)
                Case 6 : tbpt = New Point(x + Length * 2 / 3 + Me.b + 2, y + Width / 15 - 4)
            End Select
            Text.Location = tbpt
            pnlshow.Controls.Add(Text)
            textCol.Add(Text)
        Next
        ' The top rectangle is 2/3 Length by 2/15 Width, split into three equal cells by lines at
        ' 2/9 and 4/9 Length.
        Me.g.DrawRectangle(System.Drawing.Pens.Yellow, x, y, CInt(Length * 2 / 3), CInt(Width * 2 / 15))
        Me.g.DrawLine(Pens.Yellow, x + CSng(Length * 2 / 9), y, x + CSng(Length * 2 / 9), y + CSng(Width * 2 / 15))
        Me.g.DrawLine(Pens.Yellow, x + CSng(Length * 4 / 9), y, x + CSng(Length * 4 / 9), y + CSng(Width * 2 / 15))
        ' The hexagon has a top edge from 2/9 to 4/9 Length at 4/15 Width, slants out to full
        ' width at 2/5, drops straight to 2/3 and closes along the bottom. Length 270 and Width
        ' 300 give a top edge from 60 to 120 at y 80, shoulders at 120 and a base at 200.
        Dim PFstart As New PointF(x + CSng(Length * 2 / 9), y + CSng(Width * 4 / 15))
        Dim P1 As New PointF(x, y + CSng(Width * 2 / 5))
        Dim P2 As New PointF(x, y + CSng(Width * 2 / 3))
        Dim P3 As New PointF(x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3))
        Dim P4 As New PointF(x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 5))
        Dim P5 As New PointF(x + CSng(Length * 4 / 9), y + CSng(Width * 4 / 15))
        Dim PF() As PointF = {PFstart, P1, P2, P3, P4, P5}
        Me.g.DrawPolygon(System.Drawing.Pens.Yellow, PF)
        ' The bottom dimension has ticks at 0, 2/9, 4/9 and 2/3 Length, giving the three spans
        ' that boxes 1-3 label.
        Me.g.DrawLine(Pens.White, x, y + CSng(Width * 2 / 3 + Me.b), x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + Me.b))
        Me.g.DrawLine(Pens.White, x, y + CSng(Width * 2 / 3 + Me.b - Me.c), x, y + CSng(Width * 2 / 3 + Me.b + Me.c))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 9), y + CSng(Width * 2 / 3 + Me.b - Me.c), x + CSng(Length * 2 / 9), y + CSng(Width * 2 / 3 + Me.b + Me.c))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 4 / 9), y + CSng(Width * 2 / 3 + Me.b - Me.c), x + CSng(Length * 4 / 9), y + CSng(Width * 2 / 3 + Me.b + Me.c))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + Me.b - Me.c), x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + Me.b + Me.c))
        ' The right-side dimensions cover the rectangle from 0 to 2/15 Width, then the hexagon
        ' from 4/15 to 2/3, with an extra tick at 2/5 that splits it into the spans of boxes 5 and
        ' 4.
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b), y, x + CSng(Length * 2 / 3 + Me.b), y + CSng(Width * 2 / 15))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y, x + CSng(Length * 2 / 3 + Me.b + Me.c), y)
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Width * 2 / 15), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Width * 2 / 15))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b), y + CSng(Width * 4 / 15), x + CSng(Length * 2 / 3 + Me.b), y + CSng(Width * 2 / 3))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Width * 4 / 15), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Width * 4 / 15))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Width * 2 / 5), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Width * 2 / 5))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Width * 2 / 3), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Width * 2 / 3))
        ' A vertical leader at Length/3 rises from inside the top rectangle toward the caption;
        ' its end, y - (b - 16), is above y only while b exceeds 16.
        Me.g.DrawLine(Pens.White, x + CSng(Length / 3), y + CSng(Width / 15), x + CSng(Length / 3), y - CSng(Me.b - 16))

        ' The font size is Length/15. The caption sits b above the top, and the stacked characters
        ' are c apart, so their spacing follows a rather than the font size.
        Dim fs As Integer = Length / 15
        Dim labelFont As New Font("宋体", fs)
        Me.g.DrawString("剖面", labelFont, System.Drawing.Brushes.White, x + CSng(Length / 3 - fs * 3 / 2), y - CSng(Me.b))
        Me.g.DrawString("承", labelFont, System.Drawing.Brushes.White, x + CSng(Length * 2 / 3), y - CSng(Me.c))
        Me.g.DrawString("台", labelFont, System.Drawing.Brushes.White, x + CSng(Length * 2 / 3), y)
        Me.g.DrawString("厚", labelFont, System.Drawing.Brushes.White, x + CSng(Length * 2 / 3), y + CSng(Me.c))
        Me.g.DrawString("度", labelFont, System.Drawing.Brushes.White, x + CSng(Length * 2 / 3), y + CSng(2 * Me.c))
        labelFont.Dispose()

    End Sub

    ''' <summary>
    ''' 直角梯
    ''' </summary>
    Private Sub zhijiao(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Me.b = a / 5
        Me.c = Me.b / 2
        ' The layout rules match liubianxing, but the shape's shoulders are at 8/15 Width and the
        ' top rectangle is not subdivided.
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        Dim tbpt As Point, Text As TextBox
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        For i As Integer = 1 To 5
            Text = New TextBox
            Text.Name = i
            Text.Font = font
            Text.Text = sizes(i - 1)
            Text.Width = (Text.Text.Length + 1) * 6
            Text.BackColor = Color.Black
            Text.BorderStyle = BorderStyle.None
            Text.ForeColor = Color.LawnGreen
            ' Box 1 labels the bottom width at Length/3. Boxes 2, 3 and 5 sit at the midpoints
            ' 3/5, 2/5 and 1/15 of the right-side spans. Box 4 sits 15 pixels above the shape's
            ' top edge, centred at Length/3. sizes needs five entries.
            Select Case i
                Case 1 : tbpt = New Point(x + Length / 3 - 13, y + Width * 2 / 3 + Me.b + 2)
                Case 2 : tbpt = New Point(x + Length * 2 / 3 + Me.b + 2, y + Width * 3 / 5 - 4)
                Case 3 : tbpt = New Point(x + Length * 2 / 3 + Me.b + 2, y + Width * 2 / 5 - 4)
                Case 4 : tbpt = New Point(x + Length / 3 - 13, y + Width * 4 / 15 - 15)
                Case 5 : tbpt = New Point(x + Length * 2 / 3 + Me.b + 2, y + Width / 15 - 4)
            End Select
            Text.Location = tbpt
            pnlshow.Controls.Add(Text)
            textCol.Add(Text)
        Next
        Me.g.DrawRectangle(System.Drawing.Pens.Yellow, x, y, CInt(Length * 2 / 3), CInt(Width * 2 / 15))
        ' The shape's top edge runs from 2/9 to 4/9 Length at 4/15 Width, slants out to full width
        ' at 8/15 and then drops to 2/3. Width 300 puts the top at 80, the shoulders at 160 and
        ' the base at 200.
        Dim PFstart As New PointF(x + CSng(Length * 2 / 9), y + CSng(Width * 4 / 15))
        Dim P1 As New PointF(x, y + CSng(Width * 8 / 15))
        Dim P2 As New PointF(x, y + CSng(Width * 2 / 3))
        Dim P3 As New PointF(x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3))
        Dim P4 As New PointF(x + CSng(Length * 2 / 3), y + CSng(Width * 8 / 15))
        Dim P5 As New PointF(x + CSng(Length * 4 / 9), y + CSng(Width * 4 / 15))
        Dim PF() As PointF = {PFstart, P1, P2, P3, P4, P5}
        Me.g.DrawPolygon(System.Drawing.Pens.Yellow, PF)
        ' The bottom dimension has ticks only at its two ends, since one box labels the whole
        ' width.
        Me.g.DrawLine(Pens.White, x, y + CSng(Width * 2 / 3 + Me.b), x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + Me.b))
        Me.g.DrawLine(Pens.White, x, y + CSng(Width * 2 / 3 + Me.b - Me.c), x, y + CSng(Width * 2 / 3 + Me.b + Me.c))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + Me.b - Me.c), x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + Me.b + Me.c))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b), y, x + CSng(Length * 2 / 3 + Me.b), y + CSng(Width * 2 / 15))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y, x + CSng(Length * 2 / 3 + Me.b + Me.c), y)
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Width * 2 / 15), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Width * 2 / 15))
        ' The right-side dimension for the shape has ticks at 4/15, 8/15 and 2/3, giving the two
        ' spans of boxes 3 and 2.
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b), y + CSng(Width * 4 / 15), x + CSng(Length * 2 / 3 + Me.b), y + CSng(Width * 2 / 3))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Width * 4 / 15), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Width * 4 / 15))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Width * 8 / 15), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Width * 8 / 15))
        Me.g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + Me.b - Me.c), y + CSng(Width * 2 / 3), x + CSng(Length * 2 / 3 + Me.b + Me.c), y + CSng(Width * 2 / 3))
        ' The x offsets below use CInt, so the stacked characters snap to a whole-pixel column;
        ' their vertical spacing is c, as in liubianxing.
        Dim fs As Integer = Length / 15
        Dim labelFont As New Font("宋体", fs)
        Me.g.DrawString("承", labelFont, System.Drawing.Brushes.White, x + CInt(Length * 2 / 3), y - CSng(Me.c))
        Me.g.DrawString("台", labelFont, System.Drawing.Brushes.White, x + CInt(Length * 2 / 3), y)
        Me.g.DrawString("厚", labelFont, System.Drawing.Brushes.White, x + CInt(Length * 2 / 3), y + CSng(Me.c))
        Me.g.DrawString("度", labelFont, System.Drawing.Brushes.White, x + CInt(Length * 2 / 3), y + CSng(2 * Me.c))
        labelFont.Dispose()
    End Sub

End Class
