' Written from its callers (003 CxGeometryLib, and in 015, 017, 027, 031, 055, 056, 058, 059): the closed-area
' search over the lines and arcs of a GraphicsBlockDataClass, the in-memory form of CloseClass, which reads them
' from a layer of a CadCore. It gives its areas in CloseClass's form: a Collection per area whose first item is
' the start point and each further item the end of the next segment, the last one back on the start; every item
' names the block of its segment (Tkey) and the segment itself (index).
Imports CadLib

Namespace Global.GraphicsMathLib

    ''' <summary>One point of a closed area: where it is, the segment that ends here and the block it was cut from.</summary>
    Public Structure UserPointNew
        ''' <summary>The segment's number; a segment shared by two areas has the same number in both.</summary>
        Public index As Integer
        Public pt As PointDouble
        ''' <summary>The key of the block in GraphicsBlockDataClass.BlockInfoDic; -1 for none.</summary>
        Public Tkey As Integer
        ''' <summary>The segment (a line or an arc) that ends here; Nothing on the first item.</summary>
        Public Obj As GraphicsBlock
    End Structure

    ''' <summary>
    ''' 闭合区域查找：SetData takes the blocks, cuts them where they cross, and finds the areas they close. GetAllClose
    ''' gives the smallest areas (the rooms of a plan), GetMaxCloseArea the outline of each group of joined blocks,
    ''' the largest first. Areas run counter-clockwise. Points closer than ComponentMath.IsSamePoint's tolerance are
    ''' one point; lines that end free are left out.
    ''' </summary>
    Partial Public Class CloseClassNew

        ''' <summary>A line or arc segment between two nodes. Arcs are kept as centre, radius, start angle and sweep (degrees, counter-clockwise positive).</summary>
        Private Class Piece
            Public IsArc As Boolean
            Public P0 As PointDouble
            Public P1 As PointDouble
            Public Center As PointDouble
            Public Radius As Double
            Public StartAng As Double
            Public Sweep As Double
            Public Tkey As Integer
            Public Index As Integer
            Public N0 As Integer
            Public N1 As Integer

            Public Function PointAt(ByVal t As Double) As PointDouble
                If Not IsArc Then Return New PointDouble(P0.X + (P1.X - P0.X) * t, P0.Y + (P1.Y - P0.Y) * t)
                Dim a As Double = (StartAng + Sweep * t) * Math.PI / 180
                Return New PointDouble(Center.X + Radius * Math.Cos(a), Center.Y + Radius * Math.Sin(a))
            End Function

            Public Function Length() As Double
                If IsArc Then Return Math.Abs(Sweep) * Math.PI / 180 * Radius
                Return Dist(P0, P1)
            End Function

            Public Function Part(ByVal t0 As Double, ByVal t1 As Double) As Piece
                Dim p As Piece = DirectCast(Me.MemberwiseClone(), Piece)
                p.P0 = PointAt(t0)
                p.P1 = PointAt(t1)
                If IsArc Then
                    p.StartAng = StartAng + Sweep * t0
                    p.Sweep = Sweep * (t1 - t0)
                End If
                Return p
            End Function

            Public Function Reversed() As Piece
                Dim p As Piece = DirectCast(Me.MemberwiseClone(), Piece)
                p.P0 = P1 : p.P1 = P0
                p.N0 = N1 : p.N1 = N0
                If IsArc Then
                    p.StartAng = StartAng + Sweep
                    p.Sweep = -Sweep
                End If
                Return p
            End Function

            ''' <summary>The parameter (0..1) of a point known to lie on the piece.</summary>
            Public Function ParamOf(ByVal pt As PointDouble) As Double
                If Not IsArc Then
                    Dim dx As Double = P1.X - P0.X, dy As Double = P1.Y - P0.Y
                    Dim l2 As Double = dx * dx + dy * dy
                    If l2 = 0 Then Return 0
                    Return ((pt.X - P0.X) * dx + (pt.Y - P0.Y) * dy) / l2
                End If
                Dim a As Double = Math.Atan2(pt.Y - Center.Y, pt.X - Center.X) * 180 / Math.PI
                Dim d As Double = a - StartAng
                If Sweep >= 0 Then
                    d = Norm360(d)
                    If d > Sweep + (360 - Sweep) / 2 Then d -= 360
                Else
                    d = -Norm360(-d)
                    If d < Sweep - (360 + Sweep) / 2 Then d += 360
                End If
                Return d / Sweep
            End Function

            ''' <summary>The block of the piece: a two-point polyline, or an arc counter-clockwise from its smaller angle.</summary>
            Public Function ToBlock() As GraphicsBlock
                If Not IsArc Then Return LayerObjectClass.ConstructGraphy(P0, P1)
                Dim c As PointDouble = Center
                If ComponentMath.IsPtDblNothing(c) Then ComponentMath.ConstructPointdouble(c)
                If Sweep >= 0 Then Return LayerObjectClass.ConstructGraphy(c, Radius, Norm360(StartAng), Norm360(StartAng) + Sweep)
                Return LayerObjectClass.ConstructGraphy(c, Radius, Norm360(StartAng + Sweep), Norm360(StartAng + Sweep) - Sweep)
            End Function

            ''' <summary>Direction (degrees) in which the piece leaves P0, taken a little way along it.</summary>
            Public Function LeaveAngle() As Double
                Dim t As Double = Math.Min(0.01, 1.0 / Math.Max(Length(), 1))
                Dim q As PointDouble = PointAt(t)
                Dim a As Double = Math.Atan2(q.Y - P0.Y, q.X - P0.X) * 180 / Math.PI
                Return Norm360(a)
            End Function

            ''' <summary>∮(x dy − y dx)/2 along the piece, so the sum over a loop is its signed area.</summary>
            Public Function AreaTerm() As Double
                If Not IsArc Then Return (P0.X * P1.Y - P1.X * P0.Y) / 2
                Dim t0 As Double = StartAng * Math.PI / 180, t1 As Double = (StartAng + Sweep) * Math.PI / 180
                Return (Radius * Radius * (t1 - t0) + Center.X * Radius * (Math.Sin(t1) - Math.Sin(t0)) - Center.Y * Radius * (Math.Cos(t1) - Math.Cos(t0))) / 2
            End Function
        End Class

        Private nodes As New List(Of PointDouble)
        Private edges As New List(Of Piece)
        Private innerLoops As New List(Of List(Of Piece))
        Private outerLoops As New List(Of List(Of Piece))
        Private blocks As Dictionary(Of Integer, BlockInfo)

        Private Shared Function Dist(ByVal a As PointDouble, ByVal b As PointDouble) As Double
            Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
        End Function

        Private Shared Function Norm360(ByVal a As Double) As Double
            a = a Mod 360
            If a < 0 Then a += 360
            Return a
        End Function

        ''' <summary>Takes the blocks under the keys given, cuts them where they meet and finds the closed areas.</summary>
        Public Sub SetData(ByVal Tkeylist As List(Of Integer), ByVal BlockInfoDic As Dictionary(Of Integer, BlockInfo))
            blocks = BlockInfoDic
            nodes.Clear() : edges.Clear() : innerLoops.Clear() : outerLoops.Clear()
            If Tkeylist Is Nothing OrElse BlockInfoDic Is Nothing Then Exit Sub
            Dim pieces As New List(Of Piece)
            For Each key As Integer In Tkeylist
                If Not BlockInfoDic.ContainsKey(key) Then Continue For
                AddPieces(BlockInfoDic(key).obj, key, pieces)
            Next
            Dim cuts(pieces.Count - 1) As List(Of Double)
            For i As Integer = 0 To pieces.Count - 1
                cuts(i) = New List(Of Double) From {0.0, 1.0}
            Next
            For i As Integer = 0 To pieces.Count - 1
                For j As Integer = i + 1 To pieces.Count - 1
                    For Each pt As PointDouble In Meet(pieces(i), pieces(j))
                        cuts(i).Add(pieces(i).ParamOf(pt))
                        cuts(j).Add(pieces(j).ParamOf(pt))
                    Next
                Next
            Next
            For i As Integer = 0 To pieces.Count - 1
                Dim ts As List(Of Double) = cuts(i).Where(Function(t) t >= 0 AndAlso t <= 1).Distinct().OrderBy(Function(t) t).ToList()
                Dim len As Double = pieces(i).Length()
                Dim from As Double = 0
                For k As Integer = 1 To ts.Count - 1
                    If (ts(k) - from) * len < 1 AndAlso k < ts.Count - 1 Then Continue For
                    If (ts(k) - from) * len >= 1 Then AddEdge(pieces(i).Part(from, ts(k)))
                    from = ts(k)
                Next
            Next
            PruneFreeEnds()
            TraceLoops()
        End Sub

        Private Shared Sub AddPieces(ByVal obj As GraphicsBlock, ByVal key As Integer, ByVal pieces As List(Of Piece))
            If obj Is Nothing Then Exit Sub
            If TypeOf obj Is UnionBlock Then
                For Each item As GraphicsBlock In CType(obj, UnionBlock).data
                    AddPieces(item, key, pieces)
                Next
            ElseIf TypeOf obj Is PolyLineBlock Then
                Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
                If ps Is Nothing Then Exit Sub
                For i As Integer = 0 To ps.Length - 2
                    If ComponentMath.IsSamePoint(ps(i), ps(i + 1)) Then Continue For
                    pieces.Add(New Piece With {.P0 = ps(i), .P1 = ps(i + 1), .Tkey = key})
                Next
            ElseIf TypeOf obj Is ArcBlock Then
                Dim arc As ArcBlock = CType(obj, ArcBlock)
                ' ArcBlock keeps its angles mirrored (see LayerObjectClass.ConstructGraphy): the arc runs
                ' counter-clockwise from 360 - EndAng to 360 - StartAng.
                Dim a0 As Double = 360 - arc.EndAng
                Dim sweep As Double = Norm360((360 - arc.StartAng) - a0)
                If sweep < 0.000001 Then sweep = 360
                Dim p As New Piece With {.IsArc = True, .Center = ComponentMath.GetOriginPtByMbr(arc.DblMbr),
                    .Radius = ComponentMath.GetRadiusByMbr(arc.DblMbr), .StartAng = a0, .Sweep = sweep, .Tkey = key}
                p.P0 = p.PointAt(0) : p.P1 = p.PointAt(1)
                pieces.Add(p)
            End If
        End Sub

        ''' <summary>The points where two pieces meet, ends included; where they overlap, the ends of the overlap.</summary>
        Private Shared Function Meet(ByVal a As Piece, ByVal b As Piece) As List(Of PointDouble)
            Dim cand As New List(Of PointDouble)
            If Not a.IsArc AndAlso Not b.IsArc Then
                Dim rx As Double = a.P1.X - a.P0.X, ry As Double = a.P1.Y - a.P0.Y
                Dim sx As Double = b.P1.X - b.P0.X, sy As Double = b.P1.Y - b.P0.Y
                Dim den As Double = rx * sy - ry * sx
                If Math.Abs(den) > 0.000000001 * Math.Sqrt((rx * rx + ry * ry) * (sx * sx + sy * sy)) Then
                    Dim t As Double = ((b.P0.X - a.P0.X) * sy - (b.P0.Y - a.P0.Y) * sx) / den
                    cand.Add(a.PointAt(t))
                End If
            ElseIf a.IsArc AndAlso b.IsArc Then
                Dim d As Double = Dist(a.Center, b.Center)
                If d > 0.000001 AndAlso d <= a.Radius + b.Radius + 1 AndAlso d >= Math.Abs(a.Radius - b.Radius) - 1 Then
                    Dim l As Double = (a.Radius * a.Radius - b.Radius * b.Radius + d * d) / (2 * d)
                    Dim h As Double = Math.Sqrt(Math.Max(0, a.Radius * a.Radius - l * l))
                    Dim ux As Double = (b.Center.X - a.Center.X) / d, uy As Double = (b.Center.Y - a.Center.Y) / d
                    Dim mx As Double = a.Center.X + ux * l, my As Double = a.Center.Y + uy * l
                    cand.Add(New PointDouble(mx - uy * h, my + ux * h))
                    If h > 0.000001 Then cand.Add(New PointDouble(mx + uy * h, my - ux * h))
                End If
            Else
                Dim ln As Piece = If(a.IsArc, b, a), arc As Piece = If(a.IsArc, a, b)
                Dim dx As Double = ln.P1.X - ln.P0.X, dy As Double = ln.P1.Y - ln.P0.Y
                Dim fx As Double = ln.P0.X - arc.Center.X, fy As Double = ln.P0.Y - arc.Center.Y
                Dim qa As Double = dx * dx + dy * dy, qb As Double = 2 * (fx * dx + fy * dy), qc As Double = fx * fx + fy * fy - arc.Radius * arc.Radius
                Dim disc As Double = qb * qb - 4 * qa * qc
                If qa > 0 Then
                    ' a line that touches the circle within the tolerance counts as touching it
                    Dim tm As Double = -qb / (2 * qa)
                    If disc < 0 AndAlso Dist(ln.PointAt(tm), arc.Center) >= arc.Radius - 1 Then disc = 0
                    If disc >= 0 Then
                        cand.Add(ln.PointAt((-qb - Math.Sqrt(disc)) / (2 * qa)))
                        If disc > 0 Then cand.Add(ln.PointAt((-qb + Math.Sqrt(disc)) / (2 * qa)))
                    End If
                End If
            End If
            ' ends lying on the other piece (joints, and the ends of overlapping parts)
            cand.Add(a.P0) : cand.Add(a.P1) : cand.Add(b.P0) : cand.Add(b.P1)
            Dim res As New List(Of PointDouble)
            For Each pt As PointDouble In cand
                If Not IsOn(a, pt) OrElse Not IsOn(b, pt) Then Continue For
                If res.Any(Function(q) ComponentMath.IsSamePoint(q, pt)) Then Continue For
                res.Add(pt)
            Next
            Return res
        End Function

        Private Shared Function IsOn(ByVal p As Piece, ByVal pt As PointDouble) As Boolean
            Dim t As Double = p.ParamOf(pt)
            Dim slack As Double = 1 / Math.Max(p.Length(), 1)
            If t < -slack OrElse t > 1 + slack Then Return False
            Return Dist(p.PointAt(Math.Min(1, Math.Max(0, t))), pt) <= 1
        End Function

        Private Function NodeOf(ByVal pt As PointDouble) As Integer
            For i As Integer = 0 To nodes.Count - 1
                If ComponentMath.IsSamePoint(nodes(i), pt) Then Return i
            Next
            nodes.Add(pt)
            Return nodes.Count - 1
        End Function

        Private Sub AddEdge(ByVal p As Piece)
            p.N0 = NodeOf(p.P0)
            p.N1 = NodeOf(p.P1)
            If p.N0 = p.N1 Then
                ' a whole circle: two halves, so the search has two nodes to walk between
                If p.IsArc Then
                    AddEdge(p.Part(0, 0.5))
                    AddEdge(p.Part(0.5, 1))
                End If
                Exit Sub
            End If
            p.P0 = nodes(p.N0) : p.P1 = nodes(p.N1)
            Dim mid As PointDouble = p.PointAt(0.5)
            For Each e As Piece In edges
                If ((e.N0 = p.N0 AndAlso e.N1 = p.N1) OrElse (e.N0 = p.N1 AndAlso e.N1 = p.N0)) AndAlso
                    e.IsArc = p.IsArc AndAlso ComponentMath.IsSamePoint(e.PointAt(0.5), mid) Then Exit Sub
            Next
            p.Index = edges.Count + 1
            edges.Add(p)
        End Sub

        ''' <summary>Drops the segments that end free, again and again, since no area runs along them.</summary>
        Private Sub PruneFreeEnds()
            Dim changed As Boolean = True
            While changed
                changed = False
                Dim degree(nodes.Count - 1) As Integer
                For Each e As Piece In edges
                    degree(e.N0) += 1 : degree(e.N1) += 1
                Next
                Dim before As Integer = edges.Count
                edges.RemoveAll(Function(e) degree(e.N0) < 2 OrElse degree(e.N1) < 2)
                changed = edges.Count <> before
            End While
        End Sub

        ''' <summary>
        ''' Walks every segment once in each direction, always turning as far left as it can, so each walk closes
        ''' one area: counter-clockwise round a smallest area, clockwise round the outline of a group of segments.
        ''' </summary>
        Private Sub TraceLoops()
            Dim outgoing As New Dictionary(Of Integer, List(Of Piece))
            For Each e As Piece In edges
                For Each h As Piece In {e, e.Reversed()}
                    If Not outgoing.ContainsKey(h.N0) Then outgoing(h.N0) = New List(Of Piece)
                    outgoing(h.N0).Add(h)
                Next
            Next
            For Each k As Integer In outgoing.Keys.ToList()
                outgoing(k) = outgoing(k).OrderBy(Function(h) h.LeaveAngle()).ToList()
            Next
            Dim used As New HashSet(Of String)
            For Each startNode As Integer In outgoing.Keys
                For Each first As Piece In outgoing(startNode)
                    If used.Contains(first.Index & ">" & first.N0) Then Continue For
                    Dim loopPieces As New List(Of Piece)
                    Dim h As Piece = first
                    Do
                        used.Add(h.Index & ">" & h.N0)
                        loopPieces.Add(h)
                        Dim around As List(Of Piece) = outgoing(h.N1)
                        Dim back As Integer = around.FindIndex(Function(x) x.Index = h.Index AndAlso x.N1 = h.N0)
                        h = around((back - 1 + around.Count) Mod around.Count)
                    Loop Until used.Contains(h.Index & ">" & h.N0) OrElse loopPieces.Count > edges.Count * 2
                    If h IsNot first Then Continue For
                    Dim area As Double = loopPieces.Sum(Function(p) p.AreaTerm())
                    If area > 0.5 Then
                        innerLoops.Add(loopPieces)
                    ElseIf area < -0.5 Then
                        loopPieces.Reverse()
                        outerLoops.Add(loopPieces.Select(Function(p) p.Reversed()).ToList())
                    End If
                Next
            Next
            outerLoops = outerLoops.OrderByDescending(Function(l) l.Sum(Function(p) p.AreaTerm())).ToList()
        End Sub

        Private Shared Function ToCollection(ByVal loopPieces As List(Of Piece)) As Collection
            Dim c As New Collection
            Dim first As New UserPointNew With {.pt = loopPieces(0).P0, .index = loopPieces(0).Index, .Tkey = loopPieces(0).Tkey}
            c.Add(first)
            For Each p As Piece In loopPieces
                c.Add(New UserPointNew With {.pt = p.P1, .index = p.Index, .Tkey = p.Tkey, .Obj = p.ToBlock()})
            Next
            Return c
        End Function

        ''' <summary>Every smallest closed area; Ps stays Nothing when there is none.</summary>
        Public Sub GetAllClose(ByRef Ps() As Collection)
            Ps = Nothing
            If innerLoops.Count = 0 Then Exit Sub
            Ps = innerLoops.Select(Function(l) ToCollection(l)).ToArray()
        End Sub

        ''' <summary>
        ''' The outline of each group of joined segments, the largest first (Ps), and the same outline walked the
        ''' other way round (RePs, entry for entry); both stay Nothing when nothing closes.
        ''' </summary>
        Public Sub GetMaxCloseArea(ByRef Ps() As Collection, ByRef RePs() As Collection)
            Ps = Nothing
            RePs = Nothing
            If outerLoops.Count = 0 Then Exit Sub
            Ps = outerLoops.Select(Function(l) ToCollection(l)).ToArray()
            RePs = outerLoops.Select(Function(l) ToCollection(Enumerable.Reverse(l).Select(Function(p) p.Reversed()).ToList())).ToArray()
        End Sub

        ''' <summary>The segments of an area (items 2 to Count) as one union; a line where an item has no segment.</summary>
        Public Sub UnionPsToUnion(ByVal Ps As Collection, ByRef Union As UnionBlock)
            Union = Nothing
            If Ps Is Nothing OrElse Ps.Count < 3 Then Exit Sub
            Dim objs As New List(Of GraphicsBlock)
            For i As Integer = 2 To Ps.Count
                Dim up As UserPointNew = CType(Ps(i), UserPointNew)
                If up.Obj IsNot Nothing Then
                    objs.Add(up.Obj)
                Else
                    objs.Add(LayerObjectClass.ConstructGraphy(CType(Ps(i - 1), UserPointNew).pt, up.pt))
                End If
            Next
            Union = CType(LayerObjectClass.ConstructGraphy(objs.ToArray()), UnionBlock)
        End Sub

        ''' <summary>
        ''' The area moved out (Intflag False) or in (Intflag True) by half the width of each segment's block plus
        ''' extendLen, in the form of the areas (Objs(1) the start, Objs(i).Obj the moved segment ending at Objs(i)).
        ''' Corners are where neighbouring moved segments meet. Ps is an area of this class (counter-clockwise); RePs
        ''' is not needed for that and may be Nothing.
        ''' </summary>
        Public Sub TransformIntOutClose(ByVal Ps As Collection, ByVal RePs As Collection, ByRef Objs As Collection, ByVal Intflag As Boolean, ByVal extendLen As Double)
            Objs = Nothing
            If Ps Is Nothing OrElse Ps.Count < 3 Then Exit Sub
            Dim moved As New List(Of Piece)
            For i As Integer = 2 To Ps.Count
                Dim up As UserPointNew = CType(Ps(i), UserPointNew)
                Dim p As Piece = FromBlock(up.Obj, CType(Ps(i - 1), UserPointNew).pt, up.pt)
                p.Tkey = up.Tkey : p.Index = up.index
                Dim d As Double = extendLen
                If blocks IsNot Nothing AndAlso blocks.ContainsKey(up.Tkey) Then d += blocks(up.Tkey).width / 2
                If Intflag Then d = -d
                ' counter-clockwise area: the outside is on the right of each segment
                If p.IsArc Then
                    p.Radius += If(p.Sweep > 0, d, -d)
                Else
                    Dim l As Double = Dist(p.P0, p.P1)
                    Dim nx As Double = (p.P1.Y - p.P0.Y) / l, ny As Double = -(p.P1.X - p.P0.X) / l
                    p.P0 = New PointDouble(p.P0.X + nx * d, p.P0.Y + ny * d)
                    p.P1 = New PointDouble(p.P1.X + nx * d, p.P1.Y + ny * d)
                End If
                moved.Add(p)
            Next
            Dim n As Integer = moved.Count
            Dim corners(n - 1) As PointDouble
            For i As Integer = 0 To n - 1
                corners(i) = Corner(moved(i), moved((i + 1) Mod n))
            Next
            Objs = New Collection
            Objs.Add(New UserPointNew With {.pt = corners(n - 1), .index = moved(0).Index, .Tkey = moved(0).Tkey})
            For i As Integer = 0 To n - 1
                Dim p As Piece = moved(i)
                Dim s As PointDouble = corners((i - 1 + n) Mod n), e As PointDouble = corners(i)
                If p.IsArc Then
                    Dim a0 As Double = Math.Atan2(s.Y - p.Center.Y, s.X - p.Center.X) * 180 / Math.PI
                    Dim a1 As Double = Math.Atan2(e.Y - p.Center.Y, e.X - p.Center.X) * 180 / Math.PI
                    p.StartAng = a0
                    p.Sweep = If(p.Sweep > 0, Norm360(a1 - a0), -Norm360(a0 - a1))
                End If
                p.P0 = s : p.P1 = e
                Objs.Add(New UserPointNew With {.pt = e, .index = p.Index, .Tkey = p.Tkey, .Obj = p.ToBlock()})
            Next
        End Sub

        Private Shared Function FromBlock(ByVal obj As GraphicsBlock, ByVal s As PointDouble, ByVal e As PointDouble) As Piece
            If TypeOf obj Is ArcBlock Then
                Dim tmp As New List(Of Piece)
                AddPieces(obj, 0, tmp)
                Dim arc As Piece = tmp(0)
                ' the block runs counter-clockwise; the segment may run either way
                If ComponentMath.IsSamePoint(arc.P0, e) AndAlso ComponentMath.IsSamePoint(arc.P1, s) Then arc = arc.Reversed()
                Return arc
            End If
            Return New Piece With {.P0 = s, .P1 = e}
        End Function

        ''' <summary>Where two neighbouring moved segments meet, nearest the end of the first; its end when they don't.</summary>
        Private Shared Function Corner(ByVal a As Piece, ByVal b As Piece) As PointDouble
            Dim cand As New List(Of PointDouble)
            If Not a.IsArc AndAlso Not b.IsArc Then
                Dim rx As Double = a.P1.X - a.P0.X, ry As Double = a.P1.Y - a.P0.Y
                Dim sx As Double = b.P1.X - b.P0.X, sy As Double = b.P1.Y - b.P0.Y
                Dim den As Double = rx * sy - ry * sx
                If Math.Abs(den) > 0.000000001 * Math.Sqrt((rx * rx + ry * ry) * (sx * sx + sy * sy)) Then
                    cand.Add(a.PointAt(((b.P0.X - a.P0.X) * sy - (b.P0.Y - a.P0.Y) * sx) / den))
                End If
            Else
                ' whole lines and circles, not only the segments
                Dim la As Piece = a, lb As Piece = b
                If a.IsArc Then la = Circle(a)
                If b.IsArc Then lb = Circle(b)
                Dim pts As List(Of PointDouble) = CircleMeet(la, lb)
                cand.AddRange(pts)
            End If
            If cand.Count = 0 Then Return a.P1
            Return cand.OrderBy(Function(p) Dist(p, a.P1)).First()
        End Function

        Private Shared Function Circle(ByVal p As Piece) As Piece
            Return New Piece With {.IsArc = True, .Center = p.Center, .Radius = p.Radius, .StartAng = 0, .Sweep = 360}
        End Function

        Private Shared Function CircleMeet(ByVal a As Piece, ByVal b As Piece) As List(Of PointDouble)
            Dim res As New List(Of PointDouble)
            If a.IsArc AndAlso b.IsArc Then
                Dim d As Double = Dist(a.Center, b.Center)
                If d < 0.000001 Then Return res
                Dim l As Double = (a.Radius * a.Radius - b.Radius * b.Radius + d * d) / (2 * d)
                Dim h As Double = Math.Sqrt(Math.Max(0, a.Radius * a.Radius - l * l))
                Dim ux As Double = (b.Center.X - a.Center.X) / d, uy As Double = (b.Center.Y - a.Center.Y) / d
                res.Add(New PointDouble(a.Center.X + ux * l - uy * h, a.Center.Y + uy * l + ux * h))
                res.Add(New PointDouble(a.Center.X + ux * l + uy * h, a.Center.Y + uy * l - ux * h))
                Return res
            End If
            Dim ln As Piece = If(a.IsArc, b, a), arc As Piece = If(a.IsArc, a, b)
            Dim dx As Double = ln.P1.X - ln.P0.X, dy As Double = ln.P1.Y - ln.P0.Y
            Dim fx As Double = ln.P0.X - arc.Center.X, fy As Double = ln.P0.Y - arc.Center.Y
            Dim qa As Double = dx * dx + dy * dy, qb As Double = 2 * (fx * dx + fy * dy), qc As Double = fx * fx + fy * fy - arc.Radius * arc.Radius
            If qa = 0 Then Return res
            Dim disc As Double = Math.Max(0, qb * qb - 4 * qa * qc)
            res.Add(ln.PointAt((-qb - Math.Sqrt(disc)) / (2 * qa)))
            res.Add(ln.PointAt((-qb + Math.Sqrt(disc)) / (2 * qa)))
            Return res
        End Function
    End Class
End Namespace
