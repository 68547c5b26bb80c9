' NameOrTypeFrm, the first window of 构件更换 (UpdateElemType), which the tree lacks: written from its caller. It shows the
' type (and family) of the picked element and asks how to replace: every element of this type (按类型更换: OK) or the
' elements of the category that the user picks next (按族类型更换: Yes); 取消 closes it (Cancel).
Public Class NameOrTypeFrm
    Inherits System.Windows.Forms.Form

    Public Label1 As New Label With {.Location = New Point(12, 12), .AutoSize = True}
    Public Button1 As New Button With {.Text = "按类型更换", .DialogResult = DialogResult.OK, .Location = New Point(12, 44), .Width = 100}
    Public Button2 As New Button With {.Text = "按族类型更换", .DialogResult = DialogResult.Yes, .Location = New Point(118, 44), .Width = 100}
    Public Button3 As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(224, 44), .Width = 70}

    Public Sub New()
        Me.Text = "构件更换"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(306, 80)
        Me.CancelButton = Button3
        Me.Controls.AddRange(New Control() {Label1, Button1, Button2, Button3})
    End Sub

    Public Sub init(ByVal typeName As String, ByVal familyName As String)
        Label1.Text = "当前构件：" & familyName & " : " & typeName
    End Sub
End Class
