''' <summary>
''' Form that moves itself to fixed screen coordinates on load.
''' </summary>
Public Class LogoSettingFrm

    Private Sub LogoSettingFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Top = 150
        Me.Left = 1200
    End Sub
End Class
