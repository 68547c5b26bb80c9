' ProgressClass, which 056 (UnjoinAllGeometry) and 015 use without a namespace and the tree lacks: written from its
' callers (StartProgress, SetProgress in percent, EndProgress) on the program's single progress bar
' (BaseControlLib.Progress.SingleProgress).
Public Class ProgressClass
    Public Sub StartProgress(ByVal tipInfo As String)
        BaseControlLib.Progress.SingleProgress.Start()
        BaseControlLib.Progress.SingleProgress.SetProgressTipInfo(tipInfo)
    End Sub

    Public Sub SetProgress(ByVal tipInfo As String, ByVal value As Double)
        BaseControlLib.Progress.SingleProgress.SetProgress(tipInfo, value)
    End Sub

    Public Sub EndProgress()
        BaseControlLib.Progress.SingleProgress.Close()
    End Sub
End Class
