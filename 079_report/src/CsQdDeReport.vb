' Prints and exports to .xls a five-column report built from a TreeListView. It walks the tree
' depth-first and makes one row per item, but only for items no deeper than level. Init hooks the
' PrintDocument events and the export button, and Clear unhooks them. BeginPrint resets the walk
' and creates fonts that EndPrint disposes. Each PrintPage call draws caption, header and column
' titles, then lets PrintData fill rows until space runs out. Level-3 text is held in cptName and
' drawn later as one tall cell beside its level-4 children. Printing and export share curItem and
' itemIdx as the walk position.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.POIFS.FileSystem
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util


Public Class CsQdDeReport
    Inherits ReportBaseClass
    ''' <summary>
    ''' Makes the margin defaults in BeginPrint apply only to the first print job, so margins
    ''' changed later through page setup are kept.
    ''' </summary>
    Private isfirst As Boolean = False

    ''' <summary>
    ''' True when the current page is one the user selected; when False the page is laid out and
    ''' curItem advances, but nothing is drawn.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Counts pages actually emitted in this job; PrintPage compares it with allowPages.Count to
    ''' stop after the last selected page.
    ''' </summary>
    Private printed As Integer = 0

    ''' <summary>
    ''' Top Y of the component-name cell now being built. It is set when a level-3 item is reached
    ''' and reset below the column titles when a group continues onto a new page.
    ''' </summary>
    Private y1 As Single = 0.0F

    ''' <summary>
    ''' Set by PrintData when a level-4 group is split by a page break, so the next page restarts y1
    ''' just below its column titles.
    ''' </summary>
    Private IsNewPage As Boolean = False

    ''' <summary>
    ''' Text of the current level-3 item, from sub-items 1 and 3, kept until the last of its level-4
    ''' children has been drawn.
    ''' </summary>
    Private cptName As String = ""

    ''' <summary>
    ''' Returns False without hooking anything when the tree is empty, so the caller must not print
    ''' in that case.
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As PrintDocument, ByVal levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then Return False
        ' The handlers below attach to the print object set up by the base Init, so this call must
        ' come first.
        MyBase.Init(data, docPrint, levelnum)

        '设置事件代理
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint

        AddHandler print.docPrint.EndPrint, AddressOf EndPrint

        AddHandler print.docPrint.PrintPage, AddressOf PrintPage

        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings

        AddHandler print.btnExpExcel.Click, AddressOf Me.ExpExcel
        ' Column setup runs after the handlers are attached but before any printing, since
        ' PrintPage reads fields.
        SetFields()
        Return True
    End Function
    ''' <summary>
    ''' Removes exactly the handlers Init added. Calling Init again without Clear would attach them
    ''' twice, and each event would then run twice.
    ''' </summary>
    Public Shadows Sub Clear()

        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf Me.ExpExcel
    End Sub
    '设置需要的表头文字和宽度
    Private Sub SetFields()
        ' Five columns, indices 0 to 4. Their widths here sum to 727; PrintPage later recomputes
        ' column 4 so the total matches the page.
        ReDim fields(4)
        fields(0) = New report.PrintField
        fields(0).title = "序号"
        fields(0).width = 40
        fields(0).AutoWrap = True

        fields(1) = New report.PrintField
        fields(1).title = "项目名称/构件位置"
        fields(1).width = 230
        fields(1).AutoWrap = True

        fields(2) = New report.PrintField
        fields(2).title = "单位"
        fields(2).width = 40
        fields(2).AutoWrap = True


        fields(3) = New report.PrintField
        fields(3).title = "工程量"
        fields(3).width = 60
        fields(3).AutoWrap = True


        fields(4) = New report.PrintField
        fields(4).title = "计算式子"
        fields(4).width = 357
        fields(4).AutoWrap = True
    End Sub
    '开始打印
    Protected Shadows Sub BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        ' These fonts and the pen are created for each print job and disposed in EndPrint, so
        ' BeginPrint and EndPrint must stay paired.
        fontCaption = New Font("宋体", 18.0F, FontStyle.Bold)
        fontTitle = New Font("宋体", 11.0F, FontStyle.Bold)
        fontHead = New Font("宋体", 9.0F)
        fontTail = New Font("宋体", 9.0F)
        fontData = New Font("宋体", 9.0F)
        fbFont = New Font("宋体", 9.0F, FontStyle.Bold)

        boldPen = New Pen(Color.Black, 1.0F)


        ' Restarts the tree walk at the first top-level item, which Init guaranteed exists;
        ' itemIdx records the index at each depth for the next-item walk.
        curItem = data.Items.Item(0)
        itemIdx(curItem.Level) = 0

        If isfirst = False Then
            print.docPrint.DefaultPageSettings.Margins.Right = 80
            print.docPrint.DefaultPageSettings.Margins.Left = 80
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If
        ' Forces PrintPage to measure the page again and recompute the layout on the first page of
        ' this job.
        needCalcHeight = True
        thisPage = 1
        printed = 0

    End Sub

    '完成打印
    Protected Shadows Sub EndPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub

    '打印一页
    Protected Shadows Sub PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics

        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        Dim mrect As RectangleF
        If needCalcHeight = True Then
            mrect = e.MarginBounds
            ' The drawing area is 40 units wider than the margin bounds on each side. For margin
            ' bounds at left 80 and width 667, margin becomes left 40 and width 747.
            mrect.X = mrect.X - 40
            mrect.Width = mrect.Width + 80
            margin = mrect
            measureSize.Height = margin.Height

            ' Gives the last column whatever width is left. With a margin width of 747, that is
            ' 747-40-230-40-60 = 377.
            fields(4).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width

            iCaption = fontCaption.GetHeight(gdi)
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)
            iTailY = e.MarginBounds.Bottom

            ' Runs only once per job after fonts and margins are measured, because needCalcHeight
            ' is cleared just below.
            GetAllpages(gdi, 3)
            needCalcHeight = False
        End If

        '循环处理，直到需要打印，或者已经是最后一页并且不打印
        Do
            '一页开始


            curX = margin.Left
            curY = margin.Top  '从Margin的上边开始第一行

            ' A page is drawn when no page filter is set (allowPages empty) or when the filter
            ' contains this page. For example, with allowPages = {3}, pages 1 and 2 are laid out
            ' silently and page 3 is drawn.
            needPrint = Not (allowPages.Count > 0 AndAlso allowPages.Contains(thisPage) = False)
            PrintCaption(gdi)

            PrintHead(gdi)
            ' Remembers the top of the column-title band so the vertical grid lines start there,
            ' not at the caption.
            Dim y As Integer = curY
            PrintTitle(gdi)
            ' After a page break inside a level-4 group, the continued component-name cell starts
            ' just below the column titles on this page.
            If IsNewPage = True Then
                y1 = curY
                IsNewPage = False
            End If

            ' PrintData leaves curY at the bottom of the last row, which the grid lines below use
            ' as their end point.
            e.HasMorePages = PrintData(e)

            '页面基于打印的需要计算
            If needPrint Then
                ' Outer borders use the bold pen, and inner column separators use a thin pen. The
                ' loop stops one column early because the right edge is the bold border.
                gdi.DrawLine(boldPen, margin.Left, y, margin.Left, curY - 1)
                gdi.DrawLine(boldPen, margin.Right, y, margin.Right, curY - 1)

                Dim x As Single = curX
                For i As Integer = 0 To fields.Length - 2
                    x += fields(i).width
                    gdi.DrawLine(Pens.Black, x, y, x, curY - 1)
                Next
                ' The closing bottom border is drawn only on the last page, since on other pages
                ' the last row's own line ends the table.
                If e.HasMorePages = False Then
                    gdi.DrawLine(boldPen, curX, curY - 1, margin.Right, curY - 1)
                End If
            End If
            thisPage += 1

            ' Skipped pages loop again at once, so one PrintPage call can pass over several
            ' unselected pages before drawing one.
            If needPrint OrElse e.HasMorePages = False Then
                Exit Do
            End If

        Loop
        printed += 1
        ' Ends the job once every selected page has been emitted. With no filter the count is 0
        ' and this test never matches, so HasMorePages comes from PrintData alone.
        If printed = allowPages.Count Then e.HasMorePages = False
        MyBase.PrintPage(sender, e)
    End Sub

    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
    End Sub

    ''' <summary>
    ''' Draws the report title centred across the full drawing width and moves curY below it; the
    ''' height still counts on skipped pages.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        If needPrint Then gdi.DrawString("措施定额工程量计算式", fontCaption, Brushes.Black, rect, fmt)
        curY += iCaption
    End Sub
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        ' Splits the header row: the left four fifths hold the project name and the right fifth
        ' holds the page counter, right-aligned.
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Dim prjname As String = ""
        PubJssClass.GetPrjName(prjname)
        If needPrint Then gdi.DrawString("工程名称:" & prjname, fontHead, Brushes.Black, rect, fmt)

        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        ' The total comes from print.pages, so it depends on the page count made during the
        ' once-per-job layout.
        If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)
        curY += iHead
    End Sub

    Private Sub PrintTitle(ByRef gdi As Graphics)
        ' Draws rules above and below the title band. The lower rule sits at curY+iTitle+1,
        ' measured from the original curY before the 2-unit offset below is added.
        If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
        curY += 2
        Dim x As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        For i As Integer = 0 To fields.Length - 1
            rect.X = x
            rect.Width = fields(i).width
            If needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            x += fields(i).width
        Next
        ' Leaves a gap under the lower rule, so the first data row starts at the original curY
        ' plus iTitle plus 6.
        curY += iTitle + 4
    End Sub
    Private Sub PrintTail(ByRef gdi As Graphics)

        rect.X = curX
        ' Places right-aligned footer text just under the bottom margin (iTailY), outside the data
        ' area.
        rect.Y = iTailY + 2
        rect.Width = margin.Width
        rect.Height = iTail
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)
    End Sub

    '打印数据行部分
    Private Function PrintData(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
        Dim ret As Boolean = False
        Do

            If curItem Is Nothing Then Return False
            ' Each level draws a row that fits in the remaining height. Level 3 draws nothing yet:
            ' it marks where its name cell starts and stores the name text.
            Select Case curItem.Level
                Case 0
                    ret = PrintLevel0(e.Graphics)

                Case 1
                    ret = PrintLevel1(e.Graphics)
                Case 2
                    ret = PrintLevel2(e.Graphics)
                Case 3
                    ' The cell starts one unit above the current Y so it covers the line drawn
                    ' under the previous row.
                    y1 = curY - 1
                    cptName = "【" & curItem.SubItems.Item(1).Text & "】" & curItem.SubItems.Item(3).Text
                Case 4
                    ret = PrintLevel4(e.Graphics)

                    If ret = True Then

                        ' After the last level-4 child of a component, the stored name is drawn as
                        ' one cell spanning from y1 to the bottom of that child.
                        If itemIdx(curItem.Level) = curItem.Parent.Items.Count - 1 Then
                            Dim y2 As Single = curY - 1

                            ret = PrintLevel3(curX + fields(0).width + cptNameLen, y1, y2, cptName, False, e.Graphics)
                        End If
                    End If
                Case Else
                    ret = PrintLevel1(e.Graphics)
            End Select

            '返回false，则表示剩余高度不够 
            If ret = False Then
                ' When a level-4 row does not fit, the rows of its group already on this page get
                ' their part of the name cell. The row itself is not advanced past, so it prints
                ' again at the top of the next page.
                If curItem.Level = 4 Then
                    IsNewPage = True
                    Dim y2 As Single = curY - 1
                    ' If no row of the group landed on this page (y1 and y2 nearly equal), no
                    ' empty name cell is drawn.
                    If Math.Abs(y1 - y2) < 1 Then Return True
                    ret = PrintLevel3(curX + fields(0).width + cptNameLen, y1, y2, cptName, True, e.Graphics)

                End If
                Return True
            End If
            Dim tmp As TreeListViewItem
            tmp = curItem
            ' Advancing happens only after a row succeeds, so a row that failed for lack of space
            ' is retried on the next page.
            curItem = GetNextItem(tmp)
        Loop
    End Function

    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        ' A False from CalcDataHeight means the remaining height is too small for this row, which
        ' ends the page.
        If CalcDataHeight(gdi) = False Then Return False

        ' Items deeper than the selected level still pass through CalcDataHeight but draw nothing
        ' and take no space; True lets the walk continue.
        If curItem.Level > level Then
            Return True
        End If

        Dim i As Integer
        Dim x As Integer = curX

        If needPrint Then
            For i = 0 To fields.Length - 1
                ' An empty or missing cell is skipped but its width is still added, so later
                ' columns stay aligned.
                If curItem.SubItems.Count <= i OrElse curItem.SubItems.Item(i).Text = "" Then
                    x += fields(i).width
                Else
                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        ' Column alignment: sequence number and unit are centred, quantity is
                        ' right-aligned, and name and formula are left-aligned.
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
                    ' Level 0 rows use the bold font; the other levels use the normal data font.
                    gdi.DrawString(curItem.SubItems.Item(i).Text, fbFont, Brushes.Black, rect, fmt)
                    x += fields(i).width
                End If
            Next
        End If

        ' actualHeight is the row height, which CalcDataHeight is assumed to set along with each
        ' field's actualHeight; the extra 1 below clears the full-width bottom line.
        curY += actualHeight

        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1
        Return True
    End Function


    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        If CalcDataHeight(gdi) = False Then Return False

        If curItem.Level > level Then
            Return True
        End If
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

            ' Level 1 rows are first filled with a background colour across all columns; their
            ' text is then drawn on top.
            gdi.FillRectangle(PubJssClass.bbKCol, rect)
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems.Item(i).Text = "" Then
                    x += fields(i).width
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
                    gdi.DrawString(curItem.SubItems.Item(i).Text, fontData, Brushes.Black, rect, fmt)
                    x += fields(i).width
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
    ''' Same layout as level 1 but with no background fill.
    ''' </summary>
    Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean
        If CalcDataHeight(gdi) = False Then Return False
        If curItem.Level > level Then
            Return True
        End If

        Dim i As Integer
        Dim x As Integer = curX
        If needPrint Then
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems.Item(i).Text = "" Then
                    x += fields(i).width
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
                    gdi.DrawString(curItem.SubItems.Item(i).Text, fontData, Brushes.Black, rect, fmt)
                    x += fields(i).width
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
    ''' Draws the merged component-name cell between y1 and y2, next to the sequence column. IsPage
    ''' is True when the cell is cut short by a page break and False when it closes normally.
    ''' </summary>
    Private Function PrintLevel3(x1 As Integer, y1 As Single, y2 As Single, str$, IsPage As Boolean, ByRef gdi As Graphics) As Boolean

        If curItem.Level > level Then
            Return True
        End If
        ' The name cell's left edge is after column 0, and cptNameLen is its width.
        Dim x As Integer = curX + fields(0).width
        If needPrint Then
            If fields(0).AutoWrap Then
                fmt.FormatFlags = StringFormatFlags.LineLimit
            Else
                fmt.FormatFlags = StringFormatFlags.NoWrap
            End If
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = fields(0).LineAlignment
            rect.X = x
            rect.Y = y1
            rect.Width = cptNameLen
            rect.Height = y2 - y1
            gdi.DrawString(str, fontData, Brushes.Black, rect, fmt)
        End If
        If needPrint Then

            If IsPage Then
                ' The vertical line at x1 closes the cell's right side. On a page break the bottom
                ' line starts from the left border; otherwise it only closes the bottom of the
                ' name cell.
                gdi.DrawLine(Pens.Black, x1, y1, x1, y2)
                gdi.DrawLine(Pens.Black, curX, y2, x + rect.Width, y2)
            Else
                gdi.DrawLine(Pens.Black, x1, y1, x1, y2)
                gdi.DrawLine(Pens.Black, x, y2, x + rect.Width, y2)
            End If
        End If

        Return True
    End Function


    Private Function PrintLevel4(ByRef gdi As Graphics) As Boolean
        If CalcDataHeight(gdi) = False Then Return False
        If curItem.Level > level Then
            Return True
        End If

        Dim i As Integer
        Dim x As Single = curX
        If needPrint Then
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems.Item(i).Text = "" Then
                    x += fields(i).width
                Else
                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        Case 0, 2
                            fmt.Alignment = StringAlignment.Center
                        ' In level 4 rows, column 1 is right-aligned, unlike the left alignment
                        ' used for this column at other levels.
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
                    gdi.DrawString(curItem.SubItems.Item(i).Text, fontData, Brushes.Black, rect, fmt)
                    x += fields(i).width
                End If
            Next

        End If

        curY += actualHeight

        If needPrint Then

            ' The row's bottom line leaves out the name cell, so the cell looks merged across the
            ' rows of its component. The level-3 drawing closes it at the group's end.
            x = curX + fields(0).width + cptNameLen
            gdi.DrawLine(Pens.Black, x, curY, margin.Right, curY)
            gdi.DrawLine(Pens.Black, curX, curY, curX + fields(0).width, curY)

        End If

        curY += 1
        Return True
    End Function
    '导出Excel
    Private Sub ExpExcel(sender As Object, e As EventArgs)
        ' Export is disabled when isStudy is set; the dialog is never shown in that case.
        If isStudy Then Exit Sub
        Dim SaveFileName As String


        Dim o As New SaveFileDialog
        o.Filter = "计算式(*.xls)|*.xls"
        o.DefaultExt = "xls"
        o.Title = "导出Excel"
        o.FileName = "措施定额工程量计算式"
        If o.ShowDialog = DialogResult.Cancel Then Exit Sub

        SaveFileName = o.FileName
        Dim k As Integer
        Dim endfor As Boolean
        Dim row As HSSFRow
        Dim Sheetcount%
        Dim Workbook As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim sheet As HSSFSheet = Workbook.CreateSheet("列表1")
        Sheetcount = 2
        ExcelHead(Workbook, sheet, "措施定额工程量计算式")
        ' If the styles cannot be made, nothing is written and no file is created, even though the
        ' user already picked a name.
        If SetStyle(Workbook) = False Then Exit Sub
        ' This reuses the walk state that printing uses. BeginPrint resets it, so a later print
        ' still starts from the first item.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        ' Data rows start at row index 3 on each sheet.
        k = 3
        endfor = False
        Dim tmp As TreeListViewItem

        Do
            ' Items deeper than level get no row but are still walked, so their siblings and later
            ' items are reached.
            If curItem.Level <= level Then
                row = sheet.CreateRow(k)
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
                    Case Else
                        ExpLevel0(row)
                End Select
                k = k + 1
            End If
            '定位下一节点
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                tmp = curItem.Parent

                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            endfor = True
                            Exit Do
                        End If
                        itemIdx(0) += 1
                        curItem = data.Items(itemIdx(0))
                        Exit Do
                    Else
                        If itemIdx(curItem.Level) = tmp.Items.Count - 1 Then
                            curItem = tmp
                            tmp = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = tmp.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If
            If endfor Then Exit Do
            ' An .xls sheet holds row indices up to 65535, so a new numbered sheet with its own
            ' header is started once that index has been used.
            If k > 65535 Then
                sheet = Workbook.CreateSheet("列表" & Sheetcount)
                ExcelHead(Workbook, sheet, "措施清单定额工程量计算式")
                Sheetcount += 1
                k = 3
            End If
        Loop
        Dim S As FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file. An IOException, such as when the file
            ' is open in another program, shows a message and abandons the export.
            S = New FileStream(SaveFileName, FileMode.Create)
            Workbook.Write(S)
            S.Close()
            S.Dispose()
            S = Nothing
        Catch ex As IOException
            If S IsNot Nothing Then S.Dispose()
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try

        Workbook.Dispose()
        Workbook = Nothing
        sheet = Nothing
        MsgBox("导出报表成功")
    End Sub

    Private Sub ExpLevel0(ByRef row As HSSFRow)
        If curItem.Level > level Then
            Exit Sub
        End If


        Dim c As HSSFCell
        Dim l As Integer
        ' Writes every sub-item as text. Name and formula get style2, sequence and unit get
        ' style1, and quantity gets style3.
        For l = 0 To curItem.SubItems.Count - 1
            c = row.CreateCell(l)
            c.SetCellValue(curItem.SubItems(l).Text)
            Select Case (l)
                Case 1, 4
                    c.CellStyle = CType(style2, ICellStyle)
                Case 0, 2
                    c.CellStyle = CType(style1, ICellStyle)
                Case 3
                    c.CellStyle = CType(style3, ICellStyle)
            End Select
        Next
        ' Pads rows with fewer than five sub-items with empty style1 cells, so every exported row
        ' has at least five styled cells.
        If curItem.SubItems.Count < 5 Then
            For l = curItem.SubItems.Count To 4
                c = row.CreateCell(l)
                c.SetCellValue("")
                c.CellStyle = CType(style1, ICellStyle)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Same cell writing and styling as level 0.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As HSSFRow)
        If curItem.Level > level Then
            Exit Sub
        End If


        Dim c As HSSFCell
        Dim l As Integer
        For l = 0 To curItem.SubItems.Count - 1
            c = row.CreateCell(l)
            c.SetCellValue(curItem.SubItems(l).Text)
            Select Case (l)
                Case 1, 4
                    c.CellStyle = CType(style2, ICellStyle)
                Case 0, 2
                    c.CellStyle = CType(style1, ICellStyle)
                Case 3
                    c.CellStyle = CType(style3, ICellStyle)
            End Select
        Next
        If curItem.SubItems.Count < 5 Then
            For l = curItem.SubItems.Count To 4
                c = row.CreateCell(l)
                c.SetCellValue("")
                c.CellStyle = CType(style1, ICellStyle)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same cell writing and styling as level 0.
    ''' </summary>
    Private Sub ExpLevel2(ByRef row As HSSFRow)
        If curItem.Level > level Then
            Exit Sub
        End If

        Dim c As HSSFCell
        Dim l As Integer
        For l = 0 To curItem.SubItems.Count - 1
            c = row.CreateCell(l)
            c.SetCellValue(curItem.SubItems(l).Text)
            Select Case (l)
                Case 1, 4
                    c.CellStyle = CType(style2, ICellStyle)
                Case 0, 2
                    c.CellStyle = CType(style1, ICellStyle)
                Case 3
                    c.CellStyle = CType(style3, ICellStyle)
            End Select
        Next
        If curItem.SubItems.Count < 5 Then
            For l = curItem.SubItems.Count To 4
                c = row.CreateCell(l)
                c.SetCellValue("")
                c.CellStyle = CType(style1, ICellStyle)
            Next
        End If

    End Sub

    Private Sub ExpLevel3(ByRef row As HSSFRow)
        If curItem.Level > level Then
            Exit Sub
        End If

        Dim c As HSSFCell
        Dim l As Integer
        For l = 0 To curItem.SubItems.Count - 1
            c = row.CreateCell(l)
            c.SetCellValue(curItem.SubItems(l).Text)
            Select Case (l)
                Case 4
                    c.CellStyle = CType(style2, ICellStyle)
                ' For level 3 rows, the name column gets the centred-style group style1 instead of
                ' style2.
                Case 0, 1, 2
                    c.CellStyle = CType(style1, ICellStyle)
                Case 3
                    c.CellStyle = CType(style3, ICellStyle)
            End Select
        Next
        If curItem.SubItems.Count < 5 Then
            For l = curItem.SubItems.Count To 4
                c = row.CreateCell(l)
                c.SetCellValue("")
                c.CellStyle = CType(style1, ICellStyle)
            Next
        End If

    End Sub

    Private Sub ExpLevel4(ByRef row As HSSFRow)
        If curItem.Level > level Then
            Exit Sub
        End If
        Dim c As HSSFCell
        Dim l As Integer
        For l = 0 To curItem.SubItems.Count - 1
            ' Only the first five sub-items are written for level 4, so extra sub-items never
            ' spill past the formula column.
            If l < 5 Then
                c = row.CreateCell(l)

                c.SetCellValue(curItem.SubItems(l).Text)
                Select Case (l)
                    Case 4
                        c.CellStyle = CType(style2, ICellStyle)
                    Case 0, 2
                        c.CellStyle = CType(style1, ICellStyle)
                    ' Name and quantity share style3 here, which matches the right alignment used
                    ' for these columns when printing level 4 rows.
                    Case 1, 3
                        c.CellStyle = CType(style3, ICellStyle)
                End Select
            End If
        Next
        If curItem.SubItems.Count < 5 Then
            For l = curItem.SubItems.Count To 4
                c = row.CreateCell(l)
                c.SetCellValue("")
                c.CellStyle = CType(style1, ICellStyle)
            Next
        End If

    End Sub
End Class
