''' <summary>
''' Lets the user pick one of three radio options and stores the choice in the shared
''' WQJSJClass.style field as 1, 2 or 3, then closes with OK or Cancel. The field is written as soon
''' as a button's checked state changes, not when OK is pressed.
''' </summary>
Public Class WQJSJDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub WQJSJDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking this option on load fires its CheckedChanged handler, so style starts at 1 even
        ' if the user changes nothing.
        RadioBtnCreate.Checked = True
    End Sub

    Private Sub RadioBtnCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCreate.CheckedChanged
        WQJSJClass.style = 1
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        WQJSJClass.style = 2
    End Sub

    Private Sub RadioBtnLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnLay.CheckedChanged
        WQJSJClass.style = 3
    End Sub
End Class
