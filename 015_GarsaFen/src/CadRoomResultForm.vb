' Result window whose only button closes the form.
Imports System.Windows.Forms

Public Class CadRoomResultForm

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
