''' <summary>
''' 圆柱面: the part of a cylinder between two arcs of one axis, held as a CxConicalOutline (a cylinder
''' is the cone whose two radii are equal).
''' </summary>
Public Class CxCylindricalFace
	Inherits CxFace

	Private Sub New(list As List(Of CxOutline))
		MyBase.New(list)
	End Sub

	''' <summary>pAxis defaults to the normal of downArc's plane.</summary>
	Public Shared Function Create(upArc As CxArc, downArc As CxArc, Optional pAxis As CxXYZ = Nothing) As CxCylindricalFace
		If pAxis Is Nothing Then pAxis = downArc.Plane.Normal
		Return New CxCylindricalFace(New List(Of CxOutline) From {New CxConicalOutline(upArc, downArc, pAxis)})
	End Function

	''' <summary>
	''' The two arcs of the face's edges, as CxConicalFace.GetUpArcAndDownArc finds them; arc2 (the lower
	''' one) is the arc whose centre lies nearer orig.
	''' </summary>
	Public Shared Function GetUpArcAndDownArc(listCurve As List(Of CxCurve), ByRef arc1 As CxArc, ByRef arc2 As CxArc, orig As CxXYZ) As Boolean
		Dim a1 As CxArc = Nothing, a2 As CxArc = Nothing
		If Not CxConicalFace.GetUpArcAndDownArc(listCurve, a1, a2) Then Return False
		If orig IsNot Nothing AndAlso a1.Orig.CalcDistance(orig) < a2.Orig.CalcDistance(orig) Then
			Dim t As CxArc = a1
			a1 = a2
			a2 = t
		End If
		arc1 = a1
		arc2 = a2
		Return True
	End Function

	''' <summary>圆柱的下圆弧; its plane's normal is the axis direction.</summary>
	Public ReadOnly Property Arc As CxArc
		Get
			Return DirectCast(Outlines(0), CxConicalOutline).DownArc
		End Get
	End Property

	Public Overrides Function CreateTransformed(ts As CxTransform) As CxFace
		Return New CxCylindricalFace(New List(Of CxOutline) From {Outlines(0).CreateTransformed(ts)})
	End Function

	Public Overrides Function GetExtendFace(extenLen As Double) As CxFace
		Return New CxCylindricalFace(New List(Of CxOutline) From {Outlines(0).GetExtendOutline(extenLen)})
	End Function

	Public Overrides Function GetMinDistByXYZ(outpt As CxXYZ) As Double
		Return Outlines(0).GetMinDistByXYZ(outpt)
	End Function

	Public Overrides Function Intersect(pFace As CxFace) As List(Of CxCurve)
		Return Outlines(0).Intersect(pFace.Outlines(0))
	End Function

	Public Overrides Function Intersect(curve As CxCurve, Optional isExpend As Boolean = True) As List(Of CxXYZ)
		Return Outlines(0).Intersect(curve, isExpend)
	End Function

	Public Overrides Function IsEqualFace(pFace As CxFace) As Boolean
		Return IsSameFace(pFace) AndAlso ComputeNormal().IsSameVector(pFace.ComputeNormal())
	End Function

	Public Overrides Function IsIntersect(outline As CxFace) As Boolean
		Return Intersect(outline).Count > 0
	End Function

	Public Overrides Function IsSameFace(pFace As CxFace) As Boolean
		Return Outlines(0).IsSameOutline(pFace.Outlines(0))
	End Function

	Public Overrides Function IsSimilaryFace(pFace As CxFace) As Boolean
		Return SurFace.IsSame(pFace.SurFace, False)
	End Function

	Public Overrides Function IsVisible(outCurve As CxCurve, Optional isOnEdge As Boolean = False) As Boolean
		Dim pieces As List(Of CxCurve) = Overlap(outCurve, False).OnlineCurveList
		Return Math.Abs(pieces.Sum(Function(c) c.CalcDistance()) - outCurve.CalcDistance()) <= CxMath.PointTolerance AndAlso
			(isOnEdge OrElse IsVisible(outCurve.Evaluate(0.5), False))
	End Function

	Public Overrides Function IsVisible(Outxyz As CxXYZ, Optional isOnEdge As Boolean = False) As Boolean
		Return Outlines(0).IsVisible(Outxyz, isOnEdge)
	End Function

	Public Overrides Function Overlap(curve As CxCurve, Optional isExpend As Boolean = True) As OutlineCurveOverlapResult
		Return Outlines(0).Overlap(curve, isExpend)
	End Function

	Public Overrides Function Overlap(pFace As CxFace, Optional IsReverse As Boolean = False, Optional isUnionLine As Boolean = True) As List(Of CxFace)
		Return Outlines(0).Overlap(pFace.Outlines(0), IsReverse, isUnionLine).Select(Function(o) CType(New CxCylindricalFace(New List(Of CxOutline) From {o}), CxFace)).ToList()
	End Function

	Public Overrides Function Reversed() As CxFace
		Return New CxCylindricalFace(New List(Of CxOutline) From {Outlines(0).Reversed()})
	End Function
End Class
