''' <summary>
''' Base for all curves. Rotate and Move only build a transform and hand it to CreateTransformed, so
''' their result is whatever the subclass returns from that method.
''' </summary>
Public MustInherit Class CxCurve
	Inherits CxGeometryObject
	''' <summary>
	''' 获取曲线的长度
	''' </summary>
	Public MustOverride Function CalcDistance() As Double

	''' <summary>
	''' 获取当前曲线导数
	''' </summary>
	''' <param name="outpt">要获取导数的点</param>
	Public MustOverride Function ComputeDerivatives(outpt As CxXYZ) As CxXYZ

	''' <summary>
	''' 根据变换对象创建一个新的曲线
	''' </summary>
	''' <param name="ts">变换对象</param>
	Public MustOverride Function CreateTransformed(ts As CxTransform) As CxCurve

	''' <summary>
	''' Subclasses set both endpoints in their constructors. The public Starxyz and Endxyz
	''' properties only read them.
	''' </summary>
	Protected Property _starxyz As CxXYZ

	Public ReadOnly Property Starxyz As CxXYZ
		Get
			Return _starxyz
		End Get
	End Property
	Protected Property _endxyz As CxXYZ
	Public ReadOnly Property Endxyz As CxXYZ
		Get
			Return _endxyz
		End Get
	End Property

	''' <summary>
	''' 延伸曲线
	''' </summary>
	''' <param name="extendStartDist">延长起点坐标的距离 负为延伸 正为缩短</param>
	''' <param name="extendEndDist">延长终点坐标的距离 负为缩短 正为延伸</param>
	''' <returns>返回一个新的曲线对象</returns>
	Public MustOverride Function ExtendCurve(extendStartDist As Double, extendEndDist As Double) As CxCurve

	''' <summary>
	''' 延伸曲线
	''' </summary>
	''' <param name="sPt">延伸后起点坐标</param>
	''' <param name="ePt">延伸后终点坐标</param>
	'''<returns>返回一个新的曲线对象</returns>
	Public MustOverride Function ExtendCurve(sPt As CxXYZ, ePt As CxXYZ) As CxCurve

	''' <summary>
	''' dfb is a fraction of the curve. In CxLine and CxEllipse, 0 gives the start point and 1 gives
	''' the end point.
	''' </summary>
	Public MustOverride Function Evaluate(dfb As Double) As CxXYZ
	''' <summary>
	''' 获取重叠曲线
	''' </summary>
	Public MustOverride Function GetOverCurve(outcurve As CxCurve) As List(Of CxCurve)

	''' <summary>
	''' 获取不重叠部分
	''' </summary>
	Public MustOverride Function GetNoOverCurve(outcurve As CxCurve) As List(Of CxCurve)

	''' <summary>
	''' 计算点在曲线上的参数 默认被上必须靠在直线上
	''' </summary>
	Public MustOverride Function GetParameter(oupPt As CxXYZ) As Double

	''' <summary>
	''' 计算点到线上的距离
	''' </summary>
	''' <param name="outpt">外部点</param>
	Public MustOverride Function GetProjectDistance(outpt As CxXYZ) As Double
	''' <summary>
	''' 计算点到线上的投影点
	''' </summary>
	''' <param name="outpt">外部点</param>
	Public MustOverride Function GetProjectPt(outpt As CxXYZ) As CxXYZ

	''' <summary>
	''' 与其他曲线相交
	''' </summary>
	''' <param name="outcurve">外部曲线</param>
	''' <returns>返回相交点数组，如果退化，则只会返回起点</returns>
	Public MustOverride Function Intersect(outcurve As CxCurve, Optional boundThis As Boolean = True, Optional boundOther As Boolean = True) As List(Of CxXYZ)

	''' <summary>
	''' Unbounded test: only the projection distance is checked, not the endpoints. A distance of
	''' exactly 0.5 still counts as on the curve.
	''' </summary>
	Protected Function IsPtOnCurve(outPt As CxXYZ) As Boolean
		Dim dis As Double = Me.GetProjectDistance(outPt)
		If dis > 0.5 Then
			Return False
		End If
		Return True
	End Function

	''' <summary>
	''' 外部点是否在曲线上
	''' </summary>
	Public MustOverride Function IsOnCurve(outpt As CxXYZ, Optional bound As Boolean = True) As Boolean

	''' <summary>
	''' 判断是不是一个曲线
	''' </summary>
	''' <param name="outcurv">外部曲线</param>
	Public MustOverride Function IsSameCurve(outcurv As CxCurve, Optional bound As Boolean = True) As Boolean

	''' <summary>
	''' 求反,不改变自身
	''' </summary>
	Public MustOverride Function Reversed() As CxCurve
	''' <summary>
	''' 绕某一点旋转角度
	''' </summary>
	''' <param name="axis">旋转轴向量</param>
	''' <param name="oriPt">旋转参考点 面的轴旋转点</param>
	''' <param name="angle">角度</param>
	Public Function Rotate(axis As CxXYZ, oriPt As CxXYZ, angle As Double) As CxCurve
		Dim tsd As CxTransform = CxTransform.RotateTranform(axis, oriPt, angle)
		Return CreateTransformed(tsd)
	End Function
	''' <summary>
	''' 沿着某个方向移动一段距离
	''' </summary>
	''' <param name="spt">起始点</param>
	''' <param name="ept">移动之后的点</param>
	Public Function Move(spt As CxXYZ, ept As CxXYZ) As CxCurve
		' The offset is ept minus spt, so swapping the arguments moves the curve the opposite way.
		Dim xyz As CxXYZ = ept - spt
		Dim ts As CxTransform = CxTransform.TranslateTranform(xyz)
		Return CreateTransformed(ts)
	End Function
	''' <summary>
	''' 沿着某个方向移动一段距离
	''' </summary>
	''' <param name="moveVert">移动的向量</param>
	Public Function Move(moveVert As Object) As CxCurve
		' moveVert is passed as is to TranslateTranform, with no type check here.
		Dim ts As CxTransform = CxTransform.TranslateTranform(moveVert)
		Return CreateTransformed(ts)
	End Function

End Class
