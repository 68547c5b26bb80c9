' Draws two dimensioned outline figures through g, each centred on CenterPt, and places borderless
' text boxes showing the entries of sizes beside the matching dimension lines. Both methods follow
' one path: they reset the fields b and c from a, take the top-left corner from CenterPt, Length
' and Width, rebuild the panel's boxes and append each one to textCol, then draw the outlines and
' the white dimension lines. Coordinates are fixed fractions of Length and Width, but the box
' offsets stay in fixed pixels. Since b and c are fields, each call overwrites whatever an earlier
' call left there.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports CadLib

Partial Public Class FuncGraphyClass


    ''' <summary>
    ''' Needs at least seven entries in sizes, and box i shows sizes(i - 1). Example with Length 360
    ''' and Width 270: the left rectangle is 120 by 180, the inner one is 40 by 60 at offset (40,
    ''' 60), and the right outline spans x 200 to 320.
    ''' </summary>
    Private Sub zhuixing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Single, ByVal Width As Single, ByVal sizes() As Integer, ByRef textCol As Collection)
        '求出比例尺
        b = a / 5
        '填充纹线间距
        c = b / 4
        Dim u() As PointF
        Dim location As PointF
        ' Top-left corner of the Length by Width box centred on CenterPt; every later coordinate
        ' is an offset from it.
        location.X = CenterPt.X - Length / 2
        location.Y = CenterPt.Y - Width / 2

        ClearPanelBoxes(pnlshow)
        ' Removing every control before adding the new boxes keeps repeated calls from leaving old
        ' boxes alongside the new ones.
        pnlshow.Controls.Clear()
        '添加textbox
        For i As Integer = 1 To 7
            Dim input As New System.Windows.Forms.TextBox()
            ' The Integer is converted implicitly, so the names are "1" to "7" in sizes order.
            input.Name = i
            input.Font = Me.font
            input.Text = sizes(i - 1)
            ' Width allows 6 pixels per character plus one spare character, e.g. text 1200 gives
            ' (4 + 1) * 6 = 30 pixels.
            input.Width = (input.Text.Length + 1) * 6
            input.BackColor = Color.Black
            input.BorderStyle = BorderStyle.None
            input.ForeColor = Color.LawnGreen
            Dim pos As Point
            ' Each box sits beside the dimension line for its value; New Point converts the Single
            ' sums to Integer, and the small pixel offsets do not scale with Length or Width.
            Select Case i
                Case 1
                    pos = New Point(location.X + Length / 6 - 10, location.Y + Width * 2 / 3 + 15)
                Case 2
                    pos = New Point(location.X + Length / 6 - 13, location.Y + Width + 8)
                Case 3
                    pos = New Point(location.X + Length / 2 - 6, location.Y + Width / 6 - 6)
                Case 4
                    pos = New Point(location.X + Length / 3 + 3, location.Y + Width / 3 - 4)
                Case 5
                    ' Boxes 5 to 7 sit 4 pixels right of the polygon's right edge, level with the
                    ' three segments of the right-hand vertical dimension: with Width 270 those
                    ' segments are 108 to 180, 72 to 108 and 0 to 72, against box tops near 140,
                    ' 84 and 32.
                    pos = New Point(location.X + Length * 8 / 9 + 4, location.Y + Width * 8 / 15 - 4)
                Case 6
                    pos = New Point(location.X + Length * 8 / 9 + 4, location.Y + Width / 3 - 6)
                Case 7
                    pos = New Point(location.X + Length * 8 / 9 + 4, location.Y + Width * 2 / 15 - 4)
            End Select

            input.Location = pos
            pnlshow.Controls.Add(input)
            ' Boxes enter textCol in the same order as sizes, so the k-th added box holds sizes(k
            ' - 1).
            textCol.Add(input)
        Next

        ' The outer rectangle is Length / 3 by two thirds of Width; the inner one is a ninth of
        ' Length by two ninths of Width and is offset by those same amounts, which centres it in
        ' the outer one.
        g.DrawRectangle(Pens.Yellow, location.X, location.Y, CInt(Length / 3), CInt(Width * 2 / 3))
        g.DrawRectangle(Pens.Yellow, location.X + Length / 9, location.Y + Width * 2 / 9, CInt(Length / 9), CInt(Width * 2 / 9))
        ' The four diagonals join each outer corner to the nearest inner corner: with Length 360
        ' and Width 270 they run (0, 0) to (40, 60), (0, 180) to (40, 120), (120, 180) to (80,
        ' 120) and (120, 0) to (80, 60).
        g.DrawLine(Pens.Yellow, location.X, location.Y, location.X + Length / 9, location.Y + Width * 2 / 9)
        g.DrawLine(Pens.Yellow, location.X, location.Y + Width * 2 / 3, location.X + Length / 9, location.Y + Width * 4 / 9)
        g.DrawLine(Pens.Yellow, location.X + Length / 3, location.Y + Width * 2 / 3, location.X + Length * 2 / 9, location.Y + Width * 4 / 9)
        g.DrawLine(Pens.Yellow, location.X + Length / 3, location.Y, location.X + Length * 2 / 9, location.Y + Width * 2 / 9)
        ' Eight vertices trace a closed outline that starts at the top at two thirds of Length and
        ' steps at 4/15 and 6/15 of Width: with the example sizes, x goes 240, 240, 200, 200, 320,
        ' 320, 280, 280 and y goes 0, 72, 108, 180, 180, 108, 72, 0.
        Dim p1 As New PointF(location.X + Length * 2 / 3, location.Y)
        Dim p2 As New PointF(location.X + Length * 2 / 3, location.Y + Width * 4 / 15)
        Dim p3 As New PointF(location.X + Length * 5 / 9, location.Y + Width * 6 / 15)
        Dim p4 As New PointF(location.X + Length * 5 / 9, location.Y + Width * 2 / 3)
        Dim p5 As New PointF(location.X + Length * 8 / 9, location.Y + Width * 2 / 3)
        Dim p6 As New PointF(location.X + Length * 8 / 9, location.Y + Width * 6 / 15)
        Dim p7 As New PointF(location.X + Length * 7 / 9, location.Y + Width * 4 / 15)
        Dim p8 As New PointF(location.X + Length * 7 / 9, location.Y)
        u = {p1, p2, p3, p4, p5, p6, p7, p8}
        g.DrawPolygon(Pens.Yellow, u)


        ' Each white dimension is a line plus a cross tick of length 2c at each end; this one runs
        ' along y = Width under the outer rectangle's span from 0 to Length / 3.
        g.DrawLine(Pens.White, location.X, location.Y + Width, location.X + Length / 3, location.Y + Width)
        g.DrawLine(Pens.White, location.X, location.Y + Width - c, location.X, location.Y + Width + c)
        g.DrawLine(Pens.White, location.X + Length / 3, location.Y + Width - c, location.X + Length / 3, location.Y + Width + c)
        ' Horizontal dimension at five sixths of Width that measures the inner rectangle's width,
        ' from Length / 9 to 2 * Length / 9.
        g.DrawLine(Pens.White, location.X + Length / 9, location.Y + Width * 5 / 6, location.X + Length * 2 / 9, location.Y + Width * 5 / 6)
        g.DrawLine(Pens.White, location.X + Length / 9, location.Y + Width * 5 / 6 - c, location.X + Length / 9, location.Y + Width * 5 / 6 + c)
        g.DrawLine(Pens.White, location.X + Length * 2 / 9, location.Y + Width * 5 / 6 - c, location.X + Length * 2 / 9, location.Y + Width * 5 / 6 + c)
        ' Vertical dimension at half of Length covering the outer rectangle's height, from the top
        ' down to two thirds of Width.
        g.DrawLine(Pens.White, location.X + Length / 2, location.Y, location.X + Length / 2, location.Y + Width * 2 / 3)
        g.DrawLine(Pens.White, location.X + Length / 2 - c, location.Y, location.X + Length / 2 + c, location.Y)
        g.DrawLine(Pens.White, location.X + Length / 2 - c, location.Y + Width * 2 / 3, location.X + Length / 2 + c, location.Y + Width * 2 / 3)
        ' The same kind of vertical dimension at 5/12 of Length covers the inner rectangle's
        ' height, from 2/9 to 4/9 of Width.
        g.DrawLine(Pens.White, location.X + Length * 5 / 12, location.Y + Width * 2 / 9, location.X + Length * 5 / 12, location.Y + Width * 4 / 9)
        g.DrawLine(Pens.White, location.X + Length * 5 / 12 - c, location.Y + Width * 2 / 9, location.X + Length * 5 / 12 + c, location.Y + Width * 2 / 9)
        g.DrawLine(Pens.White, location.X + Length * 5 / 12 - c, location.Y + Width * 4 / 9, location.X + Length * 5 / 12 + c, location.Y + Width * 4 / 9)
        ' The right vertical dimension sits b beyond the polygon's right edge, with ticks at 0,
        ' 4/15, 2/5 and 2/3 of Width that match the polygon's step heights (2/5 equals 6/15).
        g.DrawLine(Pens.White, location.X + Length * 8 / 9 + b, location.Y, location.X + Length * 8 / 9 + b, location.Y + Width * 2 / 3)
        g.DrawLine(Pens.White, location.X + Length * 8 / 9 + b - c, location.Y, location.X + Length * 8 / 9 + b + c, location.Y)
        g.DrawLine(Pens.White, location.X + Length * 8 / 9 + b - c, location.Y + Width * 4 / 15, location.X + Length * 8 / 9 + b + c, location.Y + Width * 4 / 15)
        g.DrawLine(Pens.White, location.X + Length * 8 / 9 + b - c, location.Y + Width * 2 / 5, location.X + Length * 8 / 9 + b + c, location.Y + Width * 2 / 5)
        g.DrawLine(Pens.White, location.X + Length * 8 / 9 + b - c, location.Y + Width * 2 / 3, location.X + Length * 8 / 9 + b + c, location.Y + Width * 2 / 3)
    End Sub
    ''' <summary>
    ''' Needs at least eleven entries in sizes, and box i shows sizes(i - 1); sizes(1), sizes(3) and
    ''' sizes(4) also decide which segments are drawn, but boxes for all eleven are added even when
    ''' a value is zero. The examples below use Length 360 and Width 216, so Length / 24 = 15 and
    ''' Width / 36 = 6.
    ''' </summary>
    Private Sub piaochuang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Single, ByVal Width As Single, ByVal sizes() As Integer, ByRef textCol As Collection)
        '求出比例尺
        b = a / 5
        '填充纹线间距
        c = b / 2
        Dim location As PointF
        location.X = CenterPt.X - Length / 2
        location.Y = CenterPt.Y - Width / 2

        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        '添加textbox
        For i As Integer = 1 To 11
            Dim input As New System.Windows.Forms.TextBox()
            ' Names are "1" to "11" and follow the order of sizes.
            input.Name = i.ToString
            input.Font = Me.font
            input.Text = sizes(i - 1)
            input.Width = (input.Text.Length + 1) * 6
            input.BackColor = Color.Black
            input.BorderStyle = BorderStyle.None
            input.ForeColor = Color.LawnGreen
            Dim pos As Point
            Select Case i
                Case 1
                    pos = New Point(location.X + Length / 6 - 13, location.Y + Width / 2 + b + 2)
                Case 2
                    ' Boxes 2 to 4 sit above the upper dimension: box 2 (sizes(1)) near its right
                    ' end segment, box 3 over the middle span, and box 4 (sizes(3)) left of its
                    ' left end segment.
                    pos = New Point(location.X + Length * 29 / 96 - 5, location.Y + Width / 4 - b - 16)
                Case 3
                    pos = New Point(location.X + Length / 6 - 20, location.Y + Width / 4 - b - 16)
                Case 4
                    pos = New Point(location.X + Length / 48 - 20, location.Y + Width / 4 - b - 16)
                Case 5
                    ' Box 5 (sizes(4)) sits under the span from 2/3 to 51/72 of Length, which is
                    ' only drawn when sizes(4) is nonzero; box 6 sits under the span from 51/72 to
                    ' 23/24.
                    pos = New Point(location.X + Length * 49 / 72 - 10, location.Y + Width * 7 / 12 + b + 6)
                Case 6
                    pos = New Point(location.X + Length * 119 / 144 - 9, location.Y + Width * 7 / 12 + b + 6)
                Case 7
                    ' Boxes 7 and 11 sit 5 pixels right of the figure, beside the right
                    ' dimension's two segments (Width / 6 to 19/36 and 19/36 to 23/36 of Width).
                    pos = New Point(location.X + Length + 5, location.Y + Width / 3 - 4)
                Case 8
                    ' Boxes 8 to 10 sit 25 pixels left of the vertical dimension at 2/3 of Length
                    ' minus b, level with its segments 18 to 30, 30 to 114 and 114 to 126 in the
                    ' example.
                    pos = New Point(location.X + Length * 2 / 3 - b - 25, location.Y + Width / 12)
                Case 9
                    pos = New Point(location.X + Length * 2 / 3 - b - 25, location.Y + Width / 3 - 4)

                Case 10
                    pos = New Point(location.X + Length * 2 / 3 - b - 25, location.Y + Width * 5 / 9 - 4)
                Case 11
                    pos = New Point(location.X + Length + 5, location.Y + Width * 21 / 36 - 5)
            End Select

            input.Location = pos
            pnlshow.Controls.Add(input)
            textCol.Add(input)
        Next
        ' Base line at half of Width from 0 to Length / 3; the lines that follow raise the
        ' stretches 0 to Length / 12 and Length / 4 to Length / 3 up to 5/12 of Width.
        g.DrawLine(Pens.DarkGray, location.X, location.Y + Width / 2, location.X + Length / 3, location.Y + Width / 2)
        g.DrawLine(Pens.DarkGray, location.X, location.Y + Width * 5 / 12, location.X + Length / 12, location.Y + Width * 5 / 12)
        g.DrawLine(Pens.DarkGray, location.X + Length / 12, location.Y + Width * 5 / 12, location.X + Length / 12, location.Y + Width / 2)
        g.DrawLine(Pens.DarkGray, location.X + Length / 4, location.Y + Width * 5 / 12, location.X + Length / 3, location.Y + Width * 5 / 12)
        g.DrawLine(Pens.DarkGray, location.X + Length / 4, location.Y + Width * 5 / 12, location.X + Length / 4, location.Y + Width / 2)
        '绘制小格子
        DrawPC(sizes(1), sizes(3), sizes(4), location.X, location.Y)
        '绘制左面突出的部分
        g.DrawLine(Pens.DarkGray, location.X + Length, location.Y, location.X + Length, location.Y + Width * 2 / 3)
        ' These lines sit at x = 23/24 of Length and x = Length, the right end of the figure,
        ' running from the top down to two thirds of Width, with crossbars at Width / 18 and Width
        ' / 6.
        g.DrawLine(Pens.DarkGray, location.X + Length * 23 / 24, location.Y, location.X + Length * 23 / 24, location.Y + Width * 2 / 3)
        g.DrawLine(Pens.DarkGray, location.X + Length * 23 / 24, location.Y + Width / 18, location.X + Length, location.Y + Width / 18)
        g.DrawLine(Pens.DarkGray, location.X + Length * 23 / 24, location.Y + Width / 6, location.X + Length, location.Y + Width / 6)
        ' A yellow rectangle one 24th of Length wide spans 19/36 to 23/36 of Width; with Width 216
        ' that is y 114 to 138, the same span as the right dimension's lower segment.
        g.DrawRectangle(Pens.Yellow, CInt(location.X + Length * 23 / 24), CInt(location.Y + Width * 19 / 36), CInt(Length / 24), CInt(Width / 9))


        ' A nonzero sizes(4) extends the middle section left to 2/3 of Length (x 240 in the
        ' example) and adds a second vertical at 25/36 (x 250); when it is zero the section starts
        ' at 51/72 (x 255) and a single vertical closes it from y 18 to 126.
        If sizes(4) <> 0 Then
            '绘制中间靠前横向和纹面并相连
            Dim a As New PointF(location.X + Length * 23 / 24, location.Y + Width / 12)
            ' This local b, together with a, c and d, hides the fields only inside this If or Else
            ' block; after End If, b and c mean the field values again for the offsets and ticks.
            Dim b As New PointF(location.X + Length * 2 / 3, location.Y + Width / 12)
            Dim c As New PointF(location.X + Length * 2 / 3, location.Y + Width * 5 / 36)
            Dim d As New PointF(location.X + Length * 23 / 24, location.Y + Width * 5 / 36)
            g.DrawLines(Pens.Yellow, {a, b, c, d})
            '绘制通用纹面下面相连横向
            Dim a1 As New PointF(location.X + Length * 23 / 24, location.Y + Width * 19 / 36)
            Dim b1 As New PointF(location.X + Length * 2 / 3, location.Y + Width * 19 / 36)
            Dim c1 As New PointF(location.X + Length * 2 / 3, location.Y + Width * 7 / 12)
            Dim d1 As New PointF(location.X + Length * 23 / 24, location.Y + Width * 7 / 12)
            g.DrawLines(Pens.Yellow, {a1, b1, c1, d1})
            '绘制中间靠前通用纹理
            g.DrawLine(Pens.Yellow, location.X + Length * 25 / 36, location.Y + Width * 5 / 36, location.X + Length * 25 / 36, location.Y + Width * 19 / 36)
            g.DrawLine(Pens.Yellow, location.X + Length * 51 / 72, location.Y + Width * 5 / 36, location.X + Length * 51 / 72, location.Y + Width * 19 / 36)

        Else
            '绘制中间靠前横向纹面并相连
            Dim a As New PointF(location.X + Length * 23 / 24, location.Y + Width / 12)
            Dim b As New PointF(location.X + Length * 51 / 72, location.Y + Width / 12)
            Dim c As New PointF(location.X + Length * 51 / 72, location.Y + Width * 5 / 36)
            Dim d As New PointF(location.X + Length * 23 / 24, location.Y + Width * 5 / 36)
            g.DrawLines(Pens.Yellow, {a, b, c, d})
            '绘制通用纹面下面相连横向
            Dim a1 As New PointF(location.X + Length * 23 / 24, location.Y + Width * 19 / 36)
            Dim b1 As New PointF(location.X + Length * 51 / 72, location.Y + Width * 19 / 36)
            Dim c1 As New PointF(location.X + Length * 51 / 72, location.Y + Width * 7 / 12)
            Dim d1 As New PointF(location.X + Length * 23 / 24, location.Y + Width * 7 / 12)
            g.DrawLines(Pens.Yellow, {a1, b1, c1, d1})

            '绘制中间靠前通用纹理
            g.DrawLine(Pens.Yellow, location.X + Length * 51 / 72, location.Y + Width / 12, location.X + Length * 51 / 72, location.Y + Width * 7 / 12)
        End If
        '数据的赋值
        g.DrawLine(Pens.White, location.X + Length / 12, location.Y + Width / 2 + b, location.X + Length / 4, location.Y + Width / 2 + b)
        ' Ticks close the dimension drawn at Width / 2 + b between Length / 12 and Length / 4, the
        ' span between the two raised steps; box 1 sits just below it.
        g.DrawLine(Pens.White, location.X + Length / 12, location.Y + Width / 2 + b - c, location.X + Length / 12, location.Y + Width / 2 + b + c)
        g.DrawLine(Pens.White, location.X + Length / 4, location.Y + Width / 2 + b - c, location.X + Length / 4, location.Y + Width / 2 + b + c)
        ' The upper dimension at Width / 4 - b always has the middle span from Length / 24 to
        ' 7/24, plus one end segment for each nonzero value: sizes(3) adds Length / 48 to Length /
        ' 24, and sizes(1) adds 7/24 to 5/16. With Length 360, both nonzero gives 7.5 to 112.5
        ' with ticks at 7.5, 15, 105 and 112.5. The four branches cover every combination.
        If sizes(1) <> 0 And sizes(3) <> 0 Then
            g.DrawLine(Pens.White, location.X + Length / 48, location.Y + Width / 4 - b, location.X + Length * 5 / 16, location.Y + Width / 4 - b)
            g.DrawLine(Pens.White, location.X + Length / 48, location.Y + Width / 4 - b - c, location.X + Length / 48, location.Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, location.X + Length / 24, location.Y + Width / 4 - b - c, location.X + Length / 24, location.Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, location.X + Length * 7 / 24, location.Y + Width / 4 - b - c, location.X + Length * 7 / 24, location.Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, location.X + Length * 5 / 16, location.Y + Width / 4 - b - c, location.X + Length * 5 / 16, location.Y + Width / 4 - b + c)
        ElseIf sizes(1) = 0 And sizes(3) <> 0 Then

            ' sizes(1) is zero, so the right end segment and its tick at 5/16 are left out.
            g.DrawLine(Pens.White, location.X + Length / 48, location.Y + Width / 4 - b, location.X + Length * 7 / 24, location.Y + Width / 4 - b)
            g.DrawLine(Pens.White, location.X + Length / 48, location.Y + Width / 4 - b - c, location.X + Length / 48, location.Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, location.X + Length / 24, location.Y + Width / 4 - b - c, location.X + Length / 24, location.Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, location.X + Length * 7 / 24, location.Y + Width / 4 - b - c, location.X + Length * 7 / 24, location.Y + Width / 4 - b + c)

        ElseIf sizes(1) <> 0 And sizes(3) = 0 Then

            ' sizes(3) is zero, so the line starts at Length / 24 and the tick at Length / 48 is
            ' dropped.
            g.DrawLine(Pens.White, location.X + Length / 24, location.Y + Width / 4 - b, location.X + Length * 5 / 16, location.Y + Width / 4 - b)
            g.DrawLine(Pens.White, location.X + Length / 24, location.Y + Width / 4 - b - c, location.X + Length / 24, location.Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, location.X + Length * 7 / 24, location.Y + Width / 4 - b - c, location.X + Length * 7 / 24, location.Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, location.X + Length * 5 / 16, location.Y + Width / 4 - b - c, location.X + Length * 5 / 16, location.Y + Width / 4 - b + c)
        ElseIf sizes(1) = 0 And sizes(3) = 0 Then

            ' Both are zero, so only the middle span from 15 to 105 and its two ticks remain.
            g.DrawLine(Pens.White, location.X + Length / 24, location.Y + Width / 4 - b, location.X + Length * 7 / 24, location.Y + Width / 4 - b)
            g.DrawLine(Pens.White, location.X + Length / 24, location.Y + Width / 4 - b - c, location.X + Length / 24, location.Y + Width / 4 - b + c)
            g.DrawLine(Pens.White, location.X + Length * 7 / 24, location.Y + Width / 4 - b - c, location.X + Length * 7 / 24, location.Y + Width / 4 - b + c)

        End If

        ' Vertical dimension b left of 2/3 of Length, ticked at Width / 12, 5/36, 19/36 and 7/12,
        ' the y values of the yellow paths above (18, 30, 114 and 126 in the example).
        g.DrawLine(Pens.White, location.X + Length * 2 / 3 - b, location.Y + Width / 12, location.X + Length * 2 / 3 - b, location.Y + Width * 7 / 12)
        g.DrawLine(Pens.White, location.X + Length * 2 / 3 - b - c, location.Y + Width / 12, location.X + Length * 2 / 3 - b + c, location.Y + Width / 12)
        g.DrawLine(Pens.White, location.X + Length * 2 / 3 - b - c, location.Y + Width * 5 / 36, location.X + Length * 2 / 3 - b + c, location.Y + Width * 5 / 36)
        g.DrawLine(Pens.White, location.X + Length * 2 / 3 - b - c, location.Y + Width * 19 / 36, location.X + Length * 2 / 3 - b + c, location.Y + Width * 19 / 36)
        g.DrawLine(Pens.White, location.X + Length * 2 / 3 - b - c, location.Y + Width * 7 / 12, location.X + Length * 2 / 3 - b + c, location.Y + Width * 7 / 12)

        ' The right vertical dimension sits b beyond the figure's right edge, from Width / 6 to
        ' 23/36 of Width, with a middle tick at 19/36 that splits it at the yellow rectangle's
        ' top.
        g.DrawLine(Pens.White, location.X + Length + b, location.Y + Width / 6, location.X + Length + b, location.Y + Width * 23 / 36)
        g.DrawLine(Pens.White, location.X + Length + b - c, location.Y + Width * 19 / 36, location.X + Length + b + c, location.Y + Width * 19 / 36)
        g.DrawLine(Pens.White, location.X + Length + b - c, location.Y + Width / 6, location.X + Length + b + c, location.Y + Width / 6)
        g.DrawLine(Pens.White, location.X + Length + b - c, location.Y + Width * 23 / 36, location.X + Length + b + c, location.Y + Width * 23 / 36)


        ' The lower horizontal dimension follows the same sizes(4) rule as the middle section:
        ' when nonzero it starts at 2/3 of Length with an extra tick at 51/72, otherwise it starts
        ' at 51/72.
        If sizes(4) <> 0 Then
            g.DrawLine(Pens.White, location.X + Length * 2 / 3, location.Y + Width * 7 / 12 + b, location.X + Length * 23 / 24, location.Y + Width * 7 / 12 + b)
            g.DrawLine(Pens.White, location.X + Length * 2 / 3, location.Y + Width * 7 / 12 + b - c, location.X + Length * 2 / 3, location.Y + Width * 7 / 12 + b + c)
            g.DrawLine(Pens.White, location.X + Length * 51 / 72, location.Y + Width * 7 / 12 + b - c, location.X + Length * 51 / 72, location.Y + Width * 7 / 12 + b + c)
            g.DrawLine(Pens.White, location.X + Length * 23 / 24, location.Y + Width * 7 / 12 + b - c, location.X + Length * 23 / 24, location.Y + Width * 7 / 12 + b + c)
        Else
            g.DrawLine(Pens.White, location.X + Length * 51 / 72, location.Y + Width * 7 / 12 + b, location.X + Length * 23 / 24, location.Y + Width * 7 / 12 + b)
            g.DrawLine(Pens.White, location.X + Length * 51 / 72, location.Y + Width * 7 / 12 + b - c, location.X + Length * 51 / 72, location.Y + Width * 7 / 12 + b + c)
            g.DrawLine(Pens.White, location.X + Length * 23 / 24, location.Y + Width * 7 / 12 + b - c, location.X + Length * 23 / 24, location.Y + Width * 7 / 12 + b + c)
        End If

        ' The Using block disposes the 10-point font once the three red labels are drawn; each
        ' label is placed by multiples of b beside the upper, lower-left and lower-right
        ' dimensions.
        Using fntMark As New Font("宋体", 10)
            g.DrawString("1", fntMark, Brushes.Red, location.X + Length * 2 / 9, location.Y + Width / 4 - b * 3 / 2)
            g.DrawString("1", fntMark, Brushes.Red, location.X + Length * 2 / 9, location.Y + Width / 2 + b * 2)
            g.DrawString("1-1", fntMark, Brushes.Red, location.X + Length * 6 / 9, location.Y + Width * 7 / 12 + b * 2)
        End Using
    End Sub
End Class
