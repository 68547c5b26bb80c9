' Shows the category sort rules from SqlRebarData in the TypeRuleDGV grid, ordered by a fixed
' category list, and lets the user edit each rule's keyword. Loading fills the grid and sorts it
' with RowComparer. A double-click on the keyword column opens CategoryKeyForm, and a changed
' keyword updates the cell and is recorded in upDic. Only the OK button writes the recorded
' changes to the database, so Cancel leaves stored data untouched.
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Windows.Forms.DataGridView
Imports RebarEngine


Public Class CategoryRuleForm
    '记录更改
    Dim upDic As New Dictionary(Of String, String)

    '窗体初始化
    Private Sub CategoryRuleForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadDataSource()
    End Sub

    ''' <summary>
    ''' Orders grid rows first by where the text in cell 1 appears in classTypes, then by the text
    ''' in cell 0.
    ''' </summary>
    Private Class RowComparer
        Implements IComparer

        ''' <summary>
        ''' Shared, so the last comparer constructed sets the direction for every instance. A value
        ''' of -1 reverses every comparison result.
        ''' </summary>
        Private Shared SortOrderModifier As Integer = 1


        Public Sub New(ByVal sortedOrder As SortOrder)
            If (sortedOrder = SortOrder.Ascending) Then
                SortOrderModifier = 1
            Else
                SortOrderModifier = -1
            End If
        End Sub

        '定义分类排序顺序
        Private Shared classTypes() As String =
            {
                "通用构件",
                "独基",
                "桩承台",
                "基础梁",
                "柱",
                "框架梁",
                "剪力【墙，暗梁、暗柱、连梁】",
                "板【楼板、屋面板】",
                "圈梁",
                "其他构件类型"
                }

        ''' <summary>
        ''' A row whose cell 1 is 柱 (index 4) compared with one holding 独基 (index 1) gives 1, so it
        ''' sorts later when ascending. Text not in classTypes gets index -1 and sorts before every
        ''' listed category. Equal indexes fall back to comparing cell 0. Because result starts at
        ''' -1, the remaining case puts x first.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim DataGridViewRow1 As DataGridViewRow = CType(x, DataGridViewRow)
            Dim DataGridViewRow2 As DataGridViewRow = CType(y, DataGridViewRow)
            Dim indexX As Integer = GetClassNameIndex(DataGridViewRow1.Cells(1).Value.ToString)
            Dim indexY As Integer = GetClassNameIndex(DataGridViewRow2.Cells(1).Value.ToString)
            Dim result As Integer = -1
            If (indexX > indexY) Then
                result = 1
            ElseIf (indexX = indexY) Then
                If (DataGridViewRow1.Cells(0).Value > DataGridViewRow2.Cells(0).Value.ToString) Then
                    result = 1
                ElseIf (DataGridViewRow1.Cells(0).Value.ToString = DataGridViewRow2.Cells(0).Value.ToString) Then
                    result = 0
                End If
            End If
            Return (SortOrderModifier * result)
        End Function
        '获取名称索引
        Private Function GetClassNameIndex(ByVal className As String) As Integer
            Dim list = classTypes.ToList()
            Return list.IndexOf(className)
        End Function
    End Class

    '加载数据
    Private Sub LoadDataSource()
        Dim sourceDs As DataSet = SqlRebarData.Load_tbl_category_sort_rules()
        ' A missing result, an empty table set or an empty first table leaves the grid empty.
        If sourceDs Is Nothing Then Exit Sub
        If sourceDs.Tables.Count = 0 Then Exit Sub
        If sourceDs.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim table As New DataTable()
        table.Columns.Add("Id")

        table.Columns.Add("类别")
        table.Columns.Add("名称")

        Dim j As Integer = 0
        For Each row As DataRow In sourceDs.Tables(0).Rows
            Dim id = row("Id").ToString
            Dim typeName = row("名称").ToString
            Dim key = row("Key").ToString

            ' Each row is inserted at the next position, so the grid keeps the source order until
            ' the sort below. Cell 3 receives the keyword in upper case.
            TypeRuleDGV.Rows.Insert(j)
            TypeRuleDGV.Rows(j).Cells(0).Value = row("id").ToString
            TypeRuleDGV.Rows(j).Cells(1).Value = id
            TypeRuleDGV.Rows(j).Cells(2).Value = typeName
            TypeRuleDGV.Rows(j).Cells(3).Value = key.ToUpper
            j += 1
        Next
        ' Sorting once after all rows are filled applies the classTypes order to the whole grid.
        TypeRuleDGV.Sort(New RowComparer(SortOrder.Ascending))
    End Sub

    '单元格双击事件
    Private Sub TypeRuleDGV_DoubleClick(sender As Object, e As EventArgs) Handles TypeRuleDGV.DoubleClick
        If TypeRuleDGV.CurrentCell Is Nothing Then Exit Sub
        ' Only a double-click on the keyword column opens the editor.
        If TypeRuleDGV.CurrentCell.ColumnIndex <> 3 Then Exit Sub
        Dim id As Integer = TypeRuleDGV.CurrentRow.Cells(0).Value.ToString
        Dim Name As String = TypeRuleDGV.CurrentRow.Cells(2).Value.ToString
        Dim key As String = TypeRuleDGV.CurrentRow.Cells(3).Value
        Dim index As Integer = TypeRuleDGV.CurrentRow.Index
        Dim form As New CategoryKeyForm()
        form.Owner = Me

        form.Inti(Name, index, key)
        If form.ShowDialog() = DialogResult.OK Then
            Dim rekey = form.reKeyWord
            ' An unchanged keyword is not recorded, so OK issues no update for it.
            If key <> rekey Then
                TypeRuleDGV.CurrentRow.Cells(3).Value = rekey

                If upDic.ContainsKey(id) Then
                    upDic(id) = rekey
                Else
                    upDic.Add(id, rekey)
                End If
            End If
        End If
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        '将更改写进数据库
        For Each itm In upDic
            Dim id = itm.Key
            Dim rekey = itm.Value
            ' Keys were stored as text from the integer id and are converted back for the update
            ' call.
            SqlRebarData.Update_tbl_category_sort_rules_keyword(CInt(id), rekey)
        Next
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub CancleBtn_Click(sender As Object, e As EventArgs) Handles CancleBtn.Click
        ' Closing here skips the write loop, so everything in upDic is discarded.
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub TypeRuleDGV_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs)
        Dim n = e.Column.Index
        MsgBox(e.Column.Name + "," + n)
    End Sub
End Class
