Public Class logoisHaveRebar
    Public text1 As String
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.OK

    End Sub

    ''' <summary>
    ''' text1 must be set before the form is shown, since Load copies it into Label2.
    ''' </summary>
    Private Sub logoisHaveRebar_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Label2.Text = text1
    End Sub
End Class
