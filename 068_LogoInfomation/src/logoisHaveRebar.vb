Public Class logoisHaveRebar
    Public hostsText As String
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.OK

    End Sub

    ''' <summary>
    ''' hostsText must be set before the form is shown, since Load copies it into Label2.
    ''' </summary>
    Private Sub logoisHaveRebar_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Label2.Text = hostsText
    End Sub
End Class
