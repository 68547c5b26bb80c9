''' <summary>
''' Lets the user pick one of three outer-wall modes and confirm or cancel. The modes are automatic
''' creation, laying and drawing. Each radio button's CheckedChanged handler writes 1, 2 or 3 into
''' the shared LayOutWallFSClass.Style for other code to read. Load checks the automatic option so
''' Style starts at 1. OK and Cancel set DialogResult before closing, so a ShowDialog caller can
''' read which one was pressed.
''' </summary>
Public Class OutWallFSDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtnAutoCreate_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioBtnAutoCreate.CheckedChanged
        LayOutWallFSClass.Style = 1
    End Sub

    Private Sub RadioBtnLay_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioBtnLay.CheckedChanged
        LayOutWallFSClass.Style = 2
    End Sub

    Private Sub RadioBtnDraw_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioBtnDraw.CheckedChanged
        LayOutWallFSClass.Style = 3
    End Sub

    Private Sub OutWallFSDlg_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        RadioBtnAutoCreate.Checked = True
    End Sub
End Class
