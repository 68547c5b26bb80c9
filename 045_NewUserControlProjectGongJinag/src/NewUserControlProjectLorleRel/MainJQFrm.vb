Namespace NewUserControlProjectLorleRel
''' <summary>
''' Written for this build from its caller: the 技巧 (tips) window that MainForm's 技巧 button shows, the two pictures of
''' the classification tips (My.Resources 构件分类, 构件分类1), as the other tips windows of the program do.
''' </summary>
Public Class MainJQFrm
    Private Sub MainJQFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        PictureBox1.Image = My.Resources.构件分类
        PictureBox2.Image = My.Resources.构件分类1
    End Sub
End Class
End Namespace
