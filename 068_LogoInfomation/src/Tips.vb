''' <summary>
''' Closes the form when Button1 is clicked; loading does nothing.
''' </summary>
Public Class Tips
    Private Sub Tips_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
