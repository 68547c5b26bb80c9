''' <summary>
''' Drawing caption for a fee code; islook starts at 0.
''' </summary>
Public Class Proj_Calc_QD_XMT
#Region "实例"

	Public Sub New()

	End Sub

#End Region


#Region "属性"

	''' <summary>
	'''  ID 
	''' </summary>
	''' <remarks></remarks>
	Public Property ID As Integer
	''' <summary>
	'''     '专业
	''' </summary>
	''' <remarks></remarks>
	Public Property PID As Integer

	''' <summary>
	'''     '费用编号
	''' </summary>
	''' <remarks></remarks>
	Public Property fx_No As String = ""
	''' <summary>
	'''  '图纸名称
	''' </summary>
	''' <remarks></remarks>
	Public Property tz_Na As String = ""
	''' <summary>
	'''  '图纸内容
	''' </summary>
	Public Property tz_Nr As String = ""

	''' <summary>
	''' Defaults to 1, like the other orderId fields here.
	''' </summary>
	Public Property orderId As Integer = 1
	''' <summary>
	'''     '是否在图中显示
	''' </summary>
	''' <remarks></remarks>
	Public Property islook As Integer = 0

#End Region
End Class
