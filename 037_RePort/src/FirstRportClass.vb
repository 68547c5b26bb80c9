' Builds a meeting-minutes cover, both as a one-page print and as an Excel sheet. Init creates the
' preview form and routes the print document's events and the form's export button to this class;
' Clear later detaches those same handlers. When printing starts, BeginPrint sets the margins and
' paper size and sets needCalcHeight; PrintPage then hands drawing to the base class's FirstPrint.
' The export button runs ExportExcelCover, which asks for a path, lays out rows filled from
' GetItemDictionary, styles cells through SetCellStyle, draws underlines and a frame as line
' shapes, and writes the workbook.
Imports System.Drawing.Printing
Imports RevitLib.RevitAPI
Imports System.Windows.Forms.VisualStyles
Imports Autodesk.Revit.UI
Imports ReportCommonLib

Public Class FirstRportClass
    Inherits ReportBaseClass

    ''' <summary>
    ''' Every path returns True, and docPrint is only read and stored, never reassigned. The
    ''' handlers are attached to the same docPrint that the new form holds, so later print calls on
    ''' it reach this class.
    ''' </summary>
    Public Function Init(ByRef docPrint As PrintDocument) As Boolean

        print = New PreviewForm
        print.basePrint = Me
        print.docPrint = docPrint
        print.ctlPrint.Document = docPrint

        AddHandler print.docPrint.BeginPrint, New PrintEventHandler(AddressOf BeginPrint)
        AddHandler print.docPrint.EndPrint, New PrintEventHandler(AddressOf EndPrint)
        AddHandler print.docPrint.PrintPage, New PrintPageEventHandler(AddressOf PrintPage)
        AddHandler print.docPrint.QueryPageSettings, New QueryPageSettingsEventHandler(AddressOf Me.QueryPageSettings)
        AddHandler print.btnExpExcel.Click, AddressOf ExportExcelCoverClick

        Return True

    End Function


    Public Sub Clear()
        ' Each RemoveHandler builds a new delegate, which VB matches to the one added in Init by
        ' target and method. Clear reads print, so it must run after Init has created the form.
        RemoveHandler print.docPrint.BeginPrint, New PrintEventHandler(AddressOf BeginPrint)
        RemoveHandler print.docPrint.EndPrint, New PrintEventHandler(AddressOf EndPrint)
        RemoveHandler print.docPrint.PrintPage, New PrintPageEventHandler(AddressOf PrintPage)
        RemoveHandler print.docPrint.QueryPageSettings, New QueryPageSettingsEventHandler(AddressOf Me.QueryPageSettings)
        RemoveHandler print.btnExpExcel.Click, AddressOf ExportExcelCoverClick

    End Sub


    Protected Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        boldPen = New Pen(Color.Black, 1)
        ' PrintDocument margins are in hundredths of an inch, so the sides get 0.8 in and the top
        ' and bottom 1 in.
        print.docPrint.DefaultPageSettings.Margins.Right = 80
        print.docPrint.DefaultPageSettings.Margins.Left = 80
        print.docPrint.DefaultPageSettings.Margins.Top = 100
        print.docPrint.DefaultPageSettings.Margins.Bottom = 100

        ' PaperSize also uses hundredths of an inch, so 827 x 1169 gives an 8.27 in by 11.69 in
        ' portrait page for this print job.
        print.docPrint.DefaultPageSettings.PaperSize = New PaperSize("KSub1", 827, 1169)
        needCalcHeight = True
    End Sub

    Protected Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)

    End Sub


#Region "Print Fuction"

    Protected Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        ' MarginBounds already reflects the margins set in BeginPrint and is stored for
        ' FirstPrint. HasMorePages is left False, so each job ends after this single page.
        margin = e.MarginBounds
        print.pages = 1
        MyBase.FirstPrint("", "", "", "", "", g)
    End Sub


    Protected Sub QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
    End Sub

#End Region


    Public Function GetSelctedPath() As String
        '选中目录
        Dim selectedPath As String = String.Empty
        Dim filedialog As New System.Windows.Forms.SaveFileDialog
        ' The dialog opens in the folder that contains the file at PubModule.m_doc.PathName.
        Dim sPath As String = My.Computer.FileSystem.GetParentPath(PubModule.m_doc.PathName)
        With filedialog
            .Filter = "Excel Files(*.xls;*.xlsx)|*.xls;*.xlsx"
            .Title = "保存Excel文件"
            .DefaultExt = ".xls"
            .InitialDirectory = sPath
        End With
        Dim btnResult As DialogResult = filedialog.ShowDialog()
        If btnResult <> DialogResult.None Then
            ' An empty return is what makes ExportExcelCover stop without creating a file.
            selectedPath = filedialog.FileName
        End If
        Return selectedPath
    End Function


    ''' <summary>
    ''' ExportExcelCover reads this dictionary by taking First and removing it, so it places the six
    ''' entries in the order they come out of the dictionary.
    ''' </summary>
    Public Function GetItemDictionary() As Dictionary(Of String, String)
        Dim sProjectName, sProjectNum, sJwZM, sJwZBR, sSYR, sDate As String
        Dim itemDic As New Dictionary(Of String, String)
        sProjectName = String.Empty
        sProjectNum = String.Empty
        sJwZM = String.Empty
        sJwZBR = String.Empty
        sSYR = String.Empty
        sDate = String.Empty
        GetProjectSettingInformation(sProjectName, sProjectNum, sJwZM, sJwZBR, sSYR)
        ' Today's date as a four-digit year, then month and day, joined by hyphens.
        sDate = DateTime.Now.ToString("yyyy-MM-dd")
        itemDic.Add("工程名称", sProjectName)
        itemDic.Add("工程编号", sProjectNum)
        itemDic.Add("技术主管", sJwZM)
        itemDic.Add("质量总监", sJwZBR)
        itemDic.Add("审议人", sSYR)
        itemDic.Add("日期", sDate)
        Return itemDic
    End Function

    Private Sub ExportExcelCoverClick(ByVal sender As Object, ByVal e As EventArgs)
        ExportExcelCover()
    End Sub

    Sub ExportExcelCover()

        Dim selectPath As String = GetSelctedPath()
        ' Returning here means no file stream is opened and nothing on disk changes.
        If selectPath.Length = 0 Then Return
        Dim fs As System.IO.FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file of the same name. If the file cannot be
            ' opened, for example while another program holds it, the user gets a message and
            ' nothing is written.
            fs = New System.IO.FileStream(selectPath, IO.FileMode.Create, IO.FileAccess.Write)
        Catch ex As Exception
            MsgBox("导出失败,请检查是否在打开相同名称的文件", , "成功")
            Return
        End Try

        Dim workBook As NPOI.SS.UserModel.IWorkbook = New NPOI.XSSF.UserModel.XSSFWorkbook
        Dim workSheet As NPOI.SS.UserModel.ISheet
        '创建工作表
        workSheet = workBook.CreateSheet("会议纪要")
        workSheet.PrintSetup.PaperSize = 8
        workSheet.IsPrintGridlines = False  '设置打印不显示网格线
        workSheet.DisplayGridlines = False   '设置excel中不显示网格线

        SetSheetMargine(workSheet)


        Dim row = workSheet.CreateRow(0)
        ' NPOI row heights are in twips (1/20 point), so this title row is 300 pt tall. Column
        ' widths are in 1/256 of a character width.
        row.Height = 6000
        workSheet.SetColumnWidth(0, 3000)

        Dim newCell = row.CreateCell(0)
        SetCellStyle(workBook, NPOI.SS.UserModel.HorizontalAlignment.Center, NPOI.SS.UserModel.VerticalAlignment.Center, 25, newCell)
        newCell.SetCellType(NPOI.SS.UserModel.CellType.String)
        newCell.SetCellValue("（集团公司）会议纪要")

        ' Cells 1–3 are created so the merged title covers real cells. Their widths, 5000, 20000
        ' and 3000, plus 3000 for column 0, set the layout for every row.
        For c = 1 To 3

            Dim cell = row.CreateCell(c)
            cell.SetCellType(NPOI.SS.UserModel.CellType.String)
            Select Case c
                Case 1
                    workSheet.SetColumnWidth(c, 5000)
                Case 2
                    workSheet.SetColumnWidth(c, 20000)
                Case 3
                    workSheet.SetColumnWidth(c, 3000)
            End Select
        Next
        '合并区域单元格
        workSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 3))
        Dim itemDic = GetItemDictionary()
        Dim item As KeyValuePair(Of String, String)
        '插入12行数据
        For rr = 1 To 12
            Dim rrow = workSheet.CreateRow(rr)
            If rr = 1 Then
                rrow.Height = 2000
                workSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(1, 1, 0, 3))
            Else
                rrow.Height = 500
            End If
            ' The same entry is fetched again on each odd row, because it is removed only after an
            ' even row. So row 2 gets the first entry and row 12 the sixth, which empties the
            ' dictionary exactly. With fewer than six entries, First would throw on the empty
            ' dictionary.
            item = itemDic.First
            For c = 0 To 3

                Dim cell = rrow.CreateCell(c)
                cell.SetCellType(NPOI.SS.UserModel.CellType.String)
                cell.SetCellValue("")
                If rr Mod 2 = 0 Then
                    Select Case c
                        Case 1
                            cell.SetCellValue(item.Key)
                            '直接设置单元格，因为指针不是一个地址，而单元格样式是地址
                            SetCellStyle(workBook, NPOI.SS.UserModel.HorizontalAlignment.Right, NPOI.SS.UserModel.VerticalAlignment.Center, 20, cell)
                        Case 2
                            ' The label goes in column 1, and the value goes in column 2 with a
                            ' line drawn under it.
                            DrawExcelUnderLine(workSheet, cell, item.Value, rr)
                            SetCellStyle(workBook, NPOI.SS.UserModel.HorizontalAlignment.Left, NPOI.SS.UserModel.VerticalAlignment.Center, 20, cell)
                            cell.SetCellValue(item.Value)
                    End Select

                End If

            Next
            If rr Mod 2 = 0 Then
                itemDic.Remove(item.Key)
            End If

        Next

        ' Rows 13–15 are created empty and merged into one block below the fields.
        For rr = 13 To 15
            Dim rrow = workSheet.CreateRow(rr)
            rrow.Height = 500
        Next
        workSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(13, 15, 0, 3))
        ' The frame spans columns 0–3 and rows 0–15, so it encloses the title, the fields and the
        ' bottom block.
        DrawExcelBorderLine(workSheet, 0, 0, 3, 15)
        Try
            workBook.Write(fs)
            MsgBox("导出成功", , "成功")
        Catch ex As Exception
            MsgBox("导出失败,请检查是否在打开相同名称的文件", , "成功")
        Finally
            ' The stream is closed whether or not Write succeeded, so the file is released in both
            ' cases.
            fs.Close()
        End Try
    End Sub

    Sub SetSheetMargine(ByRef workSheet As NPOI.SS.UserModel.ISheet)
        ' NPOI sheet margins are in inches.
        workSheet.SetMargin(NPOI.SS.UserModel.MarginType.LeftMargin, 1.15) '设置左边距
        workSheet.SetMargin(NPOI.SS.UserModel.MarginType.TopMargin, 1.5) '设置上边距
        workSheet.FitToPage = False  '不设置自适应打印
    End Sub

    Sub SetCellStyle(workBook As NPOI.SS.UserModel.IWorkbook, alignment As NPOI.SS.UserModel.HorizontalAlignment, verAlignment As NPOI.SS.UserModel.VerticalAlignment, fontHeight As Integer, ByRef cell As NPOI.SS.UserModel.ICell)
        ' A new style and font are created on every call, so each cell gets its own style, and
        ' changing one cell's style does not affect the others.
        Dim newCellStyle As NPOI.SS.UserModel.ICellStyle = workBook.CreateCellStyle
        newCellStyle.Alignment = alignment
        newCellStyle.VerticalAlignment = verAlignment
        Dim myFont As NPOI.SS.UserModel.IFont = workBook.CreateFont
        ' NPOI FontHeight is in twips, so 25 becomes 500 and 20 becomes 400.
        myFont.FontHeight = fontHeight * 20 'fontHeight 设置
        myFont.FontName = "宋体"
        newCellStyle.SetFont(myFont)
        cell.CellStyle = newCellStyle
    End Sub


    Sub DrawExcelUnderLine(ByRef workSheet As NPOI.SS.UserModel.ISheet, ByRef newCell As NPOI.SS.UserModel.ICell, value As String, r As Integer)
        Dim patriArch As NPOI.XSSF.UserModel.XSSFDrawing = workSheet.CreateDrawingPatriarch
        ' Both ends sit at row r+1 with zero offsets, from the start of column 2 to the start of
        ' column 3. The line therefore runs along the bottom edge of row r under column 2 only.
        ' For r = 4 it runs from (col 2, row 5) to (col 3, row 5).
        Dim clientAnchor As NPOI.XSSF.UserModel.XSSFClientAnchor = New NPOI.XSSF.UserModel.XSSFClientAnchor(0, 0, 0, 0, 2, r + 1, 3, r + 1)
        Dim shape As NPOI.XSSF.UserModel.XSSFSimpleShape = patriArch.CreateSimpleShape(clientAnchor)
        shape.ShapeType = 20
        shape.LineStyle = NPOI.SS.UserModel.LineStyle.Solid
        ' Line width is in EMUs at 12700 per point, so 1.5 pt becomes 19050.
        shape.LineWidth = 1.5 * 12700
        newCell.SetCellValue(value)
    End Sub

    Sub DrawExcelBorderLine(ByRef workSheet As NPOI.SS.UserModel.ISheet, minCol As Integer, minRow As Integer, maxCol As Integer, maxRow As Integer)
        Dim patriArch As NPOI.XSSF.UserModel.XSSFDrawing = workSheet.CreateDrawingPatriarch

        ' Anchors with zero offsets sit on cell top-left corners, so max+1 is needed to reach the
        ' outer edges. For (0, 0, 3, 15) the sides run: top (0,0)-(4,0), right (4,0)-(4,16),
        ' bottom (0,16)-(4,16) and left (0,0)-(0,16).
        DrawLine(patriArch, 0, 0, 0, 0, minCol, minRow, maxCol + 1, minRow)  '上边
        DrawLine(patriArch, 0, 0, 0, 0, maxCol + 1, minRow, maxCol + 1, maxRow + 1) '右边
        DrawLine(patriArch, 0, 0, 0, 0, minCol, maxRow + 1, maxCol + 1, maxRow + 1) '下边
        DrawLine(patriArch, 0, 0, 0, 0, minCol, minRow, minCol, maxRow + 1)  '左边

    End Sub


    ''' <summary>
    ''' The line runs from the top-left corner of (startCol, startRow), shifted by dx1/dy1, to that
    ''' of (endCol, endRow), shifted by dx2/dy2. Its shape type and width match the underline in
    ''' DrawExcelUnderLine.
    ''' </summary>
    Sub DrawLine(ByRef patriArch As NPOI.XSSF.UserModel.XSSFDrawing, dx1 As Integer, dy1 As Integer, dx2 As Integer, dy2 As Integer, startCol As Integer, startRow As Integer, endCol As Integer, endRow As Integer)
        '设置定位锚点 dx1 x偏移量1 dy1 y偏移量2 dx2 dy2 col row 从0开始
        Dim clientAnchor As NPOI.XSSF.UserModel.XSSFClientAnchor = New NPOI.XSSF.UserModel.XSSFClientAnchor(dx1, dy1, dx2, dy2, startCol, startRow, endCol, endRow)
        '创建shape
        Dim shape As NPOI.XSSF.UserModel.XSSFSimpleShape = patriArch.CreateSimpleShape(clientAnchor)
        '设置形状类型
        shape.ShapeType = 20
        '设置形状样式
        shape.LineStyle = NPOI.SS.UserModel.LineStyle.Solid
        '设置宽度
        shape.LineWidth = 1.5 * 12700
    End Sub

    '绘制矩形
    Sub DrawExcelRectangle(ByRef workSheet As NPOI.SS.UserModel.ISheet)
        ' The rectangle starts at cell (0,0) and ends inside cell (3,14) at offsets 1023 and 255.
        ' It gets a white fill given as RGB components.
        Dim patriArch As NPOI.XSSF.UserModel.XSSFDrawing = workSheet.CreateDrawingPatriarch()
        '设置定位锚点 dx1 x偏移量1 dy1 y偏移量2 dx2 dy2 col row
        Dim clientAnchor As NPOI.XSSF.UserModel.XSSFClientAnchor = New NPOI.XSSF.UserModel.XSSFClientAnchor(0, 0, 1023, 255, 0, 0, 3, 14)
        '创建shape
        Dim shape As NPOI.XSSF.UserModel.XSSFSimpleShape = patriArch.CreateSimpleShape(clientAnchor)
        '设置形状类型，矩形
        shape.ShapeType = 1
        '设置形状样式：实线
        shape.LineStyle = NPOI.SS.UserModel.LineStyle.Solid
        '设置宽度
        shape.LineWidth = 1.5 * 12700
        '设置颜色
        shape.SetFillColor(255, 255, 255)
    End Sub


End Class
