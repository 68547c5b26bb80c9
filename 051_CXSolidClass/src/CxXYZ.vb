''' <summary>
''' 三维点或向量，长度单位为毫米，角度为度。
''' Values do not change after construction: every operation returns a new CxXYZ.
''' </summary>
Public Class CxXYZ
	Private ReadOnly _x As Double
	Private ReadOnly _y As Double
	Private ReadOnly _z As Double

	Public Sub New(x As Double, y As Double, z As Double)
		_x = x
		_y = y
		_z = z
	End Sub

	Public ReadOnly Property X As Double
		Get
			Return _x
		End Get
	End Property
	Public ReadOnly Property Y As Double
		Get
			Return _y
		End Get
	End Property
	Public ReadOnly Property Z As Double
		Get
			Return _z
		End Get
	End Property

	Public Shared ReadOnly Property Zero As CxXYZ
		Get
			Return New CxXYZ(0, 0, 0)
		End Get
	End Property
	Public Shared ReadOnly Property BasisX As CxXYZ
		Get
			Return New CxXYZ(1, 0, 0)
		End Get
	End Property
	Public Shared ReadOnly Property BasisY As CxXYZ
		Get
			Return New CxXYZ(0, 1, 0)
		End Get
	End Property
	Public Shared ReadOnly Property BasisZ As CxXYZ
		Get
			Return New CxXYZ(0, 0, 1)
		End Get
	End Property

	Public Shared Operator +(a As CxXYZ, b As CxXYZ) As CxXYZ
		Return New CxXYZ(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
	End Operator
	Public Shared Operator -(a As CxXYZ, b As CxXYZ) As CxXYZ
		Return New CxXYZ(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
	End Operator
	Public Shared Operator -(a As CxXYZ) As CxXYZ
		Return New CxXYZ(-a.X, -a.Y, -a.Z)
	End Operator
	Public Shared Operator *(a As CxXYZ, d As Double) As CxXYZ
		Return New CxXYZ(a.X * d, a.Y * d, a.Z * d)
	End Operator
	Public Shared Operator *(d As Double, a As CxXYZ) As CxXYZ
		Return New CxXYZ(a.X * d, a.Y * d, a.Z * d)
	End Operator
	Public Shared Operator /(a As CxXYZ, d As Double) As CxXYZ
		Return New CxXYZ(a.X / d, a.Y / d, a.Z / d)
	End Operator

	''' <summary>
	''' 两点相同: the coordinates agree within 0.000001 (two Nothing are equal too).
	''' </summary>
	Public Shared Operator =(a As CxXYZ, b As CxXYZ) As Boolean
		If a Is Nothing OrElse b Is Nothing Then Return a Is b
		Return a.IsSameXyz(b, 0.000001)
	End Operator
	Public Shared Operator <>(a As CxXYZ, b As CxXYZ) As Boolean
		Return Not a = b
	End Operator

	''' <summary>点积</summary>
	Public Function DotProduct(v As CxXYZ) As Double
		Return X * v.X + Y * v.Y + Z * v.Z
	End Function

	''' <summary>叉积</summary>
	Public Function CrossProduct(v As CxXYZ) As CxXYZ
		Return New CxXYZ(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
	End Function

	''' <summary>模长的平方</summary>
	Public Function Squared() As Double
		Return X * X + Y * Y + Z * Z
	End Function

	''' <summary>模长</summary>
	Public Function GetLength() As Double
		Return Math.Sqrt(Squared())
	End Function

	''' <summary>
	''' 单位向量. A zero vector stays zero.
	''' </summary>
	Public Function Normalize() As CxXYZ
		Dim len As Double = GetLength()
		If len < CxMath.ZeroTolerance Then
			Return New CxXYZ(0, 0, 0)
		End If
		Return New CxXYZ(X / len, Y / len, Z / len)
	End Function

	Public Function IsZero(Optional tolerance As Double = CxMath.ZeroTolerance) As Boolean
		Return GetLength() <= tolerance
	End Function

	''' <summary>两点距离</summary>
	Public Function CalcDistance(pt As CxXYZ) As Double
		Return (Me - pt).GetLength()
	End Function

	''' <summary>
	''' 两点是否相同: no coordinate differs by more than tolerance.
	''' </summary>
	Public Function IsSameXyz(pt As CxXYZ, tolerance As Double) As Boolean
		If pt Is Nothing Then Return False
		Return Math.Abs(X - pt.X) <= tolerance AndAlso Math.Abs(Y - pt.Y) <= tolerance AndAlso Math.Abs(Z - pt.Z) <= tolerance
	End Function

	''' <summary>
	''' 沿方向移动一段距离后的点; vec need not be a unit vector.
	''' </summary>
	Public Function GetExtendXyz(vec As CxXYZ, dist As Double) As CxXYZ
		Return Me + vec.Normalize() * dist
	End Function

	''' <summary>
	''' 两向量的夹角 in degrees, 0 to 180.
	''' </summary>
	Public Function GetTowVectorAngle(v As CxXYZ) As Double
		Dim a As CxXYZ = Me.Normalize()
		Dim b As CxXYZ = v.Normalize()
		' atan2 of |a×b| and a·b stays exact for nearly parallel vectors, where acos loses digits.
		Return CxMath.RadianToAngle(Math.Atan2(a.CrossProduct(b).GetLength(), a.DotProduct(b)))
	End Function

	''' <summary>
	''' 向量平行（同向或反向）: the sine of the angle between them is at most tolerance.
	''' </summary>
	Public Function IsParallelVector(v As CxXYZ, tolerance As Double) As Boolean
		Return Me.Normalize().CrossProduct(v.Normalize()).GetLength() <= tolerance
	End Function

	''' <summary>
	''' 向量垂直: the cosine of the angle between them is at most tolerance.
	''' </summary>
	Public Function IsVerticalVector(v As CxXYZ, Optional tolerance As Double = CxMath.AngleTolerance) As Boolean
		Return Math.Abs(Me.Normalize().DotProduct(v.Normalize())) <= tolerance
	End Function

	''' <summary>
	''' 向量同向: parallel and pointing the same way.
	''' </summary>
	Public Function IsSameVector(v As CxXYZ, Optional tolerance As Double = CxMath.AngleTolerance) As Boolean
		Return IsParallelVector(v, tolerance) AndAlso Me.DotProduct(v) > 0
	End Function
End Class
