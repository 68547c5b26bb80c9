''' <summary>
''' 坐标变换: a point p goes to Origin + p.X*BasisX + p.Y*BasisY + p.Z*BasisZ. Angles are in degrees and
''' rotations turn counterclockwise when looking against the axis (right-hand rule).
''' </summary>
Public Class CxTransform
	Private ReadOnly _origin As CxXYZ
	Private ReadOnly _basisX As CxXYZ
	Private ReadOnly _basisY As CxXYZ
	Private ReadOnly _basisZ As CxXYZ

	Public Sub New(origin As CxXYZ, basisX As CxXYZ, basisY As CxXYZ, basisZ As CxXYZ)
		_origin = origin
		_basisX = basisX
		_basisY = basisY
		_basisZ = basisZ
	End Sub

	Public Shared ReadOnly Property Identity As CxTransform
		Get
			Return New CxTransform(CxXYZ.Zero, CxXYZ.BasisX, CxXYZ.BasisY, CxXYZ.BasisZ)
		End Get
	End Property

	''' <summary>
	''' 变换点
	''' </summary>
	Public Function TransformPt(pt As CxXYZ) As CxXYZ
		Return _origin + TransformVector(pt)
	End Function

	''' <summary>
	''' 变换向量: the rotation part only, without the origin.
	''' </summary>
	Friend Function TransformVector(vec As CxXYZ) As CxXYZ
		Return _basisX * vec.X + _basisY * vec.Y + _basisZ * vec.Z
	End Function

	''' <summary>
	''' 平移变换
	''' </summary>
	Public Shared Function TranslateTranform(vec As CxXYZ) As CxTransform
		Return New CxTransform(vec, CxXYZ.BasisX, CxXYZ.BasisY, CxXYZ.BasisZ)
	End Function

	''' <summary>
	''' 绕过原点的轴旋转
	''' </summary>
	Public Shared Function RotateTranform(axis As CxXYZ, angle As Double) As CxTransform
		Return RotateTranform(axis, CxXYZ.Zero, angle)
	End Function

	''' <summary>
	''' 绕过 oriPt 的轴旋转 angle 度
	''' </summary>
	Public Shared Function RotateTranform(axis As CxXYZ, oriPt As CxXYZ, angle As Double) As CxTransform
		Dim k As CxXYZ = axis.Normalize()
		Dim a As Double = CxMath.AngleToRadian(angle)
		Dim c As Double = Math.Cos(a)
		Dim s As Double = Math.Sin(a)
		' Rodrigues: R v = v cos a + (k × v) sin a + k (k · v)(1 - cos a), applied to the unit axes.
		Dim rot As Func(Of CxXYZ, CxXYZ) = Function(v) v * c + k.CrossProduct(v) * s + k * (k.DotProduct(v) * (1 - c))
		Dim bx As CxXYZ = rot(CxXYZ.BasisX)
		Dim by As CxXYZ = rot(CxXYZ.BasisY)
		Dim bz As CxXYZ = rot(CxXYZ.BasisZ)
		' oriPt stays where it is: origin = oriPt - R oriPt.
		Dim org As CxXYZ = oriPt - (bx * oriPt.X + by * oriPt.Y + bz * oriPt.Z)
		Return New CxTransform(org, bx, by, bz)
	End Function

	''' <summary>
	''' 坐标系旋转: turns the frame of fromX and fromY onto the frame of toX and toY, about the world
	''' origin. The second direction of each pair only fixes the plane: it is made square to the first.
	''' </summary>
	Public Shared Function RotateCoordinateSystem(fromX As CxXYZ, fromY As CxXYZ, toX As CxXYZ, toY As CxXYZ) As CxTransform
		Dim f1 As CxXYZ = fromX.Normalize()
		Dim f3 As CxXYZ = f1.CrossProduct(fromY).Normalize()
		Dim f2 As CxXYZ = f3.CrossProduct(f1)
		Dim t1 As CxXYZ = toX.Normalize()
		Dim t3 As CxXYZ = t1.CrossProduct(toY).Normalize()
		Dim t2 As CxXYZ = t3.CrossProduct(t1)
		' R = T * F^T; its columns are the images of the world axes.
		Dim col As Func(Of Double, Double, Double, CxXYZ) = Function(a, b, c) t1 * a + t2 * b + t3 * c
		Dim bx As CxXYZ = col(f1.X, f2.X, f3.X)
		Dim by As CxXYZ = col(f1.Y, f2.Y, f3.Y)
		Dim bz As CxXYZ = col(f1.Z, f2.Z, f3.Z)
		Return New CxTransform(CxXYZ.Zero, bx, by, bz)
	End Function
End Class
