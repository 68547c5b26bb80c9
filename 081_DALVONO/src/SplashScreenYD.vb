''' <summary>
''' Shows the splash form with the application's major.minor version in the Version label, then
''' closes it on the first timer tick.
''' </summary>
Public NotInheritable Class SplashScreenYD
    Private Sub SplashScreenYD_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Timer1.Enabled = True
        Version.Text = "版本 " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
    End Sub


    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub
End Class
