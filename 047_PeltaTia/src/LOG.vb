' Writes log lines to a file opened once in the shared constructor. Every overload ends in
' log(String, Integer), which replaces Nothing with a marker and writes the text followed by a
' line break. error adds an error tag and level 10.
Imports System.Text
Imports System.Reflection

Public Class LOG
    Public Shared _log As New StringBuilder
    Private Shared fio As FileIO

    Shared Sub New()
        fio = New FileIO
        ' The name is appended straight to the assembly's full path, so a library at ...\Addin.dll
        ' logs to ...\Addin.dll运行日志.log.
        fio.OpenWriteFile(Assembly.GetExecutingAssembly().Location & "运行日志.log")
    End Sub


    '分级别打印log
    Public Shared min As Integer = 0
    Public Shared max As Integer = 10
    Private Shared syn As New Object()

    Public Shared Sub [error](ByVal str As Object)
        log("【error】" & str, 10)
    End Sub

    Public Shared Sub log(ByVal str As String, ByVal level As Integer)
        If str Is Nothing Then
            str = "【null】"
        End If
        fio.WriteLine(str & vbCrLf)
    End Sub

    Public Shared Sub log(ByVal p As Object, ByVal level As Integer)
        ' Nothing is passed on as a Nothing string, so the String overload writes the null marker
        ' instead of throwing on ToString.
        log(If(p Is Nothing, DirectCast(Nothing, String), p.ToString()), level)
    End Sub

    Public Shared Sub log(ByVal str As Object)
        log(str, 0)
    End Sub

End Class
