''' <summary>
''' Helpers for loops of lines and arcs lying in a plane: ordering, exact area, the polygon an arc is
''' drawn with, and point-in-loop tests. Lengths in millimetres.
''' </summary>
Friend Module CxLoopMath
	''' <summary>Largest angle (degrees) one chord of a drawn arc spans.</summary>
	Friend Const ArcStep As Double = 3

	''' <summary>
	''' The points of a curve from its start, without its end point: a line gives its start, an arc
	''' one point every ArcStep degrees at most.
	''' </summary>
	Friend Function CurvePoints(c As CxCurve, Optional sagitta As Double = 0.5) As List(Of CxXYZ)
		Dim pts As New List(Of CxXYZ)
		If TypeOf c Is CxArc Then
			Dim a As CxArc = DirectCast(c, CxArc)
			' No chord strays more than sagitta from the arc, and none spans more than ArcStep.
			Dim stepAngle As Double = ArcStep
			If a.Radius > sagitta Then stepAngle = Math.Min(ArcStep, CxMath.RadianToAngle(2 * Math.Acos(1 - sagitta / a.Radius)))
			Dim n As Integer = Math.Max(1, CInt(Math.Ceiling((a.EndAngle - a.StarAngle) / stepAngle)))
			For i As Integer = 0 To n - 1
				pts.Add(a.Evaluate(i / n))
			Next
		Else
			pts.Add(c.Starxyz)
		End If
		Return pts
	End Function

	''' <summary>The polygon a closed loop is drawn with (no repeated first point).</summary>
	Friend Function LoopPoints(loopCurves As IEnumerable(Of CxCurve), Optional sagitta As Double = 0.5) As List(Of CxXYZ)
		Dim pts As New List(Of CxXYZ)
		For Each c In loopCurves
			pts.AddRange(CurvePoints(c, sagitta))
		Next
		Return pts
	End Function

	''' <summary>Newell's normal of a polygon: its direction follows the turning sense (counterclockwise).</summary>
	Friend Function NewellNormal(pts As IList(Of CxXYZ)) As CxXYZ
		Dim nx, ny, nz As Double
		For i As Integer = 0 To pts.Count - 1
			Dim a As CxXYZ = pts(i), b As CxXYZ = pts((i + 1) Mod pts.Count)
			nx += (a.Y - b.Y) * (a.Z + b.Z)
			ny += (a.Z - b.Z) * (a.X + b.X)
			nz += (a.X - b.X) * (a.Y + b.Y)
		Next
		Return New CxXYZ(nx, ny, nz)
	End Function

	''' <summary>
	''' Exact signed area of a closed loop seen in the plane: positive when it runs counterclockwise
	''' about the plane's normal. Arcs count with their true curved edge.
	''' </summary>
	Friend Function SignedArea(pl As CxPlane, loopCurves As IEnumerable(Of CxCurve)) As Double
		Dim sum As Double = 0
		For Each c In loopCurves
			If TypeOf c Is CxArc Then
				Dim a As CxArc = DirectCast(c, CxArc)
				Dim cc As Double() = pl.To2D(a.Orig)
				Dim t0 As Double = CxMath.AngleToRadian(pl.GetAngleByLine(a.Starxyz, a.Orig))
				Dim span As Double = CxMath.AngleToRadian(a.EndAngle - a.StarAngle)
				Dim t1 As Double = If(a.Plane.Normal.DotProduct(pl.Normal) >= 0, t0 + span, t0 - span)
				Dim r As Double = a.Radius
				' ∮ u dv - v du over u = cx + r cos t, v = cy + r sin t.
				sum += r * r * (t1 - t0) + r * cc(0) * (Math.Sin(t1) - Math.Sin(t0)) - r * cc(1) * (Math.Cos(t1) - Math.Cos(t0))
			Else
				Dim p As Double() = pl.To2D(c.Starxyz), q As Double() = pl.To2D(c.Endxyz)
				sum += p(0) * q(1) - q(0) * p(1)
			End If
		Next
		Return sum / 2
	End Function

	''' <summary>
	''' Crossing-number test of a point against a polygon in plane coordinates.
	''' </summary>
	Friend Function InsidePolygon2D(poly As List(Of Double()), u As Double, v As Double) As Boolean
		Dim inside As Boolean = False
		Dim j As Integer = poly.Count - 1
		For i As Integer = 0 To poly.Count - 1
			Dim a As Double() = poly(i), b As Double() = poly(j)
			If (a(1) > v) <> (b(1) > v) Then
				Dim x As Double = a(0) + (v - a(1)) * (b(0) - a(0)) / (b(1) - a(1))
				If u < x Then inside = Not inside
			End If
			j = i
		Next
		Return inside
	End Function

	Friend Function ToPolygon2D(pl As CxPlane, loopCurves As IEnumerable(Of CxCurve)) As List(Of Double())
		Dim res As New List(Of Double())
		For Each p In LoopPoints(loopCurves, 0.05)
			res.Add(pl.To2D(p))
		Next
		Return res
	End Function

	''' <summary>True when the point lies on one of the curves (within 0.38 of it and between its ends).</summary>
	Friend Function OnLoop(loopCurves As IEnumerable(Of CxCurve), pt As CxXYZ) As Boolean
		For Each c In loopCurves
			If DistanceToCurve(c, pt) <= CxMath.PointTolerance Then Return True
		Next
		Return False
	End Function

	''' <summary>Distance from a point to a bounded curve (its nearest point or nearer end).</summary>
	Friend Function DistanceToCurve(c As CxCurve, pt As CxXYZ) As Double
		Dim p As CxXYZ = c.GetProjectPt(pt)
		Dim best As Double = Math.Min(pt.CalcDistance(c.Starxyz), pt.CalcDistance(c.Endxyz))
		If IsWithin(c, p) Then best = Math.Min(best, pt.CalcDistance(p))
		Return best
	End Function

	''' <summary>A point already on the curve's line or circle: does it lie between the ends?</summary>
	Friend Function IsWithin(c As CxCurve, p As CxXYZ) As Boolean
		If TypeOf c Is CxArc Then
			Dim a As CxArc = DirectCast(c, CxArc)
			Dim ang As Double = a.Plane.GetAngleByLine(p, a.Orig)
			While ang < a.StarAngle
				ang += 360
			End While
			While ang >= a.StarAngle + 360
				ang -= 360
			End While
			Dim tol As Double = If(a.Radius > 0, CxMath.RadianToAngle(CxMath.PointTolerance / a.Radius), 0)
			Return ang <= a.EndAngle + tol OrElse ang >= a.StarAngle + 360 - tol
		End If
		Dim d As CxXYZ = c.Endxyz - c.Starxyz
		Dim len2 As Double = d.Squared()
		If len2 < CxMath.ZeroTolerance Then Return p.IsSameXyz(c.Starxyz, CxMath.PointTolerance)
		Dim t As Double = (p - c.Starxyz).DotProduct(d) / len2
		Dim tol2 As Double = CxMath.PointTolerance / Math.Sqrt(len2)
		Return t >= -tol2 AndAlso t <= 1 + tol2
	End Function

	''' <summary>
	''' Chains curves given in any order and direction into closed loops: each curve is joined to one
	''' that starts (or, turned round, ends) where it ends, within 0.38. Nothing when some curve can't be
	''' joined or a chain does not close.
	''' </summary>
	Friend Function ChainLoops(curves As IEnumerable(Of CxCurve)) As List(Of List(Of CxCurve))
		Dim rest As New List(Of CxCurve)(curves)
		Dim loops As New List(Of List(Of CxCurve))
		While rest.Count > 0
			Dim chain As New List(Of CxCurve) From {rest(0)}
			rest.RemoveAt(0)
			Dim closed As Boolean = chain(0).Endxyz.IsSameXyz(chain(0).Starxyz, CxMath.PointTolerance) AndAlso chain(0).CalcDistance() > CxMath.PointTolerance
			While Not closed
				Dim tail As CxXYZ = chain(chain.Count - 1).Endxyz
				Dim found As Integer = -1
				Dim turn As Boolean = False
				For i As Integer = 0 To rest.Count - 1
					If rest(i).Starxyz.IsSameXyz(tail, CxMath.PointTolerance) Then
						found = i : Exit For
					ElseIf rest(i).Endxyz.IsSameXyz(tail, CxMath.PointTolerance) Then
						found = i : turn = True : Exit For
					End If
				Next
				If found < 0 Then Return Nothing
				chain.Add(If(turn, rest(found).Reversed(), rest(found)))
				rest.RemoveAt(found)
				closed = chain(chain.Count - 1).Endxyz.IsSameXyz(chain(0).Starxyz, CxMath.PointTolerance)
			End While
			loops.Add(chain)
		End While
		Return loops
	End Function

	''' <summary>The loop run the other way round.</summary>
	Friend Function ReverseLoop(loopCurves As IList(Of CxCurve)) As List(Of CxCurve)
		Dim res As New List(Of CxCurve)
		For i As Integer = loopCurves.Count - 1 To 0 Step -1
			res.Add(loopCurves(i).Reversed())
		Next
		Return res
	End Function

	Friend Function TransformLoop(loopCurves As IEnumerable(Of CxCurve), ts As CxTransform) As List(Of CxCurve)
		Dim res As New List(Of CxCurve)
		For Each c In loopCurves
			res.Add(c.CreateTransformed(ts))
		Next
		Return res
	End Function

	''' <summary>Gauss-Legendre nodes and weights on [0, 1].</summary>
	Friend Function GaussNodes(n As Integer) As Double()()
		Dim x(n - 1) As Double, w(n - 1) As Double
		For i As Integer = 1 To n
			' Newton iteration on the Legendre polynomial from the usual cosine start.
			Dim z As Double = Math.Cos(Math.PI * (i - 0.25) / (n + 0.5))
			Dim pp As Double = 0
			For it As Integer = 0 To 100
				Dim p1 As Double = 1, p2 As Double = 0
				For j As Integer = 1 To n
					Dim p3 As Double = p2
					p2 = p1
					p1 = ((2 * j - 1) * z * p2 - (j - 1) * p3) / j
				Next
				pp = n * (z * p1 - p2) / (z * z - 1)
				Dim z1 As Double = z
				z = z1 - p1 / pp
				If Math.Abs(z - z1) < 0.000000000000001 Then Exit For
			Next
			x(i - 1) = (1 - z) / 2
			w(i - 1) = 1 / ((1 - z * z) * pp * pp)
		Next
		Return New Double()() {x, w}
	End Function
End Module
