''' <summary>
''' A dialog whose Save and Cancel buttons set DialogResult to OK or Cancel, which closes the form
''' when it is shown modally.
''' </summary>
Public Class KeyWordFrm

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
