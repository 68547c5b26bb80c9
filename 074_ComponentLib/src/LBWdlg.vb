''' <summary>
''' LBWdlg is a modal choice dialog. OK and Cancel set DialogResult and close the form. The two
''' radio buttons write a fixed value, 1 or 2, into the shared GirderBWClass.Style whenever their
''' Checked state changes. Load selects RadioBtnLay, so the dialog opens with that option chosen.
''' </summary>
Public Class LBWdlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtnLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnLay.CheckedChanged
        GirderBWClass.Style = 1
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        GirderBWClass.Style = 2
    End Sub

    Private Sub LBWdlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.RadioBtnLay.Checked = True

    End Sub
End Class
