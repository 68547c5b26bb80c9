''' <summary>
''' Holds one fee code's unit price together with its sheet name and an order number. The
''' constructor fills all four, turning the integer order into text because orderId is a string.
''' </summary>
Public Class Proj_Calc_QD_UnitPrice

#Region "属性"

	''' <summary>
	''' 费用编号
	''' </summary>
	''' <remarks></remarks>
	Public Property fx_No As String

	''' <summary>
	''' 单价
	''' </summary>
	''' <remarks></remarks>
	Public Property unitPrice As Double

    ''' <summary>
    ''' 表格名称
    ''' </summary>
    Public Property excelName As String

    Public Property orderId As String

#End Region

    Public Sub New(no As String, price As Double, excelName As String, Optional orderId As Integer = 1)
        Me._fx_No = no
        _unitPrice = price
        _excelName = excelName
        _orderId = orderId
    End Sub
End Class
