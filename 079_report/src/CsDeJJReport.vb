''' <summary>
''' Prints, and exports to Excel, a five-column report built from the rows of a TreeListView,
''' visiting items in depth-first order. Init attaches the print-document and export-button
''' handlers, and Clear detaches the same set. BeginPrint creates the fonts and resets the cursor to
''' the first top-level item. Each PrintPage call then draws the caption, header and column titles,
''' plus rows until CalcDataHeight refuses one, and the next call resumes at that item. PrintData
''' and ExpExcel share curItem and itemIdx and advance them with the same pre-order walk, so each
''' resets them before starting.
''' </summary>
Public Class CsDeJJReport
    Inherits ReportBaseClass

    ''' <summary>
    ''' Becomes True after the first BeginPrint, so the margins below are forced only on this
    ''' instance's first print run and later runs keep the document's current margins.
    ''' </summary>
    Private isfirst As Boolean = False
    ''' <summary>
    ''' Per-page switch: when False the page is laid out (curY and curItem advance) but nothing is
    ''' drawn, so unselected pages consume their rows without appearing.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Pages actually emitted in the current run; reset in BeginPrint and compared with
    ''' allowPages.Count to stop once every selected page is out.
    ''' </summary>
    Private printed As Integer = 0

    ''' <summary>
    ''' Returns False for an empty list before the base Init runs and before any handler is
    ''' attached, so the caller must not expect Clear to have anything to undo in that case. Each
    ''' successful call adds handlers again, so pair every Init with a Clear.
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As System.Drawing.Printing.PrintDocument, ByVal levelnum As Integer) As Boolean

        If data.Items.Count = 0 Then
            Return False
        End If

        MyBase.Init(data, docPrint, levelnum)

        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings

        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

        ' The column layout built here is read by PrintPage, PrintTitle and the PrintLevel
        ' functions, but not by the Excel export.
        SetFields()

        Return True
    End Function

    ''' <summary>
    ''' Detaches exactly the five handlers Init attached; the same AddressOf targets are needed for
    ''' RemoveHandler to match them.
    ''' </summary>
    Public Shadows Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub
    Private Sub SetFields()
        ' Five entries, indexes 0 to 4, matching the five subitem columns the level printers and
        ' exporters read.
        ReDim fields(4)

        fields(0) = New PrintField
        fields(0).title = "序号"
        fields(0).width = 40
        fields(0).AutoWrap = True

        fields(1) = New PrintField
        fields(1).title = "项目名称/构件位置"
        fields(1).width = 150
        fields(1).AutoWrap = True

        fields(2) = New PrintField
        fields(2).title = "单位"
        fields(2).width = 40
        fields(2).AutoWrap = True

        fields(3) = New PrintField
        fields(3).title = "工程量"
        fields(3).width = 80
        fields(3).AutoWrap = True

        fields(4) = New PrintField
        fields(4).title = "计算式子"
        ' Only a starting value: PrintPage recomputes this width as the margin width minus the
        ' other four columns (40+150+40+80 = 310).
        fields(4).width = 357
        fields(4).AutoWrap = True

    End Sub

    ''' <summary>
    ''' Runs once per print job. Objects created here are disposed in EndPrint, so they are rebuilt
    ''' for every run.
    ''' </summary>
    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)

        boldPen = New Pen(Color.Black, 1)
        ' Restarts the walk at the first root, because an earlier print run or ExpExcel leaves
        ' curItem wherever it stopped.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        ' Margins are set on DefaultPageSettings only the first time; later runs keep whatever
        ' margins the document holds by then.
        If Not isfirst Then


            print.docPrint.DefaultPageSettings.Margins.Right = 80
            print.docPrint.DefaultPageSettings.Margins.Left = 80
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If

        ' Forces the first PrintPage of this run to re-measure font heights against the printer's
        ' Graphics and recompute the page totals.
        needCalcHeight = True
        thisPage = 1
        printed = 0
    End Sub
    ''' <summary>
    ''' Releases the fonts and pen from BeginPrint; nothing draws with them after the job ends until
    ''' BeginPrint makes new ones.
    ''' </summary>
    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub


    ''' <summary>
    ''' Each call emits one physical page. Pages not listed in allowPages are laid out silently
    ''' inside the loop, consuming their rows, until a selected page has been drawn or the data runs
    ''' out.
    ''' </summary>
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds
        measureSize.Height = margin.Height

        ' The last column takes whatever width remains, so the five columns always span the margin
        ' exactly; a 667-wide margin gives 667 - 310 = 357.
        fields(4).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width
        ' Heights are measured only on the first page of a run and are set before GetAllpages is
        ' called.
        If needCalcHeight Then
            iCaption = fontCaption.GetHeight(gdi)
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)
            ' Bottom edge of the margin area, kept as the y position for PrintTail.
            iTailY = e.MarginBounds.Bottom

            GetAllpages(gdi)
            needCalcHeight = False

        End If
        Dim i As Integer, y As Integer, w As Integer


        Do
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top
            ' An empty allowPages means every page is printed; otherwise only the listed page
            ' numbers are drawn.
            needPrint = allowPages.Count = 0 OrElse allowPages.Contains(thisPage)
            PrintCaption(gdi)
            PrintHead(gdi)
            ' Records the top of the title band so the vertical rules below run from the title's
            ' upper border down to the last row.
            y = curY
            PrintTitle(gdi)
            ' True means a row did not fit and curItem still points at it for the next page; False
            ' means the whole tree has been consumed.
            e.HasMorePages = PrintData(e)


            If needPrint Then


                ' Outer borders are drawn after the rows because only now is the final curY of the
                ' page known.
                gdi.DrawLine(boldPen, margin.Left, y, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, y, margin.Right, curY)

                w = curX
                ' Stops at Length-2 to draw only the four inner separators; the right edge is the
                ' margin line above. With curX = 80 they fall at x = 120, 270, 310 and 390.
                For i = 0 To fields.Length - 2
                    w += fields(i).width
                    gdi.DrawLine(Pens.Black, w, y, w, curY)
                Next

                ' The closing bold rule is drawn only under the last row of the report; earlier
                ' pages end with that row's own thin separator.
                If Not e.HasMorePages Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If
            End If
            ' Counts skipped pages too, so the "page n of total" header keeps the full-document
            ' numbering.
            thisPage += 1

            ' One drawn page per event; a skipped page loops back to lay out the next one on the
            ' same sheet without drawing.
            If needPrint Then Exit Do
            If Not e.HasMorePages Then Exit Do

        Loop
        ' When allowPages is empty its Count is 0 and printed never matches it, so HasMorePages
        ' stays as PrintData set it. With pages 2 and 5 selected, the run stops after the second
        ' emitted page even if data remains.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
        MyBase.PrintPage(sender, e)
    End Sub
    ''' <summary>
    ''' Makes no per-page changes, so each page uses the document's default page settings.
    ''' </summary>
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
    End Sub

    ''' <summary>
    ''' curY advances even when nothing is drawn, so skipped pages break at the same rows as drawn
    ''' ones.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption

        ' fmt is shared by every drawing method, so each resets FormatFlags and the alignments
        ' before use; otherwise a previous row's wrap mode would carry over.
        fmt.FormatFlags = Nothing
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        If needPrint Then gdi.DrawString("措施定额工程量计算式", fontCaption, Brushes.Black, rect, fmt)

        curY += iCaption
    End Sub
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead

        fmt.FormatFlags = Nothing
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Dim strTmp As String = ""
        PubJssClass.GetPrjName(strTmp)
        If needPrint Then gdi.DrawString("工程名称:" & strTmp, fontHead, Brushes.Black, rect, fmt)

        ' The second rectangle starts where the first ends, using the 4/5 width still held in
        ' rect.Width.
        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center

        rect.Width = margin.Width / 5
        rect.Height = iHead
        If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)

        curY += iHead

    End Sub
    ''' <summary>
    ''' Draws the band's top rule at curY and its bottom rule iTitle+1 lower, then moves curY
    ''' 2+iTitle+4 in total. With iTitle = 17 the rules sit at curY and curY+18, and rows start at
    ''' curY+23.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As Graphics)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
        curY += 2
        Dim x As Single = curX
        Dim i As Integer
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = Nothing
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        ' Titles are centered within the same per-column widths used for the data rows, so headers
        ' and cells line up.
        For i = 0 To fields.Length - 1
            rect.X = x
            rect.Width = fields(i).width
            If needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            x += fields(i).width
        Next
        curY += iTitle + 4
    End Sub
    Private Sub PrintTail(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = iTailY + 2
        rect.Width = margin.Width
        rect.Height = iTail
        fmt.FormatFlags = Nothing
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)

    End Sub

    ''' <summary>
    ''' Walks the tree in pre-order from curItem, printing each row via the level-specific function.
    ''' After a row fits, it moves to the first child, or climbs until some ancestor has a next
    ''' sibling. itemIdx(level) remembers the current child index at each depth so the walk can
    ''' resume on the next page.
    ''' </summary>
    Private Function PrintData(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
        Dim pass As Boolean = False
        Dim subitem As TreeListViewItem

        Do
            Select Case curItem.Level
                Case 0
                    pass = PrintLevel0(e.Graphics)
                Case 1
                    pass = PrintLevel1(e.Graphics)
                Case 2
                    pass = PrintLevel2(e.Graphics)
                Case 3
                    pass = PrintLevel3(e.Graphics)
                Case 4
                    pass = PrintLevel4(e.Graphics)
                ' Levels deeper than 4 reuse the level-1 layout.
                Case Else
                    pass = PrintLevel1(e.Graphics)
            End Select

            If pass Then

                ' Parents are printed before their children, so descending here never revisits a
                ' printed row.
                If curItem.ChildrenCount > 0 Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    subitem = curItem.Parent
                    Do
                        ' Roots have no Parent to step through; their siblings come from
                        ' data.Items, indexed by itemIdx(0). Passing the last root ends the
                        ' report.
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Items.Count - 1 Then Return False
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        End If
                        ' Example: a level-2 item that is its parent's last child makes curItem
                        ' the level-1 parent, and the loop then checks that parent's own siblings.
                        ' Ancestors are only passed through, never reprinted.
                        If itemIdx(curItem.Level) = subitem.Items.Count - 1 Then '若当前节点是它的父节点的最后一个节点
                            curItem = subitem
                            subitem = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = subitem.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    Loop
                End If
            Else
                ' curItem is left on the row that did not fit, so the next page begins with it.
                Return True
            End If
        Loop
    End Function
    ''' <summary>
    ''' Top-level row: drawn in the bold font. If CalcDataHeight returns False, the row is left for
    ''' the next page.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean

        If Not CalcDataHeight(gdi) Then Return False
        ' Items deeper than the chosen level are treated as printed and take no space; the walk
        ' still visits their children, which are skipped the same way.
        If curItem.Level > level Then Return True
        Dim i As Integer
        Dim x As Integer = curX
        If needPrint Then
            For i = 0 To fields.Length - 1
                ' A missing or empty cell still advances x, so later columns stay in their own
                ' slots.
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x += fields(i).width
                    Continue For
                End If
                If fields(i).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                ' Columns 0 and 2 are centered, column 3 is right-aligned, and columns 1 and 4 are
                ' left-aligned; levels 3 and 4 differ only in column 1.
                Select Case i
                    Case 0 'id
                        fmt.Alignment = StringAlignment.Center
                    Case 2 'danwei
                        fmt.Alignment = StringAlignment.Center
                    Case 3 'dorletor
                        fmt.Alignment = StringAlignment.Far
                    Case 1 'mingcheng
                        fmt.Alignment = StringAlignment.Near
                    Case 4 'jssz
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(i).LineAlignment

                rect.X = x
                rect.Y = curY
                rect.Width = fields(i).width
                ' Each cell uses its field's own actualHeight, while the row as a whole advances
                ' by actualHeight below.
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fbFont, Brushes.Black, rect, fmt)
                x += fields(i).width
            Next
        End If
        ' Advances whether or not the page is drawn, keeping skipped-page layout identical to
        ' printed layout.
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(System.Drawing.Pens.Black, curX, curY, margin.Right, curY)
        End If
        ' One extra unit for the separator line just drawn.
        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Level-1 row, and the fallback for levels above 4: same cells as level 0 in the regular font,
    ''' over a background fill.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        Dim i As Integer
        Dim x As Integer
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True
        x = curX
        If needPrint Then

            rect.X = curX
            rect.Y = curY
            rect.Width = 0
            rect.Height = actualHeight

            ' Summing all five widths gives the full margin width, because PrintPage made the last
            ' column the remainder.
            For i = 0 To fields.Length - 1
                rect.Width += fields(i).width
            Next

            gdi.FillRectangle(PubJssClass.bbKCol, rect)
            For i = 0 To fields.Length - 1

                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x += fields(i).width
                    Continue For
                End If
                If fields(i).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case i
                    Case 0 'id
                        fmt.Alignment = StringAlignment.Center
                    Case 2 'danwei
                        fmt.Alignment = StringAlignment.Center
                    Case 3 'dorletor
                        fmt.Alignment = StringAlignment.Far
                    Case 1 'mingcheng
                        fmt.Alignment = StringAlignment.Near
                    Case 4 'jssz
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(i).LineAlignment

                rect.X = x
                rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                x += fields(i).width
            Next
        End If
        curY += actualHeight
        If needPrint Then gdi.DrawLine(System.Drawing.Pens.Black, curX, curY, margin.Right, curY)
        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Level-2 row: regular font, no background, same alignments as levels 0 and 1.
    ''' </summary>
    Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim x As Integer = curX
        Dim i As Integer
        If needPrint Then
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x += fields(i).width
                    Continue For
                End If
                If fields(i).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case i
                    Case 0 'id
                        fmt.Alignment = StringAlignment.Center
                    Case 2 'danwei
                        fmt.Alignment = StringAlignment.Center
                    Case 3 'dorletor
                        fmt.Alignment = StringAlignment.Far
                    Case 1 'mingcheng
                        fmt.Alignment = StringAlignment.Near
                    Case 4 'jssz
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(i).LineAlignment

                rect.X = x
                rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                x += fields(i).width
            Next
        End If
        curY += actualHeight
        If needPrint Then gdi.DrawLine(System.Drawing.Pens.Black, curX, curY, margin.Right, curY)
        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Level-3 row: identical to level 2 except that column 1 is centered.
    ''' </summary>
    Private Function PrintLevel3(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim x As Integer = curX
        Dim i As Integer
        If needPrint Then
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x += fields(i).width
                    Continue For
                End If
                If fields(i).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case i
                    Case 0 'id
                        fmt.Alignment = StringAlignment.Center
                    Case 2 'danwei
                        fmt.Alignment = StringAlignment.Center
                    Case 3 'dorletor
                        fmt.Alignment = StringAlignment.Far
                    Case 1 'mingcheng
                        fmt.Alignment = StringAlignment.Center
                    Case 4 'jssz
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(i).LineAlignment

                rect.X = x
                rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                x += fields(i).width
            Next
        End If
        curY += actualHeight
        If needPrint Then gdi.DrawLine(System.Drawing.Pens.Black, curX, curY, margin.Right, curY)
        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Level-4 row: identical to level 2 except that column 1 is right-aligned like column 3.
    ''' </summary>
    Private Function PrintLevel4(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim x As Integer = curX
        Dim i As Integer
        If needPrint Then
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x += fields(i).width
                    Continue For
                End If
                If fields(i).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case i
                    Case 0 'id
                        fmt.Alignment = StringAlignment.Center
                    Case 2 'danwei
                        fmt.Alignment = StringAlignment.Center
                    Case 3 'dorletor
                        fmt.Alignment = StringAlignment.Far
                    Case 1 'mingcheng
                        fmt.Alignment = StringAlignment.Far
                    Case 4 'jssz
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(i).LineAlignment

                rect.X = x
                rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                x += fields(i).width
            Next
        End If
        curY += actualHeight
        If needPrint Then gdi.DrawLine(System.Drawing.Pens.Black, curX, curY, margin.Right, curY)
        curY += 1
        Return True
    End Function

    ''' <summary>
    ''' Exports the same pre-order walk as PrintData into an .xls workbook with no page breaks. It
    ''' rewrites curItem and itemIdx, which BeginPrint resets before any later print run.
    ''' </summary>
    Private Sub ExpExcel(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If isStudy() Then Return

        Dim sht As NPOI.HSSF.UserModel.HSSFSheet
        Dim dlg As New SaveFileDialog
        dlg.Filter = "计算式(*.xls)|*.xls"
        dlg.DefaultExt = "xls"
        dlg.Title = "导出Excel"
        dlg.FileName = "措施定额工程量计算式"
        ' Cancelling the dialog leaves everything untouched; no workbook is built.
        If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Return

        Dim fileName As String = dlg.FileName

        Dim book As NPOI.HSSF.UserModel.HSSFWorkbook = New NPOI.HSSF.UserModel.HSSFWorkbook
        sht = book.CreateSheet("列表1")
        ' Number used for the next overflow sheet's name; the first sheet is already created.
        Dim page As Integer = 2
        ExcelHead(book, sht, "措施定额工程量计算式")
        ' If SetStyle returns False, the export stops before any rows are written or any file is
        ' created.
        If Not SetStyle(book) Then Exit Sub

        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        ' Zero-based row 3 is the first data row, below the rows reserved for ExcelHead.
        Dim row As Integer = 3
        Dim isend As Boolean = False
        Dim subitem As TreeListViewItem

        Dim hrow As NPOI.HSSF.UserModel.HSSFRow
        Do
            ' As in printing, rows deeper than level are not written, but the walk still passes
            ' through them and their children.
            If curItem.Level <= level Then
                hrow = sht.CreateRow(row)
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(hrow)
                    Case 1
                        ExpLevel1(hrow)
                    Case 2
                        ExpLevel2(hrow)
                    Case 3
                        ExpLevel3(hrow)
                    Case 4
                        ExpLevel4(hrow)
                End Select
                row += 1
            End If
            ' Same advance as PrintData, except that reaching the end sets isend instead of
            ' returning, so the file is still written.
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                subitem = curItem.Parent
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            isend = True
                            Exit Do
                        End If
                        itemIdx(0) += 1
                        curItem = data.Items(itemIdx(0))
                        Exit Do
                    End If
                    If itemIdx(curItem.Level) = subitem.Items.Count - 1 Then '若当前节点是它的父节点的最后一个节点
                        curItem = subitem
                        subitem = curItem.Parent
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = subitem.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If isend Then Exit Do
            ' An .xls sheet holds 65536 rows (indexes 0 to 65535), so row 65536 would not fit; a
            ' new sheet with its own header takes over at row 3.
            If row > 65535 Then
                sht = book.CreateSheet("列表" & page)
                ExcelHead(book, sht, "措施定额工程量计算式")
                page += 1
                row = 3
            End If
        Loop

        Dim file As System.IO.FileStream
        ' FileMode.Create overwrites an existing file. An IOException, for example from a file
        ' already open in another program, shows a message and ends the export without the success
        ' notice.
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Create)
            book.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As System.IO.IOException
            If file IsNot Nothing Then file.Dispose()
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try
        book.Dispose()
        book = Nothing
        sht = Nothing

        MsgBox("导出报表成功")
    End Sub
    ''' <summary>
    ''' Writes each subitem as text into one cell, then pads with empty style1 cells up to index 4,
    ''' so every row has cells 0 to 4. Columns 1 and 4 get style2, columns 0 and 2 style1, and
    ''' column 3 style3.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1 'mingcheng
                    cell.CellStyle = style2
                Case 4 'jssz
                    cell.CellStyle = style2
                Case 0 'id
                    cell.CellStyle = style1
                Case 2 'danwei
                    cell.CellStyle = style1
                Case 3 'dorletor
                    cell.CellStyle = style3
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
    ''' <summary>
    ''' Same cell values and styles as ExpLevel0; levels 0 to 2 are exported identically.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1 'mingcheng
                    cell.CellStyle = style2
                Case 4 'jssz
                    cell.CellStyle = style2
                Case 0 'id
                    cell.CellStyle = style1
                Case 2 'danwei
                    cell.CellStyle = style1
                Case 3 'dorletor
                    cell.CellStyle = style3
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
    ''' <summary>
    ''' Same cell values and styles as ExpLevel0 and ExpLevel1.
    ''' </summary>
    Private Sub ExpLevel2(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1 'mingcheng
                    cell.CellStyle = style2
                Case 4 'jssz
                    cell.CellStyle = style2
                Case 0 'id
                    cell.CellStyle = style1
                Case 2 'danwei
                    cell.CellStyle = style1
                Case 3 'dorletor
                    cell.CellStyle = style3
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
    ''' <summary>
    ''' Column 1 takes style1 like columns 0 and 2, matching the centered name column in
    ''' PrintLevel3.
    ''' </summary>
    Private Sub ExpLevel3(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 4 'jssz
                    cell.CellStyle = style2
                Case 0 'id
                    cell.CellStyle = style1
                Case 1 'mingcheng
                    cell.CellStyle = style1
                Case 2 'danwei
                    cell.CellStyle = style1
                Case 3 'dorletor
                    cell.CellStyle = style3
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

    ''' <summary>
    ''' Column 1 shares style3 with column 3, matching PrintLevel4, where both are right-aligned.
    ''' </summary>
    Private Sub ExpLevel4(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 4 'jssz
                    cell.CellStyle = style2
                Case 0 'id
                    cell.CellStyle = style1
                Case 1 'mingcheng
                    cell.CellStyle = style3
                Case 2 'danwei
                    cell.CellStyle = style1
                Case 3 'dorletor
                    cell.CellStyle = style3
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
