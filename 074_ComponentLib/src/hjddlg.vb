''' <summary>
''' An OK/Cancel dialog whose DialogResult tells the caller which button closed it. The radio-button
''' handlers write the fixed numbers 1, 2 or 3 into the shared dbhjdClass.style field. They run on
''' every CheckedChanged, whether the button is being checked or unchecked, and they write straight
''' away. So the value stays changed even when the dialog is cancelled.
''' </summary>
Public Class hjddlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        dbhjdClass.style = 1
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        dbhjdClass.style = 2
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        dbhjdClass.style = 3
    End Sub

End Class
