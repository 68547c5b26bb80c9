''' <summary>
''' 输入分类名称(新建或重命名分类): 确定时 DirName 为去掉首尾空格的名称; 名称为空时不关闭。
''' </summary>
Public Class DirNameAddOrEditFrm
    Public Property DirName As String = ""

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If String.IsNullOrWhiteSpace(txtDirName.Text) Then
            MsgBox("请输入名称", , "提示")
            Return
        End If
        DirName = txtDirName.Text.Trim()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
