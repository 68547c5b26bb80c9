' Writes one DataTable, or every table of a DataSet, into an Excel file, making one sheet per
' table. The file extension chooses the legacy xls format or the xlsx format. CreatSheet fills
' each sheet with a header row of column captions followed by the data as text. The whole workbook
' is first written to a MemoryStream, and SaveToFile then copies those bytes to disk.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports System.IO

Public Class NPOIExcel

    Public Shared Function TablesToExcel(dt As DataTable, filename As String) As Boolean

        Dim ms As New MemoryStream()
        Dim workbook As IWorkbook
        ' The suffix is the text after the last dot, compared case-sensitively. For example,
        ' "a.xls" gives HSSF, while "a.xlsx", "a.XLS" or a name without a dot (LastIndexOf returns
        ' -1, so the whole name is taken) give XSSF.
        Dim suffix = filename.Substring(filename.LastIndexOf(".") + 1, (filename.Length - filename.LastIndexOf(".") - 1))
        Select Case suffix
            Case "xls"
                workbook = New HSSFWorkbook
            Case Else
                workbook = New XSSFWorkbook
        End Select

        Dim sheet As ISheet = workbook.CreateSheet(dt.TableName)
        CreatSheet(sheet, dt)
        ' The workbook is fully built in memory before the file is opened, so a failure while
        ' building never creates or truncates the target file.
        workbook.Write(ms)

        Try
            SaveToFile(ms, filename)
            ms.Flush()
            Return True
        Catch
            ms.Flush()

            Throw
        End Try

    End Function
    Public Shared Function TablesToExcel(dataSet As DataSet, filename As String) As Boolean
        Dim ms As New MemoryStream()

        ' The Using block disposes the caller's DataSet when the method exits.
        Using dataSet
            Dim workbook As IWorkbook
            Dim suffix = filename.Substring(filename.LastIndexOf(".") + 1, (filename.Length - filename.LastIndexOf(".") - 1))
            Select Case suffix
                Case "xls"
                    workbook = New HSSFWorkbook
                Case Else
                    workbook = New XSSFWorkbook
            End Select

            For i As Integer = 0 To dataSet.Tables.Count - 1
                Dim sheet As ISheet = workbook.CreateSheet(dataSet.Tables(i).TableName)

                CreatSheet(sheet, dataSet.Tables(i))
            Next
            workbook.Write(ms)

            Try
                SaveToFile(ms, filename)
                ms.Flush()
                Return True
            Catch
                ms.Flush()

                Throw
            End Try
        End Using

    End Function

    Private Shared Sub CreatSheet(ByVal sheet As ISheet, ByVal table As DataTable)
        '列头行
        Dim rowIndex As Integer = 0
        Dim row As IRow = sheet.CreateRow(rowIndex)
        ' Row 0 holds the headers, and each cell index equals the column's Ordinal.
        For Each col As DataColumn In table.Columns
            row.CreateCell(col.Ordinal).SetCellValue(col.Caption)
        Next
        rowIndex = 1
        For Each dataRow As DataRow In table.Rows
            row = sheet.CreateRow(rowIndex)
            For Each col As DataColumn In table.Columns
                ' Every value is written as text, so numbers are stored as strings and DBNull
                ' becomes an empty cell.
                row.CreateCell(col.Ordinal).SetCellValue(dataRow(col).ToString())
            Next
            rowIndex += 1
        Next
    End Sub

    Private Shared Sub SaveToFile(ms As MemoryStream, fileName As String)
        ' FileMode.Create replaces an existing file of the same name.
        Using fileStream As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            Dim data As Byte() = ms.ToArray()
            fileStream.Write(data, 0, data.Length)
            fileStream.Flush()
            data = Nothing

        End Using
    End Sub


End Class
