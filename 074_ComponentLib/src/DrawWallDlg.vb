''' <summary>
''' Returns a choice to whatever code shows the form modally: OK_Button and Cancel_Button set
''' DialogResult to OK or Cancel and close the form, so a ShowDialog caller can branch on the
''' result. CheckedChanged handlers are wired to the three radio buttons RadioBtnLine, RadioBtnArc
''' and RadioBtnArc1.
''' </summary>
Public Class DrawWallDlg
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnLine.CheckedChanged

    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnArc.CheckedChanged

    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnArc1.CheckedChanged

    End Sub
End Class
