' RuleSetting, the filter rules of the finishes window's type list, which DecorateForm opens and the tree lacks: written
' from its caller. CheckBox1 with TextBox1 keeps only the types whose slab (or, for wall finishes, wall) thickness in mm
' is at most the number; CheckBox2 with TextBox2 keeps only the types whose name holds one of the keywords (separated
' by commas). OK hands them back.
Public Class RuleSetting
    Inherits System.Windows.Forms.Form

    Public CheckBox1 As New CheckBox With {.Text = "板厚度（mm）≤", .Location = New Point(12, 14), .AutoSize = True}
    Public TextBox1 As New TextBox With {.Location = New Point(150, 12), .Width = 120}
    Public CheckBox2 As New CheckBox With {.Text = "名称关键字", .Location = New Point(12, 46), .AutoSize = True}
    Public TextBox2 As New TextBox With {.Location = New Point(150, 44), .Width = 120}
    Private ReadOnly OkButton As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Location = New Point(114, 80)}
    Private ReadOnly CancelButton1 As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(195, 80)}

    Public Sub New()
        Me.Text = "规则设置"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(284, 114)
        Me.AcceptButton = OkButton
        Me.CancelButton = CancelButton1
        Me.Controls.AddRange(New Control() {CheckBox1, TextBox1, CheckBox2, TextBox2, OkButton, CancelButton1})
    End Sub
End Class
