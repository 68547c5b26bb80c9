' LotCheckDG, the dialog that MisplacementForm's 批量 handler opens and the tree lacks: written from that caller. The
' caller fills ComboBox1 with the three treatments; 确定 closes with OK, Yes or No for the first, second or third
' (as the caller reads them), 取消 with Cancel.
Public Class LotCheckDG
    Inherits Form

    Friend WithEvents ComboBox1 As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 12), .Width = 200}
    Friend WithEvents OkButton As New Button With {.Text = "确定", .Location = New Point(12, 44)}
    Friend WithEvents CancelButton1 As New Button With {.Text = "取消", .Location = New Point(137, 44), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "批量处理"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(224, 80)
        Controls.AddRange(New Control() {ComboBox1, OkButton, CancelButton1})
        CancelButton = CancelButton1
    End Sub

    Private Sub LotCheckDG_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If ComboBox1.Items.Count > 0 AndAlso ComboBox1.SelectedIndex < 0 Then ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Select Case ComboBox1.SelectedIndex
            Case 0 : DialogResult = DialogResult.OK
            Case 1 : DialogResult = DialogResult.Yes
            Case 2 : DialogResult = DialogResult.No
        End Select
    End Sub
End Class
