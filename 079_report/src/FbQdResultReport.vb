' Lays out a six-column bill-of-quantities list from a TreeListView for printing through a
' PrintDocument, and exports the same rows to an .xls workbook with NPOI. Init wires the print
' events and the export button, and Clear unwires them. BeginPrint creates the fonts and rewinds
' the tree cursor, PrintPage lays out each page as caption, header, column titles and rows, and
' EndPrint disposes the drawing objects. Printing and export both walk the tree depth first with
' the shared curItem and itemIdx cursor, so each resets that cursor to the first root before
' walking.
Imports System.IO
Imports CadLib.MainForm
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util

Public Class FbQdResultReport
    Inherits ReportBaseClass
    ''' <summary>
    ''' Set after the first print job so the margins are forced only once; later edits to the
    ''' DefaultPageSettings margins then survive further jobs.
    ''' </summary>
    Private isfirst As Boolean = False
    ''' <summary>
    ''' Recomputed for each page: False means the page is laid out to advance the cursor, but
    ''' nothing is drawn.
    ''' </summary>
    Private needPrint As Boolean '是否需要打印
    ''' <summary>
    ''' Counts pages actually emitted in the current job and is compared with allowPages.Count to
    ''' end the job early.
    ''' </summary>
    Private printed As Integer = 0 '已打印页数
    ''' <summary>
    ''' Returns False without touching the base or the handlers when the tree is empty, since
    ''' BeginPrint and ExpExcel read data.Items(0). Each successful call adds the handlers again, so
    ''' it must be paired with Clear before a second Init, or every event would fire twice.
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As Drawing.Printing.PrintDocument, levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then Return False

        MyBase.Init(data, docPrint, levelnum)
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

        SetFields()
        Return True
    End Function


    ''' <summary>
    ''' Removes exactly the handlers Init added. Because it Shadows, a call through a
    ''' ReportBaseClass reference runs the base Clear instead.
    ''' </summary>
    Public Shadows Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub
    ''' <summary>
    ''' Defines the six columns: index, item code, name, feature description, unit and quantity. The
    ''' quantity width set here only holds until PrintPage overwrites it.
    ''' </summary>
    Private Sub SetFields()
        ReDim fields(5)

        fields(0) = New PrintField : fields(0).title = "序号" : fields(0).width = 40
        fields(0).AutoWrap = True
        fields(1) = New PrintField : fields(1).title = "项目编码" : fields(1).width = 100
        fields(1).AutoWrap = True
        fields(2) = New PrintField : fields(2).title = "项目名称" : fields(2).width = 100
        fields(2).AutoWrap = True
        fields(3) = New PrintField : fields(3).title = "项目特征描述" : fields(3).width = 307
        fields(3).AutoWrap = True
        fields(4) = New PrintField : fields(4).title = "单位" : fields(4).width = 40
        fields(4).AutoWrap = True
        fields(5) = New PrintField : fields(5).title = "工程量" : fields(5).width = 80
        fields(5).AutoWrap = True
    End Sub

    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        ' Fonts and the pen are created per print job and disposed in EndPrint, so they must not
        ' be used outside a job.
        fontCaption = New Drawing.Font("宋体", 18, Drawing.FontStyle.Bold)
        fontTitle = New Drawing.Font("宋体", 11, Drawing.FontStyle.Bold)
        fontHead = New Drawing.Font("宋体", 9)
        fontTail = New Drawing.Font("宋体", 9)
        fontData = New Drawing.Font("宋体", 9)
        fbFont = New Drawing.Font("宋体", 9, Drawing.FontStyle.Bold)
        boldPen = New Drawing.Pen(Color.Black, 1)
        ' Rewinds the tree cursor to the first root. The export walk leaves curItem wherever it
        ' stopped, so without this a print after an export would start mid-tree.
        curItem = data.Items(0) : itemIdx(curItem.Level) = 0
        ' PrintDocument margins are in hundredths of an inch: half an inch on the right and one
        ' inch on the other sides.
        If isfirst = False Then
            print.docPrint.DefaultPageSettings.Margins.Right = 50
            print.docPrint.DefaultPageSettings.Margins.Left = 100
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If
        ' needCalcHeight makes the first PrintPage measure font heights and call GetAllpages;
        ' printed restarts the emitted-page count.
        needCalcHeight = True : thisPage = 1 : printed = 0
    End Sub
    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Drawing.Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds
        measureSize.Height = margin.Height '打印区高度
        ' The quantity column takes whatever width the first five leave. They sum to 587, so a
        ' 700-wide margin area gives it 113.
        fields(5).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width - fields(4).width
        ' Measurement needs the page Graphics, so it runs inside the first PrintPage of each job
        ' and is then skipped.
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
        Dim left As Integer '线上端y坐标
        Dim x As Integer 'x坐标
' Pages outside allowPages are laid out with needPrint False, so curItem and thisPage advance
' exactly as if drawn, and control jumps back here within the same PrintPage call. For example,
' allowPages {3} lays out pages 1 and 2 silently and draws page 3 in the first call.
Loopdata:
        curX = e.MarginBounds.Left : curY = e.MarginBounds.Top '每页都要重置
        ' An empty allowPages means every page is drawn.
        needPrint = If(allowPages.Count = 0 OrElse allowPages.Contains(thisPage), True, False)
        PrintCaption(gdi)
        PrintHead(gdi)
        ' Records where the title band starts so the vertical grid lines span titles and rows
        ' together.
        left = curY '项目上边y坐标
        PrintTitle(gdi)
        ' True means a row did not fit; curItem stays on that row so the next page starts with it.
        e.HasMorePages = PrintData(e)
        If needPrint Then '仅画竖线
            gdi.DrawLine(boldPen, margin.Left, left, margin.Left, curY)
            gdi.DrawLine(boldPen, margin.Right, left, margin.Right, curY)
            '画中间的线
            x = curX
            For col = 0 To fields.Length - 2
                x += fields(col).width
                gdi.DrawLine(Pens.Black, x, left, x, curY)
            Next
            ' Only the last page gets a closing bold line; earlier pages end on the thin line
            ' under their last row.
            If e.HasMorePages = False Then
                gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
            End If
        End If

        thisPage += 1
        If needPrint = False AndAlso e.HasMorePages Then GoTo Loopdata

        ' With allowPages {3}, printed becomes 1, which equals the count, so the job ends even if
        ' data remains. With an empty allowPages, printed is at least 1 and never equals 0, so the
        ' job runs until PrintData reports no more data.
        printed += 1
        If printed = allowPages.Count Then e.HasMorePages = False
        MyBase.PrintPage(sender, e)
    End Sub
    ''' <summary>
    ''' Hooked by Init but leaves each page's settings unchanged.
    ''' </summary>
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub

    ''' <summary>
    ''' Advances curY by the caption height even when nothing is drawn, which keeps skipped pages
    ''' laid out exactly like drawn ones.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Drawing.Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width : rect.Height = iCaption
        fmt.FormatFlags = Nothing
        fmt.Alignment = Drawing.StringAlignment.Center
        fmt.LineAlignment = Drawing.StringAlignment.Center
        If needPrint Then gdi.DrawString("分部分项工程量清单", fontCaption, Brushes.Black, rect, fmt)
        curY = curY + iCaption
    End Sub

    ''' <summary>
    ''' Splits the line into a left 4/5 for the project name from PubJssClass.GetPrjName and a
    ''' right-aligned 1/5 showing the page number and the total from print.pages.
    ''' </summary>
    Private Sub PrintHead(ByRef gdi As Drawing.Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width * 4 / 5 : rect.Height = iHead
        fmt.FormatFlags = Nothing
        fmt.Alignment = Drawing.StringAlignment.Near
        fmt.LineAlignment = Drawing.StringAlignment.Center
        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        If needPrint Then gdi.DrawString("工程名称:" & prjName, fontHead, Brushes.Black, rect, fmt)
        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = Drawing.StringAlignment.Far
        fmt.LineAlignment = Drawing.StringAlignment.Center
        rect.Width = margin.Width / 5 : rect.Height = iHead
        If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)
        curY = curY + iHead
    End Sub

    ''' <summary>
    ''' Bold rules are drawn above and below the title band. curY advances 2 + iTitle + 4 in total,
    ''' and the lower rule sits iTitle + 1 below the upper one, inside that span.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As Drawing.Graphics)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
        curY = curY + 2
        Dim x As Single = curX
        rect.Y = curY : rect.Height = iTitle
        fmt.FormatFlags = Nothing
        fmt.Alignment = Drawing.StringAlignment.Center
        fmt.LineAlignment = Drawing.StringAlignment.Center
        For col = 0 To fields.Length - 1
            rect.X = x : rect.Width = fields(col).width
            If needPrint Then gdi.DrawString(fields(col).title, fontTitle, Brushes.Black, rect, fmt)
            x = x + fields(col).width
        Next
        curY = curY + iTitle + 4
    End Sub

    ''' <summary>
    ''' Draws a right-aligned footer just below the bottom margin, since iTailY is
    ''' MarginBounds.Bottom, outside the area the rows use.
    ''' </summary>
    Private Sub PrintTail(ByRef gdi As Drawing.Graphics)
        rect.X = curX : rect.Y = iTailY + 2
        rect.Width = margin.Width : rect.Height = iTail
        fmt.FormatFlags = Nothing
        fmt.Alignment = Drawing.StringAlignment.Far
        fmt.LineAlignment = Drawing.StringAlignment.Center
        gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)
    End Sub

    '=============================================

    ''' <summary>
    ''' 循环Sheet打印数据
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrintData(ByVal e As Drawing.Printing.PrintPageEventArgs) As Boolean
        ' Walks the tree in depth-first pre-order from curItem, one row per item. It returns True
        ' when a row fails to fit and False once the last descendant of the last root is done.
        ' itemIdx holds the sibling index at each depth so the walk can find the next sibling
        ' after climbing.
        Dim retval As Boolean = False
        Dim pItem As TreeListViewItem
        Dim gdi As Drawing.Graphics
        While True
            ' Roots use PrintLevel0 with the bold font; every deeper level uses PrintLevel1.
            Select Case curItem.Level
                Case 0
                    gdi = e.Graphics
                    retval = PrintLevel0(gdi)
                Case 1
                    gdi = e.Graphics
                    retval = PrintLevel1(gdi)
                Case Else
                    gdi = e.Graphics
                    retval = PrintLevel1(gdi)
            End Select

            If retval = True Then
                ' Descends first. Children deeper than level are still visited; their rows just
                ' take no space.
                If curItem.ChildrenCount > 0 Then
                    curItem = curItem.Items(0) : itemIdx(curItem.Level) = 0
                Else
                    pItem = curItem.Parent
                    ' Climbs while the current item is the last of its siblings. From the last
                    ' child of the last child of a root, it moves up two levels and then takes
                    ' that root's next sibling from data.Items.
                    While True
                        If curItem.Level = 0 Then '数据从第0层级开始打印
                            If itemIdx(0) = data.Items.Count - 1 Then
                                Return False
                            Else
                                itemIdx(0) += 1 : curItem = data.Items(itemIdx(0))
                            End If
                            Exit While
                        Else
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                curItem = pItem : pItem = curItem.Parent
                            Else
                                itemIdx(curItem.Level) += 1 : curItem = pItem.Items(itemIdx(curItem.Level))
                                Exit While
                            End If
                        End If
                    End While
                End If
            Else
                Return True
            End If
        End While
    End Function

    ''' <summary>
    ''' Returns False without drawing when CalcDataHeight reports the row does not fit, so the same
    ''' item is retried at the top of the next page. Items deeper than level return True having
    ''' drawn nothing and leaving curY unchanged.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Drawing.Graphics) As Boolean
        If CalcDataHeight(gdi) = False Then Return False
        If curItem.Level > level Then Return True 'level=0意味只打印最表层

        Dim col As Integer
        Dim x As Integer = curX
        If needPrint Then
            For col = 0 To fields.Length - 1
                ' Missing or empty cells are skipped but still advance x, so later columns stay
                ' aligned.
                If curItem.SubItems.Count <= col OrElse curItem.SubItems(col).Text = "" Then
                    x = x + fields(col).width : Continue For
                End If

                If fields(col).AutoWrap Then
                    ' LineLimit shows only whole lines inside the cell height; NoWrap keeps the
                    ' text on one line.
                    fmt.FormatFlags = Drawing.StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = Drawing.StringFormatFlags.NoWrap
                End If
                Select Case col
                    Case 0, 4 '居中
                        fmt.Alignment = Drawing.StringAlignment.Center
                    Case 5 '右对齐
                        fmt.Alignment = Drawing.StringAlignment.Far
                    Case 1, 2, 3
                        fmt.Alignment = Drawing.StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(col).LineAlignment
                rect.X = x : rect.Y = curY
                rect.Width = fields(col).width
                ' Each cell uses its column's actualHeight, while curY advances by the row's
                ' actualHeight.
                rect.Height = fields(col).actualHeight
                gdi.DrawString(curItem.SubItems(col).Text, fbFont, Brushes.Black, rect, fmt)
                x = x + fields(col).width
            Next

        End If
        ' Advances by the row height plus 1 for the thin separator, whether or not the page is
        ' drawn.
        curY = curY + actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY = curY + 1
        Return True
    End Function

    ''' <summary>
    ''' Same layout as PrintLevel0, but with the regular data font instead of the bold one.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Drawing.Graphics) As Boolean
        If CalcDataHeight(gdi) = False Then Return False
        If curItem.Level > level Then Return True 'level=0意味只打印最表层

        Dim col As Integer
        Dim x As Integer = curX
        If needPrint Then
            For col = 0 To fields.Length - 1
                If curItem.SubItems.Count <= col OrElse curItem.SubItems(col).Text = "" Then
                    x = x + fields(col).width : Continue For
                End If
                If fields(col).AutoWrap Then
                    fmt.FormatFlags = Drawing.StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = Drawing.StringFormatFlags.NoWrap
                End If
                Select Case col
                    Case 0, 4 '居中
                        fmt.Alignment = Drawing.StringAlignment.Center
                    Case 5 '右对齐
                        fmt.Alignment = Drawing.StringAlignment.Far
                    Case 1, 2, 3
                        fmt.Alignment = Drawing.StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(col).LineAlignment
                rect.X = x : rect.Y = curY
                rect.Width = fields(col).width
                rect.Height = fields(col).actualHeight
                gdi.DrawString(curItem.SubItems(col).Text, fontData, Brushes.Black, rect, fmt)
                x = x + fields(col).width
            Next

        End If
        curY = curY + actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY = curY + 1
        Return True
    End Function

    ''' <summary>
    ''' Exports the whole tree down to depth level regardless of page selection, and does nothing
    ''' when isStudy() is true.
    ''' </summary>
    Private Sub ExpExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        If isStudy() Then Return
        Dim sheet As HSSFSheet
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.Filter = "计算式(*.xls)|*.xls"
        saveFileDialog1.DefaultExt = "xls"
        saveFileDialog1.Title = "导出Excel"
        saveFileDialog1.FileName = "分部分项工程量清单"
        If saveFileDialog1.ShowDialog <> DialogResult.Cancel Then
            Dim fileName As String = saveFileDialog1.FileName
            Dim idx As Integer, done As Boolean
            Dim row As HSSFRow
            ' Number for the next overflow sheet.
            Dim curSheetNum As Integer = 2 '列表index，列表1已有
            Dim workbook As New HSSFWorkbook()
            sheet = workbook.CreateSheet("列表1")
            ExcelHeadResult(workbook, sheet, "分部分项工程量清单") '表头行 0,1,2
            ' Returns before anything is written if SetStyle fails, and the workbook is then
            ' discarded.
            If SetStyle(workbook) = False Then Return
            ' Export moves the shared cursor, so it is rewound here, and BeginPrint rewinds it
            ' again before printing.
            curItem = data.Items(0) : itemIdx(curItem.Level) = 0
            idx = 3 '0,1,2为表头，第3行开始
            done = False
            Dim pItem As TreeListViewItem
            '========================================
            While True
                ' Rows for items deeper than level are not created, so idx counts only written
                ' rows, yet the walk still descends into those items.
                If curItem.Level <= level Then
                    row = sheet.CreateRow(idx)
                    Select Case curItem.Level
                        Case 0 '顺序扫描
                            ExpLevel0(row)
                        Case 1
                            ExpLevel1(row)
                        Case Else
                            ' Unlike printing, deeper levels use ExpLevel0 here; both export
                            ' writers produce identical cells.
                            ExpLevel0(row)
                    End Select
                    idx += 1
                End If

                ' Same depth-first step as in PrintData, but ending through done instead of a
                ' return.
                If curItem.ChildrenCount > 0 Then
                    curItem = curItem.Items(0) : itemIdx(curItem.Level) = 0
                Else
                    pItem = curItem.Parent
                    While True
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Items.Count - 1 Then
                                done = True
                            Else
                                itemIdx(0) += 1 : curItem = data.Items(itemIdx(0))
                            End If
                            Exit While
                        Else
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                curItem = pItem : pItem = curItem.Parent
                            Else
                                itemIdx(curItem.Level) += 1 : curItem = pItem.Items(itemIdx(curItem.Level))
                                Exit While
                            End If
                        End If
                    End While
                End If

                If done Then Exit While
                ' An .xls sheet holds at most 65536 rows (0 to 65535). After row 65535 is written,
                ' a new sheet named 列表2, 列表3 and so on gets its own header, and rows restart at 3.
                If idx > 65535 Then '新建列表
                    sheet = workbook.CreateSheet("列表" & curSheetNum)
                    ExcelHeadResult(workbook, sheet, "分部分项工程量清单")
                    curSheetNum += 1 : idx = 3 '新建表头
                End If
            End While
            '=========================
            Dim fs As FileStream
            Try
                ' FileMode.Create overwrites an existing file. Any IOException is reported as the
                ' file being open elsewhere, and the export stops without the success message.
                fs = New FileStream(fileName, FileMode.Create)
                workbook.Write(fs)
                fs.Close() : fs.Dispose()
                fs = Nothing
            Catch err As System.IO.IOException
                If fs IsNot Nothing Then fs.Close()
                MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "导出EXECl文件")
                Return
            End Try
            '====================================
            workbook.Dispose() : workbook = Nothing
            sheet = Nothing
            MsgBox("导出报表成功")
        End If
    End Sub
    ''' <summary>
    ''' Writes each subitem's text into its column and styles it: style2 for code, name and
    ''' description, style1 for index and unit, style3 for quantity. Rows with fewer than six
    ''' subitems are padded with empty style1 cells; for example, four subitems add empty cells 4
    ''' and 5.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As HSSFRow)
        Dim col As Integer, cell As HSSFCell
        For col = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(col)
            cell.SetCellValue(curItem.SubItems(col).Text)
            Select Case col
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5
                    cell.CellStyle = style3
            End Select
        Next
        If curItem.SubItems.Count < 6 Then
            For col = curItem.SubItems.Count To 5 '列表数改了就改这里
                cell = row.CreateCell(col)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same cell layout and padding as ExpLevel0.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As HSSFRow)
        Dim col As Integer, cell As HSSFCell
        For col = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(col)
            cell.SetCellValue(curItem.SubItems(col).Text)
            Select Case col
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5
                    cell.CellStyle = style3
            End Select
        Next
        If curItem.SubItems.Count < 6 Then
            For col = curItem.SubItems.Count To 5 '列表数改了就改这里
                cell = row.CreateCell(col)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
End Class
