' Renders a tree of components and their quantity formulas as a five-column report, both to a
' PrintDocument and to an .xls workbook through NPOI. Init wires the print events and the Excel
' button of the inherited print form, and Clear removes them again. BeginPrint resets fonts,
' defaults and traversal state. Each PrintPage event then lays out caption, header and column
' titles, and PrintData walks the tree depth first through the shared curItem and itemIdx, drawing
' rows until one no longer fits. When the report depth is not 2, level-2 items are not drawn as
' rows; their label appears as a merged cell beside their level-3 children. In Excel, level-2
' items never get a row.
Imports System.Drawing.Printing
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Public Class GjReportView
    Inherits ReportBaseClass
    ''' <summary>
    ''' Set after the first BeginPrint so the A4 paper and margins are forced only once; later jobs
    ''' keep whatever page settings are then in place.
    ''' </summary>
    Private isFirst As Boolean = False
    ''' <summary>
    ''' Decided per page in PrintPage. While it is False, every draw call is skipped but curY and
    ''' curItem still advance, so pages outside allowPages keep the same layout.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Scratch bitmap that ExpLevel3 wraps in a Graphics only to measure text for Excel row
    ''' heights; nothing drawn on it is written to the workbook.
    ''' </summary>
    Private b As New Bitmap(200, 300)
    ''' <summary>
    ''' Created and disposed inside each ExpLevel3 call.
    ''' </summary>
    Private grd As Graphics
    '定义一个工作表
    Dim curSheet As HSSFSheet

    '定义全局变量 maxrownum（Excel导出时获取当前行中的一个单元格的行数最大值）,我们对行的的行高赋值为maxrownum
    Dim maxrownum As Integer = 0
    '记录已打印页数
    Dim printed As Integer = 0
    ''' <summary>
    ''' Top Y of the merged label for the current level-2 component on the current page. It is set
    ''' when the level-2 item is reached, and reset below the column titles when the component
    ''' continues onto a new page.
    ''' </summary>
    Dim y1 As Single = 0
    ''' <summary>
    ''' Set when a component's rows are cut by a page break, so the next PrintPage iteration
    ''' restarts y1 under the titles.
    ''' </summary>
    Dim IsNewPage As Boolean = False
    ''' <summary>
    ''' Text of the merged label on paper, built as 【sub-item 1】sub-item 3 from the level-2 item.
    ''' </summary>
    Dim cptName As String = ""
    ''' <summary>
    ''' Same label format for the Excel export; it is written into column 1 of the first child row
    ''' once the component's last child is exported.
    ''' </summary>
    Dim levetwostr As String = ""

    ''' <summary>
    ''' Returns False without touching the print form when the tree is empty, so no handlers are
    ''' attached. AddHandler does not check for duplicates, so calling Init twice without Clear
    ''' would make every event, including the Excel export, run twice.
    ''' </summary>
    Public Overloads Function Init(ByRef data As TreeListView, ByRef docPrint As PrintDocument, ByVal levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then
            Return False
        End If
        MyBase.Init(data, docPrint, levelnum)
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

        SetFields() '设置要打印的表头

        Return True
    End Function

    ''' <summary>
    ''' Detaches exactly the handlers Init attached; the AddressOf targets must match for
    ''' RemoveHandler to find them.
    ''' </summary>
    Public Overloads Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub
    ''' <summary>
    ''' Defines the five printed columns. The last width is only a starting value: PrintPage
    ''' overwrites it with whatever width the widened margin leaves after the first four (40 + 230 +
    ''' 40 + 60 = 370).
    ''' </summary>
    Private Sub SetFields()
        ReDim fields(4)
        fields(0) = New PrintField
        fields(0).title = "序号"
        fields(0).width = 40
        fields(0).AutoWrap = True
        fields(1) = New PrintField
        fields(1).title = "项目名称/构件位置"
        fields(1).width = 230
        fields(1).AutoWrap = True
        fields(2) = New PrintField
        fields(2).title = "单位"
        fields(2).width = 40
        fields(2).AutoWrap = True
        fields(3) = New PrintField
        fields(3).title = "工程量"
        fields(3).width = 60
        fields(3).AutoWrap = True
        fields(4) = New PrintField
        fields(4).title = "计算式子"
        fields(4).width = 357
        fields(4).AutoWrap = True
    End Sub
    ''' <summary>
    ''' Runs at the start of every print job, previews included. Fonts and the pen are created here
    ''' and disposed in EndPrint, so they are valid only during a job.
    ''' </summary>
    Protected Overloads Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        boldPen = New Pen(Color.Black, 1)

        ' Traversal restarts from the first root with all sibling indexes at zero. A second job,
        ' or a job after an Excel export (which moves curItem), therefore prints from the top
        ' again.
        curItem = data.Items(0)
        For i As Integer = 0 To itemIdx.Length - 1
            itemIdx(i) = 0
        Next

        ' The A4 size is in hundredths of an inch. With 75 left and right margins, the portrait
        ' margin bounds are 827 - 150 = 677 wide.
        If isFirst = False Then
            print.docPrint.DefaultPageSettings.Margins.Right = 75
            print.docPrint.DefaultPageSettings.Margins.Left = 75
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            print.docPrint.DefaultPageSettings.PaperSize = New Printing.PaperSize("A4", 827, 1169)
            isFirst = True
        End If
        ' Forces PrintPage to recompute layout and page count on the first page of this job.
        needCalcHeight = True
        thisPage = 1
        printed = 0

    End Sub

    '************************
    '表尾过程声明
    '************************
    Protected Overloads Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        boldPen.Dispose()
    End Sub
    ''' <summary>
    ''' Emits one physical page per event, but may lay out several logical pages without drawing to
    ''' reach the next page listed in allowPages.
    ''' </summary>
    Protected Overloads Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top

        If needCalcHeight Then
            Dim marginRect As RectangleF = e.MarginBounds
            ' The table is widened 40 units past each side margin. With the defaults above it is
            ' 677 + 80 = 757 wide, so fields(4) becomes 757 - 370 = 387.
            marginRect.X -= 40
            marginRect.Width += 80
            margin = marginRect
            '计算可用宽度与高度
            measureSize.Height = margin.Height

            '初始化字段总宽
            fields(4).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width

            '计算标题（还有表头表尾）高度
            iCaption = fontCaption.GetHeight(gdi)
            ' Title, header and footer rows get 2 units of padding over the font height; data rows
            ' do not.
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)

            iTailY = e.MarginBounds.Bottom
            '获取所有页面
            Call GetAllpages(gdi, 2)
            ' Layout is computed once per job; later pages reuse margin, the row heights and
            ' fields(4).width.
            needCalcHeight = False
        End If

        Do While (True)
            '此两行代码不可缺少
            curX = margin.Left
            curY = margin.Top
            ' An empty allowPages means every page is printed; otherwise pages not listed are laid
            ' out without drawing.
            needPrint = (allowPages.Count = 0 OrElse allowPages.Contains(thisPage))
            PrintCaption(gdi)
            PrintHead(gdi)
            ' topY marks the top of the column-title row. The vertical borders are drawn from here
            ' down to the last data row once PrintData has found where the page ends.
            Dim topY As Single = curY
            PrintTitle(gdi)
            ' After a component was split by the previous page, its merged label restarts just
            ' below this page's titles.
            If IsNewPage Then
                y1 = curY
                IsNewPage = False
            End If
            ' PrintData returns True when a row did not fit and data remains, and False when the
            ' tree is exhausted.
            e.HasMorePages = PrintData(e)
            If Me.needPrint Then
                gdi.DrawLine(boldPen, margin.Left, topY, margin.Left, curY - 1)
                gdi.DrawLine(boldPen, margin.Right, topY, margin.Right, curY - 1)
                Dim x As Single = curX
                ' Full-height dividers are drawn after columns 1, 2 and 3. i = 0 is skipped, so no
                ' full-height line separates column 0 from column 1; only PrintTitle and
                ' PrintLevel0 draw one there, for their own rows. The right edge is the bold
                ' border at margin.Right.
                For i As Integer = 0 To fields.Length - 2
                    x += fields(i).width
                    If i <> 0 Then
                        gdi.DrawLine(Pens.Black, x, topY, x, curY - 1)
                    End If
                Next

                ' The closing bottom border is drawn only on the last page.
                If e.HasMorePages = False Then
                    gdi.DrawLine(boldPen, curX, curY - 1, margin.Right, curY - 1)
                End If
            End If
            ' thisPage counts logical pages, skipped ones included. Example: with allowPages =
            ' {3}, the first event lays out pages 1 and 2 without drawing, draws page 3 and leaves
            ' the loop.
            thisPage += 1
            If (Me.needPrint) Then
                Exit Do
            End If
            If (e.HasMorePages = False) Then
                Exit Do
            End If
        Loop
        ' printed counts physical pages sent. Once it equals the number of selected pages, the job
        ' stops even if data remains. With an empty allowPages the count is 0 and is never
        ' matched, so PrintData alone decides.
        printed += 1
        If (printed = allowPages.Count) Then
            e.HasMorePages = False
        End If
        MyBase.PrintPage(sender, e)
    End Sub
    Protected Overloads Sub QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)

    End Sub
    ''' <summary>
    ''' Centres the caption across the widened width. curY advances by its height even when nothing
    ''' is drawn, which keeps skipped pages aligned with printed ones.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        If needPrint Then gdi.DrawString("工程量计算式（按构件）", fontCaption, Brushes.Black, rect, fmt)
        curY += iCaption
    End Sub
    ''' <summary>
    ''' Splits the header row: 4/5 for the project name, left aligned, and 1/5 for the page counter,
    ''' right aligned. The project name is fetched again on every page.
    ''' </summary>
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center

        Dim prjName As String = ""
        Call PubJssClass.GetPrjName(prjName)

        If needPrint Then gdi.DrawString("工程名称:" & prjName, fontHead, Brushes.Black, rect, fmt)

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
    ''' Draws the bold box around the column-title row, with a bold divider after the first column
    ''' only, then centres each title within its field width.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As Graphics)

        If needPrint Then
            '画最上部的线
            gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
            '画序号列右侧的竖线
            gdi.DrawLine(boldPen, curX + fields(0).width, curY, curX + fields(0).width, curY + iTitle)
            '画最下部的线
            gdi.DrawLine(boldPen, curX, curY + iTitle, margin.Right, curY + iTitle)
        End If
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

        ' Titles started 2 units below the top line. After this step the first data row starts 1
        ' unit below the bold line drawn at the original curY + iTitle.
        curY += iTitle - 1

    End Sub

    '利用一个计数器，用以循环打印单元格（主表）

    Private Function PrintData(ByVal e As PrintPageEventArgs) As Boolean
        ' Two walks exist. With a report depth of 2, every level is drawn as its own row and
        ' walked with itemIdx. Otherwise GetNextItem walks the tree and level-2 items become
        ' merged labels beside their children.
        Dim flag As Boolean = False

        '层级是两级
        If level = 2 Then
            ' Depth-first walk in which itemIdx(k) is the position of the current level-k item
            ' among its siblings. A row that fails leaves curItem unchanged, so the next page
            ' retries it.
            Do While (True)
                If curItem.Level = 0 Then
                    flag = PrintLevel0(e.Graphics)
                ElseIf curItem.Level = 1 Then
                    flag = PrintLevel1(e.Graphics)
                ElseIf curItem.Level = 2 Then
                    flag = PrintLevel2(e.Graphics)
                ElseIf curItem.Level = 3 Then
                    flag = PrintLevel3(e.Graphics)
                Else
                    flag = PrintLevel3(e.Graphics)
                End If
                '如果打印成功
                If flag Then
                    '若存在子级则进入子级
                    If curItem.ChildrenCount > 0 Then
                        curItem = curItem.Items(0)
                        itemIdx(curItem.Level) = 0
                    Else
                        '如果不存在子级，则找下一个
                        '寻找下一个
                        Dim parent As TreeListViewItem = curItem.Parent
                        ' Climbs while the current item is its parent's last child, and stops at
                        ' the next sibling found, or ends the report after the last root. Example:
                        ' at the last child of the last child of root 2 of 3, it climbs twice and
                        ' then moves to root 3.
                        Do While (True)
                            If curItem.Level = 0 Then
                                If itemIdx(0) = data.Items.Count - 1 Then
                                    '到了最后一个
                                    '返回打印完毕
                                    Return False
                                End If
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
                Else '打印不成功，一般是到页尾了 ,要等于最后一项才是真正结束
                    Return True
                End If

            Loop

        Else
            Do While (True)
                If curItem Is Nothing Then
                    '无可显示的，可能是数据模型为空
                    Return False
                End If
                If curItem.Level = 0 Then
                    flag = PrintLevel0(e.Graphics)
                ElseIf curItem.Level = 1 Then
                    flag = PrintLevel1(e.Graphics)
                ElseIf curItem.Level = 2 Then
                    ' Level-2 items draw no row here. They record where their merged label starts
                    ' (one unit up, on the line above) and its text. flag keeps the previous
                    ' item's result, so the walk continues.
                    y1 = curY - 1
                    cptName = "【" & curItem.SubItems(1).Text & "】" & curItem.SubItems(3).Text
                ElseIf curItem.Level = 3 Then
                    flag = PrintLevel3(e.Graphics)
                    ' After each drawn child, checks whether it was the component's last child;
                    ' only then is the label drawn over the whole span y1..y2.
                    If flag = True Then
                        '代表是构件列表的最后一项,画总合并单元格
                        If itemIdx(curItem.Level) = curItem.Parent.Items.Count - 1 Then

                            Dim y2 As Single
                            y2 = curY - 1
                            Dim wieth1 As Single
                            Dim cptName1 As String = ""

                            Dim cptname2 As String = ""
                            wieth1 = 100
                            ' widthAll starts at 100 plus the first column width. CalcHeight
                            ' receives cptName and widthAll, and widthAll is then compared with
                            ' the vertical span y2 - y1 available to the label.
                            Dim widthAll As Single = wieth1 + fields(0).width
                            CalcHeight(e.Graphics, "1", cptName, widthAll)
                            ' When widthAll exceeds that span, the label keeps only its first
                            ' three characters. Example: "【ABCD】m", with sub-item 3 "m", becomes
                            ' "【AB...】m".
                            If widthAll > y2 - y1 Then
                                '当合并单元格大于当前页的最后一段空白距离 就逐个打印 ，并给合并单元格赋值
                                cptName1 = cptName.Substring(0, 3)
                                cptname2 = cptName1 & "...】" & curItem.SubItems(3).Text
                            Else
                                cptname2 = cptName
                            End If
                            flag = PrintLevel2(curX + fields(0).width + cptNameLen, y1, y2, cptname2, False, e.Graphics)

                        End If
                    End If

                Else
                    flag = PrintLevel3(e.Graphics)
                End If
                ' For a row that did not fit: if it was a level-3 child, the label is closed for
                ' the part of the component already on this page, and the next page is told to
                ' restart y1.
                If flag = False Then
                    If (curItem.Level = 3) Then
                        IsNewPage = True
                        Dim y2 As Single
                        '加上-1，才是下一行的y
                        y2 = curY - 1
                        ' y1 and y2 within 1 unit means nothing of this component was drawn on
                        ' this page, so no partial label is drawn.
                        If Math.Abs(y1 - y2) < 1 Then
                            Return True
                        End If
                        flag = PrintLevel2(curX + fields(0).width + cptNameLen, y1, y2, cptName, True, e.Graphics)
                    End If
                    Return True
                End If
                ' If this yields Nothing, the next pass returns False and ends printing.
                curItem = GetNextItem(curItem)
            Loop
        End If
        Return flag
    End Function
    ''' <summary>
    ''' Draws a root row. All fields are shaded with PubJssClass.bbKCol; columns are centred (0, 2),
    ''' right aligned (3) or left aligned (1, 4); a divider is drawn just right of the first column.
    ''' When CalcDataHeight returns False nothing is drawn, and PrintData treats this as a page
    ''' break. Items deeper than the report depth return True without using any space.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If curItem.Level > level Then Return True
        Dim x As Single = curX '计算竖线x坐标
        Dim x1 As Integer

        If needPrint Then
            rect.X = curX
            rect.Y = curY
            rect.Width = 0
            rect.Height = actualHeight
            For x1 = 0 To fields.Length - 1
                rect.Width += fields(x1).width 'x据行宽确定域宽
            Next
            gdi.FillRectangle(PubJssClass.bbKCol, rect) '填充所有域所占高度
            '循环单元格
            For x1 = 0 To fields.Length - 1
                If (curItem.SubItems.Count <= x1 OrElse curItem.SubItems(x1).Text = "") Then
                    x += fields(x1).width
                    '如果此子项不存在
                    '画最左边的竖
                    gdi.DrawLine(Pens.Black, curX, curY, curX, curY + 15)
                    Continue For
                End If

                If fields(x1).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If

                Select Case x1
                    Case 0, 2 : fmt.Alignment = StringAlignment.Center
                    Case 3 : fmt.Alignment = StringAlignment.Far
                    Case 1, 4 : fmt.Alignment = StringAlignment.[Near]

                End Select

                fmt.LineAlignment = fields(x1).LineAlignment
                rect.X = x
                rect.Y = curY
                rect.Width = fields(x1).width
                ' Each field is drawn in its own actualHeight, while the row as a whole advances
                ' by actualHeight.
                rect.Height = fields(x1).actualHeight
                gdi.DrawString(curItem.SubItems(x1).Text, fontData, Brushes.Black, rect, fmt)

                x += fields(x1).width
            Next
        End If
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX + fields(0).width + 2, curY, curX + fields(0).width + 2, curY + actualHeight)
        End If
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        ' The extra unit keeps the next row below the separator line just drawn.
        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Same layout as PrintLevel0, without shading or the first-column divider.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If curItem.Level > level Then Return True
        Dim x As Single = curX '计算竖线x坐标
        Dim x1 As Integer

        If needPrint Then
            For x1 = 0 To fields.Length - 1
                If (curItem.SubItems.Count <= x1 OrElse curItem.SubItems(x1).Text = "") Then
                    x += fields(x1).width
                    '如果此子项不存在
                    Continue For
                End If
                If fields(x1).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If

                Select Case x1
                    Case 0, 2 : fmt.Alignment = StringAlignment.Center
                    Case 3 : fmt.Alignment = StringAlignment.Far
                    Case 1, 4 : fmt.Alignment = StringAlignment.[Near]

                End Select

                fmt.LineAlignment = fields(x1).LineAlignment
                rect.X = x
                rect.Y = curY
                rect.Width = fields(x1).width
                rect.Height = fields(x1).actualHeight
                gdi.DrawString(curItem.SubItems(x1).Text, fontData, Brushes.Black, rect, fmt)
                x += fields(x1).width
            Next
        End If
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1
        Return True
    End Function

    '拐角层

    Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean
        ' Row form of a level-2 item, used when the report depth is 2. Unlike the other levels,
        ' column 1 is centred.
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If curItem.Level > level Then Return True
        Dim x As Integer = curX '计算竖线x坐标        
        Dim x1 As Integer
        If needPrint Then
            For x1 = 0 To fields.Length - 1
                If (curItem.SubItems.Count <= x1 OrElse curItem.SubItems(x1).Text = "") Then
                    x += fields(x1).width
                    '如果此子项不存在
                    Continue For
                End If
                If fields(x1).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If

                Select Case x1
                    Case 0, 1, 2 : fmt.Alignment = StringAlignment.Center
                    Case 3 : fmt.Alignment = StringAlignment.Far
                    Case 4 : fmt.Alignment = StringAlignment.[Near]
                End Select
                fmt.LineAlignment = fields(x1).LineAlignment
                rect.X = x
                rect.Y = curY
                rect.Width = fields(x1).width
                rect.Height = fields(x1).actualHeight
                gdi.DrawString(curItem.SubItems(x1).Text, fontData, Brushes.Black, rect, fmt)

                x += fields(x1).width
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
    ''' Draws the merged component label from y1 to y2 in a box covering the first column plus
    ''' cptNameLen. It then draws the label's right border at x1 and its bottom line.
    ''' </summary>
    Private Function PrintLevel2(ByVal x1 As Integer, ByVal y1 As Single, ByVal y2 As Single, ByVal str As String, ByVal IsPage As Boolean, ByRef gdi As Graphics) As Boolean
        If curItem.Level > level Then Return True
        ' fieldIdx is never assigned, so it is 0 and the wrap flag and vertical alignment come
        ' from the first column.
        Dim fieldIdx As Integer
        Dim x As Integer = curX '计算竖线x坐标    
        If needPrint Then

            If fields(fieldIdx).AutoWrap Then
                fmt.FormatFlags = StringFormatFlags.LineLimit
            Else
                fmt.FormatFlags = StringFormatFlags.NoWrap
            End If


            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = fields(fieldIdx).LineAlignment
            rect.X = x
            rect.Y = y1
            rect.Width = fields(0).width + cptNameLen
            rect.Height = y2 - y1
            gdi.DrawString(str, fontData, Brushes.Black, rect, fmt)
        End If

        If needPrint Then
            If IsPage Then
                gdi.DrawLine(Pens.Black, x1, y1, x1, y2)
                gdi.DrawLine(Pens.Black, curX, y2, x + rect.Width, y2)
            Else
                gdi.DrawLine(Pens.Black, x1, y1, x1, y2)
                gdi.DrawLine(Pens.Black, x, y2, x + rect.Width, y2)
            End If

        End If
        Return True
    End Function
    ''' <summary>
    ''' Draws a component child row. Its bottom line starts right of the label area, so the label
    ''' reads as one merged cell; only the last child also closes the first column underneath.
    ''' </summary>
    Private Function PrintLevel3(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If curItem.Level > level Then Return True
        Dim x As Single = curX '计算竖线x坐标
        Dim x1 As Integer

        If needPrint Then
            For x1 = 0 To fields.Length - 1
                If (curItem.SubItems.Count <= x1 OrElse curItem.SubItems(x1).Text = "") Then
                    x += fields(x1).width
                    '如果此子项不存在
                    Continue For
                End If
                If fields(x1).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If

                Select Case x1
                    Case 0, 2 : fmt.Alignment = StringAlignment.Center
                    Case 1, 3 : fmt.Alignment = StringAlignment.Far
                    Case 4 : fmt.Alignment = StringAlignment.[Near]


                End Select

                fmt.LineAlignment = fields(x1).LineAlignment
                rect.X = x
                rect.Y = curY
                rect.Width = fields(x1).width
                rect.Height = fields(x1).actualHeight
                gdi.DrawString(curItem.SubItems(x1).Text, fontData, Brushes.Black, rect, fmt)
                x += fields(x1).width
            Next
        End If
        curY += actualHeight
        If needPrint Then
            x = curX + fields(0).width + cptNameLen
            gdi.DrawLine(Pens.Black, x, curY, margin.Right, curY)
            If itemIdx(curItem.Level) = curItem.Parent.Items.Count - 1 Then

                gdi.DrawLine(Pens.Black, curX, curY, curX + fields(0).width, curY)


            End If
        End If
        curY += 1

        Return True
    End Function

    '导出到Excel
    Private Sub ExpExcel(ByVal sender As Object, ByVal e As EventArgs)
        ' Exports the same tree with the same curItem/itemIdx walk as printing, so it moves the
        ' shared traversal state; BeginPrint resets that state before any later print job. It
        ' exits silently when isStudy() is True, when the dialog is cancelled or when SetStyle
        ' fails.
        If isStudy() Then
            Exit Sub
        End If
        Dim saveDlg As New SaveFileDialog()
        saveDlg.Filter = "计算式(*.xls)|*.xls"
        saveDlg.DefaultExt = "xls"
        saveDlg.Title = "导出Excel"
        saveDlg.FileName = "工程量计算式（按构件）"
        If saveDlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
        Dim bookPath As String = saveDlg.FileName
        '定义新建工作簿
        Dim curBook As New HSSFWorkbook()
        curSheet = DirectCast(curBook.CreateSheet("列表1"), HSSFSheet)
        Dim hssfrow As HSSFRow   '定义一行
        Dim nSheetNum As Integer = 2
        ExcelHeadM(curBook, curSheet, "工程量计算式（按构件）")
        Dim sum As Integer = 0
        Dim inLevelTwo As Boolean = False

        '定义样式
        If Not SetStyle(curBook) Then
            Exit Sub
        End If
        '从第一个构件列表项开始导出
        curItem = data.Items(0)
        ' Only the root index is reset here; deeper indexes are set to 0 whenever the walk
        ' descends.
        itemIdx(curItem.Level) = 0
        Dim startrow3 As Integer
        '定义行号 行号是3
        Dim rownum As Integer = 3
        Dim pageEnd As Boolean = False
        Dim gjbjindex As Integer = 0

        ' Merges columns 1 and 2 on row 2 of the first sheet, matching the same merge applied to
        ' level-0 and level-1 rows.
        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(2, 2, 1, 2))

        Do While (True)
            ' Items deeper than the report depth get no row but are still walked.
            If curItem.Level <= level Then

                '判断如果是3级 则不生成行
                If curItem.Level <> 2 Then
                    ' Level-2 items write no row and do not advance rownum; they only prepare the
                    ' label for their children.
                    hssfrow = DirectCast(curSheet.CreateRow(rownum), HSSFRow)
                End If
                '将cellname串输到该cellrow.名为curSheet的工作表中
                Select Case curItem.Level
                    Case 0
                        Dim acellwidth As Integer = curSheet.GetColumnWidth(0)

                        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(rownum, rownum, 1, 2))
                        Call ExpLevel0(hssfrow)
                        ' The root row's height comes from maxrow: the tallest cell's line count
                        ' times the row's height before this assignment. maxrownum is then cleared
                        ' for the next root.
                        hssfrow.HeightInPoints = maxrownum
                        maxrownum = 0
                    Case 1
                        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(rownum, rownum, 1, 2))
                        Call ExpLevel1(hssfrow)
                    Case 2
                        levetwostr = "【" & curItem.SubItems(1).Text & "】" & curItem.SubItems(3).Text


                        inLevelTwo = True
                        gjbjindex = 0
                        ' sum is the index of the last child, so the label is written when
                        ' gjbjindex reaches it.
                        sum = curItem.Items.Count - 1

                    Case 3
                        If inLevelTwo Then
                            startrow3 = rownum
                            inLevelTwo = False

                        End If
                        Call ExpLevel3(hssfrow)
                        ' maxh is cleared after use so the next row is measured afresh.
                        hssfrow.HeightInPoints = maxh
                        maxh = 0
                        ' At the component's last child, the label goes into column 1 of its first
                        ' child row, and rows startrow3 to startrow3 + sum are merged in that
                        ' column. Example: 3 children give sum = 2, so three rows merge.
                        If gjbjindex >= sum Then
                            Dim region As New NPOI.SS.Util.CellRangeAddress(startrow3, startrow3 + sum, 1, 1)
                            Dim xcell As ICell = curSheet.GetRow(startrow3).GetCell(1)
                            xcell.SetCellValue(levetwostr)
                            If sum > 0 Then curSheet.AddMergedRegion(region)  ' NPOI 2 takes no merge of a single cell
                        End If
                        gjbjindex += 1
                    Case Else
                        Call ExpLevel0(hssfrow)
                End Select
                If curItem.Level <> 2 Then
                    rownum += 1
                End If
            End If

            '若存在子级则进入子级
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '如果不存在子级，则找下一个
                '寻找下一个
                Dim parent As TreeListViewItem = curItem.Parent
                Do While (True)
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            '到了最后一个
                            pageEnd = True
                            Exit Do
                        End If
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
            If pageEnd Then '导出完毕
                Exit Do
            End If
            '2003版只能有65536行，分页显示
            If rownum > 65535 Then
                ' A new sheet named 列表2, 列表3 and so on starts once rownum passes 65535, the last
                ' .xls row index; its rows again start at 3.
                curSheet = DirectCast(curBook.CreateSheet("列表" + nSheetNum.ToString()), HSSFSheet)
                ExcelHead(curBook, curSheet, "工程量计算式（按构件）")
                nSheetNum += 1
                rownum = 3
            End If
        Loop
        Dim file As System.IO.FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file. An IOException, such as the file being
            ' open elsewhere, shows a message and skips the success message.
            file = New System.IO.FileStream(bookPath, IO.FileMode.Create)
            curBook.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As System.IO.IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        Finally
            If file IsNot Nothing Then file.Dispose()
        End Try
        curBook.Dispose()
        curBook = Nothing
        curSheet = Nothing
        MsgBox("导出报表成功")
    End Sub
    '获取当前行那个单元格的行数（它包括计数器）的最大值
    Public Sub maxrow(ByRef cellrow As Integer, ByVal row As HSSFRow)
        ' Keeps maxrownum as the largest product of row height and line count seen in the current
        ' row. Example: a row 15 points high and a text with 3 CR-separated lines give 45.
        Dim x1 As Single = row.HeightInPoints * cellrow
        If maxrownum < x1 Then
            maxrownum = x1
        End If
    End Sub
    ''' <summary>
    ''' Writes columns 0 through SubItems.Count. Columns 0 and 1 take sub-items 0 and 1, and each
    ''' later column k takes sub-item k - 1, so sub-item 1 fills both merged columns 1 and 2.
    ''' Example: 5 sub-items fill columns 0 to 5 and no padding is needed.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As HSSFRow)
        Dim rownum1 As Integer
        Dim cell As HSSFCell
        Dim itmCount As Integer
        Dim i As Integer = 0
        For i = 0 To curItem.SubItems.Count
            If i = 1 Or i = 0 Then
                cell = DirectCast(row.CreateCell(i), HSSFCell)
                cell.SetCellValue(curItem.SubItems(i).Text)
                If curItem.SubItems(i).Text <> "" Then
                    ' The line count is the number of CR-separated segments; maxrow turns it into
                    ' a candidate row height.
                    rownum1 = curItem.SubItems(i).Text.Split(ControlChars.Cr).Length
                    Call maxrow(rownum1, row)
                End If
            Else
                cell = DirectCast(row.CreateCell(i), HSSFCell)
                cell.SetCellValue(curItem.SubItems(i - 1).Text)
                If curItem.SubItems(i - 1).Text <> "" Then
                    rownum1 = curItem.SubItems(i - 1).Text.Split(ControlChars.Cr).Length
                    Call maxrow(rownum1, row)
                End If
            End If
            Select Case (i)
                Case 1, 2, 5
                    cell.CellStyle = style4
                Case 0, 3
                    cell.CellStyle = style5
                Case 4
                    cell.CellStyle = style6
                Case Else
            End Select
        Next
        ' Pads up to column 5, starting right after the last column the loop wrote.
        If curItem.SubItems.Count < 6 Then
            For itmCount = curItem.SubItems.Count + 1 To 5
                cell = DirectCast(row.CreateCell(itmCount), HSSFCell)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses the same column shift as ExpLevel0, with style1 to style3 and no row height
    ''' calculation.
    ''' </summary>
    Private Sub ExpLevel1(ByRef row As HSSFRow)
        Dim cell As HSSFCell
        Dim rownum As Integer
        Dim itmCount As Integer
        For rownum = 0 To curItem.SubItems.Count
            If rownum = 1 Or rownum = 0 Then
                cell = DirectCast(row.CreateCell(rownum), HSSFCell)
                cell.SetCellValue(curItem.SubItems(rownum).Text)
            Else
                cell = DirectCast(row.CreateCell(rownum), HSSFCell)
                cell.SetCellValue(curItem.SubItems(rownum - 1).Text)
            End If
            Select Case (rownum)
                Case 2, 5
                    cell.CellStyle = style2
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 4
                    cell.CellStyle = style3
                Case Else
            End Select
        Next
        If curItem.SubItems.Count < 6 Then
            For itmCount = curItem.SubItems.Count + 1 To 5
                cell = DirectCast(row.CreateCell(itmCount), HSSFCell)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes sub-items to matching columns without the shift, then pads up to column 4.
    ''' </summary>
    Private Sub ExpLevel2(ByRef row As HSSFRow)
        Dim cell As HSSFCell
        Dim itmCount As Integer
        For x1 As Integer = 0 To curItem.SubItems.Count - 1
            cell = DirectCast(row.CreateCell(x1), HSSFCell)
            cell.SetCellValue(curItem.SubItems(x1).Text)
            Select Case x1
                Case 4
                    cell.CellStyle = style2
                Case 0, 1, 2
                    cell.CellStyle = style1
                Case 3
                    cell.CellStyle = style3
                Case Else
            End Select
        Next
        If curItem.SubItems.Count < 5 Then
            For itmCount = curItem.SubItems.Count To 4
                cell = DirectCast(row.CreateCell(itmCount), HSSFCell)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes a child row. Column 1 stays empty, because ExpExcel later places the component label
    ''' there; later columns take sub-item k - 1, and only columns 0 to 5 are written. Each column
    ''' is measured with CalcHeight on a Graphics over bitmap b, and column 1 is measured with the
    ''' label text so the row is tall enough for it.
    ''' </summary>
    Private Sub ExpLevel3(ByRef row As HSSFRow)
        grd = System.Drawing.Graphics.FromImage(b)

        Dim x1 As Integer = 0 '是第几个单元格
        Dim cell As HSSFCell

        Dim itmCount As Integer

        For x1 = 0 To curItem.SubItems.Count

            If x1 < 6 Then
                If x1 = 0 Then

                    cell = DirectCast(row.CreateCell(x1), HSSFCell)
                    cell.SetCellValue(curItem.SubItems(x1).Text)

                    Call CalcHeight(grd, x1, curItem.SubItems(x1).Text, 0)
                ElseIf x1 = 1 Then

                    cell = DirectCast(row.CreateCell(x1), HSSFCell)
                    cell.SetCellValue("")
                    Call CalcHeight(grd, x1, levetwostr, 0)
                Else
                    cell = DirectCast(row.CreateCell(x1), HSSFCell)
                    cell.SetCellValue(curItem.SubItems(x1 - 1).Text)
                    Call CalcHeight(grd, x1 - 1, curItem.SubItems(x1 - 1).Text, 0)
                End If
                Select Case x1
                    Case 5
                        cell.CellStyle = style2
                    Case 0, 1, 3
                        cell.CellStyle = style1
                    Case 2
                        cell.CellStyle = style3
                    Case 4
                        cell.CellStyle = style3
                    Case Else

                End Select

            End If
        Next
        If curItem.SubItems.Count < 6 Then
            ' Padding starts at Count + 1 because this loop writes up to column Count.
            For itmCount = curItem.SubItems.Count + 1 To 5
                cell = DirectCast(row.CreateCell(itmCount), HSSFCell)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
        grd.Dispose()

    End Sub

End Class
