' UpdateQjData, the batch window of the floor-upturn (起卷) list, which AutoLDMQJForm opens and the tree lacks: written
' from its caller. The caller adds one node per row under the tree's single root; the user ticks the rows and types the
' upturn height (TextBox1), which the caller writes to the ticked rows after OK.
Public Class UpdateQjData
    Inherits System.Windows.Forms.Form

    Public TreeView1 As New TreeView With {.CheckBoxes = True, .Location = New Point(12, 12), .Size = New Size(260, 220)}
    Public TextBox1 As New TextBox With {.Location = New Point(110, 242), .Width = 162}
    Private ReadOnly Label1 As New Label With {.Text = "起卷高度(mm)", .Location = New Point(12, 245), .AutoSize = True}
    Private ReadOnly OkButton As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Location = New Point(116, 274)}
    Private ReadOnly CancelButton1 As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(197, 274)}

    Public Sub New()
        Me.Text = "批量修改"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(284, 308)
        Me.AcceptButton = OkButton
        Me.CancelButton = CancelButton1
        TreeView1.Nodes.Add("全部")
        Me.Controls.AddRange(New Control() {TreeView1, Label1, TextBox1, OkButton, CancelButton1})
    End Sub
End Class
