''' <summary>
''' Name and value are both text; IsProper is an integer, zero by default.
''' </summary>
Public Class Lay_param
    Public pid As Integer
    ''' <summary>
    ''' 参数名
    ''' </summary>
    ''' <remarks></remarks>
    Public name As String
    ''' <summary>
    ''' 参数值
    ''' </summary>
    ''' <remarks></remarks>
    Public value As String

    ''' <summary>
    ''' 是否正确
    ''' </summary>
    ''' <remarks></remarks>
    Public IsProper As Integer
End Class
