''' <summary>
''' Modal dialog whose two radio buttons set CeilingDecoClass.style to 1 or 2, with OK and Cancel
''' reporting through DialogResult to the code that showed it.
''' </summary>
Public Class CreateTPdlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CreateTPdlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking this option on load runs its handler, so style starts at 1 and a dialog
        ' accepted untouched still leaves a defined choice.
        RadioBtnCreate.Checked = True
    End Sub

    Private Sub RadioBtnCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCreate.CheckedChanged
        CeilingDecoClass.style = 1
    End Sub

    Private Sub RadioBtnCreatebyBoard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCreatebyBoard.CheckedChanged
        CeilingDecoClass.style = 2
    End Sub
End Class
