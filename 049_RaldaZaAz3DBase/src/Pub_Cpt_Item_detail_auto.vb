''' <summary>
''' One bill-of-quantities template line. Unlike Proj_Template_Detail, PID is Integer here, every
''' string starts as Nothing, and [property] has no default.
''' </summary>
Public Class pub_cpt_item_detail_auto

#Region "属性"
	''' <summary>
	''' 专业标识
	''' </summary>
	''' <remarks></remarks>
	Public Property parent_id As String

	''' <summary>
	''' 专业
	''' </summary>
	''' <remarks></remarks>
	Public Property Classid As Integer

	''' <summary>
	''' 主键
	''' </summary>
	''' <remarks></remarks>
	Public Property id As Integer

	''' <summary>
	''' 父ID
	''' </summary>
	''' <remarks></remarks>
	Public Property PID As Integer

	''' <summary>
	''' 分项
	''' </summary>
	''' <remarks></remarks>
	Public Property countitem As String

	''' <summary>
	''' 清单编号
	''' </summary>
	''' <remarks></remarks>
	Public Property qd_no As String

	''' <summary>
	''' 清单名称
	''' </summary>
	''' <remarks></remarks>
	Public Property qd_name As String

	''' <summary>
	''' 单位
	''' </summary>
	''' <remarks></remarks>
	Public Property qd_dw As String

	''' <summary>
	''' 单体
	''' </summary>
	''' <remarks></remarks>
	Public Property [property] As String

    ''' <summary>
    ''' 附加信息
    ''' </summary>
    ''' <remarks></remarks>
    Public Property addstr As String

    ''' <summary>
    ''' 计算规则
    ''' </summary>
    ''' <remarks></remarks>
    Public Property calcrule As String

	''' <summary>
	''' 计算公式
	''' </summary>
	''' <remarks></remarks>
	Public Property express As String

    ''' <summary>
    ''' 附表名字
    ''' </summary>
    Public Property fbName As String

#End Region
End Class
