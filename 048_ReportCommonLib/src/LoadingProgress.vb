''' <summary>
''' Shows a loading window on its own thread. StartProgress stores the tip and starts a loop that
''' runs every 100 ms until EndProgress clears the run flag. Each pass shows or hides the window
''' according to the flag that StopProgress and ContinProgress set, and refreshes the label.
''' </summary>
Public Class LoadingProgress

End Class

Public Class LoadingProgressClass
    Property TipInfo As String

    Dim run As Boolean = False
    Dim IsHide As Boolean = False
    Dim worker As Threading.Thread
    Private Sub ProgressThread()
        Dim progress As New LoadingProgress
        progress.Show()
        While run

            If IsHide Then
                progress.Hide()
            Else
                progress.Show()
            End If
            progress.labelTip.Text = TipInfo


            Threading.Thread.Sleep(100)
            ' The window is created on this thread, which has no message loop, so DoEvents is what
            ' lets it paint.
            Application.DoEvents()
        End While
        progress.Dispose()
    End Sub

    Public Sub StartProgress(ByVal tipInfo As String)
        Me.TipInfo = tipInfo
        run = True
        worker = New Threading.Thread(AddressOf ProgressThread)
        worker.Start()
    End Sub
    Public Sub EndProgress()
        run = False
        If worker IsNot Nothing Then worker.Join()
    End Sub
    Public Sub StopProgress()
        IsHide = True
    End Sub
    Public Sub ContinProgress()
        IsHide = False
    End Sub
End Class
