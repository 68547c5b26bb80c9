''' <summary>
''' Strings default to empty, so they can be compared or written without null checks. [property]
''' defaults to "清单", the name of PatternTypeEnum value 1. PID is a String here.
''' </summary>
Public Class Proj_Template_Detail

#Region "属性"
	''' <summary>
	''' 计算模板ID
	''' </summary>
	''' <remarks></remarks>
	Public Property calc_template_Id As Integer

	''' <summary>
	''' 专业
	''' </summary>
	''' <remarks></remarks>
	Public Property Classid As Integer = 0

	''' <summary>
	''' ID
	''' </summary>
	''' <remarks></remarks>
	Public Property ID As Integer

	''' <summary>
	''' 父ID
	''' </summary>
	''' <remarks></remarks>
	Public Property PID As String = ""

	''' <summary>
	''' 清单No
	''' </summary>
	''' <remarks></remarks>
	Public Property qd_no As String = ""

	''' <summary>
	''' 清单名称
	''' </summary>
	''' <remarks></remarks>
	Public Property qd_name As String = ""

	''' <summary>
	''' 清单单位
	''' </summary>
	''' <remarks></remarks>
	Public Property qd_dw As String = ""


    ''' <summary>
    ''' 附表名字
    ''' </summary>
    Public Property fbName As String = ""

    ''' <summary>
    ''' 分项
    ''' </summary>
    Public Property countitem As String = ""

	''' <summary>
	''' 属性
	''' </summary>
	''' <remarks></remarks>
	Public Property [property] As String = "清单"

    ''' <summary>
    ''' 附加信息
    ''' </summary>
    Public Property addstr As String = ""


	''' <summary>
	''' 计算规则
	''' </summary>
	''' <remarks></remarks>
	Public Property calcrule As String = ""
	''' <summary>
	''' 计算公式
	''' </summary>
	''' <remarks></remarks>
	Public Property express As String = ""

#End Region
End Class
