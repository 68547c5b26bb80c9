' A small tip window that closes when Enter is pressed or its label is clicked, can be moved by
' dragging its grid, and opens the support page in the system's default handler through the
' hyperlink.
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Input

Namespace NewUserControlProjectGongJinag
''' <summary>
''' OverTimeTipWPF.xaml 的交互逻辑
''' </summary>
Public Class OverTimeTipWPF

    Private Sub Hyperlink_Click(sender As Object, e As RoutedEventArgs)
        Process.Start(New ProcessStartInfo("https://support.example/contact"))
    End Sub

    Private Sub Label_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Me.Close()
    End Sub

    Private Sub Window_KeyDown(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then Me.Close()
    End Sub

    ''' <summary>
    ''' DragMove only works while the left button is held down, which this event guarantees.
    ''' </summary>
    Private Sub Grid_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        DragMove()
    End Sub
End Class
End Namespace
