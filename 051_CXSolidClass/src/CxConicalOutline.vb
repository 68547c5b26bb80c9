''' <summary>
''' 圆锥（圆柱）面轮廓: the part of a cone or cylinder between two parallel arcs of one axis. A point
''' (u, v) of it is C(v) + r(v)·e(u): e(u) points from the axis to the lower arc at the fraction u of
''' its sweep, C(v) and r(v) go evenly from the lower arc's centre and radius (v = 0) to the upper
''' arc's (v = 1). The normal is ∂p/∂u × ∂p/∂v, so the lower arc's direction decides which side the
''' outline faces: away from the axis when that arc turns counterclockwise about the direction to the
''' upper arc (as in an edge loop of a solid's face), towards it otherwise.
''' </summary>
Public Class CxConicalOutline
	Inherits CxOutline
	Private ReadOnly _down As CxArc
	Private ReadOnly _upCenter As CxXYZ
	Private ReadOnly _upRadius As Double
	Private ReadOnly _axis As CxXYZ

	Friend Sub New(upArc As CxArc, downArc As CxArc, pAxis As CxXYZ)
		_down = downArc
		_axis = pAxis.Normalize()
		_upCenter = upArc.Orig
		_upRadius = upArc.Radius
	End Sub

	''' <summary>下圆弧 (v = 0)</summary>
	Friend ReadOnly Property DownArc As CxArc
		Get
			Return _down
		End Get
	End Property

	''' <summary>上圆弧 (v = 1), running the same way as the lower one.</summary>
	Friend ReadOnly Property UpArc As CxArc
		Get
			Return ArcAt(1, 0, 1)
		End Get
	End Property

	Private ReadOnly Property Height As CxXYZ
		Get
			Return _upCenter - _down.Orig
		End Get
	End Property

	Private Function RadiusAt(v As Double) As Double
		Return _down.Radius + (_upRadius - _down.Radius) * v
	End Function

	Private Function CenterAt(v As Double) As CxXYZ
		Return _down.Orig + Height * v
	End Function

	''' <summary>The arc at height v from u0 to u1 (u0 &lt; u1), in the lower arc's direction.</summary>
	Private Function ArcAt(v As Double, u0 As Double, u1 As Double) As CxArc
		Dim c As CxXYZ = CenterAt(v)
		Dim span As Double = _down.EndAngle - _down.StarAngle
		Dim pl As New CxPlane(c, _down.Plane.XAxis, _down.Plane.YAxis)
		Return New CxArc(c, RadiusAt(v), _down.StarAngle + span * u0, _down.StarAngle + span * u1, pl)
	End Function

	Private Function Radial(u As Double) As CxXYZ
		Return (_down.Evaluate(u) - _down.Orig).Normalize()
	End Function

	Private Function PointAt(u As Double, v As Double) As CxXYZ
		Return CenterAt(v) + Radial(u) * RadiusAt(v)
	End Function

	''' <summary>∂p/∂u × ∂p/∂v at (u, v).</summary>
	Private Function NormalAt(u As Double, v As Double) As CxXYZ
		Dim e As CxXYZ = Radial(u)
		Dim span As Double = CxMath.AngleToRadian(_down.EndAngle - _down.StarAngle)
		Dim pu As CxXYZ = _down.Plane.Normal.CrossProduct(e) * (span * RadiusAt(v))
		Dim pv As CxXYZ = Height + e * (_upRadius - _down.Radius)
		Return pu.CrossProduct(pv)
	End Function

	''' <summary>(u, v) of a point near the surface; u is put nearest the sweep.</summary>
	Private Function ParamOf(pt As CxXYZ) As Double()
		Dim h As CxXYZ = Height
		Dim v As Double = (pt - _down.Orig).DotProduct(h) / h.Squared()
		Dim w As CxXYZ = pt - CenterAt(v)
		Dim ang As Double = _down.Plane.GetAngleByLine(_down.Orig + w, _down.Orig)
		Dim s As Double = _down.StarAngle, span As Double = _down.EndAngle - _down.StarAngle
		While ang < s - (360 - span) / 2
			ang += 360
		End While
		While ang >= s + span + (360 - span) / 2
			ang -= 360
		End While
		Return New Double() {(ang - s) / span, v}
	End Function

	''' <summary>The same surface cut to the parameter box [u0, u1] × [v0, v1].</summary>
	Private Function SubPatch(u0 As Double, u1 As Double, v0 As Double, v1 As Double) As CxConicalOutline
		Return New CxConicalOutline(ArcAt(v1, u0, u1), ArcAt(v0, u0, u1), _axis)
	End Function

	Public Overrides ReadOnly Property LoopList As List(Of CxCurve)
		Get
			Dim up As CxArc = UpArc
			Return New List(Of CxCurve) From {_down, New CxLine(_down.Endxyz, up.Endxyz), up.Reversed(), New CxLine(up.Starxyz, _down.Starxyz)}
		End Get
	End Property

	Public Overrides ReadOnly Property HoleList As List(Of List(Of CxCurve))
		Get
			Return New List(Of List(Of CxCurve))
		End Get
	End Property

	Public Overrides ReadOnly Property Surface As CxSurface
		Get
			Return New CxConeSurface(_down.Orig, _upCenter, _down.Radius, _upRadius)
		End Get
	End Property

	''' <summary>Gauss-Legendre sum of f(u, v)·|∂p/∂u × ∂p/∂v| or of f(u, v) over the box.</summary>
	Private Function Integrate(f As Func(Of Double, Double, Double)) As Double
		Dim gu As Double()() = GaussNodes(24)
		Dim gv As Double()() = GaussNodes(4)
		Dim sum As Double = 0
		For i As Integer = 0 To gu(0).Length - 1
			For j As Integer = 0 To gv(0).Length - 1
				sum += gu(1)(i) * gv(1)(j) * f(gu(0)(i), gv(0)(j))
			Next
		Next
		Return sum
	End Function

	Public Overrides ReadOnly Property Area As Double
		Get
			Return Integrate(Function(u, v) NormalAt(u, v).GetLength())
		End Get
	End Property

	Friend Overrides Function FluxIntegral() As Double
		Return Integrate(Function(u, v) PointAt(u, v).DotProduct(NormalAt(u, v)))
	End Function

	Public Overrides Function ComputeNormal(pt As CxXYZ) As CxXYZ
		If pt Is Nothing Then Return NormalAt(0.5, 0.5).Normalize()
		Dim uv As Double() = ParamOf(pt)
		Return NormalAt(uv(0), uv(1)).Normalize()
	End Function

	Public Overrides Function GetProjectPt(pt As CxXYZ) As CxXYZ
		Return Surface.GetProjectPt(pt)
	End Function

	Public Overrides Function CreateTransformed(ts As CxTransform) As CxOutline
		Return New CxConicalOutline(DirectCast(UpArc.CreateTransformed(ts), CxArc), DirectCast(_down.CreateTransformed(ts), CxArc), ts.TransformVector(_axis))
	End Function

	Public Overrides Function Reversed() As CxOutline
		Return New CxConicalOutline(DirectCast(UpArc.Reversed(), CxArc), DirectCast(_down.Reversed(), CxArc), _axis)
	End Function

	''' <summary>Grown by extenLen along the surface at all four edges.</summary>
	Public Overrides Function GetExtendOutline(extenLen As Double) As CxOutline
		Dim gen As Double = (PointAt(0, 1) - PointAt(0, 0)).GetLength()
		Dim dv As Double = If(gen > 0, extenLen / gen, 0)
		Dim arcLen As Double = Math.Max(_down.CalcDistance(), ArcAt(1, 0, 1).CalcDistance())
		Dim du As Double = If(arcLen > 0, extenLen / arcLen, 0)
		Return SubPatch(-du, 1 + du, -dv, 1 + dv)
	End Function

	''' <summary>Tolerances for (u, v) that amount to 0.38 along the surface.</summary>
	Private Function ParamTolerance() As Double()
		Dim gen As Double = Math.Max((PointAt(0, 1) - PointAt(0, 0)).GetLength(), CxMath.PointTolerance)
		Dim arcLen As Double = Math.Max(Math.Min(_down.CalcDistance(), ArcAt(1, 0, 1).CalcDistance()), CxMath.PointTolerance)
		Return New Double() {CxMath.PointTolerance / arcLen, CxMath.PointTolerance / gen}
	End Function

	Public Overrides Function IsVisible(outxyz As CxXYZ, isOnEdge As Boolean) As Boolean
		If Surface.GetProjectDistance(outxyz) > CxMath.PointTolerance Then Return False
		Dim uv As Double() = ParamOf(outxyz)
		Dim tol As Double() = ParamTolerance()
		If uv(0) < -tol(0) OrElse uv(0) > 1 + tol(0) OrElse uv(1) < -tol(1) OrElse uv(1) > 1 + tol(1) Then Return False
		' A whole turn has no edge along its seam.
		Dim fullTurn As Boolean = _down.EndAngle - _down.StarAngle >= 360 - CxMath.AngleTolerance
		Dim onEdge As Boolean = (Not fullTurn AndAlso (uv(0) <= tol(0) OrElse uv(0) >= 1 - tol(0))) OrElse uv(1) <= tol(1) OrElse uv(1) >= 1 - tol(1)
		Return Not onEdge OrElse isOnEdge
	End Function

	Public Overrides Function GetMinDistByXYZ(outpt As CxXYZ) As Double
		Dim p As CxXYZ = GetProjectPt(outpt)
		If IsVisible(p, True) Then Return outpt.CalcDistance(p)
		Return LoopList.Min(Function(c) DistanceToCurve(c, outpt))
	End Function

	Public Overrides Function Intersect(curve As CxCurve, isExpend As Boolean) As List(Of CxXYZ)
		Dim res As New List(Of CxXYZ)
		Dim c As CxCurve = curve
		If isExpend AndAlso TypeOf curve Is CxArc Then
			Dim a As CxArc = DirectCast(curve, CxArc)
			c = New CxArc(a.Orig, a.Radius, a.StarAngle, a.StarAngle + 360, a.Plane)
		End If
		For Each p In CxConeSurface.IntersectCurve(DirectCast(Surface, CxConeSurface), c, isExpend)
			If IsVisible(p, True) AndAlso Not res.Any(Function(q) q.IsSameXyz(p, CxMath.PointTolerance)) Then res.Add(p)
		Next
		Return res
	End Function

	''' <summary>
	''' With a planar outline: a plane square to the axis cuts an arc, any other plane the curve where
	''' it meets the surface (lines along the surface where it runs parallel to them, otherwise a chain
	''' of short lines), kept where it also lies on the planar outline. Two curved outlines give nothing.
	''' </summary>
	Public Overrides Function Intersect(outline As CxOutline) As List(Of CxCurve)
		Dim res As New List(Of CxCurve)
		Dim planar As CxPlanarOutline = TryCast(outline, CxPlanarOutline)
		If planar Is Nothing Then Return res
		Dim pl As CxPlane = planar.Plane
		Dim pieces As New List(Of CxCurve)
		Dim f0 As Func(Of Double, Double) = Function(u) pl.SignedDistance(PointAt(u, 0))
		Dim f1 As Func(Of Double, Double) = Function(u) pl.SignedDistance(PointAt(u, 1))
		If pl.Normal.IsParallelVector(_axis, CxMath.AngleTolerance) Then
			Dim v As Double = f0(0) / (f0(0) - f1(0))
			If Not Double.IsNaN(v) AndAlso v >= 0 AndAlso v <= 1 Then pieces.Add(ArcAt(v, 0, 1))
		Else
			Const n As Integer = 120
			Dim chain As New List(Of CxXYZ)
			Dim flush As Action = Sub()
									  For k As Integer = 0 To chain.Count - 2
										  If chain(k).CalcDistance(chain(k + 1)) > CxMath.PointTolerance Then pieces.Add(New CxLine(chain(k), chain(k + 1)))
									  Next
									  chain.Clear()
								  End Sub
			For i As Integer = 0 To n
				Dim u As Double = i / n
				Dim a As Double = f0(u), b As Double = f1(u)
				If Math.Abs(a - b) < CxMath.ZeroTolerance * 1000 Then
					' The generator at u runs parallel to the plane: it lies in it or misses it.
					flush()
					If Math.Abs(a) <= CxMath.PointTolerance Then pieces.Add(New CxLine(PointAt(u, 0), PointAt(u, 1)))
					Continue For
				End If
				Dim v As Double = a / (a - b)
				If v >= 0 AndAlso v <= 1 Then
					chain.Add(PointAt(u, v))
				Else
					flush()
				End If
			Next
			flush()
		End If
		For Each pc In pieces
			res.AddRange(planar.Overlap(pc, False).OnlineCurveList)
		Next
		Return res
	End Function

	''' <summary>
	''' The parts of a curve lying on the surface that fall within the outline, found by stepping
	''' along the curve and halving the steps where it leaves or enters.
	''' </summary>
	Public Overrides Function Overlap(curve As CxCurve, isExpend As Boolean) As OutlineCurveOverlapResult
		Dim res As New List(Of CxCurve)
		Dim c As CxCurve = curve
		If isExpend AndAlso TypeOf curve Is CxArc Then
			Dim a As CxArc = DirectCast(curve, CxArc)
			c = New CxArc(a.Orig, a.Radius, a.StarAngle, a.StarAngle + 360, a.Plane)
		End If
		Const n As Integer = 64
		Dim inside As Func(Of Double, Boolean) = Function(t) IsVisible(c.Evaluate(t), True)
		Dim start As Double = If(inside(0), 0, -1)
		For i As Integer = 1 To n
			Dim t0 As Double = (i - 1) / n, t1 As Double = i / n
			Dim a0 As Boolean = inside(t0), a1 As Boolean = inside(t1)
			If a0 <> a1 Then
				Dim lo As Double = t0, hi As Double = t1
				For k As Integer = 1 To 40
					Dim m As Double = (lo + hi) / 2
					If inside(m) = a0 Then lo = m Else hi = m
				Next
				If a1 Then
					start = hi
				Else
					If start >= 0 Then res.Add(CxSolidMath.GetCurveByTwoParam(c, start, lo))
					start = -1
				End If
			End If
		Next
		If start >= 0 AndAlso 1 - start > 0 Then res.Add(CxSolidMath.GetCurveByTwoParam(c, start, 1))
		Return New OutlineCurveOverlapResult(res.Where(Function(x) x.CalcDistance() > CxMath.PointTolerance).ToList())
	End Function

	''' <summary>
	''' The common part of two outlines of one cone or cylinder, as their overlapping parameter box.
	''' </summary>
	Public Overrides Function Overlap(outline As CxOutline, isReverse As Boolean, isUnionLine As Boolean) As List(Of CxOutline)
		Dim res As New List(Of CxOutline)
		Dim other As CxConicalOutline = TryCast(outline, CxConicalOutline)
		If other Is Nothing OrElse Not Surface.IsSame(other.Surface, False) Then Return res
		Dim a As Double() = ParamOf(other.DownArc.Starxyz), b As Double() = ParamOf(other.DownArc.Endxyz)
		Dim c As Double() = ParamOf(other.UpArc.Starxyz)
		Dim u0 As Double = Math.Max(0, Math.Min(a(0), b(0))), u1 As Double = Math.Min(1, Math.Max(a(0), b(0)))
		Dim v0 As Double = Math.Max(0, Math.Min(a(1), c(1))), v1 As Double = Math.Min(1, Math.Max(a(1), c(1)))
		Dim tol As Double() = ParamTolerance()
		If u1 - u0 > tol(0) AndAlso v1 - v0 > tol(1) Then res.Add(SubPatch(u0, u1, v0, v1))
		Return res
	End Function

	Public Overrides Function IsSameOutline(outline As CxOutline) As Boolean
		Dim other As CxConicalOutline = TryCast(outline, CxConicalOutline)
		If other Is Nothing OrElse Not Surface.IsSame(other.Surface, False) Then Return False
		Dim mine As List(Of CxCurve) = LoopList
		For Each c In other.LoopList
			If Not OnLoop(mine, c.Starxyz) OrElse Not OnLoop(mine, c.Evaluate(0.5)) Then Return False
		Next
		Return True
	End Function

	''' <summary>Strips of four corners, one per step of the drawn lower arc.</summary>
	Friend Overrides Function ToPolygons() As List(Of List(Of CxXYZ))
		Dim res As New List(Of List(Of CxXYZ))
		Dim n As Integer = Math.Max(1, CurvePoints(_down).Count)
		For i As Integer = 0 To n - 1
			Dim u0 As Double = i / n, u1 As Double = (i + 1) / n
			If Math.Abs(_upRadius) < CxMath.ZeroTolerance Then
				res.Add(New List(Of CxXYZ) From {PointAt(u0, 0), PointAt(u1, 0), PointAt(u1, 1)})
			ElseIf Math.Abs(_down.Radius) < CxMath.ZeroTolerance Then
				res.Add(New List(Of CxXYZ) From {PointAt(u0, 0), PointAt(u1, 1), PointAt(u0, 1)})
			Else
				res.Add(New List(Of CxXYZ) From {PointAt(u0, 0), PointAt(u1, 0), PointAt(u1, 1), PointAt(u0, 1)})
			End If
		Next
		Return res
	End Function
End Class

''' <summary>
''' 圆锥（圆柱）曲面: the surface round the axis through c0 and c1 whose radius goes evenly from r0 at c0
''' to r1 at c1 (and on beyond them).
''' </summary>
Friend Class CxConeSurface
	Inherits CxSurface
	Private ReadOnly _c0 As CxXYZ, _c1 As CxXYZ, _r0 As Double, _r1 As Double

	Friend Sub New(c0 As CxXYZ, c1 As CxXYZ, r0 As Double, r1 As Double)
		_c0 = c0 : _c1 = c1 : _r0 = r0 : _r1 = r1
	End Sub

	Private ReadOnly Property AxisDir As CxXYZ
		Get
			Return (_c1 - _c0).Normalize()
		End Get
	End Property

	Private ReadOnly Property Slope As Double
		Get
			Return (_r1 - _r0) / _c0.CalcDistance(_c1)
		End Get
	End Property

	''' <summary>Height along the axis, distance from it, and the unit radial direction of a point.</summary>
	Private Sub Split(pt As CxXYZ, ByRef h As Double, ByRef rho As Double, ByRef e As CxXYZ)
		Dim a As CxXYZ = AxisDir
		h = (pt - _c0).DotProduct(a)
		Dim w As CxXYZ = pt - _c0 - a * h
		rho = w.GetLength()
		e = If(rho > CxMath.ZeroTolerance, w / rho, a.CrossProduct(If(a.IsParallelVector(CxXYZ.BasisX, 0.1), CxXYZ.BasisY, CxXYZ.BasisX)).Normalize())
	End Sub

	''' <summary>The nearest point on the generator line (in the half plane through the point).</summary>
	Public Overrides Function GetProjectPt(pt As CxXYZ) As CxXYZ
		Dim h, rho As Double, e As CxXYZ = Nothing
		Split(pt, h, rho, e)
		Dim k As Double = Slope
		' The generator is rho = r0 + k h; project (h, rho) on it in the half plane.
		Dim t As Double = ((h) + k * (rho - _r0)) / (1 + k * k)
		Return _c0 + AxisDir * t + e * (_r0 + k * t)
	End Function

	Public Overrides Function Intersect(curve As CxCurve) As List(Of CxXYZ)
		Return IntersectCurve(Me, curve, True)
	End Function

	Public Overrides Function IsSame(surface As CxSurface, isSameDirect As Boolean) As Boolean
		Dim o As CxConeSurface = TryCast(surface, CxConeSurface)
		If o Is Nothing Then Return False
		If Not AxisDir.IsParallelVector(o.AxisDir, CxMath.AngleTolerance) Then Return False
		' The other axis points and radii must fit this surface's radius rule.
		For Each pair In {Tuple.Create(o._c0, o._r0), Tuple.Create(o._c1, o._r1)}
			Dim h, rho As Double, e As CxXYZ = Nothing
			Split(pair.Item1, h, rho, e)
			If rho > CxMath.PointTolerance Then Return False
			If Math.Abs(_r0 + Slope * h - pair.Item2) > CxMath.PointTolerance Then Return False
		Next
		Return True
	End Function

	''' <summary>
	''' Points where a curve meets the surface: a line by the quadratic of the cone, taken as its
	''' whole line when unbounded; an arc by stepping round it and halving the steps.
	''' </summary>
	Friend Shared Function IntersectCurve(s As CxConeSurface, curve As CxCurve, unbounded As Boolean) As List(Of CxXYZ)
		Dim res As New List(Of CxXYZ)
		Dim a As CxXYZ = s.AxisDir, k As Double = s.Slope
		If TypeOf curve Is CxLine Then
			Dim p0 As CxXYZ = curve.Starxyz, d As CxXYZ = curve.Endxyz - curve.Starxyz
			' |w - (w·a)a|² = (r0 + k w·a)² with w = p0 - c0 + t d.
			Dim w0 As CxXYZ = p0 - s._c0
			Dim dh As Double = d.DotProduct(a), wh As Double = w0.DotProduct(a)
			Dim qa As Double = d.Squared() - dh * dh - k * k * dh * dh
			Dim qb As Double = 2 * (w0.DotProduct(d) - wh * dh) - 2 * k * dh * (s._r0 + k * wh)
			Dim qc As Double = w0.Squared() - wh * wh - (s._r0 + k * wh) ^ 2
			Dim ts As New List(Of Double)
			If Math.Abs(qa) < 0.000000000001 * d.Squared() Then
				If Math.Abs(qb) > 0.000000000001 Then ts.Add(-qc / qb)
			Else
				Dim disc As Double = qb * qb - 4 * qa * qc
				If disc >= 0 Then
					ts.Add((-qb + Math.Sqrt(disc)) / (2 * qa))
					ts.Add((-qb - Math.Sqrt(disc)) / (2 * qa))
				End If
			End If
			For Each t In ts
				If Not unbounded AndAlso (t < -0.000001 OrElse t > 1.000001) Then Continue For
				Dim p As CxXYZ = p0 + d * t
				If s._r0 + k * (p - s._c0).DotProduct(a) < 0 Then Continue For
				res.Add(p)
			Next
		ElseIf TypeOf curve Is CxArc Then
			Dim f As Func(Of Double, Double) = Function(t)
												   Dim p As CxXYZ = curve.Evaluate(t)
												   Dim h, rho As Double, e As CxXYZ = Nothing
												   s.Split(p, h, rho, e)
												   Return rho - (s._r0 + k * h)
											   End Function
			Const n As Integer = 180
			For i As Integer = 1 To n
				Dim lo As Double = (i - 1) / n, hi As Double = i / n
				Dim flo As Double = f(lo), fhi As Double = f(hi)
				If flo = 0 Then res.Add(curve.Evaluate(lo)) : Continue For
				If Math.Sign(flo) = Math.Sign(fhi) Then Continue For
				For it As Integer = 1 To 60
					Dim m As Double = (lo + hi) / 2
					If Math.Sign(f(m)) = Math.Sign(flo) Then lo = m Else hi = m
				Next
				res.Add(curve.Evaluate((lo + hi) / 2))
			Next
		End If
		Return res
	End Function
End Class
