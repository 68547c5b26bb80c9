''' <summary>
''' Boolean operations on solids drawn as flat polygons, by binary space partitioning: each solid's
''' polygons are cut by the other's planes and the pieces on the wanted side kept. Curved faces come
''' back as flat facets (an arc every 3 degrees at most). Lengths in millimetres.
''' </summary>
Friend Module CxCsg
	Private Const Eps As Double = 0.0001

	Friend Class Poly
		Friend Vertices As List(Of CxXYZ)
		Friend N As CxXYZ
		Friend W As Double

		Friend Sub New(vertices As List(Of CxXYZ), n As CxXYZ, w As Double)
			Me.Vertices = vertices
			Me.N = n
			Me.W = w
		End Sub

		Friend Shared Function Make(vertices As List(Of CxXYZ)) As Poly
			Dim n As CxXYZ = NewellNormal(vertices)
			If n.GetLength() < 0.000001 Then Return Nothing
			n = n.Normalize()
			Dim c As CxXYZ = vertices.Aggregate(CxXYZ.Zero, Function(a, b) a + b) / vertices.Count
			Return New Poly(vertices, n, n.DotProduct(c))
		End Function

		Friend Function Flipped() As Poly
			Dim v As New List(Of CxXYZ)(Vertices)
			v.Reverse()
			Return New Poly(v, -N, -W)
		End Function
	End Class

	''' <summary>Sorts a polygon against the plane n·x = w into the four lists.</summary>
	Private Sub SplitPoly(n As CxXYZ, w As Double, p As Poly, coFront As List(Of Poly), coBack As List(Of Poly), front As List(Of Poly), back As List(Of Poly))
		Const CO As Integer = 0, FR As Integer = 1, BK As Integer = 2, SP As Integer = 3
		Dim kind As Integer = 0
		Dim types As New List(Of Integer)
		For Each v In p.Vertices
			Dim t As Double = n.DotProduct(v) - w
			Dim ty As Integer = If(t < -Eps, BK, If(t > Eps, FR, CO))
			kind = kind Or ty
			types.Add(ty)
		Next
		Select Case kind
			Case CO
				If n.DotProduct(p.N) > 0 Then coFront.Add(p) Else coBack.Add(p)
			Case FR
				front.Add(p)
			Case BK
				back.Add(p)
			Case Else
				Dim f As New List(Of CxXYZ), b As New List(Of CxXYZ)
				Dim cnt As Integer = p.Vertices.Count
				For i As Integer = 0 To cnt - 1
					Dim j As Integer = (i + 1) Mod cnt
					Dim ti As Integer = types(i), tj As Integer = types(j)
					Dim vi As CxXYZ = p.Vertices(i), vj As CxXYZ = p.Vertices(j)
					If ti <> BK Then f.Add(vi)
					If ti <> FR Then b.Add(vi)
					If (ti Or tj) = SP Then
						Dim t As Double = (w - n.DotProduct(vi)) / n.DotProduct(vj - vi)
						Dim v As CxXYZ = vi + (vj - vi) * t
						f.Add(v)
						b.Add(v)
					End If
				Next
				If f.Count >= 3 Then front.Add(New Poly(f, p.N, p.W))
				If b.Count >= 3 Then back.Add(New Poly(b, p.N, p.W))
		End Select
	End Sub

	Friend Class Node
		Private _n As CxXYZ
		Private _w As Double
		Private _front As Node
		Private _back As Node
		Private _polys As New List(Of Poly)

		Friend Sub New(Optional polys As List(Of Poly) = Nothing)
			If polys IsNot Nothing Then Build(polys)
		End Sub

		Friend Sub Invert()
			For Each nd In AllNodes()
				nd._polys = nd._polys.Select(Function(p) p.Flipped()).ToList()
				If nd._n IsNot Nothing Then
					nd._n = -nd._n
					nd._w = -nd._w
				End If
				Dim t As Node = nd._front
				nd._front = nd._back
				nd._back = t
			Next
		End Sub

		Private Function AllNodes() As List(Of Node)
			Dim res As New List(Of Node)
			Dim st As New Stack(Of Node)
			st.Push(Me)
			While st.Count > 0
				Dim nd As Node = st.Pop()
				res.Add(nd)
				If nd._front IsNot Nothing Then st.Push(nd._front)
				If nd._back IsNot Nothing Then st.Push(nd._back)
			End While
			Return res
		End Function

		''' <summary>The parts of the polygons that lie outside this tree's solid.</summary>
		Friend Function ClipPolygons(polys As List(Of Poly)) As List(Of Poly)
			If _n Is Nothing Then Return New List(Of Poly)(polys)
			Dim front As New List(Of Poly), back As New List(Of Poly)
			For Each p In polys
				SplitPoly(_n, _w, p, front, back, front, back)
			Next
			If _front IsNot Nothing Then front = _front.ClipPolygons(front)
			If _back IsNot Nothing Then back = _back.ClipPolygons(back) Else back = New List(Of Poly)
			front.AddRange(back)
			Return front
		End Function

		Friend Sub ClipTo(other As Node)
			For Each nd In AllNodes()
				nd._polys = other.ClipPolygons(nd._polys)
			Next
		End Sub

		Friend Function AllPolygons() As List(Of Poly)
			Return AllNodes().SelectMany(Function(nd) nd._polys).ToList()
		End Function

		Friend Sub Build(polys As List(Of Poly))
			Dim work As New Stack(Of Tuple(Of Node, List(Of Poly)))
			work.Push(Tuple.Create(Me, polys))
			While work.Count > 0
				Dim item = work.Pop()
				Dim nd As Node = item.Item1
				If item.Item2.Count = 0 Then Continue While
				If nd._n Is Nothing Then
					nd._n = item.Item2(0).N
					nd._w = item.Item2(0).W
				End If
				Dim front As New List(Of Poly), back As New List(Of Poly)
				For Each p In item.Item2
					SplitPoly(nd._n, nd._w, p, nd._polys, nd._polys, front, back)
				Next
				If front.Count > 0 Then
					If nd._front Is Nothing Then nd._front = New Node()
					work.Push(Tuple.Create(nd._front, front))
				End If
				If back.Count > 0 Then
					If nd._back Is Nothing Then nd._back = New Node()
					work.Push(Tuple.Create(nd._back, back))
				End If
			End While
		End Sub
	End Class

	Friend Function Union(a As List(Of Poly), b As List(Of Poly)) As List(Of Poly)
		Dim na As New Node(a), nb As New Node(b)
		na.ClipTo(nb)
		nb.ClipTo(na)
		nb.Invert()
		nb.ClipTo(na)
		nb.Invert()
		na.Build(nb.AllPolygons())
		Return na.AllPolygons()
	End Function

	Friend Function Subtract(a As List(Of Poly), b As List(Of Poly)) As List(Of Poly)
		Dim na As New Node(a), nb As New Node(b)
		na.Invert()
		na.ClipTo(nb)
		nb.ClipTo(na)
		nb.Invert()
		nb.ClipTo(na)
		nb.Invert()
		na.Build(nb.AllPolygons())
		na.Invert()
		Return na.AllPolygons()
	End Function

	Friend Function Intersect(a As List(Of Poly), b As List(Of Poly)) As List(Of Poly)
		Dim na As New Node(a), nb As New Node(b)
		na.Invert()
		nb.ClipTo(na)
		nb.Invert()
		na.ClipTo(nb)
		nb.ClipTo(na)
		na.Build(nb.AllPolygons())
		na.Invert()
		Return na.AllPolygons()
	End Function

	''' <summary>The solid's faces as convex polygons, normals outward.</summary>
	Friend Function ToPolys(solid As CxSolid) As List(Of Poly)
		Dim res As New List(Of Poly)
		For Each f In solid.Faces
			For Each o In f.Outlines
				Dim rings As List(Of List(Of CxXYZ)) = o.ToPolygons()
				If TypeOf o Is CxPlanarOutline Then
					For Each tri In Triangulate(DirectCast(o, CxPlanarOutline).Plane, rings)
						Dim p As Poly = Poly.Make(tri)
						If p IsNot Nothing Then res.Add(p)
					Next
				Else
					For Each r In rings
						Dim p As Poly = Poly.Make(r)
						If p IsNot Nothing Then res.Add(p)
					Next
				End If
			Next
		Next
		Return res
	End Function

	''' <summary>
	''' Planar faces again from polygons: polygons of one plane are joined along their common edges.
	''' </summary>
	Friend Function ToSolid(polys As List(Of Poly)) As CxSolid
		If polys.Count = 0 Then Return Nothing
		Dim groups As New List(Of List(Of Poly))
		For Each p In polys
			Dim g = groups.FirstOrDefault(Function(x) x(0).N.DotProduct(p.N) > 1 - 0.0000001 AndAlso Math.Abs(x(0).W - p.W) < 0.001)
			If g Is Nothing Then groups.Add(New List(Of Poly) From {p}) Else g.Add(p)
		Next
		Dim faces As New List(Of CxFace)
		For Each g In groups
			Dim pfs As New List(Of CxPlanarFace)
			For Each p In g
				Dim lines As New List(Of CxCurve)
				For i As Integer = 0 To p.Vertices.Count - 1
					Dim a As CxXYZ = p.Vertices(i), b As CxXYZ = p.Vertices((i + 1) Mod p.Vertices.Count)
					If a.CalcDistance(b) > 0.000001 Then lines.Add(New CxLine(a, b))
				Next
				If lines.Count < 3 Then Continue For
				Dim pf As CxPlanarFace = CxPlanarFace.Create(lines, Nothing, g(0).N)
				If pf IsNot Nothing Then pfs.Add(pf)
			Next
			If pfs.Count = 1 Then
				faces.Add(pfs(0))
			ElseIf pfs.Count > 1 Then
				faces.AddRange(CxPlanarFace.MergeCoplanar(pfs))
			End If
		Next
		If faces.Count = 0 Then Return Nothing
		Return CxSolid.CreateByNoCheck(faces)
	End Function

	''' <summary>
	''' Triangles of a flat region given as its outer ring and hole rings: the holes are bridged into
	''' the outer ring, then ears are cut off. A convex ring without holes stays whole.
	''' </summary>
	Friend Function Triangulate(pl As CxPlane, rings As List(Of List(Of CxXYZ))) As List(Of List(Of CxXYZ))
		Dim res As New List(Of List(Of CxXYZ))
		Dim to2 = Function(r As List(Of CxXYZ)) r.Select(Function(p) pl.To2D(p)).ToList()
		Dim area2 = Function(r As List(Of Double())) As Double
						Dim s As Double = 0
						For i As Integer = 0 To r.Count - 1
							Dim a = r(i), b = r((i + 1) Mod r.Count)
							s += a(0) * b(1) - b(0) * a(1)
						Next
						Return s / 2
					End Function
		Dim outer As List(Of CxXYZ) = rings(0)
		Dim o2 As List(Of Double()) = to2(outer)
		If area2(o2) < 0 Then
			outer = Enumerable.Reverse(outer).ToList()
			o2 = to2(outer)
		End If
		If rings.Count = 1 AndAlso IsConvex(o2) Then
			res.Add(outer)
			Return res
		End If
		' One ring of (3D point, 2D point) pairs, holes joined in by a bridge there and back.
		Dim ring As New List(Of Tuple(Of CxXYZ, Double()))
		For i As Integer = 0 To outer.Count - 1
			ring.Add(Tuple.Create(outer(i), o2(i)))
		Next
		Dim holes As New List(Of List(Of Tuple(Of CxXYZ, Double())))
		For Each h In rings.Skip(1)
			Dim h2 As List(Of Double()) = to2(h)
			Dim hh As List(Of CxXYZ) = h
			If area2(h2) > 0 Then
				hh = Enumerable.Reverse(h).ToList()
				h2 = to2(hh)
			End If
			holes.Add(Enumerable.Range(0, hh.Count).Select(Function(k) Tuple.Create(hh(k), h2(k))).ToList())
		Next
		For Each h In holes.OrderByDescending(Function(x) x.Max(Function(t) t.Item2(0)))
			Dim mi As Integer = 0
			For k As Integer = 1 To h.Count - 1
				If h(k).Item2(0) > h(mi).Item2(0) Then mi = k
			Next
			Dim m As Double() = h(mi).Item2
			' The nearest ring vertex that the hole's rightmost vertex sees without crossing an edge.
			Dim others = holes.Where(Function(x) x IsNot h).ToList()
			Dim best As Integer = -1
			For Each idx In Enumerable.Range(0, ring.Count).OrderBy(Function(k) (ring(k).Item2(0) - m(0)) ^ 2 + (ring(k).Item2(1) - m(1)) ^ 2)
				Dim q As Double() = ring(idx).Item2
				If Not CrossesAny(m, q, ring.Select(Function(t) t.Item2).ToList()) AndAlso
					Not others.Any(Function(x) CrossesAny(m, q, x.Select(Function(t) t.Item2).ToList())) AndAlso
					Not CrossesAny(m, q, h.Select(Function(t) t.Item2).ToList()) Then
					best = idx
					Exit For
				End If
			Next
			If best < 0 Then best = 0
			Dim ins As New List(Of Tuple(Of CxXYZ, Double()))
			For k As Integer = 0 To h.Count
				ins.Add(h((mi + k) Mod h.Count))
			Next
			ins.Add(ring(best))
			ring.InsertRange(best + 1, ins)
		Next
		' Ear cutting.
		Dim guard As Integer = ring.Count * ring.Count + 10
		While ring.Count > 3 AndAlso guard > 0
			guard -= 1
			Dim cut As Boolean = False
			For i As Integer = 0 To ring.Count - 1
				Dim a = ring((i + ring.Count - 1) Mod ring.Count), b = ring(i), c = ring((i + 1) Mod ring.Count)
				Dim cr As Double = Cross(a.Item2, b.Item2, c.Item2)
				If cr <= 0.0000001 Then Continue For
				Dim blocked As Boolean = False
				For k As Integer = 0 To ring.Count - 1
					Dim p = ring(k)
					If p Is a OrElse p Is b OrElse p Is c Then Continue For
					If SamePt(p.Item2, a.Item2) OrElse SamePt(p.Item2, b.Item2) OrElse SamePt(p.Item2, c.Item2) Then Continue For
					If InTriangle(p.Item2, a.Item2, b.Item2, c.Item2) Then blocked = True : Exit For
				Next
				If blocked Then Continue For
				res.Add(New List(Of CxXYZ) From {a.Item1, b.Item1, c.Item1})
				ring.RemoveAt(i)
				cut = True
				Exit For
			Next
			If Not cut Then
				' Only flat or doubled corners are left; drop one.
				Dim worst As Integer = 0
				For i As Integer = 0 To ring.Count - 1
					Dim a = ring((i + ring.Count - 1) Mod ring.Count), b = ring(i), c = ring((i + 1) Mod ring.Count)
					If Math.Abs(Cross(a.Item2, b.Item2, c.Item2)) < 0.0000001 Then worst = i : Exit For
				Next
				ring.RemoveAt(worst)
			End If
		End While
		If ring.Count = 3 AndAlso Cross(ring(0).Item2, ring(1).Item2, ring(2).Item2) > 0.0000001 Then
			res.Add(ring.Select(Function(t) t.Item1).ToList())
		End If
		Return res
	End Function

	Private Function Cross(a As Double(), b As Double(), c As Double()) As Double
		Return (b(0) - a(0)) * (c(1) - a(1)) - (b(1) - a(1)) * (c(0) - a(0))
	End Function

	Private Function SamePt(a As Double(), b As Double()) As Boolean
		Return Math.Abs(a(0) - b(0)) < 0.000001 AndAlso Math.Abs(a(1) - b(1)) < 0.000001
	End Function

	Private Function InTriangle(p As Double(), a As Double(), b As Double(), c As Double()) As Boolean
		Return Cross(a, b, p) >= -0.0000001 AndAlso Cross(b, c, p) >= -0.0000001 AndAlso Cross(c, a, p) >= -0.0000001
	End Function

	Private Function IsConvex(r As List(Of Double())) As Boolean
		For i As Integer = 0 To r.Count - 1
			If Cross(r(i), r((i + 1) Mod r.Count), r((i + 2) Mod r.Count)) < -0.0000001 Then Return False
		Next
		Return True
	End Function

	''' <summary>Does segment pq cross an edge of the ring (touching at p or q does not count)?</summary>
	Private Function CrossesAny(p As Double(), q As Double(), ring As List(Of Double())) As Boolean
		For i As Integer = 0 To ring.Count - 1
			Dim a As Double() = ring(i), b As Double() = ring((i + 1) Mod ring.Count)
			If SamePt(a, p) OrElse SamePt(b, p) OrElse SamePt(a, q) OrElse SamePt(b, q) Then Continue For
			Dim d1 As Double = Cross(p, q, a), d2 As Double = Cross(p, q, b)
			Dim d3 As Double = Cross(a, b, p), d4 As Double = Cross(a, b, q)
			If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' The overlap of two outlines of one plane: both are pushed out into thin slabs, the slabs
	''' intersected, and the faces of the result lying on the plane kept.
	''' </summary>
	Friend Function OverlapPlanar(a As CxPlanarOutline, b As CxPlanarOutline) As List(Of CxOutline)
		Dim res As New List(Of CxOutline)
		Dim n As CxXYZ = a.Plane.Normal
		Dim sa As CxSolid = CxSolid.CreateByFaceAndDirect(CxPlanarFace.FromOutlines({a}), n * 10)
		Dim bb As CxOutline = If(b.Plane.Normal.DotProduct(n) < 0, b.Reversed(), b)
		Dim sb As CxSolid = CxSolid.CreateByFaceAndDirect(CxPlanarFace.FromOutlines({bb}), n * 10)
		If sa Is Nothing OrElse sb Is Nothing Then Return res
		Dim common As CxSolid = sa.Intersect(sb)
		If common Is Nothing Then Return res
		For Each f In common.Faces
			Dim pf As CxPlanarFace = TryCast(f, CxPlanarFace)
			If pf Is Nothing Then Continue For
			' The slab's bottom faces lie on the plane and face away from n.
			If pf.Plane.Normal.DotProduct(n) < -0.999 AndAlso Math.Abs(a.Plane.SignedDistance(pf.Plane.Origin)) < CxMath.PointTolerance Then
				For Each o In pf.Outlines
					res.Add(o.Reversed())
				Next
			End If
		Next
		Return res
	End Function
End Module
