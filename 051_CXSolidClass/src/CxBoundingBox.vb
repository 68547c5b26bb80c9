''' <summary>
''' 轴对齐包围盒
''' </summary>
Public Class CxBoundingBox
	Private ReadOnly _min As CxXYZ
	Private ReadOnly _max As CxXYZ

	''' <summary>
	''' The two corners may come in any order: Min and Max take the smaller and larger coordinate of each axis.
	''' </summary>
	Public Sub New(pt1 As CxXYZ, pt2 As CxXYZ)
		_min = New CxXYZ(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Min(pt1.Z, pt2.Z))
		_max = New CxXYZ(Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y), Math.Max(pt1.Z, pt2.Z))
	End Sub

	Public ReadOnly Property Min As CxXYZ
		Get
			Return _min
		End Get
	End Property
	Public ReadOnly Property Max As CxXYZ
		Get
			Return _max
		End Get
	End Property

	''' <summary>
	''' 由点集创建包围盒; Nothing for no points.
	''' </summary>
	Public Shared Function CreateByXyzs(xyzs As IEnumerable(Of CxXYZ)) As CxBoundingBox
		Dim first As Boolean = True
		Dim x1, y1, z1, x2, y2, z2 As Double
		For Each p In xyzs
			If first Then
				x1 = p.X : y1 = p.Y : z1 = p.Z : x2 = p.X : y2 = p.Y : z2 = p.Z
				first = False
			Else
				x1 = Math.Min(x1, p.X) : y1 = Math.Min(y1, p.Y) : z1 = Math.Min(z1, p.Z)
				x2 = Math.Max(x2, p.X) : y2 = Math.Max(y2, p.Y) : z2 = Math.Max(z2, p.Z)
			End If
		Next
		If first Then Return Nothing
		Return New CxBoundingBox(New CxXYZ(x1, y1, z1), New CxXYZ(x2, y2, z2))
	End Function

	''' <summary>
	''' 合并多个包围盒; Nothing entries are skipped.
	''' </summary>
	Friend Shared Function Union(boxes As IEnumerable(Of CxBoundingBox)) As CxBoundingBox
		Dim pts As New List(Of CxXYZ)
		For Each b In boxes
			If b Is Nothing Then Continue For
			pts.Add(b.Min)
			pts.Add(b.Max)
		Next
		Return CreateByXyzs(pts)
	End Function
End Class
