' Code-behind for a borderless tip window. It is dragged by its grid, closed by clicking a label
' or pressing Enter, and its hyperlink passes a feedback-form URL to Process.Start.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class OverTimeTipWPF4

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
        If e.Key = Key.Enter Then
            Me.Close()
        End If
    End Sub

    Private Sub Grid_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        ' DragMove needs the left button held down, which this handler's event ensures.
        DragMove()
    End Sub
End Class
