' 更名复制 (FormBegin): the dialog that asks for the name of the copy of the selected project, written from its caller.
' txtOrigPath shows the project's name, txtPath takes the new one; OK closes with DialogResult.OK.
Public Class ChangNameProjectDlg
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtOrigPath As New System.Windows.Forms.TextBox
    Friend WithEvents txtPath As New System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As New System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As New System.Windows.Forms.Button

    Public Sub New()
        Dim Label1 As New System.Windows.Forms.Label With {.Text = "原工程名称：", .Location = New Point(12, 15), .AutoSize = True}
        Dim Label2 As New System.Windows.Forms.Label With {.Text = "输入工程名：", .Location = New Point(12, 45), .AutoSize = True}
        txtOrigPath.SetBounds(100, 12, 220, 21)
        txtOrigPath.ReadOnly = True
        txtPath.SetBounds(100, 42, 220, 21)
        OK_Button.Text = "确定"
        OK_Button.SetBounds(164, 78, 75, 23)
        Cancel_Button.Text = "取消"
        Cancel_Button.SetBounds(245, 78, 75, 23)
        Me.Text = "更名复制"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New Size(334, 112)
        Me.AcceptButton = OK_Button
        Me.CancelButton = Cancel_Button
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Label1, txtOrigPath, Label2, txtPath, OK_Button, Cancel_Button})
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
