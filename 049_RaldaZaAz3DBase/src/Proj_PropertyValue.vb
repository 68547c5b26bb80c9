''' <summary>
''' Links a property value to a component type id and a hash id.
''' </summary>
Public Class Proj_PropertyValue
#Region "属性"

	Public Property cptTypeId As Integer

	Public Property hasdId As Integer

	Public Property proValue As String

#End Region
End Class
