''' <summary>
''' Control whose button hides or shows the split container's second panel.
''' </summary>
Public Class SingleCalcControl
    Public Sub New()
        ' 此调用是设计器需要的。
        InitializeComponent()

    End Sub

    Private Sub btn_Panel2Collapsed_Click(sender As Object, e As EventArgs) Handles btn_Panel2Collapsed.Click
        ' Negating the current state makes each click alternate.
        Me.SplitContainer2.Panel2Collapsed = Not Me.SplitContainer2.Panel2Collapsed
    End Sub
End Class
