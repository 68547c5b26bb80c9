' Draws a scaled schematic onto the class-level Graphics g and lays eight editable text boxes over
' it, one for each entry of sizes. Every coordinate is a fixed fraction of Length and Width added
' to a corner point offset from CenterPt by half of each, so the figure scales with both and stays
' centered on CenterPt. The class field J, set from gongziDistance, fixes how far each white
' dimension line stands off the edge it measures. The panel is emptied and refilled before any
' drawing, and each new box is also appended to the caller's textCol. Whether sizes(0), sizes(2)
' and sizes(3) are zero decides which outline edges, extensions and dimension ticks are drawn,
' while all eight boxes are placed in every case.
Imports System.Math
Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' sizes must hold at least eight values, read as sizes(0) to sizes(7), or the loop raises an
    ''' index error. textCol is only appended to here, never cleared, so reusing one collection
    ''' across calls accumulates boxes from earlier drawings. All drawing goes through the class
    ''' field g rather than through pnlshow, so g must already be assigned.
    ''' </summary>
    Private Sub KongTiaoBan(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)
        ' J is a class field, so it keeps this value after the method returns. Each white
        ' dimension line sits J off the edge it measures, and its end ticks run from J/2 to 3J/2.
        ' For example, gongziDistance 50 gives J = 5 and ticks 2.5 to 7.5 px off the edge.
        J = gongziDistance / 10 'j为板厚

        Dim OriginPoint As PointF   '底板矩形的左下点
        Dim txt As TextBox
        Dim txtLct As Point
        ' Example used below: CenterPt (400,300), Length 480 and Width 360 give OriginPoint
        ' (160,120). All later positions are stated as offsets from this point.
        OriginPoint.X = CenterPt.X - Length / 2
        OriginPoint.Y = CenterPt.Y - Width / 2

        ClearPanelBoxes(pnlshow)
        ' Removing the controls here keeps a redraw from stacking the new boxes on top of those
        ' from a previous call.
        pnlshow.Controls.Clear()
        For num As Integer = 1 To 8
            txt = New TextBox
            ' The name is the 1-based index as text, "1" to "8", which is the sizes index plus
            ' one.
            txt.Name = num
            txt.Font = font
            txt.Text = sizes(num - 1)
            '文本框长度 = 文字内容长度 + 1  × 6
            txt.Width = (txt.Text.Length + 1) * 6
            txt.BackColor = Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = Color.LawnGreen

            ' Each box sits at the midpoint of the span it labels, minus a fixed pixel nudge, just
            ' outside the matching white dimension line. The Double arithmetic is narrowed to
            ' Integer when the Point is built, so positions land on whole pixels.
            Select Case num
                Case 1
                    ' 13/48 is the midpoint of L/4 and 7L/24, the span that exists only when
                    ' sizes(0) is non-zero. In the example X = 160 + 130 − 10 = 280 and Y = 120 +
                    ' 100 − 5 − 16 = 199, which is above the line at 5W/18 − J.
                    txtLct = New Drawing.Point(OriginPoint.X + Length * 13 / 48 - 10, OriginPoint.Y + Width * 5 / 18 - J - 16)
                Case 2
                    ' L/12 is the midpoint of −L/12 and L/4, the middle span, which is always
                    ' drawn.
                    txtLct = New Drawing.Point(OriginPoint.X + Length / 12 - 13, OriginPoint.Y + Width * 5 / 18 - J - 15)
                Case 3
                    ' −5L/48 is the midpoint of −L/8 and −L/12, left of OriginPoint. This is the
                    ' span that exists only when sizes(2) is non-zero.
                    txtLct = New Drawing.Point(OriginPoint.X - Length * 5 / 48 - 16, OriginPoint.Y + Width * 5 / 18 - J - 16)
                Case 4
                    ' 63/96 and 79/96 are the midpoints of 15/24..33/48 and 33/48..23/24. These
                    ' boxes sit below the dimension line at 7W/12 + J.
                    txtLct = New Drawing.Point(OriginPoint.X + Length * 63 / 96 - 16, OriginPoint.Y + Width * 7 / 12 + J + 8)
                Case 5
                    txtLct = New Drawing.Point(OriginPoint.X + Length * 79 / 96 - 13, OriginPoint.Y + Width * 7 / 12 + J + 2)
                Case 6
                    ' Right of the vertical line at 49L/48 + J, at 43/72 of Width, halfway between
                    ' 19/36 and 2/3. That places it beside the rectangle drawn near the end.
                    txtLct = New Drawing.Point(OriginPoint.X + Length * 49 / 48 + J + 2, OriginPoint.Y + Width * 43 / 72 - 5)
                Case 7
                    ' Boxes 7 and 8 sit left of the vertical line at 15L/24 − J, at 29/72 and
                    ' 40/72 of Width. These are the midpoints of its 5/18–19/36 and 19/36–7/12
                    ' segments.
                    txtLct = New Drawing.Point(OriginPoint.X + Length * 15 / 24 - J - 25, OriginPoint.Y + Width * 29 / 72 - 5)
                Case 8
                    txtLct = New Drawing.Point(OriginPoint.X + Length * 15 / 24 - J - 25, OriginPoint.Y + Width * 20 / 36 - 5)
            End Select
            txt.Location = txtLct

            pnlshow.Controls.Add(txt)
            ' The same TextBox instance is held both by the panel and by textCol.
            textCol.Add(txt)
        Next

        ' Gray guides at 2/3 and 7/12 of Width, from −L/6 to L/3. Every yellow outline below is an
        ' open polyline whose ends rest on the 7/12 guide.
        g.DrawLine(Pens.DarkGray, OriginPoint.X - CSng(Length / 6), OriginPoint.Y + CSng(Width * 2 / 3), OriginPoint.X + CSng(Length / 3), OriginPoint.Y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.DarkGray, OriginPoint.X - CSng(Length / 6), OriginPoint.Y + CSng(Width * 7 / 12), OriginPoint.X + CSng(Length / 3), OriginPoint.Y + CSng(Width * 7 / 12))

        Dim ptF1 As New PointF
        Dim ptF2 As New PointF
        Dim ptF3 As New PointF
        Dim ptF4 As New PointF

        ' The eight branches cover every zero/non-zero combination of sizes(0), sizes(2) and
        ' sizes(3), so exactly one runs. The base shape is an inner outline from −L/12 to L/4 with
        ' its top at W/3, plus an outer outline around it. A non-zero sizes(2) widens the outer
        ' outline left to −L/8, a non-zero sizes(0) widens it right to 7L/24, and a non-zero
        ' sizes(3) raises its top to 5W/18. In the example each extension is 20 px.
        If sizes(0) <> 0 And sizes(2) <> 0 And sizes(3) <> 0 Then
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width / 3))
            ptF4 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p)
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 8), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 8), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF3 = New PointF(OriginPoint.X + CSng(Length * 7 / 24), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF4 = New PointF(OriginPoint.X + CSng(Length * 7 / 24), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p1() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p1)
            ' The white line at 5W/18 − J spans the whole outer width. Its four ticks at −L/8,
            ' −L/12, L/4 and 7L/24 split it into the spans labelled by boxes 3, 2 and 1.
            g.DrawLine(Pens.White, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
        ElseIf sizes(0) = 0 And sizes(2) <> 0 And sizes(3) <> 0 Then
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width / 3))
            Dim p() As PointF = {ptF1, ptF2, ptF3}
            g.DrawLines(Pens.Yellow, p)
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 8), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 8), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF4 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p1() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p1)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
        ElseIf sizes(0) <> 0 And sizes(2) = 0 And sizes(3) <> 0 Then
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width / 3))
            ptF4 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p() As PointF = {ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p)
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF3 = New PointF(OriginPoint.X + CSng(Length * 7 / 24), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF4 = New PointF(OriginPoint.X + CSng(Length * 7 / 24), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p1() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p1)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
        ElseIf sizes(0) = 0 And sizes(2) = 0 And sizes(3) <> 0 Then
            g.DrawLine(Pens.Yellow, OriginPoint.X - Length / 12, OriginPoint.Y + Width / 3, OriginPoint.X + Length / 4, OriginPoint.Y + Width / 3)
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF4 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p1() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p1)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
        ElseIf sizes(0) <> 0 And sizes(2) <> 0 And sizes(3) = 0 Then
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width / 3))
            ptF4 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p)
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 8), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 8), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length * 7 / 24), OriginPoint.Y + CSng(Width / 3))
            ptF4 = New PointF(OriginPoint.X + CSng(Length * 7 / 24), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p1() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p1)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
        ElseIf sizes(0) = 0 And sizes(2) <> 0 And sizes(3) = 0 Then
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width / 3))
            Dim p() As PointF = {ptF1, ptF2, ptF3}
            g.DrawLines(Pens.Yellow, p)
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 8), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 8), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width / 3))
            ptF4 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p1() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p1)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 8, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
        ElseIf sizes(0) <> 0 And sizes(2) = 0 And sizes(3) = 0 Then
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width / 3))
            ptF4 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p() As PointF = {ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p)
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length * 7 / 24), OriginPoint.Y + CSng(Width / 3))
            ptF4 = New PointF(OriginPoint.X + CSng(Length * 7 / 24), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p1() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p1)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length * 7 / 24, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
        ElseIf sizes(0) = 0 And sizes(2) = 0 And sizes(3) = 0 Then
            ptF1 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X - CSng(Length / 12), OriginPoint.Y + CSng(Width / 3))
            ptF3 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width / 3))
            ptF4 = New PointF(OriginPoint.X + CSng(Length / 4), OriginPoint.Y + CSng(Width * 7 / 12))
            Dim p() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J)
            g.DrawLine(Pens.White, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X - Length / 12, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J / 2, OriginPoint.X + Length / 4, OriginPoint.Y + Width * 5 / 18 - J * 3 / 2)
        End If

        ' Gray verticals at 23L/24 and 49L/48 run from OriginPoint.Y down to 3W/4. The rectangle
        ' drawn later fits exactly between them, since 23/24 + 1/16 = 49/48.
        g.DrawLine(Pens.DarkGray, OriginPoint.X + CSng(Length * 49 / 48), OriginPoint.Y, OriginPoint.X + CSng(Length * 49 / 48), OriginPoint.Y + CSng(Width * 3 / 4))
        g.DrawLine(Pens.DarkGray, OriginPoint.X + CSng(Length * 23 / 24), OriginPoint.Y, OriginPoint.X + CSng(Length * 23 / 24), OriginPoint.Y + CSng(Width * 3 / 4))

        ' Here sizes(3) also sets where a horizontal strip between 19W/36 and 7W/12 begins: at
        ' 15L/24 when non-zero, otherwise at 33L/48. The difference is L/16, offsets 300 versus
        ' 330 in the example.
        If sizes(3) <> 0 Then
            ptF1 = New PointF(OriginPoint.X + CSng(Length * 23 / 24), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X + CSng(Length * 15 / 24), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF3 = New PointF(OriginPoint.X + CSng(Length * 15 / 24), OriginPoint.Y + CSng(Width * 19 / 36))
            ptF4 = New PointF(OriginPoint.X + CSng(Length * 23 / 24), OriginPoint.Y + CSng(Width * 19 / 36))
            Dim p() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p)
            ' A narrow vertical strip from 2L/3 to 33L/48 (10 px wide in the example) rises from
            ' the strip's top at 19W/36 to 5W/18. That is the same level as the raised outline top
            ' on the left.
            ptF1 = New PointF(OriginPoint.X + CSng(Length * 2 / 3), OriginPoint.Y + CSng(Width * 19 / 36))
            ptF2 = New PointF(OriginPoint.X + CSng(Length * 2 / 3), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF3 = New PointF(OriginPoint.X + CSng(Length * 33 / 48), OriginPoint.Y + CSng(Width * 5 / 18))
            ptF4 = New PointF(OriginPoint.X + CSng(Length * 33 / 48), OriginPoint.Y + CSng(Width * 19 / 36))
            Dim p1() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p1)
            ' The dimension line sits J below the strip's bottom edge. Ticks at 15L/24 and 33L/48
            ' bound the span labelled by box 4.
            g.DrawLine(Pens.White, OriginPoint.X + Length * 15 / 24, OriginPoint.Y + Width * 7 / 12 + J, OriginPoint.X + Length * 23 / 24, OriginPoint.Y + Width * 7 / 12 + J)
            g.DrawLine(Pens.White, OriginPoint.X + Length * 15 / 24, OriginPoint.Y + Width * 7 / 12 + J / 2, OriginPoint.X + Length * 15 / 24, OriginPoint.Y + Width * 7 / 12 + J * 3 / 2)
            g.DrawLine(Pens.White, OriginPoint.X + Length * 33 / 48, OriginPoint.Y + Width * 7 / 12 + J / 2, OriginPoint.X + Length * 33 / 48, OriginPoint.Y + Width * 7 / 12 + J * 3 / 2)
        Else
            ' The strip starts at 33L/48, and the vertical strip collapses to a single line at
            ' that X. The dimension line starts there with one tick, so box 4 is still placed but
            ' has no span beneath it.
            ptF1 = New PointF(OriginPoint.X + CSng(Length * 23 / 24), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF2 = New PointF(OriginPoint.X + CSng(Length * 33 / 48), OriginPoint.Y + CSng(Width * 7 / 12))
            ptF3 = New PointF(OriginPoint.X + CSng(Length * 33 / 48), OriginPoint.Y + CSng(Width * 19 / 36))
            ptF4 = New PointF(OriginPoint.X + CSng(Length * 23 / 24), OriginPoint.Y + CSng(Width * 19 / 36))
            Dim p() As PointF = {ptF1, ptF2, ptF3, ptF4}
            g.DrawLines(Pens.Yellow, p)
            g.DrawLine(Pens.Yellow, OriginPoint.X + Length * 33 / 48, OriginPoint.Y + Width * 5 / 18, OriginPoint.X + Length * 33 / 48, OriginPoint.Y + Width * 19 / 36)

            g.DrawLine(Pens.White, OriginPoint.X + Length * 33 / 48, OriginPoint.Y + Width * 7 / 12 + J, OriginPoint.X + Length * 23 / 24, OriginPoint.Y + Width * 7 / 12 + J)
            g.DrawLine(Pens.White, OriginPoint.X + Length * 33 / 48, OriginPoint.Y + Width * 7 / 12 + J / 2, OriginPoint.X + Length * 33 / 48, OriginPoint.Y + Width * 7 / 12 + J * 3 / 2)
        End If
        ' The rectangle runs from 23L/24 to 49L/48 and from 19W/36 to 2W/3, offsets 460–490 by
        ' 190–240 in the example. Its left edge meets the strip's right end.
        g.DrawRectangle(Pens.Yellow, OriginPoint.X + Length * 23 / 24, OriginPoint.Y + Width * 19 / 36, Length / 16, Width * 5 / 36)

        ' This vertical dimension sits J right of the rectangle, with ticks at its top and bottom;
        ' box 6 labels it. It is drawn whatever sizes holds.
        g.DrawLine(Pens.White, OriginPoint.X + Length * 49 / 48 + J, OriginPoint.Y + Width * 19 / 36, OriginPoint.X + Length * 49 / 48 + J, OriginPoint.Y + Width * 2 / 3)
        g.DrawLine(Pens.White, OriginPoint.X + Length * 49 / 48 + J / 2, OriginPoint.Y + Width * 19 / 36, OriginPoint.X + Length * 49 / 48 + J * 3 / 2, OriginPoint.Y + Width * 19 / 36)
        g.DrawLine(Pens.White, OriginPoint.X + Length * 49 / 48 + J / 2, OriginPoint.Y + Width * 2 / 3, OriginPoint.X + Length * 49 / 48 + J * 3 / 2, OriginPoint.Y + Width * 2 / 3)

        ' This vertical line sits at a fixed 15L/24 − J even when sizes(3) is zero. In the example
        ' it is at X offset 295 and runs from 100 to 210. Ticks at 5W/18, 19W/36 and 7W/12 divide
        ' it into the spans of boxes 7 and 8.
        g.DrawLine(Pens.White, OriginPoint.X + Length * 15 / 24 - J, OriginPoint.Y + Width * 5 / 18, OriginPoint.X + Length * 15 / 24 - J, OriginPoint.Y + Width * 7 / 12)
        g.DrawLine(Pens.White, OriginPoint.X + Length * 15 / 24 - J / 2, OriginPoint.Y + Width * 5 / 18, OriginPoint.X + Length * 15 / 24 - J * 3 / 2, OriginPoint.Y + Width * 5 / 18)
        g.DrawLine(Pens.White, OriginPoint.X + Length * 15 / 24 - J / 2, OriginPoint.Y + Width * 19 / 36, OriginPoint.X + Length * 15 / 24 - J * 3 / 2, OriginPoint.Y + Width * 19 / 36)
        g.DrawLine(Pens.White, OriginPoint.X + Length * 15 / 24 - J / 2, OriginPoint.Y + Width * 7 / 12, OriginPoint.X + Length * 15 / 24 - J * 3 / 2, OriginPoint.Y + Width * 7 / 12)
    End Sub
End Class
