''' <summary>
''' Converts the chosen radio button into a numeric style code and closes with OK, or closes with
''' Cancel and leaves style unchanged, so callers should read style only after an OK result.
''' </summary>
Public Class ZDDYFSDlg
    Public style As Integer = 0
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If RadioBtnSngleCPT.Checked Then
            style = 1
        ElseIf RadioBtnClass.Checked Then
            style = 2
        Else
            ' Any other state, including neither named button being checked, yields 3.
            style = 3
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
