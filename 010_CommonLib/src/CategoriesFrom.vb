''' <summary>
''' Edits the keywords of one component type in the owner's (TypeRuleForm) keyword grid. The keyword text keeps one
''' alternative per comma, e.g. "墙;砌体,砖墙"; here each alternative stands on a line of its own. OK writes the
''' lines back to column 2 of the grid row, joined by commas; the owner compares the cell before and after.
''' </summary>
Public Class CategoriesFrom
    Private _rowIndex As Integer = -1

    Public Sub Inti(ByVal elemName As String, ByVal rowIndex As Integer, ByVal keyNames As String)
        _rowIndex = rowIndex
        lblName.Text = elemName
        txtKeywords.Lines = If(keyNames, "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim frm As TypeRuleForm = TryCast(Owner, TypeRuleForm)
        If frm IsNot Nothing AndAlso _rowIndex >= 0 AndAlso _rowIndex < frm.DGVMappingFrom.Rows.Count Then
            Dim words = txtKeywords.Lines.Select(Function(l) l.Trim()).Where(Function(l) l <> "")
            frm.DGVMappingFrom.Rows(_rowIndex).Cells(2).Value = String.Join(",", words)
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
