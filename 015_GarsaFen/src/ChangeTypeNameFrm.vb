''' <summary>
''' Asks for a name suffix for the components counted by init. The dialog closes with OK only when
''' the text is non-empty and contains none of the listed characters, and the second button closes
''' it with Cancel.
''' </summary>
Public Class ChangeTypeNameFrm
    Public ChangedName As String = ""
    Public Sub init(ByVal int As Integer)
        lblCount.Text = "当前选中" & int.ToString & "个构件"
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.TextBox1.Text = Nothing OrElse Me.TextBox1.Text = "" Then
            MsgBox("后缀名称不能为空，请正确输入后缀名称。", MsgBoxStyle.OkOnly, "提示：")
            Return
        End If
        ' Each failed check shows a warning and returns, leaving the dialog open for correction.
        Dim strT() As String = {"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"}
        For Each st In strT
            If Me.TextBox1.Text.Contains(st) = True Then
                MsgBox("名称不能包含下列任一字符： \ : { } [ ] | ; < > ? ` ~ ，请重新输入。", MsgBoxStyle.OkOnly, "提示")
                Return
            End If
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
