''' <summary>
''' A modal choice dialog whose two radio buttons write 1 or 2 into the shared DBFSClass.style
''' field, so the setting outlives the form and reaches DBFSClass without being passed. OK and
''' Cancel only set DialogResult and close; neither undoes that write.
''' </summary>
Public Class DBFSdlg


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtn1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn1.CheckedChanged

        DBFSClass.style = 1


    End Sub

    Private Sub RadioBtn2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtn2.CheckedChanged

        DBFSClass.style = 2

    End Sub

    Private Sub DBFSdlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Checking RadioBtn1 on load runs its handler, so style starts at 1 each time the dialog
        ' opens.
        Me.RadioBtn1.Checked = True
    End Sub
End Class
