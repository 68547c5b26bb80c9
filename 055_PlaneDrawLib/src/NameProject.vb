' Name-entry dialog whose checks depend on the caption it was opened with. Under the
' new-export-setting caption, the OK button needs non-empty text, and the name must avoid
' path-reserved characters and must not already be in setName. Under other captions, any text is
' accepted, and the copy caption pre-fills oldname.
Imports Autodesk.Revit.UI
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB

Public Class NameProject
    Public oldname As String
    Public newname As String
    Public setName As New List(Of String)

    Private Sub Pro_cancel_Click(sender As Object, e As EventArgs) Handles Pro_cancel.Click
        Me.Close()

    End Sub

    Private Sub NameP_Ok_Click(sender As Object, e As EventArgs) Handles NameP_Ok.Click

        If Me.Text = "新的导出设置" Then
            ' Matches any of \ / : | < > ? * or a double quote.
            Dim ree = New Regex("(\\|\/|\:|\||\<|\>|\?|\*|\"")")
            If ree.IsMatch(Me.TextBox1.Text) = True Then
                MsgBox("名称不能包含下列任一字符：" & vbLf & " \ :  | ; < > ? * "" ", MsgBoxStyle.Information, "提示")
            ElseIf setName.Contains(Me.TextBox1.Text) Then
                MsgBox("所提供的名称已被使用。请输入唯一的名称 ", vbCritical, "名称重复")
            Else
                newname = Me.TextBox1.Text
                ' Setting DialogResult closes the modal dialog and returns OK to the caller, which
                ' then reads newname.
                Me.DialogResult = DialogResult.OK

            End If
        Else
            newname = Me.TextBox1.Text
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub NameProject_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The new-scheme caption leaves the box as designed.
        If Me.Text = "新建方案" Then

        ElseIf Me.Text = "复制方案" Then
            Me.TextBox1.Text = oldname
        End If
    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        ' Enter goes through the same checks as clicking OK.
        If e.KeyCode = Keys.Enter Then
            Me.NameP_Ok.PerformClick()
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        If Me.Text = "新的导出设置" Then
            If Me.TextBox1.Text = "" Then
                Me.NameP_Ok.Enabled = False
            Else
                Me.NameP_Ok.Enabled = True
            End If
        End If
    End Sub
End Class
