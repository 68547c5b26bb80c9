' Pairs an erroneous element with its error message, taking the element directly or from a
' BaseCptInfo wrapper.
Imports BIMBaseCS.Data

''' <summary>
''' 记录错误构件及错误信息
''' </summary>
Public Class ErrorInfo
    Public ErrorMsg As String
    ''' <summary>
    ''' 产生错误的构件
    ''' </summary>
    Public Elem As BPObject

    Public Sub New(ByVal elem As BPObject, ByVal errorMsg As String)
        Me.Elem = elem
        Me.ErrorMsg = errorMsg
    End Sub

    Public Sub New(ByVal elem As BaseCptInfo, ByVal errorMsg As String)
        ' Only the wrapped element is kept, so a Nothing argument throws here.
        Me.Elem = elem.elem
        Me.ErrorMsg = errorMsg
    End Sub

End Class
