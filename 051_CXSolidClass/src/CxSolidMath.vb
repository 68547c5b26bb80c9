''' <summary>
''' 曲线的截取与合并. A curve parameter is the fraction along it: 0 at the start, 1 at the end, and
''' beyond those outside the curve (for an arc, a fraction of its sweep).
''' </summary>
Public Class CxSolidMath
	''' <summary>The parameter of a point on the curve's line or circle, not clamped.</summary>
	Friend Shared Function ParamOf(curve As CxCurve, pt As CxXYZ) As Double
		If TypeOf curve Is CxArc Then
			Dim a As CxArc = DirectCast(curve, CxArc)
			Dim ang As Double = a.Plane.GetAngleByLine(pt, a.Orig)
			Dim span As Double = a.EndAngle - a.StarAngle
			' Put the angle where it is nearest the arc: within the sweep, or just before or after it.
			While ang < a.StarAngle - (360 - span) / 2
				ang += 360
			End While
			While ang >= a.StarAngle + span + (360 - span) / 2
				ang -= 360
			End While
			Return (ang - a.StarAngle) / span
		End If
		Dim d As CxXYZ = curve.Endxyz - curve.Starxyz
		Return (pt - curve.Starxyz).DotProduct(d) / d.Squared()
	End Function

	''' <summary>
	''' 按参数截取曲线: the piece from parameter sParam to eParam (either order keeps the curve's
	''' direction when sParam &lt; eParam, and runs the other way when sParam &gt; eParam).
	''' </summary>
	Public Shared Function GetCurveByTwoParam(curve As CxCurve, sParam As Double, eParam As Double) As CxCurve
		If TypeOf curve Is CxArc Then
			Dim a As CxArc = DirectCast(curve, CxArc)
			Dim span As Double = a.EndAngle - a.StarAngle
			Dim s As Double = a.StarAngle + span * Math.Min(sParam, eParam)
			Dim e As Double = a.StarAngle + span * Math.Max(sParam, eParam)
			Dim piece As CxCurve = New CxArc(a.Orig, a.Radius, s, e, a.Plane)
			Return If(sParam > eParam, piece.Reversed(), piece)
		End If
		Dim d As CxXYZ = curve.Endxyz - curve.Starxyz
		Return New CxLine(curve.Starxyz + d * sParam, curve.Starxyz + d * eParam)
	End Function

	''' <summary>
	''' 按两点截取曲线: the piece between the points' projections onto the curve's line or circle, in
	''' the curve's direction.
	''' </summary>
	Public Shared Function GetCurveByTwoPoint(curve As CxCurve, startPt As CxXYZ, endPt As CxXYZ) As CxCurve
		Dim s As Double = ParamOf(curve, curve.GetProjectPt(startPt))
		Dim e As Double = ParamOf(curve, curve.GetProjectPt(endPt))
		Return GetCurveByTwoParam(curve, Math.Min(s, e), Math.Max(s, e))
	End Function

	''' <summary>
	''' 合并同一方向的线段: each line that follows a line of the same direction (within 0.025) and
	''' starts within dist of its end is joined to it; arcs of one circle that follow each other are
	''' joined too. Other curves are kept as they are, in order.
	''' </summary>
	Public Shared Function MergeSameCurve(listCurve As List(Of CxCurve), dist As Double) As List(Of CxCurve)
		Dim res As New List(Of CxCurve)
		For Each c In listCurve
			If res.Count > 0 Then
				Dim last As CxCurve = res(res.Count - 1)
				If last.Endxyz.CalcDistance(c.Starxyz) <= dist Then
					If TypeOf last Is CxLine AndAlso TypeOf c Is CxLine Then
						Dim d1 As CxXYZ = last.Endxyz - last.Starxyz, d2 As CxXYZ = c.Endxyz - c.Starxyz
						If d1.IsParallelVector(d2, 0.025) AndAlso d1.DotProduct(d2) > 0 Then
							res(res.Count - 1) = New CxLine(last.Starxyz, c.Endxyz)
							Continue For
						End If
					ElseIf TypeOf last Is CxArc AndAlso TypeOf c Is CxArc AndAlso last.IsSameCurve(c, False) Then
						Dim a As CxArc = DirectCast(last, CxArc)
						If a.Plane.Normal.DotProduct(DirectCast(c, CxArc).Plane.Normal) > 0 Then
							res(res.Count - 1) = New CxArc(a.Orig, a.Radius, a.StarAngle, a.EndAngle + (DirectCast(c, CxArc).EndAngle - DirectCast(c, CxArc).StarAngle), a.Plane)
							Continue For
						End If
					End If
				End If
			End If
			res.Add(c)
		Next
		Return res
	End Function
End Class
