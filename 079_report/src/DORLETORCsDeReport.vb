' Lays out a tree of measure items from a TreeListView as a paged table for print preview and
' printing, and can also export the same rows to an .xls workbook. Init wires the print-document
' and export-button events, and Clear removes them. BeginPrint resets the shared cursor (curItem,
' itemIdx) to the first root, and PrintPage measures heights on its first call. Each page then
' draws caption, header and column titles before PrintData walks the tree depth-first until a row
' no longer fits. ExpExcel repeats the same traversal, writing one sheet row per visible item
' instead of drawing.
Imports System.IO
Imports System.Data.OleDb
Imports system.Windows.Forms.TreeListView
Imports System.Drawing.Printing
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS
Imports NPOI.SS.Util

Public Class DORLETORCsDeReport
    Inherits ReportBaseClass

    ''' <summary>
    ''' True when the page being laid out is actually drawn; skipped pages still run through layout
    ''' so that rows fall on the same pages.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Counts pages drawn in the current print run; BeginPrint resets it and PrintPage compares it
    ''' with allowPages.Count.
    ''' </summary>
    Private printed As Integer = 0
    ''' <summary>
    ''' Ensures the default margins are forced only on the first BeginPrint, so margins changed
    ''' later are kept in later runs.
    ''' </summary>
    Private isfirst As Boolean = False

    ''' <summary>
    ''' Returns False for an empty tree so the caller can skip the preview; otherwise it initialises
    ''' the base and subscribes the handlers that Clear removes. Calling it twice without Clear
    ''' would subscribe each handler twice.
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As PrintDocument, ByVal levelnum As Integer) As Boolean

        '没有数据时，返回false，然后不显示预览界面。
        If data.Items.Count = 0 Then Return False

        '各类初使化
        MyBase.Init(data, docPrint, levelnum)

        '设置绘制函数
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

        SetFields()

        Return True

    End Function

    Public Shadows Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub

    ''' <summary>
    ''' Defines five columns. The width of column 2 set here is overwritten on every page by
    ''' PrintPage, which gives it whatever margin width remains.
    ''' </summary>
    Private Sub SetFields()
        ReDim fields(4)

        fields(0) = New PrintField
        fields(0).title = "序号"
        fields(0).width = 40
        fields(0).AutoWrap = True
        fields(1) = New PrintField
        fields(1).title = "项目编码"
        fields(1).width = 100
        fields(1).AutoWrap = True
        fields(2) = New PrintField
        fields(2).title = "项目名称"
        fields(2).width = 100
        fields(2).AutoWrap = True
        fields(3) = New PrintField
        fields(3).title = "单位"
        fields(3).width = 40
        fields(3).AutoWrap = True
        fields(4) = New PrintField
        fields(4).title = "工程量"
        fields(4).width = 80
        fields(4).AutoWrap = True

    End Sub

    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

        '设置字体 
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        ' Fonts and pen are created per print run and disposed in EndPrint, so each preview or
        ' print gets fresh objects.
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)
        boldPen = New Pen(Color.Black, 1.0)

        'item的指针
        curItem = data.Items.Item(0)
        ' Restarts traversal at the first root so a second run, such as printing after previewing,
        ' begins from the top again.
        itemIdx(curItem.Level) = 0

        If isfirst = False Then
            ' Margin values are in hundredths of an inch, so this gives a one-inch left margin and
            ' a half-inch right margin.
            print.docPrint.DefaultPageSettings.Margins.Right = 50
            print.docPrint.DefaultPageSettings.Margins.Left = 100
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If

        '状态开关
        needCalcHeight = True
        ' needCalcHeight makes the first PrintPage remeasure font heights and call GetAllpages
        ' before any page is laid out.
        thisPage = 1
        printed = 0

    End Sub

    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        '将字体等等,应该释放的资源释放掉
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub

    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds
        measureSize.Height = margin.Height
        ' Column 2 takes the leftover width: with a 700-unit margin width it gets 700 − 40 − 100 −
        ' 80 − 40 = 440.
        fields(2).width = margin.Width - fields(0).width - fields(1).width - fields(4).width - fields(3).width

        '第一次执行时,计算页眉,标题等所需的高度,主要为了分页 
        If needCalcHeight Then
            ' The title, head and tail heights get 2 units of padding added; the caption and data
            ' heights use the bare font height.
            iCaption = fontCaption.GetHeight(gdi)
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)
            iTailY = e.MarginBounds.Bottom
            Call GetAllpages(gdi)
            needCalcHeight = False
        End If
        Dim y1 As Integer
        Dim x As Integer, i As Integer
        '打印成一页一页的 
        Do
            ' Each loop pass lays out one logical page, so the cursor must be reset to the
            ' top-left margin every time.
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top
            ' An empty allowPages means every page is drawn; otherwise only the listed page
            ' numbers are drawn.
            needPrint = If(allowPages.Count <> 0 AndAlso Not allowPages.Contains(thisPage), False, True)
            Call PrintCaption(gdi)
            Call PrintHead(gdi)
            ' Remembers the top of the column-title band so that the vertical grid lines start
            ' there.
            y1 = curY
            Call PrintTitle(gdi)
            ' PrintData returns True when rows remain after this page, which is what tells the
            ' print system to request another page.
            e.HasMorePages = PrintData(e)
            If needPrint Then
                '画表格
                gdi.DrawLine(boldPen, margin.Left, y1, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, y1, margin.Right, curY)
                x = curX
                ' The loop covers fields.Length − 2 columns, drawing only the interior dividers at
                ' cumulative widths; the outer edges were drawn bold above.
                For i = 0 To fields.Length - 2
                    x += fields(i).width
                    gdi.DrawLine(Pens.Black, x, y1, x, curY)
                Next
                If Not e.HasMorePages Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)   '画个无尾巴的表格的下边线
                End If
            End If
            thisPage += 1
            ' A skipped page is laid out silently and the loop moves on. With allowPages {2,4},
            ' the first event skips page 1 and draws page 2; the next event skips page 3 and draws
            ' page 4.
            If needPrint Then Exit Do '如果需要打印,就结束循环
            If Not e.HasMorePages Then Exit Do '如果不要打印,但没有后页,也结束循环
        Loop
        printed += 1
        ' Stops after the last selected page has been drawn. When allowPages is empty its count is
        ' 0, which printed never equals after incrementing, so all pages are printed.
        If printed = allowPages.Count Then e.HasMorePages = False

        MyBase.PrintPage(sender, e)

    End Sub

    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub

    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        If needPrint Then gdi.DrawString("措施项目定额(定额模式)", fontCaption, Brushes.Black, rect, fmt)
        curY += iCaption
    End Sub

    ''' <summary>
    ''' The left four fifths of the line hold the project name and the right fifth holds the page
    ''' number and print.pages.
    ''' </summary>
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Dim prjName As String = ""
        Call PubJssClass.GetPrjName(prjName)
        If needPrint Then gdi.DrawString("工程名称:" + prjName, fontHead, Brushes.Black, rect, fmt)
        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)
        curY += iHead
    End Sub

    Private Sub PrintTitle(ByRef gdi As Graphics)
        '画表格
        If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        ' Bold rules above and below the title band; the bottom rule sits at iTitle + 1, inside
        ' the iTitle + 6 advance made by this method.
        If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
        curY += 2
        ' Although named y1, this holds the running x position of each column title.
        Dim y1 As Single = curX  '标题的左边位置
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        Dim col As Integer
        For col = 0 To fields.Length - 1
            rect.X = y1
            rect.Width = fields(col).width
            If needPrint Then gdi.DrawString(fields(col).title, fontTitle, Brushes.Black, rect, fmt)
            y1 += fields(col).width
        Next
        curY += iTitle + 4
    End Sub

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

    Private Function PrintData(ByVal e As PrintPageEventArgs) As Boolean

        ' Loops until a row does not fit (returns True, page full) or the last root has been
        ' handled (returns False, document finished).
        Dim flag As Boolean = False

        '打印出所有当前页所描述的内容 
        Do
            '打印一个单元，不管是节还是项目
            '需要先判断这个单元是否是本页所能容纳的 
            Select Case curItem.Level
                ' Level 0 rows are drawn in the bold font. Level 1 and every deeper level go
                ' through PrintLevel1.
                Case 0
                    flag = PrintLevel0(e.Graphics)
                Case 1
                    flag = PrintLevel1(e.Graphics)
                Case Else
                    flag = PrintLevel1(e.Graphics)
            End Select

            ' curItem is left unchanged here, so the row that did not fit is the first one tried
            ' on the next page.
            If flag = False Then Return True '这一页已经打完

            ' Pre-order descent: the first child is visited next, and itemIdx records its index
            ' among its siblings at that level.
            If curItem.ChildrenCount > 0 Then
                '当前有下一级，不再计算父结点的高度，只有最后一级的高度
                curItem = curItem.Items.Item(0)
                itemIdx(curItem.Level) = 0
            Else
                '这个阶段已无下一级了，准备打印下一个节点，可能自己是最后一个
                Dim pi As TreeListViewItem = curItem.Parent
                ' Climbs toward the root until a next sibling exists. For a root A with children
                ' a1 and a2, after leaf a2 itemIdx(1) = 1 = Count − 1, so the cursor moves up to
                ' A; A is level 0, so the next root follows.
                Do
                    If curItem.Level = 0 Then
                        '已是第一个节点，不用再判断父节点
                        If itemIdx(0) = data.Items.Count - 1 Then
                            '这是最后一个了
                            Return False
                        Else
                            ' itemIdx(0) indexes data.Items directly, because roots have no parent
                            ' collection.
                            itemIdx(0) += 1
                            curItem = data.Items.Item(itemIdx(0))
                            Exit Do
                        End If
                    End If
                    ' Siblings at each level come from the parent's Items, using the index kept
                    ' for that level.
                    If itemIdx(curItem.Level) = pi.Items.Count - 1 Then
                        curItem = pi
                        pi = curItem.Parent
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = pi.Items.Item(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
        Loop
    End Function

    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean

        '打印0级节点
        '先计算
        If CalcDataHeight(gdi) = False Then Return False
        ' Items deeper than the report level are still visited so traversal continues, but they
        ' take no space and draw nothing.
        If curItem.Level > level Then
            Return True
        End If

        Dim i As Integer, y As Integer
        '需要先判断这个单元是否是本页所能容纳的 
        y = curX
        If needPrint Then
            For i = 0 To fields.Length - 1
                ' A missing or empty sub-item leaves its cell blank but still advances x, so the
                ' columns to its right stay aligned.
                If (curItem.SubItems.Count <= i OrElse curItem.SubItems.Item(i).Text = "") Then
                    y += fields(i).width
                    Continue For '如果是合并项目,后面的域不画 
                End If
                '初使化格式 
                fmt.FormatFlags = If(fields(i).AutoWrap = True, StringFormatFlags.LineLimit, StringFormatFlags.NoWrap)

                '设置对齐方式 
                Select Case i
                    ' Alignment by column: 0 and 3 centred, 4 right-aligned, 1 and 2 left-aligned.
                    Case 0, 3
                        fmt.Alignment = StringAlignment.Center
                    Case 4
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 5
                        fmt.Alignment = StringAlignment.Near
                End Select
                ' Cell height comes from each field's actualHeight, while the row advance below
                ' uses the shared actualHeight.
                fmt.LineAlignment = fields(i).LineAlignment
                rect.X = y
                rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                '打印内容 
                gdi.DrawString(curItem.SubItems.Item(i).Text, fbFont, Brushes.Black, rect, fmt)

                y += fields(i).width
            Next
        End If
        ' Each row is followed by a thin horizontal rule and 1 unit of extra spacing.
        curY += actualHeight
        '画横线 
        If needPrint Then gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        curY += 1
        Return True
    End Function

    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean

        '打印1级节点
        '先计算
        If CalcDataHeight(gdi) = False Then Return False
        ' Same rule as PrintLevel0: rows below the report level are skipped. Only the font differs
        ' from the level-0 path.
        If curItem.Level > level Then
            Return True
        End If

        Dim i As Integer, y As Integer
        '需要先判断这个单元是否是本页所能容纳的 
        y = curX
        If needPrint Then
            For i = 0 To fields.Length - 1
                ' Skips blank cells but keeps the x offset moving, exactly as in PrintLevel0.
                If (curItem.SubItems.Count <= i OrElse curItem.SubItems.Item(i).Text = "") Then
                    y += fields(i).width
                    Continue For '如果是合并项目,后面的域不画 
                End If
                '初使化格式 
                fmt.FormatFlags = If(fields(i).AutoWrap = True, StringFormatFlags.LineLimit, StringFormatFlags.NoWrap)

                '设置对齐方式 
                Select Case i
                    Case 0, 3
                        fmt.Alignment = StringAlignment.Center
                    Case 4
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 5
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(i).LineAlignment
                rect.X = y
                rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                '打印内容 
                gdi.DrawString(curItem.SubItems.Item(i).Text, fontData, Brushes.Black, rect, fmt)

                y += fields(i).width
            Next
        End If
        curY += actualHeight
        '画横线 
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1
        Return True
    End Function

    Private Sub ExpExcel(ByVal sender As Object, ByVal e As EventArgs)

        ' Export returns at once when isStudy() is true, before any dialog is shown.
        If isStudy() Then Return

        '选择保存类型
        Dim vopt As New SaveFileDialog
        vopt.Filter = "计算式(*.xls)|*.xls"
        vopt.DefaultExt = "xls"
        vopt.Title = "导出Excel"
        vopt.FileName = "措施项目定额(定额模式)"

        ' Only Cancel aborts; any other dialog result goes on to write to the chosen path.
        If vopt.ShowDialog() = DialogResult.Cancel Then Exit Sub

        Dim path As String
        path = vopt.FileName

        Dim workbook As New HSSFWorkbook()

        Dim sheet As HSSFSheet = Nothing

        Dim index_sheet As Integer

        ' Sheets are named with a running number; index_sheet holds the number that the next extra
        ' sheet will take.
        sheet = workbook.CreateSheet("列表1")
        index_sheet = 2
        ExcelHeadCsResult(workbook, sheet, "措施项目定额(定额模式)")
        ' The export is abandoned if SetStyle fails, since the row writers assign style1, style2
        ' and style3.
        If Not SetStyle(workbook) Then
            Return
        End If
        '遍历ITEM的方法
        curItem = data.Items.Item(0)
        ' Reuses the shared traversal cursor, so exporting restarts at the first root no matter
        ' where printing left it.
        itemIdx(curItem.Level) = 0
        ' Data rows start at zero-based row 3, below the header written by ExcelHeadCsResult.
        Dim rowNum As Integer = 3
        Dim isEnd As Boolean = False
        Dim r As HSSFRow
        Do
            '根据报告不同,修改这儿 
            If curItem.Level <= level Then

                ' Only items at or above the report level get a row, while deeper items are still
                ' walked.
                r = sheet.CreateRow(rowNum)

                ' Level 1 uses ExpLevel1 and every other level uses ExpLevel0; the two write
                ' identical cells.
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(r)
                    Case 1
                        ExpLevel1(r)
                    Case Else
                        ExpLevel0(r)
                End Select
                rowNum += 1
            End If

            ' Same pre-order walk as PrintData, but the end of the tree sets isEnd instead of
            ' returning.
            If curItem.ChildrenCount > 0 Then
                '当前有下一级，不再计算父结点的高度，只有最后一级的高度
                curItem = curItem.Items.Item(0)
                itemIdx(curItem.Level) = 0
            Else
                '这个阶段已无下一级了，准备打印下一个节点，可能自己是最后一个
                Dim pi As TreeListViewItem = curItem.Parent
                Do
                    If curItem.Level = 0 Then
                        '已是第一个节点，不用再判断父节点
                        If itemIdx(0) = data.Items.Count - 1 Then
                            '这是最后一个了
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items.Item(itemIdx(0))
                            Exit Do
                        End If
                    End If
                    If itemIdx(curItem.Level) = pi.Items.Count - 1 Then
                        curItem = pi
                        pi = curItem.Parent
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = pi.Items.Item(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If

            If isEnd Then Exit Do

            '超过65536行换个表格
            If rowNum > 65535 Then

                ' An .xls sheet holds 65,536 rows (indices 0–65535). After row 65535 is written,
                ' further rows go to a new sheet that gets its own header and restarts at row 3.
                sheet = workbook.CreateSheet("列表" & index_sheet)
                ExcelHeadCsResult(workbook, sheet, "措施项目定额(定额模式)")
                index_sheet = index_sheet + 1
                '重置起始行数
                rowNum = 3
            End If
        Loop

        ' 写入到客户端 
        Dim file As FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file of the same name.
            file = New FileStream(path, FileMode.Create)
            workbook.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As IOException
            ' An IOException, such as the file being held open elsewhere, produces a message
            ' asking the user to close it, and the export stops.
            If file IsNot Nothing Then file.Dispose()
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try

        workbook.Dispose()
        workbook = Nothing
        sheet = Nothing

        MsgBox("导出报表成功")

    End Sub

    ''' <summary>
    ''' Writes every sub-item as text, using style2 for columns 1–2, style1 for 0 and 3, and style3
    ''' for 4; other columns get no style.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As HSSFRow)
        '打印0级节点
        '先计算
        If curItem.Level > level Then Exit Sub

        Dim i As Integer
        Dim cell As HSSFCell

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

        ' Pads short items with blank style1 cells up to column 4: an item with 3 sub-items gets
        ' empty cells at 3 and 4.
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes the same cells and styles as ExpLevel0 and also skips items below the report level.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As HSSFRow)
        '打印1级节点
        '先计算
        If curItem.Level > level Then Exit Sub

        Dim i As Integer
        Dim cell As HSSFCell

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

        ' Pads short items out to five columns so every exported row shows complete bordered
        ' cells.
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

End Class
