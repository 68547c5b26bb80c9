'存储二进制
Public Class ProjFileStorage
    Public Property Id As Integer = -1

    Public Property FileName As String = ""

    ''' <summary>
    ''' FileByte has no initial value, so it stays Nothing until bytes are assigned, unlike the
    ''' empty-string name fields.
    ''' </summary>
    Public Property FileByte As Byte()
    ''' <summary>
    ''' 数据库文件类型说明
    ''' </summary>
    ''' <returns></returns>
    Public Property FileType As String = ""

    Public Property FileVersion As String = ""

End Class
