''' <summary>
''' 平面: outlines of one plane. The outer loops run counterclockwise about Plane.Normal, which points
''' out of the solid.
''' </summary>
Public Class CxPlanarFace
	Inherits CxFace

	Private Sub New(list As List(Of CxOutline))
		MyBase.New(list)
	End Sub

	Friend Shared Function FromOutlines(list As IEnumerable(Of CxOutline)) As CxPlanarFace
		Return New CxPlanarFace(list.ToList())
	End Function

	Public ReadOnly Property Plane As CxPlane
		Get
			Return DirectCast(Outlines(0), CxPlanarOutline).Plane
		End Get
	End Property

	''' <summary>
	''' 由轮廓创建平面: listCurve is the outer loop (curves joined end to start; if they are not, they
	''' are put in order), holes the inner loops. Without a normal the loop's own turning sense gives it.
	''' Nothing when the curves don't close into one flat loop (within 0.38).
	''' </summary>
	Public Shared Function Create(listCurve As List(Of CxCurve), holes As List(Of List(Of CxCurve)), normal As CxXYZ) As CxPlanarFace
		Dim outer As List(Of CxCurve) = ClosedLoop(listCurve)
		If outer Is Nothing Then Return Nothing
		Dim pts As List(Of CxXYZ) = LoopPoints(outer)
		Dim n As CxXYZ = If(normal, NewellNormal(pts))
		If n.IsZero() Then Return Nothing
		Dim pl As New CxPlane(outer(0).Starxyz, n)
		Dim hs As New List(Of List(Of CxCurve))
		If holes IsNot Nothing Then
			For Each h In holes
				Dim hl As List(Of CxCurve) = ClosedLoop(h)
				If hl Is Nothing Then Return Nothing
				pts.AddRange(LoopPoints(hl))
				hs.Add(If(SignedArea(pl, hl) > 0, ReverseLoop(hl), hl))
			Next
		End If
		If pts.Any(Function(p) pl.GetProjectDistance(p) > CxMath.PointTolerance) Then Return Nothing
		If SignedArea(pl, outer) < 0 Then outer = ReverseLoop(outer)
		Return New CxPlanarFace(New List(Of CxOutline) From {New CxPlanarOutline(pl, outer, hs)})
	End Function

	''' <summary>
	''' 由点创建平面: the polygon through the points in order, closed back to the first.
	''' </summary>
	Public Shared Function Create(pts As List(Of CxXYZ)) As CxPlanarFace
		If pts Is Nothing OrElse pts.Count < 3 Then Return Nothing
		Dim lines As New List(Of CxCurve)
		For i As Integer = 0 To pts.Count - 1
			lines.Add(New CxLine(pts(i), pts((i + 1) Mod pts.Count)))
		Next
		Return Create(lines, Nothing, Nothing)
	End Function

	''' <summary>The loop as given when it is joined end to start, else its curves put in order.</summary>
	Private Shared Function ClosedLoop(curves As List(Of CxCurve)) As List(Of CxCurve)
		If curves Is Nothing OrElse curves.Count = 0 Then Return Nothing
		Dim joined As Boolean = True
		For i As Integer = 0 To curves.Count - 1
			If Not curves(i).Endxyz.IsSameXyz(curves((i + 1) Mod curves.Count).Starxyz, CxMath.PointTolerance) Then joined = False
		Next
		If joined Then Return New List(Of CxCurve)(curves)
		Dim loops As List(Of List(Of CxCurve)) = ChainLoops(curves)
		If loops Is Nothing OrElse loops.Count <> 1 Then Return Nothing
		Return loops(0)
	End Function

	''' <summary>
	''' 由无序曲线创建平面: the curves are joined in any order and direction; with several loops the
	''' largest is the outline and the others its holes.
	''' </summary>
	Public Shared Function CreateByUnordered(listCurve As List(Of CxCurve)) As CxPlanarFace
		If listCurve Is Nothing OrElse listCurve.Count = 0 Then Return Nothing
		Dim loops As List(Of List(Of CxCurve)) = ChainLoops(listCurve)
		If loops Is Nothing Then Return Nothing
		If loops.Count = 1 Then Return Create(loops(0), Nothing, Nothing)
		Dim n As CxXYZ = NewellNormal(LoopPoints(loops(0)))
		Dim pl As New CxPlane(loops(0)(0).Starxyz, n)
		Dim ordered = loops.OrderByDescending(Function(l) Math.Abs(SignedArea(pl, l))).ToList()
		Return Create(ordered(0), ordered.Skip(1).ToList(), Nothing)
	End Function

	''' <summary>
	''' 完全包含: the other face lies in this plane and wholly on this face (its edges may touch this
	''' face's edges), with none of this face's holes inside it.
	''' </summary>
	Public Function IsFullContain(face As CxPlanarFace) As Boolean
		If face Is Nothing OrElse Not Plane.IsSame(face.Plane, False) Then Return False
		For Each o In face.Outlines
			For Each c In o.LoopList
				For Each p In LoopPoints({c}, 0.05).Concat({c.Evaluate(0.5)})
					If Not IsVisible(p, True) Then Return False
				Next
			Next
		Next
		For Each o In Outlines
			For Each h In o.HoleList
				Dim c As CxCurve = h(0)
				Dim m As CxXYZ = c.Evaluate(0.5)
				' Holes run clockwise, so the hole lies to the right of its edge.
				Dim inHole As CxXYZ = m + c.ComputeDerivatives(m).CrossProduct(Plane.Normal).Normalize() * (CxMath.PointTolerance * 3)
				If face.IsVisible(inHole, False) Then Return False
			Next
		Next
		Return True
	End Function

	''' <summary>
	''' Joins faces of one plane and normal: edges that two faces share drop out and what is left is
	''' joined into loops again. The faces come back unchanged when their edges don't close.
	''' </summary>
	Friend Shared Function MergeCoplanar(faces As List(Of CxPlanarFace)) As List(Of CxFace)
		Dim pl As CxPlane = faces(0).Plane
		Dim edges As New List(Of CxCurve)
		For Each f In faces
			For Each lp In f.CurveLoops
				edges.AddRange(lp)
			Next
		Next
		edges = SplitAtEnds(edges)
		Dim keep As New List(Of CxCurve)
		Dim used(edges.Count - 1) As Boolean
		For i As Integer = 0 To edges.Count - 1
			If used(i) Then Continue For
			Dim twin As Integer = -1
			For j As Integer = i + 1 To edges.Count - 1
				If Not used(j) AndAlso edges(i).Starxyz.IsSameXyz(edges(j).Endxyz, CxMath.PointTolerance) AndAlso
					edges(i).Endxyz.IsSameXyz(edges(j).Starxyz, CxMath.PointTolerance) AndAlso
					edges(i).IsOnCurve(edges(j).Evaluate(0.5), True) Then
					twin = j
					Exit For
				End If
			Next
			If twin >= 0 Then
				used(twin) = True
			Else
				keep.Add(edges(i))
			End If
		Next
		Dim loops As List(Of List(Of CxCurve)) = ChainLoops(keep)
		If loops Is Nothing OrElse loops.Count = 0 Then Return faces.Cast(Of CxFace)().ToList()
		Dim outers As New List(Of List(Of CxCurve))
		Dim holes As New List(Of List(Of CxCurve))
		For Each lp In loops
			Dim lpm As List(Of CxCurve) = CleanLoop(lp)
			If SignedArea(pl, lpm) > 0 Then outers.Add(lpm) Else holes.Add(lpm)
		Next
		Dim res As New List(Of CxFace)
		Dim owned(holes.Count - 1) As Boolean
		For Each o In outers.OrderBy(Function(l) SignedArea(pl, l))
			Dim bare As New CxPlanarOutline(pl, o, Nothing)
			Dim mine As New List(Of List(Of CxCurve))
			For k As Integer = 0 To holes.Count - 1
				If Not owned(k) AndAlso bare.IsVisible(holes(k)(0).Evaluate(0.5), True) AndAlso bare.IsVisible(holes(k)(0).Starxyz, True) Then
					owned(k) = True
					mine.Add(holes(k))
				End If
			Next
			res.Add(New CxPlanarFace(New List(Of CxOutline) From {New CxPlanarOutline(pl, o, mine)}))
		Next
		Return res
	End Function

	''' <summary>Each curve cut where an end of another curve lies on it.</summary>
	Private Shared Function SplitAtEnds(curves As List(Of CxCurve)) As List(Of CxCurve)
		Dim ends As List(Of CxXYZ) = curves.SelectMany(Function(c) {c.Starxyz, c.Endxyz}).ToList()
		Dim res As New List(Of CxCurve)
		For Each c In curves
			Dim ts As New List(Of Double)
			For Each p In ends
				If p.IsSameXyz(c.Starxyz, CxMath.PointTolerance) OrElse p.IsSameXyz(c.Endxyz, CxMath.PointTolerance) Then Continue For
				If c.GetProjectDistance(p) <= CxMath.PointTolerance AndAlso IsWithin(c, p) Then ts.Add(CxSolidMath.ParamOf(c, p))
			Next
			ts = ts.Where(Function(t) t > 0 AndAlso t < 1).Distinct().OrderBy(Function(t) t).ToList()
			Dim prev As Double = 0
			For Each t In ts.Concat({1.0})
				If t - prev > 0.0000001 Then res.Add(If(prev = 0 AndAlso t = 1, c, CxSolidMath.GetCurveByTwoParam(c, prev, t)))
				prev = t
			Next
		Next
		Return res
	End Function

	''' <summary>Lines running on in one direction, and arcs of one circle, joined (across the loop's start too).</summary>
	Private Shared Function CleanLoop(lp As List(Of CxCurve)) As List(Of CxCurve)
		Dim m As List(Of CxCurve) = CxSolidMath.MergeSameCurve(lp, CxMath.PointTolerance)
		If m.Count > 1 Then
			Dim wrap As List(Of CxCurve) = CxSolidMath.MergeSameCurve(New List(Of CxCurve) From {m(m.Count - 1), m(0)}, CxMath.PointTolerance)
			If wrap.Count = 1 Then
				m(0) = wrap(0)
				m.RemoveAt(m.Count - 1)
			End If
		End If
		Return m
	End Function

	Public Overrides Function CreateTransformed(ts As CxTransform) As CxFace
		Return New CxPlanarFace(Outlines.Select(Function(o) o.CreateTransformed(ts)).ToList())
	End Function

	Public Overrides Function GetExtendFace(extenLen As Double) As CxFace
		Return New CxPlanarFace(Outlines.Select(Function(o) o.GetExtendOutline(extenLen)).ToList())
	End Function

	Public Overrides Function GetMinDistByXYZ(outpt As CxXYZ) As Double
		Return Outlines.Min(Function(o) o.GetMinDistByXYZ(outpt))
	End Function

	Public Overrides Function Intersect(pFace As CxFace) As List(Of CxCurve)
		Dim res As New List(Of CxCurve)
		For Each o1 In Outlines
			For Each o2 In pFace.Outlines
				res.AddRange(o1.Intersect(o2))
			Next
		Next
		Return res
	End Function

	Public Overrides Function Intersect(curve As CxCurve, Optional isExpend As Boolean = True) As List(Of CxXYZ)
		Dim res As New List(Of CxXYZ)
		For Each o In Outlines
			res.AddRange(o.Intersect(curve, isExpend))
		Next
		Return res
	End Function

	Public Overrides Function IsEqualFace(pFace As CxFace) As Boolean
		Return IsSameFace(pFace) AndAlso ComputeNormal().IsSameVector(pFace.ComputeNormal())
	End Function

	Public Overrides Function IsIntersect(outline As CxFace) As Boolean
		Return Intersect(outline).Count > 0 OrElse Overlap(outline).Count > 0
	End Function

	Public Overrides Function IsSameFace(pFace As CxFace) As Boolean
		If Not TypeOf pFace Is CxPlanarFace OrElse pFace.Outlines.Count <> Outlines.Count Then Return False
		Return Outlines.All(Function(o) pFace.Outlines.Any(Function(o2) o.IsSameOutline(o2)))
	End Function

	Public Overrides Function IsSimilaryFace(pFace As CxFace) As Boolean
		Return SurFace.IsSame(pFace.SurFace, False)
	End Function

	''' <summary>The whole curve lies on the face; without isOnEdge it must not run along an edge.</summary>
	Public Overrides Function IsVisible(outCurve As CxCurve, Optional isOnEdge As Boolean = False) As Boolean
		Dim pieces As List(Of CxCurve) = Overlap(outCurve, False).OnlineCurveList
		If Math.Abs(pieces.Sum(Function(c) c.CalcDistance()) - outCurve.CalcDistance()) > CxMath.PointTolerance Then Return False
		Return isOnEdge OrElse IsVisible(outCurve.Evaluate(0.5), False)
	End Function

	Public Overrides Function IsVisible(Outxyz As CxXYZ, Optional isOnEdge As Boolean = False) As Boolean
		Return Outlines.Any(Function(o) o.IsVisible(Outxyz, isOnEdge))
	End Function

	Public Overrides Function Overlap(curve As CxCurve, Optional isExpend As Boolean = True) As OutlineCurveOverlapResult
		Dim res As New List(Of CxCurve)
		For Each o In Outlines
			res.AddRange(o.Overlap(curve, isExpend).OnlineCurveList)
		Next
		Return New OutlineCurveOverlapResult(res)
	End Function

	Public Overrides Function Overlap(pFace As CxFace, Optional IsReverse As Boolean = False, Optional isUnionLine As Boolean = True) As List(Of CxFace)
		Dim res As New List(Of CxFace)
		For Each o1 In Outlines
			For Each o2 In pFace.Outlines
				For Each o In o1.Overlap(o2, IsReverse, isUnionLine)
					res.Add(New CxPlanarFace(New List(Of CxOutline) From {o}))
				Next
			Next
		Next
		Return res
	End Function

	Public Overrides Function Reversed() As CxFace
		Return New CxPlanarFace(Outlines.Select(Function(o) o.Reversed()).ToList())
	End Function
End Class
