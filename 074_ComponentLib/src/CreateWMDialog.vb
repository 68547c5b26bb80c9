''' <summary>
''' Modal dialog whose three radio buttons write a mode code (1, 2 or 3) into the shared
''' WMDecoClass.style when their check state changes; OK and Cancel only set DialogResult and close,
''' so a caller reads the chosen style after the dialog returns.
''' </summary>
Public Class CreateWMDialog
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CreateWMDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking the first button on load makes style 1 the default choice through its
        ' CheckedChanged handler.
        RadioBtnCreate.Checked = True
    End Sub

    Private Sub RadioBtnCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCreate.CheckedChanged
        WMDecoClass.style = 1
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        WMDecoClass.style = 2
    End Sub


    Private Sub RadioBtnCreatebyBoard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCreatebyBoard.CheckedChanged
        WMDecoClass.style = 3
    End Sub
End Class
