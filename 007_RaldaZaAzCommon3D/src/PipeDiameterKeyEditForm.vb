''' <summary>
''' Dialog form whose OK and Cancel buttons record the matching DialogResult and close it, so the
''' caller can read which button was chosen.
''' </summary>
Public Class PipeDiameterKeyEditForm
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
