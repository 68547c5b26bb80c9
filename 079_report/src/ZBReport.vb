' Prints a tree list of quantity summary indicators as a seven-column paged report, and exports
' the same rows to an .xls workbook. Init attaches the print-document and export-button handlers,
' and Clear detaches them. BeginPrint creates fonts and resets the walk to the first root item;
' PrintPage draws the caption, header, column titles and data rows; EndPrint disposes the drawing
' objects. The current item and the per-level child indexes are inherited state that persists
' across PrintPage calls, so each page resumes the depth-first walk where the previous page
' stopped. The export runs the same walk over that shared state, so it restarts from the first
' item.
Imports CadLib.CadCommon
Imports System.Drawing.Printing

Public Class ZBReport
    Inherits ReportBaseClass
    ''' <summary>
    ''' Set once the default margins have been applied, so later print jobs keep whatever margins
    ''' the page settings hold by then.
    ''' </summary>
    Private isfirst As Boolean = False
    ''' <summary>
    ''' True when the page being laid out is to be drawn. Pages outside allowPages are still laid
    ''' out, so the walk and the page numbers stay in step, but nothing is drawn on them.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Pages actually drawn in the current job. PrintPage compares it with allowPages.Count to end
    ''' the job.
    ''' </summary>
    Private printed As Integer = 0
    ''' <summary>
    ''' 初始报表
    ''' </summary>
    ''' <param name="data">数据源</param>
    ''' <param name="docPrint">用于打印设置</param>
    ''' <param name="levelnum">显示级别</param>
    ''' <returns></returns>
    ''' <remarks>用于设置委托事件，初始报表公式，头尾的公式</remarks>
    Public Shadows Function Init(ByRef data As System.Windows.Forms.TreeListView, ByRef docPrint As PrintDocument, ByVal levelnum As Integer) As Boolean
        ' An empty tree is refused because BeginPrint and the export both read data.Items(0)
        ' without a check. Returning False leaves no handlers attached.
        If (data.Items.Count = 0) Then Return False
        MyBase.Init(data, docPrint, levelnum)
        '设置打印事件处理
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        ' Each Init adds another subscription, so Clear must run before Init is called again on
        ' the same document; otherwise every event would be handled twice.
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel
        ' Column definitions must exist before printing or export. PrintPage later overwrites the
        ' width of column 1.
        SetFields()
        Return True
    End Function
    Public Shadows Sub Clear()
        ' Removes exactly the handlers Init added and nothing else.
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub

    Private Sub SetFields()
        ' ReDim fields(6) gives seven columns, indexes 0 to 6, one per subitem a row can carry.
        ' The width 150 for column 1 only holds until PrintPage stretches that column to fill the
        ' margin.
        ReDim fields(6)
        fields(0) = New PrintField
        With fields(0)
            .title = "序号"
            .width = 60
            .AutoWrap = True
        End With
        fields(1) = New PrintField
        With fields(1)
            .title = "汇总指标名称"
            .width = 150
            .AutoWrap = True
        End With
        fields(2) = New PrintField
        With fields(2)
            .title = "单位"
            .width = 60
            .AutoWrap = True
        End With
        fields(3) = New PrintField
        With fields(3)
            .title = "工程量"
            .width = 100
            .AutoWrap = True
        End With
        fields(4) = New PrintField
        With fields(4)
            .title = "平米指标"
            .width = 100
            .AutoWrap = True
        End With
        fields(5) = New PrintField
        With fields(5)
            .title = "参考指标"
            .width = 100
            .AutoWrap = True
        End With
        fields(6) = New PrintField
        With fields(6)
            .title = "是否异常"
            .width = 80
            .AutoWrap = True
        End With
    End Sub

    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        ' Fonts and the pen are recreated for every job and disposed in EndPrint, so they are
        ' valid only between BeginPrint and EndPrint.
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)
        boldPen = New Pen(Color.Black, 1)
        ' Restarts the walk at the first root item, with index 0 recorded for its level.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        If Not isfirst Then
            ' Margin values are in hundredths of an inch, so 80 and 100 give 0.8 inch and 1 inch.
            Me.print.docPrint.DefaultPageSettings.Margins.Right = 80
            Me.print.docPrint.DefaultPageSettings.Margins.Left = 80
            Me.print.docPrint.DefaultPageSettings.Margins.Top = 100
            Me.print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If
        ' Forces line heights to be measured again on the first page of this job. Page numbering
        ' and the drawn-page counter restart as well.
        needCalcHeight = True
        thisPage = 1
        printed = 0
    End Sub

    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        ' Pairs with BeginPrint, which creates each of these objects anew at the start of the next
        ' job.
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub

    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds
        measureSize.Height = margin.Height
        ' Column 1 takes whatever width the other six columns leave. For example, a margin width
        ' of 667 minus 60+60+100+100+100+80 = 500 leaves 167.
        fields(1).width = margin.Width - fields(0).width - fields(2).width - fields(3).width - fields(4).width - fields(5).width - fields(6).width
        ' Heights are measured once per job with this page's Graphics; title, head and tail get 2
        ' units of padding. GetAllpages runs right after, before any page is drawn.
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
        ' Each pass lays out one page. If the page is not selected, nothing is drawn but the walk
        ' still advances, and the loop moves on to the next page inside this same event. Example
        ' with allowPages {2, 3}: the first event lays out page 1 silently and draws page 2; the
        ' second event draws page 3.
        Do
            Dim titleY, i, x As Integer
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top
            ' An empty allowPages means every page is drawn.
            Me.needPrint = (allowPages.Count = 0 OrElse allowPages.Contains(thisPage))
            PrintCaption(gdi)
            PrintHead(gdi)
            ' Remembers where the column titles begin, so the vertical borders run from there down
            ' to the last data row.
            titleY = curY
            PrintTitle(gdi)
            ' PrintData moves curY past every row it places and returns True while items remain.
            e.HasMorePages = PrintData(e)
            If (needPrint) Then
                '画出边框
                gdi.DrawLine(Me.boldPen, margin.Left, titleY, margin.Left, curY)  '左边
                gdi.DrawLine(Me.boldPen, margin.Right, titleY, margin.Right, curY)  '右边
                x = curX
                ' Stops at Length - 2 so the six separators fall between columns; the right edge
                ' is the bold line drawn above.
                For i = 0 To fields.Length - 2 '列竖线
                    x += fields(i).width
                    gdi.DrawLine(Pens.Black, x, titleY, x, curY)
                Next
                ' The bold bottom rule appears on the final page only. Earlier pages end with the
                ' thin line under their last row.
                If Not e.HasMorePages Then
                    gdi.DrawLine(Me.boldPen, curX, curY, margin.Right, curY)  '最后一行底线
                End If
            End If
            thisPage += 1
        Loop While e.HasMorePages And (Not needPrint)
        ' Once as many pages have been drawn as allowPages lists, the job ends even if rows
        ' remain. With an empty allowPages the count never matches, so the walk alone decides when
        ' printing stops.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
    End Sub

    ''' <summary>
    ''' Subscribed in Init but changes nothing, so pages use the document's default settings.
    ''' </summary>
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub


    ''' <summary>
    ''' 输出报表头
    ''' </summary>
    ''' <param name="gdi"></param>
    Private Sub PrintCaption(ByRef gdi As System.Drawing.Graphics)
        ' The caption spans the full margin width. curY advances by its height even when nothing
        ' is drawn, so skipped pages lay out exactly like drawn ones.
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        If Me.needPrint Then gdi.DrawString("工程量汇总指标", fontCaption, Brushes.Black, rect, fmt)
        curY += iCaption
    End Sub

    ''' <summary>
    ''' 输出页头
    ''' </summary>
    ''' <param name="gdi"></param>
    Private Sub PrintHead(ByRef gdi As System.Drawing.Graphics)
        rect.X = curX
        rect.Y = curY
        ' The project name gets the left four fifths of the width and the page counter the right
        ' fifth. With a width of 667, that is 533.6 and 133.4.
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Dim prjname As String = ""
        PubJssClass.GetPrjName(prjname)
        If Me.needPrint Then gdi.DrawString("工程名称:" + prjname, fontHead, Brushes.Black, rect, fmt)
        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        ' Shows the current page number against print.pages.
        If Me.needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)
        curY += iHead
    End Sub
    ''' <summary>
    ''' 输出列头
    ''' </summary>
    ''' <param name="gdi"></param>
    Private Sub PrintTitle(ByRef gdi As System.Drawing.Graphics)
        If Me.needPrint Then gdi.DrawLine(Me.boldPen, curX, curY, margin.Right, curY) '最上面的线跟页头区分开,多画一条横线
        If Me.needPrint Then gdi.DrawLine(Me.boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1) '标题头的上下边
        ' Together with the iTitle + 4 below, the title band moves curY down by iTitle + 6 in
        ' total.
        curY += 2
        Dim x As Single = curX
        Dim i As Integer
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        ' Titles use the same widths as the data cells, so headers and cells line up.
        For i = 0 To fields.Length - 1
            rect.X = x
            rect.Width = fields(i).width
            If Me.needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            x += fields(i).width
        Next
        curY += Me.iTitle + 4
    End Sub
    ''' <summary>
    ''' 输出页尾
    ''' </summary>
    ''' <param name="gdi"></param>
    Private Sub PrintTail(ByRef gdi As System.Drawing.Graphics)
        rect.X = curX
        ' The footer sits 2 units below the bottom margin edge measured on the first page of the
        ' job.
        rect.Y = iTailY + 2
        rect.Width = margin.Width
        rect.Height = iTail
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)
    End Sub
    ''' <summary>
    ''' 输出数据
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    Private Function PrintData(ByVal e As PrintPageEventArgs) As Boolean

        Dim printEnds As Boolean = False
        Dim parentItem As TreeListViewItem
        Dim gdi As Graphics

        ' Depth-first walk. It prints the current item, then moves to its first child; failing
        ' that, to its next sibling; failing that, it climbs until an ancestor has a next sibling.
        ' Rows of every level are drawn through PrintLevel0.
        While (True)
            Select Case (curItem.Level)
                Case 0
                    gdi = e.Graphics
                    printEnds = PrintLevel0(gdi)
                Case Else
                    gdi = e.Graphics
                    printEnds = PrintLevel0(gdi)
            End Select
            ' When PrintLevel0 reports False because CalcDataHeight declined the row, curItem
            ' stays put. True is returned, so the next page begins with that same item.
            If (printEnds) Then
                If curItem.ChildrenCount > 0 Then
                    curItem = curItem.Items(0)
                    ' itemIdx holds, for each level, the position of the current item among its
                    ' siblings.
                    itemIdx(curItem.Level) = 0
                Else
                    parentItem = curItem.Parent
                    ' Example with roots A (children A1, A2) and B. After A2, itemIdx(1) = 1 is
                    ' A's last child index, so the walk climbs to A. At level 0, itemIdx(0) = 0 is
                    ' not the last root, so it becomes 1 and curItem becomes B.
                    Do
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Items.Count - 1 Then
                                ' The last root item has been passed, so no further page is
                                ' needed.
                                Return False
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items.Item(itemIdx(0))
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
            Else
                Return True
            End If

        End While
    End Function

    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        ' CalcDataHeight runs first. When it returns False, nothing is drawn and curY is
        ' unchanged.
        If Not CalcDataHeight(gdi) Then Return False
        Dim i As Integer
        Dim x As Integer
        ' Items deeper than the display level take no space but return True, so the walk still
        ' continues through their children and siblings.
        If curItem.Level > Me.level Then
            Return True
        End If
        x = curX
        If Me.needPrint Then
            For i = 0 To fields.Length - 1
                ' A missing or empty subitem leaves a blank cell but still advances x, so later
                ' columns stay aligned.
                If (curItem.SubItems.Count <= i) OrElse (curItem.SubItems.Item(i).Text = "") Then
                    x += fields(i).width
                    Continue For
                End If
                ' LineLimit shows only whole lines that fit in the cell height; NoWrap keeps the
                ' text on one line.
                If fields(i).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                ' Columns 0, 2 and 6 are centred, columns 3 to 5 are right-aligned, and column 1
                ' is left-aligned.
                Select Case i
                    Case 0, 2, 6
                        fmt.Alignment = StringAlignment.Center
                    Case 3, 4, 5

                        fmt.Alignment = StringAlignment.Far
                    Case 1
                        fmt.Alignment = StringAlignment.Near
                End Select

                fmt.LineAlignment = fields(i).LineAlignment
                rect.X = x
                rect.Y = Me.curY
                rect.Width = fields(i).width
                ' Each cell is drawn at its own measured height, while the row as a whole advances
                ' by the shared actualHeight below.
                rect.Height = fields(i).actualHeight
                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                x += fields(i).width
            Next
        End If
        ' curY advances even on skipped pages, so page breaks match those of the pages that are
        ' drawn.
        curY += actualHeight
        If Me.needPrint Then gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY) ''画0级列表每一行的下边
        curY += 1 ''画0级列表每一行的下边
        Return True
    End Function

    ''' <summary>
    '''  输出Excel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ExpExcel(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sheet As NPOI.HSSF.UserModel.HSSFSheet
        '打开文件对话框，设置参数
        Dim openFileDlg As New SaveFileDialog

        ' The filter and extension produce a legacy .xls file, which matches the HSSF workbook
        ' written below.
        openFileDlg.Filter = "计算式(*.xls)|*.xls"
        openFileDlg.DefaultExt = "xls"
        openFileDlg.Title = "导出Excel"
        openFileDlg.FileName = "工程量汇总指标"
        ''弹出文件对话框

        If openFileDlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        Dim strFileName = openFileDlg.FileName
        '创建表头

        Dim workBook As New NPOI.HSSF.UserModel.HSSFWorkbook
        ' Sheet numbering starts at 1, and fileNum holds the number of the next extra sheet.
        sheet = TryCast(workBook.CreateSheet("列表1"), NPOI.HSSF.UserModel.HSSFSheet)
        Dim fileNum As Integer = 2
        ExcelHeadZB(workBook, sheet, "工程量汇总指标")

        ' Cell styles must be ready before any row is written. If SetStyle fails, the export stops
        ' without saving.
        If Not SetStyle(workBook) Then Return
        ' Uses the same walk state as printing, so the export starts again from the first root
        ' item.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        ' Data rows start at zero-based row 3.
        Dim iRow As Integer = 3
        Dim parentItem As TreeListViewItem
        Dim ends As Boolean = False
        Dim row As NPOI.HSSF.UserModel.HSSFRow
        While (True)
            ' Items deeper than the display level get no row, but the walk still visits their
            ' descendants.
            If curItem.Level <= Me.level Then
                row = TryCast(sheet.CreateRow(iRow), NPOI.HSSF.UserModel.HSSFRow)
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(row)
                    Case Else
                        ExpLevel0(row)
                End Select
                iRow += 1
            End If
            ' This is the same depth-first step as in PrintData. With no page limit, the walk ends
            ' only after the last root item.
            If curItem.ChildrenCount > 0 Then  '有
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0

            Else '没有,则找他的上级的下一个节点
                parentItem = curItem.Parent
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            ends = True
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items.Item(itemIdx(0))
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

            If ends Then Exit While

            ' Once iRow reaches 65536, starts another sheet named 列表2, 列表3 and so on, repeats
            ' the heading and restarts at row 3.
            If iRow >= 65536 Then
                ' 65536 is the row limit of an .xls sheet, whose rows are numbered 0 to 65535.
                sheet = TryCast(workBook.CreateSheet("列表" & fileNum), NPOI.HSSF.UserModel.HSSFSheet)
                ExcelHeadZB(workBook, sheet, "工程量汇总指标")
                fileNum += 1
                iRow = 3
            End If
        End While
        ' An IOException, such as one raised when the file is open elsewhere, shows a message and
        ' returns without the success notice.
        Try
            Dim file As New System.IO.FileStream(strFileName, System.IO.FileMode.Create)
            workBook.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As IO.IOException
            MsgBox("此文件已打开，请关闭后在导出", vbInformation + vbOKOnly, "导出EXECl文件")
            Return
        End Try

        workBook.Dispose()
        workBook = Nothing
        sheet = Nothing
        MsgBox("导出报表成功")
    End Sub
    ''' <summary>
    ''' 输出0级数据
    ''' </summary>
    ''' <param name="row"></param>
    Private Sub ExpLevel0(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        If curItem.Level > level Then Return
        Dim i As Integer
        Dim collgov As NPOI.HSSF.UserModel.HSSFCell
        ' Every subitem becomes a text cell, numbers included, so the workbook receives the
        ' strings shown on screen.
        For i = 0 To curItem.SubItems.Count - 1
            collgov = TryCast(row.CreateCell(i), NPOI.HSSF.UserModel.HSSFCell)
            collgov.SetCellValue(CStr(curItem.SubItems.Item(i).Text))
            ' The column-to-style mapping follows PrintLevel0's alignment groups: column 1 alone,
            ' columns 0, 2 and 6, and columns 3 to 5.
            Select Case i
                Case 1
                    collgov.CellStyle = style2
                Case 0, 2, 6
                    collgov.CellStyle = style1

                Case 3, 4, 5
                    collgov.CellStyle = style3
            End Select
        Next
        ' Rows with fewer than five subitems are padded with empty style1 cells up to index 4. For
        ' example, three subitems add cells 3 and 4.
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                collgov = TryCast(row.CreateCell(i), NPOI.HSSF.UserModel.HSSFCell)
                collgov.SetCellValue("")
                collgov.CellStyle = style1
            Next
        End If
    End Sub
End Class
