''' <summary>
''' Shared globals: project and system folders, a database object, a log, a copy flag and defaults.
''' </summary>
Module PubProc

    Public ProjectPath As String
    Public SysPath As String
    Public sysData As New SqlDB.DbClass

    Public IsCopying As Boolean = False  '工程副本是否正在自动拷贝，该过程不能自动保存

    Public g_log As New CadLib.SysLog()
    Public g_lastMainFile As String = ""
    Public CADpaperid As Integer = -101

End Module
