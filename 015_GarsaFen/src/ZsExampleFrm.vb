''' <summary>
''' Form whose only behavior is closing when Button1 is clicked.
''' </summary>
Public Class ZsExampleFrm
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
