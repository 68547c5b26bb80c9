''' <summary>
''' Edits OffSetClass.OffLength: the current length is shown as an integer with its text
''' preselected, and OK stores the entry only when it is numeric, otherwise it warns and stays open.
''' </summary>
Public Class SetOff

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not IsNumeric(Me.TextBoxSetOff.Text) Then
            MsgBox("输入不合法")
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        OffSetClass.OffLength = Me.TextBoxSetOff.Text
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SetOff_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' CInt rounds half to even, so a length of 2.5 shows as 2.
        Me.TextBoxSetOff.Text = CInt(OffSetClass.OffLength)
        Me.TextBoxSetOff.Select()
        Me.TextBoxSetOff.SelectionStart = 0
        Me.TextBoxSetOff.SelectionLength = Me.TextBoxSetOff.Text.Length ''lenght属性返回的是文本个数

    End Sub

End Class
