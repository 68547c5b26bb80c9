' Draws previews of parametric shapes on the shared g drawing surface and lays editable size
' labels over them on pnlshow. Each routine sets b and c from a and anchors its figure on
' CenterPt. It then clears the panel and creates one borderless TextBox for each sizes entry it
' shows, placing the box beside a dimension line and appending it to textCol. Figures are yellow
' outlines, with 5-pixel pens for heavy frames, and white dimension lines sit b pixels outside the
' right or bottom edge with end ticks reaching c either side. Most routines size the figure to
' two-thirds of Length and Width; shuangcenchuang uses the full values, and fangjian1 draws an
' unlabelled box outline centred on CenterPt.
Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Draws a frame with a semicircular top: a thick outer arc and walls, an inner arc and
    ''' rectangle inset by c/2, two bars splitting the rectangle into thirds, and three size labels.
    ''' sizes needs at least three entries, or reading sizes(2) throws.
    ''' </summary>
    Private Sub menchuang2(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        ' b is the gap between the figure and its dimension lines, and c is the half-length of
        ' each end tick; a = 50 gives b = 10 and c = 5. Both are class fields, so they keep these
        ' values after the call.
        b = a / 5
        c = b / 2

        ' The figure spans two-thirds of Length and Width, so starting one-third before CenterPt
        ' centres it: CenterPt (200, 200), Length 300 and Width 240 give a start of (100, 120) and
        ' a figure from x 100 to 300 and y 120 to 280.
        Dim StartPtX As Single = CenterPt.X - Length / 3
        Dim StartPtY As Single = CenterPt.Y - Width / 3

        ClearPanelBoxes(pnlshow)
        ' Removing the earlier routine's controls first leaves only this figure's labels on the
        ' panel.
        pnlshow.Controls.Clear()
        Dim i As Integer
        For i = 1 To 3
            Dim tempText As New TextBox
            ' Name holds the 1-based position of the value in sizes.
            tempText.Name = CStr(i)
            tempText.Font = font
            tempText.Text = sizes(i - 1)
            ' The width allows about six pixels per character plus one spare: a value of 1200
            ' gives a 30-pixel box.
            tempText.Width = (tempText.Text.Length + 1) * 6
            tempText.BackColor = Color.Black
            tempText.BorderStyle = BorderStyle.None
            tempText.ForeColor = Color.LawnGreen

            Dim tempPt As Point
            Select Case (i)
                Case 1
                    ' Label 1 sits 2 pixels under the bottom dimension line and 13 pixels left of
                    ' its midpoint; the example numbers with a = 50 put it at (187, 292).
                    tempPt = New Point(StartPtX + Length / 3 - 13, StartPtY + Width * 2 / 3 + b + 2)
                Case 2
                    ' Label 2 is centred on the lower right dimension, which runs from the spring
                    ' line at Length/3 down to Width*2/3; their midpoint is Length/6 + Width/3, so
                    ' the example gives y = 120 + 50 + 80 - 4 = 246.
                    tempPt = New Point(StartPtX + Length * 2 / 3 + b + 2, StartPtY + Length / 6 + Width / 3 - 4)
                Case 3
                    ' Label 3 is centred on the upper right dimension of length topY, which rises
                    ' from the spring line: 220 - 180/2 = 130 for the example.
                    tempPt = New Point(StartPtX + Length * 2 / 3 + b + 2, StartPtY + Length / 3 - CInt(Length * 2 / 3 - c - 15) / 2)
            End Select
            tempText.Location = tempPt
            pnlshow.Controls.Add(tempText)
            ' textCol is appended to and not cleared, so the caller's collection keeps any earlier
            ' entries.
            textCol.Add(tempText)
        Next

        Dim redPen As New Pen(Color.Yellow, 5)
        ' Start angle 180 with sweep 180 runs clockwise over the top, giving the upper half of a
        ' circle of diameter Length*2/3; its ends fall at StartPtY + Length/3, where the walls
        ' begin.
        g.DrawArc(redPen, StartPtX, StartPtY, CInt(Length * 2 / 3), CInt(Length * 2 / 3), 180, 180)
        ' The walls have positive height only while Width*2/3 exceeds Length/3, that is, while
        ' Width is more than half of Length.
        g.DrawLine(redPen, StartPtX, StartPtY + Length / 3, StartPtX, StartPtY + Width * 2 / 3)
        g.DrawLine(redPen, StartPtX + Length * 2 / 3, StartPtY + Length / 3, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3)
        g.DrawLine(redPen, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3, StartPtX, StartPtY + Width * 2 / 3)
        ' Only the pen created here is disposed; Pens.Yellow and Pens.White are shared stock pens.
        redPen.Dispose()

        ' The inner outline is inset by c/2 on every side, so its diameter is Length*2/3 - c.
        g.DrawArc(Pens.Yellow, CInt(StartPtX + c / 2), CInt(StartPtY + c / 2), CInt(Length * 2 / 3 - c), CInt(Length * 2 / 3 - c), 180, 180)
        ' The inner rectangle's height is Width*2/3 - Length/3 - c/2; the example gives 160 - 100
        ' - 2.5 = 57.5, which CInt rounds to 58.
        g.DrawRectangle(Pens.Yellow, CInt(StartPtX + c / 2), CInt(StartPtY + Length / 3), CInt((Length * 2 / 3 - c)), CInt(Width * 2 / 3 - Length / 3 - c / 2))

        ' The two bars sit at one third and two thirds of the inner height below the spring line.
        g.DrawLine(Pens.Yellow, StartPtX + c / 2, StartPtY + Length / 3 + (Width * 2 / 3 - Length / 3 - c / 2) / 3, StartPtX + Length * 2 / 3 - c / 2, StartPtY + Length / 3 + (Width * 2 / 3 - Length / 3 - c / 2) / 3)
        g.DrawLine(Pens.Yellow, StartPtX + c / 2, StartPtY + Length / 3 + (Width * 2 / 3 - Length / 3 - c / 2) * 2 / 3, StartPtX + Length * 2 / 3 - c / 2, StartPtY + Length / 3 + (Width * 2 / 3 - Length / 3 - c / 2) * 2 / 3)

        ' The right dimension is a vertical line b pixels right of the figure, covering the
        ' straight walls, with end ticks from -c to +c.
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b, StartPtY + Length / 3, StartPtX + Length * 2 / 3 + b, StartPtY + Width * 2 / 3)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Length / 3, StartPtX + Length * 2 / 3 + b + c, StartPtY + Length / 3)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Width * 2 / 3, StartPtX + Length * 2 / 3 + b + c, StartPtY + Width * 2 / 3)
        ' topY is the length of the upper right dimension, measured upward from the spring line;
        ' Length 300 and c 5 give 200 - 5 - 15 = 180.
        Dim topY As Single = CInt(Length * 2 / 3 - c - 15)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b, StartPtY + Length / 3, StartPtX + Length * 2 / 3 + b, StartPtY + Length / 3 - topY)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Length / 3 - topY, StartPtX + Length * 2 / 3 + b + c, StartPtY + Length / 3 - topY)

        ' The bottom dimension lies b pixels under the figure, with vertical end ticks at both
        ' sides.
        g.DrawLine(Pens.White, StartPtX, StartPtY + Width * 2 / 3 + b, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b)
        g.DrawLine(Pens.White, StartPtX, StartPtY + Width * 2 / 3 + b - c, StartPtX, StartPtY + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b - c, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b + c)


    End Sub

    ''' <summary>
    ''' Draws a rectangular frame with an inner outline inset by c/3, a single vertical bar at its
    ''' middle, and two size labels, so sizes needs at least two entries.
    ''' </summary>
    Private Sub menchuang3(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        b = a / 5
        c = b / 2

        Dim StartPtX As Single = CenterPt.X - Length / 3
        Dim StartPtY As Single = CenterPt.Y - Width / 3


        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        For i = 1 To 2
            Dim tempText As New TextBox
            tempText.Name = CStr(i)
            tempText.Font = font
            tempText.Text = sizes(i - 1)
            tempText.Width = (tempText.Text.Length + 1) * 6
            tempText.BackColor = Color.Black
            tempText.BorderStyle = BorderStyle.None
            tempText.ForeColor = Color.LawnGreen

            Dim tempPt As Point
            Select Case (i)
                Case 1
                    tempPt = New Point(StartPtX + Length / 3 - 13, StartPtY + Width * 2 / 3 + b + 2)
                Case 2
                    ' Label 2 is centred on the right dimension, which covers the full height
                    ' Width*2/3, hence the Width/3 offset, raised 4 pixels.
                    tempPt = New Point(StartPtX + Length * 2 / 3 + b + 2, StartPtY + Width / 3 - 4)
                Case 3
                    tempPt = New Point(CInt(Length / 8 * 12), 2)
            End Select
            tempText.Location = tempPt
            pnlshow.Controls.Add(tempText)
            textCol.Add(tempText)
        Next

        g.DrawRectangle(Pens.Yellow, StartPtX, StartPtY, CInt(Length * 2 / 3), CInt(Width * 2 / 3))
        ' Each inner side is c/3 inside the outer one, so the inner size shrinks by 2c/3, and CInt
        ' rounds each term on its own; with c = 5 the offset is 2 and the shrink is 3.
        g.DrawRectangle(Pens.Yellow, StartPtX + CInt(c / 3), StartPtY + CInt(c / 3), CInt(Length * 2 / 3) - CInt(c * 2 / 3), CInt(Width * 2 / 3) - CInt(c * 2 / 3))

        ' StartPtX + Length/3 is the horizontal centre of the figure, and the bar stops at the
        ' inner outline's top and bottom.
        g.DrawLine(Pens.Yellow, StartPtX + Length / 3, StartPtY + c / 3, StartPtX + Length / 3, StartPtY + Width * 2 / 3 - c / 3)

        g.DrawLine(Pens.White, StartPtX, StartPtY + Width * 2 / 3 + b, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b)
        g.DrawLine(Pens.White, StartPtX, StartPtY + Width * 2 / 3 + b - c, StartPtX, StartPtY + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b - c, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b + c)

        ' The right dimension spans the full frame height from StartPtY.
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b, StartPtY, StartPtX + Length * 2 / 3 + b, StartPtY + Width * 2 / 3)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY, StartPtX + Length * 2 / 3 + b + c, StartPtY)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Width * 2 / 3, StartPtX + Length * 2 / 3 + b + c, StartPtY + Width * 2 / 3)
    End Sub


    ''' <summary>
    ''' Draws a round frame of diameter Length*2/3 with a cross through its centre and one label
    ''' from sizes(0). Width only shifts the start point, so the circle is centred vertically on
    ''' CenterPt only when Width equals Length.
    ''' </summary>
    Private Sub menchuang4(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        b = a / 5
        c = b / 2

        Dim StartPtX As Single = CenterPt.X - Length / 3
        Dim StartPtY As Single = CenterPt.Y - Width / 3

        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()

        Dim tempText As New TextBox
        tempText.Name = "1"
        tempText.Font = font
        tempText.Text = sizes(0)
        tempText.Width = (tempText.Text.Length + 1) * 6
        tempText.BackColor = Color.Black
        tempText.BorderStyle = BorderStyle.None
        tempText.ForeColor = Color.LawnGreen

        Dim tempPt As Point
        ' The label is centred on the right dimension, whose midpoint is Length/3 below StartPtY
        ' because the circle is Length*2/3 tall.
        tempPt = New Point(StartPtX + Length * 2 / 3 + b + 2, StartPtY + Length / 3 - 4)
        tempText.Location = tempPt
        pnlshow.Controls.Add(tempText)
        textCol.Add(tempText)


        Dim redPen As New Pen(Color.Yellow, 5)
        g.DrawEllipse(redPen, StartPtX, StartPtY, CInt(Length * 2 / 3), CInt(Length * 2 / 3))
        redPen.Dispose()

        ' The inner circle is inset by c/2 with diameter Length*2/3 - c and shares the outer
        ' circle's centre.
        g.DrawEllipse(Pens.Yellow, CInt(StartPtX + c / 2), CInt(StartPtY + c / 2), CInt(Length * 2 / 3 - c), CInt(Length * 2 / 3 - c))


        ' The cross lines meet at (StartPtX + Length/3, StartPtY + Length/3) and end on the inner
        ' circle.
        g.DrawLine(Pens.White, StartPtX + Length / 3, StartPtY + c / 2, StartPtX + Length / 3, StartPtY + Length * 2 / 3 - c / 2)
        g.DrawLine(Pens.White, StartPtX + c / 2, StartPtY + Length / 3, StartPtX + Length * 2 / 3 - c / 2, StartPtY + Length / 3)


        ' The dimension height also comes from Length, matching the circle's height.
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b, StartPtY, StartPtX + Length * 2 / 3 + b, StartPtY + Length * 2 / 3)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY, StartPtX + Length * 2 / 3 + b + c, StartPtY)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Length * 2 / 3, StartPtX + Length * 2 / 3 + b + c, StartPtY + Length * 2 / 3)

    End Sub

    ''' <summary>
    ''' Uses the same outline, dimensions and label positions as menchuang2, but one vertical bar
    ''' splits the inner rectangle instead of two horizontal ones; sizes needs at least three
    ''' entries.
    ''' </summary>
    Private Sub menchuang5(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        b = a / 5
        c = b / 2

        Dim StartPtX As Single = CenterPt.X - Length / 3
        Dim StartPtY As Single = CenterPt.Y - Width / 3

        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim i As Integer
        For i = 1 To 3
            Dim tempText As New TextBox
            tempText.Name = CStr(i)
            tempText.Font = font
            tempText.Text = sizes(i - 1)
            tempText.Width = (tempText.Text.Length + 1) * 6
            tempText.BackColor = Color.Black
            tempText.BorderStyle = BorderStyle.None
            tempText.ForeColor = Color.LawnGreen

            Dim tempPt As Point
            Select Case (i)
                Case 1
                    tempPt = New Point(StartPtX + Length / 3 - 13, StartPtY + Width * 2 / 3 + b + 2)
                Case 2
                    tempPt = New Point(StartPtX + Length * 2 / 3 + b + 2, StartPtY + Length / 6 + Width / 3 - 4)
                Case 3
                    tempPt = New Point(StartPtX + Length * 2 / 3 + b + 2, StartPtY + Length / 3 - CInt(Length * 2 / 3 - c - 15) / 2)
            End Select
            tempText.Location = tempPt
            pnlshow.Controls.Add(tempText)
            textCol.Add(tempText)
        Next


        Dim redPen As New Pen(Color.Yellow, 5)
        g.DrawArc(redPen, StartPtX, StartPtY, CInt(Length * 2 / 3), CInt(Length * 2 / 3), 180, 180)
        g.DrawLine(redPen, StartPtX, StartPtY + Length / 3, StartPtX, StartPtY + Width * 2 / 3)
        g.DrawLine(redPen, StartPtX + Length * 2 / 3, StartPtY + Length / 3, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3)
        g.DrawLine(redPen, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3, StartPtX, StartPtY + Width * 2 / 3)
        redPen.Dispose()

        ' Here c/2 is rounded before it is added to the start point, while menchuang2 rounds the
        ' sum, so the two inner arcs can differ by a pixel.
        g.DrawArc(Pens.Yellow, StartPtX + CInt(c / 2), StartPtY + CInt(c / 2), CInt(Length * 2 / 3 - c), CInt(Length * 2 / 3 - c), 180, 180)
        g.DrawRectangle(Pens.Yellow, StartPtX + CInt(c / 2), StartPtY + CInt(Length / 3), CInt((Length * 2 / 3 - c)), CInt(Width * 2 / 3 - Length / 3 - c / 2))

        ' The bar runs at the centre x from the spring line down to the inner rectangle's bottom
        ' at Width*2/3 - c/2.
        g.DrawLine(Pens.Yellow, StartPtX + Length / 3, StartPtY + Length / 3, StartPtX + Length / 3, StartPtY + Width * 2 / 3 - c / 2)


        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b, StartPtY + Length / 3, StartPtX + Length * 2 / 3 + b, StartPtY + Width * 2 / 3)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Length / 3, StartPtX + Length * 2 / 3 + b + c, StartPtY + Length / 3)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Width * 2 / 3, StartPtX + Length * 2 / 3 + b + c, StartPtY + Width * 2 / 3)

        ' The upper dimension has the same length as in menchuang2, CInt(Length*2/3 - c - 15).
        Dim topY As Single = CInt(Length * 2 / 3 - c - 15)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b, StartPtY + Length / 3, StartPtX + Length * 2 / 3 + b, StartPtY + Length / 3 - topY)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Length / 3 - topY, StartPtX + Length * 2 / 3 + b + c, StartPtY + Length / 3 - topY)

        g.DrawLine(Pens.White, StartPtX, StartPtY + Width * 2 / 3 + b, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b)
        g.DrawLine(Pens.White, StartPtX, StartPtY + Width * 2 / 3 + b - c, StartPtX, StartPtY + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b - c, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b + c)

    End Sub


    '门窗6
    Private Sub menchuang6(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        ' Draws a plain rectangular frame with an inner outline inset by c/3 and no bars, plus
        ' bottom and right dimensions with two labels; sizes needs at least two entries.
        b = a / 5
        c = b / 2

        Dim StartPtX As Single = CenterPt.X - Length / 3
        Dim StartPtY As Single = CenterPt.Y - Width / 3
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim i As Integer
        For i = 1 To 2
            Dim tempText As New TextBox
            tempText.Name = CStr(i)
            tempText.Font = font
            tempText.Text = sizes(i - 1)
            tempText.Width = (tempText.Text.Length + 1) * 6
            tempText.BackColor = Color.Black
            tempText.BorderStyle = BorderStyle.None
            tempText.ForeColor = Color.LawnGreen

            Dim tempPt As Point
            Select Case (i)
                Case 1
                    tempPt = New Point(StartPtX + Length / 3 - 13, StartPtY + Width * 2 / 3 + b + 2)
                Case 2
                    tempPt = New Point(StartPtX + Length * 2 / 3 + b + 2, StartPtY + Width / 3 - 4)
            End Select
            tempText.Location = tempPt
            pnlshow.Controls.Add(tempText)
            textCol.Add(tempText)
        Next

        g.DrawRectangle(Pens.Yellow, StartPtX, StartPtY, CInt(Length * 2 / 3), CInt(Width * 2 / 3))
        ' Unlike menchuang3, the shrink Length*2/3 - c*2/3 is rounded as a single value.
        g.DrawRectangle(Pens.Yellow, StartPtX + CInt(c / 3), StartPtY + CInt(c / 3), CInt(Length * 2 / 3 - c * 2 / 3), CInt(Width * 2 / 3 - c * 2 / 3))

        g.DrawLine(Pens.White, StartPtX, StartPtY + Width * 2 / 3 + b, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b)
        g.DrawLine(Pens.White, StartPtX, StartPtY + Width * 2 / 3 + b - c, StartPtX, StartPtY + Width * 2 / 3 + b + c)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b - c, StartPtX + Length * 2 / 3, StartPtY + Width * 2 / 3 + b + c)


        ' The right dimension covers the full height Width*2/3 from StartPtY.
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b, StartPtY, StartPtX + Length * 2 / 3 + b, StartPtY + Width * 2 / 3)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY, StartPtX + Length * 2 / 3 + b + c, StartPtY)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 3 + b - c, StartPtY + Width * 2 / 3, StartPtX + Length * 2 / 3 + b + c, StartPtY + Width * 2 / 3)


    End Sub


    '门窗7 双层窗
    Private Sub shuangcenchuang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        ' The figure takes the full Length and Width but still starts one-third before CenterPt,
        ' so CenterPt x 200 and Length 300 give a span from x 100 to 400. Four labels are created,
        ' so sizes needs four entries.
        b = a / 5
        c = b / 2

        Dim StartPtX As Single = CenterPt.X - Length / 3
        Dim StartPtY As Single = CenterPt.Y - Width / 3
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim i As Integer
        For i = 1 To 4
            Dim tempText As New TextBox
            tempText.Name = CStr(i)
            tempText.Font = font
            tempText.Text = sizes(i - 1)
            tempText.Width = (tempText.Text.Length + 1) * 6
            tempText.BackColor = Color.Black
            tempText.BorderStyle = BorderStyle.None
            tempText.ForeColor = Color.LawnGreen

            Dim tempPt As Point
            Select Case (i)
                Case 1
                    ' Label 1 sits under the midpoint of the bottom dimension, which spans the
                    ' full Length.
                    tempPt = New Point(StartPtX + Length / 2 - 13, StartPtY + Width + b + 2)
                Case 2
                    ' Labels 2, 3 and 4 sit at 5/6, 1/2 and 1/6 of Width, the midpoints of the
                    ' lower, middle and upper thirds marked by the ticks on the right dimension.
                    tempPt = New Point(StartPtX + Length + b + 2, StartPtY + Width * 5 / 6 - 4)
                Case 3
                    tempPt = New Point(StartPtX + Length + b + 2, StartPtY + Width / 2 - 4)
                Case 4
                    tempPt = New Point(StartPtX + Length + b + 2, StartPtY + Width / 6 - 4)
            End Select
            tempText.Location = tempPt
            pnlshow.Controls.Add(tempText)
            textCol.Add(tempText)
        Next
        ' Two panels fill the top and bottom thirds; the middle third, from Width/3 to Width*2/3,
        ' has no outline.
        g.DrawRectangle(Pens.Yellow, StartPtX, StartPtY, CInt(Length), CInt(Width / 3))
        g.DrawRectangle(Pens.Yellow, StartPtX, StartPtY + CInt(Width * 2 / 3), CInt(Length), CInt(Width / 3))

        g.DrawLine(Pens.White, StartPtX, StartPtY + Width + b, StartPtX + Length, StartPtY + Width + b)
        g.DrawLine(Pens.White, StartPtX, StartPtY + Width + b - c, StartPtX, StartPtY + Width + b + c)
        g.DrawLine(Pens.White, StartPtX + Length, StartPtY + Width + b - c, StartPtX + Length, StartPtY + Width + b + c)

        g.DrawLine(Pens.White, StartPtX + Length + b, StartPtY, StartPtX + Length + b, StartPtY + Width)
        ' Ticks at 0, 1/3, 2/3 and the full Width split the right dimension into three segments.
        g.DrawLine(Pens.White, StartPtX + Length + b + c, StartPtY, StartPtX + Length + b - c, StartPtY)
        g.DrawLine(Pens.White, StartPtX + Length + b + c, StartPtY + Width / 3, StartPtX + Length + b - c, StartPtY + Width / 3)
        g.DrawLine(Pens.White, StartPtX + Length + b + c, StartPtY + Width * 2 / 3, StartPtX + Length + b - c, StartPtY + Width * 2 / 3)
        g.DrawLine(Pens.White, StartPtX + Length + b + c, StartPtY + Width, StartPtX + Length + b - c, StartPtY + Width)


    End Sub

    '门1
    Private Sub fangjian1(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)

        ' The offsets here are half of Length and Width, so the outline fills a Length by Width
        ' box centred on CenterPt; no size labels are created.
        Dim StartPtX As Single = CenterPt.X - Length / 2
        Dim StartPtY As Single = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()

        Dim WhitePen As New Pen(Color.White, 5)
        Dim YellowPen As New Pen(Color.White, 3)
        ' These four points form the lower diamond: side corners at 3/4 of Width, the bottom
        ' corner at Width and the top corner at Width/2.
        Dim menPt1 As New PointF(StartPtX, StartPtY + Width * 3 / 4)
        Dim menPt2 As New PointF(StartPtX + Length / 2, StartPtY + Width)
        Dim menPt3 As New PointF(StartPtX + Length, StartPtY + Width * 3 / 4)
        Dim menPt4 As New PointF(StartPtX + Length / 2, StartPtY + Width / 2)
        Dim tempPts() As PointF = New PointF(3) {menPt1, menPt2, menPt3, menPt4}
        g.DrawPolygon(WhitePen, tempPts)
        ' Vertical edges at the left, middle and right join the lower diamond to the upper one,
        ' whose corners are (0, W/4), (L/2, 0), (L, W/4) and (L/2, W/2).
        g.DrawLine(WhitePen, StartPtX, StartPtY + Width / 4, StartPtX, StartPtY + Width * 3 / 4)
        g.DrawLine(WhitePen, StartPtX + Length / 2, StartPtY, StartPtX + Length / 2, StartPtY + Width / 2)
        g.DrawLine(WhitePen, StartPtX + Length, StartPtY + Width / 4, StartPtX + Length, StartPtY + Width * 3 / 4)

        g.DrawLine(WhitePen, StartPtX, StartPtY + Width / 4, StartPtX + Length / 2, StartPtY)
        g.DrawLine(WhitePen, StartPtX + Length / 2, StartPtY, StartPtX + Length, StartPtY + Width / 4)

        ' On the left face, two uprights at 3/16 and 5/16 of Length are joined across the top with
        ' the 3-pixel pen.
        g.DrawLine(YellowPen, StartPtX + Length * 3 / 16, StartPtY + Width * 21 / 32, StartPtX + Length * 3 / 16, StartPtY + Width * 5 / 16)
        g.DrawLine(YellowPen, StartPtX + Length * 5 / 16, StartPtY + Width * 19 / 32, StartPtX + Length * 5 / 16, StartPtY + Width * 4 / 16)
        g.DrawLine(YellowPen, StartPtX + Length * 3 / 16, StartPtY + Width * 5 / 16, StartPtX + Length * 5 / 16, StartPtY + Width * 4 / 16)

        ' On the right face, uprights at 2/3, 3/4 and 5/6 of Length are each Width/6 tall and step
        ' down by Width/24; sloped lines join them at top and bottom.
        g.DrawLine(WhitePen, StartPtX + Length * 2 / 3, StartPtY + Width / 4, StartPtX + Length * 2 / 3, StartPtY + Width * 5 / 12)
        g.DrawLine(WhitePen, StartPtX + Length * 3 / 4, StartPtY + Width * 7 / 24, StartPtX + Length * 3 / 4, StartPtY + Width * 11 / 24)
        g.DrawLine(WhitePen, StartPtX + Length * 5 / 6, StartPtY + Width / 3, StartPtX + Length * 5 / 6, StartPtY + Width / 2)

        g.DrawLine(WhitePen, StartPtX + Length * 2 / 3, StartPtY + Width / 4, StartPtX + Length * 5 / 6, StartPtY + Width / 3)
        g.DrawLine(WhitePen, StartPtX + Length * 2 / 3, StartPtY + Width * 5 / 12, StartPtX + Length * 5 / 6, StartPtY + Width / 2)
        ' Both created pens are disposed before the thin stock-pen lines are drawn.
        WhitePen.Dispose()
        YellowPen.Dispose()

        ' These two lines complete the upper diamond at its lower corner (L/2, W/2).
        g.DrawLine(Pens.White, StartPtX, StartPtY + Width / 4, StartPtX + Length / 2, StartPtY + Width / 2)
        g.DrawLine(Pens.White, StartPtX + Length, StartPtY + Width / 4, StartPtX + Length / 2, StartPtY + Width / 2)

        ' Four lines hatch the upper diamond, each ending on two of its edges. The first runs from
        ' (L/10, W/5) on the edge (0, W/4)-(L/2, 0) to (3L/5, 9W/20) on the edge (L/2, W/2)-(L,
        ' W/4), and each later line moves right by L/10 and up by W/20.
        g.DrawLine(Pens.White, StartPtX + Length / 10, StartPtY + Width / 5, StartPtX + Length * 3 / 5, StartPtY + Width * 9 / 20)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 10, StartPtY + Width * 3 / 20, StartPtX + Length * 7 / 10, StartPtY + Width * 8 / 20)
        g.DrawLine(Pens.White, StartPtX + Length * 3 / 10, StartPtY + Width / 10, StartPtX + Length * 8 / 10, StartPtY + Width * 7 / 20)
        g.DrawLine(Pens.White, StartPtX + Length * 4 / 10, StartPtY + Width / 20, StartPtX + Length * 9 / 10, StartPtY + Width * 6 / 20)
        ' A second set of four crosses the first, running from the edge (0, W/4)-(L/2, W/2) to the
        ' edge (L/2, 0)-(L, W/4), and each line moves right by L/10 and down by W/20.
        g.DrawLine(Pens.White, StartPtX + Length / 10, StartPtY + Width * 6 / 20, StartPtX + Length * 3 / 5, StartPtY + Width / 20)
        g.DrawLine(Pens.White, StartPtX + Length * 2 / 10, StartPtY + Width * 7 / 20, StartPtX + Length * 7 / 10, StartPtY + Width / 10)
        g.DrawLine(Pens.White, StartPtX + Length * 3 / 10, StartPtY + Width * 8 / 20, StartPtX + Length * 8 / 10, StartPtY + Width * 3 / 20)
        g.DrawLine(Pens.White, StartPtX + Length * 4 / 10, StartPtY + Width * 9 / 20, StartPtX + Length * 9 / 10, StartPtY + Width / 5)

    End Sub

End Class
