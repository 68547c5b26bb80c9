' Exports ADO.NET tables to an Excel file through NPOI. Each public overload picks the workbook
' format from the file extension and fills one sheet per table through CreatSheet. It then writes
' the workbook into a MemoryStream, which SaveToFile copies to disk. Any error from saving is
' passed on to the caller after the stream is flushed.
Imports System.IO
Imports NPOI.SS.UserModel

Public Class NPOIExcel
    ''' <summary>
    ''' Datatable导出到Excel的MemoryStream
    ''' </summary>
    ''' <param name="dt">源DataTable</param>
    Public Shared Function TablesToExcel(ByVal dt As DataTable, ByVal filename As String) As Boolean
        Dim MStream As New MemoryStream
        Dim workbook As IWorkbook
        Dim fileType As String = filename.Substring(filename.LastIndexOf(".") + 1, filename.Length - filename.LastIndexOf(".") - 1)
        ' Only an extension of exactly "xls", in lower case, gives the older binary HSSF workbook.
        ' Every other extension, including "XLS" or "xlsx", gives an XSSF workbook.
        If fileType = "xls" Then
            workbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
        Else
            workbook = New NPOI.XSSF.UserModel.XSSFWorkbook()
        End If
        Dim sheet As ISheet = workbook.CreateSheet(dt.TableName)
        CreatSheet(sheet, dt)
        workbook.Write(MStream)
        Try
            SaveToFile(MStream, filename)
            MStream.Flush()
            Return True
        Catch
            MStream.Flush()
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Datatable导出到Excel的MemoryStream
    ''' </summary>
    ''' <param name="dataSet">源DataSet</param>
    Public Shared Function TablesToExcel(ByVal dataSet As DataSet, ByVal filename As String) As Boolean
        Dim MStream As New MemoryStream
        ' The Using block disposes the caller's DataSet when the export finishes or fails.
        Using dataSet
            ' 在内存中创建一个WorkBook对象，每一个WorkBook对象对应于一个excel文档
            Dim workbook As IWorkbook
            Dim fileType As String = filename.Substring(filename.LastIndexOf(".") + 1, filename.Length - filename.LastIndexOf(".") - 1)
            If fileType = "xls" Then
                workbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
            Else
                workbook = New NPOI.XSSF.UserModel.XSSFWorkbook()
            End If
            ' Tables become sheets in the order they appear in the DataSet, each named after its
            ' TableName.
            For i As Integer = 0 To dataSet.Tables.Count - 1
                Dim sheet As ISheet = workbook.CreateSheet(dataSet.Tables(i).TableName)
                CreatSheet(sheet, dataSet.Tables(i))
            Next
            workbook.Write(MStream)
            Try
                SaveToFile(MStream, filename)
                MStream.Flush()
                Return True
            Catch
                MStream.Flush()
                Throw
            End Try
        End Using
    End Function
    ''' <summary>
    ''' 创建Sheet,导入文件
    ''' </summary>
    ''' <param name="sheet">Sheet</param>
    ''' <param name="table">Table</param>
    Private Shared Sub CreatSheet(ByVal sheet As ISheet, ByVal table As DataTable)
        '表头
        Dim irow As IRow = sheet.CreateRow(0)
        ' Row 0 holds the headers. The Caption is used, which is the column name unless a caption
        ' was set.
        For Each column As DataColumn In table.Columns
            Dim cell As ICell = irow.CreateCell(column.Ordinal)
            cell.SetCellValue(column.Caption)
        Next
        ' Data starts on row 1, directly under the headers, so table row n goes to sheet row n +
        ' 1.
        Dim count As Integer = 1
        '数据
        For Each row As DataRow In table.Rows
            Dim dataRow As IRow = sheet.CreateRow(count)
            For Each column As DataColumn In table.Columns
                Dim cell As ICell = dataRow.CreateCell(column.Ordinal)
                ' Every value is written as text through ToString, so numbers and dates are stored
                ' as strings and a DBNull gives an empty cell.
                cell.SetCellValue(row(column).ToString)
            Next
            count = count + 1
        Next
    End Sub
    ''' <summary>
    ''' 将内存中excel导出到文件
    ''' </summary>
    ''' <param name="ms">内存中excel数据流</param>
    Private Shared Sub SaveToFile(ByVal ms As MemoryStream, ByVal fileName As String)
        Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            ' ToArray copies the whole stream no matter where its position is, so the stream does
            ' not need to be rewound after workbook.Write.
            Dim data As Byte() = ms.ToArray()
            fs.Write(data, 0, data.Length)
            fs.Flush()
            data = Nothing
        End Using
    End Sub
End Class
