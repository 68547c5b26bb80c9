''' <summary>
''' Links a property name to a component type id and a hash id.
''' </summary>
Public Class Proj_PropertyName
#Region "属性"

	Public Property cptTypeId As Integer

	Public Property hasdId As Integer

	Public Property proName As String

#End Region
End Class
