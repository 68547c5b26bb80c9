' Prints a tree of rows as a five-column table through PrintDocument events, and exports the same
' rows to an .xls workbook with NPOI. Init wires the print and export handlers and defines the
' columns. BeginPrint creates fonts and rewinds the traversal, PrintPage lays out each page, and
' EndPrint disposes the fonts. Printing and export both walk the tree depth-first through the
' shared curItem and itemIdx, so each pass starts by resetting them to the first top-level item.
' Clear must be called to detach the same handlers that Init attached.
Imports System.Drawing.Printing
Imports System.IO
Imports CadLib

Public Class DORLETORFbDeReport
    Inherits ReportBaseClass
    ''' <summary>
    ''' True while the page being laid out should actually be drawn; false pages are only measured
    ''' so the traversal can advance past them.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Counts pages drawn in this print job; compared with allowPages.Count to stop after the last
    ''' requested page.
    ''' </summary>
    Private printed As Integer = 0
#Region "属性"
    ''' <summary>
    ''' Set after the first BeginPrint, so the default margins are applied only once and later
    ''' margin changes on the document are not overwritten.
    ''' </summary>
    Private isfirst As Boolean = False
#End Region
#Region "函数"
    ''' <summary>
    ''' Returns False without attaching any handler when the tree is empty, because BeginPrint and
    ''' export both read data.Items(0).
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As PrintDocument, ByVal levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then
            Return False
        End If

        MyBase.Init(data, docPrint, levelnum)
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings

        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel
        ' Column widths are provisional: PrintPage recomputes the width of column 2 from the page
        ' margins.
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
    Private Sub SetFields()
        ' ReDim fields(4) gives five columns, indices 0 to 4, which PrintTitle, the row printers
        ' and the vertical rules all iterate over.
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
    '开始打印
    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        ' Fonts and the pen are created per print job and released in EndPrint, so the two
        ' handlers must stay paired.
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)
        boldPen = New Pen(Color.Black, 1)
        ' Rewinds the traversal to the first top-level item; itemIdx holds, for each level, the
        ' index of the current node within its parent.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        If (Not isfirst) Then
            print.docPrint.DefaultPageSettings.Margins.Right = 50
            print.docPrint.DefaultPageSettings.Margins.Left = 100
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If
        ' Forces the first PrintPage to measure font heights and count the total pages before
        ' anything is drawn.
        needCalcHeight = True
        thisPage = 1
        printed = 0
    End Sub
    '结束打印
    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub
    '打印页
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds
        measureSize.Height = margin.Height
        ' Column 2 takes whatever width the other four leave: a 700-wide margin area minus
        ' 40+100+80+40 leaves 440.
        fields(2).width = margin.Width - fields(0).width - fields(1).width - fields(4).width - fields(3).width ''需求工程名称占多大的宽度
        If needCalcHeight Then
            iCaption = fontCaption.GetHeight(gdi)
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)
            iTailY = e.MarginBounds.Bottom
            Me.GetAllpages(gdi) '获取总页数
            needCalcHeight = False
        End If
        Dim tempY, i, tempX As Integer

        ' Pages not listed in allowPages are laid out with needPrint False and skipped; the loop
        ' continues until it reaches a page to draw or the data runs out. An empty allowPages
        ' means every page is drawn.
        Do
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top
            needPrint = (allowPages.Count = 0) OrElse allowPages.Contains(thisPage)
            PrintCaption(gdi)
            PrintHead(gdi)
            ' Remembers the top of the column-title band so the vertical rules can run from there
            ' down to the last row.
            tempY = curY
            PrintTitle(gdi)
            ' PrintData returns True when a row did not fit, so the next page resumes at the same
            ' curItem.
            e.HasMorePages = PrintData(e)
            If needPrint Then
                gdi.DrawLine(boldPen, margin.Left, tempY, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, tempY, margin.Right, curY)
                tempX = curX
                ' Inner rules sit at cumulative widths (left+40, left+140, and so on); the last
                ' column boundary is the bold right border, so the loop stops at Length-2.
                For i = 0 To fields.Length - 2
                    tempX += fields(i).width
                    gdi.DrawLine(Pens.Black, tempX, tempY, tempX, curY)
                Next
                '最后一页画下边线
                If Not e.HasMorePages Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If
            End If
            thisPage += 1
            If needPrint Then Exit Do
            If Not e.HasMorePages Then Exit Do
        Loop
        printed += 1
        ' With allowPages {3}, the first call skips pages 1 and 2, draws page 3, printed becomes 1
        ' and the job ends. With an empty list the count is 0 and never matches.
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
        ' Runs after this page's drawing, with HasMorePages already decided.
        MyBase.PrintPage(sender, e)
    End Sub
    '查询页
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub
    '标题
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        If needPrint Then gdi.DrawString("分部项目定额（定额模式）", fontCaption, Brushes.Black, rect, fmt)
        curY += iCaption
    End Sub
    '表头
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        ' The project name gets the left four fifths of the width; the page counter is
        ' right-aligned in the remaining fifth.
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Dim sjs As String = ""
        PubJssClass.GetPrjName(sjs)

        If needPrint Then gdi.DrawString("工程名称:" + sjs, fontHead, Brushes.Black, rect, fmt)
        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        ' The total comes from print.pages, which is filled before any drawing, when
        ' needCalcHeight triggers GetAllpages.
        If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & (print.pages) & "页", fontHead, Brushes.Black, rect, fmt)
        curY += iHead
    End Sub

    '表格标题
    Private Sub PrintTitle(ByRef gdi As Graphics)
        ' Two bold rules bracket the title band; the band plus padding advances curY by iTitle+6
        ' in all.
        If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
        curY += 2
        Dim thisX As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        Dim i As Integer
        For i = 0 To fields.Length - 1
            rect.X = thisX
            rect.Width = fields(i).width
            If needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            thisX += fields(i).width
        Next
        curY += iTitle + 4
    End Sub
    '页脚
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

    '数据
    Private Function PrintData(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
        ' Prints rows until one fails to fit (returns True: more pages) or the last top-level item
        ' has been printed (returns False).
        Dim Success As Boolean = False

        Do
            Select Case curItem.Level
                Case 0
                    Success = PrintLevel0(e.Graphics)
                Case 1
                    Success = PrintLevel1(e.Graphics)
                ' Every level deeper than 1 uses the level-1 layout.
                Case Else
                    Success = PrintLevel1(e.Graphics)
            End Select
            If Success Then
                '打印 item级别等于当前级别
                If curItem.ChildrenCount > 0 Then
                    curItem = curItem.Items(0)
                    '设置打印到的位置
                    itemIdx(curItem.Level) = 0
                Else
                    Dim par As TreeListViewItem
                    par = curItem.Parent
                    Do
                        If curItem.Level = 0 Then
                            ' The walk ends only after the last top-level item and its whole
                            ' subtree are done.
                            If itemIdx(0) = data.Items.Count - 1 Then Return False
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        ElseIf itemIdx(curItem.Level) = par.Items.Count - 1 Then
                            '如果item当前级别是父级的最后一个
                            curItem = par
                            par = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = par.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    Loop
                End If
            Else
                Return True
            End If
        Loop
    End Function
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        ' CalcDataHeight acts as the fit test: when it returns False nothing is drawn, curY is
        ' untouched and the caller ends the page. The test runs even for items that are then
        ' skipped.
        If Not CalcDataHeight(gdi) Then Return False
        ' Items deeper than level produce no row but still count as handled, so the traversal
        ' continues into and past them.
        If curItem.Level > level Then Return True
        Dim i, thisX As Integer
        thisX = curX
        If needPrint Then
            For i = 0 To fields.Length - 1
                ' Missing or empty cells are skipped, but thisX still advances so later cells stay
                ' in their columns.
                If Not curItem.SubItems.Count > i OrElse curItem.SubItems(i).Text = "" Then
                    thisX += fields(i).width
                    Continue For
                End If
                If fields(i).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                ' Serial number and unit are centred, the quantity is right-aligned, and code and
                ' name are left-aligned.
                Select Case i
                    Case 0, 3 ''序号  单位
                        fmt.Alignment = StringAlignment.Center
                    Case 4 ''工程量
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 5 '' 项目编码 项目名称 含量名称
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(i).LineAlignment
                rect.X = thisX
                rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight
                gdi.DrawString(curItem.SubItems(i).Text, fbFont, Brushes.Black, rect, fmt)
                thisX += fields(i).width
            Next
        End If
        '画线
        curY += actualHeight
        If needPrint Then gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        ' The extra unit leaves room for the separator line just drawn.
        curY += 1

        Return True
    End Function
    ''' <summary>
    ''' Same layout as PrintLevel0 except that cells use the regular data font instead of the bold
    ''' one.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        Dim i, thisX As Integer

        thisX = curX
        If needPrint Then
            For i = 0 To fields.Length - 1
                If Not curItem.SubItems.Count > i OrElse curItem.SubItems(i).Text = "" Then
                    thisX += fields(i).width
                    Continue For
                End If
                If fields(i).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case i
                    Case 0, 3 ''序号  单位
                        fmt.Alignment = StringAlignment.Center
                    Case 4 ''工程量
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 5 '' 项目编码 项目名称 含量名称
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(i).LineAlignment
                rect.X = thisX
                rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight
                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                thisX += fields(i).width
            Next
        End If
        '画线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1

        Return True
    End Function
#End Region
#Region "导出Excel"
    '导出Excel
    Private Sub ExpExcel(ByVal sender As Object, ByVal e As EventArgs)
        ' When isStudy reports True, export stops before any dialog is shown.
        If isStudy() Then
            Exit Sub
        End If
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.Filter = "计算式(*.xls)|*.xls"
        SaveFileDialog1.DefaultExt = "xls"
        SaveFileDialog1.Title = "导出Excel"
        SaveFileDialog1.FileName = "措施项目清单与定额"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim filename As String = SaveFileDialog1.FileName
        Dim objfile As FileStream
        Dim hssfworkbook As NPOI.HSSF.UserModel.HSSFWorkbook
        Dim hssfsheet As NPOI.HSSF.UserModel.HSSFSheet
        Dim hssfrow As NPOI.HSSF.UserModel.HSSFRow

        hssfworkbook = New NPOI.HSSF.UserModel.HSSFWorkbook
        hssfsheet = hssfworkbook.CreateSheet("列表1")

        ' Sheet names continue from 列表2 when the first sheet fills up.
        Dim sheetindex As Integer = 2
        ExcelHeadCsResult(hssfworkbook, hssfsheet, "措施项目清单与定额")
        If Not SetStyle(hssfworkbook) Then
            Exit Sub '设置样式
        End If
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        ' Data rows start at index 3, leaving rows 0 to 2 above them.
        Dim rownum As Integer = 3
        Dim Success As Boolean = False
        Dim par As TreeListViewItem
        ' Uses the same depth-first walk as PrintData, but finishes by setting Success instead of
        ' returning, so the save code below still runs.
        Do
            ' Items deeper than level get no row but are still traversed, so their descendants are
            ' reached in order.
            If curItem.Level <= level Then
                hssfrow = hssfsheet.CreateRow(rownum)
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(hssfrow)
                    Case 1
                        ExpLevel1(hssfrow)
                    ' Unlike printing, levels deeper than 1 take the level-0 export layout.
                    Case Else
                        ExpLevel0(hssfrow)
                End Select
                rownum += 1
            End If
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                '设置打印到的位置
                itemIdx(curItem.Level) = 0
            Else
                par = curItem.Parent
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            Success = True
                            Exit Do
                        End If
                        itemIdx(0) += 1
                        curItem = data.Items(itemIdx(0))
                        Exit Do
                    ElseIf itemIdx(curItem.Level) = par.Items.Count - 1 Then
                        '如果item当前级别是父级的最后一个
                        curItem = par
                        par = curItem.Parent
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = par.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If Success Then
                Exit Do
            End If
            ' An .xls sheet holds row indices 0 to 65535, so once rownum passes that the rest goes
            ' on a new sheet that gets its own header and restarts at row 3.
            If rownum > 65535 Then
                hssfsheet = hssfworkbook.CreateSheet("列表" & sheetindex)
                ExcelHeadCsResult(hssfworkbook, hssfsheet, "措施项目清单与定额")
                sheetindex += 1
                rownum = 3
            End If
        Loop
        '保存
        Try
            objfile = New FileStream(filename, FileMode.Create)
            hssfworkbook.Write(objfile)
            objfile.Close()
            objfile.Dispose()
            objfile = Nothing
        Catch ex As IOException
            If objfile IsNot Nothing Then objfile.Dispose()
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try
        hssfworkbook.Dispose()
        hssfworkbook = Nothing
        hssfsheet = Nothing
        MsgBox("导出报表成功", MsgBoxStyle.OkOnly)
    End Sub

    '0级
    Private Sub ExpLevel0(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim c As NPOI.HSSF.UserModel.HSSFCell
        ' One cell per subitem; any column past index 4 keeps the default style.
        For i = 0 To curItem.SubItems.Count - 1
            c = row.CreateCell(i)
            c.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2
                    c.CellStyle = style2
                Case 0, 3
                    c.CellStyle = style1
                Case 4
                    c.CellStyle = style3
                Case 5

            End Select
        Next
        ' Rows with fewer than five subitems are padded with empty style1 cells up to column 4, so
        ' every exported row has five styled cells.
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                c = row.CreateCell(i)
                c.SetCellValue("")
                c.CellStyle = style1
            Next
        End If

    End Sub
    '1级s
    Private Sub ExpLevel1(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim i As Integer
        Dim c As NPOI.HSSF.UserModel.HSSFCell
        For i = 0 To curItem.SubItems.Count - 1
            c = row.CreateCell(i)
            c.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2
                    c.CellStyle = style2
                Case 0, 3
                    c.CellStyle = style1
                Case 4
                    c.CellStyle = style3
                Case 5

            End Select
        Next
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                c = row.CreateCell(i)
                c.SetCellValue("")
                c.CellStyle = style1
            Next
        End If

    End Sub
#End Region
End Class
