''' <summary>
''' Lets the user pick a style through three radio buttons. Each button writes 1, 2 or 3 to the
''' shared SKFSClass.style as soon as it is checked. Load checks RadioBtn1, so style starts at 1. OK
''' and Cancel only set DialogResult and close, so Cancel does not undo a style already written.
''' </summary>
Public Class SKFSDlg
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtn1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn1.CheckedChanged
        SKFSClass.style = 1 '生成防水
    End Sub

    Private Sub RadioBtn2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn2.CheckedChanged
        SKFSClass.style = 2 '手工布置
    End Sub


    Private Sub SKFSDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RadioBtn1.Checked = True
    End Sub

    Private Sub RadioBtn3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn3.CheckedChanged
        SKFSClass.style = 3 '选择点布置
    End Sub
End Class
