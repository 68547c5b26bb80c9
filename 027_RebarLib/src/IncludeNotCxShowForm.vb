''' <summary>
''' A dialog that closes when either button is clicked, returning OK from Button1 and Cancel from
''' Button2, so the caller can check which was chosen.
''' </summary>
Public Class IncludeNotCxShowForm

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
