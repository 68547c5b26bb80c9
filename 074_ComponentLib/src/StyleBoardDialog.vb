''' <summary>
''' A modal dialog that lets the user pick one of four board styles and stores the choice as a code
''' in the shared BoardStyleClass.Styple: Create sets 1, Lay 2, Draw 3 and Reck 4. Each radio
''' button's CheckedChanged handler writes its own code. Load checks Create, so a code is set before
''' any click. OK and Cancel set DialogResult and close, so the caller can tell which button was
''' pressed.
''' </summary>
Public Class StyleBoardDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtnCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCreate.CheckedChanged
        BoardStyleClass.Styple = 1
    End Sub

    Private Sub RadioBtnLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnLay.CheckedChanged
        BoardStyleClass.Styple = 2
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        BoardStyleClass.Styple = 3
    End Sub

    Private Sub StyleBoardDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.RadioBtnCreate.Checked = True
    End Sub

    Private Sub RadioBtnReck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioBtnReck.CheckedChanged
        BoardStyleClass.Styple = 4
    End Sub
End Class
