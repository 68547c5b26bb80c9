''' <summary>
''' Dialog that copies the prefix and suffix text into public fields only when OK is pressed; read
''' them after an OK result.
''' </summary>
Public Class NumberChangeForm

    Public prefixStr As String
    Public suffixStr As String
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        prefixStr = txbQZ.Text
        suffixStr = txbHZ.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCel_Click(sender As Object, e As EventArgs) Handles btnCel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
