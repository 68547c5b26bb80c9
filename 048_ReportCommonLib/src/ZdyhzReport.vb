' Prints a tree of report rows page by page and exports the same rows to Excel or PDF. Init stores
' the layout settings and hooks the print document's events and the Excel button to this class.
' The print path is PrintPage → PrintData → PrintLevel0/PrintLevel1, and the export paths repeat
' the same walk. That walk is depth-first over the tree, using the shared curItem and itemIdx
' cursor and writing only nodes whose level is at most level. A cell too tall for the page is
' split across pages. The split state lives in the m_ slice fields, which are passed ByRef so it
' survives between PrintPage calls. ExpExcel and ExpPdf start the walk again from the first node,
' writing rows from index 3 on and opening a new sheet once row index 65535 has been written.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports System.Text
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports DevExpress
Imports System
Imports System.Data
Imports System.IO

Public Class ZdyhzReport
    Inherits ReportBaseClass
    ''' <summary>
    ''' True when the page being laid out is actually drawn; when False the rows are still measured
    ''' and the cursor still advances, so pages outside allowPages are skipped without losing
    ''' position.
    ''' </summary>
    Private needPrint As Boolean
    Private m_adaptiveColumnPosition As Boolean = False
    Private m_reportMode As ReportMode = ReportMode.ZDYHZ

    ''' <summary>
    ''' Slice state for a cell whose text does not fit on one page: start index and length of the
    ''' substring being drawn, and whether this is its last slice. It is kept across PrintPage calls
    ''' so the next page resumes the same node.
    ''' </summary>
    Private m_strContentIndex As Integer = 0
    Private m_len As Integer = 0
    Private m_isEnd As Boolean = False
    ''' <summary>
    ''' Further slice state handed ByRef to CalcZdyDataHeight with the values above; -1 and Nothing
    ''' are the values before any split.
    ''' </summary>
    Private m_formerFieldIndex As Integer = -1
    Private m_formerTreelistViewItem As TreeListNode = Nothing

    ''' <summary>
    ''' Returns False and stores nothing when the tree has no top-level nodes, so callers must check
    ''' the result before printing or exporting.
    ''' </summary>
    Public Overloads Function Init(ByRef data As TreeList, ByRef docPrint As PrintDocument, levelnum As Integer, titleName As String, tlColumnCol As TreeListColumnCollection,
                         adaptiveColumnPosition As Boolean, landScape As Boolean, fillWidthColumnIndex As Integer, reportMode As ReportMode, isColumnWidthConfiguration As Boolean,
                         dicColumnData As Dictionary(Of String, ReportColumnSettingData)) As Boolean
        If data.Nodes.Count = 0 Then Return False
        m_landScape = landScape
        m_titleName = titleName
        m_fillWidthColumnIndex = fillWidthColumnIndex
        m_reportMode = reportMode
        m_tlColumnCol = tlColumnCol
        m_adaptiveColumnPosition = adaptiveColumnPosition
        m_isColumnWidthConfiguration = isColumnWidthConfiguration
        m_dicColumnData = dicColumnData
        MyBase.Init(data, docPrint, levelnum)

        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel
        ' Column layout comes from the tree's columns; the last field's width is later overwritten
        ' on every page to fill the margin.
        SetFields(tlColumnCol, adaptiveColumnPosition)
        Return True
    End Function

    ''' <summary>
    ''' Handles one physical page, but may lay out several logical pages in its loop when a page
    ''' list restricts which ones are drawn.
    ''' </summary>
    Protected Shadows Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds
        measureSize.Height = margin.Height
        m_totalPrintWidth = margin.Width
        ' Makes the last column take whatever width the others leave. For example, with a 700-wide
        ' margin and widths 100, 150, 200 before it, the last column becomes 700-100-150-200 =
        ' 250.
        For i = 0 To fields.Length - 2
            If i = 0 Then
                fields(fields.Length - 1).width = margin.Width - fields(i).width
            Else
                fields(fields.Length - 1).width -= fields(i).width
            End If
        Next
        ' Font heights and the page count are measured once, on the first page, because they need
        ' a Graphics object that only exists during printing.
        If needCalcHeight Then
            iCaption = fontCaption.GetHeight(gdi)
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)
            iTailY = e.MarginBounds.Bottom
            GetZdyAllpages(gdi, margin.Height, 50)
            needCalcHeight = False
        End If
        ' Each pass lays out one logical page. Pages not in allowPages are built with needPrint
        ' False, so nothing is drawn but curItem and the slice state move on, and the loop goes to
        ' the next page on the same Graphics.
        Do
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top
            needPrint = allowPages.Count = 0 OrElse allowPages.Contains(thisPage)
            PrintCaption(gdi)
            PrintHead(gdi)
            ' oldy marks the top of the title band, so the vertical borders below run from the
            ' column titles down to the last row drawn.
            Dim oldy As Integer = curY
            PrintTitle(gdi)
            ' PrintData returns True when rows remain, either because the next row did not fit or
            ' because a split cell still has text left.
            e.HasMorePages = PrintData(e)
            If needPrint Then
                gdi.DrawLine(boldPen, margin.Left, oldy, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, oldy, margin.Right, curY)
                Dim j As Integer
                Dim pageX As Integer = curX
                ' Thin separators are placed at the running sum of column widths, so they line up
                ' with where PrintLevel0/1 advanced curX for each cell.
                For j = 0 To fields.Length - 2
                    pageX += fields(j).width
                    gdi.DrawLine(Pens.Black, pageX, oldy, pageX, curY)
                Next
                ' The closing bold line under the table is drawn only on the last page; other
                ' pages end with the row rule.
                If e.HasMorePages = False Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If
            End If
            thisPage += 1
            ' Stops after a drawn page, or when data is exhausted even if the last page was not
            ' one of the requested ones.
            If needPrint OrElse Not e.HasMorePages Then Exit Do
        Loop
        ' printed counts pages actually emitted. When it reaches the number of requested pages,
        ' printing ends even if rows remain.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
        MyBase.PrintPage(sender, e)
    End Sub

    ''' <summary>
    ''' Every title is wrapped to its column width and measured first, so the band height is the
    ''' tallest title, never less than iTitle. For example, with iTitle 14 and one title wrapping to
    ''' two lines of 14, every title is drawn centred in a 28-high band.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As Graphics)
        gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        curY += 2
        Dim X As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        Dim j As Integer
        Dim maxHeight As Single = iTitle
        For j = 0 To fields.Length - 1
            rect.X = X
            rect.Width = fields(j).width
            Dim h As Single = gdi.MeasureString(fields(j).title, fontTitle, rect.Width, fmt).Height
            maxHeight = Math.Max(maxHeight, h)
        Next

        For j = 0 To fields.Length - 1
            rect.X = X
            rect.Width = fields(j).width
            rect.Height = maxHeight
            gdi.DrawString(fields(j).title, fontTitle, Brushes.Black, rect, fmt)
            X += fields(j).width
        Next

        ' The 4 extra points leave room under the titles, and the bold rule is drawn 1 below the
        ' new curY so the first data row starts just under it.
        curY += maxHeight + 4
        gdi.DrawLine(boldPen, curX, curY + 1, margin.Right, curY + 1)
    End Sub

    ''' <summary>
    ''' Prints nodes until one does not fully fit. It walks the tree depth-first: first child, else
    ''' next sibling, else climb to the parent and try its next sibling. It returns False only after
    ''' the last top-level node is done.
    ''' </summary>
    Private Function PrintData(e As PrintPageEventArgs) As Boolean
        Dim over As Boolean = False
        Do
            Select Case curItem.Level
                Case 0
                    ' Level 0 rows get the subtotal/total shading; level 1 and deeper rows all go
                    ' through PrintLevel1.
                    over = PrintLevel0(50, e.Graphics, m_strContentIndex, m_len, m_isEnd, m_formerFieldIndex, m_formerTreelistViewItem)
                Case 1
                    over = PrintLevel1(50, e.Graphics, m_strContentIndex, m_len, m_isEnd, m_formerFieldIndex, m_formerTreelistViewItem)
                Case Else
                    over = PrintLevel1(50, e.Graphics, m_strContentIndex, m_len, m_isEnd, m_formerFieldIndex, m_formerTreelistViewItem)
            End Select

            ' The cursor is not advanced when a row is unfinished, so the next page starts with
            ' the same node and continues its split cell.
            If Not over Then Return True
            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                ' itemIdx holds, per level, the index of the current node among its siblings; it
                ' drives the sibling step below.
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            Return False
                        End If
                        itemIdx(0) += 1
                        curItem = data.Items(itemIdx(0))
                        Exit Do
                    Else
                        ' When the node is the last child, climb one level and repeat the test
                        ' there, so several levels can close in one step.
                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If
        Loop
    End Function

    ''' <summary>
    ''' Draws a level-0 row using CalcDataHeight only, with no splitting of cells across pages. It
    ''' returns False when the row does not fit, leaving curY unchanged.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        ' Nodes deeper than level count as printed but take no space, so the walk passes over
        ' them.
        If curItem.Level > level Then Return True
        Dim curX As Integer = Me.curX
        If needPrint Then
            Dim num As Integer
            Dim isStatisticRow As Boolean = False
            If curItem.SubItems(0).Text IsNot Nothing Then
                ' A first cell containing the subtotal or grand-total marker makes the whole row a
                ' statistic row, drawn over a coloured background strip.
                If curItem.SubItems(0).Text.Contains("小计") OrElse curItem.SubItems(0).Text.Contains("总计") Then
                    isStatisticRow = True
                End If
            End If
            If isStatisticRow Then
                '需要填充的背景色的长条
                Dim fillRect As New RectangleF
                fillRect.X = Me.curX
                fillRect.Y = Me.curY
                fillRect.Width = 0
                fillRect.Height = actualHeight
                ' The strip spans the sum of all column widths, the same width the table borders
                ' use.
                For num = 0 To fields.Length - 1
                    fillRect.Width += fields(num).width
                Next
                gdi.FillRectangle(PubJssClass.bbKCol, fillRect)
            End If
            For num = 0 To fields.Length - 1
                ' A missing or empty cell still advances curX by its column width, so later cells
                ' stay under their own titles.
                If curItem.SubItems.Count <= num OrElse curItem.SubItems(num).Text = "" Then
                    curX += fields(num).width
                    Continue For
                End If

                If fields(num).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case num
                    Case 0, 4
                        fmt.Alignment = StringAlignment.Center
                    Case 5
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 3
                        fmt.Alignment = StringAlignment.Near
                    Case Else
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.Alignment = StringAlignment.Center
                fmt.LineAlignment = fields(num).LineAlignment
                rect.X = curX
                rect.Y = Me.curY
                rect.Width = fields(num).width
                rect.Height = fields(num).actualHeight
                gdi.DrawString(curItem.SubItems(num).Text, fontData, Brushes.Black, rect, fmt)
                curX += fields(num).width
            Next
        End If
        ' The row advances by actualHeight, then by 1 more for the rule drawn under it.
        Me.curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, Me.curX, Me.curY, margin.Right, Me.curY)
        End If
        Me.curY += 1
        Return True
    End Function


    ''' <summary>
    ''' Draws a level-0 row that may be one slice of a row split across pages. CalcZdyDataHeight
    ''' sets fieldIndex, which starts at -1, to the column being sliced, and sets the ByRef slice
    ''' state. It returns False when nothing of the row fits on this page.
    ''' </summary>
    Private Function PrintLevel0(marginSize As Single, ByRef gdi As Graphics, ByRef strContentIndex As Integer, ByRef Len As Integer, ByRef isEnd As Boolean, ByRef formerFieldIndex As Integer, ByRef formerTreelistViewItem As TreeListNode) As Boolean
        Dim fieldIndex As Integer = -1
        If Not CalcZdyDataHeight(marginSize, gdi, fieldIndex, strContentIndex, Len, isEnd, formerFieldIndex, formerTreelistViewItem) Then Return False
        If curItem.Level > level Then Return True
        Dim curX As Integer = Me.curX
        If needPrint Then
            Dim num As Integer
            Dim isStatisticRow As Boolean = False
            If curItem.SubItems(0).Text IsNot Nothing Then
                If curItem.SubItems(0).Text.Contains("小计") OrElse curItem.SubItems(0).Text.Contains("总计") Then
                    isStatisticRow = True
                End If
            End If
            If isStatisticRow Then
                '需要填充的背景色的长条
                Dim fillRect As New RectangleF
                fillRect.X = Me.curX
                fillRect.Y = Me.curY
                fillRect.Width = 0
                fillRect.Height = actualHeight
                For num = 0 To fields.Length - 1
                    fillRect.Width += fields(num).width
                Next
                gdi.FillRectangle(PubJssClass.bbKCol, fillRect)
            End If

            ' The row height is the tallest field, and it is copied to actualHeight so the curY
            ' advance below matches what was drawn. For example, fields of 18, 40 and 22 give a
            ' 40-high row.
            Dim maxHeight As Integer = fields(0).actualHeight
            For num = 0 To fields.Length - 1
                maxHeight = Math.Max(maxHeight, fields(num).actualHeight)
            Next
            actualHeight = maxHeight
            For num = 0 To fields.Length - 1
                If curItem.SubItems.Count <= num OrElse curItem.SubItems(num).Text = "" Then
                    curX += fields(num).width
                    Continue For
                End If
                If fields(num).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case num
                    Case 0, 4
                        fmt.Alignment = StringAlignment.Center
                    Case 5
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 3
                        fmt.Alignment = StringAlignment.Near
                    Case Else
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.Alignment = StringAlignment.Center
                fmt.Alignment = StringAlignment.Center
                fmt.LineAlignment = fields(num).LineAlignment
                rect.X = curX
                ' Text in level-0 rows starts 2 below the row top; level-1 rows draw from the top
                ' itself.
                rect.Y = Me.curY + 2
                rect.Width = fields(num).width
                rect.Height = maxHeight
                ' Only the sliced column draws a substring, from strContentIndex for Len
                ' characters. Other columns draw in full on the first slice, when strContentIndex
                ' is 0, and are left blank on later slices, so their text is not repeated on each
                ' page.
                If fieldIndex = num Then
                    gdi.DrawString(curItem.SubItems(num).Text.Substring(strContentIndex, Len), fontData, Brushes.Black, rect, fmt) '实时计算
                Else
                    If strContentIndex = 0 Then
                        gdi.DrawString(curItem.SubItems(num).Text, fontData, Brushes.Black, rect, fmt) '实时计算
                    Else
                        gdi.DrawString("", fontData, Brushes.Black, rect, fmt)
                    End If
                End If
                curX += fields(num).width
            Next
        End If
        Me.curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, Me.curX, Me.curY, margin.Right, Me.curY)
        End If
        Me.curY += 1
        ' If no column was split, or this was the final slice, the slice state is reset for the
        ' next node and True lets PrintData move on. Otherwise False ends the page with the same
        ' node current.
        If fieldIndex = -1 OrElse isEnd Then
            strContentIndex = 0
            Len = 0
            isEnd = False
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same slicing and page logic as the split-aware PrintLevel0, but with no statistic-row
    ''' shading. Row height is measured from 0, not from the first field, and text is drawn from the
    ''' row top.
    ''' </summary>
    Private Function PrintLevel1(marginSize As Single, ByRef gdi As Graphics,
         ByRef strContentIndex As Integer, ByRef Len As Integer, ByRef isEnd As Boolean, ByRef formerFieldIndex As Integer, ByRef formerTreelistViewItem As TreeListNode) As Boolean
        Dim fieldIndex As Integer = -1
        If Not CalcZdyDataHeight(marginSize, gdi, fieldIndex, strContentIndex, Len, isEnd, formerFieldIndex, formerTreelistViewItem) Then Return False
        If curItem.Level > level Then Return True
        Dim curX As Integer = Me.curX
        If needPrint Then
            Dim num As Integer
            Dim maxHeight As Integer = 0
            For num = 0 To fields.Length - 1
                maxHeight = Math.Max(maxHeight, fields(num).actualHeight)
            Next
            ' actualHeight is set only when the row is drawn; on pages that are only laid out,
            ' curY advances by whatever height is already in actualHeight.
            actualHeight = maxHeight
            For num = 0 To fields.Length - 1
                If curItem.SubItems.Count <= num OrElse curItem.SubItems(num).Text = "" Then
                    curX += fields(num).width
                    Continue For
                End If
                If fields(num).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case num
                    Case 0, 4
                        fmt.Alignment = StringAlignment.Center
                    Case 5
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 3
                        fmt.Alignment = StringAlignment.Near
                    Case Else
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.Alignment = StringAlignment.Center
                fmt.LineAlignment = fields(num).LineAlignment
                rect.X = curX
                rect.Y = Me.curY
                rect.Width = fields(num).width
                rect.Height = maxHeight
                ' The same rule as for level-0 rows: a substring for the split column, full text
                ' only on the first slice, blanks afterwards.
                If fieldIndex = num Then
                    gdi.DrawString(curItem.SubItems(num).Text.Substring(strContentIndex, Len), fontData, Brushes.Black, rect, fmt) '实时计算
                Else
                    If strContentIndex = 0 Then
                        gdi.DrawString(curItem.SubItems(num).Text, fontData, Brushes.Black, rect, fmt) '实时计算
                    Else
                        gdi.DrawString("", fontData, Brushes.Black, rect, fmt)
                    End If
                End If
                curX += fields(num).width
            Next
        End If
        Me.curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, Me.curX, Me.curY, margin.Right, Me.curY)
        End If
        Me.curY += 1
        ' Returning False while slices remain keeps PrintData on this node so the next page prints
        ' the following slice.
        If fieldIndex = -1 OrElse isEnd Then
            strContentIndex = 0
            Len = 0
            isEnd = False
            Return True
        End If

        Return False
    End Function

    '导出到Excel
    Public Sub ExpExcel(sender As Object, e As EventArgs)
        ' Cancelling the dialog returns before any workbook is built or any tree state is touched.
        Dim sfd As New SaveFileDialog
        sfd.Filter = "计算式(*.xlsx)|*.xlsx"
        sfd.DefaultExt = "xlsx"
        sfd.Title = "导出Excel"
        sfd.FileName = m_titleName
        If sfd.ShowDialog() = DialogResult.Cancel Then
            Return
        End If
        Dim fn As String = sfd.FileName

        Dim book As IWorkbook = New XSSFWorkbook
        Dim sheet As XSSFSheet = book.CreateSheet(m_titleName)
        Dim sheetNumber As Integer = 1
        ' The header is written before the data, and data rows start at index 3, below it.
        SetAdaptiveExcelHead(book, sheet, m_titleName, m_tlColumnCol, m_adaptiveColumnPosition, m_isColumnWidthConfiguration, m_dicColumnData)

        ' If SetStyle fails, the export stops silently with nothing written.
        If (Not SetStyle(CType(book, XSSFWorkbook))) Then Return

        ' The walk reuses the print cursor curItem and itemIdx, starting from the first top-level
        ' node, so after an export the cursor rests on the last node.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        Dim row As XSSFRow
        Dim index As Integer = 3
        Dim flag As Boolean = False
        Do
            ' Nodes deeper than level get no row, the same filter that printing applies, so the
            ' sheet matches the printed rows.
            If curItem.Level <= level Then
                row = sheet.CreateRow(index)
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(row)
                    Case 1
                        ExpLevel1(row)
                    Case Else
                        ExpLevel0(row)
                End Select
                index += 1
            End If
            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do
                    If curItem.Level = 0 Then
                        ' flag marks that the last top-level node has been handled; the merge runs
                        ' before the loop exits.
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            flag = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        End If
                    Else
                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If
            If flag Then
                '导出单元格合并
                MergeCellBySetting(m_tlColumnCol, m_dicColumnData, index - 1, sheet)
                Exit Do
            End If
            ' index is checked after it is incremented, so the last row written on a sheet has
            ' index 65535. The filled sheet is merged, and the rest continues on a new sheet named
            ' with the title plus 1, 2 and so on, with its own header and data again from row 3.
            If index > 65535 Then
                '导出单元格合并
                MergeCellBySetting(m_tlColumnCol, m_dicColumnData, index - 1, sheet)
                sheet = book.CreateSheet(m_titleName & sheetNumber)
                SetAdaptiveExcelHead(book, sheet, m_titleName, m_tlColumnCol, m_adaptiveColumnPosition, m_isColumnWidthConfiguration, m_dicColumnData)
                sheetNumber += 1
                index = 3
            End If
        Loop

        Dim file As FileStream
        Try
            ' FileMode.Create overwrites an existing file. An IOException, such as when the file
            ' is held open elsewhere, shows a message and returns without the success message.
            file = New FileStream(fn, FileMode.Create)
            book.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch e1 As IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        End Try
        book = Nothing
        sheet = Nothing
        MsgBox("导出报表成功", MsgBoxStyle.Information, "提示")


    End Sub

    ''' <summary>
    ''' Merges vertical runs of equal values in each column whose setting has IsMerge set, then
    ''' gives rows still below 30 points a height estimated from their text. Nothing happens when
    ''' the settings dictionary is Nothing or empty.
    ''' </summary>
    Private Sub MergeCellBySetting(tlColumnCol As TreeListColumnCollection,
                                   dicColumnData As Dictionary(Of String, ReportColumnSettingData),
                               ByVal maxRowIndex As Integer,
                               ByRef sheet As XSSFSheet)
        ' Data starts at row 3, so a maximum below 4 means at most one data row and nothing to
        ' merge.
        If maxRowIndex < 4 Then Return

        Dim rowheight As Integer = 30
        '合并表格行样式设置
        If (dicColumnData IsNot Nothing AndAlso dicColumnData.Count > 0) Then
            For Each columnSettingData As ReportColumnSettingData In dicColumnData.Values
                If (Not columnSettingData.IsMerge) Then
                    Continue For
                End If
                '取列索引
                Dim columnIndex As Integer = -1
                ' A setting is matched to a column by caption text. Its position is the column's
                ' VisibleIndex, so a setting with no matching caption, or matching a hidden
                ' column, gives a negative index and is skipped.
                For Each column As TreeListColumn In tlColumnCol
                    If (column.GetTextCaption = columnSettingData.ColumnName) Then
                        columnIndex = column.VisibleIndex
                        Exit For
                    End If
                Next

                If columnIndex < 0 Then Continue For
                ' A run starts at the first data row with its text, and each later row either
                ' extends it or closes it.
                Dim startVal As String = sheet.GetRow(3).Cells(columnIndex).ToString() '开始值
                Dim startRowIndex As Integer = 3 '开始行
                Dim endRowIndex As Integer = 3 '结束行
                Dim sameNumber As Integer = 1 '相同数量
                Dim maxheightr As Integer = 0 '行最大高度
                Dim length As Integer = 0

                For i = 4 To maxRowIndex
                    ' Rows or cells that are missing are passed over without closing the run, so a
                    ' merged range can span them.
                    If (sheet.GetRow(i) Is Nothing OrElse sheet.GetRow(i).Cells(columnIndex) Is Nothing) Then
                        Continue For
                    End If
                    If (sheet.GetRow(i).Cells(columnIndex).ToString = startVal) Then

                        Dim bytes As Integer = Encoding.UTF8.GetBytes(startVal).Length
                        ' VB's / is floating-point division. For example, 120 UTF-8 bytes gives 20
                        ' * (2 + 3) = 100 points, and a four-row run then gets max(100 / 4,
                        ' 30) per row.
                        maxheightr = Math.Max(20 * (bytes / 60 + 3), maxheightr)

                        sameNumber += 1
                        endRowIndex = i

                        ' The last row closes the run here, because the Else branch that normally
                        ' closes runs is never reached for it.
                        If (i = maxRowIndex) Then
                            If (sameNumber > 1) Then
                                sheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(startRowIndex, endRowIndex, columnIndex, columnIndex))
                                ' The end row first gets the run's full estimated height, but the
                                ' loop below then sets every row of the run, the end row too, to
                                ' the share max(maxheightr / sameNumber, 30).
                                sheet.GetRow(endRowIndex).HeightInPoints = maxheightr
                                rowheight = Math.Max(maxheightr / sameNumber, 30)

                                For j = startRowIndex To endRowIndex
                                    sheet.GetRow(j).HeightInPoints = rowheight
                                Next
                            End If
                        End If
                    Else
                        ' A value change closes the previous run. It is merged only if it holds at
                        ' least two rows, and the current row then starts a new run of one.
                        If (sameNumber > 1) Then
                            sheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(startRowIndex, endRowIndex, columnIndex, columnIndex))
                            sheet.GetRow(endRowIndex).HeightInPoints = maxheightr
                            rowheight = Math.Max(maxheightr / sameNumber, 30)

                            For j = startRowIndex To endRowIndex
                                sheet.GetRow(j).HeightInPoints = rowheight
                            Next
                        End If
                        startVal = sheet.GetRow(i).Cells(columnIndex).ToString
                        startRowIndex = i
                        endRowIndex = i
                        sameNumber = 1
                        maxheightr = 0
                    End If
                Next
            Next
            '过高的行 重新计算高度
            For i = 3 To maxRowIndex
                ' Rows lacking a first cell keep their height.
                If (sheet.GetRow(i) Is Nothing OrElse sheet.GetRow(i).Cells(0) Is Nothing) Then
                    Continue For
                End If
                '默认高度
                If (sheet.GetRow(i).HeightInPoints < 30) Then
                    '计算高度
                    Dim maxheight As Double = 0
                    '按显示列数
                    Dim showCellLen As Integer = 0
                    ' The number of cells checked is the count of settings not marked hidden,
                    ' taken from the first cells of the row in order.
                    For Each item As KeyValuePair(Of String, ReportColumnSettingData) In dicColumnData
                        If (Not item.Value.IsHide) Then
                            showCellLen += 1
                        End If
                    Next
                    For j = 0 To showCellLen - 1
                        ' Each visible cell is estimated at 20 * (characters / 60 + 1) points.
                        ' Rows whose estimate stays under 30 are raised to 30. For example, 15
                        ' characters gives 25, which is raised, while 45 characters gives 35,
                        ' which is used as the row height.
                        maxheight = Math.Max(maxheight, 20 * ((sheet.GetRow(i).Cells(j).ToString.Length / 60) + 1))
                    Next
                    If (maxheight < 30) Then
                        sheet.GetRow(i).HeightInPoints = 30
                    Else
                        sheet.GetRow(i).HeightInPoints = CSng(maxheight)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes one cell per SubItem, each in the column matching its index, so a row is as wide as
    ''' its node's SubItems list. Every cell gets style1.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As XSSFRow)
        Dim isStatisticRow As Boolean = False
        If curItem.SubItems(0).Text IsNot Nothing Then
            If curItem.SubItems(0).Text.Contains("小计") OrElse curItem.SubItems(0).Text.Contains("总计") Then
                isStatisticRow = True
            End If
        End If

        Dim j As Integer
        Dim cell As XSSFCell
        For j = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(j)
            cell.SetCellValue(curItem.SubItems(j).Text)
            cell.CellStyle = style1
        Next
    End Sub

    ''' <summary>
    ''' Writes a level-1 node the same way as ExpLevel0, one styled cell per SubItem.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As XSSFRow)
        Dim j As Integer
        Dim cell As XSSFCell
        For j = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(j)
            cell.SetCellValue(curItem.SubItems(j).Text)
            cell.CellStyle = style1
        Next
    End Sub

    '导出PDF
    Public Sub ExpPdf(tl As TreeList, title As String)
        ' Builds the same workbook as ExpExcel, but without merging or height adjustment. Its
        ' sheets are named with the title plus 1, 2 and so on from the first sheet.
        Dim sfd As New SaveFileDialog
        sfd.Filter = "计算式(*.pdf)|*.pdf"
        sfd.DefaultExt = "pdf"
        sfd.Title = "导出Excel"
        sfd.FileName = m_titleName
        If sfd.ShowDialog() = DialogResult.Cancel Then
            Return
        End If
        ' The chosen path keeps everything before its last dot and is given the ".xls" extension;
        ' that is the file that gets written.
        Dim fn As String = sfd.FileName.Substring(0, sfd.FileName.LastIndexOf(".")) & ".xls"

        Dim book As IWorkbook = New XSSFWorkbook
        Dim sheet As XSSFSheet = book.CreateSheet(m_titleName & "1")
        Dim sheetNumber As Integer = 2
        SetAdaptiveExcelHead(book, sheet, m_titleName, m_tlColumnCol, m_adaptiveColumnPosition, m_isColumnWidthConfiguration, m_dicColumnData)

        ' As in ExpExcel, a failed SetStyle ends the export with no file and no message.
        If (Not SetStyle(CType(book, XSSFWorkbook))) Then Return

        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        Dim row As XSSFRow
        Dim index As Integer = 3
        Dim flag As Boolean = False
        Do
            If curItem.Level <= level Then
                row = sheet.CreateRow(index)
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(row)
                    Case 1
                        ExpLevel1(row)
                    Case Else
                        ExpLevel0(row)
                End Select
                index += 1
            End If
            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            flag = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        End If
                    Else
                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If
            ' Unlike ExpExcel, the loop ends with no merge step, so rows keep their default
            ' heights.
            If flag Then Exit Do
            ' The same overflow rule as ExpExcel: after row index 65535 the next rows go to a new
            ' sheet with its own header.
            If index > 65535 Then
                sheet = book.CreateSheet(m_titleName & sheetNumber)
                SetAdaptiveExcelHead(book, sheet, m_titleName, m_tlColumnCol, m_adaptiveColumnPosition, m_isColumnWidthConfiguration, m_dicColumnData)
                sheetNumber += 1
                index = 3
            End If
        Loop

        Dim file As FileStream
        Try
            file = New FileStream(fn, FileMode.Create)
            book.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch e1 As IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出pdf文件")
            Return
        End Try
        book = Nothing
        sheet = Nothing
        Try
            MsgBox("导出pdf成功", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            MsgBox("导出失败", MsgBoxStyle.Information, "提示")
        End Try
    End Sub

    '导出PDF2
    Public Sub ExportPDF()
        ' Exports to PDF by printing the report document itself, so the same PrintPage, BeginPrint
        ' and EndPrint handlers attached in Init produce the pages.
        Try
            print.docPrint.PrinterSettings.PrintToFile = True
            print.docPrint.DocumentName = m_titleName

            ' If the selected printer's name does not contain "PDF", the first installed printer
            ' whose name does is chosen. If none does, the current printer is kept.
            If Not print.docPrint.PrinterSettings.PrinterName.Contains("PDF") Then
                Dim sPrinters As String
                For Each sPrinters In PrinterSettings.InstalledPrinters
                    If sPrinters.Contains("PDF") Then
                        print.docPrint.PrinterSettings.PrinterName = sPrinters
                        Exit For
                    End If
                Next
            End If
            ' Any exception from printer selection or printing is caught and reported as a
            ' failure; otherwise the success message follows the print call.
            print.docPrint.Print()
            MsgBox("导出pdf成功", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            MsgBox("导出失败", MsgBoxStyle.Information, "提示")
        End Try
    End Sub

End Class
