' Runs a marquee progress window on its own thread while the caller keeps working. StartProgress
' sets tipInfo and run, then starts ProgressThread. Every 100 ms that thread applies IsHide and
' copies tipInfo into the label. EndProgress clears run and joins the thread, so the form is
' disposed before it returns.
Imports System.Threading

Friend Class MarqueeProgress
End Class

Public Class MarqueeProgressClass
    Private tipInfo As String
    Private run As Boolean = False
    Private IsHide As Boolean = False
    Private tha As Thread
    Private Sub ProgressThread()
        Dim frm As New MarqueeProgress
        frm.Show()
        While run
            If IsHide Then
                frm.Hide()
            Else
                frm.Show()
            End If

            frm.LabelTip.Text = tipInfo
            Thread.Sleep(100)
            ' The form was created on this thread, and no message loop runs here, so its messages
            ' must be pumped by hand.
            System.Windows.Forms.Application.DoEvents()
        End While
        frm.Dispose()
    End Sub

    Public Sub StartProgress(ByVal tipInfo As String)
        Me.tipInfo = tipInfo
        run = True
        tha = New Thread(AddressOf ProgressThread)
        tha.Start()
    End Sub

    Public Sub SetTipInfo(ByVal tipInfo As String)
        Me.tipInfo = tipInfo
    End Sub

    Public Sub EndProgress()
        run = False
        If tha IsNot Nothing Then tha.Join()
    End Sub
    Public Sub StopProgress()
        IsHide = True
    End Sub
    Public Sub ContinProgress()
        IsHide = False
    End Sub
End Class
