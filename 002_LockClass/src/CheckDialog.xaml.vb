' Code-behind for a dialog whose two labels close it with a true or false result, whose grid drags
' the window, and whose hyperlink opens a web page.
Imports System.Windows
Imports System.Windows.Input

Public Class CheckDialog
	Private Sub Hyperlink_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
		Dim psi As ProcessStartInfo = New ProcessStartInfo("https://support.example/contact")
		Process.Start(psi)
	End Sub

	Private Sub Label_MouseDown(sender As Object, e As MouseButtonEventArgs)
		' Assigning DialogResult makes ShowDialog return False to the caller.
		DialogResult = False
		Me.Close()
	End Sub

	Private Sub Grid_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
		Me.DragMove()
	End Sub

	Private Sub Label_CheckMouseDown(sender As Object, e As MouseButtonEventArgs)
		DialogResult = True
		Me.Close()
	End Sub
End Class
