' Prints a DataTable report on A4 pages and exports the same report to an .xls workbook, building
' on ReportBaseClass. For some table names, Init first rebuilds the data from the visible rows of
' a DevExpress grid, turning each group row into one line that spans every column. Init then sets
' the page layout and attaches the print and export handlers. PrintPage makes a non-drawing pass
' that counts pages, then lays out pages from row 0 and draws only the pages listed in allowPages.
' rowsIndex, curY and needPrint carry the position between PrintPage, PrintData, PrintGrid and
' CalcDataHeight. The Excel export writes header rows, then the rows of
' ReportViewHelper.dtReportData, starting a new sheet after row 65000 and merging adjacent equal
' cells.
Imports RebarEngine
Imports NPOI.HSSF.UserModel
Imports BaseControlLib.ReportViewer
Imports NPOI.SS.Util
Imports System.IO
Imports NPOI.SS.UserModel

Public Class RebarPortClass
    Inherits ReportBaseClass
    ''' <summary>
    ''' 获取或设置报表是否定位到插入出图页.
    ''' </summary>
    ''' <value><c>true</c> if this instance is new page; otherwise, <c>false</c>.</value>
    Private IsNewPage As Boolean = False

    ''' <summary>
    ''' Guards the one-time margin and paper setup in Init and BeginPrint. Once it is True, later
    ''' calls keep the page settings as they are.
    ''' </summary>
    Dim isFirst As Boolean = False
    ''' <summary>
    ''' Receives curY after the caption, head and title are laid out, but only when IsNewPage is
    ''' set.
    ''' </summary>
    Dim y1 As Single = 0.0F
    ''' <summary>
    ''' The sheet that header and data rows are written to. ExpExcel replaces it each time it starts
    ''' a new sheet, and the header and merge helpers read it.
    ''' </summary>
    Public curSheet As HSSFSheet

    Dim NewDic As New Dictionary(Of String, List(Of String))

    Public _groupedRows As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Must be assigned before Init whenever the table name is in _listNeedReConstructTableNames,
    ''' because GetNewDateTable and GetChildRowData read the grid directly.
    ''' </summary>
    Public GridViewTable As DevExpress.XtraGrid.Views.Grid.GridView
    Public IsOverviewMode As Boolean = False
    Public IsLength As Boolean = False


    ''' <summary>
    ''' When True, a collapsed group contributes only its own merged line. When False, the children
    ''' of every group are copied whether or not the group is expanded.
    ''' </summary>
    Public IsExpaned As Boolean = False

    ''' <summary>
    ''' True while the current page's rows should be drawn. The counting pass forces it True, and
    ''' each printed page then recomputes it from allowPages.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Counts PrintPage calls in the current job. BeginPrint resets it to 0.
    ''' </summary>
    Private printed As Integer = 0

    ''' <summary>
    ''' Tables with these names are rebuilt from the grid's visible rows in Init rather than printed
    ''' as passed in.
    ''' </summary>
    Private _listNeedReConstructTableNames As New List(Of String) From {PBSName, PBHName, PDXName, PZLYLBName, PDGLBName, PGBLBName}

    Public Shadows Function Init(ByRef data As DataTable, ByRef docPrint As Printing.PrintDocument, ByVal levelnum As Integer) As Boolean
        ' Assigned before the rebuild because GetNewDateTable copies its column layout from
        ' Me.data and then replaces Me.data with the rebuilt table.
        Me.data = data
        '将原始数据表 复制内容构建成新的datatable
        If _listNeedReConstructTableNames.Contains(data.TableName) Then
            GetNewDateTable()
        End If
        MyBase.Init(data, docPrint, levelnum)
        ' Margins of 75 left and right and 100 top and bottom on 827 x 1169 paper give a
        ' MarginBounds from x 75 to 752 and from y 100 to 1069.
        If isFirst = False Then
            print.docPrint.DefaultPageSettings.Margins.Right = 75
            print.docPrint.DefaultPageSettings.Margins.Left = 75
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            print.docPrint.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 827, 1169)

            isFirst = True
        End If

        AddHandler print.docPrint.BeginPrint, New Printing.PrintEventHandler(AddressOf BeginPrint)
        AddHandler print.docPrint.EndPrint, New Printing.PrintEventHandler(AddressOf EndPrint)
        AddHandler print.docPrint.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPage)
        AddHandler print.docPrint.QueryPageSettings, New Printing.QueryPageSettingsEventHandler(AddressOf QueryPageSettings)
        AddHandler print.btnExpExcel.Click, New EventHandler(AddressOf BtnExportExcelClick)
        ' With the A4 setting this is 827 - 150 + 80 = 757. The 150 is the two 75 margins, and the
        ' 80 matches PrintPage widening the margin rectangle by 40 on each side.
        Dim WidthSum As Double = print.docPrint.DefaultPageSettings.PaperSize.Width - 150 + 80
        SetFields(WidthSum)
        Return True
    End Function


    Public Sub GetNewDateTable()
        ' Holds the handles already copied, keyed by their string form. The outer loop and the
        ' recursion into groups reach the same visible child rows, and this prevents duplicates.
        Dim rowIndxCol As New Collection
        Dim dt As New DataTable
        ' Each column is named by the source column's Caption. GetChildRowData fills cells by the
        ' grid columns' FieldName, so every grid field name must match one of these captions.
        For i As Integer = 0 To data.Columns.Count - 1
            dt.Columns.Add(data.Columns(i).Caption, data.Columns(i).DataType)
        Next
        ' The helper is created over the still-empty table. GetChildRowData uses it to mark group
        ' lines as whole-row merges, and printing and export later read those marks.
        ReportViewHelper = New ReportViewHelper(dt, GridViewTable)

        Dim rowsCount As Integer = GridViewTable.RowCount

        For i As Integer = 0 To rowsCount - 1

            ' RowCount and GetVisibleRowHandle walk visible positions, so group rows and the rows
            ' of expanded groups both appear here. Rows already copied through their group are
            ' skipped.
            GetChildRowData(dt, GridViewTable.GetVisibleRowHandle(i), rowIndxCol)
        Next

        data = dt
    End Sub

    Public Sub GetChildRowData(ByRef dt As DataTable, ByVal rowIndex As Integer, ByVal rowIndxCol As Collection)

        ' A handle seen before ends this branch, so each grid row becomes at most one DataTable
        ' row.
        If rowIndxCol.Contains(rowIndex.ToString) Then
            Return
        Else
            rowIndxCol.Add(rowIndex.ToString, rowIndex.ToString)
        End If
        Dim newRow As DataRow = dt.NewRow
        ' A data row is copied field by field. A group row becomes one all-column merged line
        ' holding the group value, followed depth-first by its children in grid order.
        Dim isGroup As Boolean = GridViewTable.IsGroupRow(rowIndex)
        ''向dt中添加一行数据
        If Not isGroup Then
            Dim dr As DataRow = CType(GridViewTable, DevExpress.XtraGrid.Views.Base.ColumnView).GetDataRow(rowIndex)
            For i As Integer = 0 To CType(GridViewTable, DevExpress.XtraGrid.Views.Base.ColumnView).Columns.Count - 1
                Dim fieldName As String = CType(GridViewTable, DevExpress.XtraGrid.Views.Base.ColumnView).Columns(i).FieldName
                newRow(fieldName) = dr(fieldName)
            Next
            dt.Rows.Add(newRow)
        Else
            ' The merge marker is set on the new row before it is added, so later readers can
            ' recognise the line through IsRowAllColumnMerge and GetRowMergeValue.
            ReportViewHelper.SetRowAllColumnMerge(newRow, GridViewTable.GetGroupRowValue(rowIndex))
            dt.Rows.Add(newRow)
            If Me.IsExpaned = True Then
                If GridViewTable.GetRowExpanded(rowIndex) = False Then
                    Return
                End If
            End If

            ' Children can themselves be group rows, so the recursion nests for grouping on
            ' several columns.
            Dim count As Integer = GridViewTable.GetChildRowCount(rowIndex)
            For n As Integer = 0 To count - 1

                Dim childrowindex As Integer = GridViewTable.GetChildRowHandle(rowIndex, n)


                GetChildRowData(dt, childrowindex, rowIndxCol)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Caches the image bytes and the index returned by workbook.AddPicture, so ExpExcel embeds one
    ''' picture for each POSITION value and reuses it for repeated rows.
    ''' </summary>
    Public Class WorkBookPicture
        Public ImageBytes As Byte() = Nothing
        Public PictureId As Integer = 0
    End Class
    ''' <summary>
    '''    起始打印过程
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Shadows Sub BeginPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs)
        ' These fonts and the pen are created for each print job and disposed in EndPrint.
        ' PrintPage and PrintGrid depend on them existing between those two events.
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 10, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        boldPen = New Pen(Color.Black, 1)

        For i As Integer = 0 To itemIdx.Length - 1
            itemIdx(i) = 0
        Next
        If isFirst = False Then
            print.docPrint.DefaultPageSettings.Margins.Right = 75
            print.docPrint.DefaultPageSettings.Margins.Left = 75
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            print.docPrint.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 827, 1169)

            isFirst = True
        End If
        ' Makes the first PrintPage call of the job run the page-counting pass before drawing
        ' anything.
        needCalcHeight = True
        '其它全局参数初始化
        thisPage = 1
        ' Starting from 0 lets PrintPage compare the count of pages emitted with allowPages.Count.
        printed = 0
    End Sub
    ''' <summary>
    ''' 打印页
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Shadows Sub PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        Dim marginRect As RectangleF = e.MarginBounds
        ' The table is drawn 40 units outside each side of MarginBounds. With 75 margins it runs
        ' from x 35 to 792.
        marginRect.X -= 40
        marginRect.Width += 80
        margin = marginRect
        measureSize.Height = margin.Height
        iCaption = fontCaption.GetHeight(gdi)
        iTitle = fontTitle.GetHeight(gdi) + 2
        iHead = fontHead.GetHeight(gdi) + 2
        iTail = fontTail.GetHeight(gdi) + 2
        iData = fontData.GetHeight(gdi)
        ' The lowest y a row may reach. CalcDataHeight tests against it, and with the default
        ' margins it is 1169 - 100 = 1069.
        iTailY = e.MarginBounds.Bottom

        '------------计算总页数------------
        If needCalcHeight Then
            print.pages = 0
            needPrint = True
            Do
                curX = margin.Left
                curY = margin.Top
                PrintCaption(gdi, False)
                PrintHead(gdi, False)
                NewPrintTitle(gdi, False)
                If IsNewPage Then
                    y1 = curY
                    IsNewPage = False
                End If
                ' PrintData resumes at rowsIndex, which it leaves on the first row that did not
                ' fit, so the next loop starts the next page at that row.
                e.HasMorePages = PrintData(e, data, False)
                '排除不足一页情况
                If e.HasMorePages = False OrElse data.Rows.Count = 0 Then
                    Exit Do
                End If
            Loop
            ' Layout restarts from row 0 for the drawing pass. The surface is cleared in case the
            ' counting pass left marks on it.
            rowsIndex = 0
            needCalcHeight = False
            needPrint = False
            e.Graphics.Clear(Color.White)
        End If

        '-----------打印指定的页---------
        Do
            curX = margin.Left
            curY = margin.Top
            ' An empty allowPages means every page is printed.
            needPrint = (allowPages.Count = 0) OrElse (allowPages.Contains(thisPage))
            PrintCaption(gdi, True)
            PrintHead(gdi, True)
            NewPrintTitle(gdi, True)
            If IsNewPage Then
                y1 = curY
                IsNewPage = False
            End If
            e.HasMorePages = PrintData(e, data, True)
            If needPrint Then
                If e.HasMorePages = False Then
                    ' The closing bottom line under the last row of the report.
                    gdi.DrawLine(boldPen, curX, curY - 1, margin.Right, curY - 1)
                End If
            End If

            thisPage += 1
            ' Stops after a page that was meant to be printed, or when the data is exhausted, so
            ' each call emits at most one printed page.
            If needPrint OrElse e.HasMorePages = False Then
                Exit Do
            End If
        Loop

        '--------结尾----------
        printed += 1
        ' When the last requested page has been emitted, the job ends even if rows remain. With an
        ' empty allowPages the counts never match, so PrintData decides.
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
        MyBase.PrintPage(sender, e)
    End Sub
    ''' <summary>
    ''' 打印表体数据.
    ''' </summary>
    ''' <returns><c>true</c>, 需要打印新页; <c>false</c>, 数据已打印完成.</returns>
    ''' <param name="e"></param>
    ''' <param name="dt">数据.</param>
    Private Function PrintData(e As System.Drawing.Printing.PrintPageEventArgs, dt As DataTable, b As Boolean) As Boolean
        ' Here b is the draw flag: False in the counting pass, True in the drawing pass.
        Dim rowFitted As Boolean = False
        For index As Integer = rowsIndex To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(index)
            Dim drNext As DataRow = Nothing
            ' The last row has no next row. PrintGrid then skips the merge comparison and draws
            ' that row's bottom line.
            If index <> dt.Rows.Count - 1 Then
                drNext = dt.Rows(index + 1)
            End If
            ' Only PrintGrid's False result, which comes from CalcDataHeight's fit test, ends a
            ' page. The row that did not fit is drawn first on the next page.
            rowFitted = PrintGrid(e.Graphics, dr, drNext, col, b)
            ' Records the current row so that a page break resumes at the row that did not fit.
            rowsIndex = index
            If rowFitted = False Then

                ' Pages are counted only in the counting pass, so the drawing pass leaves
                ' print.pages alone.
                If b = False Then
                    print.pages += 1
                End If
                Return True
            End If
        Next

        If b = False Then
            print.pages += 1
        End If

        Return False
    End Function
    Public HeightCol As New Collection
    ''' <summary>
    ''' Base row height in page units. CalcDataHeight uses it for the fit test, and PrintGrid adds
    ''' the wrapped-text extra textH to it.
    ''' </summary>
    Public HeightValue As Integer = 36
    ''' <summary>
    ''' Counts keyed by column index string. PrintGrid reads them for HjCellList columns to shift
    ''' text upward.
    ''' </summary>
    Private col As New Collection
    ''' <summary>
    ''' Column indexes whose text is shifted up by half the run length stored in col.
    ''' </summary>
    Public HjCellList As New List(Of Integer)
    Public RowsIndexCol As New Collection

    ''' <summary>
    ''' 打印单行报表数据(必须实现的函数)
    ''' </summary>
    ''' <returns><c>true</c>, 数据打印未完成,客户代码需要打印新页; <c>false</c>, 数据打印已完成,不需任何动作.</returns>
    ''' <param name="gdi">GDI.</param>
    ''' <param name="dr">Dr.</param>
    ''' <param name="col"></param>
    Private Function PrintGrid(ByRef gdi As Graphics, dr As DataRow, nextDr As DataRow, col As Collection, b As Boolean) As Boolean
        '-------计算本行高度------
        If Not CalcDataHeight(gdi, dr, True, col) Then
            Return False
            '-------没有数据要求打印,则无需动作------
        End If

        If data Is Nothing Then Return True
        Dim startX As Single = curX

        Dim nextPageCells As New Collection
        Dim nextPageColsWidth As New List(Of Double)
        Dim textH As Integer = 0
        Dim textWidth As Double = print.docPrint.DefaultPageSettings.PaperSize.Width - 150 + 80
        If Me.needPrint = True Then

            ' A white band across the full table width for the row's base height, painted only
            ' when drawing.
            rect.X = curX
            rect.Y = curY
            rect.Width = 0
            rect.Height = Me.HeightValue
            For k As Integer = 0 To fields.Length - 1
                rect.Width += fields(k).width

            Next
            If b Then
                gdi.FillRectangle(Brushes.White, rect)

            End If

            Dim textWidth2 As Integer = 0

            ' Estimates the extra height for wrapped text from the longest cell, and textH ends up
            ' as the largest such extra across all columns.
            For j As Integer = 0 To fields.Length - 1


                Dim cellText As String = dr(fields(j).className).ToString

                If Not cellText Is Nothing OrElse cellText <> "" Then
                    Dim textBytes As Byte()
                    textBytes = System.Text.Encoding.Default.GetBytes(cellText)

                    ' Width is estimated as 8 units per byte in the system default encoding, so a
                    ' character that takes two bytes counts 16. For example, 30 bytes give 240,
                    ' and in a 100-wide column that is Ceiling(2.4) = 3 lines, so textH is 3 *
                    ' iTitle.
                    Dim textWidth3 As Double = textBytes.Length * 8
                    If textWidth3 > fields(j).width Then
                        Dim textCount As Integer = Math.Ceiling(textWidth3 / fields(j).width)
                        If textCount * iTitle > textH Then
                            textH = textCount * iTitle
                        End If
                    End If
                End If
            Next

            Dim JiaoHuangFlag As Boolean = False
            ' A row marked as a whole-row merge, such as a group line from GetNewDateTable, is
            ' drawn as one text across all columns, with a line under it from margin to margin.
            Dim AllMergeFlag As Boolean = Me.ReportViewHelper.IsRowAllColumnMerge(dr)

            If AllMergeFlag = True Then
                Dim cellText As String = Me.ReportViewHelper.GetRowMergeValue(dr)
                rect.X = startX
                rect.Y = curY
                rect.Width = 0
                For k As Integer = 0 To fields.Length - 1
                    rect.Width += fields(k).width
                Next
                If b Then
                    gdi.DrawString(cellText, fontData, Brushes.Black, rect, Me.fmt)

                End If
                If b Then
                    gdi.DrawLine(Pens.Black, margin.Left, curY + HeightValue, margin.Right, curY + HeightValue)

                End If
            Else
                For j As Integer = 0 To fields.Length - 1

                    Me.fmt.FormatFlags = StringFormatFlags.LineLimit
                    Me.fmt.Alignment = StringAlignment.Center

                    Me.fmt.LineAlignment = fields(j).LineAlignment
                    rect.X = startX
                    rect.Y = curY
                    rect.Width = fields(j).width
                    rect.Height = Me.HeightValue
                    ' For HjCellList columns with a run count above 1, the text box moves up by
                    ' (count - 1) / 2 * 36. A count of 3 moves it up 36 and a count of 2 moves it
                    ' up 18, centring the text over the rows of the run.
                    If Me.HjCellList.Contains(j) Then
                        If dr(fields(j).className).ToString Is Nothing OrElse dr(fields(j).className).ToString = "" Then
                            nextPageCells.Add(j.ToString, j.ToString)
                        Else
                            If col.Contains(j.ToString) Then
                                Dim count As Integer = col(j.ToString)
                                If count > 1 Then
                                    rect.Y -= (count - 1) / 2 * 36
                                End If
                            End If
                        End If
                    End If


                    ' Every cell grows by the same textH, so all cells in a row share one height.
                    rect.Height += textH
                    nextPageColsWidth.Add(fields(j).width)
                    If Not TypeOf (dr(fields(j).className)) Is Byte() Then
                        Dim cellText As String = dr(fields(j).className).ToString

                        ' Shading starts at the first cell that contains "顶" or equals "脚".
                        ' Because JiaoHuangFlag then stays True, every later cell in the row is
                        ' shaded too.
                        If Not (JiaoHuangFlag = False AndAlso cellText.Contains("顶") = False) OrElse cellText = "脚" Then
                            If b Then
                                Using fillBrush As New SolidBrush(Color.FromArgb(192, 255, 192))
                                    gdi.FillRectangle(fillBrush, rect)
                                End Using

                            End If
                            JiaoHuangFlag = True

                        End If

                        ' In a merged column, a cell equal to the next row's cell is blanked and
                        ' gets no bottom line, so a run reads as one cell with its text on the
                        ' last row. For example, A, A, B prints blank, then A with a line, then B.
                        If Me.ReportViewHelper.IsRowMerge(Me.fields(j).dtColumn) AndAlso nextDr IsNot Nothing Then
                            Dim cellText2 As String = nextDr(fields(j).className).ToString
                            If cellText = cellText2 Then
                                cellText = ""
                            End If
                            If cellText.Length <> 0 Then
                                If b Then
                                    gdi.DrawLine(Pens.Black, rect.X, curY + HeightValue + textH, rect.X + rect.Width, curY + HeightValue + textH)

                                End If
                            End If
                        Else
                            ' A non-merged column, or the last row, always gets its bottom line.
                            If b Then
                                gdi.DrawLine(Pens.Black, rect.X, curY + HeightValue + textH, rect.X + rect.Width, curY + HeightValue + textH)

                            End If
                        End If


                        If b Then
                            gdi.DrawString(cellText, fontData, Brushes.Black, rect, Me.fmt)

                        End If

                    Else


                        ' Byte() cells are treated as images. They are decoded, scaled to the
                        ' column width by 36 units high, and drawn at the cell's top-left corner.
                        Dim myImage As Bitmap = ByteToBitmap(dr(fields(j).className))
                        Dim srcImage As Bitmap = myImage
                        ' The copy is made before the decoded bitmap is disposed, which keeps the
                        ' copy valid and releases the original.
                        myImage = New Bitmap(myImage, fields(j).width, 36)
                        srcImage.Dispose()

                        Dim imageLocation As New Point(startX, curY)
                        If b Then
                            gdi.DrawImage(myImage, imageLocation)
                        End If
                        If b Then
                            gdi.DrawLine(Pens.Black, rect.X, curY + HeightValue + textH, rect.X + rect.Width, curY + HeightValue + textH)

                        End If
                        myImage.Dispose()
                    End If

                    startX += fields(j).width
                Next
                ' Vertical separators are drawn at the right edge of each column, from just above
                ' the row to its bottom.
                Dim x0 As Single = curX
                For j As Integer = 0 To nextPageColsWidth.Count - 1

                    Dim w As Single = x0 + nextPageColsWidth(j)
                    If b Then
                        gdi.DrawLine(Pens.Black, w, curY - 1, w, curY + HeightValue + textH - 1)

                    End If
                    x0 = w
                Next
            End If
        End If

        ' The left and right outer borders use the bold pen and span the row's full height,
        ' including textH.
        If b Then
            gdi.DrawLine(boldPen, margin.Left, curY - 1, margin.Left, curY + HeightValue + textH)

        End If


        If b Then
            gdi.DrawLine(boldPen, margin.Right, curY - 1, margin.Right, curY + HeightValue + textH)

        End If


        ' The next row starts below this one's full height.
        curY += HeightValue + textH
        If Me.needPrint Then
            Dim x11 As Single = curX
            Dim x22 As Single

            For j As Integer = 0 To nextPageColsWidth.Count - 1
                x22 = CSng(x11 + nextPageColsWidth(j))
                If j = nextPageColsWidth.Count - 1 Then


                    x22 = Me.margin.Right

                End If


                x11 = x22
            Next
        End If
        ' The one-unit gap between rows is the +1 in CalcDataHeight's fit test.
        curY += 1


        Return True
    End Function


    Public Function ByteToBitmap(bytes As Byte()) As Bitmap

        Dim bytegif As Byte() = Nothing


        ' The stream is left open because Image.FromStream needs its stream for as long as the
        ' image is used.
        Dim stream As New MemoryStream(bytes)
        stream.Position = 0
        Dim bmpImage As Bitmap = CType(System.Drawing.Image.FromStream(stream), Bitmap)


        Return bmpImage
    End Function
    ''' <summary>
    ''' 计算单行高度(必须实现的函数).
    ''' </summary>
    ''' <returns><c>true</c>, 可以打印此行; <c>false</c> otherwise.</returns>
    ''' <param name="gdi">GDI.</param>
    ''' <param name="dr">Dr.</param>
    ''' <param name="b"></param>
    ''' <param name="col"></param>
    Protected Function CalcDataHeight(ByRef gdi As Graphics, dr As DataRow, ByRef b As Boolean, ByRef col As Collection, Optional isNextRow As Boolean = False) As Boolean
        ' The result starts at one data-line height and only grows as wrapping columns are
        ' measured.
        actualHeight = iData

        fmt.FormatFlags = StringFormatFlags.LineLimit
        For i As Integer = 0 To fields.Length - 1
            ' The fit test sits in the AutoWrap branch, so it runs only when at least one field
            ' wraps. With none, every row is reported as fitting.
            If Not fields(i).AutoWrap Then ' 不自动换行

            Else
                fmt.Alignment = fields(i).Alignment
                fmt.LineAlignment = fields(i).LineAlignment
                ' With b True, the first wrapping column is measured at a fixed width of 737 and
                ' the loop then stops. With b False, each wrapping column is measured at its own
                ' width.
                If b Then
                    Me.measureSize.Width = 737
                Else
                    Me.measureSize.Width = fields(i).width
                End If

                actualSize = gdi.MeasureString(dr(fields(i).className).ToString, fontData, measureSize, fmt)
                Dim mgVal As Double = 0
                If isNextRow Then
                    mgVal = HeightValue
                End If
                ' Only HeightValue, plus HeightValue more when isNextRow is set, enters this test.
                ' For example, with iTailY 1069 and curY 1040, 1040 + 36 + 1 = 1077 exceeds it, so
                ' the row does not fit.
                If curY + Me.HeightValue + 1 + mgVal > iTailY Then
                    ' A row that does not fit is still accepted when curY is still within the
                    ' caption, head and title area. A single row taller than a page then prints
                    ' instead of forcing page after page.
                    If curY <= margin.Top + iCaption + iHead + iTitle + 1 Then

                        actualHeight = actualSize.Height

                        Return True
                    Else
                        Return False
                    End If


                End If
                ' Each measured column keeps its own height for later use, while actualHeight
                ' keeps the largest.
                fields(i).actualHeight = actualSize.Height
                If actualHeight < actualSize.Height Then
                    actualHeight = actualSize.Height
                End If
                If b Then
                    Exit For
                End If
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' 打印结束(必须实现的函数).
    ''' </summary>
    ''' <param name="sender">Sender.</param>
    ''' <param name="e">E.</param>
    Protected Shadows Sub EndPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs)
        ' Resetting the row position lets a later job start at the first row. The fonts freed here
        ' are only rebuilt by BeginPrint.
        rowsIndex = 0
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        boldPen.Dispose()
    End Sub

    ''' <summary>
    ''' Left empty, so every page uses the default page settings set in Init.
    ''' </summary>
    Protected Shadows Sub QueryPageSettings(sender As Object, e As Printing.QueryPageSettingsEventArgs)
    End Sub
    ''' <summary>
    ''' 导出Excel
    ''' </summary>
    ''' <param name="sender">参数1</param>
    ''' <param name="e">参数2</param>
    Private Sub BtnExportExcelClick(sender As Object, e As EventArgs)
        Dim strPath As String = ""
        ' When Isfisrt is set, the user picks the file and a fresh workbook is made. Otherwise
        ' ExpExcel adds sheets to the existing workbook, and nothing is written here.
        If Isfisrt Then
            Dim sfd As New SaveFileDialog()

            sfd.Filter = ProjectName & "明细表Excel文件(*.xls)|*.xls"

            sfd.DefaultExt = ".xls"
            sfd.Title = "导出Excel文件"
            sfd.FileName = ProjectName

            If sfd.ShowDialog() = DialogResult.Cancel Then
                Return
            End If
            strPath = sfd.FileName
            workbook = New HSSFWorkbook
        End If
        Dim extension As String = Path.GetExtension(strPath)
        Dim is2010 As Boolean = False
        If extension.ToLower().Equals(".xlsx") Then is2010 = True
        ' Fills the workbook in memory. The file is opened and written only afterwards.
        ExpExcel()
        ' FileMode.Create overwrites an existing file. An IOException, for example when the file
        ' is locked by another program, is reported and nothing is saved.
        If Isfisrt Then
            Try
                Using fs As IO.FileStream = New IO.FileStream(strPath, IO.FileMode.Create)
                    workbook.Write(fs)
                End Using
                MsgBox("成功导出excel文件!", MsgBoxStyle.OkOnly, "")
            Catch ioEx As IO.IOException
                'open一个正在打开的文件，以排他方式，而导致一个IOException  
                MsgBox("对不起,指定文件已被其他程序打开,请先关闭已打开的此excel文件,再尝试导出文件。", MsgBoxStyle.Information, "提示")
                Return
            End Try


        End If
    End Sub


    Public Sub ExpExcel()
        ' The styles are built from this workbook, so they must be recreated whenever the workbook
        ' changes.
        GetCellStyle(workbook, headerStyle, summaryStyle, commonStyle, grayStyle)
        curSheet = CreateSheet(workbook, ProjectName)
        If fields Is Nothing Then
            Return
        End If
        Dim startRowIndex As Integer = 0
        Dim ListCellName As New List(Of String)
        ' Writes the header rows and sets startRowIndex to the first data row: 2 normally, or 3
        ' for a mixed header.
        CreateSheetTableHeader(headerStyle, startRowIndex, ListCellName)
        Dim dtReportTable As DataTable = ReportViewHelper.dtReportData
        If dtReportTable Is Nothing OrElse dtReportTable.Rows.Count = 0 Then
            Return
        End If
        Dim WorkBookPictureDic As New Dictionary(Of String, WorkBookPicture)
        Dim ptr As NPOI.HSSF.UserModel.HSSFPatriarch = curSheet.CreateDrawingPatriarch
        Dim row As HSSFRow = Nothing
        ' Starts one row before the first data row because the loop increments before use.
        Dim iRows As Integer = startRowIndex - 1
        Dim cell As HSSFCell = Nothing
        Dim cellIndex As Integer = 1

        For index As Integer = 0 To dtReportTable.Rows.Count - 1
            iRows = iRows + 1
            ' Starts a new sheet so each sheet stays within the .xls row limit. With 2 header
            ' rows, the first sheet holds data rows 2 to 65000. Its equal cells are merged before
            ' it is left. The next sheets are named ProjectName followed by 1, 2 and so on, each
            ' with its own header and drawing patriarch.
            If iRows > 65000 Then
                MergeSheetData(curSheet, startRowIndex)
                curSheet = CreateSheet(workbook, ProjectName & cellIndex)
                CreateSheetTableHeader(headerStyle, startRowIndex, ListCellName)
                ptr = curSheet.CreateDrawingPatriarch
                iRows = startRowIndex
                cellIndex = cellIndex + 1
            End If
            Dim dr As DataRow = dtReportTable.Rows(index)
            row = curSheet.CreateRow(iRows)
            Dim IsRowMerge As Boolean = (Me.ReportViewHelper.IsRowAllColumnMerge(dtReportTable.Rows(index)))
            ' A whole-row merge line fills every cell with the same text and merges them across
            ' the row. The picture and style handling below is skipped for it.
            If IsRowMerge Then
                Dim cellText As String = Me.ReportViewHelper.GetRowMergeValue(dtReportTable.Rows(index))
                For j As Integer = 0 To fields.Length - 1
                    cell = row.CreateCell(j)
                    cell.SetCellValue(cellText)
                    cell.CellStyle = commonStyle
                Next
                curSheet.AddMergedRegion(New CellRangeAddress(iRows, iRows, 0, fields.Length - 1))
                Continue For
            End If
            Dim tips As Integer = 0
            For j As Integer = 0 To fields.Length - 1
                cell = row.CreateCell(j)

                cell.CellStyle = commonStyle
                Dim cellText As String = dr(fields(j).className).ToString()

                If TypeOf (dr(fields(j).className)) Is Byte() Then
                    cellText = ""

                    Dim bytPic As Byte() = Nothing
                    Dim pictureIdx As Integer = 0
                    ' Pictures are cached by the row's POSITION value, so the table must have a
                    ' POSITION column. Rows sharing a position reuse one embedded image.
                    If WorkBookPictureDic.ContainsKey(dr("POSITION")) Then
                        bytPic = WorkBookPictureDic(dr("POSITION")).ImageBytes
                        pictureIdx = WorkBookPictureDic(dr("POSITION")).PictureId
                    Else
                        bytPic = dr(fields(j).className)
                        pictureIdx = workbook.AddPicture(bytPic, NPOI.SS.UserModel.PictureType.PNG)

                        Dim newWorkbookPicture As New WorkBookPicture
                        newWorkbookPicture.ImageBytes = bytPic
                        newWorkbookPicture.PictureId = pictureIdx
                        WorkBookPictureDic.Add(dr("POSITION"), newWorkbookPicture)
                    End If
                    Dim anchor As NPOI.HSSF.UserModel.HSSFClientAnchor

                    ' Anchors the picture from offset (70, 10) inside cell j of this row to the
                    ' top-left of the next cell diagonally.
                    anchor = New NPOI.HSSF.UserModel.HSSFClientAnchor(70, 10, 0, 0, j, iRows, j + 1, iRows + 1)
                    ptr.CreatePicture(anchor, pictureIdx)

                End If


                ' Cells containing "合计：" are skipped, so they remain blank with commonStyle.
                If cellText.Contains("合计：") Then
                    Continue For
                End If
                '判断是否是合计行
                If cellText.Contains("顶") OrElse tips = 1 Then
                    tips = 1
                    cell.CellStyle = summaryStyle
                ElseIf cellText.Contains("脚") OrElse tips = 2 Then
                    tips = 2
                    cell.CellStyle = grayStyle

                End If

                cell.SetCellValue(cellText)
                ListCellName.Add(cellText)

            Next
        Next
        ' Merges the last, or only, sheet. Earlier sheets were merged when the split happened.
        MergeSheetData(curSheet, startRowIndex)
    End Sub

    ''' <summary>
    ''' 创建sheet
    ''' </summary>
    ''' <param name="workbook"></param>
    ''' <param name="sheetName"></param>
    ''' <returns></returns>
    Private Function CreateSheet(workbook As HSSFWorkbook, sheetName As String) As HSSFSheet
        Dim sheet As HSSFSheet = workbook.CreateSheet(sheetName)
        Return sheet
    End Function
    ''' <summary>
    ''' 创建sheet表头
    ''' </summary>
    ''' <param name="headerStyle">表头样式</param>
    ''' <param name="listCellNames">单元名称集合</param>
    Private Sub CreateSheetTableHeader(headerStyle As ICellStyle, ByRef rowsIndex As Integer, ByRef listCellNames As List(Of String))
        ' rowsIndex returns the number of header rows, which is also the first data row index.
        ' listCellNames is replaced with a new list.
        listCellNames = New List(Of String)
        ' Two header rows: the project name, then the captions. A mixed header adds a third row
        ' for child captions.
        rowsIndex = 2
        If Me.ReportViewHelper.IsMixHeader = True Then
            rowsIndex = 3
        End If

        Dim rows As HSSFRow = Nothing
        Dim cell As HSSFCell = Nothing
        For i As Integer = 0 To rowsIndex - 1
            rows = curSheet.CreateRow(i)
            If i = 0 Then   '第一行列新
                For j = 0 To fields.Length - 1
                    Dim caption As String = fields(j).PrentTitle
                    cell = rows.CreateCell(j)
                    cell.SetCellValue(ProjectName)
                    cell.CellStyle = headerStyle
                    ' Column width is in 1/256 of a character. For example, a percent width of 0.1
                    ' gives 0.1 * 256 * 200 = 5120, or 20 characters.
                    Dim width As Integer = Me.ReportViewHelper.GetColumnPercentWidth(fields(j).dtColumn) * 256 * 200
                    curSheet.SetColumnWidth(j, width)
                Next
                ' With a single column there is nothing to merge across, and a one-cell merged
                ' region is not added.
                If fields.Length = 1 Then
                    Continue For
                End If

                curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, fields.Length - 1))
            ElseIf i = 1 Then

                For j As Integer = 0 To fields.Length - 1
                    cell = rows.CreateCell(j)

                    ' Row 1 shows the parent caption when there is one, and otherwise the field's
                    ' own title.
                    Dim caption As String = Me.ReportViewHelper.GetParentColumnCaption(Me.ReportViewHelper.ListVisibleColumns(j))
                    If caption.Length = 0 Then
                        caption = fields(j).PrentTitle

                    End If
                    cell.SetCellValue(caption)
                    listCellNames.Add(caption)
                    cell.CellStyle = headerStyle
                Next

            ElseIf i = 2 Then


                For j As Integer = 0 To fields.Length - 1
                    cell = rows.CreateCell(j)
                    Dim caption As String = Me.ReportViewHelper.GetParentColumnCaption(Me.ReportViewHelper.ListVisibleColumns(j))
                    ' The parent caption is removed only when the caption starts with it. For
                    ' example, parent "AB" and caption "ABC" give "C".
                    Dim cellName As String = Me.ReportViewHelper.ListVisibleColumns(j).Caption
                    If caption.Length > 0 AndAlso cellName.StartsWith(caption, StringComparison.Ordinal) Then
                        cellName = cellName.Substring(caption.Length)
                    End If
                    cell.SetCellValue(cellName)
                    listCellNames.Add(cellName)
                    cell.CellStyle = headerStyle
                Next


            End If
        Next

        ' Merges the mixed-header cells. This has to come after all header rows exist, because it
        ' reads cells in rows 1 and 2.
        MergetSheetTitle(curSheet)

        ' Freezes the header rows so they stay visible while scrolling.
        curSheet.CreateFreezePane(0, rowsIndex)

    End Sub
    ''' <summary>
    ''' 合并sheet表头数据
    ''' </summary>
    ''' <param name="curSheet">工作表</param>
    Private Sub MergetSheetTitle(curSheet As HSSFSheet)

        ' Only a three-row mixed header has rows 1 and 2 to merge.
        If Me.ReportViewHelper.IsMixHeader <> True Then
            Return
        End If
        Dim FirstRowsIndex As Integer = 1
        Dim ListRows As New List(Of Integer)
        Dim ListCells As New List(Of Integer)
        Dim ListCellName As New List(Of String)
        Dim NumRow As Integer = -1

        ' First pass, vertical: a column whose row-1 and row-2 texts are equal has those two cells
        ' merged into one. The column widths are also reset here from the visible grid columns.
        For iCell As Integer = 0 To fields.Length - 1
            Dim width As Integer = Me.ReportViewHelper.GetColumnPercentWidth(ReportViewHelper.ListVisibleColumns(iCell)) * 256 * 200
            curSheet.SetColumnWidth(iCell, width)
            Dim cellText As String = fields(iCell).PrentTitle

            ' Row 1 opens a run when its text equals row 2's text. Row 2 then closes any open run
            ' as a merge from the run's start down to row 2.
            For iRows As Integer = FirstRowsIndex To 2
                Dim row As NPOI.SS.UserModel.IRow = curSheet.GetRow(iRows)
                Dim nextRow As NPOI.SS.UserModel.IRow = curSheet.GetRow(iRows + 1)
                If iRows = 2 Then

                    If ListRows.Count = 0 Then
                        Continue For
                    End If
                    curSheet.AddMergedRegion(New CellRangeAddress(ListRows(0), iRows, iCell, iCell))
                    ListRows.Clear()
                    Continue For
                End If
                If row.GetCell(iCell) Is Nothing Then
                    If ListRows.Count > 0 Then
                        curSheet.AddMergedRegion(New CellRangeAddress(ListRows(0), iRows - 1, iCell, iCell))
                    End If

                    ListRows.Clear()

                    Continue For
                Else
                    Dim cellval As String = row.GetCell(iCell).StringCellValue

                    Dim cellvalNext As String = nextRow.GetCell(iCell).StringCellValue

                    If cellval = cellvalNext Then
                        If ListRows.Count = 0 Then
                            ListRows.Add(iRows)
                        End If
                    ElseIf cellval <> cellvalNext AndAlso ListRows.Count > 0 Then
                        curSheet.AddMergedRegion(New CellRangeAddress(ListRows(0), iRows, iCell, iCell))
                        ListRows.Clear()
                    End If

                    If iRows = 2 AndAlso ListRows.Count > 0 Then
                        curSheet.AddMergedRegion(New CellRangeAddress(ListRows(0), iRows, iCell, iCell))
                        ListRows.Clear()
                    End If

                End If

            Next

        Next

        ' Second pass, horizontal: within rows 1 and 2, adjacent cells with the same non-empty
        ' text and the same parent caption are merged. A run closes when the text changes, when
        ' the parent caption changes, or at the last column.
        For iRows As Integer = FirstRowsIndex To 2
            Dim row As NPOI.SS.UserModel.IRow = curSheet.GetRow(iRows)


            For iCell As Integer = 0 To fields.Length - 1

                Dim cell As ICell = row.GetCell(iCell)
                Dim cellNext As ICell = row.GetCell(iCell + 1)
                If iCell = fields.Length - 1 Then

                    If ListCells.Count = 0 Then
                        Continue For
                    End If
                    curSheet.AddMergedRegion(New CellRangeAddress(iRows, iRows, ListCells(0), iCell))
                    ListCells.Clear()
                    Continue For
                Else
                    Dim parentColumnCaption As String = Me.ReportViewHelper.GetParentColumnCaption(Me.ReportViewHelper.ListVisibleColumns(iCell))
                    Dim parentColumnCaptionNext As String = Me.ReportViewHelper.GetParentColumnCaption(Me.ReportViewHelper.ListVisibleColumns(iCell + 1))
                    Dim cellval As String = cell.StringCellValue.ToString

                    Dim cellvalNext As String = cellNext.StringCellValue.ToString
                    ' Pairs with an empty text neither open nor close a run.
                    If cellval.Length <> 0 AndAlso cellvalNext.Length <> 0 Then
                        If parentColumnCaption = parentColumnCaptionNext Then
                            If cellval = cellvalNext Then
                                ListCells.Add(iCell)
                            ElseIf ListCells.Count > 0 Then
                                curSheet.AddMergedRegion(New CellRangeAddress(iRows, iRows, ListCells(0), iCell))
                                ListCells.Clear()
                            End If

                        Else
                            If ListCells.Count = 0 Then
                                Continue For
                            End If
                            curSheet.AddMergedRegion(New CellRangeAddress(iRows, iRows, ListCells(0), iCell))
                            ListCells.Clear()
                        End If
                    End If
                End If

            Next
        Next

    End Sub
    ''' <summary>
    ''' 合并同行中相同数据的单元
    ''' </summary>
    ''' <param name="curSheet">工作表</param>
    ''' <param name="rowsIndex">起始行</param>
    Private Sub MergeSheetData(curSheet As HSSFSheet, rowsIndex As Integer)
        ' Shared by every column and cleared whenever a run closes. It holds the first row of the
        ' current run of equal values.
        Dim ListCells As New List(Of Integer)
        ' Only columns flagged by IsRowMerge are merged vertically.
        For j As Integer = 0 To fields.Length - 1
            Dim isMerge As Boolean = Me.ReportViewHelper.IsRowMerge(fields(j).dtColumn)
            If isMerge = False Then
                Continue For
            End If
            Dim dicCellText As New Dictionary(Of String, Integer)
            ' Compares each row with the next. For example, rows 2, 3 and 4 holding A, A and B
            ' open a run at 2 and close it at 3, giving a merge of rows 2 to 3.
            For i As Integer = rowsIndex To curSheet.LastRowNum - 1
                Dim row As NPOI.SS.UserModel.IRow = curSheet.GetRow(i)
                Dim nextRow As NPOI.SS.UserModel.IRow = curSheet.GetRow(i + 1)
                ' A row with no cell in this column ends any run just above it.
                If row.GetCell(j) Is Nothing Then
                    If ListCells.Count > 0 Then
                        curSheet.AddMergedRegion(New CellRangeAddress(ListCells(0), i - 1, j, j))
                    End If

                    ListCells.Clear()
                    Continue For
                Else
                    ' If the next row lacks the cell, the run ends at this row.
                    If nextRow.GetCell(j) Is Nothing Then
                        If ListCells.Count > 0 Then
                            curSheet.AddMergedRegion(New CellRangeAddress(ListCells(0), i, j, j))
                        End If
                        ListCells.Clear()
                        Continue For
                    Else
                        Dim cellval As String = row.GetCell(j).StringCellValue

                        Dim cellvalNext As String = nextRow.GetCell(j).StringCellValue

                        ' Cells are compared as strings, which works because ExpExcel writes every
                        ' data cell with a string value.
                        If cellval = cellvalNext Then
                            If ListCells.Count = 0 Then
                                ListCells.Add(i)
                            End If
                        ElseIf cellval <> cellvalNext AndAlso ListCells.Count > 0 Then
                            curSheet.AddMergedRegion(New CellRangeAddress(ListCells(0), i, j, j))
                            ListCells.Clear()
                        End If

                        ' A run still open at the second-to-last row extends to the sheet's last
                        ' row, which the loop never visits as its current row.
                        If i = curSheet.LastRowNum - 1 AndAlso ListCells.Count > 0 Then
                            curSheet.AddMergedRegion(New CellRangeAddress(ListCells(0), curSheet.LastRowNum, j, j))
                            ListCells.Clear()
                        End If
                    End If

                End If
            Next
        Next

    End Sub
End Class
