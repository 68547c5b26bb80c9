''' <summary>
''' Asks for a line length, accepting either the auto-match entry text or a positive number, and
''' stores the accepted text in LengthValue when OK is clicked. Validating on the combo box keeps
''' focus there while the input is invalid. Cancel turns validation off so the form can still close
''' with bad text.
''' </summary>
Public Class MultiEditLineLengthForm
    Public LengthValue As String = String.Empty
    Private Sub MultiEditLineLengthForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Selecting the first entry means the box never starts empty.
        cbxLineLength.SelectedIndex = 0
        btnCancel.CausesValidation = False
    End Sub

    Private Sub cbxLineLength_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbxLineLength.Validating
        Dim value As String = cbxLineLength.Text
        If String.IsNullOrEmpty(value) Then
            MsgBox("长度不能为空")
            e.Cancel = True
        Else
            ' Only the auto-match text skips the numeric checks; for example "abc" fails parsing,
            ' while "0" and "-3" parse but fail the greater-than-zero check.
            If Not value.Equals("自动匹配") Then
                Dim v As Double
                Dim r = Double.TryParse(value, v)
                If r = False Then
                    MsgBox("输入格式不正确")
                    e.Cancel = True
                    Exit Sub
                End If
                If v <= 0 Then
                    MsgBox("长度必须大于0")
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        LengthValue = cbxLineLength.Text
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        AutoValidate = AutoValidate.Disable
        Close()
    End Sub
End Class
