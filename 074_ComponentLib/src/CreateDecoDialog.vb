' Modal dialog that picks a decoration mode and writes it as a number into RoomDecoClass.style,
' where the caller reads it after OK or Cancel closes the dialog and sets its DialogResult.
Imports System.Windows.Forms

Public Class CreateDecoDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub RadioBtnRoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnRoom.CheckedChanged
        RoomDecoClass.style = 1
    End Sub

    Private Sub RadioBtnOutWall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnAreaDeco.CheckedChanged
        RoomDecoClass.style = 2
    End Sub

    Private Sub CreateDecoDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking the default option raises its CheckedChanged handler, so style is already 1
        ' even if the user never touches the options.
        RadioBtnRoom.Checked = True
    End Sub
End Class
