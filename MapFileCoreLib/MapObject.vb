' MapFileCoreLib is the program's own 2D drawing engine (layers kept in map files, view, selection, traced input,
' painting) that CadLib.CadCore drives. The library is not in the tree; it is written here from what CadLib calls.
' This file: one stored graphic object, kept in the layout that GetObj hands back to CadLib's blocks, and the
' geometry the engine derives from it (box, outline, hit and snap tests).

Friend Structure PtD
    Public X As Double
    Public Y As Double
    Public Sub New(ByVal px As Double, ByVal py As Double)
        X = px : Y = py
    End Sub
End Structure

Friend Structure BoxD
    Public XMin, YMin, XMax, YMax As Double
    Public Sub New(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        XMin = Math.Min(x1, x2) : XMax = Math.Max(x1, x2)
        YMin = Math.Min(y1, y2) : YMax = Math.Max(y1, y2)
    End Sub
    Public Function Intersects(ByVal b As BoxD) As Boolean
        Return XMin <= b.XMax AndAlso b.XMin <= XMax AndAlso YMin <= b.YMax AndAlso b.YMin <= YMax
    End Function
    Public Function Contains(ByVal x As Double, ByVal y As Double) As Boolean
        Return x >= XMin AndAlso x <= XMax AndAlso y >= YMin AndAlso y <= YMax
    End Function
    Public Function Inflate(ByVal d As Double) As BoxD
        Return New BoxD(XMin - d, YMin - d, XMax + d, YMax + d)
    End Function
End Structure

''' <summary>
''' An arc of the ellipse inscribed in a box. Angles in degrees as CadLib's arcs keep them (angle a points along
''' (cos a, -sin a), clockwise on screen), the sweep running from StartAng up to EndAng.
''' </summary>
Friend Structure ArcD
    Public Box As BoxD
    Public StartAng, EndAng As Double
    Public Function PointAt(ByVal ang As Double) As PtD
        Dim a As Double = ang * Math.PI / 180
        Return New PtD((Box.XMin + Box.XMax) / 2 + (Box.XMax - Box.XMin) / 2 * Math.Cos(a),
                       (Box.YMin + Box.YMax) / 2 - (Box.YMax - Box.YMin) / 2 * Math.Sin(a))
    End Function
    Public Function Sweep() As Double
        Dim s As Double = EndAng - StartAng
        Do While s <= 0
            s += 360
        Loop
        Do While s > 360
            s -= 360
        Loop
        Return s
    End Function
    ''' <summary>The arc as chords of at most 5 degrees.</summary>
    Public Function ToPoints() As List(Of PtD)
        Dim ps As New List(Of PtD)
        Dim s As Double = Sweep()
        Dim n As Integer = Math.Max(1, CInt(Math.Ceiling(s / 5)))
        For i As Integer = 0 To n
            ps.Add(PointAt(StartAng + s * i / n))
        Next
        Return ps
    End Function
End Structure

Friend Class MapObject
    Public Fid As Integer
    Public Code As Integer
    Public Caption As String = ""
    Public Type As Integer
    Public Status As Integer
    ''' <summary>The values in the layout GetObj returns (file coordinates, pen and pattern in place).</summary>
    Public Param() As Double

    Public Function Clone() As MapObject
        Dim o As MapObject = DirectCast(MemberwiseClone(), MapObject)
        o.Param = DirectCast(Param.Clone(), Double())
        Return o
    End Function

    ''' <summary>Rounds a real coordinate to the engine's file unit.</summary>
    Public Shared Function ToFile(ByVal v As Double) As Double
        Return Math.Round(v, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Builds the stored layout from the values a block's GetValues gives (real coordinates) and its pen and
    ''' pattern. Object codes: 5 line, 8/60 polyline, 11/61 arc, 17 text, 20 rectangle, 26 ellipse, 41 symbol
    ''' point, 62/63 union of polylines and arcs.
    ''' </summary>
    Public Shared Function FromValues(ByVal code As Integer, ByVal v() As Double, ByVal caption As String,
                                      ByVal pen As Integer, ByVal pattern As Integer) As Double()
        Select Case code
            Case 5
                Need(v, 4)
                Return New Double() {ToFile(v(0)), ToFile(v(1)), ToFile(v(2)), ToFile(v(3)), pen}
            Case 8, 60
                If v.Length < 2 OrElse v.Length Mod 2 <> 0 Then Throw New ArgumentException("折线坐标个数不对: " & v.Length)
                Dim p(v.Length + 1) As Double
                p(0) = pen : p(1) = pattern
                For i As Integer = 0 To v.Length - 1
                    p(i + 2) = ToFile(v(i))
                Next
                Return p
            Case 11, 61
                Need(v, 6)
                Return New Double() {v(0), v(1), ToFile(v(2)), ToFile(v(3)), ToFile(v(4)), ToFile(v(5)), pen, pattern}
            Case 17
                Need(v, 4)
                Dim x As Double = ToFile(v(2)), y As Double = ToFile(v(3))
                Dim b As BoxD = TextBox(x, y, v(1), v(0), caption)
                Return New Double() {v(0), v(1), pen, x, y, ToFile(b.XMin), ToFile(b.YMin), ToFile(b.XMax), ToFile(b.YMax)}
            Case 20, 26
                Need(v, 4)
                Return New Double() {ToFile(v(0)), ToFile(v(1)), ToFile(v(2)), ToFile(v(3)), pen, pattern}
            Case 41
                Need(v, 2)
                Return New Double() {ToFile(v(0)), ToFile(v(1)), pen, pattern}
            Case 62, 63
                Need(v, 1)
                Dim recs As New List(Of Double)
                Dim box As BoxD = Nothing, first As Boolean = True
                Dim idx As Integer = 1
                For part As Integer = 0 To CInt(v(0)) - 1
                    If v(idx) = 0 Then
                        Need(v, idx + 7)
                        recs.Add(0)
                        For k As Integer = 1 To 4
                            recs.Add(ToFile(v(idx + k)))
                        Next
                        recs.Add(v(idx + 5)) : recs.Add(v(idx + 6))
                        Grow(box, first, New BoxD(ToFile(v(idx + 1)), ToFile(v(idx + 2)), ToFile(v(idx + 3)), ToFile(v(idx + 4))))
                        idx += 7
                    Else
                        Dim n As Integer = CInt(v(idx))
                        Need(v, idx + 1 + n * 2)
                        recs.Add(n)
                        For k As Integer = 0 To n * 2 - 1
                            recs.Add(ToFile(v(idx + 1 + k)))
                        Next
                        For k As Integer = 0 To n - 1
                            Grow(box, first, New BoxD(recs(recs.Count - n * 2 + k * 2), recs(recs.Count - n * 2 + k * 2 + 1),
                                                      recs(recs.Count - n * 2 + k * 2), recs(recs.Count - n * 2 + k * 2 + 1)))
                        Next
                        idx += 1 + n * 2
                    End If
                Next
                Dim p As New List(Of Double) From {pen, pattern, CInt(v(0)), box.XMin, box.YMin, box.XMax, box.YMax}
                p.AddRange(recs)
                Return p.ToArray()
        End Select
        Throw New ArgumentException("未知的图形类型: " & code)
    End Function

    Private Shared Sub Need(ByVal v() As Double, ByVal n As Integer)
        If v Is Nothing OrElse v.Length < n Then Throw New ArgumentException("图形数据不完整")
    End Sub

    Private Shared Sub Grow(ByRef box As BoxD, ByRef first As Boolean, ByVal b As BoxD)
        If first Then
            box = b : first = False
        Else
            box = New BoxD(Math.Min(box.XMin, b.XMin), Math.Min(box.YMin, b.YMin), Math.Max(box.XMax, b.XMax), Math.Max(box.YMax, b.YMax))
        End If
    End Sub

    ''' <summary>
    ''' The box a text takes: anchored at its top-left corner as seen on screen, Size high, 0.6 Size wide per Latin
    ''' character and Size per wider one, turned by Angle degrees (clockwise on screen, as Graphics.RotateTransform).
    ''' </summary>
    Public Shared Function TextBox(ByVal x As Double, ByVal y As Double, ByVal size As Double, ByVal angle As Double, ByVal text As String) As BoxD
        Dim w As Double = 0
        For Each c As Char In If(text, "")
            w += If(AscW(c) > 255, size, size * 0.6)
        Next
        Dim a As Double = angle * Math.PI / 180
        Dim cs As Double = Math.Cos(a), sn As Double = Math.Sin(a)
        Dim xs() As Double = {0, w, w, 0}, ys() As Double = {0, 0, size, size}
        Dim b As New BoxD(x, y, x, y)
        For i As Integer = 0 To 3
            ' turned on screen (Y down), then Y turned over into real coordinates
            Dim px As Double = x + xs(i) * cs - ys(i) * sn, py As Double = y - (xs(i) * sn + ys(i) * cs)
            b = New BoxD(Math.Min(b.XMin, px), Math.Min(b.YMin, py), Math.Max(b.XMax, px), Math.Max(b.YMax, py))
        Next
        Return b
    End Function

    Private Function PenIndex() As Integer
        Select Case Code
            Case 5, 20, 26 : Return 4
            Case 11, 61 : Return 6
            Case 17, 41 : Return 2
            Case Else : Return 0
        End Select
    End Function

    Private Function PatternIndex() As Integer
        Select Case Code
            Case 20, 26 : Return 5
            Case 11, 61 : Return 7
            Case 41 : Return 3
            Case 8, 60, 62, 63 : Return 1
            Case Else : Return -1
        End Select
    End Function

    Public Property Pen As Integer
        Get
            Return CInt(Param(PenIndex()))
        End Get
        Set(ByVal value As Integer)
            Param(PenIndex()) = value
        End Set
    End Property

    Public Property Pattern As Integer
        Get
            Dim i As Integer = PatternIndex()
            Return If(i < 0, 0, CInt(Param(i)))
        End Get
        Set(ByVal value As Integer)
            Dim i As Integer = PatternIndex()
            If i >= 0 Then Param(i) = value
        End Set
    End Property

    ''' <summary>Polylines of the object: straight runs, and arcs as chords.</summary>
    Public Function Outlines() As List(Of List(Of PtD))
        Dim r As New List(Of List(Of PtD))
        Select Case Code
            Case 5
                r.Add(New List(Of PtD) From {New PtD(Param(0), Param(1)), New PtD(Param(2), Param(3))})
            Case 8, 60
                Dim l As New List(Of PtD)
                For i As Integer = 2 To Param.Length - 2 Step 2
                    l.Add(New PtD(Param(i), Param(i + 1)))
                Next
                r.Add(l)
            Case 11, 61
                r.Add(ArcOf(0).ToPoints())
            Case 20
                Dim b As New BoxD(Param(0), Param(1), Param(2), Param(3))
                r.Add(New List(Of PtD) From {New PtD(b.XMin, b.YMin), New PtD(b.XMax, b.YMin), New PtD(b.XMax, b.YMax), New PtD(b.XMin, b.YMax), New PtD(b.XMin, b.YMin)})
            Case 26
                Dim e As New ArcD With {.Box = New BoxD(Param(0), Param(1), Param(2), Param(3)), .StartAng = 0, .EndAng = 360}
                r.Add(e.ToPoints())
            Case 17
                Dim b As BoxD = Mbr()
                r.Add(New List(Of PtD) From {New PtD(b.XMin, b.YMin), New PtD(b.XMax, b.YMin), New PtD(b.XMax, b.YMax), New PtD(b.XMin, b.YMax), New PtD(b.XMin, b.YMin)})
            Case 41
                r.Add(New List(Of PtD) From {New PtD(Param(0), Param(1))})
            Case 62, 63
                Dim idx As Integer = 7
                For part As Integer = 0 To CInt(Param(2)) - 1
                    If Param(idx) = 0 Then
                        Dim a As New ArcD With {.Box = New BoxD(Param(idx + 1), Param(idx + 2), Param(idx + 3), Param(idx + 4)),
                                                .StartAng = Param(idx + 5), .EndAng = Param(idx + 6)}
                        r.Add(a.ToPoints())
                        idx += 7
                    Else
                        Dim n As Integer = CInt(Param(idx))
                        Dim l As New List(Of PtD)
                        For k As Integer = 0 To n - 1
                            l.Add(New PtD(Param(idx + 1 + k * 2), Param(idx + 2 + k * 2)))
                        Next
                        r.Add(l)
                        idx += 1 + n * 2
                    End If
                Next
        End Select
        Return r
    End Function

    ''' <summary>The arc stored from index i: start, end, box.</summary>
    Public Function ArcOf(ByVal i As Integer) As ArcD
        Return New ArcD With {.StartAng = Param(i), .EndAng = Param(i + 1), .Box = New BoxD(Param(i + 2), Param(i + 3), Param(i + 4), Param(i + 5))}
    End Function

    Public Function Mbr() As BoxD
        Select Case Code
            Case 5, 20, 26
                Return New BoxD(Param(0), Param(1), Param(2), Param(3))
            Case 11, 61
                Return New BoxD(Param(2), Param(3), Param(4), Param(5))
            Case 17
                Return New BoxD(Param(5), Param(6), Param(7), Param(8))
            Case 41
                Return New BoxD(Param(0), Param(1), Param(0), Param(1))
            Case 62, 63
                Return New BoxD(Param(3), Param(4), Param(5), Param(6))
        End Select
        Dim b As BoxD = Nothing, first As Boolean = True
        For Each l As List(Of PtD) In Outlines()
            For Each p As PtD In l
                Grow(b, first, New BoxD(p.X, p.Y, p.X, p.Y))
            Next
        Next
        Return b
    End Function

    ''' <summary>Whether the shape encloses an area (a closed polyline, rectangle, ellipse or union).</summary>
    Public Function IsClosed() As Boolean
        Select Case Code
            Case 20, 26, 62, 63
                Return True
            Case 8, 60
                Dim n As Integer = Param.Length
                Return n >= 8 AndAlso Param(2) = Param(n - 2) AndAlso Param(3) = Param(n - 1)
        End Select
        Return False
    End Function

    ''' <summary>One ring through all outlines in stored order (for fills and inside tests).</summary>
    Public Function Ring() As List(Of PtD)
        Dim r As New List(Of PtD)
        For Each l As List(Of PtD) In Outlines()
            If r.Count > 0 AndAlso l.Count > 0 Then
                Dim last As PtD = r(r.Count - 1)
                ' a part stored in the other direction joins at its far end
                If Dist(last, l(l.Count - 1)) < Dist(last, l(0)) Then l.Reverse()
            End If
            r.AddRange(l)
        Next
        Return r
    End Function

    Public Function ContainsPoint(ByVal x As Double, ByVal y As Double) As Boolean
        If Code = 17 Then Return Mbr().Contains(x, y)
        If Not IsClosed() OrElse Not Mbr().Contains(x, y) Then Return False
        Return InPolygon(Ring(), x, y)
    End Function

    ''' <summary>Distance from a point to the drawn lines of the object.</summary>
    Public Function DistanceTo(ByVal x As Double, ByVal y As Double) As Double
        Dim d As Double = Double.MaxValue
        For Each l As List(Of PtD) In Outlines()
            If l.Count = 1 Then d = Math.Min(d, Dist(l(0), New PtD(x, y)))
            For i As Integer = 0 To l.Count - 2
                d = Math.Min(d, SegDist(l(i), l(i + 1), New PtD(x, y)))
            Next
        Next
        Return d
    End Function

    ''' <summary>Whether any drawn line crosses the box, or the box lies inside the shape.</summary>
    Public Function TouchesBox(ByVal b As BoxD) As Boolean
        If Not Mbr().Intersects(b) Then Return False
        For Each l As List(Of PtD) In Outlines()
            For i As Integer = 0 To l.Count - 1
                If b.Contains(l(i).X, l(i).Y) Then Return True
                If i < l.Count - 1 AndAlso SegTouchesBox(l(i), l(i + 1), b) Then Return True
            Next
        Next
        Return ContainsPoint((b.XMin + b.XMax) / 2, (b.YMin + b.YMax) / 2)
    End Function

    ''' <summary>End points and vertices (corners, arc ends, ellipse quadrant points, text anchor).</summary>
    Public Function Vertices() As List(Of PtD)
        Dim r As New List(Of PtD)
        Select Case Code
            Case 11, 61
                Dim a As ArcD = ArcOf(0)
                r.Add(a.PointAt(a.StartAng)) : r.Add(a.PointAt(a.EndAng))
                r.Add(New PtD((a.Box.XMin + a.Box.XMax) / 2, (a.Box.YMin + a.Box.YMax) / 2))
            Case 26
                Dim b As BoxD = Mbr()
                Dim cx As Double = (b.XMin + b.XMax) / 2, cy As Double = (b.YMin + b.YMax) / 2
                r.AddRange(New PtD() {New PtD(cx, cy), New PtD(b.XMin, cy), New PtD(b.XMax, cy), New PtD(cx, b.YMin), New PtD(cx, b.YMax)})
            Case 17
                r.Add(New PtD(Param(3), Param(4)))
            Case 62, 63
                For Each l As List(Of PtD) In Outlines()
                    r.Add(l(0)) : r.Add(l(l.Count - 1))
                Next
            Case Else
                For Each l As List(Of PtD) In Outlines()
                    r.AddRange(l)
                Next
        End Select
        Return r
    End Function

    ''' <summary>Straight segments and the middle of each arc, for midpoint snaps.</summary>
    Public Function MidPoints() As List(Of PtD)
        Dim r As New List(Of PtD)
        If Code = 11 OrElse Code = 61 Then
            Dim a As ArcD = ArcOf(0)
            r.Add(a.PointAt(a.StartAng + a.Sweep() / 2))
            Return r
        End If
        For Each s As PtD() In Segments()
            r.Add(New PtD((s(0).X + s(1).X) / 2, (s(0).Y + s(1).Y) / 2))
        Next
        Return r
    End Function

    ''' <summary>The straight segments only (arcs and ellipses left out).</summary>
    Public Function Segments() As List(Of PtD())
        Dim r As New List(Of PtD())
        Select Case Code
            Case 5, 8, 60, 20
                For Each l As List(Of PtD) In Outlines()
                    For i As Integer = 0 To l.Count - 2
                        r.Add(New PtD() {l(i), l(i + 1)})
                    Next
                Next
            Case 62, 63
                Dim idx As Integer = 7
                For part As Integer = 0 To CInt(Param(2)) - 1
                    If Param(idx) = 0 Then
                        idx += 7
                    Else
                        Dim n As Integer = CInt(Param(idx))
                        For k As Integer = 0 To n - 2
                            r.Add(New PtD() {New PtD(Param(idx + 1 + k * 2), Param(idx + 2 + k * 2)), New PtD(Param(idx + 3 + k * 2), Param(idx + 4 + k * 2))})
                        Next
                        idx += 1 + n * 2
                    End If
                Next
        End Select
        Return r
    End Function

#Region "plane geometry"
    Public Shared Function Dist(ByVal a As PtD, ByVal b As PtD) As Double
        Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
    End Function

    ''' <summary>The point of segment a-b nearest to p.</summary>
    Public Shared Function Nearest(ByVal a As PtD, ByVal b As PtD, ByVal p As PtD) As PtD
        Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
        Dim l2 As Double = dx * dx + dy * dy
        If l2 = 0 Then Return a
        Dim t As Double = Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / l2))
        Return New PtD(a.X + t * dx, a.Y + t * dy)
    End Function

    Public Shared Function SegDist(ByVal a As PtD, ByVal b As PtD, ByVal p As PtD) As Double
        Return Dist(Nearest(a, b, p), p)
    End Function

    ''' <summary>The foot of the perpendicular from p on the line through a and b; False for a point-like segment.</summary>
    Public Shared Function Foot(ByVal a As PtD, ByVal b As PtD, ByVal p As PtD, ByRef f As PtD) As Boolean
        Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
        Dim l2 As Double = dx * dx + dy * dy
        If l2 = 0 Then Return False
        Dim t As Double = ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / l2
        f = New PtD(a.X + t * dx, a.Y + t * dy)
        Return True
    End Function

    ''' <summary>Crossing point of segments a-b and c-d (ends included); False when they are parallel or miss.</summary>
    Public Shared Function Cross(ByVal a As PtD, ByVal b As PtD, ByVal c As PtD, ByVal d As PtD, ByRef r As PtD) As Boolean
        Dim d1x As Double = b.X - a.X, d1y As Double = b.Y - a.Y, d2x As Double = d.X - c.X, d2y As Double = d.Y - c.Y
        Dim den As Double = d1x * d2y - d1y * d2x
        If Math.Abs(den) < 0.000000001 Then Return False
        Dim t As Double = ((c.X - a.X) * d2y - (c.Y - a.Y) * d2x) / den
        Dim u As Double = ((c.X - a.X) * d1y - (c.Y - a.Y) * d1x) / den
        If t < -0.000000001 OrElse t > 1.000000001 OrElse u < -0.000000001 OrElse u > 1.000000001 Then Return False
        r = New PtD(a.X + t * d1x, a.Y + t * d1y)
        Return True
    End Function

    Public Shared Function InPolygon(ByVal ps As List(Of PtD), ByVal x As Double, ByVal y As Double) As Boolean
        Dim inside As Boolean = False
        Dim j As Integer = ps.Count - 1
        For i As Integer = 0 To ps.Count - 1
            If (ps(i).Y > y) <> (ps(j).Y > y) AndAlso x < (ps(j).X - ps(i).X) * (y - ps(i).Y) / (ps(j).Y - ps(i).Y) + ps(i).X Then
                inside = Not inside
            End If
            j = i
        Next
        Return inside
    End Function

    Private Shared Function SegTouchesBox(ByVal a As PtD, ByVal b As PtD, ByVal box As BoxD) As Boolean
        If Not New BoxD(a.X, a.Y, b.X, b.Y).Intersects(box) Then Return False
        Dim c() As PtD = {New PtD(box.XMin, box.YMin), New PtD(box.XMax, box.YMin), New PtD(box.XMax, box.YMax), New PtD(box.XMin, box.YMax)}
        Dim r As PtD
        For i As Integer = 0 To 3
            If Cross(a, b, c(i), c((i + 1) Mod 4), r) Then Return True
        Next
        Return False
    End Function
#End Region
End Class
