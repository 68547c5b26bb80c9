''' <summary>
''' 平面: Origin with the unit axes XAxis and YAxis; Normal = XAxis × YAxis. Angles in the plane are
''' in degrees, counted from XAxis towards YAxis.
''' </summary>
Public Class CxPlane
	Inherits CxSurface
	Private ReadOnly _origin As CxXYZ
	Private ReadOnly _xAxis As CxXYZ
	Private ReadOnly _yAxis As CxXYZ
	Private ReadOnly _normal As CxXYZ

	''' <summary>
	''' yAxis only has to lie in the plane: it is made square to xAxis.
	''' </summary>
	Public Sub New(origin As CxXYZ, xAxis As CxXYZ, yAxis As CxXYZ)
		_origin = origin
		_xAxis = xAxis.Normalize()
		_normal = _xAxis.CrossProduct(yAxis).Normalize()
		_yAxis = _normal.CrossProduct(_xAxis)
	End Sub

	''' <summary>
	''' A horizontal plane keeps the world X axis; any other plane takes its horizontal direction
	''' BasisZ × normal as XAxis.
	''' </summary>
	Public Sub New(origin As CxXYZ, normal As CxXYZ)
		_origin = origin
		_normal = normal.Normalize()
		Dim x As CxXYZ = CxXYZ.BasisZ.CrossProduct(_normal)
		If x.GetLength() < 0.000001 Then
			x = CxXYZ.BasisX
		End If
		_xAxis = x.Normalize()
		_yAxis = _normal.CrossProduct(_xAxis)
	End Sub

	Public ReadOnly Property Origin As CxXYZ
		Get
			Return _origin
		End Get
	End Property
	Public ReadOnly Property XAxis As CxXYZ
		Get
			Return _xAxis
		End Get
	End Property
	Public ReadOnly Property YAxis As CxXYZ
		Get
			Return _yAxis
		End Get
	End Property
	Public ReadOnly Property Normal As CxXYZ
		Get
			Return _normal
		End Get
	End Property

	''' <summary>有符号距离: positive on the side the normal points to.</summary>
	Friend Function SignedDistance(pt As CxXYZ) As Double
		Return (pt - _origin).DotProduct(_normal)
	End Function

	Public Overrides Function GetProjectPt(pt As CxXYZ) As CxXYZ
		Return pt - _normal * SignedDistance(pt)
	End Function

	''' <summary>平面坐标 (along XAxis and YAxis) of a point, after projecting it onto the plane.</summary>
	Friend Function To2D(pt As CxXYZ) As Double()
		Dim v As CxXYZ = pt - _origin
		Return New Double() {v.DotProduct(_xAxis), v.DotProduct(_yAxis)}
	End Function

	Friend Function From2D(u As Double, v As Double) As CxXYZ
		Return _origin + _xAxis * u + _yAxis * v
	End Function

	''' <summary>
	''' 点相对圆心的角度: the angle of pt - orig in this plane, 0 to 360.
	''' </summary>
	Public Function GetAngleByLine(pt As CxXYZ, orig As CxXYZ) As Double
		Dim v As CxXYZ = pt - orig
		Dim a As Double = CxMath.RadianToAngle(Math.Atan2(v.DotProduct(_yAxis), v.DotProduct(_xAxis)))
		If a < 0 Then a += 360
		If a >= 360 Then a -= 360
		Return a
	End Function

	''' <summary>
	''' 圆周上的点: the point at angle (degrees) and radius r around center.
	''' </summary>
	Public Function GetExtendXyz(center As CxXYZ, angle As Double, r As Double) As CxXYZ
		Dim a As Double = CxMath.AngleToRadian(angle)
		Return center + _xAxis * (r * Math.Cos(a)) + _yAxis * (r * Math.Sin(a))
	End Function

	''' <summary>
	''' A line meets the plane once unless it runs parallel to it (then no point). An arc gives the
	''' points of its own circle that lie on the plane and within the arc.
	''' </summary>
	Public Overrides Function Intersect(curve As CxCurve) As List(Of CxXYZ)
		Dim pts As New List(Of CxXYZ)
		If TypeOf curve Is CxLine Then
			Dim st As CxXYZ = curve.Starxyz
			Dim d As CxXYZ = curve.Endxyz - st
			Dim den As Double = _normal.DotProduct(d)
			If Math.Abs(_normal.DotProduct(d.Normalize())) < CxMath.ZeroTolerance * 1000 Then
				Return pts
			End If
			pts.Add(st + d * (-SignedDistance(st) / den))
		ElseIf TypeOf curve Is CxArc Then
			Dim arc As CxArc = DirectCast(curve, CxArc)
			For Each p In arc.IntersectPlane(Me)
				If arc.IsOnCurve(p, True) Then pts.Add(p)
			Next
		End If
		Return pts
	End Function

	''' <summary>
	''' 平面内某角度的单位方向
	''' </summary>
	Public Function GetVectorByAngle(angle As Double) As CxXYZ
		Dim a As Double = CxMath.AngleToRadian(angle)
		Return _xAxis * Math.Cos(a) + _yAxis * Math.Sin(a)
	End Function

	''' <summary>
	''' 同一平面: parallel normals and the other origin within 0.38 of this plane.
	''' </summary>
	Public Overrides Function IsSame(surface As CxSurface, isSameDirect As Boolean) As Boolean
		Dim pl As CxPlane = TryCast(surface, CxPlane)
		If pl Is Nothing Then Return False
		If Not _normal.IsParallelVector(pl.Normal, CxMath.AngleTolerance) Then Return False
		If isSameDirect AndAlso _normal.DotProduct(pl.Normal) < 0 Then Return False
		Return Math.Abs(SignedDistance(pl.Origin)) <= CxMath.PointTolerance
	End Function

	''' <summary>变换后的平面</summary>
	Friend Function CreateTransformed(ts As CxTransform) As CxPlane
		Return New CxPlane(ts.TransformPt(_origin), ts.TransformVector(_xAxis), ts.TransformVector(_yAxis))
	End Function
End Class
