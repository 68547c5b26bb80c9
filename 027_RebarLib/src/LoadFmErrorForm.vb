' Shows the entries of listError in a grid when the form loads. Each key is split on "&" into
' table name, key and field name, and the value becomes the Value column. The rows go into a
' DataTable that is bound to GridErrorControl.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Public Class LoadFmErrorForm

    ''' <summary>
    ''' Each key needs at least three "&amp;"-separated parts, or the Load handler throws when it
    ''' indexes the split result.
    ''' </summary>
    Public listError As New Dictionary(Of String, String)
    Private Sub ToolErrorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtContent = New DataTable()

        dtContent.Columns.Add("Index", GetType(Integer))
        dtContent.Columns.Add("TableName", GetType(String))
        dtContent.Columns.Add("Key", GetType(String))
        dtContent.Columns.Add("FieldNmae", GetType(String))
        dtContent.Columns.Add("Value", GetType(String))

        Dim i As Integer = 1
        For Each err As KeyValuePair(Of String, String) In listError
            Dim drContent = dtContent.NewRow
            ' Rows are numbered from 1 in the dictionary's enumeration order. The Integer column
            ' converts the string back.
            drContent("Index") = CType(i, String)
            ' For example, "T&K&F" gives table T, key K and field F. Any parts after the third are
            ' ignored.
            Dim firstErr = err.Key.Split("&")
            drContent("TableName") = firstErr(0)
            drContent("Key") = firstErr(1)
            drContent("FieldNmae") = firstErr(2)
            drContent("Value") = err.Value
            dtContent.Rows.Add(drContent)
            i += 1
        Next


        GridErrorControl.DataSource = dtContent
    End Sub
    ''' <summary>
    ''' Because j is ByRef, numbering carries on across calls. newdt must already contain the Index
    ''' column and the two named columns.
    ''' </summary>
    Private Sub EachCol(ByRef j As Integer, tempCol As Dictionary(Of String, String), ByRef newdt As DataTable)
        For Each col As KeyValuePair(Of String, String) In tempCol
            Dim drContent = newdt.NewRow
            drContent("Index") = CType(j, String)
            drContent("字段名称") = col.Key
            drContent("错误描述") = col.Value
            newdt.Rows.Add(drContent)
            j += 1
        Next
    End Sub

End Class
