' Appends one timestamped line per call to a text file in a FunctionLog folder beside the
' executing assembly, and skips the write when the file was last written within about two seconds.
' The instance overload stores the version and title in shared fields that the shared overload
' also prints, so the shared overload shows them as empty until an instance call has run.
Imports System
Imports System.IO
Imports System.Reflection
Public Class LogTextClass
    ''' <summary>
    ''' These fields are set only by the instance WriteLogText and are read by both overloads.
    ''' </summary>
    Private Shared vers As String
    Private Shared title As String
    Public Sub WriteLogText(ByVal TransactionName As IList(Of String), ByVal evers As String, ByVal etitle As String)
        vers = evers
        title = etitle
        Dim dir As String = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\FunctionLog\"

        Dim logfile As String = "PELVEVIO.txt"
        logfile = dir + "\" + logfile
        If Not System.IO.Directory.Exists(dir) Then
            System.IO.Directory.CreateDirectory(dir)
        End If
        Dim fs As FileStream
        ' existed is captured before the stream opens, because opening creates the file; a newly
        ' created file skips the time check.
        Dim existed As Boolean = File.Exists(logfile)

        If existed Then
            fs = New FileStream(logfile, FileMode.Append, FileAccess.Write)
        Else
            fs = New FileStream(logfile, FileMode.Create, FileAccess.Write)
        End If
        '判断2秒内是否记录，是，退出,否，记录。。。
        If existed AndAlso CanWriteLogByTDOA(logfile) = False Then
            fs.Close()
            Return
        End If
        ' Nothing, an empty list, or a first entry of "Everything" writes nothing; only the first
        ' entry is ever logged.
        If Not TransactionName Is Nothing AndAlso TransactionName.Count > 0 AndAlso TransactionName(0) <> "Everything" Then
            Dim sw As New StreamWriter(fs)
            sw.WriteLine("Revit版本：" + vers + "   ---   " + "项目名称：" + title + "   ---   " + "操作时间：" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "   ---   " + "操作：" + TransactionName(0))
            sw.Close()
            fs.Close()
        Else
            fs.Close()
        End If
    End Sub
    Public Shared Sub WriteLogText(ByVal dysfunction As String)
        Dim dir As String = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\FunctionLog\"

        Dim logfile As String = "PELVEVIO.txt"
        logfile = dir + "\" + logfile
        If Not System.IO.Directory.Exists(dir) Then
            System.IO.Directory.CreateDirectory(dir)
        End If
        Dim fs As FileStream
        Dim existed As Boolean = File.Exists(logfile)

        If existed Then
            fs = New FileStream(logfile, FileMode.Append, FileAccess.Write)
        Else
            fs = New FileStream(logfile, FileMode.Create, FileAccess.Write)
        End If
        '判断2秒内是否记录，是，退出,否，记录。。。
        If existed AndAlso CanWriteLogByTDOA(logfile) = False Then
            fs.Close()
            Return
        End If
        If Not dysfunction Is Nothing Then
            Dim sw As New StreamWriter(fs)
            sw.WriteLine("Revit版本：" + vers + "   ---   " + "项目名称：" + title + "   ---   " + "操作时间：" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "   ---   " + "操作：" + dysfunction)
            sw.Close()
            fs.Close()
        Else
            fs.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when the last write falls in the same calendar minute as now and within 2
    ''' seconds; e.g. 10:15:03 against 10:15:05 is blocked, while 10:15:59 against 10:16:00 is
    ''' allowed because the minutes differ.
    ''' </summary>
    Public Shared Function CanWriteLogByTDOA(ByVal sFileName As String) As Boolean
        Dim t As System.IO.FileInfo = New System.IO.FileInfo(sFileName)
        Dim dLW As DateTime = t.LastWriteTime
        Dim dNow As DateTime = DateTime.Now
        If dLW.Year = dNow.Year AndAlso dLW.Month = dNow.Month AndAlso dLW.Day = dNow.Day AndAlso dLW.Hour = dNow.Hour AndAlso dLW.Minute = dNow.Minute Then
            If Math.Abs(dNow.Second - dLW.Second) <= 2 Then
                CanWriteLogByTDOA = False
            Else
                CanWriteLogByTDOA = True
            End If
        Else
            CanWriteLogByTDOA = True
        End If
    End Function
End Class
