' Wraps a Graphics object so that each shape or string drawn through it also widens a running
' bounding box of the coordinates it touched. Each public Draw method forwards to the same call on
' g, then passes the shape's corners or points to the private AddXY overloads. All of those end in
' the Integer version, which owns MinX, MinY, MaxX and MaxY. HaveEdit records whether the box
' holds any point yet, and ResetClip clears it so the next point starts a fresh box. The field g
' must be assigned before any Draw call.
Imports System.Drawing

Public Class ExtGraphics
    ''' <summary>
    ''' Surface that every Draw method paints on; this class neither creates nor disposes it.
    ''' </summary>
    Public g As Graphics
    ''' <summary>
    ''' While False, the Min/Max fields hold stale values, and the next point overwrites them
    ''' instead of merging with them.
    ''' </summary>
    Public HaveEdit As Boolean = False
    ''' <summary>
    ''' The box's extent is inclusive, in the coordinates given to the Draw calls, and only
    ''' meaningful while HaveEdit is True.
    ''' </summary>
    Public MinX As Integer
    Public MinY As Integer
    Public MaxX As Integer
    Public MaxY As Integer

    ''' <summary>
    ''' Only clears the flag; the old bounds stay readable until the next AddXY replaces them, and
    ''' the clip of g is not touched.
    ''' </summary>
    Sub ResetClip()
        HaveEdit = False
    End Sub
    Private Sub AddXY(ByVal x As Integer, ByVal y As Integer)
        ' The first point after a reset seeds all four bounds, so the box is never widened against
        ' leftover values.
        If HaveEdit Then
            MinX = Math.Min(MinX, x)
            MinY = Math.Min(MinY, y)
            MaxX = Math.Max(MaxX, x)
            MaxY = Math.Max(MaxY, y)
        Else
            MinX = x
            MinY = y
            MaxX = x
            MaxY = y
            HaveEdit = True
        End If
    End Sub
    ''' <summary>
    ''' Float coordinates are shifted by +1 and then rounded by CInt to the nearest integer, with
    ''' ties to even. For example, 3.4 becomes 4.4 and then 4, and 2.5 becomes 3.5 and then 4. The
    ''' shift applies to min corners as well as max corners.
    ''' </summary>
    Private Sub AddXY(ByVal x As Single, ByVal y As Single)
        AddXY(CInt(x + 1), CInt(y + 1))
    End Sub
    Private Sub AddXY(ByVal pt As System.Drawing.Point)
        AddXY(pt.X, pt.Y)
    End Sub
    Private Sub AddXY(ByVal pt As System.Drawing.PointF)
        AddXY(pt.X, pt.Y)
    End Sub
    Sub DrawLine(ByVal pen As Pen, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        g.DrawLine(pen, x1, y1, x2, y2)
        ' Each endpoint is merged separately, so reversed endpoints or negative widths still give
        ' correct min and max values.
        AddXY(x1, y1)
        AddXY(x2, y2)
    End Sub

    Sub DrawLine(ByVal pen As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        g.DrawLine(pen, x1, y1, x2, y2)
        AddXY(x1, y1)
        AddXY(x2, y2)
    End Sub

    Sub DrawLine(ByVal pen As Pen, ByVal pt1 As System.Drawing.Point, ByVal pt2 As System.Drawing.Point)
        g.DrawLine(pen, pt1, pt2)
        AddXY(pt1)
        AddXY(pt2)
    End Sub

    Sub DrawLine(ByVal pen As Pen, ByVal pt1 As System.Drawing.PointF, ByVal pt2 As System.Drawing.PointF)
        g.DrawLine(pen, pt1, pt2)
        AddXY(pt1)
        AddXY(pt2)
    End Sub
    ''' <summary>
    ''' Records the full bounding rectangle of the ellipse the arc lies on, not the arc's own
    ''' extent, and ignores pen width. A 90-degree arc in rect (0,0,100,100) still records 0..100 on
    ''' both axes.
    ''' </summary>
    Sub DrawArc(ByVal pen As System.Drawing.Pen, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal startAngle As Integer, ByVal sweepAngle As Integer)
        g.DrawArc(pen, x, y, width, height, startAngle, sweepAngle)
        AddXY(x, y)
        AddXY(x + width, y + height)
    End Sub
    Sub DrawArc(ByVal pen As System.Drawing.Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
        g.DrawArc(pen, x, y, width, height, startAngle, sweepAngle)
        AddXY(x, y)
        AddXY(x + width, y + height)
    End Sub
    Sub DrawArc(ByVal pen As System.Drawing.Pen, ByVal rect As System.Drawing.Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
        g.DrawArc(pen, rect, startAngle, sweepAngle)
        AddXY(rect.X, rect.Y)
        AddXY(rect.Right, rect.Bottom)
    End Sub
    Sub DrawArc(ByVal pen As System.Drawing.Pen, ByVal rect As System.Drawing.RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
        g.DrawArc(pen, rect, startAngle, sweepAngle)
        AddXY(rect.X, rect.Y)
        AddXY(rect.Right, rect.Bottom)
    End Sub
    Sub DrawEllipse(ByVal pen As System.Drawing.Pen, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        g.DrawEllipse(pen, x, y, width, height)
        AddXY(x, y)
        AddXY(x + width, y + height)
    End Sub
    Sub DrawEllipse(ByVal pen As System.Drawing.Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
        g.DrawEllipse(pen, x, y, width, height)
        AddXY(x, y)
        AddXY(x + width, y + height)
    End Sub
    Sub DrawEllipse(ByVal pen As System.Drawing.Pen, ByVal rect As System.Drawing.Rectangle)
        g.DrawEllipse(pen, rect)
        AddXY(rect.X, rect.Y)
        AddXY(rect.Right, rect.Bottom)
    End Sub
    Sub DrawEllipse(ByVal pen As System.Drawing.Pen, ByVal rect As System.Drawing.RectangleF)
        g.DrawEllipse(pen, rect)
        AddXY(rect.X, rect.Y)
        AddXY(rect.Right, rect.Bottom)
    End Sub
    ''' <summary>
    ''' Every vertex is merged, so the box covers the whole polyline, not just its ends.
    ''' </summary>
    Sub DrawLines(ByVal pen As System.Drawing.Pen, ByVal points() As System.Drawing.Point)
        g.DrawLines(pen, points)
        For i As Integer = 0 To points.Length - 1
            AddXY(points(i))
        Next
    End Sub
    Sub DrawLines(ByVal pen As System.Drawing.Pen, ByVal points() As System.Drawing.PointF)
        g.DrawLines(pen, points)
        For i As Integer = 0 To points.Length - 1
            AddXY(points(i))
        Next
    End Sub
    Sub DrawPolygon(ByVal pen As System.Drawing.Pen, ByVal points() As System.Drawing.Point)
        g.DrawPolygon(pen, points)
        For i As Integer = 0 To points.Length - 1
            AddXY(points(i))
        Next
    End Sub
    Sub DrawPolygon(ByVal pen As System.Drawing.Pen, ByVal points() As System.Drawing.PointF)
        g.DrawPolygon(pen, points)
        For i As Integer = 0 To points.Length - 1
            AddXY(points(i))
        Next
    End Sub
    Sub DrawRectangle(ByVal pen As System.Drawing.Pen, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        g.DrawRectangle(pen, x, y, width, height)
        AddXY(x, y)
        AddXY(x + width, y + height)
    End Sub
    Sub DrawRectangle(ByVal pen As System.Drawing.Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
        g.DrawRectangle(pen, x, y, width, height)
        AddXY(x, y)
        AddXY(x + width, y + height)
    End Sub
    Sub DrawRectangle(ByVal pen As System.Drawing.Pen, ByVal rect As System.Drawing.Rectangle)
        g.DrawRectangle(pen, rect)
        AddXY(rect.X, rect.Y)
        AddXY(rect.Right, rect.Bottom)
    End Sub
    ''' <summary>
    ''' Measures at the origin with GenericDefault, so the recorded size includes that format's
    ''' padding and every line of a multi-line string.
    ''' </summary>
    Sub DrawString(ByVal s As String, ByVal font As System.Drawing.Font, ByVal brush As System.Drawing.Brush, ByVal x As Single, ByVal y As Single)
        g.DrawString(s, font, brush, x, y)
        Dim sz As SizeF = g.MeasureString(s, font, New PointF(0, 0), StringFormat.GenericDefault)
        AddXY(x, y)
        AddXY(x + sz.Width, y + sz.Height)

    End Sub
    Sub DrawString(ByVal s As String, ByVal font As System.Drawing.Font, ByVal brush As System.Drawing.Brush, ByVal x As Single, ByVal y As Single, ByVal format As System.Drawing.StringFormat)
        g.DrawString(s, font, brush, x, y, format)
        ' Measures with GenericDefault, not format, then shifts the recorded box by the format's
        ' alignment so it covers text placed left of or above x, y.
        Dim sz As SizeF = g.MeasureString(s, font, New PointF(0, 0), StringFormat.GenericDefault)
        Dim left As Single = x
        Dim top As Single = y
        ' A Nothing format keeps the Near placement on both axes. Example: x = 100, measured width
        ' 40 and Center alignment give left = 80, so 80..120 is recorded.
        If format IsNot Nothing Then
            If format.Alignment = StringAlignment.Far Then
                left = x - sz.Width
            ElseIf format.Alignment = StringAlignment.Center Then
                left = x - sz.Width / 2
            End If
            If format.LineAlignment = StringAlignment.Far Then
                top = y - sz.Height
            ElseIf format.LineAlignment = StringAlignment.Center Then
                top = y - sz.Height / 2
            End If
        End If
        AddXY(left, top)
        AddXY(left + sz.Width, top + sz.Height)
    End Sub
    Sub DrawString(ByVal s As String, ByVal font As System.Drawing.Font, ByVal brush As System.Drawing.Brush, ByVal pt As System.Drawing.PointF)
        g.DrawString(s, font, brush, pt)
        Dim sz As SizeF = g.MeasureString(s, font, New PointF(0, 0), StringFormat.GenericDefault)
        AddXY(pt.X, pt.Y)
        AddXY(pt.X + sz.Width, pt.Y + sz.Height)
    End Sub
    Sub DrawString(ByVal s As String, ByVal font As System.Drawing.Font, ByVal brush As System.Drawing.Brush, ByVal pt As System.Drawing.PointF, ByVal format As System.Drawing.StringFormat)
        ' Delegates to the Single overload, so the alignment shift is computed only there.
        DrawString(s, font, brush, pt.X, pt.Y, format)
    End Sub
    ''' <summary>
    ''' Records the layout rectangle as given, however much of it the text actually fills.
    ''' </summary>
    Sub DrawString(ByVal s As String, ByVal font As System.Drawing.Font, ByVal brush As System.Drawing.Brush, ByVal layoutRectangle As System.Drawing.RectangleF)
        g.DrawString(s, font, brush, layoutRectangle)
        AddXY(layoutRectangle.X, layoutRectangle.Y)
        AddXY(layoutRectangle.Right, layoutRectangle.Bottom)

    End Sub
    ''' <summary>
    ''' The format does not change the recorded box; only the layout rectangle's corners are merged.
    ''' </summary>
    Sub DrawString(ByVal s As String, ByVal font As System.Drawing.Font, ByVal brush As System.Drawing.Brush, ByVal layoutRectangle As System.Drawing.RectangleF, ByVal format As System.Drawing.StringFormat)
        g.DrawString(s, font, brush, layoutRectangle, format)
        AddXY(layoutRectangle.X, layoutRectangle.Y)
        AddXY(layoutRectangle.Right, layoutRectangle.Bottom)
    End Sub
End Class
