''' <summary>
''' One user-defined report column for a specialty and component type. The Integer fields all start
''' at 0. Per the summaries below, that means isTotal is off, the sort is descending (ascending =
''' 0), and totalMode is sum (0).
''' </summary>
Public Class userdefine_report_character

#Region "属性"
	''' <summary>
	''' 主键
	''' </summary>
	''' <remarks></remarks>
	Public Property id As Integer

	''' <summary>
	''' 专业
	''' </summary>
	Public Property specName As String

	''' <summary>
	''' 构件类型
	''' </summary>
	Public Property typename As String

	''' <summary>
	''' 属性名
	''' </summary>
	''' <remarks></remarks>
	Public Property characterName As String

	''' <summary>
	''' 排序号
	''' </summary>
	''' <remarks></remarks>
	Public Property orderIndex As Integer

	''' <summary>
	''' 该属性是否启用
	''' </summary>
	''' <remarks></remarks>
	Public Property state As Integer

	''' <summary>
	''' 属性是否用于汇总 0不参与排序汇总，1参与排序汇总
	''' </summary>
	''' <remarks></remarks>
	Public Property isTotal As Integer

	''' <summary>
	''' 汇总时，该属性在汇总列表中的序号
	''' </summary>
	''' <remarks></remarks>
	Public Property totalIndex As Integer

	''' <summary>
	''' 该属性的排序方式  1升序 0降序
	''' </summary>
	''' <remarks></remarks>
	Public Property ascending As Integer

	''' <summary>
	''' 是否筛选
	''' </summary>
	Public Property isFilter As Integer

	''' <summary>
	''' 筛选符号
	''' </summary>
	Public Property filterSymbol As String

	''' <summary>
	''' 筛选的值
	''' </summary>
	Public Property filterValue As String

	''' <summary>
	''' 空值是否匹配
	''' </summary>
	Public Property isParameter As Integer

	''' <summary>
	''' 空值匹配值
	''' </summary>
	Public Property parameterValue As String

	''' <summary>
	''' 空值匹配单位
	''' </summary>
	Public Property parameterUnit As String

	''' <summary>
	''' 是否合并
	''' </summary>
	Public Property isUnion As Integer

	''' <summary>
	''' 0:求和 1：取唯一值  2：提取数值汇总求和 3：累加
	''' </summary>
	Public Property totalMode As Integer

    ''' <summary>
    ''' 是否为 Revit 属性
    ''' </summary>
    Public Property IsRevit As Boolean
#End Region
End Class
