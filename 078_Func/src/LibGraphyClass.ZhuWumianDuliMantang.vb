' Draws annotated schematic figures onto the class-level drawing surface g, with every point
' computed as a fraction of the Length and Width passed in so each figure scales with them. zhu
' and wumian draw fixed line art. tiaoxing, duli and mantang first load the values stored for
' graphyid in pub_cpt_graphy_param, in id order, into the shared sizes array, then print them in
' LawnGreen beside dimension lines. Those three return before drawing when the query fails or
' yields no rows; tiaoxing and duli also recompute the shared offsets b and c from a. Each method
' that draws to its end disposes g, so a fresh surface is needed before the next call.
Imports CadLib
Imports SqlDB

Partial Public Class LibGraphyClass

#Region "形状图定义"

#End Region

	''' <summary>
	''' Draws a column in oblique view: a rhombus top face, vertical edges down to a V-shaped foot,
	''' a thin band across both faces, and three leader lines labelled 柱面, 柱裙 and 柱踢脚.
	''' </summary>
	Private Sub zhu(ByVal pnlshow As Panel,
							ByVal graphyid As Integer,
							ByVal Length As Double,
							ByVal Width As Double)

		'------显示图形---------
		Dim centerX As Single = CenterPt.X - Length / 2
		' Subtracting half of each size gives the top-left corner of a Length by Width box centred
		' on CenterPt; CenterPt (200,150), Length 120 and Width 90 give (140,105).
		Dim centerY As Single = CenterPt.Y - Width / 2

		Dim g_pen As Pen

		g_pen = New Pen(Color.DarkGray, 5)

		' Corners sit at 1/2, 3/4 and full Length across and 0, 1/12 and 1/6 of Width down, so the
		' column fills only the right half of the box and the left half holds the labels.
		Dim pt1 As New Drawing.PointF(centerX + Length / 2, centerY + Width / 12)
		Dim pt2 As New Drawing.PointF(centerX + Length * 3 / 4, centerY + Width / 6)
		Dim pt3 As New Drawing.PointF(centerX + Length, centerY + Width / 12)
		Dim pt4 As New Drawing.PointF(centerX + Length * 3 / 4, centerY)

		Dim points() As Drawing.PointF = {pt1, pt2, pt3, pt4}
		g.DrawPolygon(g_pen, points)

		' These two lines meet at 3/4 Length on the bottom edge, mirroring the top face's front
		' corner; the three verticals below drop each visible top corner straight down.
		g.DrawLine(g_pen, centerX + Length / 2, centerY + Width * 11 / 12, centerX + Length * 3 / 4, centerY + Width)
		g.DrawLine(g_pen, centerX + Length, centerY + Width * 11 / 12, centerX + Length * 3 / 4, centerY + Width)
		g.DrawLine(g_pen, centerX + Length / 2, centerY + Width / 12, centerX + Length / 2, centerY + Width * 11 / 12)
		g.DrawLine(g_pen, centerX + Length * 3 / 4, centerY + Width / 6, centerX + Length * 3 / 4, centerY + Width)
		g.DrawLine(g_pen, centerX + Length, centerY + Width / 12, centerX + Length, centerY + Width * 11 / 12)

		' The band lines fall 1/12 of Width over a quarter of Length (23/36 to 26/36), the same
		' slope as the top face edges, so the band runs parallel to them.
		g.DrawLine(Pens.DarkGray, centerX + Length / 2, centerY + Width * 23 / 36, centerX + Length * 3 / 4, centerY + Width * 13 / 18)
		g.DrawLine(Pens.DarkGray, centerX + Length, centerY + Width * 23 / 36, centerX + Length * 3 / 4, centerY + Width * 13 / 18)

		' Leader lines run from Length/6 into the column faces at 5/8 of Length; their heights
		' 29/72, 59/72 and 23/24 of Width mark the face, the lower band and the foot.
		g.DrawLine(Pens.White, centerX + Length / 6, centerY + Width * 29 / 72, centerX + Length * 5 / 8, centerY + Width * 29 / 72)
		g.DrawLine(Pens.White, centerX + Length / 6, centerY + Width * 59 / 72, centerX + Length * 5 / 8, centerY + Width * 59 / 72)
		g.DrawLine(Pens.White, centerX + Length / 6, centerY + Width * 23 / 24, centerX + Length * 5 / 8, centerY + Width * 23 / 24)

		' Assigning Length/12 to an Integer rounds it, so Length 120 gives 10; a Length of about 6
		' or less yields 0, which the Font constructor rejects.
		Dim fontsize As Integer = Length / 12
		Dim labelFont As New Font("宋体", fontsize)
		' Each label is raised by fontsize so it sits just above its leader line.
		g.DrawString("柱面", labelFont, Brushes.White, centerX + Length / 6 - fontsize / 2, centerY + Width * 29 / 72 - fontsize)
		g.DrawString("柱裙", labelFont, Brushes.White, centerX + Length / 6 - fontsize / 2, centerY + Width * 59 / 72 - fontsize)
		g.DrawString("柱踢脚", labelFont, Brushes.White, centerX + Length / 6 - fontsize * 2, centerY + Width * 23 / 24 - fontsize)
		labelFont.Dispose()
		g_pen.Dispose()

		' After this Dispose g cannot draw again; the caller has to assign a new surface before
		' another method here uses it.
		g.Dispose()
	End Sub

	''' <summary>
	''' Draws a yellow box in oblique view with a white zigzag break in its far edge, plus dark gray
	''' inner lines, two splines and a half circle on its top surface.
	''' </summary>
	Private Sub wumian(ByVal pnlshow As Panel,
								 ByVal graphyid As Integer,
								 ByVal Length As Double,
								 ByVal Width As Double)

		'--------------显示图形-------------
		Dim centerX As Single = CenterPt.X - Length / 2
		Dim centerY As Single = CenterPt.Y - Width / 2
		Dim g_pen As Pen
		Dim points() As Drawing.PointF

		g_pen = New Pen(Color.Yellow, 2)

		' The receding edges move Width*3/8 right while rising 3/4 of Width, so their slant
		' depends on Width only; Length 160 and Width 80 give a 120 by 10 front face and edges
		' that rise 60 while moving right 30.
		g.DrawRectangle(g_pen, centerX, centerY + Width * 7 / 8, CInt(Length * 3 / 4), CInt(Width / 8))
		g.DrawLine(g_pen, centerX, centerY + Width * 7 / 8, centerX + Width * 3 / 8, centerY + Width / 8)
		g.DrawLine(g_pen, centerX + Length * 3 / 4, centerY + Width * 7 / 8, centerX + Width * 3 / 8 + Length * 3 / 4, centerY + Width / 8)
		g.DrawLine(g_pen, centerX + Length * 3 / 4, centerY + Width, centerX + Width * 3 / 8 + Length * 3 / 4, centerY + Width / 4)
		g.DrawLine(g_pen, centerX + Width * 3 / 8 + Length * 3 / 4, centerY + Width / 8, centerX + Width * 3 / 8 + Length * 3 / 4, centerY + Width / 4)

		' The far edge is split between 5/16 and 7/16 of Length past the slant; the next three
		' lines bridge that gap with a zigzag reaching up to centerY and down to Width/4 at 3/8 of
		' Length.
		g.DrawLine(Pens.White, centerX + Width * 2 / 8, centerY + Width / 8, centerX + Width * 3 / 8 + Length * 5 / 16, centerY + Width / 8)
		g.DrawLine(Pens.White, centerX + Width * 3 / 8 + Length * 7 / 16, centerY + Width / 8, centerX + Length + Width / 8, centerY + Width / 8)
		g.DrawLine(Pens.White, centerX + Width * 3 / 8 + Length * 5 / 16, centerY + Width / 8, centerX + Width * 3 / 8 + Length * 3 / 8, centerY)
		g.DrawLine(Pens.White, centerX + Width * 3 / 8 + Length * 7 / 16, centerY + Width / 8, centerX + Width * 3 / 8 + Length * 3 / 8, centerY + Width * 2 / 8)
		g.DrawLine(Pens.White, centerX + Width * 3 / 8 + Length * 3 / 8, centerY, centerX + Width * 3 / 8 + Length * 3 / 8, centerY + Width * 2 / 8)

		g_pen.Dispose()
		' The gray lines sit 4 pixels inside the yellow edges, giving an inner outline that does
		' not overlap them.
		g_pen = New Pen(Color.DarkGray, 2)
		g.DrawLine(g_pen, centerX + 4, centerY + Width * 7 / 8 - 4, centerX + Width * 3 / 8 + 4, centerY + Width / 8)
		g.DrawLine(g_pen, centerX + 4, centerY + Width * 7 / 8 - 4, centerX + Length * 3 / 8, centerY + Width * 7 / 8 - 4)
		g.DrawLine(g_pen, centerX + Length * 3 / 4 + Width * 3 / 16 - 4, centerY + Width / 2, centerX + Width * 3 / 8 + Length * 3 / 4 - 4, centerY + Width / 8)

		Dim pt11 As New Drawing.PointF(centerX + Length * 3 / 8, centerY + Width * 7 / 8 - 4)
		Dim pt12 As New Drawing.PointF(centerX + Length * 5 / 8, centerY + Width * 3 / 4)
		Dim pt13 As New Drawing.PointF(centerX + Length * 3 / 4 + Width * 3 / 16 - 4, centerY + Width / 2)
		points = {pt11, pt12, pt13}
		' DrawCurve fits a cardinal spline through all three points, leading from the inner bottom
		' line to the right end of the half circle drawn next.
		g.DrawCurve(g_pen, points)
		' The arc's box is Length/4 square with its centre at Width/2, so its ends land on pt13
		' and pt23; start 180 with sweep 180 draws the upper half because GDI+ angles turn
		' clockwise with y pointing down.
		g.DrawArc(g_pen, centerX + CInt(Length * 2 / 4 + Width * 3 / 16) - 4, centerY + CInt(Width / 2) - CInt(Length / 8), CInt(Length / 4), CInt(Length / 4), 180, 180)

		' This spline starts where the first one does and ends at the arc's left end, so the two
		' curves and the arc form one closed loop.
		Dim pt21 As New Drawing.PointF(centerX + Length * 3 / 8, centerY + Width * 7 / 8 - 4)
		Dim pt22 As New Drawing.PointF(centerX + Length / 2 + Width * 1 / 32, centerY + Width * 11 / 16)
		Dim pt23 As New Drawing.PointF(centerX + Length * 2 / 4 + Width * 3 / 16 - 4, centerY + Width / 2)
		points = {pt21, pt22, pt23}
		g.DrawCurve(g_pen, points)
		g_pen.Dispose()

		g.Dispose()
	End Sub

	''' <summary>
	''' Draws a stepped section symmetric about Length/3 with a blue axis and marker, then bottom
	''' and right dimension lines carrying the five values stored for graphyid.
	''' </summary>
	Private Sub tiaoxing(ByVal pnlshow As Panel,
									 ByVal graphyid As Integer,
									 ByVal Length As Double,
									 ByVal Width As Double)

		' b and c are shared fields, so this also changes what later methods read; b is the gap to
		' each dimension line and c half a tick, e.g. a = 30 gives b = 10 and c = 5.
		b = a / 3
		c = b / 2

		' The figure spans only 2/3 of Length and Width, so offsetting by a third centres it on
		' CenterPt.
		Dim centerX As Single = CenterPt.X - Length / 3
		Dim centerY As Single = CenterPt.Y - Width / 3

		Dim rs As DataSet = Nothing
		Dim sql As String
		Dim i As Integer

		' sizes(0) to sizes(4) are read by position below, so at least five rows must exist and
		' their id order decides which segment each value labels.
		sql = "select value from pub_cpt_graphy_param where pid=?  order by id"
		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)

		' Returning here happens before the panel is cleared, so a failed or empty query leaves
		' the panel's controls untouched and draws nothing.
		If g_db.QueryInterfacePara(sql, rs, "") = False Then
			Return
		End If

		If rs.Tables(0).Rows.Count = 0 Then
			Return
		End If
		' ReDim without Preserve discards whatever an earlier figure left in the shared sizes
		' array.
		ReDim sizes(rs.Tables(0).Rows.Count - 1)
		For i = 0 To rs.Tables(0).Rows.Count - 1
			sizes(i) = rs.Tables(0).Rows(i).Item(0)
		Next

		'------显示图形---------
		pnlshow.Controls.Clear()

		' The points trace a neck from 1/4 to 5/12 of Length (4/27 to 8/27 of Width) that widens
		' to a base from 0 to 2/3, ending at 2/3 of Width.
		Dim pt1 As New Drawing.PointF(centerX + Length * 1 / 4, centerY + Width * 4 / 27)
		Dim pt4 As New Drawing.PointF(centerX + Length * 1 / 4, centerY + Width * 8 / 27)
		Dim pt5 As New Drawing.PointF(centerX + Length * 0 / 4, centerY + Width * 12 / 27)
		Dim pt6 As New Drawing.PointF(centerX + Length * 0 / 4, centerY + Width * 2 / 3)
		Dim pt7 As New Drawing.PointF(centerX + Length * 2 / 3, centerY + Width * 2 / 3)
		Dim pt8 As New Drawing.PointF(centerX + Length * 2 / 3, centerY + Width * 12 / 27)
		Dim pt9 As New Drawing.PointF(centerX + Length * 5 / 12, centerY + Width * 8 / 27)
		Dim pt10 As New Drawing.PointF(centerX + Length * 5 / 12, centerY + Width * 4 / 27)

		Dim ss() As Drawing.PointF = {pt1, pt4, pt5, pt6, pt7, pt8, pt9, pt10}
		g.DrawPolygon(Pens.Yellow, ss)

		' The blue line lies on the axis of symmetry, and the triangle drawn next hangs from its
		' top end.
		g.DrawLine(Pens.Blue, centerX + CInt(Length / 3), centerY, centerX + CInt(Length / 3), centerY + CInt(Width * 2 / 3))

		Dim pt22 As New Drawing.PointF(centerX + Length / 3, centerY)
		Dim pt23 As New Drawing.PointF(centerX + Length * 7 / 24, centerY + Width * 4 / 81)
		Dim pt24 As New Drawing.PointF(centerX + Length * 3 / 8, centerY + Width * 4 / 81)
		Dim sd() As Drawing.PointF = {pt22, pt23, pt24}
		g.DrawPolygon(Pens.Blue, sd)
		'------尺寸--------
		g.DrawLine(Pens.White, centerX + Length * 1 / 4, centerY + Width * 2 / 3 + b, centerX + Length * 2 / 3, centerY + Width * 2 / 3 + b)
		' Extension lines start at 4/9 of Width, the top of the base, and run past the dimension
		' line by c.
		g.DrawLine(Pens.White, centerX + Length * 1 / 4, centerY + Width * 4 / 9, centerX + Length * 1 / 4, centerY + Width * 2 / 3 + b + c)
		g.DrawLine(Pens.White, centerX + Length * 5 / 12, centerY + Width * 4 / 9, centerX + Length * 5 / 12, centerY + Width * 2 / 3 + b + c)

		' Right-side ticks at 4/27, 8/27, 12/27 and 2/3 of Width split the height into three
		' segments.
		g.DrawLine(Pens.White, centerX + Length * 2 / 3, centerY + Width * 2 / 3 + b - c, centerX + Length * 2 / 3, centerY + Width * 2 / 3 + b + c)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b, centerY + Width * 4 / 27, centerX + Length * 2 / 3 + b, centerY + Width * 2 / 3)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b - c, centerY + Width * 4 / 27, centerX + Length * 2 / 3 + b + c, centerY + Width * 4 / 27)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b - c, centerY + Width * 8 / 27, centerX + Length * 2 / 3 + b + c, centerY + Width * 8 / 27)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b - c, centerY + Width * 12 / 27, centerX + Length * 2 / 3 + b + c, centerY + Width * 12 / 27)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b - c, centerY + Width * 2 / 3, centerX + Length * 2 / 3 + b + c, centerY + Width * 2 / 3)

		' Each value is centred on its segment: sizes(0) at 1/3 between 1/4 and 5/12, sizes(1) at
		' 13/24 between 5/12 and 2/3 and lowered 7 pixels, then sizes(2) at 5/9, sizes(3) at 10/27
		' and sizes(4) at 2/9 on the right.
		g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(centerX + Length / 3 - 10), CInt(centerY + Width * 2 / 3 + b + 2))
		g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(centerX + Length * 13 / 24 - 10), CInt(centerY + Width * 2 / 3 + b + 2 + 7))
		g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(centerX + Length * 2 / 3 + b + 2), CInt(centerY + Width * 5 / 9 - 4))
		g.DrawString(sizes(3), font, Brushes.LawnGreen, CInt(centerX + Length * 2 / 3 + b + 2), CInt(centerY + Width * 10 / 27 - 4))
		g.DrawString(sizes(4), font, Brushes.LawnGreen, CInt(centerX + Length * 2 / 3 + b + 2), CInt(centerY + Width * 2 / 9 - 4))

		g.Dispose()
	End Sub

	''' <summary>
	''' Draws two stacked yellow rectangles with 剖面图 and a vertical 承台厚度 caption, then dimensions
	''' for the width and each rectangle's height from three stored values.
	''' </summary>
	Private Sub duli(ByVal pnlshow As Panel,
								 ByVal graphyid As Integer,
								 ByVal Length As Double,
								 ByVal Width As Double)

		b = a / 3
		c = b / 2

		Dim centerX As Single = CenterPt.X - Length / 3
		Dim centerY As Single = CenterPt.Y - Width / 3

		Dim rs As DataSet = Nothing
		Dim sql As String
		Dim i As Integer

		sql = "select value from pub_cpt_graphy_param where pid=?  order by id"
		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)

		If g_db.QueryInterfacePara(sql, rs, "") = False Then
			Return
		End If
		If rs.Tables(0).Rows.Count = 0 Then
			Return
		End If
		ReDim sizes(rs.Tables(0).Rows.Count - 1)
		For i = 0 To rs.Tables(0).Rows.Count - 1
			sizes(i) = rs.Tables(0).Rows(i).Item(0)
		Next


		'------显示图形---------
		pnlshow.Controls.Clear()

		' Heights also use Length, so Width only shifts the start point; Length 270 gives a 180 by
		' 60 top rectangle and a lower one 100 below centerY and 80 high, leaving a 40 gap.
		g.DrawRectangle(Pens.Yellow, centerX, centerY, CInt(Length * 2 / 3), CInt(Length * 2 / 9))
		g.DrawRectangle(Pens.Yellow, centerX, centerY + CInt(Length * 10 / 27), CInt(Length * 2 / 3), CInt(Length * 8 / 27))

		g.DrawLine(Pens.White, centerX, centerY + Length * 2 / 3 + b, centerX + Length * 2 / 3, centerY + Length * 2 / 3 + b)
		g.DrawLine(Pens.White, centerX, centerY + Length * 2 / 3 + b - c, centerX, centerY + Length * 2 / 3 + b + c)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3, centerY + Length * 2 / 3 + b - c, centerX + Length * 2 / 3, centerY + Length * 2 / 3 + b + c)

		' Each rectangle gets its own vertical dimension at b right of the figure, closed by ticks
		' of half-length c.
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b, centerY, centerX + Length * 2 / 3 + b, centerY + Length * 2 / 9)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b - c, centerY, centerX + Length * 2 / 3 + b + c, centerY)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b - c, centerY + Length * 2 / 9, centerX + Length * 2 / 3 + b + c, centerY + Length * 2 / 9)

		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b, centerY + Length * 10 / 27, centerX + Length * 2 / 3 + b, centerY + Length * 2 / 3)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b - c, centerY + Length * 10 / 27, centerX + Length * 2 / 3 + b + c, centerY + Length * 10 / 27)
		g.DrawLine(Pens.White, centerX + Length * 2 / 3 + b - c, centerY + Length * 2 / 3, centerX + Length * 2 / 3 + b + c, centerY + Length * 2 / 3)

		' Length 270 gives 13; a Length of about 10 or less rounds to 0, which Font rejects.
		Dim fontsize As Integer = Length / 20
		Dim labelFont As New Font("宋体", fontsize)
		g.DrawString("剖面图", labelFont, Brushes.White, centerX + Length / 3 - fontsize * 2, centerY + Length / 9 - fontsize / 2)
		' The four characters are stacked from just above centerY to just below the top rectangle,
		' spanning its height.
		g.DrawString("承", labelFont, Brushes.White, centerX + Length * 2 / 3, centerY - fontsize)
		g.DrawString("台", labelFont, Brushes.White, centerX + Length * 2 / 3, centerY + Length * 2 / 27 - fontsize)
		g.DrawString("厚", labelFont, Brushes.White, centerX + Length * 2 / 3, centerY + Length * 4 / 27 - fontsize / 2)
		g.DrawString("度", labelFont, Brushes.White, centerX + Length * 2 / 3, centerY + Length * 2 / 9 + 1)
		labelFont.Dispose()


		' sizes(0) labels the width, sizes(1) sits at 14/27, the middle of the lower rectangle,
		' and sizes(2) at 1/9, the middle of the upper one, so three rows are needed.
		g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(centerX + Length / 3 - 13), CInt(centerY + Length * 2 / 3 + b + 2))
		g.DrawString(sizes(1), font, Brushes.LawnGreen, CInt(centerX + Length * 2 / 3 + b + 2), CInt(centerY + Length * 14 / 27 - 4))
		g.DrawString(sizes(2), font, Brushes.LawnGreen, CInt(centerX + Length * 2 / 3 + b + 2), CInt(centerY + Length / 9 - 4))

		g.Dispose()
	End Sub

	''' <summary>
	''' Draws a filled orange diamond whose side corners are rounded by half-discs, over a dark gray
	''' band, labels it 满堂基础 and prints the first stored value at the top-left.
	''' </summary>
	Private Sub mantang(ByVal pnlshow As Panel,
									ByVal graphyid As Integer,
									ByVal Length As Double,
									ByVal Width As Double)

		'------显示图形---------
		Dim centerX As Single = CenterPt.X - Length / 2
		Dim centerY As Single = CenterPt.Y - Width / 2

		Dim rs As DataSet = Nothing
		Dim sql As String
		Dim i As Integer

		sql = "select value from pub_cpt_graphy_param where pid=?  order by id"
		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)

		If g_db.QueryInterfacePara(sql, rs, "") = False Then
			Return
		End If
		If rs.Tables(0).Rows.Count = 0 Then
			Return
		End If
		ReDim sizes(rs.Tables(0).Rows.Count - 1)
		For i = 0 To rs.Tables(0).Rows.Count - 1
			sizes(i) = rs.Tables(0).Rows(i).Item(0)
		Next

		'------显示图形---------
		pnlshow.Controls.Clear()

		'画上面菱形
		Dim pt1 As New Drawing.PointF(centerX + Length / 2, centerY)
		' The diamond is Length wide and 4/5 Length tall; all vertical positions use Length, not
		' Width.
		Dim pt2 As New Drawing.PointF(centerX, centerY + Length * 2 / 5)
		Dim pt3 As New Drawing.PointF(centerX + Length / 2, centerY + Length * 4 / 5)
		Dim pt4 As New Drawing.PointF(centerX + Length, centerY + Length * 2 / 5)
		Dim points() As Drawing.PointF = {pt1, pt2, pt3, pt4}
		g.FillPolygon(Brushes.Orange, points)

		' The half-discs' flat sides lie at 9/20 Length and span -1/30 to 1/15 and 14/15 to 31/30
		' of Length, the same x the lower triangle's top corners use.
		g.FillPie(Brushes.Orange, centerX - CInt(Length / 30), centerY + CInt(Length * 2 / 5),
							CInt(Length / 10), CInt(Length / 10), 180, 180)
		g.FillPie(Brushes.Orange, centerX + CInt(Length * 14 / 15), centerY + CInt(Length * 2 / 5),
							CInt(Length / 10), CInt(Length / 10), 180, 180)

		'画下面菱形
		Dim pt5 As New Drawing.PointF(centerX - Length / 30, centerY + Length * 9 / 20 - 1)
		Dim pt6 As New Drawing.PointF(centerX + Length * 31 / 30, centerY + Length * 9 / 20 - 1)
		Dim pt7 As New Drawing.PointF(centerX + Length / 2, centerY + Length * 17 / 20)
		points = {pt5, pt6, pt7}
		g.FillPolygon(Brushes.Orange, points)

		' Angles 90 and 270 with a 180 sweep give the left and right halves of discs centred near
		' -1/30 and 31/30 of Length, rounding the gray band's ends.
		g.FillPie(Brushes.DarkGray, centerX - CInt(Length / 12) + 1, centerY + CInt(Length * 9 / 20),
							CInt(Length / 10), CInt(Length / 10), 90, 180)
		g.FillPie(Brushes.DarkGray, centerX + CInt(Length * 59 / 60), centerY + CInt(Length * 9 / 20),
							CInt(Length / 10), CInt(Length / 10), 270, 180)

		' The gray outline runs from the triangle's top corners out and down to 19/20 Length and
		' back to the triangle's tip at 17/20, forming a band 1/10 of Length thick.
		Dim pt11 As New Drawing.PointF(centerX - Length / 30, centerY + Length * 9 / 20 - 1)
		Dim pt12 As New Drawing.PointF(centerX - Length * 11 / 240, centerY + Length * 11 / 20)
		Dim pt13 As New Drawing.PointF(centerX + Length / 2, centerY + Length * 19 / 20)
		Dim pt14 As New Drawing.PointF(centerX + Length * 127 / 120, centerY + Length * 11 / 20)
		Dim pt15 As New Drawing.PointF(centerX + Length * 62 / 60, centerY + Length * 9 / 20 - 1)
		Dim pt16 As New Drawing.PointF(centerX + Length / 2, centerY + Length * 17 / 20)
		points = {pt11, pt12, pt13, pt14, pt15, pt16}
		g.FillPolygon(Brushes.DarkGray, points)

		'-----------尺寸-------------
		Dim fontsize As Integer = Length / 12
		Dim labelFont As New Font("宋体", fontsize)
		' Shifting left by 3*fontsize places the four-character label near the diamond's middle at
		' 2/5 Length.
		g.DrawString("满堂基础", labelFont, Brushes.White, centerX + Length / 2 - fontsize * 3, centerY + Length * 2 / 5 - fontsize / 2)
		labelFont.Dispose()
		' The zero-row check guarantees sizes(0) exists; any later rows go unused.
		g.DrawString(sizes(0), font, Brushes.LawnGreen, CInt(centerX + 2), CInt(centerY))

		g.Dispose()
	End Sub

End Class
