' Draws a fixed line figure scaled into a Length by Width box centred on CenterPt, and labels it
' with values read from pub_cpt_graphy_param for one graphy id. Control flows one way: the values
' are loaded into the shared sizes array, the panel's controls are cleared, and then the drawing
' goes in layers. The layers are dark gray outline lines, yellow polylines, white dimension lines
' with tick marks, red part labels, and green value text. Every coordinate is the top-left corner
' plus a fraction of Length or Width, so the figure stretches with the box. The offsets b and c
' come from a and place the dimension lines and their ticks.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports CadLib
Partial Public Class LibGraphyClass
#Region "票窗"
    ''' <summary>
    ''' Both the query and the row-count check exit before anything is cleared or drawn, so a failed
    ''' or empty lookup leaves the panel and drawing untouched.
    ''' </summary>
    Private Sub piaochuang(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        ' b is the gap between a drawn edge and its dimension line, and c is half a tick's length;
        ' with a = 50, b = 10 and c = 5, so each tick spans 10 units across its dimension line.
        Me.b = Me.a / 5.0

        Me.c = Me.b / 2

        ' Converts the centre to a top-left corner; for CenterPt.X = 300 and Length = 240, x =
        ' 180, so the figure spans 180 to 420.
        Dim x As Single = CSng((Me.CenterPt.X - (Length / 2.0)))

        Dim y As Single = CSng((Me.CenterPt.Y - (Width / 2.0)))

        Dim daa As System.Data.DataSet = Nothing
        ' The parameter list is cleared first so that only graphyid is bound to this query.
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara("select value from pub_cpt_graphy_param where pid=?  order by id", daa, "") Then Exit Sub

        If daa.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ' The rows are ordered by id, and that order fixes which value lands on which dimension:
        ' sizes(0) through sizes(8) are each read below at a fixed position.
        ReDim sizes(daa.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To daa.Tables(0).Rows.Count - 1
            sizes(i) = daa.Tables(0).Rows(i)(0)
        Next
        ' Any controls left in the panel from a previous figure are removed before drawing starts.
        pnlshow.Controls.Clear()


        ' The left outline is a baseline at half height from x to a third of the length, with
        ' short raised steps at L/12 and L/4 up to 5W/12.
        g.DrawLine(Pens.DarkGray, x, y + CSng(Width / 2.0), x + CSng((Length / 3.0)), y + CSng((Width / 2.0)))

        g.DrawLine(Pens.DarkGray, x, y + CSng((Width * 5.0 / 12.0)), x + CSng((Length / 12.0)), y + CSng((Width * 5.0 / 12.0)))

        g.DrawLine(Pens.DarkGray, x + CSng((Length / 12.0)), y + CSng((Width * 5.0 / 12.0)), x + CSng((Length / 12.0)), y + CSng((Width / 2.0)))

        g.DrawLine(Pens.DarkGray, x + CSng((Length / 4.0)), y + CSng((Width * 5.0 / 12.0)), x + CSng((Length / 3)), y + CSng((Width * 5.0 / 12.0)))

        g.DrawLine(Pens.DarkGray, x + CSng((Length / 4.0)), y + CSng((Width * 5.0 / 12.0)), x + CSng((Length / 4.0)), y + CSng((Width / 2)))

        Dim pointf5, pointf6, pointf7, pointf8 As System.Drawing.PointF

        Dim pointf4, pointf9, pointf10, pointf16, pointf22 As System.Drawing.PointF()

        Dim pointf11, pointf17, pointf23, pointf12, pointf18, pointf24, pointf15, pointf21, pointf27 As System.Drawing.PointF

        Dim pointf13, pointf19, pointf25, pointf14, pointf20, pointf26 As System.Drawing.PointF

        ' These four points form an open polyline that rises from 5W/12 to W/4 and spans L/48 to
        ' 5L/16; its bottom is left open on the step line.
        pointf5 = New PointF(x + CSng((Length / 48)), y + CSng((Width * 5.0 / 12.0)))

        pointf11 = New PointF(x + CSng((Length / 48)), y + CSng((Width / 4.0)))

        pointf17 = New PointF(x + CSng((Length * 5.0 / 16)), y + CSng((Width / 4.0)))

        pointf23 = New PointF(x + CSng((Length * 5.0 / 16)), y + CSng((Width * 5.0 / 12)))

        Dim pointfArray1(3) As PointF

        pointfArray1(0) = pointf5

        pointfArray1(1) = pointf11

        pointfArray1(2) = pointf17

        pointfArray1(3) = pointf23

        pointf4 = pointfArray1

        g.DrawLines(Pens.Yellow, pointf4)

        ' This is a second polyline nested inside the first, spanning L/24 to 7L/24 and reaching
        ' up to 7W/24.
        pointf6 = New PointF(x + CSng((Length / 24)), y + CSng((Width * 5.0 / 12)))

        pointf12 = New PointF(x + CSng((Length / 24)), y + CSng((Width * 7.0 / 24)))

        pointf18 = New PointF(x + CSng((Length * 7.0 / 24)), y + CSng((Width * 7.0 / 24)))

        pointf24 = New PointF(x + CSng((Length * 7.0 / 24)), y + CSng((Width * 5.0 / 12)))

        Dim pointfArray2(3) As PointF

        pointfArray2(0) = pointf6

        pointfArray2(1) = pointf12

        pointfArray2(2) = pointf18

        pointfArray2(3) = pointf24

        pointf16 = pointfArray2

        g.DrawLines(Pens.Yellow, pointf16)

        ' This third polyline sits 2 pixels inside the second on each side and at the top, which
        ' draws that outline as a double line.
        pointf7 = New PointF(x + CSng((Length / 24 + 2)), y + CSng((Width * 5.0 / 12)))

        pointf13 = New PointF(x + CSng((Length / 24 + 2)), y + CSng((Width * 7 / 24 + 2)))

        pointf19 = New PointF(x + CSng((Length * 7 / 24 - 2)), y + CSng((Width * 7 / 24 + 2)))

        pointf25 = New PointF(x + CSng((Length * 7 / 24 - 2)), y + CSng((Width * 5.0 / 12)))

        Dim pointfArray3(3) As PointF
        pointfArray3(0) = pointf7
        pointfArray3(1) = pointf13
        pointfArray3(2) = pointf19
        pointfArray3(3) = pointf25

        pointf10 = pointfArray3

        g.DrawLines(Pens.Yellow, pointf10)

        ' The right-hand part is two verticals at 23L/24 and L, running from y to 2W/3 and joined
        ' by crossbars at W/18, W/6, W/2 and 11W/18.
        g.DrawLine(Pens.DarkGray, x + CSng(Length), y, x + CSng(Length), y + CSng((Width * 2.0 / 3.0)))

        g.DrawLine(Pens.DarkGray, x + CSng((Length * 23.0 / 24.0)), y, x + CSng((Length * 23.0 / 24.0)), y + CSng((Width * 2.0 / 3.0)))

        g.DrawLine(Pens.DarkGray, x + CSng((Length * 23.0 / 24.0)), y + CSng((Width / 18.0)), x + CSng(Length), y + CSng((Width / 18.0)))

        g.DrawLine(Pens.DarkGray, x + CSng((Length * 23.0 / 24.0)), y + CSng((Width / 6.0)), x + CSng(Length), y + CSng((Width / 6.0)))

        g.DrawLine(Pens.DarkGray, x + CSng((Length * 23.0 / 24.0)), y + CSng((Width / 2.0)), x + CSng(Length), y + CSng((Width / 2.0)))

        g.DrawLine(Pens.DarkGray, x + CSng((Length * 23.0 / 24.0)), y + CSng((Width * 11.0 / 18.0)), x + CSng(Length), y + CSng((Width * 11.0 / 18.0)))

        ' This polyline leaves the 23L/24 vertical and runs out to 2L/3 between W/12 and 5W/36;
        ' the one at 149 mirrors it lower down.
        pointf8 = New PointF(x + CSng((Length * 23.0 / 24.0)), y + CSng((Width / 12.0)))

        pointf14 = New PointF(x + CSng((Length * 2.0 / 3.0)), y + CSng((Width / 12.0)))

        pointf20 = New PointF(x + CSng((Length * 2.0 / 3.0)), y + CSng((Width * 5.0 / 36.0)))

        pointf26 = New PointF(x + CSng((Length * 23.0 / 24.0)), y + CSng((Width * 5.0 / 36.0)))

        Dim pointfArray4(3) As PointF

        pointfArray4(0) = pointf8

        pointfArray4(1) = pointf14

        pointfArray4(2) = pointf20

        pointfArray4(3) = pointf26

        pointf9 = pointfArray4

        g.DrawLines(Pens.Yellow, pointf9)

        ' This is the lower bracket, spanning 19W/36 to 7W/12; the ends of its polyline close on
        ' the 23L/24 vertical.
        pointf15 = New PointF(x + CSng((Length * 23.0 / 24.0)), y + CSng((Width * 19.0 / 36.0)))

        pointf21 = New PointF(x + CSng((Length * 2.0 / 3.0)), y + CSng((Width * 19.0 / 36.0)))

        pointf27 = New PointF(x + CSng((Length * 2.0 / 3.0)), y + CSng((Width * 7.0 / 12.0)))

        Dim pointf3 As System.Drawing.PointF = New PointF(x + CSng((Length * 23.0 / 24.0)), y + CSng((Width * 7.0 / 12.0)))

        Dim pointfArray5(3) As PointF

        pointfArray5(0) = pointf15

        pointfArray5(1) = pointf21

        pointfArray5(2) = pointf27

        pointfArray5(3) = pointf3

        pointf22 = pointfArray5

        g.DrawLines(Pens.Yellow, pointf22)

        ' Two verticals join the upper and lower brackets between 5W/36 and 19W/36, at 25L/36 and
        ' 51L/72.
        g.DrawLine(Pens.Yellow, x + CSng((Length * 25 / 36)), y + CSng((Width * 5.0 / 36)), x + CSng((Length * 25 / 36)), y + CSng((Width * 19.0 / 36)))

        g.DrawLine(Pens.Yellow, x + CSng((Length * 51 / 72)), y + CSng((Width * 5.0 / 36)), x + CSng((Length * 51 / 72)), y + CSng((Width * 19.0 / 36)))

        ' This dimension sits b below the baseline and measures L/12 to L/4; each end gets a tick
        ' from -c to +c.
        g.DrawLine(Pens.White, x + CSng((Length / 12)), y + CSng((Width / 2 + Me.b)), x + CSng((Length / 4)), y + CSng((Width / 2 + Me.b)))

        g.DrawLine(Pens.White, x + CSng((Length / 12)), y + CSng((Width / 2 + Me.b - Me.c)), x + CSng((Length / 12)), y + CSng((Width / 2 + Me.b + Me.c)))

        g.DrawLine(Pens.White, x + CSng((Length / 4)), y + CSng((Width / 2 + Me.b - Me.c)), x + CSng((Length / 4)), y + CSng((Width / 2 + Me.b + Me.c)))

        ' This chained dimension sits b above the outer polyline's top. Its ticks at L/24, 7L/24
        ' and 5L/16 split it into two spans, which sizes(2) and sizes(1) label.
        g.DrawLine(Pens.White, x + CSng((Length / 24)), y + CSng((Width / 4 - Me.b)), x + CSng((Length * 5.0 / 16)), y + CSng((Width / 4 - Me.b)))

        g.DrawLine(Pens.White, x + CSng((Length / 24)), y + CSng((Width / 4 - Me.b - Me.c)), x + CSng((Length / 24)), y + CSng((Width / 4 - Me.b + Me.c)))

        g.DrawLine(Pens.White, x + CSng((Length * 7.0 / 24)), y + CSng((Width / 4 - Me.b - Me.c)), x + CSng((Length * 7.0 / 24)), y + CSng((Width / 4 - Me.b + Me.c)))

        g.DrawLine(Pens.White, x + CSng((Length * 5.0 / 16)), y + CSng((Width / 4 - Me.b - Me.c)), x + CSng((Length * 5.0 / 16)), y + CSng((Width / 4 - Me.b + Me.c)))

        ' This vertical chain lies b left of 2L/3. Its ticks at W/12, 5W/36, 19W/36 and 7W/12 give
        ' three spans, labelled by sizes(5), sizes(6) and sizes(8).
        g.DrawLine(Pens.White, x + CSng((Length * 2.0 / 3.0 - Me.b)), y + CSng((Width / 12.0)), x + CSng((Length * 2.0 / 3.0 - Me.b)), y + CSng((Width * 7.0 / 12.0)))

        g.DrawLine(Pens.White, x + CSng((Length * 2.0 / 3.0 - Me.b - Me.c)), y + CSng((Width / 12)), x + CSng((Length * 2.0 / 3.0 - Me.b + Me.c)), y + CSng((Width / 12)))

        g.DrawLine(Pens.White, x + CSng((Length * 2.0 / 3.0 - Me.b - Me.c)), y + CSng((Width * 5.0 / 36.0)), x + CSng((Length * 2.0 / 3.0 - Me.b + Me.c)), y + CSng((Width * 5.0 / 36.0)))

        g.DrawLine(Pens.White, x + CSng((Length * 2.0 / 3.0 - Me.b - Me.c)), y + CSng((Width * 19.0 / 36.0)), x + CSng((Length * 2.0 / 3.0 - Me.b + Me.c)), y + CSng((Width * 19.0 / 36.0)))

        g.DrawLine(Pens.White, x + CSng((Length * 2.0 / 3.0 - Me.b - Me.c)), y + CSng((Width * 7.0 / 12.0)), x + CSng((Length * 2.0 / 3.0 - Me.b + Me.c)), y + CSng((Width * 7.0 / 12.0)))

        ' This vertical dimension lies b right of the outer edge and covers W/6 to W/2; sizes(4)
        ' labels it at its midpoint, W/3.
        g.DrawLine(Pens.White, x + CSng((Length + Me.b)), y + CSng((Width / 6.0)), x + CSng((Length + Me.b)), y + CSng((Width / 2.0)))

        g.DrawLine(Pens.White, x + CSng((Length + Me.b - Me.c)), y + CSng((Width / 2)), x + CSng((Length + Me.b + Me.c)), y + CSng((Width / 2)))

        g.DrawLine(Pens.White, x + CSng((Length + Me.b - Me.c)), y + CSng((Width / 6)), x + CSng((Length + Me.b + Me.c)), y + CSng((Width / 6)))

        ' This dimension lies b below the lower bracket and is split at 25L/36 into spans for
        ' sizes(7) and sizes(3).
        g.DrawLine(Pens.White, x + CSng((Length * 2.0 / 3.0)), y + CSng((Width * 7.0 / 12.0 + Me.b)), x + CSng((Length * 23.0 / 24.0)), y + CSng((Width * 7.0 / 12.0 + Me.b)))

        g.DrawLine(Pens.White, x + CSng((Length * 2.0 / 3.0)), y + CSng((Width * 7.0 / 12.0 + Me.b - Me.c)), x + CSng((Length * 2.0 / 3.0)), y + CSng((Width * 7.0 / 12.0 + Me.b + Me.c)))

        g.DrawLine(Pens.White, x + CSng((Length * 25.0 / 36.0)), y + CSng((Width * 7.0 / 12.0 + Me.b - Me.c)), x + CSng((Length * 25.0 / 36.0)), y + CSng((Width * 7.0 / 12.0 + Me.b + Me.c)))

        g.DrawLine(Pens.White, x + CSng((Length * 23.0 / 24.0)), y + CSng((Width * 7.0 / 12.0 + Me.b - Me.c)), x + CSng((Length * 23.0 / 24.0)), y + CSng((Width * 7.0 / 12.0 + Me.b + Me.c)))

        ' The label font is scoped by Using, so it is disposed once the three red labels are
        ' drawn; the green text uses the separate font field.
        Using labelFont As New System.Drawing.Font("宋体", 10)
            g.DrawString("1", labelFont, Brushes.Red, x + CSng((Length * 2.0 / 9.0)), y + CSng((Width / 4 - Me.b * 3 / 2)))

            g.DrawString("1", labelFont, Brushes.Red, x + CSng((Length * 2.0 / 9.0)), y + CSng((Width / 2 + Me.b * 2)))

            g.DrawString("1-1", labelFont, Brushes.Red, x + CSng((Length * 6.0 / 9.0)), y + CSng((Width * 7.0 / 12.0 + Me.b * 2)))
        End Using

        ' Each value is placed at the midpoint of its span; here that is (L/12 + L/4)/2 = L/6. The
        ' fixed pixel shifts, which do not scale with Length or Width, pull the text back toward
        ' centre, and CInt snaps the position to whole pixels.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CSng(CInt(x + Length / 6.0 - 13)), CSng(CInt(y + Width / 2 + Me.b + 2)))

        ' 29L/96 is the midpoint of 7L/24 (28/96) and 5L/16 (30/96), so this value labels the
        ' short outer span of the chain.
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CSng(CInt(x + Length * 29 / 96 - 5)), CSng(CInt(y + Width / 4 - Me.b - 16)))

        g.DrawString(sizes(2), font, Brushes.LawnGreen, CSng(CInt(x + Length / 6.0 - 20)), CSng(CInt(y + Width / 4 - Me.b - 16)))

        g.DrawString(sizes(3), font, Brushes.LawnGreen, CSng(CInt(x + Length * 119 / 144 - 9)), CSng(CInt(y + Width * 7.0 / 12.0 + Me.b + 6)))

        g.DrawString(sizes(4), font, Brushes.LawnGreen, CSng(CInt(x + Length + 5)), CSng(CInt(y + Width / 3 - 4)))

        ' These three texts share the x position left of the vertical chain; their y positions
        ' W/12, W/3 and 5W/9 follow the first span's top and the midpoints of the second and third
        ' spans.
        g.DrawString(sizes(5), font, Brushes.LawnGreen, CSng(CInt(x + Length * 2.0 / 3.0 - Me.b - 25)), CSng(CInt(y + Width / 12)))

        g.DrawString(sizes(6), font, Brushes.LawnGreen, CSng(CInt(x + Length * 2.0 / 3.0 - Me.b - 25)), CSng(CInt(y + Width / 3 - 4)))

        g.DrawString(sizes(7), font, Brushes.LawnGreen, CSng(CInt(x + Length * 49 / 72 - 10)), CSng(CInt(y + Width * 7.0 / 12.0 + Me.b + 6)))

        g.DrawString(sizes(8), font, Brushes.LawnGreen, CSng(CInt(x + Length * 2.0 / 3.0 - Me.b - 25)), CSng(CInt(y + Width * 5 / 9 - 4)))

        ' Dispose is called on g after the last string is drawn, and nothing later in this method
        ' draws through it.
        g.Dispose()

    End Sub
#End Region


End Class
