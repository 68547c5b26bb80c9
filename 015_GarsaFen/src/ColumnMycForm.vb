' 马牙槎设置: the toothing (马牙槎) sizes of constructional columns that the column window (AutoColumnForm's Button1)
' edits; the tree lacks the window, so it is written from that caller, which reads the three boxes back as whole
' millimetres after OK.
Public Class ColumnMycForm
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        For Each box In {TextBox1, TextBox2, TextBox3}
            If Not Integer.TryParse(box.Text, New Integer) Then
                MsgBox("输入格式有误", MsgBoxStyle.Information, "提示")
                box.Focus()
                Return
            End If
        Next
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
