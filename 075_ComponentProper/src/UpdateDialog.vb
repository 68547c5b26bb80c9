''' <summary>
''' Asks whether to continue with the following step and exposes the answer in the shared nextTrue
''' flag. The checkbox starts checked on every load, and each toggle keeps the flag in step with it.
''' </summary>
Public Class UpdateDialog
    Public Shared nextTrue As Boolean = False
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub UpdateDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        CheckBox1.Checked = True
        ' Set directly as well, because checking a box that is already checked raises no
        ' CheckedChanged event.
        nextTrue = True
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Shared, so callers can read it after the dialog instance is gone.
        nextTrue = CheckBox1.Checked
    End Sub
End Class
