' Draws a dimensioned preview of a trapezoid bay window with a left side plate onto a panel.
' tixingzuoce first rebuilds the panel's editable size boxes from the sizes array, then draws the
' frame, dimension lines and labels through g. It calls DrawLTPC for the trapezoid outline.
' Everything is placed by fixed fractions of the window length and width, measured from a corner
' derived from the shared CenterPt. sizes(3) and sizes(5) act as zero/non-zero switches that
' change the outline in both routines.
Imports System.Drawing
Imports System.Windows.Forms
Imports CadLib

Partial Public Class FuncGraphyClass


#Region "梯形窗子程序"
    ''' <summary>
    ''' Lays out eleven text boxes showing sizes(0) to sizes(10) and draws the matching sketch.
    ''' sizes needs at least eleven entries or the loop fails on the index. textCol receives every
    ''' new box, so the caller can read edited values back. graphyid is not read here.
    ''' </summary>
    Private Sub tixingzuoce(ByVal pnlshow As System.Windows.Forms.Panel, _
                            ByVal graphyid As Integer, _
                            ByVal winLength As Double, ByVal winWidth As Double, _
                            ByVal sizes() As Integer, ByRef textCol As Collection)

        ' b is a fifth of a and serves as the gap between the sketch and a dimension line. c is
        ' half of b and is the half-length of each tick, so a tick spans 2c = b.
        b = a / 5
        c = b / 2
        ' Top-left corner of the sketch, centred on CenterPt. For example, with CenterPt (300,
        ' 250), winLength 480 and winWidth 360, LeftX = 60 and LeftY = 70.
        Dim LeftX As Single = CenterPt.X - winLength / 2
        Dim LeftY As Single = CenterPt.Y - winWidth / 2
        Dim p As Point

        ' The panel is emptied before new boxes are added, so repeated calls do not stack boxes
        ' from an earlier drawing.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()

        For i As Integer = 1 To 11
            Dim inset As New TextBox
            ' Each box's name is its 1-based index, which maps box i back to sizes(i - 1).
            inset.Name = CStr(i)
            inset.Font = font
            inset.Text = CStr(sizes(i - 1))
            ' The width is about six pixels per character plus one spare. A value of 1200 gives (4
            ' + 1) * 6 = 30 pixels.
            inset.Width = (inset.Text.Length + 1) * 6
            inset.BackColor = Drawing.Color.Black
            inset.BorderStyle = BorderStyle.None
            inset.ForeColor = Drawing.Color.LawnGreen

            ' Each box sits beside the dimension line it labels below. The Double expressions are
            ' converted to the Integer fields of Point, so positions are rounded to whole pixels.
            Select Case i
                Case 1
                    p = New Point(LeftX + winLength / 6 - 15, LeftY + winWidth * 7 / 9 + b + 3)
                Case 2
                    p = New Point(LeftX + winLength / 6 - 13, LeftY + winWidth * 2 / 3 + b - 15)
                Case 3
                    p = New Point(LeftX + winLength * 5 / 16 + winWidth / 48 + c + 1, LeftY + winWidth * 21 / 48 - 7)
                Case 4
                    p = New Point(LeftX + winLength * 5 / 16 + winWidth / 48 + c + 1, LeftY + winWidth * 13 / 48 - 7)
                Case 5
                    p = New Point(LeftX + winLength / 6 - 15, LeftY + winWidth / 4 - b - 15)
                Case 6
                    p = New Point(LeftX + winLength / 24 - 30, LeftY + winWidth / 3)
                Case 7
                    p = New Point(LeftX + winLength + b, LeftY + winWidth / 3 - 4)
                Case 8
                    p = New Point(LeftX + winLength * 2 / 3 - b - 25, LeftY + winWidth / 12)
                Case 9
                    p = New Point(LeftX + winLength * 2 / 3 - b - 25, LeftY + winWidth / 3 - 4)
                Case 10
                    p = New Point(LeftX + winLength * 2 / 3 - b - 25, LeftY + winWidth * 5 / 9 - 4)
                Case 11
                    p = New Point(LeftX + winLength + 5, LeftY + winWidth * 21 / 36 - 5)
            End Select
            inset.Location = p
            pnlshow.Controls.Add(inset)
            ' Boxes are appended in index order, so textCol ends with box 1 first and box 11 last.
            textCol.Add(inset)
        Next

        '框架的Line
        '左边为窗花的形位置，需要另外计算
        g.DrawLine(Pens.DarkGray, LeftX, LeftY + CSng(winWidth * 2 / 3), LeftX + CSng(winLength / 3), LeftY + CSng(winWidth * 2 / 3))
        ' With the line above, this outlines the left window-hole band, between 7/12 and 2/3 of
        ' the width and across the left third of the length. The two verticals below close it at
        ' 1/12 and 1/4 of the length.
        g.DrawLine(Pens.DarkGray, LeftX, LeftY + CSng(winWidth * 7 / 12), LeftX + CSng(winLength / 3), LeftY + CSng(winWidth * 7 / 12))
        g.DrawLine(Pens.DarkGray, LeftX + CSng(winLength / 12), LeftY + CSng(winWidth * 7 / 12), LeftX + CSng(winLength / 12), LeftY + CSng(winWidth * 2 / 3))
        g.DrawLine(Pens.DarkGray, LeftX + CSng(winLength / 4), LeftY + CSng(winWidth * 7 / 12), LeftX + CSng(winLength / 4), LeftY + CSng(winWidth * 2 / 3))
        ' The trapezoid outline depends on sizes(3) and sizes(5). DrawLTPC measures with the
        ' class-level length and width rather than winLength and winWidth, so those must hold the
        ' same values for its lines to meet the frame drawn here.
        DrawLTPC(sizes(3), sizes(5), LeftX, LeftY)
        '给出窗花内形的点数组
        '右边为窗花的外形位置
        g.DrawLine(Pens.DarkGray, LeftX + CSng(winLength), LeftY, LeftX + CSng(winLength), LeftY + CSng(winWidth * 2 / 3))
        ' The right strip runs from 23/24 of the length to the full length. With length 480 it is
        ' 20 pixels wide, from x offset 460 to 480, over the top two thirds of the width.
        g.DrawLine(Pens.DarkGray, LeftX + CSng(winLength * 23 / 24), LeftY, LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth * 2 / 3))
        g.DrawLine(Pens.DarkGray, LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth / 18), LeftX + CSng(winLength), LeftY + CSng(winWidth / 18))
        g.DrawLine(Pens.DarkGray, LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth / 6), LeftX + CSng(winLength), LeftY + CSng(winWidth / 6))
        ' Yellow rectangle in the right strip, from 19/36 to 7/12 of the width (a band of width /
        ' 9).
        g.DrawRectangle(Pens.Yellow, LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth * 19 / 36), CSng(winLength / 24), CSng(winWidth / 9))

        ' A non-zero sizes(3) puts the left end of the right-hand glass outline at 2/3 of the
        ' length and adds two inner verticals. Zero moves that end right to 101/144 and draws one
        ' closing vertical.
        If sizes(3) <> 0 Then
            Dim p1 As New PointF(LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth / 12))
            Dim p2 As New PointF(LeftX + CSng(winLength * 2 / 3), LeftY + CSng(winWidth / 12))
            Dim p3 As New PointF(LeftX + CSng(winLength * 2 / 3), LeftY + CSng(winWidth * 5 / 36))
            Dim p4 As New PointF(LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth * 5 / 36))
            g.DrawLines(Pens.Yellow, New PointF() {p1, p2, p3, p4})
            Dim p5 As New PointF(LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth * 19 / 36))
            Dim p6 As New PointF(LeftX + CSng(winLength * 2 / 3), LeftY + CSng(winWidth * 19 / 36))
            Dim p7 As New PointF(LeftX + CSng(winLength * 2 / 3), LeftY + CSng(winWidth * 7 / 12))
            Dim p8 As New PointF(LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth * 7 / 12))
            g.DrawLines(Pens.Yellow, New PointF() {p5, p6, p7, p8})
            ' The two verticals at 25/36 and 51/72 of the length fall at about 333.3 and 340 for
            ' length 480. Both span from 5/36 to 19/36 of the width.
            g.DrawLine(Pens.Yellow, New PointF(LeftX + CSng(winLength * 25 / 36), LeftY + CSng(winWidth * 5 / 36)), New PointF(LeftX + CSng(winLength * 25 / 36), LeftY + CSng(winWidth * 19 / 36)))
            g.DrawLine(Pens.Yellow, New PointF(LeftX + CSng(winLength * 51 / 72), LeftY + CSng(winWidth * 5 / 36)), New PointF(LeftX + CSng(winLength * 51 / 72), LeftY + CSng(winWidth * 19 / 36)))

        Else
            ' With sizes(3) zero, both outlines start at 101/144 of the length, about 336.7 for
            ' length 480, instead of 320.
            Dim p1 As New PointF(LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth / 12))
            Dim p2 As New PointF(LeftX + CSng(winLength * 101 / 144), LeftY + CSng(winWidth / 12))
            Dim p3 As New PointF(LeftX + CSng(winLength * 101 / 144), LeftY + CSng(winWidth * 5 / 36))
            Dim p4 As New PointF(LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth * 5 / 36))
            g.DrawLines(Pens.Yellow, New PointF() {p1, p2, p3, p4})

            Dim p5 As New PointF(LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth * 19 / 36))
            Dim p6 As New PointF(LeftX + CSng(winLength * 101 / 144), LeftY + CSng(winWidth * 19 / 36))
            Dim p7 As New PointF(LeftX + CSng(winLength * 101 / 144), LeftY + CSng(winWidth * 7 / 12))
            Dim p8 As New PointF(LeftX + CSng(winLength * 23 / 24), LeftY + CSng(winWidth * 7 / 12))
            g.DrawLines(Pens.Yellow, New PointF() {p5, p6, p7, p8})

            g.DrawLine(Pens.Yellow, New PointF(LeftX + CSng(winLength * 101 / 144), LeftY + CSng(winWidth * 5 / 36)), New PointF(LeftX + CSng(winLength * 101 / 144), LeftY + CSng(winWidth * 19 / 36)))
        End If

        '框底板线
        g.DrawLine(Pens.White, LeftX + CSng(winLength / 12), LeftY + CSng(winWidth * 2 / 3 + b), LeftX + CSng(winLength / 4), LeftY + CSng(winWidth * 2 / 3 + b))
        ' Ticks at both ends of the bottom dimension line, each running c above and c below it.
        g.DrawLine(Pens.White, LeftX + CSng(winLength / 12), LeftY + CSng(winWidth * 2 / 3 + b - c), LeftX + CSng(winLength / 12), LeftY + CSng(winWidth * 2 / 3 + b + c))
        g.DrawLine(Pens.White, LeftX + CSng(winLength / 4), LeftY + CSng(winWidth * 2 / 3 + b - c), LeftX + CSng(winLength / 4), LeftY + CSng(winWidth * 2 / 3 + b + c))
        '框侧板
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 48 + winWidth / 34 - 1), LeftY + CSng(winWidth / 4 - b), LeftX + CSng(winLength * 11 / 48 - winWidth / 48 - 1), LeftY + CSng(winWidth / 4 - b))
        ' The side-plate dimension line sits b above the quarter-width line. Its ends mix length
        ' and width fractions, so they move when either dimension changes.
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 48 + winWidth / 34 - 1), LeftY + CSng(winWidth / 4 - b - c), LeftX + CSng(winLength * 5 / 48 + winWidth / 34 - 1), LeftY + CSng(winWidth / 4 - b + c))
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 11 / 48 - winWidth / 48 - 1), LeftY + CSng(winWidth / 4 - b - c), LeftX + CSng(winLength * 11 / 48 - winWidth / 48 - 1), LeftY + CSng(winWidth / 4 - b + c))
        '框顶板线
        g.DrawLine(Pens.White, LeftX + CSng(winLength / 48 + winWidth / 24), LeftY + CSng(winWidth * 7 / 9 + b), LeftX + CSng(winLength * 5 / 16 - winWidth / 24), LeftY + CSng(winWidth * 7 / 9 + b))
        ' The top-plate dimension sits b below 7/9 of the width, under the sketch, and is labelled
        ' by text box 1.
        g.DrawLine(Pens.White, LeftX + CSng(winLength / 48 + winWidth / 24), LeftY + CSng(winWidth * 7 / 9 + b - c), LeftX + CSng(winLength / 48 + winWidth / 24), LeftY + CSng(winWidth * 7 / 9 + b + c))
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 16 - winWidth / 24), LeftY + CSng(winWidth * 7 / 9 + b - c), LeftX + CSng(winLength * 5 / 16 - winWidth / 24), LeftY + CSng(winWidth * 7 / 9 + b + c))
        '玻璃窗左侧板线
        If sizes(3) <> 0 Then
            ' The vertical dimension beside the glass runs up to 1/4 of the width when sizes(3) is
            ' non-zero, or only to 7/24 when it is zero. That matches the outline top DrawLTPC
            ' chooses from the same value. The tick at 7/24 is drawn in both cases.
            g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + c), LeftY + CSng(winWidth * 7 / 12), LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + c), LeftY + CSng(winWidth / 4))
            g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 16 + winWidth / 48), LeftY + CSng(winWidth * 7 / 12), LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + 2 * c), LeftY + CSng(winWidth * 7 / 12))
            g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 16 + winWidth / 48), LeftY + CSng(winWidth * 7 / 24), LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + 2 * c), LeftY + CSng(winWidth * 7 / 24))
            g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 16 + winWidth / 48), LeftY + CSng(winWidth / 4), LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + 2 * c), LeftY + CSng(winWidth / 4))
        Else
            g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + c), LeftY + CSng(winWidth * 7 / 12), LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + c), LeftY + CSng(winWidth * 7 / 24))
            g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 16 + winWidth / 48), LeftY + CSng(winWidth * 7 / 12), LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + 2 * c), LeftY + CSng(winWidth * 7 / 12))
            g.DrawLine(Pens.White, LeftX + CSng(winLength * 5 / 16 + winWidth / 48), LeftY + CSng(winWidth * 7 / 24), LeftX + CSng(winLength * 5 / 16 + winWidth / 48 + 2 * c), LeftY + CSng(winWidth * 7 / 24))
        End If
        If sizes(5) <> 0 Then
            ' A short diagonal mark near the left side, drawn only when sizes(5) is non-zero.
            g.DrawLine(Pens.White, LeftX + CSng(winLength * 3 / 48 + winWidth / 24), LeftY + CSng(winWidth * 5 / 12), LeftX + CSng(winLength * 3 / 48 - winWidth / 96), LeftY + CSng(winWidth * 14 / 36))
        End If
        '玻璃窗右侧板线
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 2 / 3 - b), LeftY + CSng(winWidth / 12), LeftX + CSng(winLength * 2 / 3 - b), LeftY + CSng(winWidth * 7 / 12))
        ' Four ticks across the right glass dimension line, at 1/12, 5/36, 19/36 and 7/12 of the
        ' width. They mark the edges of the two yellow outlines drawn earlier.
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 2 / 3 - b - c), LeftY + CSng(winWidth / 12), LeftX + CSng(winLength * 2 / 3 - b + c), LeftY + CSng(winWidth / 12))
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 2 / 3 - b - c), LeftY + CSng(winWidth * 5 / 36), LeftX + CSng(winLength * 2 / 3 - b + c), LeftY + CSng(winWidth * 5 / 36))
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 2 / 3 - b - c), LeftY + CSng(winWidth * 19 / 36), LeftX + CSng(winLength * 2 / 3 - b + c), LeftY + CSng(winWidth * 19 / 36))
        g.DrawLine(Pens.White, LeftX + CSng(winLength * 2 / 3 - b - c), LeftY + CSng(winWidth * 7 / 12), LeftX + CSng(winLength * 2 / 3 - b + c), LeftY + CSng(winWidth * 7 / 12))

        '右边框开间线
        g.DrawLine(Pens.White, LeftX + CSng(winLength + b), LeftY + CSng(winWidth / 6), LeftX + CSng(winLength + b), LeftY + CSng(winWidth * 23 / 36))
        ' The rightmost dimension stands b outside the frame, from 1/6 to 23/36 of the width. Its
        ' middle tick at 19/36 splits it into the two spans labelled by boxes 7 and 11.
        g.DrawLine(Pens.White, LeftX + CSng(winLength + b - c), LeftY + CSng(winWidth * 19 / 36), LeftX + CSng(winLength + b + c), LeftY + CSng(winWidth * 19 / 36))
        g.DrawLine(Pens.White, LeftX + CSng(winLength + b - c), LeftY + CSng(winWidth / 6), LeftX + CSng(winLength + b + c), LeftY + CSng(winWidth / 6))
        g.DrawLine(Pens.White, LeftX + CSng(winLength + b - c), LeftY + CSng(winWidth * 23 / 36), LeftX + CSng(winLength + b + c), LeftY + CSng(winWidth * 23 / 36))


        ' The label size scales with length: 480 / 28 = 17.14 becomes 17. Very short lengths round
        ' to 0, and the floor of 1 keeps the font size positive.
        Dim sy As Integer = winLength / 28
        If sy < 1 Then sy = 1
        ' The font is created per call and disposed when the Using block ends, so none is left
        ' open between drawings.
        Using labelFont As New Drawing.Font("宋体", sy)
            g.DrawString("窗洞", labelFont, Brushes.White, LeftX + CSng(winLength / 6) - sy - 2, LeftY + CSng(winWidth * 5 / 8 - sy / 2))
            g.DrawString("玻璃窗", labelFont, Brushes.White, LeftX + CSng(winLength / 6 - sy * 3 / 2) - 5, LeftY + CSng(winWidth * 7 / 24) + 4)
            g.DrawString("侧板", labelFont, Brushes.White, LeftX + CSng(winLength / 16 - sy), LeftY + CSng(winWidth / 2) - 5)
            g.DrawString("顶板", labelFont, Brushes.White, LeftX + CSng(winLength * 5 / 6 - sy * 2), LeftY + CSng(winWidth / 12) - sy)
            g.DrawString("底板", labelFont, Brushes.White, LeftX + CSng(winLength * 5 / 6 - sy * 2), LeftY + CSng(winWidth * 7 / 12))
            g.DrawString("窗", labelFont, Brushes.White, LeftX + CSng(winLength * 23 / 24 - sy / 4), LeftY + CSng(winWidth / 6) + sy - 1)
            g.DrawString("洞", labelFont, Brushes.White, LeftX + CSng(winLength * 23 / 24 - sy / 4), LeftY + CSng(winWidth / 2 - sy * 2) + 1)
            ' The title sits up and to the left of the corner, offset by multiples of the font
            ' size so it clears the sketch as the font grows.
            g.DrawString("梯形飘窗（左侧板）", labelFont, Brushes.White, LeftX - sy * 3, LeftY - sy * 2)
        End Using
    End Sub
    '止梯形玻璃窗
    Private Sub DrawLTPC(ByVal size3 As Integer, _
                         ByVal size5 As Integer, _
                         ByVal leftx As Single, ByVal lefty As Single)
        '止是/否有窗花/格,(size3,size5)0无,非0有,=0无
        If size3 <> 0 And size5 <> 0 Then
            ' Both switches non-zero: a grey trapezoid from 7/12 of the width up to 1/4. Then come
            ' yellow edges and a second inner edge offset by about two pixels, which gives the
            ' plate a visible thickness.
            Dim lt As New PointF(leftx + CSng(length / 48 - width / 48), lefty + CSng(width * 7 / 12))
            Dim lm As New PointF(leftx + CSng(length * 5 / 48 - width / 48), lefty + CSng(width / 4))
            Dim rm As New PointF(leftx + CSng(length * 5 / 48 + width / 24), lefty + CSng(width / 4))
            Dim rt As New PointF(leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLines(Drawing.Pens.DarkGray, New PointF() {lt, lm, rm, rt})
            ' The top edge of the yellow outline starts where the grey trapezoid's upper right
            ' corner ends, so the two shapes share that point.
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 5 / 48 + width / 24), lefty + CSng(width / 4)), New PointF(leftx + CSng(length * 11 / 48 + width / 48), lefty + CSng(width / 4)))
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 + width / 48), lefty + CSng(width / 4)), New PointF(leftx + CSng(length * 5 / 16 + width / 48), lefty + CSng(width * 7 / 12)))
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 5 / 48 + width / 34), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 11 / 48 - width / 48), lefty + CSng(width * 7 / 24)))
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 - width / 48), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 5 / 16 - width / 36), lefty + CSng(width * 7 / 12)))
            ' This pair repeats the two lines above shifted by one to two pixels, drawing the
            ' inner face as a double line.
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 5 / 48 + width / 34 - 1), lefty + CSng(width * 7 / 24 + 2)), New PointF(leftx + CSng(length * 11 / 48 - width / 48 - 1), lefty + CSng(width * 7 / 24 + 2)))
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 - width / 48 - 1), lefty + CSng(width * 7 / 24 + 2)), New PointF(leftx + CSng(length * 5 / 16 - width / 36 - 2), lefty + CSng(width * 7 / 12)))

        ElseIf size3 = 0 And size5 <> 0 Then '3无，5有
            ' With sizes(3) zero, the trapezoid top drops from 1/4 to 7/24 of the width. For width
            ' 360 that is 105 instead of 90, so the outline is shorter.
            Dim lt As New PointF(leftx + CSng(length / 48 - width / 48), lefty + CSng(width * 7 / 12))
            Dim lm As New PointF(leftx + CSng(length * 5 / 48 - width / 48), lefty + CSng(width * 7 / 24))
            Dim rm As New PointF(leftx + CSng(length * 5 / 48 + width / 24), lefty + CSng(width * 7 / 24))
            Dim rt As New PointF(leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 12))
            g.DrawLines(Drawing.Pens.DarkGray, New PointF() {lt, lm, rm, rt})
            ' The doubled diagonal here is made from two lines two pixels apart, rather than the
            ' offset pairs used when sizes(3) is non-zero.
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 + width / 36), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 5 / 16 + width / 48), lefty + CSng(width * 7 / 12))) '右上斜点
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 5 / 48 + width / 24), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 11 / 48 + width / 36), lefty + CSng(width * 7 / 24))) '左开间线
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 - width / 48), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 5 / 16 - width / 36), lefty + CSng(width * 7 / 12))) '左下斜点
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 - width / 48 - 2), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 5 / 16 - width / 36 - 2), lefty + CSng(width * 7 / 12))) '左下斜点+1

        ElseIf size3 <> 0 And size5 = 0 Then '3有，5无
            ' With sizes(5) zero, only the right grey slant is drawn and the left slant and top
            ' are omitted. The yellow lines follow the same 1/4-height layout as the first branch.
            g.DrawLine(Pens.DarkGray, New PointF(leftx + CSng(length * 5 / 48 + width / 24), lefty + CSng(width / 4)), New PointF(leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 12))) '左垂线
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 5 / 48 + width / 24), lefty + CSng(width / 4)), New PointF(leftx + CSng(length * 11 / 48 + width / 48), lefty + CSng(width / 4))) '左开间线
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 + width / 48), lefty + CSng(width / 4)), New PointF(leftx + CSng(length * 5 / 16 + width / 48), lefty + CSng(width * 7 / 12))) '右上斜点
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 5 / 48 + width / 34), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 11 / 48 - width / 48), lefty + CSng(width * 7 / 24))) '左开间线
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 - width / 48), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 5 / 16 - width / 36), lefty + CSng(width * 7 / 12))) '左下斜点
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 5 / 48 + width / 34 - 1), lefty + CSng(width * 7 / 24 + 2)), New PointF(leftx + CSng(length * 11 / 48 - width / 48 - 1), lefty + CSng(width * 7 / 24 + 2))) '左开间线+1
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 - width / 48 - 1), lefty + CSng(width * 7 / 24 + 2)), New PointF(leftx + CSng(length * 5 / 16 - width / 36 - 2), lefty + CSng(width * 7 / 12))) '左下斜点+1
        ElseIf size3 = 0 And size5 = 0 Then '3无，5无
            ' Both switches zero: the single grey slant and the yellow lines use the lower 7/24
            ' top, as in the second branch. The four branches together cover every zero/non-zero
            ' combination, so each call draws exactly one of them.
            g.DrawLine(Pens.DarkGray, New PointF(leftx + CSng(length * 5 / 48 + width / 24), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length / 48 + width / 24), lefty + CSng(width * 7 / 12)))
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 + width / 36), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 5 / 16 + width / 48), lefty + CSng(width * 7 / 12))) '右上斜点
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 5 / 48 + width / 24), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 11 / 48 + width / 36), lefty + CSng(width * 7 / 24))) '左开间线
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 - width / 48), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 5 / 16 - width / 36), lefty + CSng(width * 7 / 12))) '左下斜点
            g.DrawLine(Pens.Yellow, New PointF(leftx + CSng(length * 11 / 48 - width / 48 - 2), lefty + CSng(width * 7 / 24)), New PointF(leftx + CSng(length * 5 / 16 - width / 36 - 2), lefty + CSng(width * 7 / 12))) '左下斜点+1
        End If
    End Sub
#End Region

End Class
