''' <summary>
''' Plain record: an integer key, a name and four more text fields, all starting empty.
''' </summary>
Public Class outWallInfo
    Public id As Integer = 0 '主键
    Public name As String = ""    '名称
    Public decris As String = ""
    Public yfqt As String = ""
    Public yfcz As String = ""
    Public yfjc As String = ""
    Public Sub New()

    End Sub
End Class
