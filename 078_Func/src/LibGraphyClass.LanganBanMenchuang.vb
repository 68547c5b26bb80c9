' Draws annotated sketches of building parts (a railing, a shear block, a slab and three window
' types) onto the shared Graphics object g, centred on CenterPt. Each routine follows the same
' path. It works out the top-left corner from CenterPt, Length and Width, then reads the part's
' parameter values for graphyid into the shared sizes array and clears the panel's child controls.
' It then draws yellow outlines and white annotation lines and prints one or two sizes in
' LawnGreen with the shared font. Because every complete run ends by disposing g, a new Graphics
' has to be supplied before the next call, and the routines that use b and c need a to be set
' beforehand.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports CadLib
Imports Sqldb

Partial Public Class LibGraphyClass

#Region "栏杆"

    ''' <summary>
    ''' Railing elevation with a small section view at the left. The handrail and rail base run from
    ''' Width/2 to Length, and the section square and circle sit in the first quarter of Width. For
    ''' example, Length 300 and Width 120 put l 150 left of CenterPt and w 60 above it.
    ''' </summary>
    Private Sub langan(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim l As Single = CenterPt.X - Length / 2
        Dim w As Single = CenterPt.Y - Width / 2
        Dim dsParam As DataSet = Nothing
        ' Rows are ordered by id so that sizes(0), sizes(1) and so on follow the stored parameter
        ' order; the single "?" placeholder takes the graphyid added below.
        Dim strSQL As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        ' The shared parameter collection is cleared so that only graphyid is bound to the
        ' placeholder.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        ' A failed query or an empty result ends the routine before anything is drawn, which
        ' leaves sizes and g as they were.
        If g_db.QueryInterfacePara(strSQL, dsParam, "") = False Then
            Return
        End If
        If dsParam.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ' sizes gets exactly one slot per returned row; CInt raises an exception for a value that
        ' cannot be converted to a number.
        ReDim sizes(dsParam.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To dsParam.Tables(0).Rows.Count - 1
            sizes(i) = CInt(dsParam.Tables(0).Rows(i)(0))
        Next
        ' Child controls are removed from the panel, but the drawing itself goes through g, not
        ' through the panel.
        pnlshow.Controls.Clear()
        ' Section square of side Width/4 at the bottom left; with Width 120 it spans x l..l+30 and
        ' y w+90..w+120. The rail base to its right starts at Width/2 (l+60) and ends at l+Length.
        g.DrawRectangle(Pens.Yellow, l, w + CInt(Width * 3 / 4), CInt(Width / 4), CInt(Width / 4))  '画矩形
        g.DrawRectangle(Pens.Yellow, l + CInt(Width / 2), w + CInt(Width * 3 / 4), CInt(Length - Width / 2), CInt(Width / 4))
        ' Four horizontal lines at 19/20 down to 16/20 of Width (w+114, 108, 102 and 96 for Width
        ' 120) are repeated across the section square and the rail base.
        g.DrawLine(Pens.Yellow, l, w + CSng(Width * 19 / 20), l + CSng(Width / 4), w + CSng(Width * 19 / 20))
        g.DrawLine(Pens.Yellow, l, w + CSng(Width * 18 / 20), l + CSng(Width / 4), w + CSng(Width * 18 / 20))
        g.DrawLine(Pens.Yellow, l, w + CSng(Width * 17 / 20), l + CSng(Width / 4), w + CSng(Width * 17 / 20))
        g.DrawLine(Pens.Yellow, l, w + CSng(Width * 16 / 20), l + CSng(Width / 4), w + CSng(Width * 16 / 20))
        g.DrawLine(Pens.Yellow, l + CSng(Width / 2), w + CSng(Width * 19 / 20), l + CSng(Length), w + CSng(Width * 19 / 20))
        g.DrawLine(Pens.Yellow, l + CSng(Width / 2), w + CSng(Width * 18 / 20), l + CSng(Length), w + CSng(Width * 18 / 20))
        g.DrawLine(Pens.Yellow, l + CSng(Width / 2), w + CSng(Width * 17 / 20), l + CSng(Length), w + CSng(Width * 17 / 20))
        g.DrawLine(Pens.Yellow, l + CSng(Width / 2), w + CSng(Width * 16 / 20), l + CSng(Length), w + CSng(Width * 16 / 20))
        ' A circle of diameter Width/12 at the top left is the handrail section, and the rectangle
        ' of the same height from Width/2 to Length is the handrail in elevation.
        g.DrawEllipse(Pens.Yellow, l + CSng(Width / 12), w, CSng(Width / 12), CSng(Width / 12))
        g.DrawRectangle(Pens.Yellow, l + CSng(Width / 2), w, CInt(Length - Width / 2), CInt(Width / 12))  ''画扶手
        ' Two verticals at Width/12 and Width/6 join the section circle to the section square.
        g.DrawLine(Pens.Yellow, l + CSng(Width / 12), w + CSng(Width / 24), l + CSng(Width / 12), w + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, l + CSng(Width / 6), w + CSng(Width / 24), l + CSng(Width / 6), w + CSng(Width * 3 / 4))
        ' Uprights come in pairs at 7–8, 10–11, 13–14 and 16–17 twelfths of Width from l. Their
        ' positions depend only on Width, so for Width 120 they fall at l+70, 80, 100, 110, 130,
        ' 140, 160 and 170 whatever Length is.
        g.DrawLine(Pens.Yellow, l + CSng(Width * 7 / 12), w + CSng(Width / 12), l + CSng(Width * 7 / 12), w + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, l + CSng(Width * 8 / 12), w + CSng(Width / 12), l + CSng(Width * 8 / 12), w + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, l + CSng(Width * 10 / 12), w + CSng(Width / 12), l + CSng(Width * 10 / 12), w + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, l + CSng(Width * 11 / 12), w + CSng(Width / 12), l + CSng(Width * 11 / 12), w + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, l + CSng(Width * 13 / 12), w + CSng(Width / 12), l + CSng(Width * 13 / 12), w + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, l + CSng(Width * 14 / 12), w + CSng(Width / 12), l + CSng(Width * 14 / 12), w + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, l + CSng(Width * 16 / 12), w + CSng(Width / 12), l + CSng(Width * 16 / 12), w + CSng(Width * 3 / 4))
        g.DrawLine(Pens.Yellow, l + CSng(Width * 17 / 12), w + CSng(Width / 12), l + CSng(Width * 17 / 12), w + CSng(Width * 3 / 4))
        ' A 5-pixel pen draws the short diagonal at the right end of the handrail, from just past
        ' l+Length down-left to Width/8 below w. The pen is disposed right after.
        Dim p As New Pen(Color.Yellow, 5)
        g.DrawLine(p, l + CSng(Length + Width / 24), w + CSng(Width / 24), l + CSng(Length - Width / 24), w + CSng(Width / 8)) '斜线
        p.Dispose()
        ' The label font size in points is Length/25 rounded, so 12 for Length 300. A Length under
        ' about 13 rounds to 0, which the Font constructor rejects.
        Dim size As Integer = CInt(Length / 25)
        Dim lblFont As New Font("宋体", size)
        ' Labels start left of l by multiples of the font size, so they sit outside the drawn
        ' shape.
        g.DrawString("栏杆高度：", lblFont, Brushes.White, l - size * 4, w - CSng(Width / 4))
        g.DrawString("扶手", lblFont, Brushes.White, l - size * 2, w - CSng(Width / 10))
        g.DrawString("栏杆", lblFont, Brushes.White, l - size * 2, w + CSng(Width / 3))
        ' An underline and the "A-A" caption go below the section square. The two white ticks at
        ' Length/2 above and below the elevation, each with an "A", mark where that section is
        ' cut.
        g.DrawLine(Pens.White, l, w + CSng(Width * 5 / 4), l + CSng(Width / 4), w + CSng(Width * 5 / 4))
        g.DrawString("A-A", lblFont, Brushes.White, l + CSng(Width / 8) - size, w + CSng(Width * 13 / 12))
        g.DrawLine(Pens.White, l + CSng(Length / 2), w - CSng(Width / 4), l + CSng(Length / 2), w)
        g.DrawString("A", lblFont, Brushes.White, l + CSng(Length / 2) + 2, w - CSng(Width / 8) - 5)
        g.DrawLine(Pens.White, l + CInt(Length / 2), w + CSng(Width), l + CSng(Length / 2), w + CSng(Width * 5 / 4))
        g.DrawString("A", lblFont, Brushes.White, l + CSng(Length / 2 + 2), w + CSng(Width * 9 / 8 - 5))
        g.DrawString("扶手弯头", lblFont, Brushes.White, l + CSng(Length - size * 5), w - CSng(Width / 8))
        ' A short line between 14/12 and 16/12 of Width, at 5/12 of Width, marks the gap that the
        ' two stacked labels next to it name.
        g.DrawLine(Pens.Yellow, l + CInt(Width * 14 / 12), w + CSng(Width * 5 / 12), l + CSng(Width * 16 / 12), w + CSng(Width * 5 / 12))
        g.DrawString("栏杆", lblFont, Brushes.White, l + CSng(Width * 17 / 12) + 2, w + CSng(Width * 5 / 12) - size)
        g.DrawString("间距", lblFont, Brushes.White, l + CSng(Width * 17 / 12) + 2, w + CSng(Width * 5 / 12))
        lblFont.Dispose()
        ' The railing height value is turned into text implicitly and drawn 22 pixels right of l
        ' at the level of its label. It uses the shared field font, not lblFont, which is already
        ' disposed.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(l + 22), CInt(w - Width / 4))
        ' g is disposed here, so the caller must supply a new Graphics before drawing again.
        g.Dispose()
    End Sub

#End Region

#Region "剪力块"

    ''' <summary>
    ''' Shear block: a rectangle two thirds of Length by two thirds of Width, centred on CenterPt,
    ''' with a vertical dimension line on its right labelled with sizes(0).
    ''' </summary>
    Private Sub juxing2(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        ' b is the gap between the shape and the dimension line, and c is the half-length of its
        ' end ticks, both taken from the shared a. With a at 30, b is 10 and c is 5. They are set
        ' before the query, so they change even when the routine returns early.
        b = a / 3
        c = b / 2
        ' Subtracting a third rather than half of each size centres the two-thirds-sized
        ' rectangle, which spans CenterPt.X − Length/3 to CenterPt.X + Length/3.
        Dim l As Single = CenterPt.X - Length / 3
        Dim w As Single = CenterPt.Y - Width / 3
        Dim dsParam As DataSet = Nothing
        Dim strSQL As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(strSQL, dsParam, "") = False Then
            Return
        End If
        If dsParam.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ReDim sizes(dsParam.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To dsParam.Tables(0).Rows.Count - 1
            sizes(i) = CInt(dsParam.Tables(0).Rows(i)(0))
        Next
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, l, w, CInt(Length * 2 / 3), CInt(Width * 2 / 3))  '画矩形
        ' The dimension line stands b to the right of the rectangle, with horizontal ticks of
        ' length 2c at its top and bottom. With Length 300 and b 10 it stands at l+210.
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b), w, l + CSng(Length * 2 / 3 + b), w + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b - c), w, l + CSng(Length * 2 / 3 + b + c), w)
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b - c), w + CSng(Width * 2 / 3), l + CSng(Length * 2 / 3 + b + c), w + CSng(Width * 2 / 3))
        ' The value is drawn just right of the dimension line at mid-height, 4 pixels higher.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(l + Length * 2 / 3 + b + 2), CInt(w + Width / 3 - 4))
        g.Dispose()
    End Sub

#End Region

#Region "板构件"

    ''' <summary>
    ''' Slab: a notched profile drawn as one closed polygon, with oblique edges giving it depth, a
    ''' break symbol across the top, and the thickness value sizes(0) next to its label.
    ''' </summary>
    Private Sub ban(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        Dim l As Single = CenterPt.X - Length / 2
        Dim w As Single = CenterPt.Y - Width / 2
        Dim dsParam As DataSet = Nothing
        Dim strSQL As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(strSQL, dsParam, "") = False Then
            Return
        End If
        If dsParam.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ReDim sizes(dsParam.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To dsParam.Tables(0).Rows.Count - 1
            sizes(i) = CInt(dsParam.Tables(0).Rows(i)(0))
        Next
        pnlshow.Controls.Clear()
        Dim myPointsF0 As System.Drawing.PointF, myPointsF1 As System.Drawing.PointF, myPointsF2 As System.Drawing.PointF
        Dim myPointsF3 As System.Drawing.PointF, myPointsF4 As System.Drawing.PointF, myPointsF5 As System.Drawing.PointF
        Dim myPointsF6 As System.Drawing.PointF, myPointsF7 As System.Drawing.PointF, myPointsF8 As System.Drawing.PointF
        Dim myPointsF9 As System.Drawing.PointF, myPointsF10 As System.Drawing.PointF, myPointsF11 As System.Drawing.PointF
        ' Twelve vertices trace the underside from (0, 2W/3) down to 7W/9, with two notches
        ' reaching W between Length/5 and 3Length/10 and between Length/2 and 3Length/5, ending at
        ' (4L/5, 2W/3). DrawPolygon closes the shape back to the first point.
        myPointsF0 = New System.Drawing.PointF(l, w + CSng(Width * 2 / 3))
        myPointsF1 = New System.Drawing.PointF(l, w + CSng(Width * 7 / 9))
        myPointsF2 = New System.Drawing.PointF(l + CSng(Length / 5), w + CSng(Width * 7 / 9))
        myPointsF3 = New System.Drawing.PointF(l + CSng(Length / 5), w + CSng(Width))
        myPointsF4 = New System.Drawing.PointF(l + CSng(Length * 3 / 10), w + CSng(Width))
        myPointsF5 = New System.Drawing.PointF(l + CSng(Length * 3 / 10), w + CSng(Width * 7 / 9))
        myPointsF6 = New System.Drawing.PointF(l + CSng(Length / 2), w + CSng(Width * 7 / 9))
        myPointsF7 = New System.Drawing.PointF(l + CSng(Length / 2), w + CSng(Width))
        myPointsF8 = New System.Drawing.PointF(l + CSng(Length * 3 / 5), w + CSng(Width))
        myPointsF9 = New System.Drawing.PointF(l + CSng(Length * 3 / 5), w + CSng(Width * 7 / 9))
        myPointsF10 = New System.Drawing.PointF(l + CSng(Length * 4 / 5), w + CSng(Width * 7 / 9))
        myPointsF11 = New System.Drawing.PointF(l + CSng(Length * 4 / 5), w + CSng(Width * 2 / 3))
        Dim myPointsF() As System.Drawing.PointF = {myPointsF0, myPointsF1, myPointsF2, myPointsF3, myPointsF4, myPointsF5, myPointsF6, myPointsF7, myPointsF8, myPointsF9, myPointsF10, myPointsF11}
        g.DrawPolygon(Pens.Yellow, myPointsF)
        ' A white break line at 4/9 of Width is interrupted between 2/5 and 3/5 of Length by a
        ' zigzag through (11/20, 2/9) and (9/20, 5/9).
        g.DrawLine(Pens.White, l, w + CSng(Width * 4 / 9), l + CSng(Length * 2 / 5), w + CSng(Width * 4 / 9))
        g.DrawLine(Pens.White, l + CSng(Length * 3 / 5), w + CSng(Width * 4 / 9), l + CSng(Length), w + CSng(Width * 4 / 9))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 5), w + CSng(Width * 4 / 9), l + CSng(Length * 11 / 20), w + CSng(Width * 2 / 9))
        g.DrawLine(Pens.White, l + CSng(Length * 9 / 20), w + CSng(Width * 5 / 9), l + CSng(Length * 3 / 5), w + CSng(Width * 4 / 9))
        g.DrawLine(Pens.White, l + CSng(Length * 9 / 20), w + CSng(Width * 5 / 9), l + CSng(Length * 11 / 20), w + CSng(Width * 2 / 9))
        ' Each oblique edge leaves a polygon corner by the same offset, +3/20 of Length and −2/9
        ' of Width. With Length 400 and Width 180 that is 60 right and 40 up.
        g.DrawLine(Pens.Yellow, l, w + CSng(Width * 2 / 3), l + CSng(Length * 3 / 20), w + CSng(Width * 4 / 9))
        g.DrawLine(Pens.Yellow, l + CSng(Length * 3 / 10), w + CSng(Width), l + CSng(Length * 9 / 20), w + CSng(Width * 7 / 9))
        g.DrawLine(Pens.Yellow, l + CSng(Length * 3 / 5), w + CSng(Width), l + CSng(Length * 3 / 4), w + CSng(Width * 7 / 9))
        g.DrawLine(Pens.Yellow, l + CSng(Length * 4 / 5), w + CSng(Width * 2 / 3), l + CSng(Length * 19 / 20), w + CSng(Width * 4 / 9))
        ' A vertical at 19/20 of Length, between 4/9 and 5/9 of Width, joins the ends of the two
        ' oblique edges from the right corners.
        g.DrawLine(Pens.Yellow, l + CSng(Length * 19 / 20), w + CSng(Width * 4 / 9), l + CSng(Length * 19 / 20), w + CSng(Width * 5 / 9))
        g.DrawLine(Pens.Yellow, l + CSng(Length * 4 / 5), w + CSng(Width * 7 / 9), l + CSng(Length * 19 / 20), w + CSng(Width * 5 / 9))
        Dim size As Integer = CInt(Length / 25)
        Dim lblFont As New Font("宋体", size)
        g.DrawString("板厚：", lblFont, Brushes.White, l, w)
        lblFont.Dispose()
        ' The thickness value is drawn 40 pixels right of the label, which starts at the top-left
        ' corner (l, w).
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(l + 40), CInt(w + 2))
        g.Dispose()
    End Sub

#End Region

#Region "门窗"

    ''' <summary>
    ''' Window with a frame and an inner sash split horizontally into three equal panes, dimensioned
    ''' below with sizes(0) and at the right with sizes(1). At least two parameter rows are needed,
    ''' or reading sizes(1) raises an IndexOutOfRangeException.
    ''' </summary>
    Private Sub menchuang1(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim l As Single = CenterPt.X - Length / 3
        Dim w As Single = CenterPt.Y - Width / 3
        Dim dsParam As DataSet = Nothing
        Dim strSQL As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(strSQL, dsParam, "") = False Then
            Return
        End If
        If dsParam.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ReDim sizes(dsParam.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To dsParam.Tables(0).Rows.Count - 1
            sizes(i) = CInt(dsParam.Tables(0).Rows(i)(0))
        Next
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, l, w, CInt(Length * 2 / 3), CInt(Width * 2 / 3))  '画矩形
        ' The inner rectangle is inset by c/3 on each side, but the offset and the shrink are
        ' rounded separately with CInt. With c at 5 the offset is 2 and the size shrinks by 3.
        g.DrawRectangle(Pens.Yellow, l + CInt(c / 3), w + CInt(c / 3), CInt(Length * 2 / 3) - CInt(c * 2 / 3), CInt(Width * 2 / 3) - CInt(c * 2 / 3))
        ' Two rails at one third and two thirds of the inner height, c/3 + (2W/3 − 2c/3)·k/3 below
        ' w, split the sash into three panes.
        g.DrawLine(Pens.Yellow, l + CSng(c / 3), w + CSng(c / 3 + (Width * 2 / 3 - c * 2 / 3) / 3), l + CSng(Length * 2 / 3 - c / 3), w + CSng(c / 3 + (Width * 2 / 3 - c * 2 / 3) / 3))
        g.DrawLine(Pens.Yellow, l + CSng(c / 3), w + CSng(c / 3 + (Width * 2 / 3 - c * 2 / 3) * 2 / 3), l + CSng(Length * 2 / 3 - c / 3), w + CSng(c / 3 + (Width * 2 / 3 - c * 2 / 3) * 2 / 3))
        ' A horizontal dimension line sits b below the frame, with vertical end ticks of
        ' half-length c. The vertical one on the right is drawn the same way.
        g.DrawLine(Pens.White, l, w + CSng(Width * 2 / 3 + b), l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b))
        g.DrawLine(Pens.White, l, w + CSng(Width * 2 / 3 + b - c), l, w + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b - c), l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b), w, l + CSng(Length * 2 / 3 + b), w + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b - c), w, l + CSng(Length * 2 / 3 + b + c), w)
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b - c), w + CSng(Width * 2 / 3), l + CSng(Length * 2 / 3 + b + c), w + CSng(Width * 2 / 3))
        ' The first value sits under the horizontal dimension line, shifted 13 pixels left of its
        ' middle. The second sits right of the vertical line at mid-height.
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(l + Length / 3 - 13), CInt(w + Width * 2 / 3 + b + 2))
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(l + Length * 2 / 3 + b + 2), CInt(w + Width / 3 - 4))
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Arched window: a half-circle top over a straight lower part, both outlined with a 5-pixel
    ''' pen, plus an inner arch and a sash with two rails. It has the same two dimension lines, but
    ''' the vertical one covers only the straight part.
    ''' </summary>
    Private Sub menchuang2(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim l As Single = CenterPt.X - Length / 3
        Dim w As Single = CenterPt.Y - Width / 3
        Dim dsParam As DataSet = Nothing
        Dim strSQL As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(strSQL, dsParam, "") = False Then
            Return
        End If
        If dsParam.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ReDim sizes(dsParam.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To dsParam.Tables(0).Rows.Count - 1
            sizes(i) = CInt(dsParam.Tables(0).Rows(i)(0))
        Next
        pnlshow.Controls.Clear()
        Dim p As New Pen(Color.Yellow, 5)
        ' A start of 180° with a sweep of 180° gives the upper half of the circle in the square of
        ' side 2Length/3. Its ends lie Length/3 below w, which is where the straight sides begin.
        g.DrawArc(p, l, w, CInt(Length * 2 / 3), CInt(Length * 2 / 3), 180, 180)
        g.DrawLine(p, l, w + CSng(Length / 3), l, w + CSng(Width * 2 / 3))
        g.DrawLine(p, l + CSng(Length * 2 / 3), w + CSng(Length / 3), l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3))
        g.DrawLine(p, l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3), l, w + CSng(Width * 2 / 3))
        p.Dispose()
        ' The inner arch, inset by c/2, uses a square of side 2Length/3 − c, so its ends also fall
        ' at w + Length/3 and meet the top of the inner rectangle.
        g.DrawArc(Pens.Yellow, CInt(l + c / 2), CInt(w + c / 2), CInt(Length * 2 / 3 - c), CInt(Length * 2 / 3 - c), 180, 180)
        ' The inner rectangle height is 2Width/3 − Length/3 − c/2; with Length 300, Width 300 and
        ' c 4 that is 200 − 100 − 2 = 98. It stays positive only while Width exceeds Length/2 +
        ' 3c/4.
        g.DrawRectangle(Pens.Yellow, CInt(l + c / 2), CInt(w + Length / 3), CInt(Length * 2 / 3 - c), CInt(Width * 2 / 3 - Length / 3 - c / 2))
        g.DrawLine(Pens.Yellow, l + CSng(c / 2), w + CSng(Length / 3 + (Width * 2 / 3 - Length / 3 - c / 2) / 3), l + CSng(Length * 2 / 3 - c / 2), w + CSng(Length / 3 + (Width * 2 / 3 - Length / 3 - c / 2) / 3))
        g.DrawLine(Pens.Yellow, l + CSng(c / 2), w + CSng(Length / 3 + (Width * 2 / 3 - Length / 3 - c / 2) * 2 / 3), l + CSng(Length * 2 / 3 - c / 2), w + CSng(Length / 3 + (Width * 2 / 3 - Length / 3 - c / 2) * 2 / 3))
        ' The vertical dimension spans only from w + Length/3 to w + 2Width/3, which is the
        ' straight part below the arch.
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b), w + CSng(Length / 3), l + CSng(Length * 2 / 3 + b), w + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b - c), w + CSng(Length / 3), l + CSng(Length * 2 / 3 + b + c), w + CSng(Length / 3))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b - c), w + CSng(Width * 2 / 3), l + CSng(Length * 2 / 3 + b + c), w + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, l, w + CSng(Width * 2 / 3 + b), l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b))
        g.DrawLine(Pens.White, l, w + CSng(Width * 2 / 3 + b - c), l, w + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b - c), l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b + c))
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(l + Length / 3 - 13), CInt(w + Width * 2 / 3 + b + 2))
        ' The height value is centred on that span, since the midpoint of Length/3 and 2Width/3 is
        ' Length/6 + Width/3.
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(l + Length * 2 / 3 + b + 2), CInt(w + Length / 6 + Width / 3 - 4))
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Window whose sash is split by one vertical bar into two panes, dimensioned like the first
    ''' window type with sizes(0) below and sizes(1) at the right. It also needs two parameter rows.
    ''' </summary>
    Private Sub menchuang3(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double)
        b = a / 3
        c = b / 2
        Dim l As Single = CenterPt.X - Length / 3
        Dim w As Single = CenterPt.Y - Width / 3
        Dim dsParam As DataSet = Nothing
        Dim strSQL As String = "select value from pub_cpt_graphy_param where pid=?  order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(strSQL, dsParam, "") = False Then
            Return
        End If
        If dsParam.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ReDim sizes(dsParam.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To dsParam.Tables(0).Rows.Count - 1
            sizes(i) = CInt(dsParam.Tables(0).Rows(i)(0))
        Next
        pnlshow.Controls.Clear()
        g.DrawRectangle(Pens.Yellow, l, w, CInt(Length * 2 / 3), CInt(Width * 2 / 3))  '画矩形
        g.DrawRectangle(Pens.Yellow, l + CInt(c / 3), w + CInt(c / 3), CInt(Length * 2 / 3) - CInt(c * 2 / 3), CInt(Width * 2 / 3) - CInt(c * 2 / 3))
        ' The dividing bar sits at Length/3 from l, the middle of the frame that spans 2Length/3,
        ' and runs between the top and bottom of the inner rectangle.
        g.DrawLine(Pens.Yellow, l + CSng(Length / 3), w + CSng(c / 3), l + CSng(Length / 3), w + CSng(Width * 2 / 3 - c / 3))
        g.DrawLine(Pens.White, l, w + CSng(Width * 2 / 3 + b), l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b))
        g.DrawLine(Pens.White, l, w + CSng(Width * 2 / 3 + b - c), l, w + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b - c), l + CSng(Length * 2 / 3), w + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b), w, l + CSng(Length * 2 / 3 + b), w + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b - c), w, l + CSng(Length * 2 / 3 + b + c), w)
        g.DrawLine(Pens.White, l + CSng(Length * 2 / 3 + b - c), w + CSng(Width * 2 / 3), l + CSng(Length * 2 / 3 + b + c), w + CSng(Width * 2 / 3))
        g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(l + Length / 3 - 13), CInt(w + Width * 2 / 3 + b + 2))
        g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(l + Length * 2 / 3 + b + 2), CInt(w + Width / 3 - 4))
        g.Dispose()
    End Sub

#End Region


End Class
