' Draws a schematic of a trapezoid bay window with two side plates and puts twelve editable
' dimension boxes over it. The drawing goes to the shared Graphics g, inside a Length by Width box
' centred on CenterPt. The left third shows the wall opening in plan, and the right side shows the
' top and bottom plates against the wall in section. Entries 3, 4 and 6 of sizes choose which
' plate outlines, dimension chains and marker strokes are drawn. Every box is also appended to
' textCol, so the caller can read the edited values back.
Imports System.Drawing.Imaging
Imports CadLib
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports SqlDB

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' 梯形飘窗（双侧板）
    ''' </summary>
    Private Sub tixingshuangce(ByVal pnlshow As System.Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' b is used below as the gap between an outline and its dimension line, and c as half the
        ' length of each tick mark.
        b = a / 5
        c = b / 2
        Dim OriginX As Single
        Dim OriginY As Single
        ' Origin is the top-left corner of the drawing box; for example, CenterPt (200,150) with
        ' Length 300 and Width 240 gives (50,30).
        OriginX = CenterPt.X - Length / 2
        OriginY = CenterPt.Y - Width / 2
        ' The panel is emptied before new boxes are added, so repeated calls do not stack
        ' controls.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim point As Point
        ' Box i shows sizes(i - 1), so sizes needs at least twelve entries, and textCol receives
        ' the boxes in order 1 to 12.
        For i As Integer = 1 To 12
            Dim spp As TextBox = New TextBox
            spp.Name = i
            spp.Font = font
            spp.Text = sizes(i - 1)
            ' The width grows with the text, so "1200" gives (4 + 1) * 6 = 30 pixels.
            spp.Width = (spp.Text.Length + 1) * 6
            spp.BackColor = System.Drawing.Color.Black
            spp.BorderStyle = BorderStyle.None
            spp.ForeColor = System.Drawing.Color.LawnGreen

            ' Each position sits beside the dimension line it labels; for example, boxes 9, 10 and
            ' 11 follow the three segments of the chain at Length * 2/3 - b.
            Select Case i
                Case 1
                    ' With Origin (50,30) and Length 300, the x here is 50 + 50 - 15 = 85. Single
                    ' values passed to Point are converted to whole pixels.
                    point = New Point(OriginX + Length / 6 - 15, OriginY + Width * 7 / 9 + b + 3)
                Case 2
                    point = New Point(OriginX + Length / 6 - 13, OriginY + Width * 2 / 3 + b - 15)
                Case 3
                    point = New Point(OriginX - b - 30, OriginY + Width * 21 / 48)
                Case 4
                    point = New Point(OriginX + Length * 13 / 48 + Width / 48, OriginY + Width / 3)
                Case 5
                    point = New Point(OriginX - b - 30, OriginY + Width * 13 / 48 - 7)
                Case 6
                    point = New Point(OriginX + Length / 6 - 15, OriginY + Width / 4 - b - 15)
                Case 7
                    point = New Point(OriginX + Length / 24 - 30, OriginY + Width / 3)
                Case 8
                    point = New Point(OriginX + Length + b, OriginY + Width / 3 - 4)
                Case 9
                    point = New Point(OriginX + Length * 2 / 3 - b - 25, OriginY + Width / 12)
                Case 10
                    point = New Point(OriginX + Length * 2 / 3 - b - 25, OriginY + Width / 3 - 4)
                Case 11
                    point = New Point(OriginX + Length * 2 / 3 - b - 25, OriginY + Width * 5 / 9 - 4)
                Case 12
                    point = New Point(OriginX + Length + 5, OriginY + Width * 21 / 36 - 5)
            End Select
            spp.Location = point
            pnlshow.Controls.Add(spp)
            textCol.Add(spp)
        Next
        '=======================================================绘图================================================================================================
        '绘制边线
        g.DrawLine(Pens.DarkGray, OriginX, OriginY + Width * 2 / 3, OriginX + Length / 3, OriginY + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, OriginX, OriginY + Width * 7 / 12, OriginX + Length / 3, OriginY + Width * 7 / 12)
        g.DrawLine(Pens.DarkGray, OriginX + Length / 12, OriginY + Width * 7 / 12, OriginX + Length / 12, OriginY + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, OriginX + Length / 4, OriginY + Width * 7 / 12, OriginX + Length / 4, OriginY + Width * 2 / 3)
        ' DrawDTPC receives the same three entries of sizes that switch the side-plate drawing on
        ' and off further down.
        DrawDTPC(sizes(3), sizes(4), sizes(6), OriginX, OriginY)

        ' The vertical band between Length 23/24 and Length is the wall in section, and the
        ' rectangle below it marks the opening.
        g.DrawLine(Pens.DarkGray, OriginX + Length, OriginY, OriginX + Length, OriginY + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, OriginX + Length * 23 / 24, OriginY, OriginX + Length * 23 / 24, OriginY + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, OriginX + Length * 23 / 24, OriginY + Width / 18, OriginX + Length, OriginY + Width / 18)
        g.DrawLine(Pens.DarkGray, OriginX + Length * 23 / 24, OriginY + Width / 6, OriginX + Length, OriginY + Width / 6)

        g.DrawRectangle(Pens.Yellow, CInt(OriginX + Length * 23 / 24), CInt(OriginY + Width * 19 / 36), CInt(Length / 24), CInt(Width / 9))
        ' A zero in sizes(4) draws short top and bottom plates ending at Length 101/144, joined by
        ' one vertical line. Otherwise the plates reach Length 2/3 and are joined by two closely
        ' spaced verticals.
        If sizes(4) = 0 Then
            Dim pts4 As New PointF(OriginX + Length * 23 / 24, OriginY + Width / 12)
            Dim pts5 As New PointF(OriginX + Length * 101 / 144, OriginY + Width / 12)
            Dim pts6 As New PointF(OriginX + Length * 101 / 144, OriginY + Width * 5 / 36)
            Dim pts7 As New PointF(OriginX + Length * 23 / 24, OriginY + Width * 5 / 36)
            Dim pts As PointF() = {pts4, pts5, pts6, pts7}
            ' DrawLines leaves the polyline open, so the plate outline stays unclosed on the wall
            ' side.
            g.DrawLines(Pens.Yellow, pts)
            Dim pts8 As New PointF(OriginX + Length * 23 / 24, OriginY + Width * 19 / 36)
            Dim pts9 As New PointF(OriginX + Length * 101 / 144, OriginY + Width * 19 / 36)
            Dim pts10 As New PointF(OriginX + Length * 101 / 144, OriginY + Width * 7 / 12)
            Dim pts11 As New PointF(OriginX + Length * 23 / 24, OriginY + Width * 7 / 12)
            Dim ptsa As PointF() = {pts8, pts9, pts10, pts11}
            g.DrawLines(Pens.Yellow, ptsa)
            g.DrawLine(Pens.Yellow, OriginX + Length * 101 / 144, OriginY + Width * 5 / 36, OriginX + Length * 101 / 144, OriginY + Width * 19 / 36)
        Else
            Dim pts4 As New PointF(OriginX + Length * 23 / 24, OriginY + Width / 12)
            Dim pts5 As New PointF(OriginX + Length * 2 / 3, OriginY + Width / 12)
            Dim pts6 As New PointF(OriginX + Length * 2 / 3, OriginY + Width * 5 / 36)
            Dim pts7 As New PointF(OriginX + Length * 23 / 24, OriginY + Width * 5 / 36)
            Dim pts As PointF() = {pts4, pts5, pts6, pts7}
            g.DrawLines(Pens.Yellow, pts)
            Dim pts8 As New PointF(OriginX + Length * 23 / 24, OriginY + Width * 19 / 36)
            Dim pts9 As New PointF(OriginX + Length * 2 / 3, OriginY + Width * 19 / 36)
            Dim pts10 As New PointF(OriginX + Length * 2 / 3, OriginY + Width * 7 / 12)
            Dim pts11 As New PointF(OriginX + Length * 23 / 24, OriginY + Width * 7 / 12)
            Dim ptsa As PointF() = {pts8, pts9, pts10, pts11}
            g.DrawLines(Pens.Yellow, ptsa)
            g.DrawLine(Pens.Yellow, OriginX + Length * 25 / 36, OriginY + Width * 5 / 36, OriginX + Length * 25 / 36, OriginY + Width * 19 / 36)
            g.DrawLine(Pens.Yellow, OriginX + Length * 51 / 72, OriginY + Width * 5 / 36, OriginX + Length * 51 / 72, OriginY + Width * 19 / 36)
        End If


        ' Each dimension line is drawn with a perpendicular tick of length 2c at each end. This
        ' one spans the opening below the wall and is labelled by box 2.
        g.DrawLine(Pens.White, OriginX + Length / 12, OriginY + Width * 2 / 3 + b, OriginX + Length / 4, OriginY + Width * 2 / 3 + b)
        g.DrawLine(Pens.White, OriginX + Length / 12, OriginY + Width * 2 / 3 + b - c, OriginX + Length / 12, OriginY + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, OriginX + Length / 4, OriginY + Width * 2 / 3 + b - c, OriginX + Length / 4, OriginY + Width * 2 / 3 + b + c)

        ' This dimension sits b above Width/4, across the glazing between the side plates, and is
        ' labelled by box 6.
        g.DrawLine(Pens.White, OriginX + Length * 5 / 48 + Width / 34 - 1, OriginY + Width / 4 - b, OriginX + Length * 11 / 48 - Width / 48 - 1, OriginY + Width / 4 - b)
        g.DrawLine(Pens.White, OriginX + Length * 5 / 48 + Width / 34 - 1, OriginY + Width / 4 - b - c, OriginX + Length * 5 / 48 + Width / 34 - 1, OriginY + Width / 4 - b + c)
        g.DrawLine(Pens.White, OriginX + Length * 11 / 48 - Width / 48 - 1, OriginY + Width / 4 - b - c, OriginX + Length * 11 / 48 - Width / 48 - 1, OriginY + Width / 4 - b + c)

        ' This dimension sits b below Width 7/9 and is labelled by box 1.
        g.DrawLine(Pens.White, OriginX + Length / 48 + Width / 24, OriginY + Width * 7 / 9 + b, OriginX + Length * 5 / 16 - Width / 24, OriginY + Width * 7 / 9 + b)
        g.DrawLine(Pens.White, OriginX + Length / 48 + Width / 24, OriginY + Width * 7 / 9 + b - c, OriginX + Length / 48 + Width / 24, OriginY + Width * 7 / 9 + b + c)
        g.DrawLine(Pens.White, OriginX + Length * 5 / 16 - Width / 24, OriginY + Width * 7 / 9 + b - c, OriginX + Length * 5 / 16 - Width / 24, OriginY + Width * 7 / 9 + b + c)

        ' With sizes(4) nonzero, the left chain runs from Width 7/12 up to Width/4 with a middle
        ' tick at Width 7/24, giving two segments for boxes 3 and 5. With zero, only the lower
        ' segment is drawn, but box 5 is still placed.
        If sizes(4) <> 0 Then
            g.DrawLine(Pens.White, OriginX - (b + c), OriginY + Width * 7 / 12, OriginX - (b + c), OriginY + Width / 4)
            g.DrawLine(Pens.White, OriginX - (b + 2 * c), OriginY + Width * 7 / 12, OriginX - b, OriginY + Width * 7 / 12)
            g.DrawLine(Pens.White, OriginX - (b + 2 * c), OriginY + Width * 7 / 24, OriginX - b, OriginY + Width * 7 / 24)
            g.DrawLine(Pens.White, OriginX - (b + 2 * c), OriginY + Width / 4, OriginX - b, OriginY + Width / 4)
        Else
            g.DrawLine(Pens.White, OriginX - (b + c), OriginY + Width * 7 / 12, OriginX - (b + c), OriginY + Width * 7 / 24)
            g.DrawLine(Pens.White, OriginX - (b + 2 * c), OriginY + Width * 7 / 12, OriginX - b, OriginY + Width * 7 / 12)
            g.DrawLine(Pens.White, OriginX - (b + 2 * c), OriginY + Width * 7 / 24, OriginX - b, OriginY + Width * 7 / 24)
        End If

        ' Each short slanted stroke is drawn only when its entry in sizes is nonzero.
        If sizes(6) <> 0 Then
            g.DrawLine(Pens.White, OriginX + Length * 3 / 48 + Width / 24, OriginY + Width * 5 / 12, OriginX + Length * 3 / 48 - Width / 96, OriginY + Width * 14 / 36)
        End If
        If sizes(3) <> 0 Then
            g.DrawLine(Pens.White, OriginX + Length * 13 / 48 - Width / 24, OriginY + Width * 5 / 12, OriginX + Length * 13 / 48 + Width / 96, OriginY + Width * 14 / 36)
        End If


        ' This vertical chain has ticks at Width/12, 5/36, 19/36 and 7/12, which gives three
        ' segments matched by boxes 9, 10 and 11.
        g.DrawLine(Pens.White, OriginX + Length * 2 / 3 - b, OriginY + Width / 12, OriginX + Length * 2 / 3 - b, OriginY + Width * 7 / 12)
        g.DrawLine(Pens.White, OriginX + Length * 2 / 3 - b - c, OriginY + Width / 12, OriginX + Length * 2 / 3 - b + c, OriginY + Width / 12)
        g.DrawLine(Pens.White, OriginX + Length * 2 / 3 - b - c, OriginY + Width * 5 / 36, OriginX + Length * 2 / 3 - b + c, OriginY + Width * 5 / 36)
        g.DrawLine(Pens.White, OriginX + Length * 2 / 3 - b - c, OriginY + Width * 19 / 36, OriginX + Length * 2 / 3 - b + c, OriginY + Width * 19 / 36)
        g.DrawLine(Pens.White, OriginX + Length * 2 / 3 - b - c, OriginY + Width * 7 / 12, OriginX + Length * 2 / 3 - b + c, OriginY + Width * 7 / 12)
        '=====================
        g.DrawLine(Pens.White, OriginX + Length + b, OriginY + Width / 6, OriginX + Length + b, OriginY + Width * 23 / 36)
        g.DrawLine(Pens.White, OriginX + Length + b - c, OriginY + Width * 19 / 36, OriginX + Length + b + c, OriginY + Width * 19 / 36)
        g.DrawLine(Pens.White, OriginX + Length + b - c, OriginY + Width / 6, OriginX + Length + b + c, OriginY + Width / 6)
        g.DrawLine(Pens.White, OriginX + Length + b - c, OriginY + Width * 23 / 36, OriginX + Length + b + c, OriginY + Width * 23 / 36)

        ' The label font size scales with Length. Assigning to Integer rounds the value, so Length
        ' 280 gives 10, and Length 20 gives 0.71, which rounds to 1.
        Dim Distance As Integer = Length / 28
        ' Length 10 rounds to 0. A Font must have a positive size, so the value is raised to 1.
        If Distance < 1 Then
            Distance = 1
        End If
        '绘制文字

        Using labelFont As New Font("宋体", Distance)
        ' The labels read window opening, glass window, side plate twice, top plate, bottom plate,
        ' and window and opening stacked on the wall. Each is offset by multiples of Distance so
        ' it stays roughly centred as the font size changes.
        g.DrawString("窗洞", labelFont, Brushes.White, OriginX + Length / 6 - Distance - 2, OriginY + Width * 5 / 8 - Distance / 2)
        g.DrawString("玻璃窗", labelFont, Brushes.White, OriginX + Length / 6 - (Distance * 3) / 2 - 5, OriginY + Width * 7 / 24 + 4)
        g.DrawString("侧板", labelFont, Brushes.White, OriginX + Length / 16 - Distance, OriginY + Width / 2 - 5)
        g.DrawString("侧板", labelFont, Brushes.White, OriginX + Length * 13 / 48 - Distance * 2, OriginY + Width / 2 - 5)
        g.DrawString("顶板", labelFont, Brushes.White, OriginX + Length * 5 / 6 - Distance * 2, OriginY + Width / 12 - Distance)
        g.DrawString("底板", labelFont, Brushes.White, OriginX + Length * 5 / 6 - Distance * 2, OriginY + Width * 7 / 12)
        g.DrawString("窗", labelFont, Brushes.White, OriginX + Length * 23 / 24 - Distance / 4, OriginY + Width / 6 + Distance - 1)
        g.DrawString("洞", labelFont, Brushes.White, OriginX + Length * 23 / 24 - Distance / 4, OriginY + Width / 2 - Distance * 2 + 1)
        ' The title is placed up and to the left of Origin, by three and two times the font size.
        g.DrawString("梯形飘窗（双侧板）", labelFont, Brushes.White, OriginX - Distance * 3, OriginY - Distance * 2)
        End Using
    End Sub

End Class
