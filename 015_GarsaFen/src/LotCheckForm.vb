''' <summary>
''' Modal choice dialog: Button1 turns the combo box text into a DialogResult that the caller reads
''' after the form closes, and Button2 closes it without setting one.
''' </summary>
Public Class LotCheckForm
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ComboBox1.Text IsNot Nothing And ComboBox1.Text <> "" Then
            If ComboBox1.Text = "删除构件1" Then
                ' The two exact texts give OK or Yes, and any other non-empty text gives No, so
                ' the caller sees three outcomes.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            ElseIf ComboBox1.Text = "删除构件2" Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Yes
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.No

            End If
            Me.Close()
        Else
            MsgBox("请选择处理方式", , "提示：")

        End If
    End Sub
End Class
