' Small dialog for the shared AssiAngle value. On load it moves to the bottom-right corner of the
' working area and shows the current angle. Leaving the text box stores the typed number, or 0
' when the text is not numeric. OK and Cancel only set DialogResult and close.
Partial Public Class AssistanDlg
    Public Shared AssiAngle As Double = 0

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SetAngle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rec As New Rectangle
        rec = SystemInformation.WorkingArea

        '将窗体显示位置设在右下角
        Left = rec.Right - Size.Width
        Top = rec.Bottom - Size.Height

        txtSetAngle.Text = CStr(AssiAngle)
    End Sub

    Private Sub txtSetAngle_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetAngle.LostFocus
        If IsNumeric(txtSetAngle.Text) = False Then
            AssiAngle = 0
            Exit Sub
        End If

        AssiAngle = CDbl(txtSetAngle.Text)
    End Sub

End Class
