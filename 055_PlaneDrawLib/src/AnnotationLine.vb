''' <summary>
''' Written for the build from its caller (CommentlinesClass, 注释线): asks for the text of the annotation line just
''' placed. str is the text typed, kept when the dialog closes with OK; it starts as "注释文字".
''' </summary>
Public Class AnnotationLine
    Inherits System.Windows.Forms.Form

    Public str As String = "注释文字"
    Friend WithEvents TextBox1 As New TextBox With {.Name = "TextBox1", .Location = New Point(12, 12), .Width = 260}
    Friend WithEvents OkBtn As New Button With {.Name = "OkBtn", .Text = "确定", .DialogResult = DialogResult.OK, .Location = New Point(116, 44)}
    Friend WithEvents CancelBtn As New Button With {.Name = "CancelBtn", .Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(197, 44)}

    Public Sub New()
        Text = "注释文字"
        ClientSize = New Size(284, 79)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        AcceptButton = OkBtn
        CancelButton = CancelBtn
        TextBox1.Text = str
        Controls.AddRange(New Control() {TextBox1, OkBtn, CancelBtn})
    End Sub

    Private Sub OkBtn_Click(sender As Object, e As EventArgs) Handles OkBtn.Click
        str = TextBox1.Text
    End Sub
End Class
