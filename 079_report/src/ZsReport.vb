''' <summary>
''' 房间装饰工程量汇总
''' </summary>
Public Class ZsReport
    Inherits ReportBaseClass

    ''' <summary>
    ''' Set once the default margins and A4 paper have been applied, so the later print jobs of this
    ''' instance leave DefaultPageSettings as they find them.
    ''' </summary>
    Private isFirst As Boolean = False
    ''' <summary>
    ''' True when the current page is one to be drawn. Pages outside the requested list are still
    ''' laid out, so the row position advances, but nothing is drawn on them.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Counts the pages drawn in the current job. PrintPage compares it with allowPages.Count to
    ''' stop once every requested page is out.
    ''' </summary>
    Private printed As Integer = 0

    ''' <summary>
    ''' An empty tree returns False before MyBase.Init and before any handler is attached. Each
    ''' successful Init adds the five handlers again, so it is paired with Clear to keep each event
    ''' firing once.
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As System.Drawing.Printing.PrintDocument, ByVal levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then
            Return False
        End If

        Call MyBase.Init(data, docPrint, levelnum)

        AddHandler Me.print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler Me.print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler Me.print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler Me.print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler Me.print.btnExpExcel.Click, AddressOf ExpExcel

        Call Me.SetFields()

        Return True
    End Function

    ''' <summary>
    ''' Removes the same five handlers that Init attached. AddressOf on the same method of this
    ''' instance yields an equal delegate, so the removal matches.
    ''' </summary>
    Public Shadows Sub Clear()
        RemoveHandler Me.print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler Me.print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler Me.print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler Me.print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler Me.print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub

    ''' <summary>
    ''' Defines five columns, 40+200+200+40+80 wide. Column 2's width is a placeholder that
    ''' PrintPage replaces with whatever width the margins leave over.
    ''' </summary>
    Private Sub SetFields()
        Me.fields = New PrintField(4) {} '数据库中的无序号需要手工添上
        Me.fields(0) = New PrintField
        Me.fields(0).title = "序号"
        Me.fields(0).width = 40.0!
        Me.fields(0).AutoWrap = True
        Me.fields(1) = New PrintField
        Me.fields(1).title = "房间名称/项目编码"
        Me.fields(1).width = 200.0!
        Me.fields(1).AutoWrap = True
        Me.fields(2) = New PrintField
        Me.fields(2).title = "项目名称"
        Me.fields(2).width = 200.0!
        Me.fields(2).AutoWrap = True
        Me.fields(3) = New PrintField
        Me.fields(3).title = "单位"
        Me.fields(3).width = 40.0!
        Me.fields(3).AutoWrap = True
        Me.fields(4) = New PrintField
        Me.fields(4).title = "工程量"
        Me.fields(4).width = 80.0!
        Me.fields(4).AutoWrap = True
    End Sub

#Region "打印"

    ''' <summary>
    ''' Runs at the start of every print or preview job. It creates the fonts and pen that EndPrint
    ''' disposes and restarts the tree walk at the first top-level item with every itemIdx entry set
    ''' to 0.
    ''' </summary>
    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        Me.fontCaption = New Font("宋体", 18, FontStyle.Bold)
        Me.fontTitle = New Font("宋体", 11, FontStyle.Bold)
        Me.fontHead = New Font("宋体", 9)
        Me.fontTail = New Font("宋体", 9)
        Me.fontData = New Font("宋体", 9)

        Me.boldPen = New Pen(Color.Black, 1.0!)

        Me.curItem = Me.data.Items(0)

        For i As Integer = 0 To Me.itemIdx.Length - 1
            Me.itemIdx(i) = 0
        Next

        If Not isFirst Then
            Me.print.docPrint.DefaultPageSettings.Margins.Right = 80
            Me.print.docPrint.DefaultPageSettings.Margins.Left = 80
            Me.print.docPrint.DefaultPageSettings.Margins.Top = 100
            Me.print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            ' PaperSize units are hundredths of an inch, so 827 x 1169 is 8.27 x 11.69 inches.
            ' After the 80/80 side margins this leaves a MarginBounds width of 667.
            Me.print.docPrint.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 827, 1169)
            isFirst = True
        End If

        ' Forces the first PrintPage call of the job to measure fonts, size column 2 and call
        ' GetAllpages before any page is laid out.
        Me.needCalcHeight = True
        Me.thisPage = 1
        Me.printed = 0
    End Sub

    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        Me.fontCaption.Dispose()
        Me.fontTitle.Dispose()
        Me.fontHead.Dispose()
        Me.fontTail.Dispose()
        Me.fontData.Dispose()
        Me.boldPen.Dispose()
    End Sub

    ''' <summary>
    ''' Each call outputs one physical page. Unrequested pages are laid out without drawing inside
    ''' the loop, which carries curItem forward, until a requested page is drawn or the data runs
    ''' out.
    ''' </summary>
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics

        Me.curX = e.MarginBounds.Left
        Me.curY = e.MarginBounds.Top

        If Me.needCalcHeight Then
            Me.margin = e.MarginBounds

            Me.measureSize.Height = margin.Height

            ' Column 2 takes the remaining width. With the default A4 settings: 667 - 40 - 200 -
            ' 40 - 80 = 307.
            Me.fields(2).width = Me.margin.Width - Me.fields(0).width - Me.fields(1).width - Me.fields(3).width - Me.fields(4).width

            Me.iCaption = Me.fontCaption.GetHeight(gdi)
            Me.iTitle = Me.fontTitle.GetHeight(gdi) + 2
            Me.iHead = Me.fontHead.GetHeight(gdi) + 2
            Me.iTail = Me.fontTail.GetHeight(gdi) + 2
            Me.iData = Me.fontData.GetHeight(gdi)

            ' Kept for PrintTail, which places the footer 2 units below the bottom margin.
            Me.iTailY = e.MarginBounds.Bottom


            ' Called once per job, after the margin, column widths and line heights above have
            ' been set.
            Call Me.GetAllpages(gdi)

            Me.needCalcHeight = False
        End If

        Do
            Me.curX = e.MarginBounds.Left
            Me.curY = e.MarginBounds.Top

            ' An empty allowPages means every page is drawn. Otherwise the page is drawn only if
            ' its number, as a string, is in the list.
            Me.needPrint = If(Me.allowPages.Count <> 0 AndAlso Not Me.allowPages.Contains(CStr(Me.thisPage)), False, True)

            Call Me.PrintCaption(gdi)
            Call Me.PrintHead(gdi)

            ' The grid lines start here, below the caption and header and at the top of the column
            ' title row.
            Dim beginY As Integer = Me.curY

            Call Me.PrintTitle(gdi)

            ' PrintData returns True when a row did not fit, so that row begins the next page.
            e.HasMorePages = Me.PrintData(e)

            If Me.needPrint Then
                '画周边线
                gdi.DrawLine(Me.boldPen, Me.margin.Left, beginY, Me.margin.Left, Me.curY)
                gdi.DrawLine(Me.boldPen, Me.margin.Right, beginY, Me.margin.Right, Me.curY)

                '画竖线
                Dim tmpX As Integer = Me.curX
                ' Only the gaps between columns get thin lines (Length - 2). The right edge of the
                ' last column is the bold border already drawn at margin.Right.
                For i As Integer = 0 To Me.fields.Length - 2
                    tmpX += Me.fields(i).width
                    gdi.DrawLine(Pens.Black, tmpX, beginY, tmpX, Me.curY)
                Next

                '画最后一根横线
                If Not e.HasMorePages Then
                    gdi.DrawLine(Me.boldPen, Me.curX, Me.curY, Me.margin.Right, Me.curY)
                End If
            End If

            Me.thisPage += 1

            ' A skipped page loops back to lay out the next page on the same Graphics without
            ' drawing. Running out of data on a skipped page also ends the loop, and HasMorePages
            ' stays False.
            If Me.needPrint Then Exit Do '只有在需要的页才退出循环体

            If Not e.HasMorePages Then Exit Do
        Loop

        ' With allowPages = {"2","3"}, the first call skips page 1 and draws page 2, so printed =
        ' 1. The second call draws page 3, so printed = 2, which equals the count and stops the
        ' job. With an empty list the count is 0, printed never equals it, and PrintData alone
        ' decides.
        printed += 1
        If printed = allowPages.Count Then e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Attached in Init but empty, so every page uses the document's default page settings.
    ''' </summary>
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub

    ''' <summary>
    ''' curY advances by the caption height whether or not anything is drawn, so skipped pages fill
    ''' the same rows as drawn ones.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        Me.rect.X = Me.curX
        Me.rect.Y = Me.curY
        Me.rect.Width = Me.margin.Width
        Me.rect.Height = Me.iCaption

        Me.fmt.FormatFlags = 0
        Me.fmt.Alignment = StringAlignment.Center
        Me.fmt.LineAlignment = StringAlignment.Center

        If Me.needPrint Then gdi.DrawString("房间装饰汇总表", Me.fontCaption, Brushes.Black, Me.rect, Me.fmt)

        Me.curY += Me.iCaption
    End Sub

    ''' <summary>
    ''' Splits the header line: the project name takes the left four fifths and "page n of m" takes
    ''' the right fifth. The total m comes from print.pages.
    ''' </summary>
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = Me.curX
        rect.Y = Me.curY
        rect.Width = Me.margin.Width * 4 / 5
        rect.Height = Me.iHead

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center

        Dim prjName As String = ""
        ' prjName is passed by reference, and whatever it holds afterwards is printed after 工程名称:.
        Call PubJssClass.GetPrjName(prjName)

        If Me.needPrint Then gdi.DrawString("工程名称:" & prjName, Me.fontHead, Brushes.Black, rect, fmt)

        rect.X = Me.curX + rect.Width
        rect.Y = Me.curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center

        rect.Width = Me.margin.Width / 5
        rect.Height = Me.iHead
        If Me.needPrint Then gdi.DrawString("第" & Me.thisPage & "页，共" & Me.print.pages & "页", Me.fontHead, Brushes.Black, rect, fmt)

        Me.curY += Me.iHead
    End Sub

    ''' <summary>
    ''' Two bold rules frame the title row, at curY and at curY + iTitle + 1. The later +2 and
    ''' +iTitle+4 steps move curY a total of iTitle + 6, which puts the first data row below the
    ''' lower rule.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As Graphics)
        If Me.needPrint Then gdi.DrawLine(Me.boldPen, Me.curX, Me.curY, Me.margin.Right, Me.curY)
        If Me.needPrint Then gdi.DrawLine(Me.boldPen, Me.curX, Me.curY + Me.iTitle + 1, Me.margin.Right, Me.curY + Me.iTitle + 1)

        Me.curY += 2

        Dim limitX As Single = Me.curX '用于自动换行计算边距
        rect.Y = Me.curY
        rect.Height = Me.iTitle

        Me.fmt.FormatFlags = 0
        Me.fmt.Alignment = StringAlignment.Center
        Me.fmt.LineAlignment = StringAlignment.Center

        For i As Integer = 0 To Me.fields.Length - 1
            rect.X = limitX
            rect.Width = Me.fields(i).width
            If Me.needPrint Then gdi.DrawString(Me.fields(i).title, Me.fontTitle, Brushes.Black, Me.rect, Me.fmt)

            limitX += Me.fields(i).width
        Next

        Me.curY += Me.iTitle + 4
    End Sub

    ''' <summary>
    ''' Draws a right-aligned footer just below the bottom margin. Unlike the other parts it does
    ''' not check needPrint.
    ''' </summary>
    Private Sub PrintTail(ByRef gdi As Graphics)
        Me.rect.X = Me.curX
        Me.rect.Y = Me.iTailY + 2
        Me.rect.Width = Me.margin.Width
        Me.rect.Height = Me.iTail

        Me.fmt.FormatFlags = 0
        Me.fmt.Alignment = StringAlignment.Far
        Me.fmt.LineAlignment = StringAlignment.Center

        gdi.DrawString("页脚" & Me.thisPage, Me.fontTail, Brushes.Black, Me.rect, Me.fmt)
    End Sub

    ''' <summary>
    ''' Walks the tree depth first from curItem. itemIdx(k) holds the sibling index of the current
    ''' item or ancestor at level k. Returns True when a row does not fit, leaving curItem on that
    ''' row for the next page, and False once the last top-level item and all its descendants are
    ''' done.
    ''' </summary>
    Private Function PrintData(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
        Dim bRtn As Boolean = False

        Do
            Select Case Me.curItem.Level
                Case 0
                    bRtn = Me.PrintLevel0(e.Graphics)
                Case 1
                    bRtn = Me.PrintLevel1(e.Graphics)
                Case 2
                    bRtn = Me.PrintLevel2(e.Graphics)
                ' Levels above 2 are drawn in the top-level style.
                Case Else
                    bRtn = Me.PrintLevel0(e.Graphics)
            End Select

            If bRtn Then
                ' A row that was handled moves to its first child if it has one. Otherwise the
                ' walk moves to the next sibling, climbing through parents that were on their last
                ' child.
                If Me.curItem.ChildrenCount > 0 Then
                    Me.curItem = Me.curItem.Items(0)
                    Me.itemIdx(Me.curItem.Level) = 0
                Else
                    Dim parent As TreeListViewItem = Me.curItem.Parent

                    Do
                        ' At level 0 the next row is the next top-level item. Finishing the last
                        ' one ends the data.
                        If Me.curItem.Level = 0 Then
                            If Me.itemIdx(0) = Me.data.Items.Count - 1 Then
                                Return False
                            Else
                                Me.itemIdx(0) += 1
                                Me.curItem = Me.data.Items(Me.itemIdx(0))
                            End If
                            Exit Do
                        Else
                            '最后一个
                            If itemIdx(Me.curItem.Level) = parent.Items.Count - 1 Then
                                Me.curItem = parent
                                parent = Me.curItem.Parent
                            Else
                                Me.itemIdx(Me.curItem.Level) += 1
                                Me.curItem = parent.Items(Me.itemIdx(Me.curItem.Level))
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
    ''' Style for top-level rows. The row is shaded across the full width with PubJssClass.bbKCol.
    ''' The serial number and unit columns are centred, the quantity is right-aligned, and the two
    ''' name columns are left-aligned.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        ' When CalcDataHeight returns False, the row is left for the next page. Rows deeper than
        ' level still pass this check before they are skipped without being drawn or moving curY.
        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        If curItem.Level > level Then
            Return True
        End If

        Dim cellX As Integer = Me.curX '主界面列标识行不需要换行

        If needPrint Then
            rect.X = Me.curX
            rect.Y = Me.curY
            rect.Width = 0.0!
            rect.Height = Me.actualHeight

            Dim i As Integer
            For i = 0 To fields.Length - 1
                rect.Width += fields(i).width
            Next

            gdi.FillRectangle(PubJssClass.bbKCol, rect)

            For i = 0 To fields.Length - 1
                ' Missing or empty subitems draw nothing, but cellX still advances by the column
                ' width so the following columns stay aligned.
                If Me.curItem.SubItems.Count <= i OrElse Me.curItem.SubItems(i).Text = "" Then
                    cellX += Me.fields(i).width
                    Continue For
                End If
                If Me.fields(i).AutoWrap Then
                    Me.fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    Me.fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case i
                    Case 0, 3
                        Me.fmt.Alignment = StringAlignment.Center
                    Case 4
                        Me.fmt.Alignment = StringAlignment.Far
                    Case 1, 2
                        Me.fmt.Alignment = StringAlignment.Near
                End Select

                Me.fmt.LineAlignment = Me.fields(i).LineAlignment

                rect.X = cellX
                rect.Y = Me.curY
                rect.Width = Me.fields(i).width
                ' Each cell uses its column's actualHeight, while curY later advances by the
                ' row-wide actualHeight.
                rect.Height = Me.fields(i).actualHeight
                gdi.DrawString(Me.curItem.SubItems(i).Text, Me.fontData, Brushes.Black, rect, Me.fmt)

                cellX += Me.fields(i).width
            Next
        End If

        Me.curY += Me.actualHeight

        If needPrint Then gdi.DrawLine(Pens.Black, Me.curX, Me.curY, Me.margin.Right, Me.curY)
        ' The extra 1 unit keeps the next row clear of the separator line just drawn.
        Me.curY += 1

        Return True
    End Function

    ''' <summary>
    ''' Same layout as PrintLevel0 without the shading. Column 1 (room name or item code) is centred
    ''' here.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        If curItem.Level > level Then
            Return True
        End If

        Dim cellX As Integer = Me.curX '主界面列标识行不需要换行

        If needPrint Then
            For i As Integer = 0 To fields.Length - 1
                If Me.curItem.SubItems.Count <= i OrElse Me.curItem.SubItems(i).Text = "" Then
                    cellX += Me.fields(i).width
                    Continue For
                End If
                If Me.fields(i).AutoWrap Then
                    Me.fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    Me.fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case i
                    Case 0, 1, 3
                        Me.fmt.Alignment = StringAlignment.Center
                    Case 4
                        Me.fmt.Alignment = StringAlignment.Far
                    Case 2
                        Me.fmt.Alignment = StringAlignment.Near
                End Select

                Me.fmt.LineAlignment = Me.fields(i).LineAlignment

                rect.X = cellX
                rect.Y = Me.curY
                rect.Width = Me.fields(i).width
                rect.Height = Me.fields(i).actualHeight
                gdi.DrawString(Me.curItem.SubItems(i).Text, Me.fontData, Brushes.Black, rect, Me.fmt)

                cellX += Me.fields(i).width
            Next
        End If

        Me.curY += Me.actualHeight

        If needPrint Then gdi.DrawLine(Pens.Black, Me.curX, Me.curY, Me.margin.Right, Me.curY)
        Me.curY += 1

        Return True
    End Function

    ''' <summary>
    ''' Same as PrintLevel1, except column 1 is right-aligned along with the quantity.
    ''' </summary>
    Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        If curItem.Level > level Then
            Return True
        End If

        Dim cellX As Integer = Me.curX '主界面列标识行不需要换行

        If needPrint Then
            For i As Integer = 0 To fields.Length - 1
                If Me.curItem.SubItems.Count <= i OrElse Me.curItem.SubItems(i).Text = "" Then
                    cellX += Me.fields(i).width
                    Continue For
                End If
                If Me.fields(i).AutoWrap Then
                    Me.fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    Me.fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                Select Case i
                    Case 0, 3
                        Me.fmt.Alignment = StringAlignment.Center
                    Case 1, 4
                        Me.fmt.Alignment = StringAlignment.Far
                    Case 2
                        Me.fmt.Alignment = StringAlignment.Near
                End Select

                Me.fmt.LineAlignment = Me.fields(i).LineAlignment

                rect.X = cellX
                rect.Y = Me.curY
                rect.Width = Me.fields(i).width
                rect.Height = Me.fields(i).actualHeight
                gdi.DrawString(Me.curItem.SubItems(i).Text, Me.fontData, Brushes.Black, rect, Me.fmt)

                cellX += Me.fields(i).width
            Next
        End If

        Me.curY += Me.actualHeight

        If needPrint Then gdi.DrawLine(Pens.Black, Me.curX, Me.curY, Me.margin.Right, Me.curY)
        Me.curY += 1

        Return True
    End Function
#End Region

#Region "导出excel"

    ''' <summary>
    ''' Writes the visible tree to an .xls workbook through NPOI HSSF. It uses the same depth-first
    ''' walk as PrintData, without paging, and writes only items at or above level.
    ''' </summary>
    Private Sub ExpExcel(ByVal sender As Object, ByVal e As EventArgs)
        Dim sd As New SaveFileDialog
        sd.Filter = "计算式(*.xls)|*.xls"
        sd.DefaultExt = "xls"
        sd.Title = "导出Excel"
        sd.FileName = "房间装饰汇总表"
        If (sd.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then Return

        Dim excelpath As String = sd.FileName

        '定义美化样色
        Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim sheet As NPOI.HSSF.UserModel.HSSFSheet = wb.CreateSheet("列表1")
        sheet.PrintSetup.Landscape = False
        ' Paper size code 9 is A4, matching the printed report.
        sheet.PrintSetup.PaperSize = 9

        '写入主sheet
        Dim sheetNO As Integer = 2
        Call ExcelHeadFjZs(wb, sheet, "房间装饰汇总表")
        ' If SetStyle returns False, the export stops before any file is written.
        If Not SetStyle(wb) Then Return

        ' Reuses curItem and itemIdx, the state the print walk uses. BeginPrint resets both at the
        ' start of each print job.
        Me.curItem = Me.data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0
        ' Holds the next sheet row index (0-based), starting at 3.
        Dim nowCol As Integer = 3
        Dim bExit As Boolean = False
        Do
            ' Rows deeper than level are not written, but their children are still walked.
            If Me.curItem.Level <= Me.level Then
                Dim row As NPOI.HSSF.UserModel.HSSFRow = sheet.CreateRow(nowCol)
                Select Case Me.curItem.Level
                    Case 0
                        Call ExpLevel0(row)
                    Case 1
                        Call ExpLevel1(row)
                    Case 2
                        Call ExpLevel2(row)

                    Case Else
                        Call ExpLevel0(row)
                End Select
                nowCol += 1
            End If

            If Me.curItem.ChildrenCount > 0 Then
                Me.curItem = Me.curItem.Items(0)
                Me.itemIdx(Me.curItem.Level) = 0
            Else
                Dim parent As TreeListViewItem = Me.curItem.Parent

                Do
                    If Me.curItem.Level = 0 Then
                        If Me.itemIdx(0) = Me.data.Items.Count - 1 Then
                            bExit = True
                            Exit Do
                        Else
                            Me.itemIdx(0) += 1
                            Me.curItem = Me.data.Items(Me.itemIdx(0))
                        End If
                        Exit Do
                    Else
                        '最后一个
                        If itemIdx(Me.curItem.Level) = parent.Items.Count - 1 Then
                            Me.curItem = parent
                            parent = Me.curItem.Parent
                        Else
                            Me.itemIdx(Me.curItem.Level) += 1
                            Me.curItem = parent.Items(Me.itemIdx(Me.curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If bExit Then Exit Do
            ' Once the row counter reaches 65536, output moves on to a new sheet with the same
            ' header. sheetNO starts at 2 because the first sheet is 列表1.
            If nowCol >= 65536 Then
                sheet = wb.CreateSheet("列表" & sheetNO)
                ExcelHeadFjZs(wb, sheet, "房间装饰汇总表")
                sheetNO += 1
                nowCol = 3
            End If
        Loop

        ' Any IOException while creating or writing the file shows one message and ends the export
        ' before the success message.
        Try
            Dim fs As New System.IO.FileStream(excelpath, System.IO.FileMode.Create)
            wb.Write(fs)
            fs.Close()
            fs.Dispose()
            fs = Nothing
        Catch ex As System.IO.IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        End Try

        wb.Dispose()
        wb = Nothing

        sheet = Nothing

        MsgBox("导出报表成功")
    End Sub

    ''' <summary>
    ''' Every subitem is written as a text cell, so quantities are stored as text. Styles mirror the
    ''' print alignment: style1 for columns 0 and 3, style2 for 1 and 2, style3 for 4. Columns past
    ''' 4 get no style.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        For cl As Integer = 0 To Me.curItem.SubItems.Count - 1
            Dim cell As NPOI.HSSF.UserModel.HSSFCell
            cell = row.CreateCell(cl)
            cell.SetCellValue(Me.curItem.SubItems(cl).Text)
            Select Case cl
                Case 0, 3
                    cell.CellStyle = style1
                Case 1, 2
                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select
        Next

        '数据库中的无序号
        If Me.curItem.SubItems.Count < 5 Then
            For cl As Integer = Me.curItem.SubItems.Count To 4
                Dim cell As NPOI.HSSF.UserModel.HSSFCell
                cell = row.CreateCell(cl)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as ExpLevel0, except column 1 takes style1, matching its centred print alignment.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        For cl As Integer = 0 To Me.curItem.SubItems.Count - 1
            Dim cell As NPOI.HSSF.UserModel.HSSFCell
            cell = row.CreateCell(cl)
            cell.SetCellValue(Me.curItem.SubItems(cl).Text)
            Select Case cl
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2
                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select
        Next


        '数据库中的无序号
        If Me.curItem.SubItems.Count < 5 Then
            For cl As Integer = Me.curItem.SubItems.Count To 4
                Dim cell As NPOI.HSSF.UserModel.HSSFCell
                cell = row.CreateCell(cl)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub


    ''' <summary>
    ''' Same as ExpLevel0, except column 1 takes style3 along with the quantity, matching its
    ''' right-aligned print.
    ''' </summary>
    Private Sub ExpLevel2(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        For cl As Integer = 0 To Me.curItem.SubItems.Count - 1
            Dim cell As NPOI.HSSF.UserModel.HSSFCell
            cell = row.CreateCell(cl)
            cell.SetCellValue(Me.curItem.SubItems(cl).Text)
            Select Case cl
                Case 0, 3
                    cell.CellStyle = style1
                Case 2
                    cell.CellStyle = style2
                Case 1, 4
                    cell.CellStyle = style3
            End Select
        Next

        '数据库中的无序号
        If Me.curItem.SubItems.Count < 5 Then
            For cl As Integer = Me.curItem.SubItems.Count To 4
                Dim cell As NPOI.HSSF.UserModel.HSSFCell
                cell = row.CreateCell(cl)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

#End Region

End Class
