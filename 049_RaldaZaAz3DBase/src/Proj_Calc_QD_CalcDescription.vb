''' <summary>
''' One calculation note for a fee code.
''' </summary>
Public Class Proj_Calc_QD_CalcDescription

#Region "属性"

	''' <summary>
	''' 主键
	''' </summary>
	''' <remarks></remarks>
	Public Property ID As Integer

	''' <summary>
	''' 父ID
	''' </summary>
	''' <remarks></remarks>
	Public Property PID As Integer

	''' <summary>
	''' 费用编号
	''' </summary>
	''' <remarks></remarks>
	Public Property fx_No As String = ""

	''' <summary>
	''' 内容
	''' </summary>
	''' <remarks></remarks>
	Public Property Nr As String = ""

	''' <summary>
	''' 排序号
	''' </summary>
	''' <remarks></remarks>
	Public Property orderId As Integer = 1

#End Region
#Region "实例"

	Public Sub New()

	End Sub
	''' <summary>
	''' Sets the backing fields directly. order defaults to 1, the same as orderId when the
	''' parameterless constructor is used.
	''' </summary>
	Sub New(id As Integer, pid As Integer, fx_no As String, nr As String, Optional order As Integer = 1)
		_id = id
		_pid = pid
		_fx_no = fx_no
		_nr = nr
		_orderid = order
	End Sub


#End Region

End Class
