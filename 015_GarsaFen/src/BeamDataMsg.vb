''' <summary>
''' A dialog whose checkbox copies its checked state into the BeamDataCopy.lookRule flag on every
''' change, and whose button closes the dialog.
''' </summary>
Public Class BeamDataMsg
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            BeamDataCopy.lookRule = True
        Else
            BeamDataCopy.lookRule = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
