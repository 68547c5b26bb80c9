''' <summary>
''' Dialog that shows the given number in its text box when it is constructed. It closes with Yes or
''' Cancel as its DialogResult, depending on which button is clicked.
''' </summary>
Public Class ThickMultSetForm

    Public MultValue As Double
    Sub New(value As Double)
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        tbValue.Text = value.ToString
    End Sub

    Private Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click
        DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub btnCancle_Click(sender As Object, e As EventArgs) Handles btnCancle.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
