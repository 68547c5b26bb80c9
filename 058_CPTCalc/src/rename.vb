''' <summary>
''' FCopy and col must be set before a button is pressed. NStr must be set before Load.
''' </summary>
Public Class rename
    Public FCopy As FormulaCopy
    Public NStr As String
    Public col As Collection

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Trim(TextBox1.Text) = "" Then
            MsgBox("请输入新名称！", MsgBoxStyle.OkOnly, "")
            Return
        End If
        ' Collection.Contains tests keys, so col must be keyed by name. The check uses the trimmed
        ' text, and reName receives the same trimmed text.
        If col.Contains(Trim(TextBox1.Text)) Then
            MsgBox("该名称已存在，请重新输入！", MsgBoxStyle.OkOnly, "")
            Return
        End If
        FCopy.reName = Trim(TextBox1.Text)
        FCopy.isChangle = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        FCopy.isChangle = False
        Me.Close()
    End Sub

    Private Sub rename_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LableGj.Text = "列表项目：" & NStr & " 将保存重命名为："
    End Sub
End Class
