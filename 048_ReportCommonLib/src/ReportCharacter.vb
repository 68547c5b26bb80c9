''' <summary>
''' One report attribute setting for a type within a specialty. Its flags are stored as
''' Integers. The row sorters below read ascending = 0 as descending order for a column with the
''' same name.
''' </summary>
Public Class ReportCharacter
	''' <summary>
	'''报表特性ID
	''' </summary>
       Public id As Integer
	''' <summary>
	'''专业名称
	''' </summary>
       Public specName As String
	''' <summary>
	'''类型名称
	''' </summary>
       Public typename As String
       ''' <summary>
       '''特性名称
       ''' </summary>
       Public characterName As String
	''' <summary>
	'''顺序号
	''' </summary>
       Public orderIndex As Integer
	''' <summary>
	'''启用状态
	''' </summary>
       Public state As Integer
	''' <summary>
	'''是否汇总
	''' </summary>
       Public isTotal As Integer
	''' <summary>
	'''汇总排列序号
	''' </summary>
       Public totalIndex As Integer
       ''' <summary>
       '''升降序
       ''' </summary>
       Public ascending As Integer
	''' <summary>
	'''是否筛选
	''' </summary>
       Public isFilter As Integer
	''' <summary>
	'''筛选符号
	''' </summary>
       Public filterSymbol As String
	''' <summary>
	'''筛选值
	''' </summary>
       Public filterValue As String
       ''' <summary>
       ''' 是否参数
       ''' </summary>
       Public isParameter As Integer
       ''' <summary>
       ''' 参数值
       ''' </summary>
       Public parameterValue As String
       ''' <summary>
       ''' 参数单位
       ''' </summary>
       Public parameterUnit As String
       Public isUnion As Integer
       ''' <summary>
       ''' 汇总方式
       ''' </summary>
       Public totalMode As Integer
       ''' <summary>
       ''' Copies every field into a new object, so the copy can be edited without changing this
       ''' one. A field added to the class must also be added here, or copies will lose its value.
       ''' </summary>
       Public Function ToCopy() As ReportCharacter
           Dim newc As New ReportCharacter
           newc.id = Me.id
           newc.specName = Me.specName
           newc.typename = Me.typename
           newc.characterName = Me.characterName
           newc.orderIndex = Me.orderIndex
           newc.state = Me.state
           newc.isTotal = Me.isTotal
           newc.totalIndex = Me.totalIndex
           newc.ascending = ascending
           newc.isFilter = Me.isFilter
           newc.filterSymbol = Me.filterSymbol
           newc.filterValue = Me.filterValue
           newc.isParameter = Me.isParameter
           newc.parameterUnit = Me.parameterUnit
           newc.parameterValue = Me.parameterValue
           newc.isUnion = Me.isUnion
           newc.totalMode = Me.totalMode
           Return newc
       End Function
End Class
