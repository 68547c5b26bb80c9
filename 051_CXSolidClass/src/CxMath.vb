''' <summary>
''' 角度与弧度换算，以及几何计算的容差（长度单位毫米）。
''' </summary>
Public Class CxMath
	''' <summary>向量长度小于此值视为零向量</summary>
	Friend Const ZeroTolerance As Double = 0.000000001
	''' <summary>方向比较的默认容差（单位向量叉积或点积的大小）</summary>
	Friend Const AngleTolerance As Double = 0.001
	''' <summary>
	''' Two points closer than this are one point; 0.38 mm is what CxLine and the callers use.
	''' </summary>
	Friend Const PointTolerance As Double = 0.38

	Public Shared Function AngleToRadian(angle As Double) As Double
		Return angle * Math.PI / 180.0
	End Function

	Public Shared Function RadianToAngle(radian As Double) As Double
		Return radian * 180.0 / Math.PI
	End Function
End Class
