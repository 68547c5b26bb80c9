''' <summary>
''' Log shows each message in a modal message box; nothing is stored.
''' </summary>
Public Class SysLog
    Sub Log(ByVal LogInfo As String)
        MsgBox(LogInfo)
    End Sub
End Class
