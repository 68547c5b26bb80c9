' A dialog that takes a height and a set of tree checkboxes. The OK button closes with
' DialogResult.OK only for an empty entry or a whole number from 1 to Integer.MaxValue. Checking a
' top-level node sets all its children to the same state.
Imports System.Math
Imports System.Windows.Forms
Public Class UpdateFlData
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Select Case TextBox1.Text
            ' Empty text is accepted and closes with OK without any checks.
            Case Is = ""
                TextBox1.Text = ""
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case Else
                If Not IsNumeric(TextBox1.Text) Then
                    MsgBox("请输入正整数高度！", , "提示")
                Else
                    ' The string is compared with a number through implicit conversion, which
                    ' succeeds because IsNumeric passed above.
                    If TextBox1.Text <= 0 Then
                        MsgBox("请输入正整数高度！", , "提示")
                    Else
                        ' CInt rounds, so a fractional part leaves a nonzero difference: 2.5 gives
                        ' CInt 2 and a difference of 0.5, so it is rejected, while 3 gives 0 and
                        ' is accepted.
                        If CDbl(TextBox1.Text) > Integer.MaxValue OrElse Abs(CInt(TextBox1.Text) - TextBox1.Text) > 0 Then
                            MsgBox("请输入正整数高度！", , "提示")
                        Else
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                        End If
                    End If
                End If
        End Select
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        ' Setting a child's Checked raises AfterCheck again, but children are at level 1, so the
        ' cascade stops there.
        If e.Node.Level = 0 Then
            For i = 0 To e.Node.Nodes.Count - 1
                e.Node.Nodes.Item(i).Checked = e.Node.Checked
            Next
        End If
    End Sub
End Class
