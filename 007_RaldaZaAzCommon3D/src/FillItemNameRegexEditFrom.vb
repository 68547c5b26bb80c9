''' <summary>
''' Dialog that collects a regex edit string and an item property string; Confirm stores both
''' trimmed values in fields for the caller to read after it closes with OK, while Cancel leaves
''' them unchanged.
''' </summary>
Public Class FillItemNameRegexEditFrom
    Protected Friend regexEdit As String
    Protected Friend itemProperty As String
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Private Sub sbtnCancel_Click(sender As Object, e As EventArgs) Handles sbtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub sbtnConfirm_Click(sender As Object, e As EventArgs) Handles sbtnConfirm.Click
        regexEdit = txtRegexEdit.Text.Trim
        itemProperty = txtItemProperty.Text.Trim
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtItemProperty_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtItemProperty.KeyPress
        Dim txt As DevExpress.XtraEditors.TextEdit = sender
        Select Case e.KeyChar
            ' Full-width brackets also insert the ASCII pair.
            Case "(", "（"
                txt.SelectedText = "()"
                ' Stepping the caret back one leaves it between the inserted pair; Handled stops
                ' the typed character being added as well.
                txt.SelectionStart -= 1
                e.Handled = True
            Case "[", "【"
                txt.SelectedText = "[]"
                txt.SelectionStart -= 1
                e.Handled = True
            Case "{"
                txt.SelectedText = "{}"
                txt.SelectionStart -= 1
                e.Handled = True
        End Select
    End Sub
End Class
