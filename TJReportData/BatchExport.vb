' TJReportData.SomeBatchExport and RoomBatchExport: the batch exports of the same-calculation and the
' room-calculation results to one Excel workbook, written from their callers (058 SomeComputeResultForm,
' RoomComputeResultForm; the library is absent from the first commit). The caller builds each chosen report in
' a tree (a DevExpress TreeList or a TreeListView) as the result form shows it and hands it over; each report
' becomes a sheet: its title, the column captions, then one row per node, depth first, the first column
' indented by the node's depth. Init asks where to save (False when the user cancels, and then nothing is
' written); Save writes the workbook once all reports are in.
Imports System.IO
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

''' <summary>The workbook that one batch export writes into.</summary>
Friend NotInheritable Class ReportWorkbook
    Private fileName As String
    Private workbook As XSSFWorkbook
    Private titleStyle, headStyle, cellStyle As ICellStyle

    Public Function Init() As Boolean
        Using dlg As New SaveFileDialog()
            dlg.Filter = "Excel 文件|*.xlsx"
            dlg.DefaultExt = "xlsx"
            dlg.Title = "批量导出工程量"
            dlg.FileName = "批量导出工程量.xlsx"
            If dlg.ShowDialog() <> DialogResult.OK Then Return False
            Open(dlg.FileName)
        End Using
        Return True
    End Function

    ''' <summary>Starts an empty workbook that Save writes to path.</summary>
    Friend Sub Open(ByVal path As String)
        fileName = path
        workbook = New XSSFWorkbook()
        titleStyle = NewStyle(True, 14, HorizontalAlignment.Center)
        headStyle = NewStyle(True, 11, HorizontalAlignment.Center)
        cellStyle = NewStyle(False, 11, HorizontalAlignment.Left)
    End Sub

    Private Function NewStyle(ByVal bold As Boolean, ByVal points As Short, ByVal align As HorizontalAlignment) As ICellStyle
        Dim font As IFont = workbook.CreateFont()
        font.FontName = "宋体"
        font.FontHeightInPoints = points
        font.IsBold = bold
        Dim style As ICellStyle = workbook.CreateCellStyle()
        style.SetFont(font)
        style.Alignment = align
        style.VerticalAlignment = VerticalAlignment.Center
        style.WrapText = True
        If Not bold OrElse points < 14 Then
            style.BorderTop = BorderStyle.Thin
            style.BorderBottom = BorderStyle.Thin
            style.BorderLeft = BorderStyle.Thin
            style.BorderRight = BorderStyle.Thin
        End If
        Return style
    End Function

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return workbook IsNot Nothing
        End Get
    End Property

    ''' <summary>Writes one report as a sheet. rows holds (depth, cell texts) in the order shown.</summary>
    Public Sub AddSheet(ByVal name As String, ByVal subtitle As String, ByVal headers As List(Of String), ByVal rows As List(Of KeyValuePair(Of Integer, String())))
        If workbook Is Nothing OrElse headers.Count = 0 Then Return
        Dim sheet As ISheet = workbook.CreateSheet(SheetName(name))
        Dim r As Integer = 0
        WriteRow(sheet, r, {name}, titleStyle)
        sheet.AddMergedRegion(New CellRangeAddress(r, r, 0, Math.Max(0, headers.Count - 1)))
        r += 1
        If Not String.IsNullOrEmpty(subtitle) Then
            WriteRow(sheet, r, {subtitle}, Nothing)
            sheet.AddMergedRegion(New CellRangeAddress(r, r, 0, Math.Max(0, headers.Count - 1)))
            r += 1
        End If
        WriteRow(sheet, r, headers.ToArray(), headStyle)
        r += 1
        For Each row In rows
            Dim cells As String() = CType(row.Value.Clone(), String())
            If cells.Length > 0 AndAlso Not String.IsNullOrEmpty(cells(0)) Then cells(0) = New String(" "c, 2 * row.Key) & cells(0)
            ReDim Preserve cells(headers.Count - 1)
            WriteRow(sheet, r, cells, cellStyle)
            r += 1
        Next
        For c As Integer = 0 To headers.Count - 1
            Dim widest As Integer = headers(c).Length
            For Each row In rows
                If c < row.Value.Length AndAlso row.Value(c) IsNot Nothing Then widest = Math.Max(widest, row.Value(c).Length + If(c = 0, 2 * row.Key, 0))
            Next
            ' Chinese text takes about two character widths.
            sheet.SetColumnWidth(c, Math.Min(255, Math.Max(6, 2 * widest + 2)) * 256)
        Next
    End Sub

    Private Shared Sub WriteRow(ByVal sheet As ISheet, ByVal index As Integer, ByVal texts As String(), ByVal style As ICellStyle)
        Dim row As IRow = sheet.CreateRow(index)
        For c As Integer = 0 To texts.Length - 1
            Dim cell As ICell = row.CreateCell(c)
            Dim number As Double
            Dim text As String = If(texts(c), "")
            If c > 0 AndAlso text.Trim() <> "" AndAlso Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                cell.SetCellValue(number)
            Else
                cell.SetCellValue(text)
            End If
            If style IsNot Nothing Then cell.CellStyle = style
        Next
    End Sub

    ' Excel takes sheet names of up to 31 characters without : \ / ? * [ ], each name once.
    Private Function SheetName(ByVal name As String) As String
        Dim clean As String = If(name, "")
        For Each ch As Char In ":\/?*[]"
            clean = clean.Replace(ch, "_"c)
        Next
        If clean.Trim() = "" Then clean = "Sheet"
        If clean.Length > 31 Then clean = clean.Substring(0, 31)
        Dim candidate As String = clean
        Dim n As Integer = 2
        While workbook.GetSheet(candidate) IsNot Nothing
            Dim suffix As String = "(" & n & ")"
            candidate = If(clean.Length + suffix.Length > 31, clean.Substring(0, 31 - suffix.Length), clean) & suffix
            n += 1
        End While
        Return candidate
    End Function

    Public Sub Save()
        If workbook Is Nothing Then Return
        Try
            Using stream As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                workbook.Write(stream)
            End Using
        Catch ex As IOException
            MessageBox.Show("保存失败，文件可能正在使用中，请关闭后重试。" & vbCrLf & fileName, "导出数据错误", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        Catch ex As UnauthorizedAccessException
            MessageBox.Show("保存失败，没有写入该位置的权限。" & vbCrLf & fileName, "导出数据错误", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try
        workbook = Nothing
        MessageBox.Show("数据已导出至" & vbCrLf & fileName, "导出完成", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>The columns of a DevExpress tree list as shown: the visible ones in their order (all of them
    ''' where none is marked visible).</summary>
    Public Shared Function ShownColumns(ByVal tree As TreeList) As List(Of TreeListColumn)
        Dim all As List(Of TreeListColumn) = tree.Columns.Cast(Of TreeListColumn)().ToList()
        Dim shown As List(Of TreeListColumn) = all.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
        Return If(shown.Count > 0, shown, all)
    End Function

    Public Shared Sub CollectRows(ByVal nodes As TreeListNodes, ByVal columns As List(Of TreeListColumn), ByVal rows As List(Of KeyValuePair(Of Integer, String())))
        For Each node As TreeListNode In nodes
            rows.Add(New KeyValuePair(Of Integer, String())(node.Level, columns.Select(Function(c) node.GetDisplayText(c)).ToArray()))
            CollectRows(node.Nodes, columns, rows)
        Next
    End Sub

    Public Shared Sub CollectRows(ByVal items As TreeListViewItemCollection, ByVal columnCount As Integer, ByVal rows As List(Of KeyValuePair(Of Integer, String())))
        For Each item As TreeListViewItem In items
            Dim cells(columnCount - 1) As String
            For c As Integer = 0 To Math.Min(columnCount, item.SubItems.Count) - 1
                cells(c) = item.SubItems(c).Text
            Next
            rows.Add(New KeyValuePair(Of Integer, String())(item.Level, cells))
            CollectRows(item.Items, columnCount, rows)
        Next
    End Sub
End Class

''' <summary>The batch export of the same-calculation (同一计算) results.</summary>
Public Class SomeBatchExport
    Private ReadOnly book As New ReportWorkbook()

    Public Function Init() As Boolean
        Return book.Init()
    End Function

    ''' <summary>A detail report (bills and quotas by component), as the TreeListView shows it.</summary>
    Public Sub ExpDetailExcel(ByVal data As TreeListView, ByVal tableName As String)
        If Not book.IsOpen OrElse data Is Nothing Then Return
        Dim headers As List(Of String) = data.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text).ToList()
        If headers.Count = 0 Then headers.Add(tableName)
        Dim rows As New List(Of KeyValuePair(Of Integer, String()))
        ReportWorkbook.CollectRows(data.Items, headers.Count, rows)
        book.AddSheet(tableName, Nothing, headers, rows)
    End Sub

    ''' <summary>A summary report, as the tree list shows it; quantityTitle is written under the title.</summary>
    Public Sub ExpCollectExcel(ByVal data As TreeList, ByVal tableName As String, ByVal quantityTitle As String)
        If Not book.IsOpen OrElse data Is Nothing Then Return
        Dim columns As List(Of TreeListColumn) = ReportWorkbook.ShownColumns(data)
        Dim rows As New List(Of KeyValuePair(Of Integer, String()))
        ReportWorkbook.CollectRows(data.Nodes, columns, rows)
        book.AddSheet(tableName, quantityTitle, columns.Select(Function(c) c.Caption).ToList(), rows)
    End Sub

    Public Sub Save()
        book.Save()
    End Sub
End Class

''' <summary>The batch export of the room-calculation (房间计算) results.</summary>
Public Class RoomBatchExport
    Private ReadOnly book As New ReportWorkbook()

    Public Function Init() As Boolean
        Return book.Init()
    End Function

    Public Sub ExpExcel(ByVal data As TreeList, ByVal tableName As String)
        If Not book.IsOpen OrElse data Is Nothing Then Return
        Dim columns As List(Of TreeListColumn) = ReportWorkbook.ShownColumns(data)
        Dim rows As New List(Of KeyValuePair(Of Integer, String()))
        ReportWorkbook.CollectRows(data.Nodes, columns, rows)
        book.AddSheet(tableName, Nothing, columns.Select(Function(c) c.Caption).ToList(), rows)
    End Sub

    Public Sub Save()
        book.Save()
    End Sub
End Class
