''' <summary>
''' Dialog that stores a style choice in the shared SomeCPTResultForm.style field: 1 while
''' RadioBtnCSQD is checked, 2 while RadioBtnCSQDDE is checked.
''' </summary>
Public Class CSQDDEdlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The style field is written by the radio handlers as soon as a button changes, so it
        ' holds the choice even when Cancel closes the dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub IsGCLdlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub


    ''' <summary>
    ''' Each radio handler writes the field when its own button is checked or unchecked, so
    ''' whichever handler runs last decides the value.
    ''' </summary>
    Private Sub RadioBtnCSQD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCSQD.CheckedChanged
        If RadioBtnCSQD.Checked Then
            SomeCPTResultForm.style = 1
        Else
            SomeCPTResultForm.style = 2
        End If
    End Sub

    Private Sub RadioBtnCSQDDE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCSQDDE.CheckedChanged
        If RadioBtnCSQDDE.Checked Then
            SomeCPTResultForm.style = 2
        Else
            SomeCPTResultForm.style = 1
        End If
    End Sub

End Class
