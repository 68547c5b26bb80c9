' Draws a labelled sketch of a corner rectangular bay window with boards on both sides onto the
' shared graphics surface g, and puts ten editable size boxes on a panel on top of it. All
' geometry is laid out as fractions of a Length-by-Width box centered on CenterPt. The class
' fields b and c, derived from a, set the offsets and tick lengths of the dimension lines and the
' text. The method first rebuilds the panel's text boxes from sizes, then draws the outline and
' calls DrawDZJPC, and finishes with labels and dimension lines. Zero values in sizes(0), sizes(2)
' and sizes(4) choose which parts and dimension segments appear.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Data.SqlServerCe
Imports CadLib.CadDataTypeConvert
Imports CadLib.CADFileStructure

Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' sizes must hold at least ten values, since entries 0 through 9 fill the text boxes; only
    ''' entries 0, 2 and 4 also change the drawing. textCol is never cleared here, so each call
    ''' appends ten more boxes to whatever it already holds.
    ''' </summary>
    Private Sub zhuanjiaoshuangce(ByVal pnlshow As Panel, ByVal graphyid As Int32, ByVal Length As Single, ByVal Width As Single, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' c, half of b, is the gap used for dimension line offsets and tick lengths below;
        ' recomputing both first keeps them in step with the current a before any coordinate uses
        ' them.
        b = a / 5 : c = b / 2
        Dim num As Int32, startX As Single, startY As Single
        ' Top-left corner of the drawing box, so the box is centered on CenterPt; for example
        ' CenterPt (400, 300) with Length 320 and Width 240 gives startX 240 and startY 180.
        startX = CenterPt.X - Length / 2
        startY = CenterPt.Y - Width / 2
        ' Old boxes are removed before the ten new ones are added, so repeated calls do not stack
        ' text boxes on the panel.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        For i As Integer = 1 To 10
            Dim tm As New TextBox
            ' With Option Strict Off the loop index converts to the names "1" to "10", matching
            ' each box to its position in sizes.
            tm.Name = i
            tm.Font = font
            tm.Text = sizes(i - 1)
            ' Box width grows with the digit count at six pixels per character plus one spare
            ' character; a value of 1200 gives (4 + 1) * 6 = 30 pixels.
            tm.Width = (tm.Text.Length + 1) * 6
            tm.BackColor = Color.Black
            tm.BorderStyle = BorderStyle.None
            tm.ForeColor = Color.LawnGreen
            Dim p1 As Point
            ' Each case places a box beside the dimension segment it labels, using the same
            ' fractions of Length and Width as the lines drawn later; the small pixel constants
            ' nudge the text off the line. The Single results are converted to whole pixels when
            ' the Point is built.
            Select Case i
                Case 1
                    p1 = New Point(startX - c / 2 - 30, startY + Width * 25 / 32 - 7)
                Case 2
                    p1 = New Point(startX + Length * 63 / 160 - 13, startY + Width / 2 + c + 1)
                Case 3
                    p1 = New Point(startX + Length * 33 / 80, startY + Width / 2 + c + 15)
                Case 4
                    p1 = New Point(startX + Length * 19 / 40 + c / 2, startY + Width * 5 / 16 - 7)
                Case 5
                    p1 = New Point(startX + Length * 19 / 40 + c / 2, startY + Width * 11 / 64 - 7)
                Case 6
                    p1 = New Point(startX + Length + c, startY + Width * 31 / 64 - 7)
                Case 7
                    p1 = New Point(startX + Length * 11 / 16 - c - 10, startY + Width * 5 / 32 - 18)
                Case 8
                    p1 = New Point(startX + Length * 11 / 16 - c - 30, startY + Width * 31 / 64 - 7)
                Case 9
                    p1 = New Point(startX + Length * 11 / 16 - c - 25, startY + Width * 13 / 16)
                Case 10
                    p1 = New Point(startX + Length + c, startY + Width * 13 / 16 - 5)
            End Select
            tm.Location = p1
            pnlshow.Controls.Add(tm)
            textCol.Add(tm)
        Next

        ' The dark gray lines and the white arc on the left are drawn at fixed fractions of the
        ' box, close to where the angle label is drawn later.
        g.DrawLine(Pens.DarkGray, startX + Length / 4, startY + Width / 2, startX + Length / 4, startY + Width * 7 / 8)
        g.DrawLine(Pens.DarkGray, startX + Length / 4, startY + Width / 2, startX + Length / 2, startY + Width / 2)
        g.DrawLine(Pens.DarkGray, startX + Length * 3 / 16, startY + Width * 11 / 16, startX + Length * 3 / 16, startY + Width * 7 / 8)
        g.DrawLine(Pens.DarkGray, startX + Length * 3 / 16, startY + Width * 11 / 16, startX + Length / 4, startY + Width * 11 / 16)
        g.DrawLine(Pens.DarkGray, startX + Length * 3 / 8, startY + Width * 13 / 32, startX + Length / 2, startY + Width * 13 / 32)
        g.DrawLine(Pens.DarkGray, startX + Length * 3 / 8, startY + Width * 13 / 32, startX + Length * 3 / 8, startY + Width / 2)
        g.DrawArc(Pens.White, startX + Length * 3 / 16, startY + (Width / 2 - Length / 16), Length / 8, Length / 8, 0, 90)
        ' DrawDZJPC receives sizes(0), sizes(2) and sizes(4) with the same origin, so whatever it
        ' draws shares this box's coordinate frame.
        DrawDZJPC(sizes(0), sizes(2), sizes(4), startX, startY)
        '施工顶板，施工底板
        g.DrawLine(Pens.DarkGray, startX + Length * 15 / 16, startY, startX + Length * 15 / 16, startY + Width)
        g.DrawLine(Pens.DarkGray, startX + Length, startY, startX + Length, startY + Width)
        g.DrawLine(Pens.DarkGray, startX + Length * 15 / 16, startY + Width / 4, startX + Length, startY + Width / 4)
        g.DrawLine(Pens.DarkGray, startX + Length * 15 / 16, startY + Width / 8, startX + Length, startY + Width / 8)
        g.DrawRectangle(Pens.Yellow, startX + Length * 15 / 16, startY + Width * 3 / 4, Length / 16, Width / 8)

        ' A nonzero sizes(4) draws the top and bottom boards reaching left to 11/16 of Length with
        ' three yellow window lines; zero shortens the boards to 47/64 and leaves a single yellow
        ' line.
        If sizes(4) <> 0 Then
            Dim pnt1 As New PointF(startX + Length * 15 / 16, startY + Width * 7 / 32)
            Dim pnt2 As New PointF(startX + Length * 11 / 16, startY + Width * 7 / 32)
            Dim pnt3 As New PointF(startX + Length * 11 / 16, startY + Width * 5 / 32)
            Dim pnt4 As New PointF(startX + Length * 15 / 16, startY + Width * 5 / 32)
            Dim arrpnts() As PointF = {pnt1, pnt2, pnt3, pnt4}

            g.DrawLines(Pens.Green, arrpnts)
            Dim pnt5 As New PointF(startX + Length * 15 / 16, startY + Width * 3 / 4)
            Dim pnt6 As New PointF(startX + Length * 11 / 16, startY + Width * 3 / 4)
            Dim pnt7 As New PointF(startX + Length * 11 / 16, startY + Width * 13 / 16)
            Dim pnt8 As New PointF(startX + Length * 15 / 16, startY + Width * 13 / 16)
            Dim arrpnts1() As PointF = {pnt5, pnt6, pnt7, pnt8}
            g.DrawLines(Pens.Green, arrpnts1)
            g.DrawLine(Pens.Yellow, startX + Length * 11 / 16, startY + Width * 7 / 32, startX + Length * 11 / 16, startY + Width * 3 / 4)
            g.DrawLine(Pens.Yellow, startX + Length * 47 / 64, startY + Width * 7 / 32, startX + Length * 47 / 64, startY + Width * 3 / 4)
            g.DrawLine(Pens.Yellow, startX + Length * 49 / 64, startY + Width * 7 / 32, startX + Length * 49 / 64, startY + Width * 3 / 4)
        Else
            Dim pnt1 As New PointF(startX + Length * 15 / 16, startY + Width * 7 / 32)
            Dim pnt2 As New PointF(startX + Length * 47 / 64, startY + Width * 7 / 32)
            Dim pnt3 As New PointF(startX + Length * 47 / 64, startY + Width * 5 / 32)
            Dim pnt4 As New PointF(startX + Length * 15 / 16, startY + Width * 5 / 32)
            Dim arrpnts() As PointF = {pnt1, pnt2, pnt3, pnt4}
            g.DrawLines(Pens.Green, arrpnts)
            Dim pnt5 As New PointF(startX + Length * 15 / 16, startY + Width * 3 / 4)
            Dim pnt6 As New PointF(startX + Length * 47 / 64, startY + Width * 3 / 4)
            Dim pnt7 As New PointF(startX + Length * 47 / 64, startY + Width * 13 / 16)
            Dim pnt8 As New PointF(startX + Length * 15 / 16, startY + Width * 13 / 16)
            Dim arrpnts1() As PointF = {pnt5, pnt6, pnt7, pnt8}
            g.DrawLines(Pens.Green, arrpnts1)
            g.DrawLine(Pens.Yellow, startX + Length * 47 / 64, startY + Width * 7 / 32, startX + Length * 47 / 64, startY + Width * 3 / 4)
        End If
        '施工板
        num = Length / 24
        ' Length / 24 is rounded to an integer on assignment: Length 320 gives 13.33, stored as 13
        ' points, while a small Length such as 12 gives 0.5, which rounds to 0. A font size must
        ' be positive, so anything below 1 is raised to 1.
        If num < 1 Then num = 1
        ' Using disposes both fonts once the labels are drawn; the title is one point larger than
        ' the other labels.
        Using labelFont As New Font("宋体", num), titleFont As New Font("宋体", num + 1)
        g.DrawString("0<β<180°", labelFont, Brushes.DarkGray, startX + Length / 10, startY + Width * 13 / 32)
        g.DrawString("玻璃窗", labelFont, Brushes.DarkGray, startX + Length * 3 / 40 + 5, startY + Width * 19 / 80 + 2)
        g.DrawString("顶板", labelFont, Brushes.DarkGray, startX + Length * 25 / 32, startY + Width * 2 / 32)
        g.DrawString("底板", labelFont, Brushes.DarkGray, startX + Length * 25 / 32, startY + Width * 13 / 16 + 1)
        g.DrawString("窗", labelFont, Brushes.DarkGray, startX + Length * 15 / 16, startY + Width * 3 / 8)
        ' The second character is lifted by one font size so it ends just above the 5/8 line.
        g.DrawString("洞", labelFont, Brushes.DarkGray, startX + Length * 15 / 16, (startY + Width * 5 / 8) - num)
        ' The title sits above and to the left of the box by b + c.
        g.DrawString("转角矩形飘窗（双侧板）", titleFont, Brushes.GreenYellow, startX - (b + c), startY - (b + c))
        End Using

        ' With sizes(2) nonzero the dimension chain runs from 3/8 to 19/40 of Length with ticks at
        ' 3/8, 2/5 and 19/40, under text boxes 2 and 3; with zero it covers only 3/8 to 2/5,
        ' beside box 2.
        If sizes(2) <> 0 Then
            g.DrawLine(Pens.White, startX + Length * 3 / 8, startY + Width / 2 + c, startX + Length * 19 / 40, startY + Width / 2 + c)
            g.DrawLine(Pens.White, startX + Length * 3 / 8, startY + Width / 2, startX + Length * 3 / 8, startY + Width / 2 + 2 * c)
            g.DrawLine(Pens.White, startX + Length * 2 / 5, startY + Width / 2, startX + Length * 2 / 5, startY + Width / 2 + 2 * c)
            g.DrawLine(Pens.White, startX + Length * 19 / 40, startY + Width / 2, startX + Length * 19 / 40, startY + Width / 2 + 2 * c)
        Else
            g.DrawLine(Pens.White, startX + Length * 3 / 8, startY + Width / 2 + c, startX + Length * 2 / 5, startY + Width / 2 + c)
            g.DrawLine(Pens.White, startX + Length * 3 / 8, startY + Width / 2, startX + Length * 3 / 8, startY + Width / 2 + 2 * c)
            g.DrawLine(Pens.White, startX + Length * 2 / 5, startY + Width / 2, startX + Length * 2 / 5, startY + Width / 2 + 2 * c)
        End If

        '施工窗一
        g.DrawLine(Pens.White, startX + Length * 11 / 16 - c / 2, startY + Width * 5 / 32, startX + Length * 11 / 16 - c / 2, startY + Width * 13 / 16)
        ' Together with the vertical line just left of 11/16, these ticks at 5/32, 7/32, 3/4 and
        ' 13/16 of Width split the height into the segments labelled by text boxes 7, 8 and 9.
        g.DrawLine(Pens.White, startX + Length * 11 / 16 - c, startY + Width * 5 / 32, startX + Length * 11 / 16, startY + Width * 5 / 32)
        g.DrawLine(Pens.White, startX + Length * 11 / 16 - c, startY + Width * 7 / 32, startX + Length * 11 / 16, startY + Width * 7 / 32)
        g.DrawLine(Pens.White, startX + Length * 11 / 16 - c, startY + Width * 3 / 4, startX + Length * 11 / 16, startY + Width * 3 / 4)
        g.DrawLine(Pens.White, startX + Length * 11 / 16 - c, startY + Width * 13 / 16, startX + Length * 11 / 16, startY + Width * 13 / 16)
        ' The right-hand dimension at Length + c spans 1/4 to 7/8 of Width with ticks at 1/4, 3/4
        ' and 7/8, giving the two segments labelled by boxes 6 and 10.
        g.DrawLine(Pens.White, startX + Length + c, startY + Width / 4, startX + Length + c, startY + Width * 7 / 8)
        g.DrawLine(Pens.White, startX + Length, startY + Width / 4, startX + Length + 2 * c, startY + Width / 4)
        g.DrawLine(Pens.White, startX + Length, startY + Width * 3 / 4, startX + Length + 2 * c, startY + Width * 3 / 4)
        g.DrawLine(Pens.White, startX + Length, startY + Width * 7 / 8, startX + Length + 2 * c, startY + Width * 7 / 8)

        ' A nonzero sizes(4) adds the upper segment from 1/8 to 19/80 of Width for box 5 above the
        ' 19/80 to 13/32 segment for box 4; with zero only the lower segment is drawn.
        If sizes(4) <> 0 Then
            g.DrawLine(Pens.White, startX + Length * 19 / 40 + c / 2, startY + Width / 8, startX + Length * 19 / 40 + c / 2, startY + Width * 13 / 32)
            g.DrawLine(Pens.White, startX + Length * 19 / 40, startY + Width / 8, startX + Length * 19 / 40 + c, startY + Width / 8)
            g.DrawLine(Pens.White, startX + Length * 19 / 40, startY + Width * 19 / 80, startX + Length * 19 / 40 + c, startY + Width * 19 / 80)
            g.DrawLine(Pens.White, startX + Length * 19 / 40, startY + Width * 13 / 32, startX + Length * 19 / 40 + c, startY + Width * 13 / 32)
        Else
            g.DrawLine(Pens.White, startX + Length * 19 / 40 + c / 2, startY + Width * 19 / 80, startX + Length * 19 / 40 + c / 2, startY + Width * 13 / 32)
            g.DrawLine(Pens.White, startX + Length * 19 / 40, startY + Width * 19 / 80, startX + Length * 19 / 40 + c, startY + Width * 19 / 80)
            g.DrawLine(Pens.White, startX + Length * 19 / 40, startY + Width * 13 / 32, startX + Length * 19 / 40 + c, startY + Width * 13 / 32)
        End If

        ' A nonzero sizes(0) draws the left dimension from 29/40 to 67/80 of Width beside box 1;
        ' with zero only the tick at 29/40 remains.
        If sizes(0) <> 0 Then
            g.DrawLine(Pens.White, startX - c / 2, startY + Width * 67 / 80, startX - c / 2, startY + Width * 29 / 40)
            g.DrawLine(Pens.White, startX - c, startY + Width * 67 / 80, startX, startY + Width * 67 / 80)
            g.DrawLine(Pens.White, startX - c, startY + Width * 29 / 40, startX, startY + Width * 29 / 40)
        Else
            g.DrawLine(Pens.White, startX - c, startY + Width * 29 / 40, startX, startY + Width * 29 / 40)
        End If

    End Sub
End Class
