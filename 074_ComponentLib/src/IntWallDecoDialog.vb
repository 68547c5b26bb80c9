''' <summary>
''' Lets the user choose one of three styles: each radio button writes 1, 2 or 3 into the shared
''' IntWallDecoClass.Style as its check state changes, and OK or Cancel closes the form with the
''' matching DialogResult for the caller to read.
''' </summary>
Public Class IntWallDecoDialog
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub IntWallDecoDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking this on load raises its CheckedChanged event if it was unchecked, so Style
        ' starts at 1.
        RadioBtnLay.Checked = True
    End Sub
    Private Sub RadioBtnLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnLay.CheckedChanged
        ' Checked is not tested here, so unchecking this button also writes 1.
        IntWallDecoClass.Style = 1
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        IntWallDecoClass.Style = 2
    End Sub

    Private Sub RadioBtnAutoCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnAutoCreate.CheckedChanged
        IntWallDecoClass.Style = 3
    End Sub

End Class
