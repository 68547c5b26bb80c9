''' <summary>
''' Modal dialog whose two radio buttons write a style number (1 or 2) straight into the shared
''' CBFSClass.style field as they change, and whose OK and Cancel buttons only set the DialogResult
''' before closing.
''' </summary>
Public Class CbFSdlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel does not restore the earlier style, because any radio change has already been
        ' stored in CBFSClass.style.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioBtn1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioBtn1.CheckedChanged
        CBFSClass.style = 1
    End Sub

    Private Sub RadioBtn2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioBtn2.CheckedChanged
        CBFSClass.style = 2
    End Sub

    Private Sub CbFSdlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking this on load raises CheckedChanged, so CBFSClass.style starts as 1 (generate)
        ' unless the user switches to manual placement.
        RadioBtn1.Checked = True
    End Sub

End Class
