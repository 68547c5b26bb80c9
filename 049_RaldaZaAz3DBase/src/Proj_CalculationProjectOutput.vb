''' <summary>
''' Flat output row of the bill of quantities. No member has an initializer, so the strings start as
''' Nothing and Year and OrderId start at 0.
''' </summary>
Public Class Proj_CalculationProjectOutput

#Region "工程量清单实体的属性"
	''' <summary>
	''' 分系统专业
	''' </summary>
	''' <remarks></remarks>
	Public Property SpecialtyName As String
	''' <summary>
	''' 工程类别
	''' </summary>
	''' <remarks></remarks>
	Public Property CptClass As String
	''' <summary>
	''' 清单编号
	''' </summary>
	''' <remarks></remarks>
	Public Property ProjectCode As String
	''' <summary>
	''' 项目名称
	''' </summary>
	''' <remarks></remarks>
	Public Property ProjectName As String
	''' <summary>
	''' 计算项目
	''' </summary>
	''' <remarks></remarks>
	Public Property CalcuItem As String
	''' <summary>
	''' 单位
	''' </summary>
	''' <remarks></remarks>
	Public Property Dw As String

	''' <summary>
	''' 描述
	''' </summary>
	''' <remarks></remarks>
	Public Property Description As String
	''' <summary>
	''' 附加工程
	''' </summary>
	''' <remarks></remarks>
	Public Property fjcc As String

	''' <summary>
	''' 省份名称
	''' </summary>
	Public Property ProvinceName As String

	''' <summary>
	''' 年份
	''' </summary>
	Public Property Year As Integer
	Public Property Remark As String
	Public Property OrderId As Integer

#End Region
End Class
