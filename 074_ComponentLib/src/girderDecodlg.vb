' Dialog that picks a style by radio button, writing 1 or 2 into GirderDecoClass.Style as the
' selection changes and closing with OK or Cancel as its result.
Imports System.Windows.Forms

Public Class girderDecodlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Style is written as the buttons change, so it holds the last choice whether the dialog
        ' ends in OK or Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub girderDecodlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Raises RadioBtnLay's CheckedChanged handler if it was not already checked, so Style
        ' becomes 1.
        RadioBtnLay.Checked = True
    End Sub

    Private Sub RadioBtnLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnLay.CheckedChanged
        GirderDecoClass.Style = 1

    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        GirderDecoClass.Style = 2
    End Sub
End Class
