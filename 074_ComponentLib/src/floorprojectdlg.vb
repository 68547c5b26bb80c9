''' <summary>
''' Closes the dialog from its OK or Cancel button, setting DialogResult first so a ShowDialog
''' caller can see which button was pressed.
''' </summary>
Public Class floorprojectdlg

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
