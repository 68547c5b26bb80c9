' Writes a string to a file, creating it or replacing any existing content.
Imports System.IO
Public Class WrightClass
    Public Shared Sub Wright(ByVal str As String, ByVal path As String)
        Dim fs As FileStream = File.Create(path)
        Dim sw As New StreamWriter(fs)
        sw.Write(str)
        ' The writer's buffered text only reaches the file because of this flush.
        sw.Flush()
        fs.Close()
    End Sub

End Class
