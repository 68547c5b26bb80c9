''' <summary>
''' A form that, beyond designer setup, only closes itself when Button1 is clicked.
''' </summary>
Public Class CheckViewFrm
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
