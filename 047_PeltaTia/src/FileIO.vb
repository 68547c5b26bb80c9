Imports System.IO
Imports System.Text

''' <summary>
''' 文本文件写入: the log file that LOG writes to. OpenWriteFile opens the file for appending (it is
''' created when missing), and WriteLine adds a line and flushes it at once, so the log is complete
''' even when the program stops. Written from LOG's calls; the first commit lacks the class.
''' </summary>
Public Class FileIO
    Private _writer As StreamWriter
    Private ReadOnly _syn As New Object()

    Public Sub OpenWriteFile(ByVal fileName As String)
        SyncLock _syn
            If _writer IsNot Nothing Then _writer.Dispose()
            _writer = New StreamWriter(fileName, True, Encoding.UTF8)
        End SyncLock
    End Sub

    Public Sub WriteLine(ByVal str As String)
        SyncLock _syn
            If _writer Is Nothing Then Return
            _writer.WriteLine(str)
            _writer.Flush()
        End SyncLock
    End Sub
End Class
