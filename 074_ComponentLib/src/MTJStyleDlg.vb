''' <summary>
''' A dialog whose five radio buttons write a style number from 1 to 5 into the shared
''' LayMTJClass.MTJStyle. Each handler writes its number whenever its button's checked state
''' changes. On load RadioBtn2 is checked, which raises its handler and writes 2. OK and Cancel only
''' set DialogResult and close; Cancel does not undo any style that was already written.
''' </summary>
Public Class MTJStyleDlg
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub RadioBtn1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn1.CheckedChanged
        LayMTJClass.MTJStyle = 1
    End Sub
    Private Sub RadioBtn2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn2.CheckedChanged
        LayMTJClass.MTJStyle = 2
    End Sub
    Private Sub RadioBtn3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn3.CheckedChanged
        LayMTJClass.MTJStyle = 3
    End Sub

    Private Sub MTJStyleDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.RadioBtn2.Checked = True
    End Sub

    Private Sub RadioBtn4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn4.CheckedChanged
        LayMTJClass.MTJStyle = 4
    End Sub

    Private Sub RadioBtndljc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtndljc.CheckedChanged
        LayMTJClass.MTJStyle = 5
    End Sub
End Class
