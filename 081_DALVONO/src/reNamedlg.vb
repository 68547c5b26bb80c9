''' <summary>
''' Asks for a new name. On load the text box shows a prompt that is focused and fully selected, so
''' typing replaces it, and OK or Cancel sets the matching DialogResult and closes.
''' </summary>
Public Class reNamedlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub reNamedlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtreName.Text = "输入新的名称"
        txtreName.Select()
        txtreName.SelectionStart = 0
        txtreName.SelectionLength = txtreName.Text.Length
    End Sub
End Class
