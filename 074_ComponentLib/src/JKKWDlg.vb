''' <summary>
''' Lets the user pick a drawing style by writing a code to the shared JKKWClass.style as soon as a
''' radio button's CheckedChanged fires: RadioBtn1 gives 1, RadioBtnDrawJKKW 2, RadioBtn2 3 and
''' RadioBtnSingleMtj 4. Loading checks RadioBtn1, which normally raises its handler and sets style
''' to 1. OK and Cancel only set DialogResult and close, so cancelling keeps the last chosen style.
''' </summary>
Public Class JKKWDlg


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub RadioBtn1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn1.CheckedChanged
        JKKWClass.style = 1
    End Sub
    Private Sub RadioBtn2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn2.CheckedChanged
        JKKWClass.style = 3
    End Sub
    Private Sub JKKWDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.RadioBtn1.Checked = True
    End Sub

    Private Sub RadioBtnDrawJKKW_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioBtnDrawJKKW.CheckedChanged
        JKKWClass.style = 2
    End Sub

    Private Sub RadioBtnSingleMtj_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioBtnSingleMtj.CheckedChanged
        JKKWClass.style = 4
    End Sub
End Class
