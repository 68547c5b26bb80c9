''' <summary>
''' Dialog that asks for an extension length, starting at 120, and stores it in the shared
''' LayMTJClass.ExtendLen only when OK is pressed with numeric text; other input shows a message and
''' keeps the dialog open.
''' </summary>
Public Class MTJExtendLenDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If IsNumeric(txtWidth.Text) = False Then
            MsgBox("输入不合法")
            Exit Sub
        End If

        ' CInt rounds half to even, so 12.5 becomes 12 and 13.5 becomes 14.
        LayMTJClass.ExtendLen = CInt(txtWidth.Text)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub MTJExtendLenDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtWidth.Text = "120"
    End Sub

End Class
