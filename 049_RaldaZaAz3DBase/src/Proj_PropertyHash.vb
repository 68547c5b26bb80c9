''' <summary>
''' Joins cptTypeId with three other integer ids; all four default to 0.
''' </summary>
Public Class Proj_PropertyHash
#Region "属性"

	''' <summary>
	''' 构建类型名称
	''' </summary>
	''' <remarks></remarks>
	Public Property cptTypeId As Integer

	''' <summary>
	''' 构建名称
	''' </summary>
	''' <remarks></remarks>
	Public Property PropertyHashId As Integer

	Public Property CptTypeHasdId As Integer

	Public Property cptInstanceHasdId As Integer

#End Region
End Class
