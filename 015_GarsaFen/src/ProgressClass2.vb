' ProgressClass2, which 015's one-click join (CutEventHandler) uses and the tree lacks: written from its caller. The
' progress window (frm: 024's FormProgress, with the bar of the component in hand and LabelTime, the time taken) shown
' by StartProgress, the storey bar (SetProgress) and the component bar (SetProgressCPT) in percent, closed by EndProgress.
Public Class ProgressClass2
    Public frm As New FuncIxreVik.FormProgress

    Public Sub StartProgress(ByVal tipInfo As String)
        frm.StartProgress(tipInfo)
    End Sub

    Public Sub SetProgress(ByVal tipInfo As String, ByVal value As Double)
        frm.SetProgress(tipInfo, value)
    End Sub

    Public Sub SetProgressCPT(ByVal tipInfo As String, ByVal value As Double)
        frm.SetProgressCPT(tipInfo, value)
    End Sub

    Public Sub EndProgress()
        frm.EndProgress()
    End Sub
End Class
