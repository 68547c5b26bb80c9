' Moves tabular data between the user interface and spreadsheet files through NPOI. Export copies
' the visible columns of a DevExpress grid into a new workbook, header row first, and saves it
' where a save dialog points. Each import overload asks for a file with an open dialog, opens the
' workbook from a read-only stream and skips row 0 as a header. One turns the first sheet into
' section setting records and reports which section layout it saw. The other fills plane and
' vertical curve lists from sheets chosen by name.
Imports System.IO

Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports NPOI.HSSF.UserModel
Imports System.Windows.Forms
Imports NPOI.SS.Util
Imports BridgeModelChange.ExcelOperation
Imports BridgeModelChange.NSMatrix

Public Class ExcelOperation

    ''' <summary>
    ''' Only visible columns are written, and a column whose field name an earlier visible column
    ''' already used is skipped. Cancelling the dialog returns before any workbook is built.
    ''' </summary>
    Public Shared Sub ExportToExcel(ByVal gridView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal FileName As String)
        Dim sfd As New SaveFileDialog()
        sfd.Title = "保存Excel文件"
        sfd.FileName = FileName
        sfd.Filter = "Excel文件(*.xls) |*.xls"
        If sfd.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        Dim wb As IWorkbook = New XSSFWorkbook()
        Dim sheet As ISheet = wb.CreateSheet("SectionData")
        Dim row As IRow = sheet.CreateRow(0)
        ' Keyed by field name so each bound field is exported once; the value is the caption that
        ' goes in the header row.
        Dim gridViewCols As New Dictionary(Of String, String)
        Dim index As Integer
        For Each col As DevExpress.XtraGrid.Columns.GridColumn In gridView.Columns
            If Not col.Visible Then
                Continue For
            Else
                If gridViewCols.ContainsKey(col.FieldName) Then
                    Continue For
                Else
                    '不是隐藏列，而且未包含该列键值，加入
                    gridViewCols.Add(col.FieldName, col.Caption)
                End If
            End If
        Next
        ' Header cells go in row 0 in the same ElementAt order the data loop uses, so captions and
        ' values line up.
        For i As Integer = 0 To gridViewCols.Count - 1
            row.CreateCell(i).SetCellValue(gridViewCols.ElementAt(i).Value)
        Next
        index = 1
        ' Grid row handle r goes to sheet row r + 1, so three grid rows fill sheet rows 1 to 3
        ' under the header. Values are fetched by field name, so the on-screen column order does
        ' not matter.
        For rowIndex As Integer = 0 To gridView.RowCount - 1
            Dim rowdata As IRow = sheet.CreateRow(rowIndex + 1)
            For i As Integer = 0 To gridViewCols.Count - 1
                Dim col As KeyValuePair(Of String, String) = gridViewCols.ElementAt(i)
                Dim strVal As String = ""
                Dim objVal As Object = gridView.GetRowCellValue(rowIndex, col.Key)
                ' A null cell value becomes an empty string, and every other value is written as
                ' its ToString text, so numbers land in the sheet as text cells.
                If objVal IsNot Nothing Then
                    strVal = objVal.ToString()
                End If
                rowdata.CreateCell(i).SetCellValue(strVal)
            Next
        Next

        ' Sizing runs after all rows exist, so each width fits the longest text in that column.
        For i As Integer = 0 To gridViewCols.Count - 1
            sheet.AutoSizeColumn(i)
        Next

        ' FileMode.Create overwrites an existing file of the same name, and the Using block closes
        ' the stream after the write.
        Using fs = New System.IO.FileStream(sfd.FileName, FileMode.Create, FileAccess.Write)
            wb.Write(fs)
        End Using


    End Sub

    '根据断面类型，将excel表格导入到list中
    Public Shared Function ImportExcelToList(ByRef importSweepType As SweepEnumType) As List(Of SectionSettingDataClass)
        ' This empty list is returned as is when the dialog is cancelled. importSweepType is then
        ' left untouched, and it also stays untouched when no row passes the checks below.
        Dim sectionSettingDataList As New List(Of SectionSettingDataClass)
        Dim ofd As New OpenFileDialog()
        ofd.Title = "导入excel表格"
        ofd.Filter = "excel表格(*.xls)|*.xls"
        If ofd.ShowDialog() <> DialogResult.OK Then
            Return sectionSettingDataList
        End If
        Dim workbook As IWorkbook
        Dim filePath As [String] = ofd.FileName
        Using fs = New FileStream(filePath, FileMode.Open, FileAccess.Read)
            ' The extension picks the reader: ".xls" in any letter case goes to
            ' WorkbookFactory.Create, and any other extension is opened as an XSSF workbook.
            If Path.GetExtension(filePath).ToLower() = ".xls" Then
                workbook = WorkbookFactory.Create(fs)
            Else
                workbook = New XSSFWorkbook(fs)
            End If

            Dim sheet As ISheet = workbook.GetSheetAt(0)

            ' LastRowNum is the zero-based index of the last row, so the loop includes it, and
            ' starting at 1 skips the header. Rows that were never created come back as Nothing
            ' and are passed over.
            Dim rowCount As Integer = sheet.LastRowNum
            For i As Integer = 1 To rowCount
                Dim row As IRow = sheet.GetRow(i)
                If row IsNot Nothing Then
                    ' LastCellNum is one past the last cell index, so 5 means cells 0 to 4 exist.
                    ' Shorter rows are dropped without a record.
                    Dim cellCount = row.LastCellNum
                    If cellCount < 5 Then
                        Continue For
                    End If
                    Dim sectionSettingData As New SectionSettingDataClass()

                    ' Cells 0 and 1 are required: an empty cell, or text that Boolean.Parse or
                    ' Integer.Parse rejects, throws and ends the whole import.
                    sectionSettingData.Selection = Boolean.Parse(row.GetCell(0).ToString())

                    sectionSettingData.Number = Integer.Parse(row.GetCell(1).ToString())

                    If row.GetCell(2) IsNot Nothing Then
                        ' Replace drops every space, inner ones too, and Trim then removes other
                        ' edge whitespace such as tabs, so "K1 + 200" becomes "K1+200".
                        sectionSettingData.Name = row.GetCell(2).ToString().Replace(" ", "").Trim()
                    Else
                        sectionSettingData.Name = String.Empty
                    End If

                    If row.GetCell(3) IsNot Nothing Then
                        sectionSettingData.StartStation = row.GetCell(3).ToString().Replace(" ", "").Trim()
                    Else
                        sectionSettingData.StartStation = String.Empty
                    End If

                    If row.GetCell(4) IsNot Nothing Then
                        sectionSettingData.StartSection = row.GetCell(4).ToString().Replace(" ", "").Trim()
                    Else
                        sectionSettingData.StartSection = String.Empty
                    End If

                    ' Exactly nine cells mean the layout with end station and end section in cells
                    ' 5 and 6, offset in 7 and comment in 8. Any other count from 5 up is read as
                    ' the shorter layout.
                    If cellCount = 9 Then

                        If row.GetCell(5) IsNot Nothing Then
                            sectionSettingData.EndStation = row.GetCell(5).ToString().Replace(" ", "").Trim()
                        Else
                            sectionSettingData.EndStation = String.Empty
                        End If

                        If row.GetCell(6) IsNot Nothing Then
                            sectionSettingData.EndSection = row.GetCell(6).ToString().Replace(" ", "").Trim()
                        Else
                            sectionSettingData.EndSection = String.Empty
                        End If

                        If row.GetCell(7) IsNot Nothing Then
                            sectionSettingData.Offset = row.GetCell(7).ToString().Replace(" ", "").Trim()
                        Else
                            sectionSettingData.Offset = String.Empty
                        End If


                        If row.GetCell(8) IsNot Nothing Then
                            sectionSettingData.Comment = row.GetCell(8).ToString().Replace(" ", "").Trim()
                        Else
                            sectionSettingData.Comment = String.Empty
                        End If

                        ' This is set per row, so the last accepted row decides what the caller
                        ' sees. A sheet mixing 9-cell and 7-cell rows reports whichever kind came
                        ' last.
                        importSweepType = SweepEnumType.BothSection
                    Else

                        ' In the shorter layout cell 5 holds the offset and cell 6 the comment,
                        ' and EndStation and EndSection stay unset.
                        If row.GetCell(5) IsNot Nothing Then
                            sectionSettingData.Offset = row.GetCell(5).ToString().Replace(" ", "").Trim()
                        Else
                            sectionSettingData.Offset = String.Empty
                        End If


                        importSweepType = SweepEnumType.MuchSection

                        If row.GetCell(6) IsNot Nothing Then
                            sectionSettingData.Comment = row.GetCell(6).ToString().Replace(" ", "").Trim()
                        Else
                            sectionSettingData.Comment = String.Empty
                        End If
                    End If


                    sectionSettingDataList.Add(sectionSettingData)
                End If
            Next
        End Using

        Return sectionSettingDataList
    End Function

    ''' <summary>
    ''' Results come back only through the two ByRef lists. On cancel both arguments keep whatever
    ''' the caller passed in.
    ''' </summary>
    Public Shared Sub ImportExcelToList(ByRef flatCurves As List(Of ThreeDCurveDataClass), ByRef verticalCurves As List(Of MyPointZDM))
        Dim ofd As New OpenFileDialog()
        ofd.Title = "导入excel表格"
        ofd.Filter = "excel表格(*.xls)|*.xls"
        If ofd.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        ' Fresh lists replace the caller's lists, so earlier contents are discarded rather than
        ' appended to.
        flatCurves = New List(Of ThreeDCurveDataClass)
        verticalCurves = New List(Of MyPointZDM)

        Dim workbook As IWorkbook
        Dim filePath As [String] = ofd.FileName
        Using fs = New FileStream(filePath, FileMode.Open, FileAccess.Read)
            ' Here ".xls" goes straight to HSSFWorkbook, the binary-format reader, and any other
            ' extension is opened as XSSF.
            If Path.GetExtension(filePath).ToLower() = ".xls" Then
                workbook = New HSSFWorkbook(fs)
            Else
                workbook = New XSSFWorkbook(fs)
            End If

            Dim sheetNumbers As Integer = workbook.NumberOfSheets

            ' Every sheet is scanned, but only rows of sheets named 平曲线 or 竖曲线 produce data. Row 0
            ' of each sheet is skipped as a header.
            For i As Integer = 0 To sheetNumbers - 1
                Dim sheet As ISheet = workbook.GetSheetAt(i)

                Dim rowCount As Integer = sheet.LastRowNum
                For j As Integer = 1 To rowCount
                    Dim row As IRow = sheet.GetRow(j)
                    Dim sheetName As String = sheet.SheetName
                    If row IsNot Nothing Then
                        Dim cellCount = row.LastCellNum

                        If sheetName = "平曲线" Then
                            Dim flatCurve As New ThreeDCurveDataClass

                            ' Cell 0 must hold an integer; a blank or non-numeric identifier
                            ' throws and abandons the whole import.
                            flatCurve.Id = Integer.Parse(row.GetCell(0).ToString())

                            If row.GetCell(1) IsNot Nothing Then
                                ' Type only gets Trim, so its inner spaces survive, while the
                                ' fields after it lose every space.
                                flatCurve.Type = row.GetCell(1).ToString().Trim()
                            Else
                                flatCurve.Type = String.Empty
                            End If

                            If row.GetCell(2) IsNot Nothing Then
                                flatCurve.Station = row.GetCell(2).ToString().Replace(" ", "").Trim()
                            Else
                                flatCurve.Station = String.Empty
                            End If

                            If row.GetCell(3) IsNot Nothing Then
                                flatCurve.Azimuth = row.GetCell(3).ToString().Replace(" ", "").Trim()
                            Else
                                flatCurve.Azimuth = String.Empty
                            End If

                            If row.GetCell(4) IsNot Nothing Then
                                flatCurve.XCoordinate = row.GetCell(4).ToString().Replace(" ", "").Trim()
                            Else
                                flatCurve.XCoordinate = String.Empty
                            End If

                            If row.GetCell(5) IsNot Nothing Then
                                flatCurve.YCoordinate = row.GetCell(5).ToString().Replace(" ", "").Trim()
                            Else
                                flatCurve.YCoordinate = String.Empty
                            End If

                            If row.GetCell(6) IsNot Nothing Then
                                flatCurve.Distance = row.GetCell(6).ToString().Replace(" ", "").Trim()
                            Else
                                flatCurve.Distance = String.Empty
                            End If

                            If row.GetCell(7) IsNot Nothing Then
                                flatCurve.R1 = row.GetCell(7).ToString().Replace(" ", "").Trim()
                            Else
                                flatCurve.R1 = String.Empty
                            End If

                            If row.GetCell(8) IsNot Nothing Then
                                flatCurve.R2 = row.GetCell(8).ToString().Replace(" ", "").Trim()
                            Else
                                flatCurve.R2 = String.Empty
                            End If

                            If row.GetCell(9) IsNot Nothing Then
                                flatCurve.CurveType = row.GetCell(9).ToString().Replace(" ", "").Trim()
                            Else
                                flatCurve.CurveType = String.Empty
                            End If

                            flatCurves.Add(flatCurve)
                        ElseIf sheetName = "竖曲线" Then
                            Dim verCurve As New MyPointZDM
                            ' Vertical curve rows use cells 0 to 3 under the same rules: an
                            ' integer Id is required, and a missing text cell becomes an empty
                            ' string.
                            verCurve.Id = Integer.Parse(row.GetCell(0).ToString())
                            verCurve.Station = If(row.GetCell(1) IsNot Nothing, row.GetCell(1).ToString().Replace(" ", "").Trim(), String.Empty)
                            verCurve.Height = If(row.GetCell(2) IsNot Nothing, row.GetCell(2).ToString().Replace(" ", "").Trim(), String.Empty)
                            verCurve.Radius = If(row.GetCell(3) IsNot Nothing, row.GetCell(3).ToString().Replace(" ", "").Trim(), String.Empty)

                            verticalCurves.Add(verCurve)
                        End If
                    End If
                Next
            Next
        End Using

    End Sub
End Class
