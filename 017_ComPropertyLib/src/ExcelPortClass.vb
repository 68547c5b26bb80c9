' Moves Revit element parameter values between a document and an .xlsx sheet in both directions.
' ExportExcel writes a sheet whose hidden first row holds parameter ids and whose second row holds
' parameter names. Each later row holds one element, with its id in column 0 and one parameter
' value per column. ReadExcel reads that same layout back, matches each column to a parameter by
' both name and id, and writes the cell values into the elements inside one transaction. The two
' methods share only this sheet layout and the placeholder text written for fields an element
' lacks.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports Newtonsoft.Json
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel
Imports RevitLibIxreVik
Imports System.IO

Public Class ExcelPortClass
    ''' <summary>
    ''' Returns False when the dialog is cancelled or the import fails. All edits run inside one transaction.
    ''' </summary>
    Public Shared Function ReadExcel(ByVal doc As Document) As Boolean
        Dim open As New Windows.Forms.OpenFileDialog
        open.Title = "导入excel表格"
        open.Filter = "excel表格(*.xlsx)|*.xlsx"
        If open.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim tran As New Transaction(doc, "import excel")
            Dim progress As New ProgressClass
            progress.StartProgress("正在导入excel表格！")
            Try
                tran.Start()
                Dim workbook As IWorkbook = Nothing
                Using fs As New FileStream(open.FileName, FileMode.Open, FileAccess.Read)
                ' The reader is picked from the file name: a name containing .xlsx gets the OOXML
                ' reader and any other name gets the legacy binary one.
                If open.FileName.Contains(".xlsx") Then '2007以后版本
                    Dim xssfworkbook As New XSSFWorkbook(fs) '获取整个工作簿
                    workbook = xssfworkbook
                Else
                    Dim hssfworkbook As New NPOI.HSSF.UserModel.HSSFWorkbook(fs)
                    workbook = hssfworkbook
                End If
                End Using
                ' Only the first sheet is read. Row 0 must hold parameter ids and row 1 parameter
                ' names, as ExportExcel writes them, so data starts at row 2.
                Dim sh As ISheet = workbook.GetSheetAt(0)
                Dim dataRow As IRow = sh.GetRow(0)
                Dim excelRow As IRow = sh.GetRow(1)
                Dim allIndex = 0
                Dim dataIndex = 0
                For j = 2 To sh.LastRowNum
                    dataIndex = dataIndex + 1
                    ' With LastRowNum = 10, rows 2 to 10 give nine passes, so the bar ends at 90
                    ' here and reaches 100 only in Finally.
                    progress.SetProgress("正在导入excel表格！", (dataIndex / sh.LastRowNum) * 100)
                    Dim row As IRow = sh.GetRow(j)
                    ' Rows without an element id in column 0 are skipped.
                    If row Is Nothing OrElse row.GetCell(0) Is Nothing OrElse (String.IsNullOrEmpty(row.GetCell(0).ToString)) Then
                        Continue For
                    End If
                    ' Non-numeric text in column 0 makes CInt throw, which lands in Catch and
                    ' rolls back every edit made so far.
                    Dim element = doc.GetElement(New ElementId(CInt(row.GetCell(0).ToString)))
                    ' Ids that do not resolve to a live element are skipped without notice.
                    If (IsNothing(element) OrElse Not element.IsValidObject) Then
                        Continue For
                    End If
                    Dim para = element.Parameters
                    ' Column 0 is the id, so values start at column 1. LastCellNum is one past the
                    ' last cell index.
                    For i As Integer = 1 To row.LastCellNum - 1 Step 1
                        For Each p As Parameter In para
                            ' Only writable parameters are considered. Empty cells and cells still
                            ' holding the placeholder that ExportExcel writes for missing fields
                            ' are left alone.
                            If ((Not p.IsReadOnly) AndAlso
                                (Not row.GetCell(i) Is Nothing)) AndAlso row.GetCell(i).ToString <> ("缺少字段") Then
                                ' A column applies to a parameter only when both its name in row 1
                                ' and its id in hidden row 0 match. Parameters that share a name
                                ' are therefore kept apart.
                                If (NPOIClass.getCellValue(excelRow.GetCell(i), workbook).ToString() = p.Definition.Name) AndAlso NPOIClass.getCellValue(dataRow.GetCell(i), workbook).ToString = p.Id.IntegerValue.ToString Then
                                    Dim kk As String = NPOIClass.getCellValue(row.GetCell(i), workbook)
                                    ' SetValueString parses display text with units first.
                                    ' Otherwise the raw string, and for numeric text an integer,
                                    ' are tried so that the overload matching the parameter's
                                    ' storage type applies.
                                    If (Not p.SetValueString(kk)) Then
                                        p.Set(kk)
                                        If IsNumeric(kk) Then
                                            p.Set(CInt(kk))
                                        End If
                                    End If
                                    allIndex = allIndex + 1
                                End If
                            End If
                        Next
                    Next
                Next
            Catch ex As Exception
                If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
                TaskDialog.Show("导入excel表格", ex.Message)
            Finally
                ' The bar is forced to 100 whether the import succeeded or failed.
                progress.SetProgress("正在导入excel表格！", 100)
                ' The commit runs in Finally only while the transaction is still open; if an
                ' exception ends the loop, the transaction is rolled back and nothing is kept.
                If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
            End Try
            progress.EndProgress()
            Return tran.GetStatus() = TransactionStatus.Committed
        End If
        Return False
    End Function
    Public Shared Function ExportExcel(ByVal ProperData As ProperDataClass, ByVal doc As Document) As Boolean
        Dim save As New Windows.Forms.SaveFileDialog
        save.Title = "保存Excel文件"
        save.Filter = "Excel文件(*.xlsx) |*.xlsx"
        If save.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim progress As New ProgressClass
            progress.StartProgress("正在导入excel表格！")
            Dim workbook As New XSSFWorkbook()
            Dim backgroundStyle As ICellStyle = workbook.CreateCellStyle()
            backgroundStyle.FillForegroundColor = 52
            backgroundStyle.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
            Dim font As NPOI.SS.UserModel.IFont = workbook.CreateFont()
            font.FontHeight = 12 * 20
            font.Color = 9

            ' Maps each field's name followed by its id (e.g. "Width" + "123" gives "Width123") to
            ' its column. A repeated name and id pair makes Add throw.
            Dim dic_cell_ColumnIndex As New Dictionary(Of String, Integer)
            '2. 新建一个sheet表格
            Dim sheet = workbook.CreateSheet("属性反写excel表")
            '3. 创建行 一个表格有多个行 创建行 用于写数据
            Dim row0 As IRow = sheet.CreateRow(0)
            Dim row1 As IRow = sheet.CreateRow(1)
            '4. 创建列 (从row所在行的最左边的列为0 左数第二列为1 以此类推)
            Dim okFieldData As FieldDataClass = ProperData.FieldDatas(0)
            Dim FieldDatas = ProperData.FieldDatas
            Dim row00 As IRow = sheet.CreateRow(0)
            Dim row11 As IRow = sheet.CreateRow(1)
            ' Column 0 is the id column, so FieldDatas.Count fields fill columns 1 to Count, and
            ' the loop runs Count + 1 times.
            For i = 0 To FieldDatas.Count Step 1
                Dim cell00 As ICell = row00.CreateCell(i)
                Dim cell11 As ICell = row11.CreateCell(i)
                If i = 0 Then
                    ' Row 1 of column 0 gets the "id" header, and row 0 stays empty there because
                    ' ids have no parameter id.
                    cell11.SetCellValue("id")
                Else
                    cell11.SetCellValue(FieldDatas(i - 1).FieldName.ToString)
                    ' Field ids go into row 0, which ReadExcel uses to tell apart parameters that
                    ' share a name.
                    cell00.SetCellValue(FieldDatas(i - 1).FieldId.ToString)
                    dic_cell_ColumnIndex.Add(FieldDatas(i - 1).FieldName.ToString + FieldDatas(i - 1).FieldId.ToString, i)
                End If
            Next
            Dim index = 2
            Dim id = 0
            For i = 0 To ProperData.element.Count - 1 Step 1
                id = id + 1
                ' For 4 elements, the bar shows 25, 50, 75 and 100.
                progress.SetProgress("正在导入excel表格！", (id / ProperData.element.Count) * 100)
                Dim row As IRow = sheet.CreateRow(index)
                ' ProperData.element holds integer element ids, and each one becomes one data row
                ' starting at row 2.
                Dim element = doc.GetElement(New ElementId(ProperData.element(i)))
                Dim elementId = element.Id
                For j = 0 To FieldDatas.Count Step 1
                    Dim cell As ICell = row.CreateCell(j)
                    If j = 0 Then                 '如果是第一列，设为ID列
                        cell.SetCellValue(elementId.ToString)
                    Else
                        ' The lookup returns column j, because the header loop mapped field j - 1
                        ' to column j.
                        Dim keyvalue = dic_cell_ColumnIndex(FieldDatas(j - 1).FieldName.ToString + FieldDatas(j - 1).FieldId.ToString)
                        Dim Cell2 As ICell = row.CreateCell(keyvalue)
                        '首先遍历所有的参数,判断是否含有该属性
                        Dim pram = element.Parameters
                        ' The placeholder stays when no parameter of this element matches the
                        ' field. ReadExcel skips such cells on import.
                        Cell2.SetCellValue("缺少字段")
                        For Each item As Parameter In pram
                            ' The same name-and-id match that ReadExcel uses on import decides
                            ' which parameter fills this column.
                            If FieldDatas(j - 1).FieldName = item.Definition.Name AndAlso FieldDatas(j - 1).FieldId = item.Id.IntegerValue.ToString Then
                                ' The display-formatted value with units is preferred. The raw
                                ' string is used only when that is empty, and a blank cell is
                                ' written when both are empty.
                                Dim str = RevitVersionClass.GetElemParameter(element, FieldDatas(j - 1).FieldName).AsValueString
                                Dim storageType = RevitVersionClass.GetElemParameter(element, FieldDatas(j - 1).FieldName).StorageType
                                Dim str2 = RevitVersionClass.GetElemParameter(element, FieldDatas(j - 1).FieldName).AsString
                                If String.IsNullOrEmpty(str) AndAlso String.IsNullOrEmpty(str2) Then
                                    Cell2.SetCellValue("")
                                ElseIf Not String.IsNullOrEmpty(str) Then
                                    Cell2.SetCellValue(str)
                                ElseIf Not String.IsNullOrEmpty(str2) Then
                                    Cell2.SetCellValue(str2)
                                End If
                                Dim istype As String = RevitVersionClass.GetElemParameter(element, FieldDatas(j - 1).FieldName).IsReadOnly
                                ' Read-only and ElementId-typed values get the fill style so they
                                ' stand out. ReadExcel ignores read-only parameters.
                                If istype OrElse storageType = StorageType.ElementId Then
                                    Cell2.CellStyle = backgroundStyle
                                End If
                            End If
                        Next
                    End If
                Next
                index = index + 1
            Next
            ' The id row is hidden from view but stays in the file for ReadExcel.
            row00.ZeroHeight = True
            ' File.Create replaces any existing file at the chosen path.
            Using fileStream = File.Create(save.FileName)
                workbook.Write(fileStream)
            End Using
            progress.EndProgress()
            ' Only a cancelled dialog returns False. An error while exporting is not caught here.
            Return True
        End If
        Return False
    End Function
End Class
