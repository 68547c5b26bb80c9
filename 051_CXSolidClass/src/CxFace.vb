''' <summary>
''' 面: one or more outlines (CxOutline) on one surface. The normal points out of the solid the face
''' bounds. What a face does is in its outlines; most members read the first one.
''' </summary>
Public MustInherit Class CxFace
	Inherits CxGeometryObject
	Private ReadOnly _outlines As List(Of CxOutline)

	Protected Sub New(list As List(Of CxOutline))
		_outlines = list
	End Sub

	Public ReadOnly Property Outlines As List(Of CxOutline)
		Get
			Return _outlines
		End Get
	End Property

	''' <summary>外轮廓曲线 of the first outline</summary>
	Public ReadOnly Property LoopList As List(Of CxCurve)
		Get
			Return _outlines(0).LoopList
		End Get
	End Property

	''' <summary>内孔 of the first outline</summary>
	Public ReadOnly Property HoleList As List(Of List(Of CxCurve))
		Get
			Return _outlines(0).HoleList
		End Get
	End Property

	''' <summary>Every loop of every outline: each outer loop followed by its holes.</summary>
	Public ReadOnly Property CurveLoops As List(Of List(Of CxCurve))
		Get
			Dim res As New List(Of List(Of CxCurve))
			For Each o In _outlines
				res.Add(o.LoopList)
				res.AddRange(o.HoleList)
			Next
			Return res
		End Get
	End Property

	''' <summary>外轮廓起点 of the first outline</summary>
	Public ReadOnly Property Xyzs As List(Of CxXYZ)
		Get
			Return _outlines(0).Xyzs
		End Get
	End Property

	Public ReadOnly Property SurFace As CxSurface
		Get
			Return _outlines(0).Surface
		End Get
	End Property

	''' <summary>面积 of all outlines</summary>
	Public ReadOnly Property Area As Double
		Get
			Return _outlines.Sum(Function(o) o.Area)
		End Get
	End Property

	''' <summary>单位法向 at the point, or anywhere on the face without one.</summary>
	Public Function ComputeNormal(Optional pt As CxXYZ = Nothing) As CxXYZ
		Return _outlines(0).ComputeNormal(pt)
	End Function

	''' <summary>点到面所在曲面的投影点</summary>
	Public Function GetProjectPt(pt As CxXYZ) As CxXYZ
		Return _outlines(0).GetProjectPt(pt)
	End Function

	''' <summary>点到面所在曲面的距离</summary>
	Public Function GetProjectDistance(pt As CxXYZ) As Double
		Return pt.CalcDistance(GetProjectPt(pt))
	End Function

	''' <summary>平移</summary>
	Public Function Move(vec As CxXYZ) As CxFace
		Return CreateTransformed(CxTransform.TranslateTranform(vec))
	End Function

	Public MustOverride Function CreateTransformed(ts As CxTransform) As CxFace
	Public MustOverride Function GetExtendFace(extenLen As Double) As CxFace
	Public MustOverride Function GetMinDistByXYZ(outpt As CxXYZ) As Double
	Public MustOverride Function Intersect(pFace As CxFace) As List(Of CxCurve)
	Public MustOverride Function Intersect(curve As CxCurve, Optional isExpend As Boolean = True) As List(Of CxXYZ)
	''' <summary>同一个面，且法向相同</summary>
	Public MustOverride Function IsEqualFace(pFace As CxFace) As Boolean
	Public MustOverride Function IsIntersect(outline As CxFace) As Boolean
	''' <summary>同一个面，法向不论</summary>
	Public MustOverride Function IsSameFace(pFace As CxFace) As Boolean
	''' <summary>在同一曲面上</summary>
	Public MustOverride Function IsSimilaryFace(pFace As CxFace) As Boolean
	Public MustOverride Function IsVisible(outCurve As CxCurve, Optional isOnEdge As Boolean = False) As Boolean
	Public MustOverride Function IsVisible(Outxyz As CxXYZ, Optional isOnEdge As Boolean = False) As Boolean
	Public MustOverride Function Overlap(curve As CxCurve, Optional isExpend As Boolean = True) As OutlineCurveOverlapResult
	Public MustOverride Function Overlap(pFace As CxFace, Optional IsReverse As Boolean = False, Optional isUnionLine As Boolean = True) As List(Of CxFace)
	Public MustOverride Function Reversed() As CxFace

	Protected Overrides Function GetBoundingBox() As CxBoundingBox
		Return CxBoundingBox.CreateByXyzs(_outlines.SelectMany(Function(o) o.BoundPoints()))
	End Function

	''' <summary>
	''' 合并共面的面: planar faces of one plane and normal that share edges become one face (their
	''' common edges drop out); other faces are kept as they are.
	''' </summary>
	Public Shared Function UnionSameFace(listFace As List(Of CxFace)) As List(Of CxFace)
		Dim res As New List(Of CxFace)
		Dim groups As New List(Of List(Of CxPlanarFace))
		For Each f In listFace
			Dim pf As CxPlanarFace = TryCast(f, CxPlanarFace)
			If pf Is Nothing Then
				res.Add(f)
				Continue For
			End If
			Dim g = groups.FirstOrDefault(Function(x) x(0).Plane.IsSame(pf.Plane, True))
			If g Is Nothing Then
				groups.Add(New List(Of CxPlanarFace) From {pf})
			Else
				g.Add(pf)
			End If
		Next
		For Each g In groups
			If g.Count = 1 Then
				res.Add(g(0))
			Else
				res.AddRange(CxPlanarFace.MergeCoplanar(g))
			End If
		Next
		Return res
	End Function
End Class
