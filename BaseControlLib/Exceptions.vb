' BaseControlLib.Exceptions: written from its callers (the library is absent from the first commit).
Namespace Exceptions

    ''' <summary>
    ''' Thrown by a progress window's next report (SetTipInfo, SetProgress, SetProgressCPT) once the user has
    ''' pressed its Cancel; the callers catch it as "cancelled by the user".
    ''' </summary>
    Public Class ProgressException
        Inherits Exception

        Public Sub New()
            MyBase.New("操作已被用户取消。")
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
