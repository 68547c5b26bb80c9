' Code-behind for the lock tip window. It can be dragged by its grid and closed by a label click
' or the Enter key, and its hyperlink hands a feedback-form URL to Process.Start.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class WELSAVIOLockTipWPF

    Public Sub New()

        Me.InitializeComponent()
    End Sub
    Private Sub Hyperlink_Click(sender As Object, e As RoutedEventArgs)
#Region ""
        Dim sInfo = New ProcessStartInfo("https://feedback.example/f/form") 'PI计算软件使用反馈
#End Region
        Process.Start(sInfo)
    End Sub

    Private Sub Label_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Me.Close()
    End Sub


    Private Sub Window_KeyDown(sender As Object, e As KeyEventArgs)
        ' Only Enter closes the window; other keys are ignored.
        If e.Key = Key.Enter Then
            Me.Close()
        End If
    End Sub

    Private Sub Grid_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        DragMove()
    End Sub
End Class
