' Prints and exports to .xls a five-column measures list held in a TreeListView, walking the tree
' depth-first in pre-order. Init attaches this instance's handlers to the shared print document
' and the export button, and Clear detaches them. BeginPrint rewinds the cursor (curItem with one
' itemIdx entry per level). Each PrintPage then lays out caption, header, column titles and rows
' until a row no longer fits, which leaves curItem on that row for the next page. Pages outside
' allowPages are laid out without drawing so the cursor stays in step. ExpExcel walks the same
' tree with the same cursor fields and writes one spreadsheet row per visible node.
Imports System.Drawing.Printing
Imports CadLib.CheckLib

Public Class DorletorCsQdReport
    Inherits ReportBaseClass

    ''' <summary>
    ''' Set by the first BeginPrint, so margins are forced only on this instance's first print run;
    ''' later runs keep whatever margins the page settings hold by then.
    ''' </summary>
    Dim isfirst As Boolean = False

    ''' <summary>
    ''' True when the page being laid out is to be drawn; every drawing call checks it, while curY
    ''' is updated either way.
    ''' </summary>
    Dim needPrint As Boolean
    ''' <summary>
    ''' Pages actually emitted in the current run, compared with allowPages.Count to stop after the
    ''' last selected page.
    ''' </summary>
    Dim printed As Integer = 0
    ''' <summary>
    ''' Returns False for an empty list before base state or handlers are touched, so nothing is
    ''' attached in that case. Shadows hides the base Init, so this version runs only when called
    ''' through this type.
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As Printing.PrintDocument, ByVal levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then Return False
        MyBase.Init(data, docPrint, levelnum)

        '设置事件处理函数
        AddHandler print.docPrint.BeginPrint, AddressOf Me.BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf Me.EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf Me.PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf Me.QueryPageSettings
        ' AddHandler adds a new subscription on every call, so a second Init without a Clear in
        ' between makes each handler run twice.
        AddHandler print.btnExpExcel.Click, AddressOf Me.ExpExcel

        SetFields()

        Return True
    End Function

    ''' <summary>
    ''' Detaches the same five handlers Init attached; AddressOf Me.X matches the delegates bound to
    ''' this instance.
    ''' </summary>
    Public Shadows Sub Clear()
        '取消事件处理函数
        RemoveHandler print.docPrint.BeginPrint, AddressOf Me.BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf Me.EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf Me.PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf Me.QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf Me.ExpExcel
    End Sub

    '设置表格的标题、栏宽度和是否自动换行
    Private Sub SetFields()
        ' Five columns, 40+150+150+40+100 = 480 units in total, laid out left to right from the
        ' left margin. The alignment and style cases in PrintLevel0/1 and ExpLevel0/1 are keyed on
        ' these indexes.
        ReDim Me.fields(5 - 1)
        Me.fields(0) = New PrintField
        fields(0).title = "序号"
        fields(0).width = 40
        fields(0).AutoWrap = True
        Me.fields(1) = New PrintField
        fields(1).title = "项目编码"
        fields(1).width = 150
        fields(1).AutoWrap = True
        Me.fields(2) = New PrintField
        fields(2).title = "项目名称"
        fields(2).width = 150
        fields(2).AutoWrap = True
        Me.fields(3) = New PrintField
        fields(3).title = "单位"
        fields(3).width = 40
        fields(3).AutoWrap = True
        Me.fields(4) = New PrintField
        fields(4).title = "工程量"
        fields(4).width = 100
        fields(4).AutoWrap = True
    End Sub

    'BeginPrint事件处理程序，只在开始打印时发生一次
    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        '初始化字体
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)

        '初始化画笔
        boldPen = New Pen(Color.Black, 1)

        '处理第一行数据
        curItem = data.Items(0)
        ' Rewinds the cursor to the first top-level item, so each run starts at the top even after
        ' an earlier run or an export moved curItem.
        itemIdx(curItem.Level) = 0

        ' PrintDocument margins are in hundredths of an inch: one inch on the left, top and
        ' bottom, half an inch on the right.
        If isfirst = False Then
            print.docPrint.DefaultPageSettings.Margins.Right = 50
            print.docPrint.DefaultPageSettings.Margins.Left = 100
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = True
        End If


        ' Makes the first PrintPage of this run remeasure font heights and recount pages; thisPage
        ' and printed restart so numbering and the allowPages stop check begin again.
        Me.needCalcHeight = True
        Me.thisPage = 1
        Me.printed = 0
    End Sub

    ''' <summary>
    ''' Releases the fonts and pen created in BeginPrint; since BeginPrint creates new ones each
    ''' run, every job has its own set.
    ''' </summary>
    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
    End Sub

    'PrintPage事件处理程序，每页发生一次
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        Dim gdi As System.Drawing.Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds
        measureSize.Height = margin.Height

        ' Font heights depend on the printer Graphics, so they are measured once per job on its
        ' first page, with 2 units of padding on title, head and tail rows, before GetAllpages
        ' runs.
        If needCalcHeight Then
            Me.iCaption = fontCaption.GetHeight(gdi)
            Me.iTitle = fontTitle.GetHeight(gdi) + 2
            Me.iHead = fontHead.GetHeight(gdi) + 2
            Me.iTail = fontTail.GetHeight(gdi) + 2
            Me.iData = fontData.GetHeight(gdi)
            Me.iTailY = e.MarginBounds.Bottom
            Me.GetAllpages(gdi)
            needCalcHeight = False
        End If

        Dim y1, i, x1 As Integer
        ' Each pass lays out one page. A page outside allowPages is still laid out fully with
        ' drawing suppressed, so curItem advances as it would on paper, and the loop goes on to
        ' the next page on the same Graphics. Example: allowPages = {3} lets pages 1 and 2 be
        ' consumed silently, and page 3 is drawn in this single call.
        Do
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top

            ' An empty allowPages means every page is printed.
            needPrint = allowPages.Count = 0 OrElse allowPages.Contains(thisPage)
            '打印本页
            PrintCaption(gdi)
            PrintHead(gdi)
            ' y1 marks the top of the title band; the vertical lines run from here down to the
            ' bottom of the last row.
            y1 = curY
            PrintTitle(gdi)
            ' PrintData returns True while rows remain, which is exactly what HasMorePages needs.
            e.HasMorePages = PrintData(e)
            If needPrint Then
                '画左边竖线
                gdi.DrawLine(boldPen, margin.Left, y1, margin.Left, curY)
                '画右边竖线
                gdi.DrawLine(boldPen, margin.Right, y1, margin.Right, curY)
                x1 = curX
                ' Inner separators sit at cumulative column widths (40, 190, 340, 380); the loop
                ' stops at Length-2 because the right margin line closes the last column.
                For i = 0 To fields.Length - 2
                    x1 += fields(i).width
                    gdi.DrawLine(Pens.Black, x1, y1, x1, curY)
                Next

                '画底边横线
                If e.HasMorePages = False Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If
            End If

            ' Skipped pages also advance thisPage, so header numbers match the full document.
            thisPage += 1
        Loop While needPrint = False AndAlso e.HasMorePages = True
        printed += 1
        ' With an empty allowPages, printed is at least 1 and never equals 0, so only PrintData
        ' ends the job. Otherwise the job stops once as many pages as were selected have been
        ' emitted.
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If

        ' Runs after HasMorePages has its final value.
        MyBase.PrintPage(sender, e)
    End Sub

    'QueryPageSettings事件处理程序。每页发生一次，在PrintPage之前
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As Printing.QueryPageSettingsEventArgs)

    End Sub

    '打印工程名
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        If Me.needPrint Then gdi.DrawString("措施项目清单", fontCaption, Brushes.Black, rect, fmt)

        curY += iCaption
    End Sub

    '打印表头
    Private Sub PrintHead(ByRef gdi As Graphics)
        '打印工程：
        rect.X = curX
        rect.Y = curY
        ' The head row is split: project name in the left four fifths, right-aligned page count in
        ' the last fifth, which starts where the first rectangle ends.
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center

        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        If Me.needPrint Then gdi.DrawString("工程名称:" & prjName, fontHead, Brushes.Black, rect, fmt)

        '打印第xxx页，共xxx页
        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        If Me.needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)

        curY += iHead
    End Sub

    '打印标题
    Private Sub PrintTitle(ByRef gdi As Graphics)
        ' Two bold lines frame the title band, at its top and iTitle+1 below it. Example: iTitle
        ' 16 at curY 100 puts the lines at 100 and 117, titles drawn at 102 with height 16, and
        ' the first data row at 122.
        If Me.needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        If Me.needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
        curY += 2

        Dim i As Integer, x As Single
        x = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        For i = 0 To fields.Length - 1
            rect.X = x
            rect.Width = fields(i).width

            If Me.needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)

            x += fields(i).width
        Next

        curY += iTitle + 4
    End Sub

    '打印页脚
    Private Sub PrintTail(ByRef gdi As Graphics)
        rect.X = curX
        ' Placed 2 units below iTailY, which PrintPage sets to the bottom margin edge, so the
        ' footer sits inside the bottom margin.
        rect.Y = iTailY + 2
        rect.Width = margin.Width
        rect.Height = iTail
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center

        gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)
    End Sub

    '打印数据，然后返回是否已经打印完毕
    Private Function PrintData(ByVal e As PrintPageEventArgs) As Boolean
        ' Returns True when a row did not fit and another page is needed, False once the last node
        ' has been handled. curItem and itemIdx carry the position between calls.
        Dim con As Boolean = False '控制是否继续打印数据
        Do
            ' Level 0 rows use the bold font; every deeper level shares PrintLevel1.
            Select Case curItem.Level
                Case 0
                    con = Me.PrintLevel0(e.Graphics)
                Case 1
                    con = Me.PrintLevel1(e.Graphics)
                Case Else
                    con = Me.PrintLevel1(e.Graphics)
            End Select

            If con Then
                ' itemIdx(level) holds the current node's position among its siblings at that
                ' level, which the climb below uses to find the next sibling.
                If curItem.ChildrenCount > 0 Then '有子节点
                    '定位到子节点
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else '没有子节点，则进入同级或父级的后续项目
                    ' Climbs until a next sibling exists. Example: top items A (children a1, a2)
                    ' and B. After a2, itemIdx(1)=1 equals 2-1, so curItem becomes A. At level 0,
                    ' itemIdx(0)=0 is below 1, so curItem becomes B.
                    Dim parent As TreeListViewItem
                    parent = curItem.Parent
                    Do
                        If curItem.Level = 0 Then
                            ' The last top-level item has no successor, so the whole tree has been
                            ' processed.
                            If itemIdx(0) = data.Items.Count - 1 Then Return False
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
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
            Else
                ' The row did not fit: curItem stays on it, so the next page starts with that row.
                Exit Do
            End If
        Loop

        Return True
    End Function

    '打印一级节点及以上节点，返回True表示可以打印下一节点，返回False表示打印失败
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        ' On False nothing is drawn, and PrintData ends the page with this item still current.
        If CalcDataHeight(gdi) = False Then Return False '纪录这一行的总高度，以此计算行分隔线的位置
        ' Nodes deeper than Me.level are still visited by the walk but take no space: True lets
        ' the walk go on without moving curY.
        If curItem.Level > Me.level Then Return True

        Dim idx, x As Integer
        x = curX

        If Me.needPrint Then
            For idx = 0 To fields.Length - 1
                '如果子项数小于列数，或者该子项为空
                If curItem.SubItems.Count <= idx OrElse curItem.SubItems(idx).Text = "" Then
                    x += fields(idx).width '则跳过该格
                    Continue For
                End If
                If fields(idx).AutoWrap Then
                    fmt.FormatFlags = System.Drawing.StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = System.Drawing.StringFormatFlags.NoWrap
                End If

                ' Serial number and unit are centered, quantity right-aligned, code and name
                ' left-aligned.
                Select Case idx
                    Case 0, 3
                        fmt.Alignment = StringAlignment.Center
                    Case 4
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 5
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(idx).LineAlignment

                '数据定位
                rect.X = x
                rect.Y = curY
                rect.Width = fields(idx).width
                ' Each cell box uses its column's actualHeight, while curY below advances by the
                ' row's actualHeight.
                rect.Height = fields(idx).actualHeight

                gdi.DrawString(curItem.SubItems(idx).Text, fbFont, Brushes.Black, rect, fmt)


                x += fields(idx).width
            Next
        End If
        ' curY advances even when needPrint is False, which keeps skipped pages paginated exactly
        ' like printed ones; the extra 1 below leaves room for the separator.
        curY += actualHeight
        '画行分隔线
        If Me.needPrint Then gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        curY += 1
        Return True
    End Function

    '打印二级节点及以下节点，返回True表示可以打印下一节点，返回False表示打印失败
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        '内容定位
        If CalcDataHeight(gdi) = False Then Return False '纪录这一行的总高度，以此计算行分隔线的位置
        ' Same layout as PrintLevel0 but in the regular data font, used for every level other than
        ' 0; the hidden-level check again follows the height check.
        If curItem.Level > Me.level Then Return True

        Dim x As Integer
        x = curX

        Dim idx As Integer
        If Me.needPrint Then
            For idx = 0 To fields.Length - 1
                '如果子项数小于列数，或者该子项为空
                If curItem.SubItems.Count <= idx OrElse curItem.SubItems(idx).Text = "" Then
                    x += fields(idx).width '则跳过该格
                    Continue For
                End If
                If fields(idx).AutoWrap Then
                    fmt.FormatFlags = System.Drawing.StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = System.Drawing.StringFormatFlags.NoWrap
                End If

                Select Case idx
                    Case 0, 3
                        fmt.Alignment = StringAlignment.Center
                    Case 4
                        fmt.Alignment = StringAlignment.Far
                    Case 1, 2, 5
                        fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = fields(idx).LineAlignment

                '数据定位
                rect.X = x
                rect.Y = curY
                rect.Width = fields(idx).width
                rect.Height = fields(idx).actualHeight

                gdi.DrawString(curItem.SubItems(idx).Text, fontData, Brushes.Black, rect, fmt)
                x += fields(idx).width
            Next
        End If
        curY += actualHeight
        '画行分隔线
        If Me.needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1
        Return True
    End Function

    Private Sub ExpExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When isStudy is True the export does nothing and shows no message.
        If isStudy() = True Then Exit Sub

        Dim dlg As New SaveFileDialog
        dlg.Filter = "计算式(*.xls)|*.xls"
        dlg.DefaultExt = "xls"
        dlg.Title = "导出Excel"
        dlg.FileName = "措施项目清单"
        If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim fileName As String
        fileName = dlg.FileName

        'NPOI
        Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim sheet As NPOI.HSSF.UserModel.HSSFSheet
        sheet = wb.CreateSheet("列表1")
        Dim sheetnum As Integer = 2

        ' Data rows start at index 3, below the heading this call writes.
        ExcelHeadCsResult(wb, sheet, "措施项目清单")
        '设置样式
        If SetStyle(wb) = False Then Exit Sub

        Dim row As NPOI.HSSF.UserModel.HSSFRow
        ' Export shares curItem and itemIdx with printing; BeginPrint rewinds them, so an export
        ' between print runs does not disturb the next run.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        Dim rowIndex As Integer = 3
        Dim child As TreeListViewItem  '用于寻找下一个后续节点
        Dim end_ As Boolean = False
        Do
            ' Rows are written only for levels up to Me.level, but the walk still descends into
            ' deeper nodes.
            If curItem.Level <= Me.level Then
                row = sheet.CreateRow(rowIndex)
                ' Level 1 goes through ExpLevel1 and every other level through ExpLevel0; both
                ' write cells the same way.
                Select Case curItem.Level
                    Case 0
                        ExpLevel0(row)  '保存rowIndex代表的行
                    Case 1
                        ExpLevel1(row)
                    Case Else
                        ExpLevel0(row)
                End Select
                rowIndex += 1
            End If

            ' Same pre-order step as PrintData, except that reaching the end sets end_ instead of
            ' returning, so the workbook is still saved.
            If curItem.ChildrenCount > 0 Then '有子节点
                '定位到子节点
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else '没有子节点，则进入同级或父级的后续项目
                child = curItem.Parent
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            end_ = True
                            Exit Do
                        End If
                        itemIdx(0) += 1
                        curItem = data.Items(itemIdx(0))
                        Exit Do
                    Else
                        If itemIdx(curItem.Level) = child.Items.Count - 1 Then
                            curItem = child
                            child = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = child.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If
            If end_ = True Then Exit Do

            ' An .xls sheet holds at most 65536 rows (indexes 0 to 65535). After row 65535 is
            ' written, rowIndex is 65536, and the next node goes to a new sheet named 列表2, 列表3 and
            ' so on, with its own heading and data again from row 3.
            If rowIndex > 65535 Then
                '新建一个sheet，继续输出
                sheet = wb.CreateSheet("列表" & sheetnum)
                '表头
                ExcelHeadCsResult(wb, sheet, "措施项目清单")
                sheetnum += 1
                rowIndex = 3
            End If
        Loop
        Dim file As System.IO.FileStream
        Try
            ' FileMode.Create overwrites an existing file. Any IOException is reported as the file
            ' being open, and the export ends without the success message.
            file = New System.IO.FileStream(fileName, IO.FileMode.Create)
            wb.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As IO.IOException
            If file IsNot Nothing Then file.Dispose()
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try
        wb.Dispose()
        wb = Nothing
        sheet = Nothing

        MsgBox("导出报表成功")
    End Sub

    '导出Excel
    Private Sub ExpLevel0(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        If curItem.Level > Me.level Then Exit Sub
        Dim idx As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell

        ' One cell per subitem: style1 for serial number and unit, style2 for code and name,
        ' style3 for quantity.
        For idx = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(idx)
            cell.SetCellValue(curItem.SubItems(idx).Text)
            Select Case idx
                Case 1, 2, 5
                    cell.CellStyle = Me.style2
                Case 0, 3
                    cell.CellStyle = Me.style1
                Case 4
                    cell.CellStyle = Me.style3
            End Select
        Next
        ' Rows with fewer than five subitems are padded with empty style1 cells up to column 4, so
        ' each row spans all five columns.
        If curItem.SubItems.Count < 5 Then
            For idx = curItem.SubItems.Count To 5 - 1
                cell = row.CreateCell(idx)
                cell.SetCellValue("")
                cell.CellStyle = Me.style1
            Next
        End If
    End Sub

    '导出Excel
    Private Sub ExpLevel1(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        ' Repeats the level filter ExpExcel already applies; apart from the name, the body matches
        ' ExpLevel0.
        If curItem.Level > Me.level Then Exit Sub
        Dim idx As Integer
        Dim cell As NPOI.HSSF.UserModel.HSSFCell

        For idx = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(idx)
            cell.SetCellValue(curItem.SubItems(idx).Text)
            Select Case idx
                Case 1, 2, 5
                    cell.CellStyle = Me.style2
                Case 0, 3
                    cell.CellStyle = Me.style1
                Case 4
                    cell.CellStyle = Me.style3
            End Select
        Next
        If curItem.SubItems.Count < 5 Then
            For idx = curItem.SubItems.Count To 5 - 1
                cell = row.CreateCell(idx)
                cell.SetCellValue("")
                cell.CellStyle = Me.style1
            Next
        End If
    End Sub
End Class
