' Checks a name string and, on OK, writes it and the chosen naming mode into the owning
' ElementReplaceReportForm. The owner must be that form type, or DirectCast throws.
Imports System.Text.RegularExpressions

Public Class MultiEditNameForm

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If CheckInput(txtPreStr.Text.Trim) Then
            Dim frm = DirectCast(Owner, ElementReplaceReportForm)
            frm.PreNameStr = txtPreStr.Text.Trim
            ' Mode 0 is add prefix and 1 is replace; if neither radio button is checked, the
            ' owner's value is left unchanged.
            If rdoAddPreName.Checked Then
                frm.ReplaceNameType = 0
            ElseIf rdoReplaceName.Checked Then
                frm.ReplaceNameType = 1
            End If

            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Function CheckInput(text As String) As Boolean
        If String.IsNullOrEmpty(text) Then
            MessageBox.Show("输入不能为空！")
            Return False
        End If
        ' The anchors and + require the whole non-empty string to be made only of letters, digits,
        ' whitespace, the listed symbols and CJK characters.
        Dim str As String = "^[A-Za-z0-9-+*_：()（）【】"""".，。《》= &^%$#@!\/\ue002\s\u4E00-\u9FA5]+$"
        If Not Regex.IsMatch(text, str) Then
            MessageBox.Show("输入含不支持字符！")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Closes without setting DialogResult to OK, so the owner gets no new values.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub
End Class
