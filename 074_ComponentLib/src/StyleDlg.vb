''' <summary>
''' Closing works the same way for both buttons: the form stores OK or Cancel as its DialogResult
''' before closing, and that is what ShowDialog returns to the caller. Both radio-button handlers
''' are empty, so which option is checked is read by the caller after the form closes.
''' </summary>
Public Class StyleDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtnYinCang_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnYinCang.CheckedChanged

    End Sub

    Private Sub RadioBtnXS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnXS.CheckedChanged

    End Sub
End Class
