' Prints a five-column tree of quantity-calculation rows from a TreeListView to a paged print
' document, and exports the same rows to an .xls workbook through NPOI. Init hooks this class's
' handlers onto the print document and the export button and defines the columns. Clear unhooks
' exactly the same handlers. BeginPrint builds fonts and a pen and rewinds the shared cursor
' (curItem, itemIdx) to the first top-level item. Each PrintPage call then draws the caption,
' header and column titles and lets PrintData walk the tree depth-first until CalcDataHeight
' refuses a row, and EndPrint disposes of what BeginPrint created. ExpExcel rewinds the same
' cursor and walks the tree in the same order, writing one sheet row per item up to the chosen
' level.
Option Strict Off
Option Explicit On

Imports CadLib
Imports Func
Imports NPOI
Imports NPOI.SS
Imports NPOI.HSSF
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Public Class FbDeJJReport
    Inherits ReportBaseClass

    ''' <summary>
    ''' Set once per page pass: when False the page is still laid out, so the cursor and curY
    ''' advance exactly as if drawn, but nothing is painted; skipped pages therefore consume rows
    ''' and keep the page numbering right.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Pages actually emitted in the current print job; reset in BeginPrint and compared with
    ''' allowPages.Count to end the job once every requested page is out.
    ''' </summary>
    Private printed As Integer = 0
    ''' <summary>
    ''' Ensures the default margins are forced only on the first print run of this instance, so
    ''' margins changed later in the page setup survive later runs.
    ''' </summary>
    Private isfirst As Boolean = False

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns False for an empty tree without calling the base Init or attaching anything.
    ''' Handlers are attached after MyBase.Init, and each AddHandler has a matching RemoveHandler in
    ''' Clear; calling Init twice without Clear would attach every handler twice, and each print
    ''' event would then run twice.
    ''' </summary>
    Public Overloads Function Init(ByRef data As TreeListView, ByRef docPrint As System.Drawing.Printing.PrintDocument, ByVal levelnum As Integer) As Boolean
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
    ''' Detaches the five handlers attached by Init, using the same AddressOf targets so the
    ''' delegates match.
    ''' </summary>
    Public Overloads Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub

    ''' <summary>
    ''' ReDim fields(4) gives five columns, indices 0 to 4. The starting widths sum to 667
    ''' (40+150+40+80+357), but PrintPage recomputes column 4's width from the page, so 357 only
    ''' matters before the first page.
    ''' </summary>
    Private Sub SetFields()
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
        fields(4).width = 357
        fields(4).AutoWrap = True

    End Sub

    ''' <summary>
    ''' Fonts and the pen exist only for the length of a print job: they are created here and
    ''' disposed in EndPrint. The cursor rewinds to the first root item, and needCalcHeight,
    ''' thisPage and printed are reset, so a second job starts from the top with fresh metrics.
    ''' </summary>
    Protected Overloads Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)

        boldPen = New Pen(Color.Black, 1)

        curItem = data.Items.Item(0)
        itemIdx(curItem.Level) = 0
        ' PrintDocument margins are in hundredths of an inch, so this gives 0.8 inch at the sides
        ' and 1 inch at the top and bottom.
        If Not isfirst Then
            print.docPrint.DefaultPageSettings.Margins.Right = 80
            print.docPrint.DefaultPageSettings.Margins.Left = 80
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If

        needCalcHeight = True

        thisPage = 1

        printed = 0
    End Sub

    Protected Overloads Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub

    ''' <summary>
    ''' Column 4 takes whatever width the first four columns leave. Example: a Letter page is 850
    ''' wide, and with 80 margins MarginBounds.Width is 690, so column 4 becomes 690 - 40 - 150 - 40
    ''' - 80 = 380.
    ''' </summary>
    Protected Overloads Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics

        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top

        margin = e.MarginBounds
        measureSize.Height = margin.Height
        fields(4).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width

        ' Line heights and the page count are measured once per job, on the first page's Graphics.
        ' The title, head and tail heights get 2 units of padding. GetAllpages runs before any
        ' page is drawn.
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

        Dim iStartY As Integer
        Dim i As Integer
        Dim iEndX As Integer

        ' Repeats on the same Graphics until a requested page is drawn or the data runs out.
        ' allowPages holds page numbers as strings, hence CStr, and an empty list means every
        ' page. Example: with only "3" requested, the first call lays out pages 1 and 2 invisibly,
        ' advancing curItem past their rows, and then draws page 3.
        Do While True
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top

            needPrint = allowPages.Count = 0 OrElse allowPages.Contains(CStr(thisPage))

            PrintCaption(gdi)
            PrintHead(gdi)

            ' Vertical grid lines start at the top of the title band, so they run through the
            ' titles and all data rows down to the final curY.
            iStartY = curY

            PrintTitle(gdi)

            ' PrintData returns True when a row did not fit, leaving curItem on that row so the
            ' next page starts with it, and False when the tree is exhausted.
            e.HasMorePages = PrintData(e)

            If needPrint Then
                gdi.DrawLine(boldPen, margin.Left, iStartY, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, iStartY, margin.Right, curY)

                iEndX = curX
                ' Draws four thin separators at the right edges of columns 0 to 3; the right edge
                ' of column 4 is the bold margin line drawn above.
                For i = 0 To fields.Length - 2
                    iEndX = iEndX + fields(i).width
                    gdi.DrawLine(Pens.Black, iEndX, iStartY, iEndX, curY)
                Next

                ' The closing bold rule is drawn only under the last page's data; other pages end
                ' with the thin separator under their last row.
                If Not e.HasMorePages Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If
            End If

            thisPage = thisPage + 1

            ' A drawn page always ends the loop. A skipped page ends it only when no data is left,
            ' so the loop cannot spin past the end of the tree.
            If needPrint Then
                Exit Do
            Else
                If e.HasMorePages = False Then Exit Do
            End If
        Loop

        ' With an empty allowPages, Count is 0 and printed is at least 1, so this never fires and
        ' only the end of the data stops the job.
        printed = printed + 1
        If printed = allowPages.Count Then e.HasMorePages = False

        MyBase.PrintPage(sender, e)
    End Sub

    Protected Overloads Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub

    ''' <summary>
    ''' curY advances by iCaption even when nothing is drawn, keeping invisible pages the same
    ''' height as drawn ones.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        If needPrint Then gdi.DrawString("分部定额工程量计算式", fontCaption, Brushes.Black, rect, fmt)

        curY = curY + iCaption
    End Sub

    ''' <summary>
    ''' Splits the header width 4:1. Example: 690 wide gives 552 for the project name, aligned left,
    ''' and 138 for the page counter, aligned right, from thisPage and print.pages.
    ''' </summary>
    Private Sub PrintHead(ByRef gdi As Graphics)
        Dim s As String
        Dim prjName As String = ""
        
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        PubJssClass.GetPrjName(prjName)
        s = "工程名称:" & prjName
        If needPrint Then gdi.DrawString(s, fontHead, Brushes.Black, rect, fmt)

        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)

        curY = curY + iHead
    End Sub

    ''' <summary>
    ''' Two bold rules bracket the title band, one at curY and one at curY+iTitle+1. Text starts 2
    ''' units lower and curY finally moves iTitle+6 in all, leaving a gap before the first data row.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As Graphics)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)

        curY += 2
        Dim x As Single = curX

        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        Dim i As Integer
        ' Titles are centred in each column's box, and the x positions use the same widths as the
        ' data rows so headings line up with the cells below.
        For i = 0 To fields.Length - 1
            rect.X = x
            rect.Width = fields(i).width


            If needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)

            x = x + fields(i).width
        Next

        curY = curY + iTitle + 4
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

    ''' <summary>
    ''' Prints rows in pre-order: the current item, then its first child if it has one, else its
    ''' next sibling, else climbing parents until an ancestor has a next sibling. itemIdx(level)
    ''' holds the current item's index among its siblings at each depth. Example: roots A (children
    ''' a1, a2) and B print in the order A, a1, a2, B. After a2, itemIdx(1)=1 is the last index, so
    ''' curItem climbs to A. Because A is at level 0, itemIdx(0) goes to 1 and curItem becomes B.
    ''' After B, itemIdx(0)=1 equals Count-1, so the function returns False.
    ''' </summary>
    Private Function PrintData(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
        Dim ret As Boolean = False
        Do While True
            Select Case curItem.Level
                Case 0
                    ret = PrintLevel0(e.Graphics)
                Case 1
                    ret = PrintLevel1(e.Graphics)
                Case 2
                    ret = PrintLevel2(e.Graphics)
                Case 3
                    ret = PrintLevel3(e.Graphics)
                Case 4
                    ret = PrintLevel4(e.Graphics)
                ' Levels deeper than 4 reuse the level 1 layout, including its background fill.
                Case Else
                    ret = PrintLevel1(e.Graphics)
            End Select

            ' A False from a level printer returns True at once without advancing, so the refused
            ' row is retried at the top of the next page.
            If ret Then
                If curItem.ChildrenCount > 0 Then
                    curItem = curItem.Items.Item(0)
                    itemIdx(curItem.Level) = 0
                Else
                    Dim node As TreeListViewItem = curItem.Parent
                    Do While True
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Items.Count - 1 Then
                                Return False
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items.Item(itemIdx(0))
                                Exit Do
                            End If
                        Else
                            ' node is curItem's parent; at the last sibling the walk climbs one
                            ' level and tests the parent in the next pass. The level-0 branch ends
                            ' the climb because roots are indexed through data.Items.
                            If itemIdx(curItem.Level) = node.Items.Count - 1 Then
                                curItem = node
                                node = curItem.Parent
                            Else
                                itemIdx(curItem.Level) += 1
                                curItem = node.Items.Item(itemIdx(curItem.Level))
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            Else
                Return True
            End If
        Loop
    End Function

    ''' <summary>
    ''' CalcDataHeight is checked first, so even rows hidden by the level filter must pass it. Items
    ''' deeper than level return True undrawn, and PrintData then still visits their children. Level
    ''' 0 rows use the bold fbFont. Columns 0 and 2 are centred, column 3 is right-aligned, and
    ''' columns 1 and 4 are left-aligned.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim i As Integer
        Dim x As Integer = curX

        If needPrint Then
            For i = 0 To fields.Length - 1
                    ' A missing or empty subitem leaves its column blank but still advances x, so
                    ' later columns stay aligned with the grid.
                    If i >= curItem.SubItems.Count OrElse curItem.SubItems(i).Text = "" Then
                        x = x + fields(i).width
                    Else
                        ' LineLimit wraps text but shows only whole lines that fit in the cell
                        ' box, and NoWrap keeps the text on one line.
                        If fields(i).AutoWrap Then
                            fmt.FormatFlags = StringFormatFlags.LineLimit
                        Else
                            fmt.FormatFlags = StringFormatFlags.NoWrap
                        End If
                        Select Case i
                            Case 0, 2
                                fmt.Alignment = StringAlignment.Center
                            Case 3
                                fmt.Alignment = StringAlignment.Far
                            Case 1, 4
                                fmt.Alignment = StringAlignment.Near
                        End Select

                        fmt.LineAlignment = fields(i).LineAlignment
                        rect.X = x
                        rect.Y = curY
                        rect.Width = fields(i).width
                        ' Each cell's box uses its own column height, while curY below advances by
                        ' the row's actualHeight.
                        rect.Height = fields(i).actualHeight
                        gdi.DrawString(curItem.SubItems(i).Text, fbFont, Brushes.Black, rect, fmt)

                        x = x + fields(i).width
                    End If
            Next
        End If
        ' The row advance and the 1-unit gap after the separator happen even when needPrint is
        ' False, so skipped pages break at the same rows as printed ones.
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY = curY + 1
        Return True
    End Function

    ''' <summary>
    ''' Level 1 rows first fill the full table width with PubJssClass.bbKCol, so their text is drawn
    ''' over the shaded band; otherwise the layout is the level 0 one in the normal data font.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim i As Integer
        Dim x As Integer = curX

        If needPrint Then
            rect.X = curX
            rect.Y = curY
            rect.Width = 0
            rect.Height = actualHeight
            For i = 0 To fields.Length - 1
                rect.Width += fields(i).width
            Next
            gdi.FillRectangle(PubJssClass.bbKCol, rect)

            For i = 0 To fields.Length - 1
                If i >= curItem.SubItems.Count OrElse curItem.SubItems(i).Text = "" Then
                    x = x + fields(i).width
                Else
                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        Case 0, 2
                            fmt.Alignment = StringAlignment.Center
                        Case 3
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4
                            fmt.Alignment = StringAlignment.Near
                    End Select

                    fmt.LineAlignment = fields(i).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(i).width
                    rect.Height = fields(i).actualHeight
                    gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                    x = x + fields(i).width
                End If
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
    ''' Same layout as level 1 but without the background fill.
    ''' </summary>
    Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim i As Integer
        Dim x As Integer = curX

        If needPrint Then
            For i = 0 To fields.Length - 1
                If i >= curItem.SubItems.Count OrElse curItem.SubItems(i).Text = "" Then
                    x = x + fields(i).width
                Else
                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        Case 0, 2
                            fmt.Alignment = StringAlignment.Center
                        Case 3
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4
                            fmt.Alignment = StringAlignment.Near
                    End Select

                    fmt.LineAlignment = fields(i).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(i).width
                    rect.Height = fields(i).actualHeight
                    gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                    x = x + fields(i).width
                End If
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
    ''' Differs from level 2 only in centring column 1 instead of aligning it left.
    ''' </summary>
    Private Function PrintLevel3(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim i As Integer
        Dim x As Integer = curX

        If needPrint Then
            For i = 0 To fields.Length - 1
                If i >= curItem.SubItems.Count OrElse curItem.SubItems(i).Text = "" Then
                    x = x + fields(i).width
                Else
                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        Case 0, 1, 2
                            fmt.Alignment = StringAlignment.Center
                        Case 3
                            fmt.Alignment = StringAlignment.Far
                        Case 4
                            fmt.Alignment = StringAlignment.Near
                    End Select

                    fmt.LineAlignment = fields(i).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(i).width
                    rect.Height = fields(i).actualHeight
                    gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                    x = x + fields(i).width
                End If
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
    ''' Differs from level 2 in right-aligning column 1 as well as column 3.
    ''' </summary>
    Private Function PrintLevel4(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim i As Integer
        Dim x As Integer = curX

        If needPrint Then
            For i = 0 To fields.Length - 1
                If i >= curItem.SubItems.Count OrElse curItem.SubItems(i).Text = "" Then
                    x = x + fields(i).width
                Else
                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        Case 0, 2
                            fmt.Alignment = StringAlignment.Center
                        Case 1, 3
                            fmt.Alignment = StringAlignment.Far
                        Case 4
                            fmt.Alignment = StringAlignment.Near
                    End Select

                    fmt.LineAlignment = fields(i).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(i).width
                    rect.Height = fields(i).actualHeight
                    gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                    x = x + fields(i).width
                End If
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
    ''' Walks the tree in the same pre-order as PrintData, with no page breaks, writing one row per
    ''' item whose level is within level. Deeper items get no row, but their children are still
    ''' visited. The walk rewinds the shared cursor curItem and itemIdx to the first root.
    ''' </summary>
    Private Sub ExpExcel(ByVal sender As Object, ByVal e As EventArgs)
        ' The export does nothing when isStudy() is True.
        If isStudy() Then Return

        Dim sfd As New SaveFileDialog()
        sfd.Filter = "计算式(*.xls)|*.xls"
        sfd.DefaultExt = "xls"
        sfd.Title = "导出Excel"
        sfd.FileName = "分部定额工程量计算式"
        If sfd.ShowDialog() = DialogResult.Cancel Then Return

        Dim file As String = sfd.FileName
        Dim rowIdx As Integer
        Dim book As HSSFWorkbook
        Dim sheet As HSSFSheet
        Dim itemIndex As Integer
        Dim row As HSSFRow

        book = New HSSFWorkbook
        sheet = book.CreateSheet("列表1")
        itemIndex = 2

        ExcelHead(book, sheet, "分部定额工程量计算式")

        ' If SetStyle fails, the export stops before any row is written or the file is created.
        If Not SetStyle(book) Then Return

        curItem = data.Items.Item(0)
        itemIdx(curItem.Level) = 0
        ' Data starts at row index 3 of each sheet, below the rows used by ExcelHead.
        rowIdx = 3

        Dim alldone As Boolean = False
        Do While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowIdx)

                Select Case curItem.Level
                    Case 0
                        ExpLevel0(row)
                    Case 1
                        ExpLevel1(row)
                    Case 2
                        ExpLevel2(row)
                    Case 3
                        ExpLevel3(row)
                    Case 4
                        ExpLevel4(row)
                End Select

                rowIdx += 1

            End If

            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items.Item(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim node As TreeListViewItem = curItem.Parent
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            alldone = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items.Item(itemIdx(0))
                            Exit Do
                        End If
                    Else
                        If itemIdx(curItem.Level) = node.Items.Count - 1 Then
                            curItem = node
                            node = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = node.Items.Item(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If alldone Then
                Exit Do
            Else
                ' An .xls sheet holds row indices 0 to 65535, so once rowIdx passes 65535 a new
                ' sheet (suffix 2, 3, …) with its own heading is started. Example: the first sheet
                ' receives rows 3 to 65535, which is 65533 data rows.
                If rowIdx > 65535 Then
                    sheet = book.CreateSheet("列表" & itemIndex)
                    ExcelHead(book, sheet, "分部定额工程量计算式")

                    itemIndex += 1
                    rowIdx = 3
                End If
            End If
        Loop

        Dim fs As System.IO.FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file. An IOException, for example when the
            ' file is held open elsewhere, shows a message asking the user to close it and try
            ' again, and nothing is saved.
            fs = New System.IO.FileStream(file, IO.FileMode.Create)
            book.Write(fs)
            fs.Close()
            fs.Dispose()
            fs = Nothing
        Catch ex As System.IO.IOException
            If fs IsNot Nothing Then fs.Close()
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        End Try
        book.Dispose()
        book = Nothing
        sheet = Nothing

        MsgBox("导出报表成功")
    End Sub

    ''' <summary>
    ''' Writes every subitem as a text cell, with style2 for columns 1 and 4, style1 for columns 0
    ''' and 2 and style3 for column 3. Rows with fewer than five subitems are padded with empty
    ''' style1 cells up to column 4.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As HSSFRow)
        Dim cell As HSSFCell
        Dim i As Integer

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems.Item(i).Text)

            Select Case i
                Case 1, 4
                    cell.CellStyle = style2
                Case 0, 2
                    cell.CellStyle = style1
                Case 3
                    cell.CellStyle = style3
            End Select
        Next
        If curItem.SubItems.Count < 5 Then
            ' Padding starts at the first column not yet written. Example: with three subitems,
            ' cells 3 and 4 are added empty.
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same cell layout as level 0.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As HSSFRow)
        Dim cell As HSSFCell
        Dim i As Integer

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems.Item(i).Text)

            Select Case i
                Case 1, 4
                    cell.CellStyle = style2
                Case 0, 2
                    cell.CellStyle = style1
                Case 3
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
    ''' Same cell layout as level 0.
    ''' </summary>
    Private Sub ExpLevel2(ByRef row As HSSFRow)
        Dim cell As HSSFCell
        Dim i As Integer

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems.Item(i).Text)

            Select Case i
                Case 1, 4
                    cell.CellStyle = style2
                Case 0, 2
                    cell.CellStyle = style1
                Case 3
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
    ''' Like level 0, except column 1 uses style1, matching the centred column 1 in PrintLevel3.
    ''' </summary>
    Private Sub ExpLevel3(ByRef row As HSSFRow)
        Dim cell As HSSFCell
        Dim i As Integer

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems.Item(i).Text)

            Select Case i
                Case 4
                    cell.CellStyle = style2
                Case 0, 1, 2
                    cell.CellStyle = style1
                Case 3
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
    ''' Columns 1 and 3 take style3, matching the right-aligned columns in PrintLevel4, and the loop
    ''' stops at index Count-3.
    ''' </summary>
    Private Sub ExpLevel4(ByRef row As HSSFRow)
        Dim cell As HSSFCell
        Dim i As Integer

        For i = 0 To curItem.SubItems.Count - 3
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems.Item(i).Text)

            Select Case i
                Case 4
                    cell.CellStyle = style2
                Case 0, 2
                    cell.CellStyle = style1
                Case 1, 3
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
