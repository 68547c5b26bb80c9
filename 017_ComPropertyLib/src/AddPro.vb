''' <summary>
''' Name-entry dialog that closes with DialogResult.OK only when the text is non-empty and not
''' already in names; otherwise it warns and stays open.
''' </summary>
Public Class AddPro
    Public names As New List(Of String)
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TextBox1.Text = "" Then
            MsgBox("命名不可为空！", , "提示")
        ElseIf names.Contains(TextBox1.Text) Then
            MsgBox("命名已被占用！", , "提示")
        Else
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
