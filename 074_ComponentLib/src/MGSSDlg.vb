' Dialog with two radio buttons that set the shared MGSSClass.style to 1 or 2. Button2 closes the
' dialog with OK and Button1 closes it with Cancel.
Imports Func

Public Class MGSSDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub
    ''' <summary>
    ''' Checking RadioBtnCreate on load makes the style-1 option the starting choice when the dialog
    ''' opens.
    ''' </summary>
    Private Sub MGSSDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.RadioBtnCreate.Checked = True
    End Sub
    Private Sub RadioBtnCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCreate.CheckedChanged
        MGSSClass.style = 1
    End Sub
    Private Sub RadioBtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        MGSSClass.style = 2
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
