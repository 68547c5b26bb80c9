''' <summary>
''' 圆弧: the points Orig + Radius*cos(A)*Plane.XAxis + Radius*sin(A)*Plane.YAxis for A from StarAngle
''' to EndAngle (degrees, StarAngle &lt; EndAngle; the end may pass 360). The arc runs counterclockwise
''' about Plane.Normal.
''' </summary>
Public Class CxArc
	Inherits CxCurve
	Private ReadOnly _orig As CxXYZ
	Private ReadOnly _radius As Double
	Private ReadOnly _starAngle As Double
	Private ReadOnly _endAngle As Double
	Private ReadOnly _plane As CxPlane

	Public Sub New(orig As CxXYZ, radius As Double, starAngle As Double, endAngle As Double, plane As CxPlane)
		_orig = orig
		_radius = radius
		_starAngle = starAngle
		_endAngle = endAngle
		_plane = plane
		_starxyz = PointAt(starAngle)
		_endxyz = PointAt(endAngle)
	End Sub

	''' <summary>
	''' 圆心取平面原点
	''' </summary>
	Public Sub New(radius As Double, starAngle As Double, endAngle As Double, plane As CxPlane)
		Me.New(plane.Origin, radius, starAngle, endAngle, plane)
	End Sub

	''' <summary>
	''' 三点圆弧: from starPt through midPt to endPt. The plane takes its axes from its normal as
	''' New CxPlane(center, normal) does, so arcs of one circle share their angles.
	''' </summary>
	Public Sub New(starPt As CxXYZ, endPt As CxXYZ, midPt As CxXYZ)
		Dim u As CxXYZ = midPt - starPt
		Dim v As CxXYZ = endPt - starPt
		Dim w As CxXYZ = u.CrossProduct(v)
		If w.Squared() < CxMath.ZeroTolerance Then
			Throw New CxGeometryException("三点共线，不能创建圆弧")
		End If
		Dim center As CxXYZ = starPt + (w.CrossProduct(u) * v.Squared() + v.CrossProduct(w) * u.Squared()) / (2 * w.Squared())
		_orig = center
		_radius = center.CalcDistance(starPt)
		_plane = New CxPlane(center, w)
		_starAngle = _plane.GetAngleByLine(starPt, center)
		Dim e As Double = _plane.GetAngleByLine(endPt, center)
		If e <= _starAngle Then e += 360
		_endAngle = e
		_starxyz = PointAt(_starAngle)
		_endxyz = PointAt(_endAngle)
	End Sub

	Public ReadOnly Property Orig As CxXYZ
		Get
			Return _orig
		End Get
	End Property
	Public ReadOnly Property Radius As Double
		Get
			Return _radius
		End Get
	End Property
	Public ReadOnly Property StarAngle As Double
		Get
			Return _starAngle
		End Get
	End Property
	Public ReadOnly Property EndAngle As Double
		Get
			Return _endAngle
		End Get
	End Property
	Public ReadOnly Property Plane As CxPlane
		Get
			Return _plane
		End Get
	End Property

	Private Function PointAt(angle As Double) As CxXYZ
		Return _plane.GetExtendXyz(_orig, angle, _radius)
	End Function

	''' <summary>The angle of pt around the centre, put in [StarAngle, StarAngle + 360).</summary>
	Private Function AngleOf(pt As CxXYZ) As Double
		Dim a As Double = _plane.GetAngleByLine(pt, _orig)
		While a < _starAngle
			a += 360
		End While
		While a >= _starAngle + 360
			a -= 360
		End While
		Return a
	End Function

	''' <summary>The tolerance 0.38 mm along the arc, in degrees.</summary>
	Private Function AngleTolerance() As Double
		If _radius <= 0 Then Return 0
		Return CxMath.RadianToAngle(CxMath.PointTolerance / _radius)
	End Function

	Public Overrides Function CalcDistance() As Double
		Return _radius * CxMath.AngleToRadian(_endAngle - _starAngle)
	End Function

	''' <summary>dfb 0 gives the start and 1 the end, evenly in angle.</summary>
	Public Overrides Function Evaluate(dfb As Double) As CxXYZ
		Return PointAt(_starAngle + (_endAngle - _starAngle) * dfb)
	End Function

	''' <summary>切线方向 at the point, in the direction the arc runs.</summary>
	Public Overrides Function ComputeDerivatives(outpt As CxXYZ) As CxXYZ
		Return _plane.Normal.CrossProduct(outpt - _orig).Normalize()
	End Function

	Public Overrides Function CreateTransformed(ts As CxTransform) As CxCurve
		Return New CxArc(ts.TransformPt(_orig), _radius, _starAngle, _endAngle, _plane.CreateTransformed(ts))
	End Function

	''' <summary>
	''' Positive distances lengthen the arc at that end, as CxLine.ExtendCurve does.
	''' </summary>
	Public Overrides Function ExtendCurve(extendStartDist As Double, extendEndDist As Double) As CxCurve
		Dim s As Double = _starAngle - CxMath.RadianToAngle(extendStartDist / _radius)
		Dim e As Double = _endAngle + CxMath.RadianToAngle(extendEndDist / _radius)
		Return New CxArc(_orig, _radius, s, e, _plane)
	End Function

	''' <summary>
	''' The arc of the same circle from sPt to ePt; both must lie on the circle.
	''' </summary>
	Public Overrides Function ExtendCurve(sPt As CxXYZ, ePt As CxXYZ) As CxCurve
		If Not IsOnCurve(sPt, False) OrElse Not IsOnCurve(ePt, False) Then
			Throw New Exception("延伸获取修剪的点必须在圆弧上")
		End If
		Dim s As Double = _plane.GetAngleByLine(sPt, _orig)
		Dim e As Double = _plane.GetAngleByLine(ePt, _orig)
		If e <= s Then e += 360
		Return New CxArc(_orig, _radius, s, e, _plane)
	End Function

	''' <summary>点到整圆的投影点; the centre itself projects to the start point.</summary>
	Public Overrides Function GetProjectPt(outpt As CxXYZ) As CxXYZ
		Dim p As CxXYZ = _plane.GetProjectPt(outpt)
		Dim v As CxXYZ = p - _orig
		v = v - _plane.Normal * v.DotProduct(_plane.Normal)
		If v.GetLength() < CxMath.ZeroTolerance Then
			Return Starxyz
		End If
		Return _orig + v.Normalize() * _radius
	End Function

	''' <summary>点到整圆的距离 (the circle, not only the arc)</summary>
	Public Overrides Function GetProjectDistance(outpt As CxXYZ) As Double
		Return outpt.CalcDistance(GetProjectPt(outpt))
	End Function

	''' <summary>
	''' Within 0.5 of the circle; bound also asks for the angle to lie within the arc, 0.38 mm of slack
	''' at either end.
	''' </summary>
	Public Overrides Function IsOnCurve(outpt As CxXYZ, Optional bound As Boolean = True) As Boolean
		If Not IsPtOnCurve(outpt) Then Return False
		If Not bound Then Return True
		Dim a As Double = AngleOf(outpt)
		Dim tol As Double = AngleTolerance()
		Return a <= _endAngle + tol OrElse a >= _starAngle + 360 - tol
	End Function

	''' <summary>
	''' The fraction of the sweep at the point, which must lie on the arc.
	''' </summary>
	Public Overrides Function GetParameter(oupPt As CxXYZ) As Double
		If Not IsOnCurve(oupPt) Then
			Throw New Exception("oupt必须在圆弧上")
		End If
		Dim a As Double = AngleOf(oupPt)
		If a > _endAngle Then
			' Within the slack before the start.
			a = If(a >= _starAngle + 360 - AngleTolerance(), _starAngle, _endAngle)
		End If
		Return (a - _starAngle) / (_endAngle - _starAngle)
	End Function

	''' <summary>
	''' Same centre and radius within 0.38 and parallel normals; bound also asks for the same ends
	''' in either order and the other arc's middle on this arc.
	''' </summary>
	Public Overrides Function IsSameCurve(outcurv As CxCurve, Optional bound As Boolean = True) As Boolean
		Dim arc As CxArc = TryCast(outcurv, CxArc)
		If arc Is Nothing Then Return False
		If Not _orig.IsSameXyz(arc.Orig, CxMath.PointTolerance) Then Return False
		If Math.Abs(_radius - arc.Radius) > CxMath.PointTolerance Then Return False
		If Not _plane.Normal.IsParallelVector(arc.Plane.Normal, CxMath.AngleTolerance) Then Return False
		If Not bound Then Return True
		Dim sameEnds As Boolean = (Starxyz.IsSameXyz(arc.Starxyz, CxMath.PointTolerance) AndAlso Endxyz.IsSameXyz(arc.Endxyz, CxMath.PointTolerance)) OrElse
			(Starxyz.IsSameXyz(arc.Endxyz, CxMath.PointTolerance) AndAlso Endxyz.IsSameXyz(arc.Starxyz, CxMath.PointTolerance))
		Return sameEnds AndAlso IsOnCurve(arc.Evaluate(0.5), True)
	End Function

	''' <summary>
	''' The same circle run the other way: the plane's YAxis and normal turn over.
	''' </summary>
	Public Overrides Function Reversed() As CxCurve
		Dim pl As New CxPlane(_plane.Origin, _plane.XAxis, _plane.YAxis * (-1))
		Dim s As Double = -_endAngle
		Dim e As Double = -_starAngle
		Dim k As Double = Math.Ceiling(-s / 360)
		Return New CxArc(_orig, _radius, s + 360 * k, e + 360 * k, pl)
	End Function

	''' <summary>
	''' 整圆与平面的交点 (0, 1 or 2 points).
	''' </summary>
	Friend Function IntersectPlane(pl As CxPlane) As List(Of CxXYZ)
		Dim pts As New List(Of CxXYZ)
		Dim d0 As Double = pl.SignedDistance(_orig)
		Dim a As Double = _radius * _plane.XAxis.DotProduct(pl.Normal)
		Dim b As Double = _radius * _plane.YAxis.DotProduct(pl.Normal)
		Dim m As Double = Math.Sqrt(a * a + b * b)
		If m < CxMath.ZeroTolerance * 1000 Then Return pts
		Dim c As Double = -d0 / m
		If c > 1 + 0.000001 OrElse c < -1 - 0.000001 Then Return pts
		c = Math.Max(-1, Math.Min(1, c))
		Dim phi As Double = Math.Atan2(b, a)
		Dim delta As Double = Math.Acos(c)
		pts.Add(PointAt(CxMath.RadianToAngle(phi + delta)))
		If delta > 0.000001 Then
			pts.Add(PointAt(CxMath.RadianToAngle(phi - delta)))
		End If
		Return pts
	End Function

	''' <summary>
	''' 与其他曲线相交. Arcs of one circle give no points (see GetOverCurve).
	''' </summary>
	Public Overrides Function Intersect(outcurve As CxCurve, Optional boundThis As Boolean = True, Optional boundOther As Boolean = True) As List(Of CxXYZ)
		If TypeOf outcurve Is CxLine Then
			Return outcurve.Intersect(Me, boundOther, boundThis)
		End If
		Dim res As New List(Of CxXYZ)
		Dim arc As CxArc = TryCast(outcurve, CxArc)
		If arc Is Nothing Then Return res
		Dim cand As New List(Of CxXYZ)
		Dim coplanar As Boolean = _plane.Normal.IsParallelVector(arc.Plane.Normal, CxMath.AngleTolerance) AndAlso
			Math.Abs(_plane.SignedDistance(arc.Orig)) <= CxMath.PointTolerance
		If coplanar Then
			If IsSameCurve(arc, False) Then Return res
			' Two circles in one plane, worked in this plane's coordinates.
			Dim c2 As Double() = _plane.To2D(arc.Orig)
			Dim c1 As Double() = _plane.To2D(_orig)
			Dim dx As Double = c2(0) - c1(0), dy As Double = c2(1) - c1(1)
			Dim d As Double = Math.Sqrt(dx * dx + dy * dy)
			Dim r1 As Double = _radius, r2 As Double = arc.Radius
			If d < CxMath.ZeroTolerance OrElse d > r1 + r2 + CxMath.PointTolerance OrElse d < Math.Abs(r1 - r2) - CxMath.PointTolerance Then
				Return res
			End If
			Dim along As Double = (d * d + r1 * r1 - r2 * r2) / (2 * d)
			Dim h As Double = Math.Sqrt(Math.Max(0, r1 * r1 - along * along))
			Dim bx As Double = c1(0) + along * dx / d, by As Double = c1(1) + along * dy / d
			cand.Add(_plane.From2D(bx - h * dy / d, by + h * dx / d))
			If h > 0.000001 Then cand.Add(_plane.From2D(bx + h * dy / d, by - h * dx / d))
		Else
			For Each p In IntersectPlane(arc.Plane)
				If arc.GetProjectDistance(p) <= CxMath.PointTolerance Then cand.Add(p)
			Next
		End If
		For Each p In cand
			If boundThis AndAlso Not IsOnCurve(p, True) Then Continue For
			If boundOther AndAlso Not arc.IsOnCurve(p, True) Then Continue For
			res.Add(p)
		Next
		Return res
	End Function

	''' <summary>
	''' The other arc's angle span seen in this arc's plane, as [start, end] with start in [0, 360).
	''' Nothing when the other curve is no arc of this circle.
	''' </summary>
	Private Function SpanOf(outcurve As CxCurve) As Double()
		Dim arc As CxArc = TryCast(outcurve, CxArc)
		If arc Is Nothing OrElse Not IsSameCurve(arc, False) Then Return Nothing
		Dim st As CxXYZ = arc.Starxyz, ed As CxXYZ = arc.Endxyz
		If arc.Plane.Normal.DotProduct(_plane.Normal) < 0 Then
			st = arc.Endxyz
			ed = arc.Starxyz
		End If
		Dim s As Double = _plane.GetAngleByLine(st, _orig)
		Dim e As Double = s + (arc.EndAngle - arc.StarAngle)
		Return New Double() {s, e}
	End Function

	''' <summary>The pieces of [s1,e1] inside [s2,e2] on the circle, all in degrees.</summary>
	Private Shared Function CommonSpans(s1 As Double, e1 As Double, s2 As Double, e2 As Double, tol As Double) As List(Of Double())
		Dim res As New List(Of Double())
		For k As Integer = -2 To 2
			Dim a As Double = Math.Max(s1, s2 + 360 * k)
			Dim b As Double = Math.Min(e1, e2 + 360 * k)
			If b - a > tol Then res.Add(New Double() {a, b})
		Next
		res.Sort(Function(x, y) x(0).CompareTo(y(0)))
		Return res
	End Function

	''' <summary>
	''' 获取重叠曲线: the parts of this arc that the other arc of the same circle also covers.
	''' </summary>
	Public Overrides Function GetOverCurve(outcurve As CxCurve) As List(Of CxCurve)
		Dim res As New List(Of CxCurve)
		Dim sp As Double() = SpanOf(outcurve)
		If sp Is Nothing Then Return res
		For Each c In CommonSpans(_starAngle, _endAngle, sp(0), sp(1), AngleTolerance())
			res.Add(New CxArc(_orig, _radius, c(0), c(1), _plane))
		Next
		Return res
	End Function

	''' <summary>
	''' 获取不重叠部分: the parts of this arc that the other arc of the same circle leaves free; empty
	''' when the other curve is no arc of this circle.
	''' </summary>
	Public Overrides Function GetNoOverCurve(outcurve As CxCurve) As List(Of CxCurve)
		Dim res As New List(Of CxCurve)
		Dim sp As Double() = SpanOf(outcurve)
		If sp Is Nothing Then Return res
		Dim tol As Double = AngleTolerance()
		Dim cur As Double = _starAngle
		For Each c In CommonSpans(_starAngle, _endAngle, sp(0), sp(1), tol)
			If c(0) - cur > tol Then res.Add(New CxArc(_orig, _radius, cur, c(0), _plane))
			cur = Math.Max(cur, c(1))
		Next
		If _endAngle - cur > tol Then res.Add(New CxArc(_orig, _radius, cur, _endAngle, _plane))
		Return res
	End Function

	Protected Overrides Function GetBoundingBox() As CxBoundingBox
		Dim pts As New List(Of CxXYZ) From {Starxyz, Endxyz}
		Dim x As CxXYZ = _plane.XAxis, y As CxXYZ = _plane.YAxis
		' Each coordinate runs through its extremes at atan2(y_k, x_k) and half a turn later.
		For Each comp In New Double()() {New Double() {x.X, y.X}, New Double() {x.Y, y.Y}, New Double() {x.Z, y.Z}}
			If Math.Abs(comp(0)) + Math.Abs(comp(1)) < CxMath.ZeroTolerance Then Continue For
			Dim a0 As Double = CxMath.RadianToAngle(Math.Atan2(comp(1), comp(0)))
			For Each a In New Double() {a0, a0 + 180}
				For k As Integer = -2 To 2
					Dim ak As Double = a + 360 * k
					If ak >= _starAngle AndAlso ak <= _endAngle Then pts.Add(PointAt(ak))
				Next
			Next
		Next
		Return CxBoundingBox.CreateByXyzs(pts)
	End Function
End Class
