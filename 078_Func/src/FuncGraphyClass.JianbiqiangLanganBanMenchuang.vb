' Draws seven parametric building-component sketches onto the shared Graphics g, each paired with
' editable dimension boxes placed over the panel. Every routine follows the same order: derive the
' top-left corner x3, y3 from CenterPt and the figure's size, clear the panel's earlier boxes and
' controls, create one TextBox per value in sizes and add it to both the panel and textCol, then
' draw yellow outlines and white dimension lines and labels. The fields g, font, CenterPt, a, b
' and c are shared across routines. Several routines overwrite b and c before using them, while
' langan and ban neither read nor set them.
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' Draws a Length by Width rectangle cut by a quarter arc and a staggered grid, labelled '墙厚：'
    ''' (wall thickness) above, with one editable box for sizes(0), so sizes needs at least one
    ''' element.
    ''' </summary>
    Private Sub jianbiqiang(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)

        ' b is a fifth of the shared field a and only sets how far above the rectangle the label
        ' and its box sit; the new value stays in the field for later routines.
        b = a / 5
        ' p is Length/20 rounded to an Integer and serves both as a horizontal step and as the
        ' label's font size: Length 200 gives p 10, so the box starts 40 pixels right of the
        ' label. Length must exceed 10, or p rounds to 0 and the Font constructor throws.
        Dim p As Integer = Length / 20
        ' Example: CenterPt (300, 200), Length 200 and Width 100 give x3 200 and y3 150, so the
        ' rectangle is centred on CenterPt.
        Dim x3 As Single = CenterPt.X - Length / 2 'Length 为几何图形的长度
        Dim y3 As Single = CenterPt.Y - Width / 2 'Width 为几何图形的宽度
        ' Old boxes are removed before new ones are added, so the panel shows only this figure's
        ' inputs; textCol is only appended to and never cleared, so reusing one collection across
        ' calls accumulates boxes.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim Text1 As New System.Windows.Forms.TextBox
        ' The integer becomes the string "1"; each box's Name is its position in sizes plus one.
        Text1.Name = 1
        Text1.Font = font
        Text1.Text = sizes(0)
        ' Width is a rough six pixels per character plus one spare character, e.g. "240" gives 24
        ' pixels.
        Text1.Width = (Text1.Text.Length + 1) * 6
        Text1.BackColor = Color.Black
        Text1.BorderStyle = BorderStyle.None
        Text1.ForeColor = Color.LawnGreen
        ' Point takes integers, so the Single coordinates are rounded here.
        Dim start2Point As New Point(x3 + 4 * p, y3 - b)
        Text1.Location = start2Point
        pnlshow.Controls.Add(Text1)
        textCol.Add(Text1)

        g.DrawRectangle(Pens.Yellow, x3, y3, CInt(Length), CInt(Width))
        ' The arc's bounding ellipse is centred at (x3 + Length/4, y3) with half-axes 7*Length/20
        ' and Width; sweeping 0 to 90 degrees clockwise runs from the top edge at x3 + 0.6*Length
        ' down to the bottom edge at x3 + Length/4.
        g.DrawArc(Pens.Yellow, x3 + Length / 4 - Length * 7 / 20, y3 - Width, Length * 7 / 10, Width * 2, 0, 90)
        ' The Using block disposes the label font right after the single string is drawn.
        Using labelFont As New System.Drawing.Font("宋体", p)
            g.DrawString("墙厚：", labelFont, Brushes.White, x3, y3 - b)
        End Using
        ' The lines at 6/20 and 9/20 stop exactly on the arc: at 6/20 the offset from the ellipse
        ' centre is a seventh of the half-axis, so the height is Width*sqrt(1 - 1/49) =
        ' Width*4*sqrt(3)/7; at 9/20 it is four sevenths, giving Width*sqrt(33)/7. The line at
        ' 3/20 lies left of the arc and runs the full height.
        g.DrawLine(Pens.Yellow, x3 + Length * 3 / 20, y3, x3 + Length * 3 / 20, y3 + Width)
        g.DrawLine(Pens.Yellow, x3 + Length * 6 / 20, y3, x3 + Length * 6 / 20, y3 + Width * 4 * Math.Sqrt(3) / 7)
        g.DrawLine(Pens.Yellow, x3 + Length * 9 / 20, y3, x3 + Length * 9 / 20, y3 + Width * Math.Sqrt(33) / 7)
        ' In each bay between verticals, a short horizontal segment sits at either one third or
        ' two thirds of the height, alternating from bay to bay to form the staggered pattern.
        g.DrawLine(Pens.Yellow, x3, y3 + Width / 3, x3 + Length * 3 / 20, y3 + Width / 3)
        g.DrawLine(Pens.Yellow, x3 + Length * 3 / 20, y3 + Width * 2 / 3, x3 + Length * 6 / 20, y3 + Width * 2 / 3)
        g.DrawLine(Pens.Yellow, x3 + Length * 6 / 20, y3 + Width / 3, x3 + Length * 9 / 20, y3 + Width / 3)
        ' This segment ends on the arc: at height 2*Width/3 the ellipse's horizontal offset from
        ' its centre at x3 + Length/4 is 7*Length/20 * sqrt(1 - 4/9) = 7*sqrt(5)*Length/60.
        g.DrawLine(Pens.Yellow, x3 + Length * 9 / 20, y3 + Width * 2 / 3, x3 + Length * 7 * Math.Sqrt(5) / 60 + Length / 4, y3 + Width * 2 / 3)


    End Sub
    ''' <summary>
    ''' Draws a stepped six-sided outline with a circle on its taller part, plus four white
    ''' dimension lines (left, top, right, bottom) with editable boxes, so sizes needs at least five
    ''' elements.
    ''' </summary>
    Private Sub lanban(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)

        ' Here the dimension offset b scales with the shape rather than with a: Length 120 gives b
        ' 60 and tick half-length c 30.
        b = Length / 2
        c = b / 2
        Dim x3 As Single = CenterPt.X - Length / 2 'Length 为几何图形的长度
        Dim y3 As Single = CenterPt.Y - Width / 2 'Width 为几何图形的宽度
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        ' Each box i shows sizes(i - 1) and is placed near the midpoint of the dimension it
        ' labels; the small constant pixel shifts roughly centre the text.
        For i = 1 To 5
            Dim Text1 As New System.Windows.Forms.TextBox
            Text1.Name = i
            Text1.Font = font
            Text1.Text = sizes(i - 1)
            Text1.Width = (Text1.Text.Length + 1) * 6
            Text1.BackColor = Color.Black
            Text1.BorderStyle = BorderStyle.None
            Text1.ForeColor = Color.LawnGreen
            Dim start2Point As Point
            Select Case i
                ' Box 1 sits under the bottom dimension, which spans the left half, so it is
                ' centred near Length/4.
                Case 1
                    start2Point = New Point(x3 + Length / 4 - 13, y3 + Width + 2)
                ' Boxes 2 and 5 share the right dimension: box 5 sits at Width/12, midway between
                ' the ticks at 0 and Width/6, and box 2 at Width/4, midway between Width/6 and
                ' Width/3.
                Case 2
                    start2Point = New Point(x3 + Length + 2, y3 + Width / 4 - 5)
                ' Box 3 labels the top dimension spanning the full Length; box 4 labels the left
                ' one, which runs from Width/6 to Width with midpoint 7*Width/12.
                Case 3
                    start2Point = New Point(x3 + Length / 2 - 13, y3 - 16)
                Case 4
                    start2Point = New Point(x3 - b - 28, y3 + Width * 7 / 12 - 4)
                Case 5
                    start2Point = New Point(x3 + Length + 2, y3 + Width / 12 - 6)
            End Select
            Text1.Location = start2Point
            pnlshow.Controls.Add(Text1)
            textCol.Add(Text1)
        Next

        ' The outline runs down the left side, across the bottom half, up to one third of the
        ' height, out to the right edge and up to one sixth; DrawPolygon closes it back to point1.
        Dim point1 As New System.Drawing.PointF(x3, y3 + Width / 6)
        Dim point2 As New System.Drawing.PointF(x3, y3 + Width)
        Dim point3 As New System.Drawing.PointF(x3 + Length / 2, y3 + Width)
        Dim point4 As New System.Drawing.PointF(x3 + Length / 2, y3 + Width / 3)
        Dim point5 As New System.Drawing.PointF(x3 + Length, y3 + Width / 3)
        Dim point6 As New System.Drawing.PointF(x3 + Length, y3 + Width / 6)
        Dim p() As System.Drawing.PointF = {point1, point2, point3, point4, point5, point6}


        g.DrawPolygon(System.Drawing.Pens.Yellow, p)
        ' These two verticals start at height Length/3, the bottom of the circle drawn next, whose
        ' diameter is Length/3 and whose top touches y3.
        g.DrawLine(Pens.Yellow, x3 + Length * 5 / 12, y3 + Length / 3, x3 + Length * 5 / 12, y3 + Width / 6)
        g.DrawLine(Pens.Yellow, x3 + Length * 7 / 12, y3 + Length / 3, x3 + Length * 7 / 12, y3 + Width / 6)
        g.DrawEllipse(Pens.Yellow, x3 + Length / 3, y3, Length / 3, Length / 3)
        ' Every dimension line has end ticks of length 2*c centred on it; the left one at x3 - b
        ' spans Width/6 to Width, matching the polygon's left edge.
        g.DrawLine(Pens.White, x3 - b, y3 + Width / 6, x3 - b, y3 + Width)
        g.DrawLine(Pens.White, x3 - (b - c), y3 + Width / 6, x3 - (b + c), y3 + Width / 6)
        g.DrawLine(Pens.White, x3 - (b - c), y3 + Width, x3 - (b + c), y3 + Width)
        g.DrawLine(Pens.White, x3, y3 - b, x3 + Length, y3 - b)
        g.DrawLine(Pens.White, x3, y3 - (b - c), x3, y3 - (b + c))
        g.DrawLine(Pens.White, x3 + Length, y3 - (b - c), x3 + Length, y3 - (b + c))
        ' The right dimension carries three ticks near y3, Width/6 and Width/3, splitting it into
        ' the two spans labelled by boxes 5 and 2.
        g.DrawLine(Pens.White, x3 + Length + b, y3, x3 + Length + b, y3 + Width / 3 + 1)
        g.DrawLine(Pens.White, x3 + Length + b - c, y3, x3 + Length + b + c, y3)
        g.DrawLine(Pens.White, x3 + Length + b - c, y3 + Width / 6 - 1, x3 + Length + b + c, y3 + Width / 6 - 1)
        g.DrawLine(Pens.White, x3 + Length + b - c, y3 + Width / 3 + 1, x3 + Length + b + c, y3 + Width / 3 + 1)
        g.DrawLine(Pens.White, x3, y3 + Width + b, x3 + Length / 2, y3 + Width + b)
        g.DrawLine(Pens.White, x3, y3 + Width + b - c, x3, y3 + Width + b + c)
        g.DrawLine(Pens.White, x3 + Length / 2, y3 + Width + b - c, x3 + Length / 2, y3 + Width + b + c)

    End Sub
    ''' <summary>
    ''' Draws a railing elevation with a section view to its left, a handrail elbow and section
    ''' marks, with one box for sizes(0) next to the '栏杆高度：' (railing height) label.
    ''' </summary>
    Private Sub langan(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)

        Dim x3 As Single = CenterPt.X - Length / 2 'Length 为几何图形的长度
        Dim y3 As Single = CenterPt.Y - Width / 2 'Width 为几何图形的宽度
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim Text1 As New System.Windows.Forms.TextBox
        Text1.Name = 1
        Text1.Font = font
        Text1.Text = sizes(0)
        Text1.Width = (Text1.Text.Length + 1) * 6
        Text1.BackColor = Color.Black
        Text1.BorderStyle = BorderStyle.None
        Text1.ForeColor = Color.LawnGreen
        Dim start2Point = New Point(x3 + 22, y3 - Width / 4)
        Text1.Location = start2Point
        pnlshow.Controls.Add(Text1)
        textCol.Add(Text1)
        ' The left square, Width/4 on a side at the bottom, is the section later marked A-A; the
        ' long block of the same height runs from x3 + Width/2 to the right end.
        g.DrawRectangle(Pens.Yellow, x3, y3 + CInt(Width * 3 / 4), CInt(Width / 4), CInt(Width / 4))

        g.DrawRectangle(Pens.Yellow, x3 + CInt(Width / 2), y3 + CInt(Width * 3 / 4), CInt(Length - Width / 2), CInt(Width / 4))

        ' Four lines at 16/20 to 19/20 of Width stripe both bottom blocks identically.
        g.DrawLine(Pens.Yellow, x3, y3 + Width * 19 / 20, x3 + Width / 4, y3 + Width * 19 / 20)
        g.DrawLine(Pens.Yellow, x3, y3 + Width * 18 / 20, x3 + Width / 4, y3 + Width * 18 / 20)
        g.DrawLine(Pens.Yellow, x3, y3 + Width * 17 / 20, x3 + Width / 4, y3 + Width * 17 / 20)
        g.DrawLine(Pens.Yellow, x3, y3 + Width * 16 / 20, x3 + Width / 4, y3 + Width * 16 / 20)

        g.DrawLine(Pens.Yellow, x3 + Width / 2, y3 + Width * 19 / 20, x3 + Length, y3 + Width * 19 / 20)
        g.DrawLine(Pens.Yellow, x3 + Width / 2, y3 + Width * 18 / 20, x3 + Length, y3 + Width * 18 / 20)
        g.DrawLine(Pens.Yellow, x3 + Width / 2, y3 + Width * 17 / 20, x3 + Length, y3 + Width * 17 / 20)
        g.DrawLine(Pens.Yellow, x3 + Width / 2, y3 + Width * 16 / 20, x3 + Length, y3 + Width * 16 / 20)

        ' A circle of diameter Width/12 tops the section's posts, whose verticals start at
        ' Width/24, the circle's centre height; the rail rectangle on the right is Width/12 tall.
        g.DrawEllipse(Pens.Yellow, x3 + Width / 12, y3, Width / 12, Width / 12)
        g.DrawRectangle(Pens.Yellow, x3 + Width / 2, y3, CInt(Length - Width / 2), CInt(Width / 12))

        g.DrawLine(Pens.Yellow, x3 + Width / 12, y3 + Width / 24, x3 + Width / 12, y3 + Width * 3 / 4)
        g.DrawLine(Pens.Yellow, x3 + Width / 6, y3 + Width / 24, x3 + Width / 6, y3 + Width * 3 / 4)

        ' Balusters are pairs of lines Width/12 apart, repeating every Width/4 from 7/12 to 17/12
        ' of Width; they are positioned by Width alone, so they fall under the rail only while
        ' Length exceeds 17*Width/12.
        g.DrawLine(Pens.Yellow, x3 + Width * 7 / 12, y3 + Width / 12, x3 + Width * 7 / 12, y3 + Width * 3 / 4)
        g.DrawLine(Pens.Yellow, x3 + Width * 8 / 12, y3 + Width / 12, x3 + Width * 8 / 12, y3 + Width * 3 / 4)

        g.DrawLine(Pens.Yellow, x3 + Width * 10 / 12, y3 + Width / 12, x3 + Width * 10 / 12, y3 + Width * 3 / 4)
        g.DrawLine(Pens.Yellow, x3 + Width * 11 / 12, y3 + Width / 12, x3 + Width * 11 / 12, y3 + Width * 3 / 4)

        g.DrawLine(Pens.Yellow, x3 + Width * 13 / 12, y3 + Width / 12, x3 + Width * 13 / 12, y3 + Width * 3 / 4)
        g.DrawLine(Pens.Yellow, x3 + Width * 14 / 12, y3 + Width / 12, x3 + Width * 14 / 12, y3 + Width * 3 / 4)

        g.DrawLine(Pens.Yellow, x3 + Width * 16 / 12, y3 + Width / 12, x3 + Width * 16 / 12, y3 + Width * 3 / 4)
        g.DrawLine(Pens.Yellow, x3 + Width * 17 / 12, y3 + Width / 12, x3 + Width * 17 / 12, y3 + Width * 3 / 4)
        ' A 5-pixel pen draws the short diagonal at the rail's right end, labelled '扶手弯头'
        ' (handrail elbow) below; the pen is disposed straight after.
        Dim p1 As New System.Drawing.Pen(Color.Yellow, 5)
        g.DrawLine(p1, x3 + Length + Width / 24, y3 + Width / 24, x3 + Length - Width / 24, y3 + Width / 8)
        p1.Dispose()
        ' Font size is Length/25 rounded; Length must exceed 12.5 or it rounds to 0 and the Font
        ' constructor throws. Labels on the left are offset by multiples of p so they scale with
        ' it.
        Dim p As Integer = Length / 25
        Dim labelFont As New System.Drawing.Font("宋体", p)
        g.DrawString("栏杆高度：", labelFont, Brushes.White, x3 - p * 4, y3 - Width / 4)
        g.DrawString("扶手", labelFont, Brushes.White, x3 - p * 2, y3 - Width / 10)
        g.DrawString("栏杆", labelFont, Brushes.White, x3 - p * 2, y3 + Width / 3)
        ' The section mark: a line and 'A-A' under the left block, and a cut line at Length/2 both
        ' above and below the elevation, each tagged 'A'.
        g.DrawLine(Pens.White, x3, y3 + Width * 5 / 4, x3 + Width / 4, y3 + Width * 5 / 4)
        g.DrawString("A-A", labelFont, Brushes.White, x3 + Width / 8 - p, y3 + Width * 13 / 12)
        g.DrawLine(Pens.White, x3 + Length / 2, y3 - Width / 4, x3 + Length / 2, y3)
        g.DrawString("A", labelFont, Brushes.White, x3 + Length / 2 + 2, y3 - Width / 8 - 5)
        g.DrawLine(Pens.White, x3 + CInt(Length / 2), y3 + Width, x3 + Length / 2, y3 + Width * 5 / 4)
        g.DrawString("A", labelFont, Brushes.White, x3 + Length / 2 + 2, y3 + Width * 9 / 8 - 5)
        g.DrawString("扶手弯头", labelFont, Brushes.White, x3 + Length - p * 5, y3 - Width / 8)
        ' A short line between the baluster pairs at 14/12 and 16/12 marks their spacing, labelled
        ' '栏杆' and '间距' (railing spacing) on two rows.
        g.DrawLine(Pens.Yellow, x3 + CInt(Width * 14 / 12), y3 + Width * 5 / 12, x3 + Width * 16 / 12, y3 + Width * 5 / 12)
        g.DrawString("栏杆", labelFont, Brushes.White, x3 + Width * 17 / 12 + 2, y3 + Width * 5 / 12 - p)
        g.DrawString("间距", labelFont, Brushes.White, x3 + Width * 17 / 12 + 2, y3 + Width * 5 / 12)
        labelFont.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a rectangle two thirds of Length by two thirds of Width with a vertical dimension on
    ''' its right and one box for sizes(0).
    ''' </summary>
    Private Sub juxing2(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)

        b = a / 5
        c = b / 2
        ' Subtracting a third rather than a half centres the two-thirds-sized rectangle:
        ' CenterPt.X 300 and Length 300 give x3 200, and the rectangle spans 200 to 400.
        Dim x3 As Single = CenterPt.X - Length / 3 'Length 为几何图形的长度
        Dim y3 As Single = CenterPt.Y - Width / 3 'Width 为几何图形的宽度
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim Text1 As New System.Windows.Forms.TextBox
        Text1.Name = 1
        Text1.Font = font
        Text1.Text = sizes(0)
        Text1.Width = (Text1.Text.Length + 1) * 6
        Text1.BackColor = Color.Black
        Text1.BorderStyle = BorderStyle.None
        Text1.ForeColor = Color.LawnGreen
        ' The box sits just right of the dimension line at x3 + 2*Length/3 + b, at half the
        ' rectangle's height (Width/3), shifted up 4 pixels.
        Dim start2Point As New Point(x3 + Length * 2 / 3 + b + 2, y3 + Width / 3 - 4)
        Text1.Location = start2Point
        pnlshow.Controls.Add(Text1)
        textCol.Add(Text1)
        g.DrawRectangle(Pens.Yellow, x3, y3, CInt(Length * 2 / 3), CInt(Width * 2 / 3))
        ' The dimension line stands b to the right of the rectangle, with ticks of length 2*c at
        ' its top and bottom.
        g.DrawLine(Pens.White, x3 + Length * 2 / 3 + b, y3, x3 + Length * 2 / 3 + b, y3 + Width * 2 / 3)
        g.DrawLine(Pens.White, x3 + Length * 2 / 3 + b - c, y3, x3 + Length * 2 / 3 + b + c, y3)
        g.DrawLine(Pens.White, x3 + Length * 2 / 3 + b - c, y3 + Width * 2 / 3, x3 + Length * 2 / 3 + b + c, y3 + Width * 2 / 3)
    End Sub
    ''' <summary>
    ''' Same rectangle as juxing2, but dimensioned horizontally below it, with the box centred at
    ''' Length/3 under the line.
    ''' </summary>
    Private Sub MGSS(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)

        b = a / 5
        c = b / 2
        Dim x3 As Single = CenterPt.X - Length / 3 'Length 为几何图形的长度
        Dim y3 As Single = CenterPt.Y - Width / 3 'Width 为几何图形的宽度
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim Text1 As New System.Windows.Forms.TextBox
        Text1.Name = 1
        Text1.Font = font
        Text1.Text = sizes(0)
        Text1.Width = (Text1.Text.Length + 1) * 6
        Text1.BackColor = Color.Black
        Text1.BorderStyle = BorderStyle.None
        Text1.ForeColor = Color.LawnGreen
        Dim start2Point As New Point(x3 + Length / 3 - 13, y3 + Width * 2 / 3 + b + 2)
        Text1.Location = start2Point
        pnlshow.Controls.Add(Text1)
        textCol.Add(Text1)
        g.DrawRectangle(Pens.Yellow, x3, y3, CInt(Length * 2 / 3), CInt(Width * 2 / 3))
        ' The line runs b below the rectangle's bottom edge across its full width, ticked at both
        ' ends.
        g.DrawLine(Pens.White, x3, y3 + Width * 2 / 3 + b, x3 + Length * 2 / 3, y3 + Width * 2 / 3 + b)
        g.DrawLine(Pens.White, x3, y3 + Width * 2 / 3 + b - c, x3, y3 + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, x3 + Length * 2 / 3, y3 + Width * 2 / 3 + b - c, x3 + Length * 2 / 3, y3 + Width * 2 / 3 + b + c)
    End Sub
    ''' <summary>
    ''' Draws a slab section in oblique view: a front profile with two downward ribs, depth edges, a
    ''' break mark, and one box for sizes(0) beside the '板厚：' (slab thickness) label.
    ''' </summary>
    Private Sub ban(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)

        Dim x3 As Single = CenterPt.X - Length / 2 'Length 为几何图形的长度
        Dim y3 As Single = CenterPt.Y - Width / 2 'Width 为几何图形的宽度
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim Text1 As New System.Windows.Forms.TextBox
        Text1.Name = 1
        Text1.Font = font
        Text1.Text = sizes(0)
        Text1.Width = (Text1.Text.Length + 1) * 6
        Text1.BackColor = Color.Black
        Text1.BorderStyle = BorderStyle.None
        Text1.ForeColor = Color.LawnGreen
        Dim start2Point As New Point(x3 + Length / 5, y3 + 2)
        Text1.Location = start2Point
        pnlshow.Controls.Add(Text1)
        textCol.Add(Text1)
        ' The twelve points trace the front face: top at 2*Width/3, underside at 7*Width/9, with
        ' ribs dropping to Width between Length/5 and 3*Length/10 and between Length/2 and
        ' 3*Length/5; the polygon closes back to point1.
        Dim point1 As New System.Drawing.PointF(x3, y3 + Width * 2 / 3)
        Dim point2 As New System.Drawing.PointF(x3, y3 + Width * 7 / 9)
        Dim point3 As New System.Drawing.PointF(x3 + Length / 5, y3 + Width * 7 / 9)
        Dim point4 As New System.Drawing.PointF(x3 + Length / 5, y3 + Width)
        Dim point5 As New System.Drawing.PointF(x3 + Length * 3 / 10, y3 + Width)
        Dim point6 As New System.Drawing.PointF(x3 + Length * 3 / 10, y3 + Width * 7 / 9)
        Dim point7 As New System.Drawing.PointF(x3 + Length / 2, y3 + Width * 7 / 9)
        Dim point8 As New System.Drawing.PointF(x3 + Length / 2, y3 + Width)
        Dim point9 As New System.Drawing.PointF(x3 + Length * 3 / 5, y3 + Width)
        Dim point10 As New System.Drawing.PointF(x3 + Length * 3 / 5, y3 + Width * 7 / 9)
        Dim point11 As New System.Drawing.PointF(x3 + Length * 4 / 5, y3 + Width * 7 / 9)
        Dim point12 As New System.Drawing.PointF(x3 + Length * 4 / 5, y3 + Width * 2 / 3)

        Dim pts() As System.Drawing.PointF = {point1, point2, point3, point4, point5, point6, point7, point8, point9, point10, point11, point12}

        g.DrawPolygon(System.Drawing.Pens.Yellow, pts)
        ' The back top edge sits at 4*Width/9 and is split at 2*Length/5 and 3*Length/5; the three
        ' strokes that follow bridge the gap with a zigzag break mark.
        g.DrawLine(Pens.White, x3, y3 + Width * 4 / 9, x3 + Length * 2 / 5, y3 + Width * 4 / 9)
        g.DrawLine(Pens.White, x3 + Length * 3 / 5, y3 + Width * 4 / 9, x3 + Length, y3 + Width * 4 / 9)
        g.DrawLine(Pens.White, x3 + Length * 2 / 5, y3 + Width * 4 / 9, x3 + Length * 11 / 20, y3 + Width * 2 / 9)
        g.DrawLine(Pens.White, x3 + Length * 9 / 20, y3 + Width * 5 / 9, x3 + Length * 3 / 5, y3 + Width * 4 / 9)
        g.DrawLine(Pens.White, x3 + Length * 9 / 20, y3 + Width * 5 / 9, x3 + Length * 11 / 20, y3 + Width * 2 / 9)

        ' Each depth edge uses the same oblique offset (3*Length/20, -2*Width/9) from a front
        ' corner, e.g. from (0, 2/3) to (3/20, 4/9) in fractions of Length and Width, which keeps
        ' the edges parallel.
        g.DrawLine(Pens.Yellow, x3, y3 + Width * 2 / 3, x3 + Length * 3 / 20, y3 + Width * 4 / 9)
        g.DrawLine(Pens.Yellow, x3 + Length * 3 / 10, y3 + Width, x3 + Length * 9 / 20, y3 + Width * 7 / 9)
        g.DrawLine(Pens.Yellow, x3 + Length * 3 / 5, y3 + Width, x3 + Length * 3 / 4, y3 + Width * 7 / 9)
        g.DrawLine(Pens.Yellow, x3 + Length * 4 / 5, y3 + Width * 2 / 3, x3 + Length * 19 / 20, y3 + Width * 4 / 9)
        g.DrawLine(Pens.Yellow, x3 + Length * 19 / 20, y3 + Width * 4 / 9, x3 + Length * 19 / 20, y3 + Width * 5 / 9)
        g.DrawLine(Pens.Yellow, x3 + Length * 4 / 5, y3 + Width * 7 / 9, x3 + Length * 19 / 20, y3 + Width * 5 / 9)
        ' Font size is Length/25 rounded, so Length must exceed 12.5 for a nonzero size.
        Dim p As Integer = Length / 25
        Using labelFont As New System.Drawing.Font("宋体", p)
            g.DrawString("板厚：", labelFont, Brushes.White, x3, y3)
        End Using
    End Sub
    ''' <summary>
    ''' Draws a framed panel: the two-thirds rectangle of juxing2 and MGSS with an inner rectangle
    ''' and two dividers, dimensioned below (sizes(0)) and to the right (sizes(1)).
    ''' </summary>
    Private Sub menchuang1(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)
        ' With a at 60, b is 12 and c is 6, so the inner frame is inset c/3 = 2 pixels.
        b = a / 5
        c = b / 2
        Dim x3 As Single = CenterPt.X - Length / 3 'Length 为几何图形的长度
        Dim y3 As Single = CenterPt.Y - Width / 3 'Width 为几何图形的宽度
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        ' Box 1 reuses MGSS's position under the bottom dimension and box 2 reuses juxing2's
        ' position beside the right one; sizes needs at least two elements.
        For i = 1 To 2
            Dim Textn As New System.Windows.Forms.TextBox
            Textn.Name = i
            Textn.Font = font
            Textn.Text = sizes(i - 1)
            Textn.Width = (Textn.Text.Length + 1) * 6
            Textn.BackColor = Color.Black
            Textn.BorderStyle = BorderStyle.None
            Textn.ForeColor = Color.LawnGreen
            Dim start2Point As Point
            Select Case i
                Case 1
                    start2Point = New Point(x3 + Length / 3 - 13, y3 + Width * 2 / 3 + b + 2)
                Case 2
                    start2Point = New Point(x3 + Length * 2 / 3 + b + 2, y3 + Width / 3 - 4)
            End Select
            Textn.Location = start2Point
            pnlshow.Controls.Add(Textn)
            textCol.Add(Textn)
        Next
        g.DrawRectangle(Pens.Yellow, x3, y3, CInt(Length * 2 / 3), CInt(Width * 2 / 3))
        ' Insetting by c/3 on each side shrinks the inner width and height by 2*c/3; each term is
        ' rounded separately by CInt.
        g.DrawRectangle(Pens.Yellow, x3 + CInt(c / 3), y3 + CInt(c / 3), CInt(Length * 2 / 3) - CInt(c * 2 / 3), CInt(Width * 2 / 3) - CInt(c * 2 / 3))
        ' The two dividers split the inner rectangle's height, 2*Width/3 - 2*c/3, into thirds,
        ' measured from its top at y3 + c/3.
        g.DrawLine(Pens.Yellow, x3 + c / 3, y3 + c / 3 + (Width * 2 / 3 - c * 2 / 3) / 3, x3 + Length * 2 / 3 - c / 3, y3 + c / 3 + (Width * 2 / 3 - c * 2 / 3) / 3)
        g.DrawLine(Pens.Yellow, x3 + c / 3, y3 + c / 3 + (Width * 2 / 3 - c * 2 / 3) * 2 / 3, x3 + Length * 2 / 3 - c / 3, y3 + c / 3 + (Width * 2 / 3 - c * 2 / 3) * 2 / 3)

        ' These dimension lines and ticks match MGSS and juxing2 exactly, so the boxes placed
        ' above line up with them.
        g.DrawLine(Pens.White, x3, y3 + Width * 2 / 3 + b, x3 + Length * 2 / 3, y3 + Width * 2 / 3 + b)
        g.DrawLine(Pens.White, x3, y3 + Width * 2 / 3 + b - c, x3, y3 + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, x3 + Length * 2 / 3, y3 + Width * 2 / 3 + b - c, x3 + Length * 2 / 3, y3 + Width * 2 / 3 + b + c)

        g.DrawLine(Pens.White, x3 + Length * 2 / 3 + b, y3, x3 + Length * 2 / 3 + b, y3 + Width * 2 / 3)
        g.DrawLine(Pens.White, x3 + Length * 2 / 3 + b - c, y3, x3 + Length * 2 / 3 + b + c, y3)
        g.DrawLine(Pens.White, x3 + Length * 2 / 3 + b - c, y3 + Width * 2 / 3, x3 + Length * 2 / 3 + b + c, y3 + Width * 2 / 3)
    End Sub

End Class
