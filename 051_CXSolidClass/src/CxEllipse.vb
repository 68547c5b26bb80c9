' An elliptical arc in a plane, stored as a centre, a radius along the plane's X axis and one
' along its Y axis, and start and end angles in degrees. The constructor normalises the angles and
' computes both end points once. CalcDistance gets the arc length by numeric integration and
' caches it. Evaluate maps a 0–1 fraction linearly onto the angle span.
Imports System.Math
Public Class CxEllipse
	Inherits CxCurve
	Private _Orig As CxXYZ
	Private _starAngle As Double
	Private _endAngle As Double
	Private _RadiusX As Double
	Private _RadiusY As Double
	Private _plane As CxPlane

	Public ReadOnly Property Orig As CxXYZ
		Get
			Return _Orig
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
	Public ReadOnly Property RadiusX As Double
		Get
			Return _RadiusX
		End Get
	End Property
	Public ReadOnly Property RadiusY As Double
		Get
			Return _RadiusY
		End Get
	End Property

	Public Sub New(Orig As CxXYZ, rx As Double, ry As Double, starAng As Double, endAng As Double, plane As CxPlane)
		' Angles must strictly increase; equal or reversed angles throw.
		If starAng >= endAng Then
			Throw New Exception("起始角度必须大于终止，角度在0~720之间")
		End If
		' When both angles exceed 360 they drop one turn, so 400–500 becomes 40–140. A pair like
		' 300–420 is kept, so the end angle may stay above 360.
		If starAng > 360 AndAlso endAng > 360 Then
			starAng -= 360
			endAng -= 360
		End If

		_Orig = Orig
		_starAngle = starAng
		_endAngle = endAng
		_RadiusX = rx
		_RadiusY = ry
		_plane = plane
		' The point is Orig + rx·cos θ·XAxis + ry·sin θ·YAxis, with θ converted to radians.
		_starxyz = Orig + (RadiusX * Cos(starAng / 180 * PI)) * plane.XAxis + (RadiusY * Sin(starAng / 180 * PI)) * plane.YAxis
		_endxyz = Orig + (RadiusX * Cos(endAng / 180 * PI)) * plane.XAxis + (RadiusY * Sin(endAng / 180 * PI)) * plane.YAxis
	End Sub

	Public ReadOnly Property Plane As CxPlane
		Get
			Return _plane
		End Get
	End Property

	''' <summary>
	''' A cached length where 0 means not yet computed, so a zero-length result is recomputed on
	''' every call.
	''' </summary>
	Private lenght As Double = 0

	Public Overrides Function CalcDistance() As Double
		If lenght > 0 Then
			Return lenght
		End If
		Dim func As Func(Of Double, Double) = Function(angle)
												  ' The integrand is the speed |dP/dθ| over radians,
												  ' so 61-point Gaussian quadrature over the span
												  ' gives the arc length.
												  Return Sqrt((RadiusX * Sin(angle)) ^ 2 + (RadiusY * Cos(angle)) ^ 2)
											  End Function
		lenght = GaussianQuadrature.Integration(func, Me.StarAngle / 180 * PI, Me.EndAngle / 180 * PI, 61)
		Return lenght
	End Function

	Public Overrides Function Evaluate(dfb As Double) As CxXYZ
		Dim Aspan As Double = Me.EndAngle - Me.StarAngle
		' The fraction scales the angle, not the length: on 0–180, dfb 0.5 gives 90°, the point
		' Orig + ry·YAxis.
		Aspan = Aspan * dfb
		Dim A As Double = Me.StarAngle + Aspan
		Return Orig + (RadiusX * Cos(A / 180 * PI)) * Me.Plane.XAxis + (RadiusY * Sin(A / 180 * PI)) * Me.Plane.YAxis
	End Function
End Class
