''' <summary>
''' Base of curves, faces and solids. Box is worked out on first use from GetBoundingBox and kept:
''' the objects do not change after they are built.
''' </summary>
Public MustInherit Class CxGeometryObject
	Private _box As CxBoundingBox

	''' <summary>
	''' 包围盒
	''' </summary>
	Public ReadOnly Property Box As CxBoundingBox
		Get
			If _box Is Nothing Then
				_box = GetBoundingBox()
			End If
			Return _box
		End Get
	End Property

	Protected MustOverride Function GetBoundingBox() As CxBoundingBox
End Class
