''' <summary>
''' Edits a shared pole angle: on load the dialog sits in the bottom-right corner of the working
''' area showing PoleAngle, and each loss of focus writes the text back.
''' </summary>
Public Class SetAngle
    ''' <summary>
    ''' Shared, so the value persists across dialog instances.
    ''' </summary>
    Public Shared PoleAngle As Double = 0
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SetAngle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ret As New Rectangle()
        ret = SystemInformation.WorkingArea
        Left = ret.Right - Me.Size.Width
        Top = ret.Bottom - Me.Size.Height

        Me.txtSetAngle.Text = PoleAngle
    End Sub

    Private Sub txtSetAngle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetAngle.LostFocus
        ' Non-numeric text, including an empty box, resets the angle to 0.
        If IsNumeric(txtSetAngle.Text) = False Then
            PoleAngle = 0
            Exit Sub
        End If
        PoleAngle = CDbl(txtSetAngle.Text)
    End Sub
End Class
