''' <summary>
''' 平面轮廓: a region of a plane bounded by an outer loop (counterclockwise about the plane's normal)
''' and holes (clockwise).
''' </summary>
Friend Class CxPlanarOutline
	Inherits CxOutline
	Private ReadOnly _plane As CxPlane
	Private ReadOnly _loop As List(Of CxCurve)
	Private ReadOnly _holes As List(Of List(Of CxCurve))
	Private _poly As List(Of Double())
	Private _holePolys As List(Of List(Of Double()))

	Friend Sub New(plane As CxPlane, loopCurves As List(Of CxCurve), holes As List(Of List(Of CxCurve)))
		_plane = plane
		_loop = loopCurves
		_holes = If(holes, New List(Of List(Of CxCurve)))
	End Sub

	Friend ReadOnly Property Plane As CxPlane
		Get
			Return _plane
		End Get
	End Property
	Public Overrides ReadOnly Property LoopList As List(Of CxCurve)
		Get
			Return _loop
		End Get
	End Property
	Public Overrides ReadOnly Property HoleList As List(Of List(Of CxCurve))
		Get
			Return _holes
		End Get
	End Property
	Public Overrides ReadOnly Property Surface As CxSurface
		Get
			Return _plane
		End Get
	End Property

	Public Overrides ReadOnly Property Area As Double
		Get
			Dim a As Double = SignedArea(_plane, _loop)
			For Each h In _holes
				a += SignedArea(_plane, h)
			Next
			Return a
		End Get
	End Property

	Private Iterator Function AllLoops() As IEnumerable(Of List(Of CxCurve))
		Yield _loop
		For Each h In _holes
			Yield h
		Next
	End Function

	Public Overrides Function ComputeNormal(pt As CxXYZ) As CxXYZ
		Return _plane.Normal
	End Function

	Public Overrides Function GetProjectPt(pt As CxXYZ) As CxXYZ
		Return _plane.GetProjectPt(pt)
	End Function

	Public Overrides Function CreateTransformed(ts As CxTransform) As CxOutline
		Return New CxPlanarOutline(_plane.CreateTransformed(ts), TransformLoop(_loop, ts), _holes.Select(Function(h) TransformLoop(h, ts)).ToList())
	End Function

	Public Overrides Function Reversed() As CxOutline
		Dim pl As New CxPlane(_plane.Origin, _plane.XAxis, _plane.YAxis * (-1))
		Return New CxPlanarOutline(pl, ReverseLoop(_loop), _holes.Select(Function(h) ReverseLoop(h)).ToList())
	End Function

	Public Overrides Function IsVisible(outxyz As CxXYZ, isOnEdge As Boolean) As Boolean
		If _plane.GetProjectDistance(outxyz) > CxMath.PointTolerance Then Return False
		For Each lp In AllLoops()
			If OnLoop(lp, outxyz) Then Return isOnEdge
		Next
		If _poly Is Nothing Then
			_poly = ToPolygon2D(_plane, _loop)
			_holePolys = _holes.Select(Function(h) ToPolygon2D(_plane, h)).ToList()
		End If
		Dim uv As Double() = _plane.To2D(outxyz)
		If Not InsidePolygon2D(_poly, uv(0), uv(1)) Then Return False
		For Each hp In _holePolys
			If InsidePolygon2D(hp, uv(0), uv(1)) Then Return False
		Next
		Return True
	End Function

	''' <summary>A curve whose ends and middle lie on the plane.</summary>
	Private Function IsInPlane(curve As CxCurve) As Boolean
		Return _plane.GetProjectDistance(curve.Starxyz) <= CxMath.PointTolerance AndAlso
			_plane.GetProjectDistance(curve.Endxyz) <= CxMath.PointTolerance AndAlso
			_plane.GetProjectDistance(curve.Evaluate(0.5)) <= CxMath.PointTolerance
	End Function

	''' <summary>The curve as its whole line (long enough to cross the outline) or whole circle.</summary>
	Private Function Expanded(curve As CxCurve) As CxCurve
		If TypeOf curve Is CxArc Then
			Dim a As CxArc = DirectCast(curve, CxArc)
			Return New CxArc(a.Orig, a.Radius, a.StarAngle, a.StarAngle + 360, a.Plane)
		End If
		Dim b As CxBoundingBox = CxBoundingBox.Union(New CxBoundingBox() {CxBoundingBox.CreateByXyzs(BoundPoints()), curve.Box})
		Dim reach As Double = b.Max.CalcDistance(b.Min) + 1
		Dim d As CxXYZ = (curve.Endxyz - curve.Starxyz).Normalize()
		Dim mid As CxXYZ = curve.Starxyz
		Return New CxLine(mid - d * reach, mid + d * reach)
	End Function

	''' <summary>
	''' The parameter spans of a curve lying in the plane that lie on the outline (inside or along
	''' its edges), merged and in order.
	''' </summary>
	Friend Function InsideSpans(curve As CxCurve) As List(Of Double())
		Dim ts As New List(Of Double) From {0, 1}
		For Each lp In AllLoops()
			For Each lc In lp
				For Each p In curve.Intersect(lc, False, True)
					ts.Add(CxSolidMath.ParamOf(curve, p))
				Next
				' Edges running along the curve meet it nowhere; their ends split it instead.
				For Each p In New CxXYZ() {lc.Starxyz, lc.Endxyz}
					If curve.GetProjectDistance(p) <= CxMath.PointTolerance Then ts.Add(CxSolidMath.ParamOf(curve, p))
				Next
			Next
		Next
		Dim tol As Double = CxMath.PointTolerance / Math.Max(curve.CalcDistance(), CxMath.PointTolerance)
		Dim sorted As List(Of Double) = ts.Where(Function(t) t >= 0 AndAlso t <= 1).OrderBy(Function(t) t).ToList()
		Dim spans As New List(Of Double())
		For i As Integer = 0 To sorted.Count - 2
			Dim a As Double = sorted(i), b As Double = sorted(i + 1)
			If b - a <= tol / 4 Then Continue For
			Dim mid As CxXYZ = CxSolidMath.GetCurveByTwoParam(curve, a, b).Evaluate(0.5)
			If Not IsVisible(mid, True) Then Continue For
			If spans.Count > 0 AndAlso Math.Abs(spans(spans.Count - 1)(1) - a) <= tol / 4 Then
				spans(spans.Count - 1)(1) = b
			Else
				spans.Add(New Double() {a, b})
			End If
		Next
		Return spans.Where(Function(s) s(1) - s(0) > tol).ToList()
	End Function

	Public Overrides Function Overlap(curve As CxCurve, isExpend As Boolean) As OutlineCurveOverlapResult
		Dim res As New List(Of CxCurve)
		If IsInPlane(curve) Then
			Dim c As CxCurve = If(isExpend, Expanded(curve), curve)
			For Each s In InsideSpans(c)
				res.Add(CxSolidMath.GetCurveByTwoParam(c, s(0), s(1)))
			Next
		End If
		Return New OutlineCurveOverlapResult(res)
	End Function

	Public Overrides Function Intersect(curve As CxCurve, isExpend As Boolean) As List(Of CxXYZ)
		Dim res As New List(Of CxXYZ)
		Dim add As Action(Of CxXYZ) = Sub(p)
											If Not res.Any(Function(q) q.IsSameXyz(p, CxMath.PointTolerance)) Then res.Add(p)
										End Sub
		Dim c As CxCurve = If(isExpend AndAlso TypeOf curve Is CxArc, Expanded(curve), curve)
		If IsInPlane(curve) Then
			' A curve in the plane meets the outline where it crosses the edges.
			For Each lp In AllLoops()
				For Each lc In lp
					For Each p In c.Intersect(lc, Not isExpend, True)
						add(p)
					Next
				Next
			Next
		Else
			For Each p In _plane.Intersect(c)
				If Not isExpend AndAlso Not c.IsOnCurve(p, True) Then Continue For
				If IsVisible(p, True) Then add(p)
			Next
		End If
		Return res
	End Function

	''' <summary>
	''' Planar outlines meet along the line where their planes cross, cut to the parts that lie on
	''' both; parallel planes give nothing.
	''' </summary>
	Public Overrides Function Intersect(outline As CxOutline) As List(Of CxCurve)
		Dim res As New List(Of CxCurve)
		If TypeOf outline Is CxConicalOutline Then Return outline.Intersect(Me)
		Dim other As CxPlanarOutline = TryCast(outline, CxPlanarOutline)
		If other Is Nothing Then Return res
		Dim n1 As CxXYZ = _plane.Normal, n2 As CxXYZ = other.Plane.Normal
		Dim d As CxXYZ = n1.CrossProduct(n2)
		If d.GetLength() < CxMath.AngleTolerance Then Return res
		Dim h1 As Double = n1.DotProduct(_plane.Origin), h2 As Double = n2.DotProduct(other.Plane.Origin)
		Dim p0 As CxXYZ = (n2.CrossProduct(d) * h1 + d.CrossProduct(n1) * h2) / d.Squared()
		Dim b As CxBoundingBox = CxBoundingBox.CreateByXyzs(BoundPoints().Concat(other.BoundPoints()))
		Dim reach As Double = b.Max.CalcDistance(b.Min) + p0.CalcDistance(b.Min) + 1
		Dim dir As CxXYZ = d.Normalize()
		Dim ln As New CxLine(p0 - dir * reach, p0 + dir * reach)
		Dim s1 As List(Of Double()) = InsideSpans(ln)
		Dim s2 As List(Of Double()) = other.InsideSpans(ln)
		Dim tol As Double = CxMath.PointTolerance / ln.CalcDistance()
		For Each a In s1
			For Each c In s2
				Dim lo As Double = Math.Max(a(0), c(0)), hi As Double = Math.Min(a(1), c(1))
				If hi - lo > tol Then res.Add(CxSolidMath.GetCurveByTwoParam(ln, lo, hi))
			Next
		Next
		Return res
	End Function

	Public Overrides Function IsSameOutline(outline As CxOutline) As Boolean
		Dim other As CxPlanarOutline = TryCast(outline, CxPlanarOutline)
		If other Is Nothing Then Return False
		If Not _plane.IsSame(other.Plane, False) Then Return False
		If Math.Abs(Math.Abs(Area) - Math.Abs(other.Area)) > Math.Max(1, Math.Abs(Area) * 0.000001) Then Return False
		For Each pair In {Tuple.Create(Me, other), Tuple.Create(other, Me)}
			For Each lp In pair.Item1.AllLoops()
				For Each c In lp
					If Not pair.Item2.AllLoops().Any(Function(l2) OnLoop(l2, c.Starxyz)) Then Return False
				Next
			Next
		Next
		Return True
	End Function

	Public Overrides Function GetMinDistByXYZ(outpt As CxXYZ) As Double
		Dim p As CxXYZ = _plane.GetProjectPt(outpt)
		If IsVisible(p, True) Then Return outpt.CalcDistance(p)
		Dim best As Double = Double.MaxValue
		For Each lp In AllLoops()
			For Each c In lp
				best = Math.Min(best, DistanceToCurve(c, outpt))
			Next
		Next
		Return best
	End Function

	''' <summary>
	''' Each edge moves extenLen outward (lines sideways, arcs to a larger or smaller radius) and meets
	''' its neighbours again; holes move the same way, so they shrink as the outline grows.
	''' </summary>
	Public Overrides Function GetExtendOutline(extenLen As Double) As CxOutline
		Return New CxPlanarOutline(_plane, OffsetLoop(_loop, extenLen), _holes.Select(Function(h) OffsetLoop(h, extenLen)).ToList())
	End Function

	Private Function OffsetLoop(lp As List(Of CxCurve), dist As Double) As List(Of CxCurve)
		Dim n As CxXYZ = _plane.Normal
		Dim moved As New List(Of CxCurve)
		For Each c In lp
			If TypeOf c Is CxArc Then
				Dim a As CxArc = DirectCast(c, CxArc)
				Dim r As Double = a.Radius + dist * Math.Sign(a.Plane.Normal.DotProduct(n))
				moved.Add(New CxArc(a.Orig, r, a.StarAngle, a.EndAngle, a.Plane))
			Else
				Dim s As CxXYZ = (c.Endxyz - c.Starxyz).CrossProduct(n).Normalize() * dist
				moved.Add(New CxLine(c.Starxyz + s, c.Endxyz + s))
			End If
		Next
		' The corner after curve i: where the moved curves i and i+1 meet, nearest the old corner.
		Dim corners As New List(Of CxXYZ)
		For i As Integer = 0 To lp.Count - 1
			Dim j As Integer = (i + 1) Mod lp.Count
			Dim old As CxXYZ = lp(i).Endxyz
			Dim cand As List(Of CxXYZ) = moved(i).Intersect(moved(j), False, False)
			If cand.Count = 0 Then
				corners.Add(moved(i).Endxyz)
			Else
				corners.Add(cand.OrderBy(Function(p) p.CalcDistance(old)).First())
			End If
		Next
		Dim res As New List(Of CxCurve)
		For i As Integer = 0 To lp.Count - 1
			Dim st As CxXYZ = corners((i + lp.Count - 1) Mod lp.Count), ed As CxXYZ = corners(i)
			If TypeOf moved(i) Is CxArc Then
				Dim a As CxArc = DirectCast(moved(i), CxArc)
				Dim s As Double = a.Plane.GetAngleByLine(st, a.Orig)
				Dim e As Double = a.Plane.GetAngleByLine(ed, a.Orig)
				If e <= s Then e += 360
				res.Add(New CxArc(a.Orig, a.Radius, s, e, a.Plane))
			Else
				res.Add(New CxLine(st, ed))
			End If
		Next
		Return res
	End Function

	Public Overrides Function Overlap(outline As CxOutline, isReverse As Boolean, isUnionLine As Boolean) As List(Of CxOutline)
		Dim other As CxPlanarOutline = TryCast(outline, CxPlanarOutline)
		If other Is Nothing OrElse Not _plane.IsSame(other.Plane, False) Then Return New List(Of CxOutline)
		Return CxCsg.OverlapPlanar(Me, other)
	End Function

	Friend Overrides Function ToPolygons() As List(Of List(Of CxXYZ))
		Dim res As New List(Of List(Of CxXYZ)) From {LoopPoints(_loop)}
		For Each h In _holes
			res.Add(LoopPoints(h))
		Next
		Return res
	End Function

	Friend Overrides Function FluxIntegral() As Double
		Return _plane.Origin.DotProduct(_plane.Normal) * Area
	End Function
End Class
