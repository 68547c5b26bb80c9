''' <summary>
''' Dialog that returns OK only when txtMaxValue holds a number; Cancel always closes with Cancel,
''' so callers branch on DialogResult.
''' </summary>
Public Class ExtendDlg
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A non-numeric entry keeps the dialog open after the message.
        If IsNumeric(txtMaxValue.Text) = False Then
            MsgBox("输入不合法！", MsgBoxStyle.Information, "三维算量")
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


End Class
