''' <summary>
''' Modal dialog for choosing the building-area mode. Each radio button's change handler writes its
''' number (create 1, draw 2) into the shared JZMJClass.style, Load checks the create button, and OK
''' or Cancel sets the DialogResult that JZMJClass.Init tests.
''' </summary>
Public Class JZMJDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        JZMJClass.style = 2
    End Sub

    Private Sub JZMJDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RadioBtnCreate.Checked = True
    End Sub

    Private Sub RadioBtnCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCreate.CheckedChanged
        JZMJClass.style = 1
    End Sub
End Class
