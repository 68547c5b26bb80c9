''' <summary>
''' 面的轮廓: one bounded piece of a surface, an outer loop with its holes. A face (CxFace) holds one
''' or more of them; CxPlanarOutline is a piece of a plane, CxConicalOutline a piece of a cone or
''' cylinder.
''' </summary>
Public MustInherit Class CxOutline
	''' <summary>外轮廓, running counterclockwise about the outline's normal</summary>
	Public MustOverride ReadOnly Property LoopList As List(Of CxCurve)
	''' <summary>内孔, each running the other way</summary>
	Public MustOverride ReadOnly Property HoleList As List(Of List(Of CxCurve))
	Public MustOverride ReadOnly Property Surface As CxSurface
	Public MustOverride ReadOnly Property Area As Double
	''' <summary>单位法向 at the point (or anywhere when pt is Nothing), pointing out of the solid</summary>
	Public MustOverride Function ComputeNormal(pt As CxXYZ) As CxXYZ
	Public MustOverride Function GetProjectPt(pt As CxXYZ) As CxXYZ
	Public MustOverride Function CreateTransformed(ts As CxTransform) As CxOutline
	''' <summary>The outline grown by extenLen all round (shrunk for a negative value).</summary>
	Public MustOverride Function GetExtendOutline(extenLen As Double) As CxOutline
	''' <summary>点到轮廓的最短距离</summary>
	Public MustOverride Function GetMinDistByXYZ(outpt As CxXYZ) As Double
	''' <summary>与另一轮廓的交线</summary>
	Public MustOverride Function Intersect(outline As CxOutline) As List(Of CxCurve)
	''' <summary>
	''' 与曲线的交点 on the outline; isExpend takes the curve as its whole line or circle.
	''' </summary>
	Public MustOverride Function Intersect(curve As CxCurve, isExpend As Boolean) As List(Of CxXYZ)
	Public MustOverride Function IsSameOutline(outline As CxOutline) As Boolean
	''' <summary>点是否在轮廓上; points on the edges count only with isOnEdge.</summary>
	Public MustOverride Function IsVisible(outxyz As CxXYZ, isOnEdge As Boolean) As Boolean
	''' <summary>曲线落在轮廓上的部分</summary>
	Public MustOverride Function Overlap(curve As CxCurve, isExpend As Boolean) As OutlineCurveOverlapResult
	''' <summary>与另一轮廓重叠的部分</summary>
	Public MustOverride Function Overlap(outline As CxOutline, isReverse As Boolean, isUnionLine As Boolean) As List(Of CxOutline)
	''' <summary>法向反转</summary>
	Public MustOverride Function Reversed() As CxOutline

	''' <summary>外轮廓起点</summary>
	Public ReadOnly Property Xyzs As List(Of CxXYZ)
		Get
			Return LoopList.Select(Function(c) c.Starxyz).ToList()
		End Get
	End Property

	''' <summary>The planar pieces (outer polygon first, then holes) the outline is drawn with, normal outward.</summary>
	Friend MustOverride Function ToPolygons() As List(Of List(Of CxXYZ))

	''' <summary>∫ p·n dA over the outline, with n pointing out of the solid (three times its share of the volume).</summary>
	Friend MustOverride Function FluxIntegral() As Double

	''' <summary>Points that bound the outline, for its box.</summary>
	Friend Overridable Function BoundPoints() As List(Of CxXYZ)
		Dim pts As New List(Of CxXYZ)
		For Each c In LoopList
			pts.Add(c.Box.Min)
			pts.Add(c.Box.Max)
		Next
		Return pts
	End Function
End Class

''' <summary>
''' 曲线与轮廓的重叠结果: OnlineCurveList holds the pieces of the curve that lie on the outline
''' (inside it or along its edges), in the curve's direction.
''' </summary>
Public Class OutlineCurveOverlapResult
	Private ReadOnly _online As List(Of CxCurve)

	Friend Sub New(online As List(Of CxCurve))
		_online = online
	End Sub

	Public ReadOnly Property OnlineCurveList As List(Of CxCurve)
		Get
			Return _online
		End Get
	End Property
End Class
