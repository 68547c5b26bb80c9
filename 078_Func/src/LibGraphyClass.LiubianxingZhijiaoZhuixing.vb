' Draws three dimensioned section sketches onto the shared Graphics object g, one sketch per
' private method. Each method follows the same path. It derives the dimension offset b and the
' tick half-length c from the shared value a, and places the sketch relative to CenterPt. It then
' loads the ordered parameter values for graphyid into the shared sizes array and clears the
' panel's child controls. Finally it draws yellow outlines, white dimension lines with ticks, and
' green value labels. Every method disposes g once drawing is done, so g must be replaced with a
' fresh Graphics before any of these methods runs again.
Imports System.Drawing.Drawing2D
Imports CadLib

Partial Public Class LibGraphyClass

    ''' <summary>
    ''' Draws a strip split into three equal cells above a six-sided outline, with a horizontal
    ''' dimension under the outline and vertical dimensions to its right. It needs at least six
    ''' parameter rows, because sizes(0) through sizes(5) are read without a bounds check.
    ''' </summary>
    Private Sub liubianxing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        ' b is how far each dimension line sits from the outline, and c is the half-length of its
        ' end ticks; for example, a = 90 gives b = 30 and c = 15.
        b = a / 3
        c = b / 2
        Dim X As Single
        Dim Y As Single
        ' The sketch spans 2/3 of Length and Width, so offsetting by 1/3 centres it on CenterPt;
        ' with CenterPt = (200,200) and Length = Width = 300, X = Y = 100.
        X = CenterPt.X - Length / 3
        Y = CenterPt.Y - Width / 3

        Dim ds As DataSet = Nothing
        ' The values are ordered by id, so each label below depends on its row position; the
        ' single ? placeholder is bound positionally to graphyid.
        Dim sqlstr As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        ' A failed query or an empty result returns before the panel is cleared, before anything
        ' is drawn and before g is disposed.
        If Not g_db.QueryInterfacePara(sqlstr, ds, "") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ' sizes is resized to exactly the row count, so values left from an earlier sketch are
        ' discarded.
        ReDim sizes(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sizes(i) = ds.Tables(0).Rows(i).Item(0)
        Next

        ' The panel is used only to remove its child controls; all drawing goes through g.
        pnlshow.Controls.Clear()
        ' The top strip is 2L/3 wide and 2W/15 high; with the example numbers it is 200 by 40 at
        ' (100,100).
        g.DrawRectangle(Pens.Yellow, X, Y, CInt(Length * 2 / 3), CInt(Width * 2 / 15))
        ' Two dividers at 2L/9 and 4L/9 split the strip into three equal cells; these x positions
        ' are reused for the outline's top vertices and for the bottom ticks.
        g.DrawLine(Pens.Yellow, X + CSng(Length * 2 / 9), Y, X + CSng(Length * 2 / 9), Y + CSng(Width * 2 / 15))
        g.DrawLine(Pens.Yellow, X + CSng(Length * 4 / 9), Y, X + CSng(Length * 4 / 9), Y + CSng(Width * 2 / 15))

        ' The vertices run clockwise from the upper-left top corner: a narrow top edge between
        ' 2L/9 and 4L/9 at 4W/15, slanted sides down to 2W/5, then straight sides down to the base
        ' at 2W/3.
        Dim P1 As New PointF(X + CSng(Length * 2 / 9), Y + CSng(Width * 4 / 15))
        Dim P2 As New PointF(X, Y + CSng(Width * 2 / 5))
        Dim P3 As New PointF(X, Y + CSng(Width * 2 / 3))
        Dim P4 As New PointF(X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3))
        Dim P5 As New PointF(X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 5))
        Dim P6 As New PointF(X + CSng(Length * 4 / 9), Y + CSng(Width * 4 / 15))
        Dim P() As PointF = {P1, P2, P3, P4, P5, P6}
        '六边形
        g.DrawPolygon(Pens.Yellow, P)
        ' The bottom dimension line sits b below the base and has ticks at 0, 2L/9, 4L/9 and 2L/3,
        ' so it measures three equal segments.
        g.DrawLine(Pens.White, X, Y + CSng(Width * 2 / 3 + b), X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3 + b))
        g.DrawLine(Pens.White, X, Y + CSng(Width * 2 / 3 + b - c), X, Y + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 9), Y + CSng(Width * 2 / 3 + b - c), X + CSng(Length * 2 / 9), Y + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, X + CSng(Length * 4 / 9), Y + CSng(Width * 2 / 3 + b - c), X + CSng(Length * 4 / 9), Y + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3 + b - c), X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3 + b + c))
        ' The right-hand dimensions sit b beyond the right edge: one line spans the strip height
        ' (0 to 2W/15), and another spans 4W/15 to 2W/3 with ticks at 4W/15, 2W/5 and 2W/3.
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b), Y, X + CSng(Length * 2 / 3 + b), Y + CSng(Width * 2 / 15))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y, X + CSng(Length * 2 / 3 + b + c), Y)
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y + CSng(Width * 2 / 15), X + CSng(Length * 2 / 3 + b + c), Y + CSng(Width * 2 / 15))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b), Y + CSng(Width * 4 / 15), X + CSng(Length * 2 / 3 + b), Y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y + CSng(Width * 4 / 15), X + CSng(Length * 2 / 3 + b + c), Y + CSng(Width * 4 / 15))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y + CSng(Width * 2 / 5), X + CSng(Length * 2 / 3 + b + c), Y + CSng(Width * 2 / 5))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y + CSng(Width * 2 / 3), X + CSng(Length * 2 / 3 + b + c), Y + CSng(Width * 2 / 3))
        ' Leader from the middle of the strip up to the caption drawn at Y - b; it stops 16 pixels
        ' short of that caption.
        g.DrawLine(Pens.White, X + CSng(Length / 3), Y + CSng(Width / 15), X + CSng(Length / 3), Y - CSng(b - 16))


        ' The caption font size scales with Length; for example, Length = 300 gives size 20.
        Dim x4 As Integer = CInt(Length / 15)
        Using captionFont As New Font("宋体", x4)
            g.DrawString("剖面", captionFont, Brushes.White, X + CSng(Length / 3 - (x4 * 3) / 2), Y - CSng(b))
            ' The four characters are stacked vertically at steps of c, starting c above the
            ' strip.
            g.DrawString("承", captionFont, Brushes.White, X + CSng(Length * 2 / 3), Y - CSng(c))
            g.DrawString("台", captionFont, Brushes.White, X + CSng(Length * 2 / 3), Y)
            g.DrawString("厚", captionFont, Brushes.White, X + CSng(Length * 2 / 3), Y + CSng(c))
            g.DrawString("度", captionFont, Brushes.White, X + CSng(Length * 2 / 3), Y + CSng(2 * c))
        End Using

        ' Each label is placed at the midpoint of its segment: L/9, L/3 and 5L/9 along the bottom
        ' line. sizes(1) is raised 14 pixels above the line while the other two sit 2 pixels below
        ' it, which staggers the labels.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(X + Length / 9 - 10), CInt(Y + Width * 2 / 3 + b + 2))
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(X + Length / 3 - 10), CInt(Y + Width * 2 / 3 + b - 14))
        g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(X + Length * 5 / 9 - 10), CInt(Y + Width * 2 / 3 + b + 2))
        ' The right-side labels sit at 8W/15, W/3 and W/15, the midpoints of the segments 2W/5 to
        ' 2W/3, 4W/15 to 2W/5, and 0 to 2W/15.
        g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(X + Length * 2 / 3 + b + 2), CInt(Y + Width * 8 / 15 - 4))
        g.DrawString(sizes(4), font, Brushes.LawnGreen, CInt(X + Length * 2 / 3 + b + 2), CInt(Y + Width / 3 - 4))
        g.DrawString(sizes(5), font, Brushes.LawnGreen, CInt(X + Length * 2 / 3 + b + 2), CInt(Y + Width / 15 - 4))
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Draws an undivided top strip over a six-sided outline whose slanted sides end at 8W/15
    ''' instead of 2W/5. It reads sizes(0) and sizes(2) through sizes(5), so it also needs at least
    ''' six rows, although sizes(1) is never drawn.
    ''' </summary>
    Private Sub zhijiao(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim X As Single
        Dim Y As Single
        X = CenterPt.X - Length / 3
        Y = CenterPt.Y - Width / 3

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, ds, "") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim sizes(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sizes(i) = ds.Tables(0).Rows(i).Item(0)
        Next

        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, X, Y, CInt(Length * 2 / 3), CInt(Width * 2 / 15))
        Dim P1 As New PointF(X + CSng(Length * 2 / 9), Y + CSng(Width * 4 / 15))
        ' The slanted sides are longer than in liubianxing, which leaves only 2W/15 of straight
        ' side above the base.
        Dim P2 As New PointF(X, Y + CSng(Width * 8 / 15))
        Dim P3 As New PointF(X, Y + CSng(Width * 2 / 3))
        Dim P4 As New PointF(X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3))
        Dim P5 As New PointF(X + CSng(Length * 2 / 3), Y + CSng(Width * 8 / 15))
        Dim P6 As New PointF(X + CSng(Length * 4 / 9), Y + CSng(Width * 4 / 15))
        Dim P() As PointF = {P1, P2, P3, P4, P5, P6}
        '六边形
        g.DrawPolygon(Pens.Yellow, P)
        g.DrawLine(Pens.White, X, Y + CSng(Width * 2 / 3 + b), X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3 + b))
        ' The bottom dimension has end ticks only, so it measures the full base width 2L/3 as one
        ' value.
        g.DrawLine(Pens.White, X, Y + CSng(Width * 2 / 3 + b - c), X, Y + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3 + b - c), X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b), Y, X + CSng(Length * 2 / 3 + b), Y + CSng(Width * 2 / 15))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y, X + CSng(Length * 2 / 3 + b + c), Y)
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y + CSng(Width * 2 / 15), X + CSng(Length * 2 / 3 + b + c), Y + CSng(Width * 2 / 15))
        ' The right ticks at 4W/15, 8W/15 and 2W/3 split the outline height into its slanted and
        ' straight parts.
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b), Y + CSng(Width * 4 / 15), X + CSng(Length * 2 / 3 + b), Y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y + CSng(Width * 4 / 15), X + CSng(Length * 2 / 3 + b + c), Y + CSng(Width * 4 / 15))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y + CSng(Width * 8 / 15), X + CSng(Length * 2 / 3 + b + c), Y + CSng(Width * 8 / 15))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 3 + b - c), Y + CSng(Width * 2 / 3), X + CSng(Length * 2 / 3 + b + c), Y + CSng(Width * 2 / 3))

        Dim x4 As Integer = CInt(Length / 15)
        Using captionFont As New Font("宋体", x4)
            ' Here the x offset is rounded to an integer before being added to X, so captions can
            ' shift by up to half a pixel compared with liubianxing.
            g.DrawString("承", captionFont, Brushes.White, X + CInt(Length * 2 / 3), Y - CSng(c))
            g.DrawString("台", captionFont, Brushes.White, X + CInt(Length * 2 / 3), Y)
            g.DrawString("厚", captionFont, Brushes.White, X + CInt(Length * 2 / 3), Y + CSng(c))
            g.DrawString("度", captionFont, Brushes.White, X + CInt(Length * 2 / 3), Y + CSng(2 * c))
        End Using

        ' sizes(0) is centred under the base at L/3, minus 13 pixels to allow for the label width.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(X + Length / 3 - 13), CInt(Y + Width * 2 / 3 + b + 2))
        ' The label at 3W/5 is the midpoint of 8W/15 to 2W/3, and the label at 2W/5 is the
        ' midpoint of 4W/15 to 8W/15.
        g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(X + Length * 2 / 3 + b + 2), CInt(Y + Width * 3 / 5 - 4))
        g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(X + Length * 2 / 3 + b + 2), CInt(Y + Width * 2 / 5 - 4))
        ' sizes(4) is placed just above the outline's top edge, which spans 2L/9 to 4L/9 and is
        ' centred at L/3.
        g.DrawString(sizes(4), font, Brushes.LawnGreen, CInt(X + Length / 3 - 13), CInt(Y + Width * 4 / 15 - 12))
        g.DrawString(sizes(5), font, Brushes.LawnGreen, CInt(X + Length * 2 / 3 + b + 2), CInt(Y + Width / 15 - 4))
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a column seen as an outer and an inner rectangle joined at the corners, next to an
    ''' eight-sided outline on the right. It reads sizes(0) through sizes(6), so it needs at least
    ''' seven rows.
    ''' </summary>
    Private Sub zhuixing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        ' Smaller ratios than in the other two methods: a = 100 gives b = 20 and c = 5.
        b = a / 5
        c = b / 4
        Dim X As Single
        Dim Y As Single
        ' This sketch spans the full Length, plus b for the right-hand dimensions, so it is offset
        ' by half the size rather than by a third.
        X = CenterPt.X - Length / 2
        Y = CenterPt.Y - Width / 2

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, ds, "") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim sizes(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sizes(i) = ds.Tables(0).Rows(i).Item(0)
        Next

        pnlshow.Controls.Clear()
        '画立柱
        g.DrawRectangle(Pens.Yellow, X, Y, CInt(Length / 3), CInt(Width * 2 / 3))
        ' The inner rectangle is inset by L/9 horizontally and 2W/9 vertically, leaving a centred
        ' box L/9 wide and 2W/9 high. Its corners are then joined to the outer corners by the four
        ' diagonals.
        g.DrawRectangle(Pens.Yellow, X + CSng(Length / 9), Y + CSng(Width * 2 / 9), CInt(Length / 9), CInt(Width * 2 / 9))
        g.DrawLine(Pens.Yellow, X, Y, X + CSng(Length / 9), Y + CSng(Width * 2 / 9))
        g.DrawLine(Pens.Yellow, X, Y + CSng(Width * 2 / 3), X + CSng(Length / 9), Y + CSng(Width * 4 / 9))
        g.DrawLine(Pens.Yellow, X + CSng(Length / 3), Y + CSng(Width * 2 / 3), X + CSng(Length * 2 / 9), Y + CSng(Width * 4 / 9))
        g.DrawLine(Pens.Yellow, X + CSng(Length / 3), Y, X + CSng(Length * 2 / 9), Y + CSng(Width * 2 / 9))

        '画桩帽
        Dim P1 As New PointF(X + CSng(Length * 7 / 9), Y)
        Dim P2 As New PointF(X + CSng(Length * 7 / 9), Y + CSng(Width * 4 / 15))
        Dim P3 As New PointF(X + CSng(Length * 2 / 3), Y + CSng(Width * 6 / 15))
        Dim P4 As New PointF(X + CSng(Length * 2 / 3), Y + CSng(Width * 2 / 3))
        Dim P5 As New PointF(X + CSng(Length), Y + CSng(Width * 2 / 3))
        Dim P6 As New PointF(X + CSng(Length), Y + CSng(Width * 6 / 15))
        Dim P7 As New PointF(X + CSng(Length * 8 / 9), Y + CSng(Width * 4 / 15))
        Dim P8 As New PointF(X + CSng(Length * 8 / 9), Y)
        Dim P() As PointF = {P1, P2, P3, P4, P5, P6, P7, P8}
        g.DrawPolygon(Pens.Yellow, P)
        '画尺寸线
        g.DrawLine(Pens.White, X, Y + CSng(Width), X + CSng(Length / 3), Y + CSng(Width))
        g.DrawLine(Pens.White, X, Y + CSng(Width - c), X, Y + CSng(Width + c))
        g.DrawLine(Pens.White, X + CSng(Length / 3), Y + CSng(Width - c), X + CSng(Length / 3), Y + CSng(Width + c))
        ' This dimension sits at 5W/6, between the column and the bottom dimension, and measures
        ' the inner box width, L/9 to 2L/9.
        g.DrawLine(Pens.White, X + CSng(Length / 9), Y + CSng(Width * 5 / 6), X + CSng(Length * 2 / 9), Y + CSng(Width * 5 / 6))
        g.DrawLine(Pens.White, X + CSng(Length / 9), Y + CSng(Width * 5 / 6 - c), X + CSng(Length / 9), Y + CSng(Width * 5 / 6 + c))
        g.DrawLine(Pens.White, X + CSng(Length * 2 / 9), Y + CSng(Width * 5 / 6 - c), X + CSng(Length * 2 / 9), Y + CSng(Width * 5 / 6 + c))
        ' Vertical dimensions for the column: the line at L/2 spans the outer height 2W/3, and the
        ' line at 5L/12 spans the inner height, 2W/9 to 4W/9.
        g.DrawLine(Pens.White, X + CSng(Length / 2), Y, X + CSng(Length / 2), Y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, X + CSng(Length / 2 - c), Y, X + CSng(Length / 2 + c), Y)
        g.DrawLine(Pens.White, X + CSng(Length / 2 - c), Y + CSng(Width * 2 / 3), X + CSng(Length / 2 + c), Y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, X + CSng(Length * 5 / 12), Y + CSng(Width * 2 / 9), X + CSng(Length * 5 / 12), Y + CSng(Width * 4 / 9))
        g.DrawLine(Pens.White, X + CSng(Length * 5 / 12 - c), Y + CSng(Width * 2 / 9), X + CSng(Length * 5 / 12 + c), Y + CSng(Width * 2 / 9))
        g.DrawLine(Pens.White, X + CSng(Length * 5 / 12 - c), Y + CSng(Width * 4 / 9), X + CSng(Length * 5 / 12 + c), Y + CSng(Width * 4 / 9))
        ' Right-hand ticks at 0, 4W/15, 2W/5 and 2W/3 match the outline's neck, slant and base
        ' segments.
        g.DrawLine(Pens.White, X + CSng(Length + b), Y, X + CSng(Length + b), Y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, X + CSng(Length + b - c), Y, X + CSng(Length + b + c), Y)
        g.DrawLine(Pens.White, X + CSng(Length + b - c), Y + CSng(Width * 4 / 15), X + CSng(Length + b + c), Y + CSng(Width * 4 / 15))
        g.DrawLine(Pens.White, X + CSng(Length + b - c), Y + CSng(Width * 2 / 5), X + CSng(Length + b + c), Y + CSng(Width * 2 / 5))
        g.DrawLine(Pens.White, X + CSng(Length + b - c), Y + CSng(Width * 2 / 3), X + CSng(Length + b + c), Y + CSng(Width * 2 / 3))


        ' With W = 300 this label's y is 215, which places it between the column bottom (200) and
        ' the inner-width line (250).
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(X + Length / 6 - 10), CInt(Y + Width * 2 / 3 + 15))
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(X + Length / 6 - 13), CInt(Y + Width + 8))
        g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(X + Length / 2 + 4), CInt(Y + Width / 6 - 6))
        ' W/3 is the midpoint of the inner box height, 2W/9 to 4W/9.
        g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(X + Length / 3 + 3), CInt(Y + Width / 3 - 4))
        ' The right-side labels at 8W/15, W/3 and 2W/15 are the midpoints of the base, slant and
        ' neck segments.
        g.DrawString(sizes(4), font, Brushes.LawnGreen, CInt(X + Length + 4), CInt(Y + Width * 8 / 15 - 4))
        g.DrawString(sizes(5), font, Brushes.LawnGreen, CInt(X + Length + 4), CInt(Y + Width / 3 - 6))
        g.DrawString(sizes(6), font, Brushes.LawnGreen, CInt(X + Length + 4), CInt(Y + Width * 2 / 15 - 4))

        ' g is disposed here, so it cannot be drawn on again until it is reassigned.
        g.Dispose()

    End Sub

End Class
