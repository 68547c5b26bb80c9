' Prints and exports to Excel a five-column summary of door, window and opening items held in a
' TreeListView. Init attaches the print-document events and the export button, and Clear removes
' them. BeginPrint creates the fonts and resets a shared tree cursor (curItem plus the per-level
' itemIdx). Each PrintPage draws the caption, the head and the column titles, then PrintData walks
' the tree depth-first and draws rows until one does not fit; the cursor keeps its place for the
' next page. ExpExcel runs the same depth-first walk over the same cursor to fill an NPOI HSSF
' workbook.
Imports System.IO

''' <summary>
''' 门窗洞口汇总表
''' </summary>
Public Class MCDReport
    Inherits ReportBaseClass
    ''' <summary>
    ''' Margins and A4 paper are forced only on this instance's first BeginPrint, so later print
    ''' runs keep whatever page settings are in effect by then.
    ''' </summary>
    Dim isfirst As Boolean = False
    ''' <summary>
    ''' Set for each page laid out in PrintPage; the row printers read it to decide between drawing
    ''' and only advancing curY.
    ''' </summary>
    Dim needPrint As Boolean
    ''' <summary>
    ''' Counts PrintPage events that emitted a page in this print run, compared against
    ''' allowPages.Count to stop early.
    ''' </summary>
    Private printed As Integer = 0

    ''' <summary>
    ''' Returns False without calling the base Init or attaching any handler when the tree has no
    ''' items. Each successful call adds one handler per event, so it should be paired with Clear.
    ''' </summary>
    Public Overloads Function Init(ByRef data As TreeListView, ByRef docPrint As System.Drawing.Printing.PrintDocument, ByVal levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then
            Return False
        End If
        MyBase.Init(data, docPrint, levelnum)
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

        '设置字段 
        SetFields()
        Return True
    End Function
    Public Overloads Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub
    '--------------------------- 初始化数据 ---------------------------

    Private Sub SetFields()
        ' ReDim with upper bound 4 gives five columns, indices 0 to 4; PrintPage later overwrites
        ' the width of column 4.
        ReDim fields(4)
        fields(0) = New PrintField
        fields(0).title = "序号"
        fields(0).width = 40
        fields(0).AutoWrap = True

        fields(1) = New PrintField
        fields(1).title = "构件名称/楼层"
        fields(1).width = 200
        fields(1).AutoWrap = True

        fields(2) = New PrintField
        fields(2).title = "尺寸描述"
        fields(2).width = 200
        fields(2).AutoWrap = True

        fields(3) = New PrintField
        fields(3).title = "数量"
        fields(3).width = 100
        fields(3).AutoWrap = True

        fields(4) = New PrintField
        fields(4).title = "面积"
        fields(4).width = 150
        fields(4).AutoWrap = True

    End Sub

    '--------------------------- 打印过程 ---------------------------

    ' 开始打印
    Protected Overloads Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        ' 初始化字体
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)
        ' The fonts and pen are created anew for every print run, and EndPrint disposes them when
        ' that run ends.
        boldPen = New Pen(Color.Black, 1)

        ' 初始化当前项
        curItem = data.Items(0)
        ' The cursor restarts at the first top-level item, so a preview followed by a print both
        ' start from the top. itemIdx stores the current node's index within its parent, one slot
        ' per level.
        itemIdx(curItem.Level) = 0

        If Not isfirst Then
            print.docPrint.DefaultPageSettings.Margins.Right = 80
            print.docPrint.DefaultPageSettings.Margins.Left = 80
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            ' PaperSize dimensions are in hundredths of an inch: 827 by 1169.
            print.docPrint.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 827, 1169)
            isfirst = True
        End If

        ' Line heights and the page count are measured again on the first page of every run,
        ' because they depend on the Graphics of that run.
        needCalcHeight = True
        thisPage = 1
        printed = 0
    End Sub

    ' 结束打印
    Protected Overloads Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub

    ' 打印每一页
    Protected Overloads Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics

        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds
        '第5列占满剩余宽度
        measureSize.Height = margin.Height
        ' Column 4 absorbs the remaining width. With A4 and 80 side margins, MarginBounds width is
        ' 827-160=667, so column 4 gets 667-40-200-200-100=127.
        fields(4).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width
        If needCalcHeight Then
            iCaption = fontCaption.GetHeight(gdi)
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)
            iTailY = e.MarginBounds.Bottom
            GetAllpages(gdi)
            needCalcHeight = False
        End If

        ' Pages missing from allowPages are laid out without drawing. curY still advances and
        ' PrintData still consumes rows, so thisPage and the tree cursor stay in step. The loop
        ' runs until a page is drawn or the data ends, so each PrintPage event emits at most one
        ' drawn page.
        Do
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top
            ' An empty allowPages means every page is printed.
            needPrint = (allowPages.Count = 0) OrElse allowPages.Contains(thisPage)

            If needPrint Then
                PrintCaption(gdi)
                PrintHead(gdi)
            Else
                ' The skipped heights must equal what PrintCaption, PrintHead and PrintTitle add
                ' (iCaption, iHead, then 2+iTitle+4), or skipped pages would break rows
                ' differently.
                curY += iCaption
                curY += iHead
            End If

            ' curY1 is the top of the grid, at the upper title rule, so the vertical lines span
            ' the title row and every data row.
            Dim curY1 As Integer = curY
            If needPrint Then
                PrintTitle(gdi)
            Else
                curY += 2
                curY += iTitle + 4
            End If
            ' True means rows remain. curItem then still points at the item that did not fit,
            ' which becomes the first row of the next page.
            e.HasMorePages = PrintData(e)

            If needPrint Then
                ' 绘制表格框线
                gdi.DrawLine(boldPen, margin.Left, curY1, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, curY1, margin.Right, curY)
                Dim curx1 As Integer = curX
                ' Only the inner separators are drawn here: four lines, after columns 0 through 3.
                ' The outer edges were drawn above with the bold pen.
                For i = 0 To fields.Length - 2
                    curx1 += fields(i).width
                    gdi.DrawLine(Pens.Black, curx1, curY1, curx1, curY)
                Next
                ' The closing bottom rule is drawn only on the last page of data.
                If Not e.HasMorePages Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If
            End If

            thisPage += 1

            If needPrint OrElse (Not e.HasMorePages) Then
                Exit Do
            End If
        Loop

        ' Example: with allowPages {2,3}, the first event skips page 1 and draws page 2
        ' (printed=1), and the next draws page 3 (printed=2), which stops the job even if data
        ' remains. With an empty list the counter never matches after incrementing, so only the
        ' data end stops printing.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
    End Sub

    ''' <summary>
    ''' The handler is attached but changes nothing, so each page uses DefaultPageSettings.
    ''' </summary>
    Protected Overloads Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub

    ''' <summary>
    ''' The fixed report caption is centred across the full margin width, and curY moves down by
    ''' iCaption.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("门窗洞汇总表", fontCaption, Brushes.Black, rect, fmt)
        curY += iCaption
    End Sub

    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        ' The head row is split 4/5 for the project name, left-aligned, and 1/5 for the page
        ' label, right-aligned. The label's total comes from print.pages.
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        gdi.DrawString("工程名称:" + prjName, fontHead, Brushes.Black, rect, fmt)

        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)

        curY += iHead
    End Sub

    Private Sub PrintTitle(ByRef gdi As Graphics)
        ' Two bold rules bracket the title row, at curY and at curY+iTitle+1. The text starts 2
        ' below the upper rule, and curY finally moves down 2+iTitle+4 in total, leaving a gap
        ' below the lower rule.
        gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
        curY += 2
        Dim cx As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        For i As Integer = 0 To fields.Length - 1
            rect.X = cx
            rect.Width = fields(i).width
            gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            cx += fields(i).width
        Next
        curY += iTitle + 4
    End Sub

    ''' <summary>
    ''' Draws right-aligned footer text starting 2 below MarginBounds.Bottom, which PrintPage stores
    ''' in iTailY.
    ''' </summary>
    Private Sub PrintTail(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = iTailY + 2
        rect.Width = margin.Width
        rect.Height = iTail

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)
    End Sub

    ''' <summary>
    ''' Returns False only after the last top-level item's subtree has been visited, and True when a
    ''' row did not fit on this page. Levels 0 and 1 are drawn by PrintLevel0, level 2 by
    ''' PrintLevel1.
    ''' </summary>
    Private Function PrintData(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
        Dim ret As Boolean = False

        Do
            Select Case curItem.Level
                Case 0, 1
                    ret = PrintLevel0(e.Graphics)
                Case 2
                    ret = PrintLevel1(e.Graphics)

            End Select
            ' When the row printer returns False, curItem is not advanced, so the same item is
            ' retried on the next page.
            If Not ret Then
                Exit Do
            End If

            ' Pre-order advance: go to the first child if there is one. Otherwise climb through
            ' parents until a node with a next sibling is found.
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parentItem As TreeListViewItem = curItem.Parent
                Do
                    If curItem.Level = 0 Then
                        ' The last top-level item has no sibling left, so the whole tree is done
                        ' and no more pages are needed.
                        If itemIdx(0) = data.Items.Count - 1 Then
                            Return False
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))

                            Exit Do
                        End If
                    Else
                        ' The last child at this level was reached, so move up one level and look
                        ' for the parent's next sibling.
                        If itemIdx(curItem.Level) = parentItem.Items.Count - 1 Then
                            curItem = parentItem
                            parentItem = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parentItem.Items(itemIdx(curItem.Level))

                            Exit Do
                        End If
                    End If
                Loop

            End If
        Loop
        Return True

    End Function

    ''' <summary>
    ''' Returns False, drawing nothing, when CalcDataHeight rejects the current row. Each cell is
    ''' clipped to that field's actualHeight, and the row advances curY by actualHeight.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        ' Items deeper than Me.level are neither drawn nor given space, but the traversal still
        ' passes through them.
        If Not curItem.Level > Me.level Then
            Dim cx As Integer = curX
            Dim i As Integer
            If needPrint Then
                For i = 0 To fields.Length - 1
                    ' A missing or empty subitem leaves a blank cell and only moves x to the next
                    ' column.
                    If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                        cx += fields(i).width
                    Else

                        ' LineLimit shows only whole lines that fit the cell height; NoWrap keeps
                        ' the text on one line.
                        If fields(i).AutoWrap Then
                            fmt.FormatFlags = StringFormatFlags.LineLimit
                        Else
                            fmt.FormatFlags = StringFormatFlags.NoWrap
                        End If
                        ' Level 0 and 1 rows centre the sequence number and the count, left-align
                        ' the name and size, right-align the area, and use the bold font.
                        Select Case i
                            Case 0, 3
                                fmt.Alignment = StringAlignment.Center

                            Case 4
                                fmt.Alignment = StringAlignment.Far
                            Case 1, 2
                                fmt.Alignment = StringAlignment.Near
                        End Select
                        fmt.LineAlignment = fields(i).LineAlignment

                        rect.X = cx
                        rect.Y = curY
                        rect.Width = fields(i).width
                        rect.Height = fields(i).actualHeight
                        gdi.DrawString(curItem.SubItems(i).Text, fbFont, Brushes.Black, rect, fmt)
                        cx += fields(i).width
                    End If
                Next

            End If
            ' curY advances even on pages that are not drawn, keeping layout identical to a drawn
            ' page; the extra 1 below leaves room for the row rule.
            curY += actualHeight
            If needPrint Then
                gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
            End If
            curY += 1
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same layout as PrintLevel0, except level 2 rows use the regular data font and right-align
    ''' the name column as well as the area.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If Not curItem.Level > Me.level Then

            Dim cx As Integer = curX
            Dim i As Integer
            If needPrint Then
                For i = 0 To fields.Length - 1
                    If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                        cx += fields(i).width
                    Else

                        If fields(i).AutoWrap Then
                            fmt.FormatFlags = StringFormatFlags.LineLimit
                        Else
                            fmt.FormatFlags = StringFormatFlags.NoWrap
                        End If
                        Select Case i
                            Case 0, 3
                                fmt.Alignment = StringAlignment.Center

                            Case 1, 4
                                fmt.Alignment = StringAlignment.Far
                            Case 2
                                fmt.Alignment = StringAlignment.Near
                        End Select
                        fmt.LineAlignment = fields(i).LineAlignment

                        rect.X = cx
                        rect.Y = curY
                        rect.Width = fields(i).width
                        rect.Height = fields(i).actualHeight
                        gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                        cx += fields(i).width
                    End If
                Next

            End If
            curY += actualHeight
            If needPrint Then
                gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
            End If
            curY += 1

        End If
        Return True
    End Function
    ''' <summary>
    ''' Exports rows with the same depth filter as printing, but levels deeper than 2 (up to
    ''' Me.level) are written with level 0 styles instead of being dropped.
    ''' </summary>
    Private Sub ExpExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim fdlg As New SaveFileDialog

        fdlg.Filter = "计算式(*.xls)|*.xls"
        fdlg.DefaultExt = "xls"
        fdlg.Title = "导出Excel"
        fdlg.FileName = "门窗洞汇总表"
        If fdlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        Dim fileName As String = fdlg.FileName
        Dim workbook As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim worksheet As NPOI.HSSF.UserModel.HSSFSheet = workbook.CreateSheet("列表1")
        ' Number for the next overflow sheet: the first sheet is 列表1, so extra sheets are 列表2,
        ' 列表3, and so on.
        Dim iii As Integer = 2 'excel的sheet号
        ExcelHeadMCD(workbook, worksheet, "门窗洞汇总表")
        ' If the styles cannot be prepared, the export stops before any file is written.
        If Not SetStyle(workbook) Then
            Return
        End If
        ' Resets the same cursor fields that printing uses, so the export always starts from the
        ' first top-level item.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        ' Data rows start at zero-based row index 3, both here and on each overflow sheet.
        Dim curRow As Integer = 3
        Dim flag As Boolean = False

            Do
                If Not curItem.Level > Me.level Then

                    Dim hr As NPOI.HSSF.UserModel.HSSFRow
                    hr = worksheet.CreateRow(curRow)
                    Select Case curItem.Level
                        Case 0, 1
                            ExpLevel0(hr)
                        Case 2
                            ExpLevel1(hr)

                        Case Else
                            ExpLevel0(hr)
                    End Select
                    curRow += 1
                End If

                If curItem.ChildrenCount > 0 Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else

                    Dim parentItem As TreeListViewItem = curItem.Parent
                    Do
                        ' At level 0 the inner loop always ends: flag marks that the last
                        ' top-level item is done, and the outer loop then stops after the current
                        ' row.
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Items.Count - 1 Then
                                flag = True
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                            End If
                            Exit Do
                        Else
                            If itemIdx(curItem.Level) = parentItem.Items.Count - 1 Then
                                curItem = parentItem
                                parentItem = curItem.Parent
                            Else
                                itemIdx(curItem.Level) += 1
                                curItem = parentItem.Items(itemIdx(curItem.Level))
                                Exit Do
                            End If
                        End If
                    Loop

                End If
                If flag Then
                    Exit Do
                End If
                ' When the row counter reaches 65536, past the .xls per-sheet row limit, output
                ' continues on a new sheet with the header repeated.
                If curRow >= 65536 Then
                    worksheet = workbook.CreateSheet("列表" & iii)
                    ExcelHeadMCD(workbook, worksheet, "门窗洞汇总表")

                    iii += 1
                    curRow = 3
                End If
            Loop

        ' Any IOException from creating or writing the file, such as a target file that is open
        ' elsewhere, shows the "file is open" message. The Finally block then disposes the stream
        ' if Write did not get to close it.
        Dim file As FileStream = Nothing
        Try
            file = New FileStream(fileName, FileMode.Create)
            workbook.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As IO.IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        Finally
            If file IsNot Nothing Then
                file.Dispose()
            End If
        End Try
        workbook.Dispose()
        workbook = Nothing

        worksheet = Nothing
        MsgBox("导出报表成功")
    End Sub

    ''' <summary>
    ''' Each subitem is written as a string cell. Columns 0 and 3 use style1, columns 1 and 2 use
    ''' style2, and column 4 uses style3; any columns past 4 get no style.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell
        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2
                    cell.CellStyle = style2
                Case 0, 3
                    cell.CellStyle = style1
                Case 4
                    cell.CellStyle = style3

                Case Else
            End Select
        Next
        ' Short rows are padded to five cells. For example, 3 subitems produce empty style1 cells
        ' at indices 3 and 4.
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same as ExpLevel0 except column 1 takes style3, like the area column, matching the
    ''' right-aligned name column in PrintLevel1.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell
        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 2
                    cell.CellStyle = style2
                Case 0, 3
                    cell.CellStyle = style1
                Case 1, 4
                    cell.CellStyle = style3

                Case Else
            End Select
        Next
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub


End Class
