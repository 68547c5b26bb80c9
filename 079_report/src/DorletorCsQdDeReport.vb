' Prints and previews a five-column hierarchical list taken from a TreeListView, and exports the
' same rows to an .xls workbook via NPOI. Init wires the print and export handlers and Clear
' removes them. Each print job runs BeginPrint (fonts, first item, counters), then PrintPage once
' per emitted page, then EndPrint (disposal). PrintPage lays out caption, header, column titles
' and rows, keeping position in the shared curItem/itemIdx cursor. PrintData and ExpExcel both
' walk the tree depth-first with that cursor, writing only items whose Level does not exceed
' level.
Imports NPOI.HSSF.UserModel
Imports NPOI
Imports NPOI.HSSF.Util
Imports System.Drawing.Printing
Imports System.Windows.Forms.TreeListView
Public Class DorletorCsQdDeReport
    Inherits ReportBaseClass
    Private needPrint As Boolean
    Private printed As Integer = 0
    ''' <summary>
    ''' Returns False for an empty list before calling the base Init, so no handlers are attached;
    ''' callers should then skip Clear, which removes handlers unconditionally.
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As Drawing.Printing.PrintDocument, ByVal levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then
            Return False
        End If

        Call MyBase.Init(data, docPrint, levelnum)

        ' Handlers attached here must match the RemoveHandler calls in Clear one for one, or a
        ' reused print object would fire this report twice.
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings


        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

        Call SetFields()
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
    ''' Column 2 gets a placeholder width; PrintPage recomputes it on every page so the five columns
    ''' fill the margin width exactly.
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
    ''' <summary>
    ''' Set after the first BeginPrint so the default margins are forced only once; later print runs
    ''' keep any margins changed in page setup.
    ''' </summary>
    Private isfirst As Boolean = False
    ''' <summary>
    ''' Runs at the start of every print or preview job, so objects disposed by the previous
    ''' EndPrint are recreated here before PrintPage uses them.
    ''' </summary>
    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9, FontStyle.Regular)
        fontTail = New Font("宋体", 9, FontStyle.Regular)
        fontData = New Font("宋体", 9, FontStyle.Regular)
        fbFont = New Font("宋体", 9, FontStyle.Bold)

        boldPen = New Pen(Color.Black, 1)

        ' Rewinds the traversal cursor to the first top-level item; without this a second preview
        ' would continue from where the last job stopped.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        If Not isfirst Then
            print.docPrint.DefaultPageSettings.Margins.Right = 50
            print.docPrint.DefaultPageSettings.Margins.Left = 100
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If

        ' Forces PrintPage to re-measure font heights and call GetAllpages on the first page of
        ' this job.
        needCalcHeight = True

        thisPage = 1
        printed = 0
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
    ''' <summary>
    ''' Fills one physical page. When allowPages is non-empty, unselected pages are laid out without
    ''' drawing, which advances the cursor and thisPage, and the loop moves on until it reaches a
    ''' selected page or the data ends.
    ''' </summary>
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.X
        curY = e.MarginBounds.Y
        margin = e.MarginBounds
        '计算左右边界
        measureSize.Height = margin.Height

        ' Column 2 absorbs the remaining width: with a 700-unit margin width it becomes 700 - 40 -
        ' 100 - 80 - 40 = 440.
        fields(2).width = margin.Width - fields(0).width - fields(1).width - fields(4).width - fields(3).width
        ' Heights depend on the printer Graphics, so they are measured on the first page of a job
        ' only, not in BeginPrint.
        If needCalcHeight Then
            iCaption = fontCaption.GetHeight(gdi)
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)


            ' The bottom of the margin area is the footer's top edge.
            iTailY = e.MarginBounds.Bottom

            GetAllpages(gdi)
            needCalcHeight = False
        End If

        Dim topY As Integer
        Dim i As Integer
        Dim fX As Integer
        Do
            curX = e.MarginBounds.X
            curY = e.MarginBounds.Y
            If Not allowPages.Count = 0 Then
                needPrint = allowPages.Contains(CStr(thisPage))
            Else
                needPrint = True
            End If

            PrintCaption(gdi)
            PrintHead(gdi)


            ' Remembers where the title block starts, so the vertical grid lines drawn later run
            ' from the title's top rule down to the last row.
            topY = CInt(curY)

            PrintTitle(gdi)

            ' PrintData returns True when rows remain that did not fit, which is exactly the
            ' HasMorePages signal.
            e.HasMorePages = PrintData(e)


            If needPrint Then
                gdi.DrawLine(boldPen, margin.Left, topY, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, topY, margin.Right, curY)
                '绘制竖线
                fX = CInt(curX)
                ' Stops one short of the last column because the right border is drawn with the
                ' bold pen above. With widths 40, 100, 440, 40, 80 the inner lines fall at offsets
                ' 40, 140, 580 and 620.
                For i = 0 To fields.Length - 2
                    fX = CInt(fX + fields(i).width)
                    gdi.DrawLine(Pens.Black, fX, topY, fX, curY)
                Next

                ' The closing bold rule is drawn only under the final row of the whole report.
                If Not e.HasMorePages Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If

            End If

            ' Counts laid-out pages, skipped ones included, so the page number printed in the
            ' header matches the full-report numbering.
            thisPage += 1

            If needPrint Then
                Exit Do
            End If

            If Not e.HasMorePages Then
                Exit Do
            End If
        Loop
        ' Counts pages actually emitted. Once it equals the number of selected pages the job is
        ' ended, even if data remains.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
        Call MyBase.PrintPage(sender, e)
    End Sub
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
    End Sub
    ''' <summary>
    ''' Centers the fixed report caption across the full margin width and advances curY by its
    ''' height, whether or not the page is drawn.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        If needPrint Then gdi.DrawString("措施项目清单与定额", fontCaption, Brushes.Black, rect, fmt)

        curY += iCaption
    End Sub
    ''' <summary>
    ''' Splits the header line: the project name gets the left four fifths, and the right-aligned
    ''' "page N of total" text gets the last fifth.
    ''' </summary>
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center

        Dim strPrjName As String = ""
        Call PubJssClass.GetPrjName(strPrjName)
        If needPrint Then gdi.DrawString("工程名称:" & strPrjName, fontHead, Brushes.Black, rect, fmt)

        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        ' print.pages is the total computed for the job, while thisPage is the running number
        ' incremented in PrintPage.
        If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)

        curY += iHead
    End Sub
    ''' <summary>
    ''' Draws bold rules above and below the title row, then the column titles centered in each
    ''' field's width.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As Graphics)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)

        ' The 2-unit offset and the extra 4 added after the loop keep the text off the rules. Rows
        ' start iTitle + 6 below the original curY, five units under the lower rule.
        curY += 2

        Dim i As Integer
        Dim fX As Single
        fX = curX
        rect.Y = curY
        rect.Height = iTitle


        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        For i = 0 To fields.Length - 1
            rect.X = fX
            rect.Width = fields(i).width
            If needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            fX += fields(i).width
        Next
        curY += iTitle + 4
    End Sub
    ''' <summary>
    ''' Right-aligns a numbered footer just below iTailY, the bottom margin edge.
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
    ''' Prints rows until one does not fit (returns True) or the tree is exhausted (returns False).
    ''' Traversal is pre-order: first child if any, else next sibling, else climb through parents
    ''' until one has a next sibling.
    ''' </summary>
    Private Function PrintData(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
        Dim finished As Boolean = False
        Dim parent As TreeListViewItem
        While True
            Select Case curItem.Level
                Case 0
                    finished = PrintLevel0(e.Graphics)
                Case 1
                    finished = PrintLevel1(e.Graphics)
                ' Items deeper than level 1 use the level-1 layout; each layout function itself
                ' returns True without drawing when the item is deeper than the level setting.
                Case Else
                    finished = PrintLevel1(e.Graphics)
            End Select

            If finished Then
                ' Entering a child resets the index kept for that depth; itemIdx holds the current
                ' position among siblings at each level.
                If curItem.ChildrenCount > 0 Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    parent = curItem.Parent
                    Do While True
                        ' At top level the siblings are data.Items. Reaching the last one ends the
                        ' data, and PrintPage then receives False for HasMorePages.
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Items.Count - 1 Then
                                Return False
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                                Exit Do
                            End If
                        Else
                            ' The last child was processed, so the cursor climbs one level and the
                            ' loop tests the parent's own siblings.
                            If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                                curItem = parent
                                parent = curItem.Parent
                            Else
                                itemIdx(curItem.Level) += 1
                                curItem = parent.Items(itemIdx(curItem.Level))
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            Else
                ' The row did not fit, so curItem is left unchanged and the same row is retried
                ' first on the next page.
                Return True
            End If
        End While
    End Function

    ''' <summary>
    ''' Draws one top-level row in the bold font. A False result from CalcDataHeight stops the page
    ''' without drawing or advancing. Empty or missing sub-items leave their cell blank but still
    ''' advance the x position.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        Dim i As Integer
        Dim fX As Integer

        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        ' Items beyond the level setting count as done, so traversal moves past them without using
        ' vertical space.
        If curItem.Level > level Then
            Return True
        End If

        fX = CInt(curX)

        If needPrint Then
            '绘制表格内容
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    fX = CInt(fX + fields(i).width)
                Else
                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    ' Sequence and unit columns are centered, quantity is right-aligned, and code
                    ' and name are left-aligned.
                    Select Case i
                        Case 0, 3
                            fmt.Alignment = StringAlignment.Center
                        Case 4
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 2, 5
                            fmt.Alignment = StringAlignment.Near
                    End Select
                    fmt.LineAlignment = fields(i).LineAlignment
                    rect.X = fX
                    rect.Y = curY
                    rect.Width = fields(i).width
                    rect.Height = fields(i).actualHeight
                    gdi.DrawString(curItem.SubItems(i).Text, Me.fbFont, Brushes.Black, rect, fmt)
                    fX = CInt(fX + fields(i).width)
                End If
            Next
        End If


        ' Advances by the row height computed in CalcDataHeight, then draws the row's bottom rule
        ' and steps 1 unit past it.
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1

        Return True
    End Function

    ''' <summary>
    ''' Same layout as PrintLevel0 but with the regular data font; used for level 1 and for every
    ''' deeper level.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        Dim i As Integer
        Dim fX As Integer
        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        If curItem.Level > level Then
            Return True
        End If


        fX = CInt(curX)

        If needPrint Then
            '绘制表格内容
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    fX = CInt(fX + fields(i).width)
                Else
                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        Case 0, 3
                            fmt.Alignment = StringAlignment.Center
                        Case 4
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 2, 5
                            fmt.Alignment = StringAlignment.Near
                    End Select
                    fmt.LineAlignment = fields(i).LineAlignment
                    rect.X = fX
                    rect.Y = curY
                    rect.Width = fields(i).width
                    rect.Height = fields(i).actualHeight
                    gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                    fX = CInt(fX + fields(i).width)
                End If
            Next
        End If


        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Writes every row within the level setting to a new .xls file, then reports success in a
    ''' message box. Nothing is written if isStudy returns True or the dialog is cancelled.
    ''' </summary>
    Private Sub ExpExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        If isStudy() Then
            Return
        End If

        Dim sfd As New SaveFileDialog
        sfd.Filter = ("计算式(*.xls)|*.xls")
        sfd.DefaultExt = "xls"
        sfd.Title = "导出Excel"
        sfd.FileName = "措施项目清单与定额"


        If sfd.ShowDialog() = DialogResult.Cancel Then
            Return
        End If
        Dim strPath As String
        strPath = sfd.FileName

        Dim sheet As HSSFSheet

        Dim book As HSSFWorkbook
        book = New HSSFWorkbook
        sheet = book.CreateSheet("列表1")

        Dim iSheet As Integer = 2
        ExcelHeadCsResult(book, sheet, "措施项目清单与定额")

        ' A False result from SetStyle aborts before any rows are written or a file is created.
        If Not SetStyle(book) Then
            Return
        End If

        ' Resets the same cursor the printer uses, so an export during preview changes the print
        ' position shared with it.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        ' Data rows start at row index 3 on each sheet, below the rows ExcelHeadCsResult writes.
        Dim iRow As Integer = 3
        Dim finished As Boolean = False
        Dim parent As TreeListViewItem
        Dim row As HSSFRow
        Do While True
            ' Items deeper than level are still traversed so their descendants are visited, but
            ' they produce no row.
            If curItem.Level <= level Then
                row = sheet.CreateRow(iRow)
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(row)
                    Case 1
                        ExpLevel1(row)
                    ' Items deeper than level 1 are exported with ExpLevel0, which writes the same
                    ' cells and styles as ExpLevel1.
                    Case Else
                        ExpLevel0(row)
                End Select
                iRow += 1
            End If


            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                parent = curItem.Parent
                Do While True
                    If curItem.Level = 0 Then
                        ' The last top-level item with no remaining children ends the walk. This
                        ' mirrors PrintData, but with a flag because there is no page to return
                        ' to.
                        If itemIdx(0) = data.Items.Count - 1 Then
                            finished = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        End If
                    Else
                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If finished Then
                Exit Do
            End If

            ' The .xls format allows 65,536 rows per sheet, so after row index 65535 a new sheet
            ' with its own header is started. Sheets are numbered from 2, and data again starts at
            ' row 3.
            If iRow > 65535 Then
                sheet = book.CreateSheet("列表" & iSheet)
                ExcelHeadCsResult(book, sheet, "措施项目清单与定额")
                iSheet += 1
                iRow = 3
            End If
        Loop

        Dim file As System.IO.FileStream
        Try
            ' FileMode.Create overwrites any existing file. An IOException, typically because the
            ' file is open elsewhere, shows a message and returns without saving.
            file = New System.IO.FileStream(strPath, IO.FileMode.Create)
            book.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As System.IO.IOException
            If file IsNot Nothing Then file.Dispose()
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        End Try


        book.Dispose()
        book = Nothing
        sheet = Nothing
        MsgBox("导出报表成功")
    End Sub

    ''' <summary>
    ''' Copies each sub-item's text into a cell with the style matching the print alignment for that
    ''' column. Missing columns up to index 4 are filled with empty style1 cells, so every row has
    ''' at least five styled cells.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        If curItem.Level > level Then
            Return
        End If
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
    ''' Identical to ExpLevel0. Kept separate so level-1 rows can be styled differently without
    ''' affecting top-level rows.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        If curItem.Level > level Then
            Return
        End If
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
