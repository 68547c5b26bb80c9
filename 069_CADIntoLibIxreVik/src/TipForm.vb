''' <summary>
''' Small tip window whose only button closes it.
''' </summary>
Public Class TipForm
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
