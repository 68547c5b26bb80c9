' Builds a one-page project cover and offers it two ways: drawn in the print preview through the
' PrintDocument events, or written to a .xls sheet with NPOI. Init connects the preview form's
' document events and export button to this instance, and Clear must undo exactly those
' subscriptions. GetProjectSettingInformationAZ stores the five cover texts, and it must be called
' before printing or exporting. PrintPage passes those texts to FirstPrint, and GetItemDictionary
' turns them into the label/value pairs that ExportExcelCover lays out with the style and drawing
' helpers below.
Imports System.Drawing.Printing
Imports System.IO
Imports WeltaNia.PubCmd
Imports WeltaNia.PubModule
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.Util
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports NPOI.SS
Imports NPOI.XSSF

Public Class FirstRportClass
    Inherits ReportCommonLib.ReportBaseClass
    ''' <summary>
    ''' These five cover texts stay empty until GetProjectSettingInformationAZ runs. Both the
    ''' printed page (PrintPage) and the Excel export (GetItemDictionary) read them.
    ''' </summary>
    Private prjName As String = String.Empty
    Private sjdw As String = String.Empty
    Private jsdw As String = String.Empty
    Private bzr As String = String.Empty
    Private shr As String = String.Empty
    ' The export button's handler, kept so that Clear removes the delegate that Init added.
    Private ReadOnly expExcelHandler As EventHandler = Sub() ExportExcelCover()

    ''' <summary>
    ''' Creates a new preview form on each call and points it back at this report. Clear removes the
    ''' same set of handlers, so any subscription added here needs a matching removal there. Always
    ''' returns True.
    ''' </summary>
    Public Function Init(ByRef docPrint As PrintDocument) As Boolean
        print = New ReportCommonLib.PreviewForm
        print.basePrint = Me
        print.docPrint = docPrint
        print.ctlPrint.Document = docPrint
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, expExcelHandler
        Return True
    End Function

    Public Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, expExcelHandler
    End Sub

    Protected Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        boldPen = New Pen(Color.Black, 1)
        ' Margins and paper size are in hundredths of an inch, so 80 is 0.8 in and 827 x 1169 is
        ' A4 (8.27 x 11.69 in). They are set again at the start of every print or preview run.
        print.docPrint.DefaultPageSettings.Margins.Right = 80
        print.docPrint.DefaultPageSettings.Margins.Left = 80
        print.docPrint.DefaultPageSettings.Margins.Top = 100
        print.docPrint.DefaultPageSettings.Margins.Bottom = 100
        print.docPrint.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 827, 1169)
        needCalcHeight = True
    End Sub

    Protected Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
    End Sub

    Protected Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim graphic As Graphics = e.Graphics
        ' The cover always takes one page: pages is fixed at 1 and e.HasMorePages stays False, so
        ' the run ends after this call.
        margin = e.MarginBounds
        print.pages = 1
        FirstPrint(prjName, sjdw, jsdw, bzr, shr, graphic)
    End Sub

    Protected Sub QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
    End Sub

    Public Function GetSelctedPath() As String
        Dim selPath As String = String.Empty
        Dim dialog As New SaveFileDialog
        ' The dialog opens in the folder that holds the current document's file.
        Dim dataPath As String = My.Computer.FileSystem.GetParentPath(m_doc.PathName)
        With dialog
            .Filter = "Excel文件(*.xls,*.xlsx)|*.xls;*.xlsx"
            .Title = "导出封面路径选择..."
            .DefaultExt = "xls"
            .InitialDirectory = dataPath
        End With
        ' Returns the dialog's FileName, and ExportExcelCover stops when this string is empty.
        If dialog.ShowDialog() <> DialogResult.None Then selPath = dialog.FileName
        Return selPath
    End Function

    Public Sub GetProjectSettingInformationAZ(ByVal prjName As String, ByVal sjdw As String, ByVal jsdw As String, ByVal bzr As String, ByVal shr As String)
        Me.prjName = prjName
        Me.sjdw = sjdw
        Me.jsdw = jsdw
        Me.bzr = bzr
        Me.shr = shr
    End Sub

    ''' <summary>
    ''' Holds six pairs in a fixed order. ExportExcelCover takes them one at a time with First and
    ''' Remove, so the order of the Add calls sets the row order on the sheet. The date uses the
    ''' current culture's long date pattern.
    ''' </summary>
    Public Function GetItemDictionary() As Dictionary(Of String, String)
        Dim itemDic As New Dictionary(Of String, String)
        Dim date2String As String = String.Empty
        date2String = DateTime.Now.ToString("D")
        itemDic.Add("工程名称：", prjName)
        itemDic.Add("设计单位：", sjdw)
        itemDic.Add("建设单位：", jsdw)
        itemDic.Add("编制人：", bzr)
        itemDic.Add("审核人：", shr)
        itemDic.Add("打印日期：", date2String)
        Return itemDic
    End Function

    Public Sub ExportExcelCover()
        Dim selPath As String = GetSelctedPath()
        If selPath.Length = 0 Then Return
        Dim fs As FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file. Opening the stream before building the
            ' workbook reports a path that cannot be opened before any layout work is done.
            fs = New FileStream(selPath, FileMode.Create, FileAccess.Write)
        Catch ex As Exception
            MsgBox("导出失败", vbOKOnly, "提示")
            Return
        End Try
        Dim workBook As IWorkbook = New HSSFWorkbook
        Dim workSheet As ISheet = workBook.CreateSheet("工程量计算书-封面")
        '纸张类型
        workSheet.PrintSetup.PaperSize = 8
        '设置不显示gridlines
        workSheet.IsPrintGridlines = False
        workSheet.DisplayGridlines = False
        SetSheetMargine(workSheet)
        Dim newRow As IRow = workSheet.CreateRow(0)
        '设置“工程量计算书Rowindex=0”行高
        newRow.Height = 6000
        '设置列宽
        workSheet.SetColumnWidth(0, 3000)
        '工程量计算书
        Dim newCell As ICell = newRow.CreateCell(0)
        ' The title is 25 pt; SetCellStyle converts this to twentieths of a point.
        SetCellStyle(workBook, HorizontalAlignment.Center, VerticalAlignment.Center, 25, newCell)
        newCell.SetCellType(CellType.String)
        newCell.SetCellValue("工程量计算书")
        Dim totalColNum As Integer = 3
        ' Cells 1 to 3 of the title row are created so that the row 0 merge covers existing cells.
        ' Column widths are in 1/256 of a character, so column 2 (20000) is the wide value column.
        For colIndex As Integer = 1 To totalColNum
            newCell = newRow.CreateCell(colIndex)
            newCell.SetCellType(CellType.String)
            Select Case colIndex
                Case 1
                    workSheet.SetColumnWidth(colIndex, 5000)
                Case 2
                    workSheet.SetColumnWidth(colIndex, 20000)
                Case 3
                    workSheet.SetColumnWidth(colIndex, 3000)
            End Select
        Next
        workSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 3))
        Dim mapInfo As Dictionary(Of String, String) = GetItemDictionary()
        ' Row 1 is a tall merged spacer, even rows 2 to 12 each take the next dictionary pair, and
        ' odd rows are blank gaps. Traced: i=2 gets the first pair, i=4 the second, and so on to
        ' i=12 with the print date. The six even rows use exactly the six pairs, so the dictionary
        ' ends empty.
        For i = 1 To 12
            newRow = workSheet.CreateRow(i)
            If i = 1 Then
                newRow.Height = 2000
                workSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 3))
            Else
                newRow.Height = 500
            End If
            ' First is read on every row, but odd rows ignore it and remove nothing, so the same
            ' pair waits for the next even row. First would throw on an empty dictionary.
            Dim itemFirst As KeyValuePair(Of String, String) = mapInfo.First
            Dim itemKey As String = itemFirst.Key
            Dim itemValue As String = itemFirst.Value
            '工程名称：XX项目
            For cellIndex = 0 To totalColNum
                newCell = newRow.CreateCell(cellIndex)
                newCell.SetCellType(CellType.String)
                newCell.SetCellValue("")
                If 0 = i Mod 2 Then
                    Select Case cellIndex
                        Case 1
                            newCell.SetCellValue(itemKey)
                            SetCellStyle(workBook, HorizontalAlignment.Right, VerticalAlignment.Center, 20, newCell)
                        Case 2
                            '画下划线
                            DrawExcelUnderLine(workSheet, newCell, itemValue, i)
                            SetCellStyle(workBook, HorizontalAlignment.Left, VerticalAlignment.Center, 20, newCell)
                            newCell.SetCellValue(itemValue)
                    End Select
                End If

            Next
            ' Removing only after an even row moves mapInfo.First on to the next pair.
            If 0 = i Mod 2 Then
                mapInfo.Remove(itemKey)
            End If
        Next
        For i = 13 To 15
            newRow = workSheet.CreateRow(i)
            newRow.Height = 500
        Next
        ' Rows 13 to 15 become one merged blank block at the foot of the cover.
        workSheet.AddMergedRegion(New CellRangeAddress(13, 15, 0, 3))
        ' Outlines columns 0 to 3 and rows 0 to 15, the whole cover, with four drawn lines instead
        ' of cell borders.
        DrawExcelBorderLine(workSheet, 0, 0, 3, 15)
        Try
            ' Finally closes the stream whether or not the write succeeds.
            workBook.Write(fs)
            MsgBox("导出成功", vbOKOnly, "提示")
        Catch ex As Exception
            MsgBox("导出失败", vbOKOnly, "提示")
        Finally
            fs.Close()
        End Try
    End Sub

    Public Sub SetSheetMargine(ByRef workSheet As ISheet)
        ' NPOI sheet margins are given in inches.
        workSheet.SetMargin(MarginType.LeftMargin, 1.15)
        workSheet.SetMargin(MarginType.TopMargin, 1.5)
        workSheet.FitToPage = False
    End Sub

    Public Sub SetCellStyle(ByVal workBook As IWorkbook, ByVal alignment As HorizontalAlignment, ByVal verAlignment As VerticalAlignment, ByVal fontHeight As Integer, ByRef cell As ICell)
        Dim cellStyle As ICellStyle = workBook.CreateCellStyle
        cellStyle.Alignment = alignment
        cellStyle.VerticalAlignment = verAlignment
        Dim font As IFont = workBook.CreateFont()
        ' IFont.FontHeight is in twentieths of a point, so 25 becomes 500 and 20 becomes 400. Each
        ' call makes a new style and font, so no two cells share a style object.
        font.FontHeight = fontHeight * 20
        font.FontName = "宋体"
        cellStyle.SetFont(font)
        cell.CellStyle = cellStyle
    End Sub

    '画excel下划线
    Public Sub DrawExcelUnderLine(ByRef workSheet As ISheet, ByRef newCell As ICell, value As String, r As Integer)
        Dim patriarch As HSSFPatriarch = workSheet.CreateDrawingPatriarch
        ' HSSF anchor offsets run 0–1023 across a column and 0–255 down a row. Going from dx 0 to
        ' 1023 in column 2 of row r, with both ends at dy 254, draws a horizontal line along the
        ' bottom of the value cell.
        Dim anchor As HSSFClientAnchor = New HSSFClientAnchor(0, 254, 1023, 254, 2, r, 2, r)
        Dim shape As HSSFSimpleShape = patriarch.CreateSimpleShape(anchor)
        shape.ShapeType = 20
        shape.LineStyle = NPOI.SS.UserModel.LineStyle.Solid
        ' Line width is in EMUs: 19050 is 1.5 pt at 12700 EMU per point.
        shape.LineWidth = 19050
        newCell.SetCellValue(value)
    End Sub

    ''' <summary>
    ''' Each side is one line anchored between corner cells. The top runs along minRow from the left
    ''' edge of minCol to the right edge of maxCol. The right side sits at dx 1023 of maxCol and
    ''' runs from minRow down to near the bottom of maxRow.
    ''' </summary>
    Public Sub DrawExcelBorderLine(ByRef workSheet As ISheet, ByVal minCol As Integer, ByVal minRow As Integer, ByVal maxCol As Integer, ByVal maxRow As Integer)
        Dim patriarch As HSSFPatriarch = workSheet.CreateDrawingPatriarch
        '上边
        DrawLine(patriarch, 0, 0, 1023, 0, minCol, minRow, maxCol, minRow)
        '右边
        DrawLine(patriarch, 1023, 0, 1023, 254, maxCol, minRow, maxCol, maxRow)
        '下边
        DrawLine(patriarch, 0, 254, 1023, 254, minCol, maxRow, maxCol, maxRow)
        '左边
        DrawLine(patriarch, 0, 0, 0, 254, minCol, minRow, minCol, maxRow)
    End Sub

    '绘制线段
    Public Sub DrawLine(ByRef patriArch As HSSFPatriarch, ByVal dx1 As Integer, ByVal dy1 As Integer, ByVal dx2 As Integer, ByVal dy2 As Integer, ByVal startCol As Integer, ByVal startRow As Integer, endCol As Integer, endRow As Integer)
        ' dx1,dy1 are offsets inside the start cell and dx2,dy2 offsets inside the end cell, so a
        ' line can start and end partway through a cell.
        Dim anchor As HSSFClientAnchor = New HSSFClientAnchor(dx1, dy1, dx2, dy2, startCol, startRow, endCol, endRow)
        Dim shape As HSSFSimpleShape = patriArch.CreateSimpleShape(anchor)
        shape.ShapeType = 20
        shape.LineStyle = NPOI.SS.UserModel.LineStyle.Solid
        shape.LineWidth = 19050
    End Sub

    Public Sub DrawExcelRectangle(ByRef workSheet As ISheet)
        Dim patriarch As HSSFPatriarch = workSheet.CreateDrawingPatriarch
        ' Spans from the top-left corner of cell (0,0) to the bottom-right of column 3, row 14,
        ' with a white fill.
        Dim anchor As HSSFClientAnchor = New HSSFClientAnchor(0, 0, 1023, 255, 0, 0, 3, 14)
        Dim shape As HSSFSimpleShape = patriarch.CreateSimpleShape(anchor)
        shape.ShapeType = 1
        shape.LineStyle = NPOI.SS.UserModel.LineStyle.Solid
        shape.LineWidth = 19050
        shape.SetFillColor(255, 255, 255)
    End Sub

End Class
