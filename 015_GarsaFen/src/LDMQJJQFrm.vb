' Shows the floor roll-up settings illustration when the form loads.
Imports System.Windows.Forms


Public Class LDMQJJQFrm

    Private Sub BaseDCJQFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        PictureBox1.Image = My.Resources.Resources.楼地面起卷设置
    End Sub
End Class
