''' <summary>
''' Provides a double-precision point value and an integer axis-aligned bounding box. The box can be
''' built from points or other boxes, reordered so min is below max, and tested against points,
''' rectangles, other boxes and regions.
''' </summary>
Public Structure PointDouble
    Public X As Double
    Public Y As Double

    Sub New(ByVal px As Double, ByVal py As Double)
        X = px : Y = py
    End Sub
    Sub EqualTo(ByVal p As PointDouble)
        X = p.X : Y = p.Y
    End Sub

    Sub EqualTo(ByVal p As Point)
        X = p.X : Y = p.Y
    End Sub
    Sub EqualTo(ByVal p As PointF)
        X = p.X : Y = p.Y
    End Sub

    ''' <summary>
    ''' Point takes Integers, so each Double is rounded to the nearest integer.
    ''' </summary>
    Public Function GetPoint() As Point
        Return New Point(X, Y)
    End Function
    Public Function GetPointF() As PointF
        Return New PointF(X, Y)
    End Function
End Structure

Public Class MBRVar
    Public XMin As Integer
    Public YMin As Integer
    Public XMax As Integer
    Public YMax As Integer
    ''' <summary>
    ''' Inverted extremes let the first point given to SetValue(ps) set all four bounds; an empty
    ''' array leaves XMin greater than XMax.
    ''' </summary>
    Public Sub InitValue()
        XMin = Integer.MaxValue
        YMin = Integer.MaxValue
        XMax = Integer.MinValue
        YMax = Integer.MinValue
    End Sub
    Public Sub SetValue(ByVal mbr As MBRVar)
        XMin = mbr.XMin
        YMin = mbr.YMin
        XMax = mbr.XMax
        YMax = mbr.YMax
    End Sub
    ''' <summary>
    ''' Each Double bound is rounded to an Integer on assignment.
    ''' </summary>
    Public Sub SetValue(ByVal mbr As MBRDoubleVar)
        XMin = mbr.XMin
        YMin = mbr.YMin
        XMax = mbr.XMax
        YMax = mbr.YMax
    End Sub
    Public Sub SetValue(ByVal ps As Point())
        Me.InitValue()
        For i As Integer = 0 To ps.Length - 1
            XMin = Math.Min(XMin, ps(i).X)
            YMin = Math.Min(YMin, ps(i).Y)
            XMax = Math.Max(XMax, ps(i).X)
            YMax = Math.Max(YMax, ps(i).Y)
        Next
    End Sub
    ''' <summary>
    ''' Swaps bounds into order; the IsVisible overloads accept either order, but GetBound and the
    ''' Region test need ordered bounds.
    ''' </summary>
    Public Sub GetMaxMin()
        Dim d As Integer
        If XMax < XMin Then
            d = XMax : XMax = XMin : XMin = d
        End If
        If YMax < YMin Then
            d = YMax : YMax = YMin : YMin = d
        End If
    End Sub
    Public Function InterSectWith(ByRef rect As Rectangle) As Boolean
        ' Compares twice the centre distance with the summed widths and heights, with touching
        ' edges counting as a hit; Long keeps extreme bounds from overflowing. For X 0..10 against
        ' rect.X 10, width 5: |0+10-10-15| = 15 <= 10+5, so they intersect.
        If Math.Abs(CLng(XMin) + CLng(XMax) - rect.X - rect.Right) <= Math.Abs(CLng(XMax) - CLng(XMin)) + rect.Width AndAlso Math.Abs(CLng(YMin) + CLng(YMax) - rect.Y - rect.Bottom) <= Math.Abs(CLng(YMax) - CLng(YMin)) + rect.Height Then
            Return True
        End If
        Return False
    End Function
    Public Function InterSectWith(ByRef mbr As MBRVar) As Boolean
        ' Same centre test against another box; only this box's extent uses Abs, so the other box
        ' must already be ordered.
        If Math.Abs(CLng(XMin) + CLng(XMax) - mbr.XMin - mbr.XMax) <= Math.Abs(CLng(XMin) - CLng(XMax)) + mbr.XMax - mbr.XMin AndAlso Math.Abs(CLng(YMin) + CLng(YMax) - mbr.YMin - mbr.YMax) <= Math.Abs(CLng(YMin) - CLng(YMax)) + mbr.YMax - mbr.YMin Then
            Return True
        End If
        Return False
    End Function
    Public Function InterSectWith(ByRef regn As Region) As Boolean
        ' Reorders this instance in place before testing.
        Me.GetMaxMin()
        Return regn.IsVisible(XMin, YMin, XMax - XMin, YMax - YMin)
    End Function
    ''' <summary>
    ''' Inclusive on all edges, with bounds in either order.
    ''' </summary>
    Public Function IsVisible(ByVal p As PointF) As Boolean
        If (p.X >= XMin AndAlso p.X <= XMax) OrElse (p.X <= XMin AndAlso p.X >= XMax) Then
            If (p.Y >= YMin AndAlso p.Y <= YMax) OrElse (p.Y <= YMin AndAlso p.Y >= YMax) Then
                Return True
            End If
        End If

        Return False
    End Function
    Public Function IsVisible(ByVal p As Point) As Boolean
        ' Rejects a coordinate only when it lies outside the range in both orders, so edges count
        ' as inside.
        If ((p.X < XMin OrElse p.X > XMax) AndAlso (p.X > XMin OrElse p.X < XMax)) OrElse ((p.Y < YMin OrElse p.Y > YMax) AndAlso (p.Y > YMin OrElse p.Y < YMax)) Then
            Return False
        End If
        Return True
    End Function
    Public Function IsVisible(ByVal p As PointDouble) As Boolean
        If (p.X >= XMin AndAlso p.X <= XMax) OrElse (p.X <= XMin AndAlso p.X >= XMax) Then
            If (p.Y >= YMin AndAlso p.Y <= YMax) OrElse (p.Y <= YMin AndAlso p.Y >= YMax) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Width and height come out negative unless the bounds are ordered.
    ''' </summary>
    Public Function GetBound() As Rectangle
        Return New Rectangle(XMin, YMin, XMax - XMin, YMax - YMin)
    End Function
End Class
