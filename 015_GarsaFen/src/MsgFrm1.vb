''' <summary>
''' Message dialog that closes itself when Button1 is clicked.
''' </summary>
Public Class MsgFrm1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
