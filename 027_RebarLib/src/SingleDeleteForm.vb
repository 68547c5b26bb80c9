''' <summary>
''' Modal dialog returning the user's delete choice: ShowDeleteDialog blocks until a button sets
''' reBool and closes the form, then returns 1 for 部分删除, 2 for 全部删除, 0 for exit.
''' </summary>
Public Class SingleDeleteForm
    Dim reBool As Integer = 0
    Private Sub 部分删除Btn_Click(sender As Object, e As EventArgs) Handles 部分删除Btn.Click
        reBool = 1
        Me.Close()
    End Sub

    Private Sub 全部删除Btn_Click(sender As Object, e As EventArgs) Handles 全部删除Btn.Click
        reBool = 2
        Me.Close()
    End Sub

    Public Function ShowDeleteDialog() As Integer
        Me.ShowDialog()
        ' Closing the window without a button leaves reBool as it was, which is 0 on first use.
        Return reBool
    End Function

    Private Sub ExitBtn_Click(sender As Object, e As EventArgs) Handles ExitBtn.Click
        reBool = 0
        Me.Close()
    End Sub

    Private Sub SingleDeleteForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
