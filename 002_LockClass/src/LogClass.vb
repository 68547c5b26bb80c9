Imports System.IO

''' <summary>
''' The lock's error log: lines with their time, appended to LockClass.log beside this assembly. A log
''' that can't be written is left unwritten; logging never stops a check. Written from its callers;
''' the first commit lacks the class.
''' </summary>
Friend NotInheritable Class LogClass
    Private Shared ReadOnly syn As New Object()

    Public Shared Sub Writer(ByVal msg As String)
        Try
            Dim file As String = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "LockClass.log")
            SyncLock syn
                IO.File.AppendAllText(file, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", DateTime.Now, msg, Environment.NewLine))
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub
End Class
