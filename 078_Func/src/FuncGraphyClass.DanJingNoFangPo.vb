' Renders one sketch onto a panel, with every coordinate a fixed fraction of Length and Width
' measured from the top-left of a Length-by-Width box centred on CenterPt, so the figure scales
' with those two arguments. The method first replaces the panel's controls with five borderless
' text boxes holding the sizes values. It then draws a left block with an inner rectangle, zigzag
' marks, a stepped yellow outline on the right, and white dimension lines whose midpoints the text
' boxes sit beside.
Partial Public Class FuncGraphyClass
    Private Sub DanJingNoFangPo(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        c = a / 10
        Dim x, y As Single, textBoxtmp As TextBox
        Dim pts1(), pts2(), pts3(), pts4(), pts5() As PointF
        '为输入文本框赋值
        x = CenterPt.X - Length / 2
        y = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        ' Both clearing steps run before any box is added, so the panel ends up holding only the
        ' five boxes created below.
        pnlshow.Controls.Clear()
        Dim n As Integer = Length / 24
        If n < 1 Then n = 1
        ' sizes needs at least five entries. Box i shows sizes(i-1), is named by its index, and is
        ' six pixels wide per character plus one, so "120" gives 24 px.
        For i As Integer = 1 To 5
            textBoxtmp = New TextBox
            textBoxtmp.Name = i
            textBoxtmp.Font = font
            textBoxtmp.Text = sizes(i - 1)
            textBoxtmp.Width = (textBoxtmp.Text.Length + 1) * 6
            textBoxtmp.BackColor = Color.Black
            textBoxtmp.BorderStyle = BorderStyle.None
            textBoxtmp.ForeColor = Color.LawnGreen
            Dim size As New Point
            ' Each box sits just past the midpoint of the dimension line it labels: 11W/24 and
            ' 5W/6 are the midpoints of the spans W/4..2W/3 and 2W/3..W, and L/5 and 7L/10 are the
            ' midpoints of the two horizontal dimensions.
            Select Case i
                Case 1
                    size = New Point(x + Length / 5 - 13, y + Width * 2 / 3 + c + 2)
                Case 2
                    size = New Point(x + Length * 4 / 15 + c + 2, y + Width / 2 - 5)
                Case 3
                    size = New Point(x + Length * 3 / 4 + c + 2, y + Width * 11 / 24 - 5)
                Case 4
                    size = New Point(x + Length * 3 / 4 + c + 2, y + Width * 5 / 6 - 5)
                Case 5
                    size = New Point(x + Length * 7 / 10 - 13, y + Width + c + 2)
            End Select
            textBoxtmp.Location = size
            pnlshow.Controls.Add(textBoxtmp)
            ' textCol is appended to, not reset, so the caller receives these boxes after anything
            ' it already held.
            textCol.Add(textBoxtmp)
        Next

        ' With the example above, the left block is 240×240 at (100,180) and the inner rectangle
        ' is 80×80 at (180,260).
        g.DrawRectangle(Pens.Yellow, x, y, CSng(Length * 2 / 5), CSng(Width))
        g.DrawRectangle(Pens.Yellow, CSng(x + Length * 2 / 15), CSng(y + Width / 3), CSng(Length * 2 / 15), CSng(Width / 3))
        Dim pt4, pt5, pt6, pt7 As New PointF
        ' Each four-point polyline is a zigzag crossing an edge: the first two cross the top and
        ' bottom at 11L/60..13L/60, the next two cross the left block's left and right sides at
        ' mid-height.
        pt4 = New PointF(x + CSng(Length * 11 / 60), y)
        pt5 = New PointF(x + CSng(Length / 5), y - CSng(Width / 15))
        pt6 = New PointF(x + CSng(Length / 5), y + CSng(Width / 15))
        pt7 = New PointF(x + CSng(Length * 13 / 60), y)
        pts4 = New PointF() {pt4, pt5, pt6, pt7}
        g.DrawLines(Pens.White, pts4)
        pt4 = New PointF(x + CSng(Length * 11 / 60), y + CSng(Width))
        pt5 = New PointF(x + CSng(Length / 5), y + CSng(Width * 14 / 15))
        pt6 = New PointF(x + CSng(Length / 5), y + CSng(Width * 16 / 15))
        pt7 = New PointF(x + CSng(Length * 13 / 60), y + CSng(Width))
        pts5 = New PointF() {pt4, pt5, pt6, pt7}
        g.DrawLines(Pens.White, pts5)
        pt4 = New PointF(x, y + CSng(Width * 9 / 20))
        pt5 = New PointF(x + CSng(Length / 30), y + CSng(Width / 2))
        pt6 = New PointF(x - CSng(Length / 30), y + CSng(Width / 2))
        pt7 = New PointF(x, y + CSng(Width * 11 / 20))
        pts1 = New PointF() {pt4, pt5, pt6, pt7}
        g.DrawLines(Pens.White, pts1)
        pt4 = New PointF(x + CSng(Length * 2 / 5), y + CSng(Width * 9 / 20))
        pt5 = New PointF(x + CSng(Length * 13 / 30), y + CSng(Width / 2))
        pt6 = New PointF(x + CSng(Length * 11 / 30), y + CSng(Width / 2))
        pt7 = New PointF(x + CSng(Length * 2 / 5), y + CSng(Width * 11 / 20))
        pts2 = New PointF() {pt4, pt5, pt6, pt7}
        g.DrawLines(Pens.White, pts2)
        Dim pta, ptb, ptc, ptd, pte, ptf, ptg, pth, pti, ptj, ptk, ptl As New PointF

        pta = New PointF(x + CSng(Length * 3 / 5), y + CSng(Width / 4))
        ptd = New PointF(x + CSng(Length * 3 / 5), y + CSng(Width / 2))
        pte = New PointF(x + CSng(Length * 13 / 20), y + CSng(Width / 2))
        ptf = New PointF(x + CSng(Length * 13 / 20), y + CSng(Width))
        ptg = New PointF(x + CSng(Length * 19 / 20), y + CSng(Width))
        pth = New PointF(x + CSng(Length * 19 / 20), y + CSng(Width / 2))
        pti = New PointF(x + CSng(Length), y + CSng(Width / 2))
        ptj = New PointF(x + CSng(Length), y + CSng(Width / 4))
        ptk = New PointF(x + CSng(Length * 17 / 20), y + CSng(Width / 4))
        ptb = New PointF(x + CSng(Length * 17 / 20), y + CSng(Width * 2 / 3))
        ptc = New PointF(x + CSng(Length * 3 / 4), y + CSng(Width * 2 / 3))
        ptl = New PointF(x + CSng(Length * 3 / 4), y + CSng(Width / 4))
        ' Array order follows the outline, not letter order. It runs down the left leg to the
        ' bottom, across to 19L/20, up and out to the right edge, up to W/4, then in and down the
        ' slot between 3L/4 and 17L/20 to 2W/3. DrawPolygon then closes back to pta, so reordering
        ' would cross edges.
        pts3 = New PointF() {pta, ptd, pte, ptf, ptg, pth, pti, ptj, ptk, ptb, ptc, ptl}
        g.DrawPolygon(Pens.Yellow, pts3)
        ' Horizontal dimension of the inner rectangle's width, c below it, with vertical end
        ' ticks.
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 15), CSng(y + Width * 2 / 3 + c), CSng(x + Length * 4 / 15), CSng(y + Width * 2 / 3 + c))
        g.DrawLine(Pens.White, CSng(x + Length * 2 / 15), CSng(y + Width * 2 / 3 + c / 2), CSng(x + Length * 2 / 15), CSng(y + Width * 2 / 3 + c * 3 / 2))
        g.DrawLine(Pens.White, CSng(x + Length * 4 / 15), CSng(y + Width * 2 / 3 + c / 2), CSng(x + Length * 4 / 15), CSng(y + Width * 2 / 3 + c * 3 / 2))
        ' Vertical dimension of the inner rectangle's height, c to its right.
        g.DrawLine(Pens.White, CSng(x + Length * 4 / 15 + c), CSng(y + Width / 3), CSng(x + Length * 4 / 15 + c), CSng(y + Width * 2 / 3))
        g.DrawLine(Pens.White, CSng(x + Length * 4 / 15 + c / 2), CSng(y + Width / 3), CSng(x + Length * 4 / 15 + c * 3 / 2), CSng(y + Width / 3))
        g.DrawLine(Pens.White, CSng(x + Length * 4 / 15 + c / 2), CSng(y + Width * 2 / 3), CSng(x + Length * 4 / 15 + c * 3 / 2), CSng(y + Width * 2 / 3))
        ' Vertical dimension c right of the slot, from W/4 to the bottom, with slanted ticks at
        ' W/4, 2W/3 and W bounding the two labelled spans.
        g.DrawLine(Pens.White, CSng(x + Length * 3 / 4 + c), y + CSng(Width / 4), CSng(x + Length * 3 / 4 + c), CSng(y + Width))
        g.DrawLine(Pens.White, CSng(x + Length * 3 / 4 + c / 2), y + CSng(Width / 4), CSng(x + Length * 3 / 4 + c * 3 / 2), y + CSng(Width / 4))
        g.DrawLine(Pens.White, CSng(x + Length * 3 / 4 + c / 2), CSng(y + CSng(Width / 4) + c / 2), CSng(x + Length * 3 / 4 + c * 3 / 2), CSng(y + CSng(Width / 4) - c / 2))
        g.DrawLine(Pens.White, CSng(x + Length * 3 / 4 + c / 2), CSng(y + Width * 2 / 3 + c / 2), CSng(x + Length * 3 / 4 + c * 3 / 2), CSng(y + Width * 2 / 3 - c / 2))
        g.DrawLine(Pens.White, CSng(x + Length * 3 / 4 + c / 2), CSng(y + Width + c / 2), CSng(x + Length * 3 / 4 + c * 3 / 2), CSng(y + Width - c / 2))
        ' Horizontal dimension of the left leg, 13L/20 to 3L/4, c below the bottom edge.
        g.DrawLine(Pens.White, CSng(x + Length * 13 / 20), CSng(y + Width + c), CSng(x + Length * 3 / 4), CSng(y + Width + c))
        g.DrawLine(Pens.White, CSng(x + Length * 13 / 20), CSng(y + Width + c / 2), CSng(x + Length * 13 / 20), CSng(y + Width + c * 3 / 2))
        g.DrawLine(Pens.White, CSng(x + Length * 3 / 4), CSng(y + Width + c / 2), CSng(x + Length * 3 / 4), CSng(y + Width + c * 3 / 2))
    End Sub

End Class
