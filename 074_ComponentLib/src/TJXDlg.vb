''' <summary>
''' Chooses the mode for TJXDecoClass. Whenever a radio button's Checked value changes, its handler
''' writes 1, 2 or 3 into the shared TJXDecoClass.Style, and Load checks the lay button. OK and
''' cancel set DialogResult, which Init checks before acting on Style.
''' </summary>
Public Class TJXDlg
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCen.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtnLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnLay.CheckedChanged
        TJXDecoClass.Style = 1
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        TJXDecoClass.Style = 2
    End Sub

    Private Sub TJXDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RadioBtnLay.Checked = True
    End Sub

    Private Sub RadioBtnAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnAuto.CheckedChanged
        TJXDecoClass.Style = 3
    End Sub
End Class
