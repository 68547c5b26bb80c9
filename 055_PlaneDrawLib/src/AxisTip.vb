''' <summary>
''' A message form reporting that the named view lacks two or more parallel axis lines, wrapping the
''' text after its first 20 characters. viewNum counts remaining views: with 0 or 1 the checkbox is
''' hidden, and the button either zeroes the count when the box is ticked or reduces it by one
''' before closing.
''' </summary>
Public Class AxisTip

    Public activeViewName As String
    Public viewNum As Integer

    Private Sub AxisTip_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim BAK As String
        BAK = activeViewName & "未找到两根以上平行的轴线，无法进行轴网标注！"
        ' 如果 BAK 大于20个字符，则将其分割为两行
        If BAK.Length > 20 Then
            Dim line1 As String = BAK.Substring(0, 20)
            Dim line2 As String = BAK.Substring(20, BAK.Length - 20)

            ' 将 line1 和 line2 设置为标签的文本，并在中间添加分隔符
            Me.Label1.Text = line1 & vbCrLf & line2
        Else
            ' 如果 BAK 不超过20个字符，则直接将其设置为标签的文本
            Me.Label1.Text = activeViewName & "未找到两根以上平行的轴线，无法进行轴网标注！"
        End If

        If (viewNum = 0 Or viewNum = 1) Then
            CheckBox1.Visible = False
        Else
            ' With viewNum 4 the text offers to skip the following 3 views.
            CheckBox1.Text = "之后的" + (viewNum - 1).ToString + "个视图不再提示！"
        End If
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click

        If CheckBox1.Checked Then
            viewNum = 0
        Else
            ' The guard keeps the count from going below zero.
            If viewNum > 0 Then
                viewNum -= 1
            End If

        End If
        Me.Close()
    End Sub
End Class
