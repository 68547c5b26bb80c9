Namespace Global.LogLib
    ''' <summary>
    ''' 日志: the program's error log as BaseMathCalc writes to it (LogLib is absent from the tree). An error is
    ''' appended to the log that LogTextClass keeps, with its message and where it was thrown.
    ''' </summary>
    Public Class LogHelper
        Public Shared Sub LogError(ByVal ex As Exception)
            If ex Is Nothing Then Return
            FuncIxreVik.LogTextClass.WriteLogText(ex.GetType().Name & ": " & ex.Message & vbCrLf & ex.StackTrace)
        End Sub
    End Class
End Namespace
