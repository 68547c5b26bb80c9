''' <summary>
''' 窗体工具类
''' </summary>
''' <remarks></remarks>
Public Class Caption
    Public ClassName As String      '窗体或用户控制件类名
    Public gj As String        '窗体标题栏显示文本
    ''' <summary>
    ''' Stores both arguments unchanged; Nothing or empty strings are accepted.
    ''' </summary>
    Public Sub New(className As String, caption As String)
        Me.ClassName = className
        Me.gj = caption      '窗体显示标题
    End Sub
End Class
