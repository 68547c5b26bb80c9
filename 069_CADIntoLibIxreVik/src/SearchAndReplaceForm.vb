' The find-and-replace window of 069's table conversions (DLJCTableChangeFrm, TableChangeFrm, TableChangeForm), which
' the tree lacks; written from those callers: they hand it their grid (gridViewControl: a DataGridView, or a
' DevExpress GridView), call Init and show it modeless under the name "SearchAndReplaceForm", which they look up to
' bring an open one forward. It finds the cells whose text holds the text sought, one after the other from the
' current cell, and replaces that text in the current cell or in every editable cell of the grid.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns

Public Class SearchAndReplaceForm
    Inherits System.Windows.Forms.Form

    ''' <summary>The grid to search: a DataGridView or a DevExpress GridView.</summary>
    Public gridViewControl As Object

    Friend WithEvents combContent As New ComboBox
    Friend WithEvents txtReplace As New TextBox
    Friend WithEvents btnFindNext As New Button
    Friend WithEvents btnReplace As New Button
    Friend WithEvents btnReplaceAll As New Button
    Friend WithEvents btnClose As New Button

    Public Sub New()
        Me.Name = "SearchAndReplaceForm"
        Me.Text = "查找和替换"
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ClientSize = New Size(380, 110)
        Dim lblFind As New Label With {.Text = "查找内容:", .Location = New Point(10, 14), .AutoSize = True}
        Dim lblReplace As New Label With {.Text = "替换为:", .Location = New Point(10, 46), .AutoSize = True}
        combContent.SetBounds(80, 10, 190, 22)
        txtReplace.SetBounds(80, 42, 190, 22)
        btnFindNext.Text = "查找下一个" : btnFindNext.SetBounds(280, 8, 90, 24)
        btnReplace.Text = "替换" : btnReplace.SetBounds(280, 40, 90, 24)
        btnReplaceAll.Text = "全部替换" : btnReplaceAll.SetBounds(180, 76, 90, 24)
        btnClose.Text = "关闭" : btnClose.SetBounds(280, 76, 90, 24)
        Me.Controls.AddRange(New Control() {lblFind, lblReplace, combContent, txtReplace, btnFindNext, btnReplace, btnReplaceAll, btnClose})
    End Sub

    ''' <summary>Offers the grid's cell texts (each once) in the list of the text sought.</summary>
    Public Sub Init()
        combContent.Items.Clear()
        Dim seen As New HashSet(Of String)
        For Each cell In AllCells()
            Dim s As String = CellText(cell)
            If s <> "" AndAlso seen.Add(s) Then combContent.Items.Add(s)
        Next
    End Sub

    ''' <summary>The grid's cells, row by row: (row, column) pairs, the column a DataGridView index or a GridColumn.</summary>
    Private Function AllCells() As List(Of KeyValuePair(Of Integer, Object))
        Dim cells As New List(Of KeyValuePair(Of Integer, Object))
        If TypeOf gridViewControl Is DataGridView Then
            Dim grd As DataGridView = gridViewControl
            For r As Integer = 0 To grd.RowCount - 1
                For c As Integer = 0 To grd.ColumnCount - 1
                    cells.Add(New KeyValuePair(Of Integer, Object)(r, c))
                Next
            Next
        ElseIf TypeOf gridViewControl Is GridView Then
            Dim view As GridView = gridViewControl
            For r As Integer = 0 To view.RowCount - 1
                For Each col As GridColumn In view.VisibleColumns
                    cells.Add(New KeyValuePair(Of Integer, Object)(r, col))
                Next
            Next
        End If
        Return cells
    End Function

    Private Function CellText(ByVal cell As KeyValuePair(Of Integer, Object)) As String
        Dim v As Object
        If TypeOf gridViewControl Is DataGridView Then
            v = CType(gridViewControl, DataGridView).Rows(cell.Key).Cells(CInt(cell.Value)).Value
        Else
            v = CType(gridViewControl, GridView).GetRowCellValue(cell.Key, CType(cell.Value, GridColumn))
        End If
        Return If(v Is Nothing, "", v.ToString())
    End Function

    ''' <summary>Whether the cell may be changed: a DataGridView's read-only cells (the greyed ones) may not.</summary>
    Private Function IsEditable(ByVal cell As KeyValuePair(Of Integer, Object)) As Boolean
        If TypeOf gridViewControl Is DataGridView Then Return Not CType(gridViewControl, DataGridView).Rows(cell.Key).Cells(CInt(cell.Value)).ReadOnly
        Return True
    End Function

    Private Sub SetCellText(ByVal cell As KeyValuePair(Of Integer, Object), ByVal text As String)
        If TypeOf gridViewControl Is DataGridView Then
            CType(gridViewControl, DataGridView).Rows(cell.Key).Cells(CInt(cell.Value)).Value = text
        Else
            CType(gridViewControl, GridView).SetRowCellValue(cell.Key, CType(cell.Value, GridColumn), text)
        End If
    End Sub

    ''' <summary>The index (in AllCells) of the current cell of the grid; -1 when there is none.</summary>
    Private Function CurrentIndex(ByVal cells As List(Of KeyValuePair(Of Integer, Object))) As Integer
        If TypeOf gridViewControl Is DataGridView Then
            Dim cur As DataGridViewCell = CType(gridViewControl, DataGridView).CurrentCell
            If cur Is Nothing Then Return -1
            Return cells.FindIndex(Function(c) c.Key = cur.RowIndex AndAlso CInt(c.Value) = cur.ColumnIndex)
        End If
        Dim view As GridView = gridViewControl
        Return cells.FindIndex(Function(c) c.Key = view.FocusedRowHandle AndAlso c.Value Is view.FocusedColumn)
    End Function

    Private Sub MakeCurrent(ByVal cell As KeyValuePair(Of Integer, Object))
        If TypeOf gridViewControl Is DataGridView Then
            CType(gridViewControl, DataGridView).CurrentCell = CType(gridViewControl, DataGridView).Rows(cell.Key).Cells(CInt(cell.Value))
        Else
            Dim view As GridView = gridViewControl
            view.FocusedRowHandle = cell.Key
            view.FocusedColumn = CType(cell.Value, GridColumn)
        End If
    End Sub

    ''' <summary>Makes the next cell after the current one (round the grid) whose text holds the text sought current.
    ''' False when no cell holds it.</summary>
    Public Function FindNext() As Boolean
        Dim find As String = combContent.Text
        If find = "" Then Return False
        Dim cells = AllCells()
        Dim start As Integer = CurrentIndex(cells)
        For k As Integer = 1 To cells.Count
            Dim cell = cells((start + k + cells.Count) Mod cells.Count)
            If CellText(cell).Contains(find) Then
                MakeCurrent(cell)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Replaces the text sought in the current cell when it holds it, then moves on to the next.</summary>
    Public Sub ReplaceCurrent()
        Dim find As String = combContent.Text
        If find = "" Then Return
        Dim cells = AllCells()
        Dim i As Integer = CurrentIndex(cells)
        If i >= 0 AndAlso IsEditable(cells(i)) AndAlso CellText(cells(i)).Contains(find) Then
            SetCellText(cells(i), CellText(cells(i)).Replace(find, txtReplace.Text))
        End If
        FindNext()
    End Sub

    ''' <summary>Replaces the text sought in every editable cell; gives the number of cells changed.</summary>
    Public Function ReplaceAll() As Integer
        Dim find As String = combContent.Text
        If find = "" Then Return 0
        Dim n As Integer = 0
        For Each cell In AllCells()
            Dim s As String = CellText(cell)
            If s.Contains(find) AndAlso IsEditable(cell) Then
                SetCellText(cell, s.Replace(find, txtReplace.Text))
                n += 1
            End If
        Next
        Return n
    End Function

    Private Sub btnFindNext_Click(sender As Object, e As EventArgs) Handles btnFindNext.Click
        If Not FindNext() Then MsgBox("未找到""" & combContent.Text & """", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        ReplaceCurrent()
    End Sub

    Private Sub btnReplaceAll_Click(sender As Object, e As EventArgs) Handles btnReplaceAll.Click
        MsgBox("共替换" & ReplaceAll().ToString() & "处", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
