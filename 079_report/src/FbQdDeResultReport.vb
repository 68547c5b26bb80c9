' Lays out the rows of a TreeListView as a six-column report, drawing them onto a PrintDocument
' page by page and writing them to an .xls workbook through NPOI. Init attaches the print-event
' and export-button handlers, and Clear detaches them. Both printing and export walk the tree
' depth first through the shared curItem and itemIdx state, writing only rows whose level is at
' most level. On each print job, BeginPrint rewinds that walk. The first PrintPage call measures
' fonts and runs GetAllpages. Each PrintPage call then lays out pages with drawing suppressed
' until it reaches a page listed in allowPages, so that page's content matches the full layout.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports System.IO
Imports CadLib.PublicFunc

''' <summary>
''' Column layout, fonts and the traversal cursor are kept in fields inherited from ReportBaseClass;
''' this class fills them in and drives them.
''' </summary>
Public Class FbQdDeResultReport
    Inherits ReportBaseClass

    ''' <summary>
    ''' Set per page in PrintPage; when False every draw call is skipped, but curY and curItem still
    ''' advance so skipped pages consume exactly the rows they would have printed.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Counts pages actually emitted in the current job; reset in BeginPrint.
    ''' </summary>
    Private printed As Integer = 0
    ''' <summary>
    ''' Ensures the margins below are forced only on the first job of this instance; later jobs keep
    ''' whatever margins the document holds by then.
    ''' </summary>
    Private isfirst As Boolean = False

    ''' <summary>
    ''' Returns False without touching the base or attaching handlers when the tree is empty,
    ''' because BeginPrint and ExpExcel both start from data.Items(0).
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, _
                         ByRef docPrint As PrintDocument, _
                         ByVal levelnum As Integer) As Boolean
        If (data.Items.Count = 0) Then
            Return False
        End If
        MyBase.Init(data, docPrint, levelnum)

        AddHandler print.docPrint.BeginPrint, AddressOf Me.BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf Me.EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf Me.PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf Me.QueryPageSettings

        AddHandler print.btnExpExcel.Click, AddressOf Me.ExpExcel

        SetFields()
        Return True
    End Function

    ''' <summary>
    ''' Detaches exactly the five handlers Init attached; pair each successful Init with one Clear
    ''' so handlers are not doubled.
    ''' </summary>
    Public Shadows Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf Me.BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf Me.EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf Me.PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf Me.QueryPageSettings

        RemoveHandler print.btnExpExcel.Click, AddressOf Me.ExpExcel
    End Sub

    ''' <summary>
    ''' 定义字段
    ''' </summary>
    Private Sub SetFields()
        ' Six columns, indices 0 to 5, widths in hundredths of an inch; the 80 for the last column
        ' is only a starting value, since PrintPage overwrites it.
        ReDim fields(5)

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
        fields(2).width = 150
        fields(2).AutoWrap = True

        fields(3) = New PrintField
        fields(3).title = "项目特征描述"
        fields(3).width = 257
        fields(3).AutoWrap = True

        fields(4) = New PrintField
        fields(4).title = "单位"
        fields(4).width = 40
        fields(4).AutoWrap = True

        fields(5) = New PrintField
        fields(5).title = "工程量"
        fields(5).width = 80
        fields(5).AutoWrap = True
    End Sub

    ''' <summary>
    ''' Runs at the start of every print or preview pass, so each pass re-measures and re-traverses
    ''' from the first row.
    ''' </summary>
    Protected Shadows Sub BeginPrint(ByVal sender As Object, _
                             ByVal e As System.Drawing.Printing.PrintEventArgs)
        fontCaption = New Drawing.Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Drawing.Font("宋体", 11, FontStyle.Bold)
        fontHead = New Drawing.Font("宋体", 9)
        fontTail = New Drawing.Font("宋体", 9)
        fontData = New Drawing.Font("宋体", 9)
        fbFont = New Drawing.Font("宋体", 9, FontStyle.Bold)
        boldPen = New Pen(Color.Black, 1)

        '从头开始
        curItem = data.Items(0)
        ' itemIdx holds, per tree level, the position of the current item among its siblings;
        ' PrintData uses it to find the next sibling.
        itemIdx(curItem.Level) = 0

        If Not isfirst Then
            ' Values are hundredths of an inch: one inch on left, top and bottom, half an inch on
            ' the right.
            print.docPrint.DefaultPageSettings.Margins.Right = 50
            print.docPrint.DefaultPageSettings.Margins.Left = 100
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If

        ' Forces PrintPage to recompute heights and rerun GetAllpages with this job's fonts.
        needCalcHeight = True

        thisPage = 1
        printed = 0
    End Sub

    ''' <summary>
    ''' Releases the fonts and pen created in BeginPrint; PrintPage must not run after this without
    ''' a new BeginPrint.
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
    ''' Each call yields at most one physical page: pages absent from allowPages are laid out
    ''' invisibly inside the loop, advancing thisPage and curItem, until an allowed page is drawn or
    ''' the data runs out.
    ''' </summary>
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics

        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top

        ''//////第一个问题：定位右边框在gdi中的位置
        margin = e.MarginBounds

        measureSize.Height = margin.Height '只需要宽度不要高度

        '最后一列（工程量）取剩余宽度
        fields(5).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width - fields(4).width

        ' Must come after the last-column width is set, because the dry run in GetAllpages lays
        ' out rows with these widths and heights.
        If needCalcHeight = True Then
            '计算字体高度
            iCaption = fontCaption.GetHeight(gdi)
            ' Title, head and tail rows get 2 units of padding above the bare font height; caption
            ' and data rows do not.
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)

            '页脚位置不变，计算一次
            iTailY = e.MarginBounds.Bottom

            ''虚拟打印一遍，计算所有有效页
            GetAllpages(gdi)

            needCalcHeight = False
        End If

        Do
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top

            '设置打印标志
            If allowPages.Count <> 0 Then
                ' An empty allowPages means every page is printed.
                needPrint = allowPages.Contains(thisPage)
            Else
                needPrint = True
            End If

            '打印页首
            PrintCaption(gdi)
            PrintHead(gdi)

            '打印标题栏
            Dim curY0 As Integer = curY
            ' curY0 marks the top of the title band, where the vertical borders start.
            PrintTitle(gdi)

            '打印数据
            e.HasMorePages = PrintData(e)

            '画边框线
            If needPrint Then
                gdi.DrawLine(boldPen, margin.Left, curY0, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, curY0, margin.Right, curY)
                Dim vx As Integer = curX
                ' vx starts at curX, which equals margin.Left; separators go after the first five
                ' columns only, since the sixth ends at margin.Right where the bold border is
                ' drawn.
                For i = 0 To fields.Length - 2
                    vx += fields(i).width
                    gdi.DrawLine(Pens.Black, vx, curY0, vx, curY)
                Next
                ' Only the last page gets a closing bold bottom line; earlier pages end on the
                ' thin separator under their last row.
                If Not e.HasMorePages Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If

            End If

            thisPage += 1
            ' Leave after a drawn page, or after a skipped page if no data remains; otherwise lay
            ' out the next page on the same graphics.
            If needPrint Then
                Exit Do
            Else
                If Not e.HasMorePages Then
                    Exit Do
                End If
            End If
        Loop

        ' Stops the job once every selected page has been emitted, even if data remains; with an
        ' empty allowPages this never matches, so only the end of data stops it.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
        MyBase.PrintPage(sender, e)
    End Sub

    ''' <summary>
    ''' Leaves page settings unchanged for every page.
    ''' </summary>
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub

    ''' <summary>
    ''' Draws the centred caption across the full margin width; curY advances whether or not
    ''' anything is drawn.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center '设置文字的对齐方式
        fmt.LineAlignment = StringAlignment.Center
        If needPrint Then gdi.DrawString("分部分项工程量清单与定额", fontCaption, Brushes.Black, rect, fmt)
        curY = curY + iCaption
    End Sub

    Private Sub PrintHead(ByRef gdi As Graphics)
        '左
        rect.X = curX
        rect.Y = curY
        ' The head line is split 4/5 for the project name on the left and 1/5 for the
        ' right-aligned "page n of total" text, whose total comes from print.pages.
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Dim pname As String = ""
        PubJssClass.GetPrjName(pname)
        If needPrint Then gdi.DrawString("工程名称:" + pname, fontHead, Brushes.Black, rect, fmt)
        '右
        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)
        curY = curY + iHead
    End Sub

    Private Sub PrintTitle(ByRef gdi As Graphics)
        ' Two bold rules bracket the title band; with iTitle = 17 the lower rule sits 18 below the
        ' upper one, and curY ends 23 below where it began (2 + 17 + 4).
        If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
        curY = curY + 2

        Dim vx As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        For i = 0 To fields.Length - 1
            rect.X = vx
            rect.Width = fields(i).width
            If needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            vx += fields(i).width
        Next

        curY = curY + iTitle + 4
    End Sub

    ''' <summary>
    ''' Draws the footer text right-aligned just below the bottom margin, at iTailY + 2, without
    ''' checking needPrint.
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
    ''' Preorder depth-first walk that returns True when a row did not fit, leaving curItem on that
    ''' row so the next page starts with it, and False after the last root's last descendant.
    ''' </summary>
    Private Function PrintData(e As PrintPageEventArgs) As Boolean
        Dim flg As Boolean = False
        Do
            ' Level 0 rows use PrintLevel0; every deeper level uses PrintLevel1.
            Select Case curItem.Level
                Case 0
                    flg = PrintLevel0(e.Graphics)
                Case 1
                    flg = PrintLevel1(e.Graphics)
                Case Else
                    flg = PrintLevel1(e.Graphics)
            End Select
            If Not flg Then
                Return True
            End If
            ' Descend to the first child before moving to siblings.
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                ' Climb until a next sibling exists; e.g. roots A (children a1, a2) and B: after
                ' a2, itemIdx(1) = 1 = count - 1, so climb to A, then itemIdx(0) = 0 < 1 moves to
                ' B.
                Dim parentItem As TreeListViewItem = curItem.Parent
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            Return False
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        End If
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
        Loop
    End Function

    ''' <summary>
    ''' A False from CalcDataHeight ends the page; PrintData then reports more pages and retries the
    ''' same item.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then '自动换行计算
            Return False
        End If

        Dim idx As Integer
        Dim vx As Integer = curX


        ' Rows deeper than level are measured but neither drawn nor given vertical space.
        If curItem.Level > level Then
            Return True
        End If

        If needPrint Then

            For idx = 0 To fields.Length - 1
                ' Missing or empty cells are skipped but still advance vx, so later columns stay
                ' aligned.
                If curItem.SubItems.Count <= idx OrElse curItem.SubItems(idx).Text = "" Then
                    vx += fields(idx).width
                    Continue For
                End If

                If fields(idx).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If

                ' Sequence number and unit are centred, quantity right-aligned, and code, name and
                ' description left-aligned.
                Select Case idx
                    Case 0, 4
                        fmt.Alignment = StringAlignment.Center
                    Case 5
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 3
                        fmt.Alignment = StringAlignment.Near
                End Select

                fmt.LineAlignment = fields(idx).LineAlignment

                rect.X = vx
                rect.Y = curY
                rect.Width = fields(idx).width
                rect.Height = fields(idx).actualHeight
                gdi.DrawString(curItem.SubItems(idx).Text, fbFont, Brushes.Black, rect, fmt)
                vx += fields(idx).width

            Next
        End If

        ' The row advances by the shared actualHeight plus 1 for its separator line, while each
        ' cell is drawn in its own field's actualHeight.
        curY = curY + actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1
        Return True
    End Function

    ''' <summary>
    ''' Same layout as PrintLevel0 but in the regular data font; used for every level from 1 down.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then '自动换行计算
            Return False
        End If

        Dim idx As Integer
        Dim vx As Integer = curX


        If curItem.Level > level Then
            Return True
        End If

        If needPrint Then

            For idx = 0 To fields.Length - 1
                If curItem.SubItems.Count <= idx OrElse curItem.SubItems(idx).Text = "" Then
                    vx += fields(idx).width
                    Continue For
                End If

                If fields(idx).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If

                Select Case idx
                    Case 0, 4
                        fmt.Alignment = StringAlignment.Center
                    Case 5
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 3
                        fmt.Alignment = StringAlignment.Near
                End Select

                fmt.LineAlignment = fields(idx).LineAlignment

                rect.X = vx
                rect.Y = curY
                rect.Width = fields(idx).width
                rect.Height = fields(idx).actualHeight
                gdi.DrawString(curItem.SubItems(idx).Text, fontData, Brushes.Black, rect, fmt)
                vx += fields(idx).width

            Next
        End If

        curY = curY + actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1
        Return True
    End Function

    ''' <summary>
    ''' 导出为EXCEL
    ''' </summary>
    Private Sub ExpExcel(sender As System.Object, e As System.EventArgs)
        ' Export is abandoned before any dialog when isStudy() returns True.
        If isStudy() Then
            Exit Sub
        End If

        Dim saveDlg As New SaveFileDialog
        saveDlg.Filter = "计算式(*.xls)|*.xls"
        saveDlg.DefaultExt = "xls"
        saveDlg.Title = "导出Excel"
        saveDlg.FileName = "分部分项工程量清单与定额"
        If saveDlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
        Dim fileName As String = saveDlg.FileName

        ' HSSF writes the legacy .xls format, whose sheets hold at most 65536 rows, indices 0 to
        ' 65535.
        Dim workbook As HSSFWorkbook = New HSSFWorkbook()
        Dim sheet As HSSFSheet = workbook.CreateSheet("列表1")
        Dim sheetidx As Integer = 2
        ' Data rows start at index 3, after the header written here; SetStyle failing aborts
        ' before any file is written.
        ExcelHeadResult(workbook, sheet, "分部分项工程量清单与定额")
        If (Not SetStyle(workbook)) Then
            Exit Sub
        End If

        '从头开始
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim iRow As Integer = 3
        Dim allDone As Boolean = False

        Do
            ' Rows deeper than level are walked but not written, matching the printed output.
            If curItem.Level <= level Then
                Dim irow1 As HSSFRow = sheet.CreateRow(iRow)
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(irow1)
                    Case 1
                        ExpLevel1(irow1)
                    Case Else
                        ExpLevel0(irow1)
                End Select
                iRow = iRow + 1
            End If

            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parentItem As TreeListViewItem = curItem.Parent
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            allDone = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        End If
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
            If allDone Then
                Exit Do
            End If

            ' Checked after advancing; once row 65535 has been written, the next item goes to a
            ' new sheet numbered 2, 3 and so on, with its own header and rows restarting at 3.
            If iRow > 65535 Then
                sheet = workbook.CreateSheet("列表" & sheetidx)
                ExcelHeadResult(workbook, sheet, "分部分项工程量清单与定额")
                sheetidx += 1
                iRow = 3
            End If
        Loop

        Dim file As FileStream = Nothing
        Try
            file = New FileStream(fileName, FileMode.Create)
            workbook.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As IOException
            If file IsNot Nothing Then
                file.Close()
            End If
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try

        workbook.Dispose()
        workbook = Nothing
        sheet = Nothing

        MsgBox("导出报表成功")

    End Sub

    ''' <summary>
    ''' Writes one cell per subitem, styled by column, then pads with empty style1 cells up to
    ''' column 5 so every row has six bordered cells.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As HSSFRow)
        Dim iCell As HSSFCell
        Dim iCol As Integer
        For iCol = 0 To curItem.SubItems.Count - 1
            iCell = row.CreateCell(iCol)
            iCell.SetCellValue(curItem.SubItems(iCol).Text)
            Select Case iCol
                Case 1, 2, 3
                    iCell.CellStyle = style2
                Case 0, 4
                    iCell.CellStyle = style1
                Case 5
                    iCell.CellStyle = style3
                Case Else
            End Select
        Next

        If curItem.SubItems.Count < 6 Then
            For iCol = curItem.SubItems.Count To 5
                iCell = row.CreateCell(iCol)
                iCell.SetCellValue("")
                iCell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Identical to ExpLevel0; kept separate so level 1 rows can be styled independently.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As HSSFRow)
        Dim iCell As HSSFCell
        Dim iCol As Integer
        For iCol = 0 To curItem.SubItems.Count - 1
            iCell = row.CreateCell(iCol)
            iCell.SetCellValue(curItem.SubItems(iCol).Text)
            Select Case iCol
                Case 1, 2, 3
                    iCell.CellStyle = style2
                Case 0, 4
                    iCell.CellStyle = style1
                Case 5
                    iCell.CellStyle = style3
                Case Else
            End Select
        Next

        If curItem.SubItems.Count < 6 Then
            For iCol = curItem.SubItems.Count To 5
                iCell = row.CreateCell(iCol)
                iCell.SetCellValue("")
                iCell.CellStyle = style1
            Next
        End If

    End Sub

End Class
