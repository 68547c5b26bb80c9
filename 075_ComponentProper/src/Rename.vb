''' <summary>
''' Asks for a replacement name when the node name NStr already exists, which the label shows on
''' load; the caller must set FCopy, col and NStr before showing the dialog. OK trims the text and
''' rejects it if it is empty or already a key in col. Otherwise OK stores the name in FCopy.reName
''' and sets isChangle True, while Cancel sets it False.
''' </summary>
Public Class rename
    Public FCopy As FormulaCopy
    Public NStr As String
    Public col As Collection '节点等
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Trim(TextBox1.Text) = "" Then
            MsgBox("不能为空，请重新输入！", , "")
            Exit Sub
        End If

        If col.Contains(Trim(TextBox1.Text)) Then
            MsgBox("该名称已经存在，请重新输入！", , "")
            Exit Sub
        End If
        FCopy.reName = Trim(TextBox1.Text)
        FCopy.isChangle = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        FCopy.isChangle = False
        Me.Close()
    End Sub


    Private Sub rename_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        LableGj.Text = "节点名称:" & NStr & ",已存在，请重命名"
    End Sub
End Class
