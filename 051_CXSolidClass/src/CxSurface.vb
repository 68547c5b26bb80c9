''' <summary>
''' 曲面: the surface that carries a face (CxPlane for planar faces). Distances are in millimetres.
''' </summary>
Public MustInherit Class CxSurface
	''' <summary>点到曲面的投影点</summary>
	Public MustOverride Function GetProjectPt(pt As CxXYZ) As CxXYZ

	''' <summary>点到曲面的距离 (never negative)</summary>
	Public Function GetProjectDistance(pt As CxXYZ) As Double
		Return pt.CalcDistance(GetProjectPt(pt))
	End Function

	''' <summary>
	''' 曲线与曲面的交点. A line counts as unbounded here; callers check the points against the curve.
	''' </summary>
	Public MustOverride Function Intersect(curve As CxCurve) As List(Of CxXYZ)

	''' <summary>
	''' 是否同一曲面; with isSameDirect the normals must also point the same way.
	''' </summary>
	Public MustOverride Function IsSame(surface As CxSurface, isSameDirect As Boolean) As Boolean
End Class
