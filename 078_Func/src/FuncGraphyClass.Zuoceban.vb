' Draws a proportional sketch of a rectangular bay window with a left side panel and places eleven
' editable size boxes on the given panel. Every coordinate is a fraction of Length and Width,
' measured from a rectangle of that size centred on CenterPt. The method runs in a fixed order: it
' derives b and c, rebuilds the text boxes, then draws gray guide lines, yellow outlines, white
' dimension lines and finally the captions. The outline and dimension shapes change according to
' whether sizes(2), sizes(3) and sizes(5) are zero.
Imports System.Drawing
Imports CadLib
Imports System.Math
Imports System.Drawing.Drawing2D
Partial Public Class FuncGraphyClass

#Region "左侧板"
    ''' <summary>
    ''' sizes must hold at least 11 entries, because the loop reads indices 0 to 10. textCol is only
    ''' appended to, one box per index in the order 1 to 11, so any entries it already holds stay in
    ''' front.
    ''' </summary>
    Private Sub zuoceban(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' b and c are recomputed from a on every call. b is the gap between the outline and each
        ' white dimension line, and each tick mark spans c on either side of its line.
        b = a / 5
        c = b / 2
        '矩形起始点坐标
        Dim X As Single = CenterPt.X - Length / 2
        Dim Y As Single = CenterPt.Y - Width / 2
        ' The old size boxes are cleared before new ones are added, so repeated calls do not stack
        ' controls on the panel.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        'start
        For i As Integer = 1 To 11
            Dim lTextbox As New System.Windows.Forms.TextBox
            Dim Lpoint As Point
            ' The loop index converts implicitly to the strings "1" to "11", so each box can be
            ' found by its number.
            lTextbox.Name = i
            lTextbox.Font = font
            ' Box i shows sizes(i-1); for example, box 3 shows sizes(2).
            lTextbox.Text = sizes(i - 1)
            ' The box allows about 6 pixels per character plus one spare character, so "1500" gets
            ' 30 pixels.
            lTextbox.Width = (lTextbox.Text.Length + 1) * 6
            lTextbox.BackColor = Color.Black
            lTextbox.BorderStyle = System.Windows.Forms.BorderStyle.None
            lTextbox.ForeColor = Color.LawnGreen
            ' The Point constructor takes Integers, so these Double coordinates are rounded. Boxes
            ' 4 to 6 sit above the upper dimension line at Y+Width/4-b, box 1 sits below the
            ' bottom one, and boxes 8 to 10 sit left of the line at X+Length*2/3-b.
            Select Case i
                Case 1
                    Lpoint = New Point(X + Length / 6 - 13, Y + Width * 2 / 3 + b + 3)
                Case 2
                    Lpoint = New Point(X - b - 30, Y + Width * 21 / 48 - 7)
                Case 3
                    Lpoint = New Point(X - b - 30, Y + Width * 13 / 48 - 7)
                Case 4
                    Lpoint = New Point(X + Length * 15 / 48 - 10, Y + Width / 4 - b - 16)
                Case 5
                    Lpoint = New Point(X + Length / 6 - 15, Y + Width / 4 - b - 16)
                Case 6
                    Lpoint = New Point(X + Length / 24 - 15, Y + Width / 4 - b - 16)
                Case 7
                    Lpoint = New Point(X + Length + b, Y + Width / 3 - 4)
                Case 8
                    Lpoint = New Point(X + Length * 2 / 3 - b - 25, Y + Width / 12)
                Case 9
                    Lpoint = New Point(X + Length * 2 / 3 - b - 25, Y + Width / 3 - 4)
                Case 10
                    Lpoint = New Point(X + Length * 2 / 3 - b - 25, Y + Width * 5 / 9 - 4)
                Case 11
                    Lpoint = New Point(X + Length + 5, Y + Width * 21 / 36 - 5)
            End Select
            lTextbox.Location = Lpoint
            pnlshow.Controls.Add(lTextbox)
            textCol.Add(lTextbox)
        Next
        'end

        '长虚线
        g.DrawLine(Pens.DarkGray, X, Y + Width * 2 / 3, X + Length / 3, Y + Width * 2 / 3)
        ' These gray lines frame the band between 7/12 and 2/3 of Width on the left third, with
        ' vertical dividers at Length/12 and Length/4.
        g.DrawLine(Pens.DarkGray, X, Y + Width * 7 / 12, X + Length / 3, Y + Width * 7 / 12)
        g.DrawLine(Pens.DarkGray, X + Length / 12, Y + Width * 7 / 12, X + Length / 12, Y + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, X + Length / 4, Y + Width * 7 / 12, X + Length / 4, Y + Width * 2 / 3)
        ' DrawLPC receives the same three sizes that later choose the dimension-line branches.
        DrawLPC(sizes(2), sizes(3), sizes(5), X, Y)
        ' These lines mark a strip Length/24 wide along the right edge, divided at Width/18 and
        ' Width/6.
        g.DrawLine(Pens.DarkGray, X + Length, Y, X + Length, Y + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, X + Length * 23 / 24, Y, X + Length * 23 / 24, Y + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, X + Length * 23 / 24, Y + Width / 18, X + Length, Y + Width / 18)
        g.DrawLine(Pens.DarkGray, X + Length * 23 / 24, Y + Width / 6, X + Length, Y + Width / 6)

        '底边
        g.DrawRectangle(Pens.Yellow, X + Length * 23 / 24, Y + Width * 19 / 36, Length / 24, Width / 9)
        '顶部参数
        If Not sizes(2) = 0 Then
            ' With sizes(2) nonzero, both outlines start at Length*2/3 and are joined by two
            ' verticals. Otherwise they start at Length*101/144 with a single vertical. With
            ' Length 144, that moves the left edge from 96 to 101.
            Dim L1point As New PointF(X + Length * 23 / 24, Y + Width / 12)
            Dim L2point As New PointF(X + Length * 2 / 3, Y + Width / 12)
            Dim L3point As New PointF(X + Length * 2 / 3, Y + Width * 5 / 36)
            Dim L4point As New PointF(X + Length * 23 / 24, Y + Width * 5 / 36)
            '顶部
            Dim DrawPoint() As PointF = {L1point, L2point, L3point, L4point}
            ' DrawLines draws an open three-segment path, so the right side stays open against the
            ' strip at Length*23/24.
            g.DrawLines(Pens.Yellow, DrawPoint)
            '下面矩形
            L1point = New PointF(X + Length * 23 / 24, Y + Width * 19 / 36)
            L2point = New PointF(X + Length * 2 / 3, Y + Width * 19 / 36)
            L3point = New PointF(X + Length * 2 / 3, Y + Width * 7 / 12)
            L4point = New PointF(X + Length * 23 / 24, Y + Width * 7 / 12)
            DrawPoint = {L1point, L2point, L3point, L4point}
            g.DrawLines(Pens.Yellow, DrawPoint)

            '连接两个窗使A小于B
            g.DrawLine(Pens.Yellow, X + Length * 25 / 36, Y + Width * 5 / 36, X + Length * 25 / 36, Y + Width * 19 / 36)
            g.DrawLine(Pens.Yellow, X + Length * 51 / 72, Y + Width * 5 / 36, X + Length * 51 / 72, Y + Width * 19 / 36)
        Else
            ' This branch repeats the same two outlines with the narrower left edge.
            Dim L1point As New PointF(X + Length * 23 / 24, Y + Width / 12)
            Dim L2point As New PointF(X + Length * 101 / 144, Y + Width / 12)
            Dim L3point As New PointF(X + Length * 101 / 144, Y + Width * 5 / 36)
            Dim L4point As New PointF(X + Length * 23 / 24, Y + Width * 5 / 36)
            Dim DrawPoint() As PointF = {L1point, L2point, L3point, L4point}
            g.DrawLines(Pens.Yellow, DrawPoint)
            '第二个
            L1point = New PointF(X + Length * 23 / 24, Y + Width * 19 / 36)
            L2point = New PointF(X + Length * 101 / 144, Y + Width * 19 / 36)
            L3point = New PointF(X + Length * 101 / 144, Y + Width * 7 / 12)
            L4point = New PointF(X + Length * 23 / 24, Y + Width * 7 / 12)
            DrawPoint = {L1point, L2point, L3point, L4point}
            g.DrawLines(Pens.Yellow, DrawPoint)
            '连接两个窗使A小于B
            g.DrawLine(Pens.Yellow, X + Length * 101 / 144, Y + Width * 5 / 36, X + Length * 101 / 144, Y + Width * 19 / 36)
        End If
        '最底部的白线
        g.DrawLine(Pens.White, X + Length / 12, Y + Width * 2 / 3 + b, X + Length / 4, Y + Width * 2 / 3 + b)
        ' These two ticks close the bottom dimension line at Length/12 and Length/4, each 2c long
        ' and centred on Y+Width*2/3+b.
        g.DrawLine(Pens.White, X + Length / 12, Y + Width * 2 / 3 + b - c, X + Length / 12, Y + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, X + Length / 4, Y + Width * 2 / 3 + b - c, X + Length / 4, Y + Width * 2 / 3 + b + c)

        '下面白线
        If Not (sizes(3) = 0) And Not (sizes(5) = 0) Then
            ' The four conditions cover every zero and nonzero combination, so exactly one branch
            ' runs. A nonzero sizes(3) extends the line right to 15/48 and adds a tick there. A
            ' nonzero sizes(5) extends it left to 1/48 and adds a tick there.
            g.DrawLine(Pens.White, X + Length / 48, Y + Width / 4 - b, X + Length * 15 / 48, Y + Width / 4 - b)
            g.DrawLine(Pens.White, X + Length / 48, Y + Width / 4 - b - c, X + Length / 48, Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, X + Length / 16, Y + Width / 4 - b - c, X + Length / 16, Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, X + Length * 13 / 48, Y + Width / 4 - b - c, X + Length * 13 / 48, Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, X + Length * 15 / 48, Y + Width / 4 - b - c, X + Length * 15 / 48, Y + Width / 4 - b + c)
        ElseIf (sizes(3) = 0) And Not (sizes(5) = 0) Then
            g.DrawLine(Pens.White, X + Length / 48, Y + Width / 4 - b, X + Length * 13 / 48, Y + Width / 4 - b)
            g.DrawLine(Pens.White, X + Length / 48, Y + Width / 4 - b - c, X + Length / 48, Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, X + Length / 16, Y + Width / 4 - b - c, X + Length / 16, Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, X + Length * 13 / 48, Y + Width / 4 - b - c, X + Length * 13 / 48, Y + Width / 4 - b + c)
        ElseIf Not (sizes(3) = 0) And (sizes(5) = 0) Then
            g.DrawLine(Pens.White, X + Length / 16, Y + Width / 4 - b, X + Length * 15 / 48, Y + Width / 4 - b)
            g.DrawLine(Pens.White, X + Length / 16, Y + Width / 4 - b - c, X + Length / 16, Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, X + Length * 13 / 48, Y + Width / 4 - b - c, X + Length * 13 / 48, Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, X + Length * 15 / 48, Y + Width / 4 - b - c, X + Length * 15 / 48, Y + Width / 4 - b + c)
        ElseIf (sizes(3) = 0) And (sizes(5) = 0) Then
            g.DrawLine(Pens.White, X + Length / 16, Y + Width / 4 - b, X + Length * 13 / 48, Y + Width / 4 - b)
            g.DrawLine(Pens.White, X + Length / 16, Y + Width / 4 - b - c, X + Length / 16, Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, X + Length * 13 / 48, Y + Width / 4 - b - c, X + Length * 13 / 48, Y + Width / 4 - b + c)
        End If
        '中间白线
        If Not sizes(2) = 0 Then
            ' With sizes(2) nonzero, the vertical dimension starts at Width/4 and has a middle
            ' tick at 7/24. Otherwise it starts at 7/24 and has only two ticks.
            g.DrawLine(Pens.White, X + Length / 48 - b, Y + Width / 4, X + Length / 48 - b, Y + Width * 7 / 12)
            g.DrawLine(Pens.White, X + Length / 48 - b - c, Y + Width / 4, X + Length / 48 - b + c, Y + Width / 4)
            g.DrawLine(Pens.White, X + Length / 48 - b - c, Y + Width * 7 / 24, X + Length / 48 - b + c, Y + Width * 7 / 24)
            g.DrawLine(Pens.White, X + Length / 48 - b - c, Y + Width * 7 / 12, X + Length / 48 - b + c, Y + Width * 7 / 12)
        Else
            g.DrawLine(Pens.White, X + Length / 48 - b, Y + Width * 7 / 24, X + Length / 48 - b, Y + Width * 7 / 12)
            g.DrawLine(Pens.White, X + Length / 48 - b - c, Y + Width * 7 / 24, X + Length / 48 - b + c, Y + Width * 7 / 24)
            g.DrawLine(Pens.White, X + Length / 48 - b - c, Y + Width * 7 / 12, X + Length / 48 - b + c, Y + Width * 7 / 12)
        End If
        'b
        g.DrawLine(Pens.White, X + Length * 2 / 3 - b, Y + Width / 12, X + Length * 2 / 3 - b, Y + Width * 7 / 12)
        ' These ticks sit at 1/12, 5/36, 19/36 and 7/12 of Width, the same rows as the yellow
        ' outline edges.
        g.DrawLine(Pens.White, X + Length * 2 / 3 - b - c, Y + Width / 12, X + Length * 2 / 3 - b + c, Y + Width / 12)
        g.DrawLine(Pens.White, X + Length * 2 / 3 - b - c, Y + Width * 5 / 36, X + Length * 2 / 3 - b + c, Y + Width * 5 / 36)
        g.DrawLine(Pens.White, X + Length * 2 / 3 - b - c, Y + Width * 19 / 36, X + Length * 2 / 3 - b + c, Y + Width * 19 / 36)
        g.DrawLine(Pens.White, X + Length * 2 / 3 - b - c, Y + Width * 7 / 12, X + Length * 2 / 3 - b + c, Y + Width * 7 / 12)
        '最右边
        g.DrawLine(Pens.White, X + Length + b, Y + Width / 6, X + Length + b, Y + Width * 23 / 36)
        ' The rightmost dimension runs from Width/6 to 23/36, with an inner tick at 19/36 that
        ' matches the yellow rectangle's top.
        g.DrawLine(Pens.White, X + Length + b - c, Y + Width * 19 / 36, X + Length + b + c, Y + Width * 19 / 36)
        g.DrawLine(Pens.White, X + Length + b - c, Y + Width / 6, X + Length + b + c, Y + Width / 6)
        g.DrawLine(Pens.White, X + Length + b - c, Y + Width * 23 / 36, X + Length + b + c, Y + Width * 23 / 36)
        '代表窗洞文字
        Dim Fontlength = CInt(Length / 24)
        If Fontlength < 1 Then Fontlength = 1
        Using fntText As New Font("宋体", Fontlength)
            ' Each caption's offset subtracts multiples of Fontlength so the text lands roughly
            ' centred on its region. The Using block disposes of the font after the last string is
            ' drawn.
            g.DrawString("窗洞", fntText, Brushes.White, X + Length / 6 - Fontlength - 2, Y + Width * 5 / 8 - Fontlength / 2)
            g.DrawString("玻璃窗", fntText, Brushes.White, X + Length / 6 - Fontlength * 3 / 2 - 5, Y + Width * 7 / 24 + 4)
            g.DrawString("侧板", fntText, Brushes.White, X + Length / 16 - Fontlength, Y + Width / 2 - 5)
            g.DrawString("顶板", fntText, Brushes.White, X + Length * 5 / 6 - Fontlength * 2, Y + Width / 12 - Fontlength)
            g.DrawString("底板", fntText, Brushes.White, X + Length * 5 / 6 - Fontlength * 2, Y + Width * 7 / 12)
            g.DrawString("窗", fntText, Brushes.White, X + Length * 23 / 24 - Fontlength / 4, Y + Width / 6 + Fontlength - 1)
            g.DrawString("洞", fntText, Brushes.White, X + Length * 23 / 24 - Fontlength / 4, Y + Width / 2 - Fontlength * 2 + 1)
            ' The title is placed above and to the left of the sketch rectangle.
            g.DrawString("矩形飘窗（左侧板）", fntText, Brushes.White, X - Fontlength * 3, Y - Fontlength * 2)
        End Using


    End Sub
#End Region

End Class
