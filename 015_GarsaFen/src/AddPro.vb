''' <summary>
''' Dialog that accepts the name in TextBox1 only if it is not empty and not already in the public
''' names list, showing a message otherwise and closing with DialogResult.OK on success.
''' </summary>
Public Class AddPro
    Public names As New List(Of String)
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TextBox1.Text = "" Then
            MsgBox("命名不可为空！", , "提示")
        Else
            If names.Contains(TextBox1.Text) Then
                MsgBox("命名已被占用！", , "提示")
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub
End Class
