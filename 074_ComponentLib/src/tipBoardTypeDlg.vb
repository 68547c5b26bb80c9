''' <summary>
''' Dialog whose OK and Cancel buttons set DialogResult and close it. Two radio buttons write 1 or 2
''' into SetTipBoardClass.style.
''' </summary>
Public Class tipBoardTypeDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtnDD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDD.CheckedChanged
        ' Checked is not tested, so this writes on both checking and unchecking.
        SetTipBoardClass.style = 1
    End Sub

    Private Sub RadioBtnSD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnSD.CheckedChanged
        SetTipBoardClass.style = 2
    End Sub

End Class
