''' <summary>
''' Three-way prompt of the bill-rule forms. The caller writes what each choice does into Label1 to Label3:
''' 确定 closes with Yes, 应用 with No, 取消 with Cancel.
''' </summary>
Public Class TipMessageFrm

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
