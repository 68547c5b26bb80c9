''' <summary>
''' Both windows share these values, so the latest double-click overwrites all three.
''' </summary>
Public Class LayoutCommInfo
    ''' <summary>
    ''' 标题
    ''' </summary>
    Public Shared Property fileName As String
    ''' <summary>
    ''' 路径
    ''' </summary>
    Public Shared Property filePath As String

    ''' <summary>
    ''' 当前窗体对象
    ''' </summary>
    Public Shared Property CurrentFrm As Form
End Class
