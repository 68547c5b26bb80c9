' Prints, and exports to an .xlsx workbook, the rows of a DevExpress TreeList as a ruled
' multi-level table, in one of two layouts picked by a ReportMode. Init stores the options, calls
' the base Init and attaches the print-event and export-button handlers, and Clear detaches them
' again. Each PrintPage event draws the caption, head and column titles, then walks the tree from
' the shared curItem and itemIdx, handing each node to a drawing routine for its level; that
' routine moves curY down and returns False when its row does not fit, so the next page resumes at
' the same node. In the grouped layouts a group node draws no row of its own: its label is drawn
' afterwards as one tall cell beside its detail rows, between the saved y1 and the last row's
' bottom. ExpExcel runs the same walk over NPOI sheets, merging the group cells and starting a new
' sheet once the row index passes 65535.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports NPOI.XSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.IO


Public Class DetailModeReport
    Inherits ReportBaseClass
    ''' <summary>
    ''' A fixed 200 by 300 bitmap whose only role in the shown code is to give grd a Graphics
    ''' surface, so that the Excel export can call CalcHeight to measure text when no printer page
    ''' is at hand.
    ''' </summary>
    Private b As New Bitmap(200, 300)
    ''' <summary>
    ''' Created from b the first time a detail row is exported and then reused for every later
    ''' export measurement; printing passes the page's own Graphics to CalcHeight instead.
    ''' </summary>
    Private grd As Graphics
    ''' <summary>
    ''' Sheet the export routines are writing to. It starts as the first sheet, is swapped for a
    ''' fresh one whenever the row index passes 65535, and is set to Nothing once the workbook has
    ''' been written to disk.
    ''' </summary>
    Private curSheet As XSSFSheet
    ''' <summary>
    ''' Filled as 【column 1】column 3 from the group node during the grouped exports; each detail row
    ''' passes it to CalcHeight so the row is tall enough for it, and it is finally written into
    ''' column 1 of the first row of the group's merged range.
    ''' </summary>
    Private levetwostr As String '记录二级标题
    ''' <summary>
    ''' Largest value of row height times line count that maxrow has seen for the row being
    ''' exported; the export loop copies it into HeightInPoints and then sets it back to 0, so every
    ''' row starts from zero.
    ''' </summary>
    Private maxrownum As Integer = 0
    ''' <summary>
    ''' Set per page in PrintPage, False for a page outside allowPages. The row routines still
    ''' measure rows and move curY and the tree position when it is False and only skip the drawing,
    ''' so skipped pages break at exactly the same rows as printed ones.
    ''' </summary>
    Private needPrint As Boolean
    ''' <summary>
    ''' Top y of the tall group cell beside a run of detail rows. It is set to curY - 1 when the
    ''' group node is reached, so it sits on the bottom line of the row above, and moved to just
    ''' below the column titles when a group carries over onto a new page.
    ''' </summary>
    Private y1 As Single = 0
    '记录Level==3项的y坐标
    Private IsNewPage As Boolean = False
    ''' <summary>
    ''' Label of the group being printed, 【column 1】column 3 (only the bracketed part in
    ''' PrintData_GjDetail), held until the group's last detail row or a page break lets its tall
    ''' cell be drawn.
    ''' </summary>
    Private cptName As String = "" '记录cptName字符串

    ''' <summary>
    ''' Chooses both the drawing path in PrintPage and the export path in ExpExcel; a mode matched
    ''' by neither Select Case draws no data rows and exports no data rows.
    ''' </summary>
    Private m_reportMode As ReportMode = ReportMode.FBFXCSQDDEDetail

    '分部分项工程数量清单表明细
    '初始化函数
    Public Overloads Function Init(ByRef data As TreeList, ByRef docPrint As System.Drawing.Printing.PrintDocument, levelnum As Integer, titleName As String,
                         tlColumnCol As TreeListColumnCollection, Optional adaptiveColumnPosition As Boolean = False, Optional landScape As Boolean = False, Optional fillWidthColumnIndex As Integer = -1,
                         Optional reportMode As ReportMode = ReportMode.FBFXCSQDDEDetail) As Boolean
        ' An empty tree returns False before any option is stored or any handler attached.
        ' RemoveHandler of a delegate that was never added does nothing in VB, so a later Clear
        ' still runs without error.
        If data.Nodes.Count = 0 Then
            Return False
        End If
        Me.m_landScape = landScape
        Me.m_titleName = titleName
        Me.m_fillWidthColumnIndex = fillWidthColumnIndex
        Me.m_reportMode = reportMode
        Me.m_tlColumnCol = tlColumnCol

        ' The options are stored on the instance first; the base Init then receives the tree, the
        ' PrintDocument and the level count, and the handlers below are attached through print, a
        ' base-class member, only after that call.
        MyBase.Init(data, docPrint, levelnum)

        ' 添加事件委托
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        ' Every Init call adds these five handlers again, so Init and Clear have to be paired; two
        ' Init calls without a Clear in between would make each print event and each button click
        ' run its routine twice.
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

        '设置各列的字段格式
        SetFields(tlColumnCol, adaptiveColumnPosition)

        Return True
    End Function

    ''' <summary>
    ''' Detaches exactly the five handlers that Init attached. It is declared Shadows, so it runs
    ''' only when called through a DetailModeReport reference, and it does not call the base Clear.
    ''' </summary>
    Public Shadows Sub Clear()
        ' 移除事件委托
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub
    '开始打印每页时
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Graphics of the page being produced; every drawing routine called below writes to it,
        ' also while laying out skipped pages, where needPrint keeps them from drawing anything.
        Dim gdi As Graphics = e.Graphics
        '得到TreeView在当前页左上角的坐标
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        ' Measurement happens once per print job, on the first PrintPage call: the margin
        ' rectangle, the fill column's width and the font heights are cached, then GetAllpages
        ' works out the page split for the current report mode. Title, head and tail heights get 2
        ' extra units of padding; caption and data heights get none.
        If needCalcHeight Then
            '第1页时，计算好每行的高度，计算出每页打印几行
            margin = e.MarginBounds '得到打印区域
            measureSize.Height = margin.Height
            SetFillColumnFieldWidth() '设置填充列的宽度
            iCaption = fontCaption.GetHeight(gdi)
            ' Example: a title font 14 units high gives iTitle 16, and PrintTitle then moves curY
            ' down by 2 + 16 - 1 = 17.
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)
            iTailY = e.MarginBounds.Bottom
            '开始确定 m_allPage 的所有页码
            GetAllpages(gdi, m_reportMode)
            '取消重复计算
            needCalcHeight = False
        End If

        ' One PrintPage event may lay out several pages. A page whose number is not in allowPages
        ' goes through the same code with needPrint False, which moves curItem past its rows; the
        ' loop stops at the first page that is drawn or when the data run out. Example: allowPages
        ' = {3} makes the first event lay out pages 1 and 2 silently and draw page 3.
        Do While True
            curX = margin.Left
            curY = margin.Top
            ' An empty allowPages means every page is printed.
            If allowPages.Count = 0 OrElse allowPages.Contains(thisPage) Then
                '不需打印的不画
                needPrint = True
            Else
                needPrint = False
            End If

            '标题
            PrintCaption(gdi)
            '数据标题
            PrintHead(gdi)
            ' Top of the column-title row, kept so the vertical grid lines drawn after the data
            ' run from the titles down to the last data row on the page.
            Dim curY1 As Single = curY
            '答：按行打印
            PrintTitle(gdi)
            ' After a page break inside a group, the group's tall cell continues from just below
            ' the titles of this page.
            If IsNewPage Then
                y1 = curY
                IsNewPage = False
            End If

            ' GJDetail pages are drawn by PrintData; each data routine returns True while nodes
            ' remain for a later page, and that value goes straight into HasMorePages.
            Select Case m_reportMode
                Case ReportMode.FBFXCSQDDEDetail
                    e.HasMorePages = PrintData_FBFXCSQDDEDetail(e)
                Case ReportMode.GJDetail
                    e.HasMorePages = PrintData(e)
            End Select


            ' Vertical lines are drawn after the rows because the page's data height is only known
            ' once the rows are laid out. Bold lines form the outer borders; thin ones mark the
            ' right edge of columns 1 up to the second-last, so with 5 fields they fall after
            ' columns 1, 2 and 3. The edge after column 0 is left to the row routines, since group
            ' cells span column 0 and part of column 1. The lines stop at curY - 1 because each
            ' row leaves curY one below its bottom line.
            If needPrint Then
                gdi.DrawLine(boldPen, margin.Left, curY1, margin.Left, curY - 1)
                gdi.DrawLine(boldPen, margin.Right, curY1, margin.Right, curY - 1)
                Dim i As Integer
                Dim x1 As Single = curX
                For i = 0 To fields.Length - 2
                    x1 += fields(i).width
                    If i <> 0 Then
                        gdi.DrawLine(Pens.Black, x1, curY1, x1, curY - 1)
                    End If
                Next
                '最后希望能出现没有打印头的情况
                If Not e.HasMorePages Then
                    ' Only the page that finishes the data gets a bold bottom border; a page that
                    ' continues is closed by its last row's thin line.
                    gdi.DrawLine(boldPen, curX, curY - 1, margin.Right, curY - 1)
                End If

            End If

            ' Counts every page laid out, printed or skipped, so thisPage follows the same
            ' numbering that allowPages uses.
            thisPage += 1   '准备打印下1页
            ' Ends the loop after a drawn page, or after a skipped page that turned out to be the
            ' last one.
            If needPrint OrElse Not e.HasMorePages Then Exit Do

        Loop
        ' printed counts pages actually drawn. Once it equals the number of requested pages the
        ' job ends even if data remain; with an empty allowPages the count is 0 and never matched,
        ' so the data alone decide when printing stops.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If

        ' The base PrintPage runs last, after HasMorePages has its final value for this page.
        MyBase.PrintPage(sender, e)
    End Sub

    '打印标题
    Private Sub PrintTitle(ByRef gdi As Graphics)

        ' Title row: bold lines across the full width at its top and bottom, and one bold divider
        ' after column 0 spanning the title height.
        gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        gdi.DrawLine(boldPen, curX + fields(0).width, curY, curX + fields(0).width, curY + iTitle)
        gdi.DrawLine(boldPen, curX, curY + iTitle, margin.Right, curY + iTitle)
        ' Puts the title text 2 units below the bold top line.
        curY += 2

        Dim i As Integer
        Dim x As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        ' fmt is shared with the data routines, so the wrap flags left by the last data cell are
        ' cleared before the centred titles are drawn; each data cell sets them again.
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        For i = 0 To fields.Length - 1
            '确定单元格内容的位置
            rect.X = x
            rect.Width = fields(i).width
            gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            x += fields(i).width '这个要边画边加
        Next
        ' Net advance is 2 + iTitle - 1 = iTitle + 1, leaving curY one unit below the title's
        ' bottom line, where the first data row starts.
        curY += iTitle - 1
    End Sub
    ''' <summary>
    ''' Lays out the FBFXCSQDDEDetail rows for one page, starting from curItem, and returns True
    ''' when rows remain for another page. When level is 3 each node gets a row in its own level's
    ''' style. Otherwise level-3 nodes draw no row: they are group headings whose label goes into a
    ''' tall cell covering column 0 and part of column 1 beside their level-4 children.
    ''' </summary>
    Private Function PrintData_FBFXCSQDDEDetail(e As Printing.PrintPageEventArgs) As Boolean
        Dim result As Boolean = False
        Dim gdi As Graphics
        ' Depth-first walk kept by hand in curItem and itemIdx, where itemIdx(n) is the position
        ' of the current level-n node among its siblings, or among data.Nodes for a level-0 node.
        If level = 3 Then
            Do While True
                ' Nodes deeper than level 4 are drawn in the level-1 style.
                Select Case curItem.Level
                    Case 0
                        gdi = e.Graphics
                        result = PrintLevel0_FBFXCSQDDEDetail(gdi)
                    Case 1
                        gdi = e.Graphics
                        result = PrintLevel1_FBFXCSQDDEDetail(gdi)
                    Case 2
                        gdi = e.Graphics
                        result = PrintLevel2_FBFXCSQDDEDetail(gdi)
                    Case 3
                        gdi = e.Graphics
                        result = PrintLevel3_FBFXCSQDDEDetail(gdi)
                    Case 4
                        gdi = e.Graphics
                        result = PrintLevel4_FBFXCSQDDEDetail(gdi)
                    Case Else
                        gdi = e.Graphics
                        result = PrintLevel1_FBFXCSQDDEDetail(gdi)
                End Select
                ' A row that fitted moves the walk on: to its first child if it has children,
                ' otherwise to its next sibling, climbing to ancestors while the node is the last
                ' of its siblings.
                If result Then  '打印下1行
                    If curItem.HasChildren Then    '遍历下1级
                        curItem = curItem.Items(0)
                        itemIdx(curItem.Level) = 0
                        Continue Do
                    End If
                    '看看有没有兄弟节点
                    Dim pItem As TreeListNode
                    pItem = curItem.ParentNode
                    Do While True
                        ' At the root, itemIdx(0) is checked against the number of root nodes; the
                        ' last root with nothing left below it ends the report with no more pages.
                        If curItem.Level = 0 Then
                            '从最上面（第1个）开始找
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                '已处理完，结束
                                Return False    '没有更多页
                            End If
                            '打印下1个
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        Else
                            ' Example: with itemIdx = (0, 2, 1), the level-2 node being the last
                            ' of 2 children and its parent the last of 3, the walk climbs twice
                            ' and moves on to the root at position 1.
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                '已是最后1个，往上找
                                curItem = pItem
                                pItem = curItem.ParentNode
                                Continue Do
                            End If
                            '打印下1个
                            itemIdx(curItem.Level) += 1
                            curItem = pItem.Items(itemIdx(curItem.Level))
                        End If
                        Exit Do
                    Loop
                Else
                    ' The row did not fit; curItem stays on this node, so the next page starts by
                    ' drawing it again.
                    Return True
                End If
            Loop
        Else
            ' This branch leaves traversal to GetNextItem and treats a Nothing from it as the end
            ' of the data.
            Dim nextItem As TreeListNode
            Do While True
                If curItem Is Nothing Then Return False    '没有更多页
                Select Case curItem.Level
                    Case 0
                        gdi = e.Graphics
                        result = PrintLevel0_FBFXCSQDDEDetail(gdi)
                    Case 1
                        gdi = e.Graphics
                        result = PrintLevel1_FBFXCSQDDEDetail(gdi)
                    Case 2
                        gdi = e.Graphics
                        result = PrintLevel2_FBFXCSQDDEDetail(gdi)
                    Case 3
                        ' A group node draws nothing: it records the top of its tall cell one unit
                        ' up, on the line above, and builds the label. result keeps the True of
                        ' the row before, so the loop goes straight on to the first child.
                        y1 = curY - 1

                        ' Example: column 1 holding A123 and column 3 holding Wall give the label
                        ' 【A123】Wall.
                        cptName = "【" + curItem.SubItems(1).Text + "】" + curItem.SubItems(3).Text


                    Case 4
                        gdi = e.Graphics
                        result = PrintLevel4_FBFXCSQDDEDetail(gdi)
                        ' Once the last child of a group has been drawn, the group's tall cell is
                        ' drawn from y1 down to this row's bottom line.
                        If result AndAlso itemIdx(curItem.Level) = curItem.ParentNode.Items.Count - 1 Then
                            Dim y2 As Single = curY - 1
                            Dim str As String = ""
                            Dim str3 As String = ""
                            ' y3 starts as 100 plus column 0's width and goes to CalcHeight with
                            ' column 1 and the label; the value it holds afterwards is compared
                            ' with the height the group's rows took on this page.
                            Dim cellWidth As Single = 100
                            ' 判断行高是否改变
                            Dim y3 As Single
                            y3 = cellWidth + fields(0).width
                            gdi = e.Graphics
                            CalcHeight(gdi, 1, cptName, y3)
                            ' If the label needs more than y2 - y1, only its first 3 characters
                            ' are kept, followed by ...】 and the column 3 text. Example:
                            ' 【A123】Wall becomes 【A1...】Wall.
                            If y3 > (y2 - y1) Then
                                str = cptName.Substring(0, 3)
                                str3 = str + "...】" + curItem.SubItems(3).Text
                            Else
                                str3 = cptName
                            End If
                            ' The first argument is the x of the tall cell's right edge, column
                            ' 0's width plus cptNameLen from the left margin, where its vertical
                            ' line is drawn.
                            result = PrintLevel3_FBFXCSQDDEDetail(curX + fields(0).width + cptNameLen, y1, y2, str3, False, gdi)
                        End If
                    Case Else
                        gdi = e.Graphics
                        result = PrintLevel1_FBFXCSQDDEDetail(gdi)
                End Select
                ' A row that failed to fit. For a detail row inside a group, the part of the tall
                ' cell already on this page is closed, and IsNewPage makes the next page restart
                ' y1 below its titles.
                If Not result Then
                    If curItem.Level = 4 Then
                        IsNewPage = True
                        Dim y2 As Single = curY - 1
                        ' Less than 1 unit between y1 and y2 means no row of the group reached
                        ' this page, so no tall cell is drawn here.
                        If Math.Abs(y1 - y2) < 1 Then
                            Return True
                        End If

                        ' At a page break the full label is drawn without the fit check, and
                        ' IsPage True runs the bottom line from curX.
                        result = PrintLevel3_FBFXCSQDDEDetail(curX + fields(0).width + cptNameLen, y1, y2, cptName, True, gdi)

                    End If

                    ' True means more pages; curItem still points at the row that did not fit.
                    Return True
                End If
                nextItem = curItem
                curItem = GetNextItem(curItem)
            Loop
        End If
        Return False
    End Function
    ''' <summary>
    ''' Level-0 row, drawn in fbFont. CalcDataHeight comes first; its False return reaches the
    ''' walker before curY moves, so the whole row goes to the next page. Nodes deeper than level
    ''' pass through CalcDataHeight but are neither drawn nor given any height.
    ''' </summary>
    Private Function PrintLevel0_FBFXCSQDDEDetail(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行


        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        '逐项输出
        Dim ii As Integer
        ' Each cell takes its column's wrap setting and vertical alignment; horizontal alignment
        ' is chosen by column index, and a column past 4 keeps whatever alignment the previous
        ' cell left in the shared fmt.
        If needPrint Then
            For ii = 0 To fields.Length - 1 '打印各列值
                ' A missing or empty subitem only advances x, so the following cells stay in their
                ' own columns.
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    ' Each cell's box uses its column's own actualHeight, while the row as a whole
                    ' advances curY by actualHeight.
                    gdi.DrawString(curItem.SubItems(ii).Text, fbFont, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If
        '先右边线(1个像素)
        If needPrint Then gdi.DrawLine(Pens.Black, curX + fields(0).width, curY - 2, curX + fields(0).width, curY + actualHeight)

        '再下边线
        curY += actualHeight
        ' Example: curY 200 and actualHeight 18 put the bottom line at 218; curY then becomes 219,
        ' so the next row starts below the line.
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Level-1 row: same cell layout as level 0 but in fontData, with the full row width first
    ''' filled with the PubJssClass.bbKCol brush so the text sits on a coloured band.
    ''' </summary>
    Private Function PrintLevel1_FBFXCSQDDEDetail(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行


        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        If needPrint Then
            rect.X = curX
            rect.Y = curY
            rect.Width = 0
            rect.Height = actualHeight
            Dim ii As Integer
            ' The band's width is the sum of all field widths, starting at curX.
            For ii = 0 To fields.Length - 1 '左右填充颜色
                rect.Width += fields(ii).width
            Next
            gdi.FillRectangle(PubJssClass.bbKCol, rect)


            '逐项输出
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If
        '先右边线(1个像素)
        If needPrint Then gdi.DrawLine(Pens.Black, curX + fields(0).width, curY - 2, curX + fields(0).width, curY + actualHeight)

        '再下边线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Level-2 row: no coloured band and no divider after column 0, only the cell texts and a
    ''' bottom line across the full width.
    ''' </summary>
    Private Function PrintLevel2_FBFXCSQDDEDetail(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行


        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        '逐项输出
        Dim ii As Integer
        If needPrint Then
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If

        '再下边线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1
        Return True
    End Function


    ''' <summary>
    ''' Level-3 row, used when level is 3 and groups print as rows of their own; here columns 0 to 2
    ''' are centred, where the levels above left-align column 1.
    ''' </summary>
    Private Function PrintLevel3_FBFXCSQDDEDetail(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行

        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        '逐项输出
        Dim ii As Integer
        If needPrint Then
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 1, 2 '第1列、第2列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 4 '第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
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


#Region "工程量计算式表格'工日报'"

    '给序号一列进行批量赋值
    Private Function PrintLevel3_FBFXCSQDDEDetail(x1 As Integer, y1 As Single, y2 As Single, str As String, IsPage As Boolean, ByRef gdi As Graphics) As Boolean
        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        ' i is never assigned, so it stays 0 and the wrap and vertical alignment come from column
        ' 0's settings.
        Dim i As Integer

        If needPrint Then
            If fields(i).AutoWrap Then '自动换行
                fmt.FormatFlags = StringFormatFlags.LineLimit
            Else '不自动换行
                fmt.FormatFlags = StringFormatFlags.NoWrap
            End If
            ' The Select tests the constant 2, which always takes the Center branch.
            Select Case 2
                Case 0, 1, 2 '第1列、第2列、第3列
                    fmt.Alignment = StringAlignment.Center
                Case 3 '第4列
                    fmt.Alignment = StringAlignment.Far
                Case 4 '第5列
                    fmt.Alignment = StringAlignment.Near
                Case Else
                    '格式默认
            End Select
            fmt.LineAlignment = fields(i).LineAlignment
            rect.X = x
            ' The cell covers column 0 plus cptNameLen of column 1 and runs from y1 to y2, the
            ' span the group's detail rows took on this page.
            rect.Y = y1  '单独描写起始位置，后续加上宽度进行预留召回
            rect.Width = fields(0).width + cptNameLen
            rect.Height = (y2 - y1)
            '单独写入
            gdi.DrawString(str, fontData, Brushes.Black, rect, fmt)

        End If

        '最后1列右边 线
        If needPrint = True Then
            ' Both branches draw the cell's right edge at x1 and a bottom line from the left
            ' margin to the cell's right edge; x is curX converted to Integer.
            If IsPage Then
                gdi.DrawLine(Pens.Black, CSng(x1), y1, CSng(x1), y2)
                gdi.DrawLine(Pens.Black, curX, y2, x + rect.Width, y2)
            Else
                gdi.DrawLine(Pens.Black, CSng(x1), y1, CSng(x1), y2)
                gdi.DrawLine(Pens.Black, CSng(x), y2, x + rect.Width, y2)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Detail row under a group. Column 1 text is moved right by cptNameLen to clear the tall cell,
    ''' and the bottom line starts at the tall cell's right edge, so the group's column stays one
    ''' open cell down the run.
    ''' </summary>
    Private Function PrintLevel4_FBFXCSQDDEDetail(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行

        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Single = curX
        Dim ii As Integer
        If needPrint Then
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 1, 3 '第2列、第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 4 '第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    If ii = 1 Then
                        rect.X = x + cptNameLen
                        rect.Y = curY
                        ' Column 1 loses cptNameLen of width to match the shift, so its right edge
                        ' stays where the grid line is.
                        rect.Width = fields(ii).width - cptNameLen
                        rect.Height = fields(ii).actualHeight
                    Else
                        rect.X = x
                        rect.Y = curY
                        rect.Width = fields(ii).width
                        rect.Height = fields(ii).actualHeight
                    End If
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If
        curY += actualHeight
        If needPrint Then
            ' Example: curX 50, column 0 width 40 and cptNameLen 60 start the line at 150.
            x = curX + fields(0).width + cptNameLen
            gdi.DrawLine(Pens.Black, x, curY, margin.Right, curY)
            '如果是幼儿级，则需要打印出左侧边线
            If itemIdx(curItem.Level) = curItem.ParentNode.Items.Count - 1 Then
                ' Only the last child closes column 0 under the group; the strip of column 1 up to
                ' the tall cell's edge is closed by the tall cell's own bottom line.
                gdi.DrawLine(Pens.Black, curX, curY, curX + fields(0).width, curY)
            End If
        End If
        curY += 1
        Return True
    End Function
    '导出excel(因为没有分项，所以可以用DocPrint的打印项，由于每行高度一致，所以导出的时候无需像打印那样考虑每页的行数）
    Public Sub ExpExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Asks for a target .xlsx path, builds a workbook in memory with the heading, cell styles
        ' and data rows for the current mode, then writes it to that path. Cancel in the dialog
        ' returns before any workbook is made.
        Dim fsname As String
        Dim Dlgs As New SaveFileDialog
        Dlgs.Filter = "计算式(*.xlsx)|*.xlsx"
        Dlgs.DefaultExt = "xlsx"
        Dlgs.Title = "导出Excel"
        Dlgs.FileName = m_titleName & "工程量计算式"
        If Dlgs.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Return
        fsname = Dlgs.FileName

        '创建一个工作薄
        Dim workbook As New XSSFWorkbook() '建立2007版的excel文件 
        ' The first sheet is 列表1; the export routines add 列表2, 列表3 and so on when rows overflow.
        curSheet = workbook.CreateSheet("列表1")
        '设置表头
        SetDetailExcelHead(workbook, curSheet, m_titleName)

        ' When SetStyle reports failure the export stops with nothing written and no message
        ' shown.
        If Not SetStyle(workbook) Then
            Return
        End If


        ' Both export routines reuse curItem and itemIdx, the same walk state printing uses, and
        ' restart them at the first node.
        Select Case m_reportMode
            Case ReportMode.FBFXCSQDDEDetail
                ExportExcelByLevel_FBFXCSQDDEDetail(workbook)
            Case ReportMode.GJDetail
                ExportExcelByLevel_GjDetail(workbook)
        End Select


        ' FileMode.Create replaces any existing file of that name. An IOException, such as the
        ' file being held open elsewhere, shows a message and ends the export before the success
        ' message; other exceptions are not caught here.
        Try
            '通过使用IO操作，将excel文件输出硬盘 
            Dim fs As New FileStream(fsname, FileMode.Create)
            workbook.Write(fs)
            fs.Close()
            fs.Dispose()
            fs = Nothing
        Catch ex As IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try
        workbook = Nothing
        curSheet = Nothing
        MsgBox("导出报表成功", MsgBoxStyle.Information, "提示")
    End Sub
    ''' <summary>
    ''' Writes FBFXCSQDDEDetail rows from row 3 of the current sheet. When level is 3 every node
    ''' becomes a row in its level's format; otherwise group nodes (level 3) write no row, and their
    ''' label fills column 1 of their children's rows as one merged cell.
    ''' </summary>
    Public Sub ExportExcelByLevel_FBFXCSQDDEDetail(ByRef workbook As XSSFWorkbook)
        Dim cell As ICell
        Dim _mergedCell As NPOI.SS.Util.CellRangeAddress = Nothing
        Dim ErowI As XSSFRow = Nothing '定义行
        Dim recordrow1 As Integer 'excel 表格计数
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        ' Suffix for the next sheet's name; the first sheet added is 列表2.
        Dim curSheetMergeNum As Integer = 2
        Dim recordrow3 As Integer = 3
        Dim exportok As Boolean = False
        Dim recordlevel3num As Integer = 0 '统计总数
        Dim curnumlevel3 As Integer = 0 '流动的值
        Dim recordlevel As Boolean = False
        ' Full-depth export: one row per node, no merged group cells, and the same hand-kept
        ' depth-first walk as printing.
        If level = 3 Then
            Do While True
                If curItem.Level <= level Then
                    ErowI = curSheet.CreateRow(recordrow3)
                    Select Case curItem.Level
                        Case 0
                            ExpLevel0_FBFXCSQDDEDetail(ErowI)
                        Case 1
                            ExpLevel1_FBFXCSQDDEDetail(ErowI)
                        Case 2
                            ExpLevel2_FBFXCSQDDEDetail(ErowI)
                        Case 3
                            ExpLevel3_FBFXCSQDDEDetail(ErowI)
                        Case 4
                            ExpLevel4_FBFXCSQDDEDetail(ErowI)
                    End Select
                    recordrow3 += 1

                End If
                If curItem.HasChildren Then    '遍历下1级
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    '看看有没有兄弟节点
                    Dim pItem As TreeListNode
                    pItem = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            '从最上面（第1个）开始找
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                '已处理完，结束
                                exportok = True
                                Exit Do
                            End If
                            '打印下1个
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        Else
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                '已是最后1个，往上找
                                curItem = pItem
                                pItem = curItem.ParentNode
                                Continue Do
                            End If
                            '打印下1个
                            itemIdx(curItem.Level) += 1
                            curItem = pItem.Items(itemIdx(curItem.Level))
                        End If
                        Exit Do
                    Loop
                End If
                If exportok Then
                    Exit Do
                End If
                ' Example: once row 65535 has been written the index is 65536, so a fresh sheet
                ' with its own heading is created and writing resumes at row 3.
                If recordrow3 > 65535 Then

                    curSheet = workbook.CreateSheet("列表" & curSheetMergeNum)
                    SetDetailExcelHead(workbook, curSheet, m_titleName)

                    curSheetMergeNum = curSheetMergeNum + 1
                    recordrow3 = 3
                    recordrow1 = 3
                    curnumlevel3 = 0
                End If
            Loop
        Else
            Do While True
                If curItem.Level <= level Then
                    ' Group nodes create no row and leave recordrow3 alone, so their first child
                    ' takes the next row.
                    If curItem.Level <> 3 Then '第三层不输出
                        ErowI = curSheet.CreateRow(recordrow3)
                    End If
                    Select Case curItem.Level '根据不同的等级输出到excel表格中
                        Case 0
                            ExpLevel0_FBFXCSQDDEDetail(ErowI)
                            ' Levels 0 to 2 merge columns 1 and 2 of their row; the row exporters
                            ' write subitem 1 into both columns, so the merged cell shows it once.
                            curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(recordrow3, recordrow3, 1, 2))
                        Case 1
                            curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(recordrow3, recordrow3, 1, 2))
                            ExpLevel1_FBFXCSQDDEDetail(ErowI)
                            ' The row becomes as tall as the largest line count times row height
                            ' that maxrow found among its cells.
                            ErowI.HeightInPoints = maxrownum
                            maxrownum = 0
                        Case 2
                            curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(recordrow3, recordrow3, 1, 2))
                            ExpLevel2_FBFXCSQDDEDetail(ErowI)
                        Case 3
                            levetwostr = "【" & curItem.SubItems(1).Text & "】" & curItem.SubItems(3).Text
                            recordlevel = True
                            curnumlevel3 = 0
                            ' Number of child rows after the first. Example: 4 children give 3,
                            ' and the merge will cover the first child's row and the 3 below it.
                            recordlevel3num = curItem.Items.Count - 1
                        Case 4
                            ' The first child after a group records its row as the top of the
                            ' merged range.
                            If recordlevel Then
                                recordrow1 = recordrow3
                                recordlevel = False
                            End If
                            ExpLevel4_FBFXCSQDDEDetail(ErowI)
                            ' maxh is raised by the CalcHeight calls inside
                            ' ExpLevel4_FBFXCSQDDEDetail and reset here so the next detail row is
                            ' sized from scratch.
                            ErowI.HeightInPoints = maxh
                            maxh = 0

                            ' At the last child the label goes into column 1 of the first child's
                            ' row and the rows are merged; a group with one child gets the label
                            ' without a merge, since a single-cell range is not added.
                            If curnumlevel3 >= recordlevel3num Then
                                _mergedCell = New NPOI.SS.Util.CellRangeAddress(recordrow1, recordrow1 + recordlevel3num, 1, 1)
                                cell = curSheet.GetRow(recordrow1).GetCell(1)
                                cell.SetCellValue(levetwostr)
                                If recordlevel3num <> 0 Then
                                    curSheet.AddMergedRegion(_mergedCell)
                                End If
                            End If

                            curnumlevel3 += 1
                        Case Else
                            ExpLevel0_FBFXCSQDDEDetail(ErowI)
                    End Select
                    If curItem.Level <> 3 Then
                        recordrow3 += 1
                    End If
                End If
                If curItem.HasChildren Then    '遍历下1级
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    '看看有没有兄弟节点
                    Dim pItem As TreeListNode
                    pItem = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            '从最上面（第1个）开始找
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                '已处理完，结束
                                exportok = True
                                Exit Do
                            End If
                            '打印下1个
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        Else
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                '已是最后1个，往上找
                                curItem = pItem
                                pItem = curItem.ParentNode
                                Continue Do
                            End If
                            '打印下1个
                            itemIdx(curItem.Level) += 1
                            curItem = pItem.Items(itemIdx(curItem.Level))
                        End If
                        Exit Do
                    Loop
                End If
                If exportok Then
                    Exit Do
                End If
                If recordrow3 > 65535 Then
                    ' A sheet break inside a group: the rows already written get the label and,
                    ' when there are two or more, their own merge, and the remaining count shrinks
                    ' by the rows written. Example: 5 children with 2 written before the break
                    ' merge their two rows, recordlevel3num drops from 4 to 2, and the last 3
                    ' children merge from row 3 of the new sheet.
                    If curnumlevel3 > 0 AndAlso curnumlevel3 <= recordlevel3num Then
                        curSheet.GetRow(recordrow1).GetCell(1).SetCellValue(levetwostr)
                        If curnumlevel3 > 1 Then
                            curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(recordrow1, recordrow3 - 1, 1, 1))
                        End If
                        recordlevel3num -= curnumlevel3
                    End If

                    curSheet = workbook.CreateSheet("列表" & curSheetMergeNum)
                    SetDetailExcelHead(workbook, curSheet, m_titleName)

                    curSheetMergeNum = curSheetMergeNum + 1
                    recordrow3 = 3
                    recordrow1 = 3
                    curnumlevel3 = 0
                End If
            Loop

        End If

    End Sub

    '记录行高
    Private Sub maxrow(ByRef cellrow As Integer, ByVal row As XSSFRow)
        ' Called by the level-1 FBFXCSQDDEDetail and level-0 GjDetail exporters. xnum is the row's
        ' current height times the line count of one cell, and maxrownum keeps the largest.
        ' Example: a 15-point row and a cell with 3 lines give 45. maxrownum is an Integer, so a
        ' fractional product is rounded when stored.
        Dim xnum As Single

        '每行行高为row.HeightInPoints
        xnum = row.HeightInPoints * cellrow
        If maxrownum < xnum Then
            maxrownum = xnum
        End If
    End Sub
    Private Sub ExpLevel0_FBFXCSQDDEDetail(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        Dim iii As Integer
        ' Loops to SubItems.Count inclusive and stops at column 5: Excel columns 0 and 1 take
        ' subitems 0 and 1, columns 2 to 5 take subitems 1 to 4. Subitem 1 thus lands in columns 1
        ' and 2, which the caller merges. Example: 5 subitems give 6 cells, column 5 holding
        ' subitem 4.
        For iii = 0 To curItem.SubItems.Count

            If iii >= 6 Then
                Continue For
            End If

            If iii = 1 Or iii = 0 Then
                cell = row.CreateCell(iii)

                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值

            Else
                cell = row.CreateCell(iii)

                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
                '设置单元格样式
            End If
            ' Column styles: 1 and 4 use style2, 3 uses style3, and the rest style1.
            Select Case iii
                Case 1, 4
                    cell.CellStyle = style2
                Case 0, 2
                    cell.CellStyle = style1
                Case 3
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Same shifted column mapping as the level-0 exporter, with styles 4 to 6, plus a line count
    ''' for each non-empty cell passed to maxrow so the caller can size the row.
    ''' </summary>
    Private Sub ExpLevel1_FBFXCSQDDEDetail(ByRef row As XSSFRow)
        Dim cell As XSSFCell        '表格对象
        Dim Rowcou As Integer
        Dim iii As Integer
        For iii = 0 To curItem.SubItems.Count

            If iii >= 6 Then
                Continue For
            End If

            If iii = 1 Or iii = 0 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
                If curItem.SubItems(iii).Text <> "" Then
                    ' Lines are counted by splitting on carriage return; a CR between two words
                    ' gives 2.
                    Rowcou = curItem.SubItems(iii).Text.Split(Chr(13)).Length
                    maxrow(Rowcou, row)
                End If
            Else
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
                '设置单元格样式
                If curItem.SubItems(iii - 1).Text <> "" Then
                    Rowcou = curItem.SubItems(iii - 1).Text.Split(Chr(13)).Length
                    maxrow(Rowcou, row)
                End If
            End If
            Select Case iii
                Case 1, 2, 5
                    cell.CellStyle = style4
                Case 0, 3
                    cell.CellStyle = style5
                Case 4
                    cell.CellStyle = style6
                Case Else
                    cell.CellStyle = style1
            End Select
        Next
    End Sub
    ''' <summary>
    ''' The skip starts at 5, so a level-2 row has no column 5 cell; columns 2 to 4 use the same
    ''' shifted mapping as the other levels.
    ''' </summary>
    Private Sub ExpLevel2_FBFXCSQDDEDetail(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        Dim iii As Integer
        For iii = 0 To curItem.SubItems.Count

            If iii >= 5 Then
                Continue For
            End If

            cell = row.CreateCell(iii)
            If iii = 1 Or iii = 0 Then
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
            Else
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
                '设置单元格样式
            End If
            Select Case iii
                Case 1, 2, 5
                    cell.CellStyle = style2
                Case 0, 3
                    cell.CellStyle = style1
                Case 4
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes subitems straight into the same-numbered columns, up to column 5, without the shift
    ''' the other levels use.
    ''' </summary>
    Private Sub ExpLevel3_FBFXCSQDDEDetail(ByRef row As XSSFRow)
        Dim cell As XSSFCell        '表格对象
        '设置单元格样式
        Dim iii As Integer
        For iii = 0 To curItem.SubItems.Count - 1
            If iii >= 6 Then
                Continue For
            End If
            cell = row.CreateCell(iii)
            cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
            Select Case iii
                Case 4
                    cell.CellStyle = style2
                Case 0, 1, 2
                    cell.CellStyle = style1
                Case 3
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Detail row under a group: column 1 is left empty for the group label written later, and each
    ''' cell's text, with the label standing in for column 1, goes through CalcHeight so the caller
    ''' can size the row from maxh.
    ''' </summary>
    Private Sub ExpLevel4_FBFXCSQDDEDetail(ByRef row As XSSFRow)
        '序号高度计算（根据项名计算高度）

        If grd Is Nothing Then grd = Graphics.FromImage(b)
        Dim cell As XSSFCell    '表格对象
        '设置单元格样式
        Dim iii As Integer
        ' Runs to SubItems.Count - 1 with the shift in columns 2 to 5, so column 5 takes subitem
        ' 4; with 6 subitems, subitem 5 has no column.
        For iii = 0 To curItem.SubItems.Count - 1
            If iii >= 6 Then
                Continue For
            End If

            If iii = 0 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
                CalcHeight(grd, iii, curItem.SubItems(iii).Text, 0)
            ElseIf iii = 1 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue("")
                CalcHeight(grd, iii, levetwostr, 0)
            Else
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
                CalcHeight(grd, iii - 1, curItem.SubItems(iii - 1).Text, 0)
            End If
            Select Case iii
                Case 5
                    cell.CellStyle = style2
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2, 4
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select

        Next

    End Sub
#End Region

#Region "工程量计算式表格"
    ''' <summary>
    ''' GJDetail print walk, the same scheme as PrintData_FBFXCSQDDEDetail one level up. When level
    ''' is 2 every node prints as its own row; otherwise level-2 nodes are group headings and
    ''' level-3 nodes are the detail rows beside the tall group cell.
    ''' </summary>
    Private Function PrintData(e As Printing.PrintPageEventArgs) As Boolean
        Dim result As Boolean = False
        Dim gdi As Graphics
        If level = 2 Then
            Do While True
                Select Case curItem.Level
                    Case 0
                        gdi = e.Graphics
                        result = PrintLevel0(gdi)
                    Case 1
                        gdi = e.Graphics
                        result = PrintLevel1(gdi)
                    Case 2
                        gdi = e.Graphics
                        result = PrintLevel2(gdi)
                    ' Levels 3 and deeper share the detail style.
                    Case 3
                        gdi = e.Graphics
                        result = PrintLevel3(gdi)
                    Case Else
                        gdi = e.Graphics
                        result = PrintLevel3(gdi)
                End Select
                If result Then  '打印下1行
                    If curItem.HasChildren Then    '遍历下1级
                        curItem = curItem.Items(0)
                        itemIdx(curItem.Level) = 0
                        Continue Do
                    End If
                    '看看有没有兄弟节点
                    Dim pItem As TreeListNode
                    pItem = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            '从最上面（第1个）开始找
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                '已处理完，结束
                                Return False    '没有更多页
                            End If
                            '打印下1个
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        Else
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                '已是最后1个，往上找
                                curItem = pItem
                                pItem = curItem.ParentNode
                                Continue Do
                            End If
                            '打印下1个
                            itemIdx(curItem.Level) += 1
                            curItem = pItem.Items(itemIdx(curItem.Level))
                        End If
                        Exit Do
                    Loop
                Else
                    Return True
                End If
            Loop
        Else
            Dim nextItem As TreeListNode
            Do While True
                If curItem Is Nothing Then Return False    '没有更多页
                Select Case curItem.Level
                    Case 0
                        gdi = e.Graphics
                        result = PrintLevel0(gdi)
                    Case 1
                        gdi = e.Graphics
                        result = PrintLevel1(gdi)
                    Case 2
                        ' Group heading: records the top of its tall cell and its label; nothing
                        ' is drawn and result keeps the True of the row before.
                        y1 = curY - 1

                        cptName = "【" + curItem.SubItems(1).Text + "】" + curItem.SubItems(3).Text

                    Case 3
                        gdi = e.Graphics
                        result = PrintLevel3(gdi)
                        ' After the last detail row, the tall cell is drawn over the height the
                        ' group used on this page, with the label shortened when it does not fit,
                        ' exactly as in the FBFXCSQDDEDetail walk.
                        If result AndAlso itemIdx(curItem.Level) = curItem.ParentNode.Items.Count - 1 Then
                            Dim y2 As Single = curY - 1
                            Dim str As String = ""
                            Dim str3 As String = ""
                            Dim cellWidth As Single = 100
                            ' 判断行高是否改变
                            Dim y3 As Single
                            y3 = cellWidth + fields(0).width
                            gdi = e.Graphics
                            CalcHeight(gdi, 1, cptName, y3)
                            If y3 > (y2 - y1) Then
                                str = cptName.Substring(0, 3)
                                str3 = str + "...】" + curItem.SubItems(3).Text
                            Else
                                str3 = cptName
                            End If
                            result = PrintLevel2(curX + fields(0).width + cptNameLen, y1, y2, str3, False, gdi)
                        End If
                    Case Else
                        gdi = e.Graphics
                        result = PrintLevel3(gdi)
                End Select
                ' A detail row that did not fit closes the part of the group on this page and
                ' draws the full label there.
                If Not result Then
                    If curItem.Level = 3 Then
                        IsNewPage = True
                        Dim y2 As Single = curY - 1
                        If Math.Abs(y1 - y2) < 1 Then
                            Return True
                        End If
                        result = PrintLevel2(curX + fields(0).width + cptNameLen, y1, y2, cptName, True, gdi)
                    End If
                    Return True
                End If
                nextItem = curItem
                curItem = GetNextItem(curItem)
            Loop
        End If

        Return False
    End Function
    ''' <summary>
    ''' Level-0 row in fontData on the bbKCol band. Each empty or missing cell also draws a 15-unit
    ''' vertical line at the row's left edge curX, and the divider after column 0 sits 2 units right
    ''' of that column's edge.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行


        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Single = curX
        If needPrint Then
            rect.X = curX
            rect.Y = curY
            rect.Width = 0
            rect.Height = actualHeight
            Dim ii As Integer
            For ii = 0 To fields.Length - 1 '左右填充颜色
                rect.Width += fields(ii).width
            Next
            gdi.FillRectangle(PubJssClass.bbKCol, rect)

            '逐项输出
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                    gdi.DrawLine(Pens.Black, curX, curY, curX, curY + 15)
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If
        If needPrint Then gdi.DrawLine(Pens.Black, curX + fields(0).width + 2, curY, curX + fields(0).width + 2, curY + actualHeight)
        '再下边线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Level-1 row: no band and no column-0 divider, only the cell texts and a full-width bottom
    ''' line.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行


        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Single = curX
        If needPrint Then
            Dim ii As Integer
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If

        '再下边线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Level-2 row, used when level is 2 and groups print as rows of their own.
    ''' </summary>
    Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行

        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        '逐项输出
        Dim ii As Integer
        If needPrint Then
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If

        '再下边线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Tall group cell for the GJDetail walk, with the same geometry as the matching
    ''' FBFXCSQDDEDetail routine: centred text in a box of column 0 plus cptNameLen from y1 to y2,
    ''' edged at x1.
    ''' </summary>
    Private Function PrintLevel2(x1 As Integer, y1 As Single, y2 As Single, str As String, IsPage As Boolean, ByRef gdi As Graphics) As Boolean
        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        Dim i As Integer

        If needPrint Then
            If fields(i).AutoWrap Then '自动换行
                fmt.FormatFlags = StringFormatFlags.LineLimit
            Else '不自动换行
                fmt.FormatFlags = StringFormatFlags.NoWrap
            End If
            Select Case 2
                Case 0, 1, 2 '第1列、第2列、第3列
                    fmt.Alignment = StringAlignment.Center
                Case 3 '第4列
                    fmt.Alignment = StringAlignment.Far
                Case 4 '第5列
                    fmt.Alignment = StringAlignment.Near
                Case Else
                    '格式默认
            End Select
            fmt.LineAlignment = fields(i).LineAlignment
            rect.X = x
            rect.Y = y1  '单独描写起始位置，后续加上宽度进行预留召回
            rect.Width = fields(0).width + cptNameLen
            rect.Height = (y2 - y1)
            '单独写入
            gdi.DrawString(str, fontData, Brushes.Black, rect, fmt)

        End If

        '最后1列右边 线
        If needPrint = True Then
            If IsPage Then
                gdi.DrawLine(Pens.Black, CSng(x1), y1, CSng(x1), y2)
                gdi.DrawLine(Pens.Black, curX, y2, x + rect.Width, y2)
            Else
                gdi.DrawLine(Pens.Black, CSng(x1), y1, CSng(x1), y2)
                gdi.DrawLine(Pens.Black, CSng(x), y2, x + rect.Width, y2)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Detail row: column 1 text is not offset here, but the bottom line still starts at the tall
    ''' cell's edge and the last child closes column 0.
    ''' </summary>
    Private Function PrintLevel3(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行

        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Single = curX
        '逐项输出
        Dim ii As Integer
        If needPrint Then
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 1, 3 '第2列、第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 4 '第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If

        '再下边线
        curY += actualHeight
        If needPrint Then
            x = curX + fields(0).width + cptNameLen
            gdi.DrawLine(Pens.Black, x, curY, margin.Right, curY)
            '如果是幼儿级，则需要打印出左侧边线
            If itemIdx(curItem.Level) = curItem.ParentNode.Items.Count - 1 Then
                gdi.DrawLine(Pens.Black, curX, curY, curX + fields(0).width, curY)
            End If
        End If

        curY += 1
        Return True
    End Function

#End Region

#Region "工程量计算式表格明细"
    ''' <summary>
    ''' Variant of the GJDetail walk in which the group label is split: the bracketed column 1 text
    ''' goes into the tall cell, while the group's column 3 text is held apart in cptName2 and may
    ''' be drawn across the detail columns.
    ''' </summary>
    Private Function PrintData_GjDetail(e As Printing.PrintPageEventArgs) As Boolean
        Dim result As Boolean = False
        Dim gdi As Graphics
        If level = 2 Then
            Do While True
                Select Case curItem.Level
                    Case 0
                        gdi = e.Graphics
                        result = PrintLevel0_GjDetail(gdi)
                    Case 1
                        gdi = e.Graphics
                        result = PrintLevel1_GjDetail(gdi)
                    Case 2
                        gdi = e.Graphics
                        result = PrintLevel2_GjDetail(gdi)
                    Case 3
                        gdi = e.Graphics
                        result = PrintLevel3_GjDetail(gdi)
                    Case Else
                        gdi = e.Graphics
                        result = PrintLevel3_GjDetail(gdi)
                End Select
                If result Then  '打印下1行
                    If curItem.HasChildren Then    '遍历下1级
                        curItem = curItem.Items(0)
                        itemIdx(curItem.Level) = 0
                        Continue Do
                    End If
                    '看看有没有兄弟节点
                    Dim pItem As TreeListNode
                    pItem = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            '从最上面（第1个）开始找
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                '已处理完，结束
                                Return False    '没有更多页
                            End If
                            '打印下1个
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        Else
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                '已是最后1个，往上找
                                curItem = pItem
                                pItem = curItem.ParentNode
                                Continue Do
                            End If
                            '打印下1个
                            itemIdx(curItem.Level) += 1
                            curItem = pItem.Items(itemIdx(curItem.Level))
                        End If
                        Exit Do
                    Loop
                Else
                    Return True
                End If
            Loop
        Else
            Dim nextItem As TreeListNode
            Dim cptName2 As String = ""
            Do While True
                If curItem Is Nothing Then Return False    '没有更多页
                Select Case curItem.Level
                    Case 0
                        gdi = e.Graphics
                        result = PrintLevel0_GjDetail(gdi)
                    Case 1
                        gdi = e.Graphics
                        result = PrintLevel1_GjDetail(gdi)
                    Case 2
                        y1 = curY - 1
                        cptName = "【" + curItem.SubItems(1).Text + "】"
                        cptName2 = curItem.SubItems(3).Text
                    Case 3
                        ' empty starts True for each detail row and PrintLevel3_GjDetail clears it
                        ' once it draws a non-empty cell; on a skipped page nothing is drawn, so
                        ' it stays True.
                        Dim empty As Boolean = True
                        gdi = e.Graphics
                        result = PrintLevel3_GjDetail(gdi, empty)

                        If result AndAlso itemIdx(curItem.Level) = curItem.ParentNode.Items.Count - 1 Then
                            'cptName，名称截取的处理方式
                            Dim y2 As Single = curY - 1
                            Dim str As String = ""
                            Dim str3 As String = ""
                            ' The starting width for the fit check is column 1's width less
                            ' cptNameLen.
                            Dim cellWidth As Single = fields(1).width - cptNameLen
                            ' 判断行高是否改变
                            Dim y3 As Single
                            y3 = cellWidth
                            gdi = e.Graphics
                            CalcHeight(gdi, 1, cptName, y3)
                            If y3 > (y2 - y1) Then
                                str = cptName.Substring(0, 3)
                                ' A label that does not fit keeps its first 3 characters followed
                                ' by ...】, with no column 3 text appended here.
                                str3 = str + "...】"
                            Else
                                str3 = cptName
                            End If
                            result = PrintLevel2_GjDetail(curX + fields(0).width + cptNameLen, y1, y2, str3, False, gdi)
                            ' When the group has column 3 text and its last detail row drew no
                            ' text, that text is drawn over the group's vertical span in a box as
                            ' wide as columns 1 to 4; cptName2 is then cleared for the next group.
                            If Not cptName2.Length <= 0 AndAlso empty Then
                                PrintLevel2_GjDetail(curX + fields(1).width + fields(2).width + fields(3).width + fields(4).width + cptNameLen, y1, y2, cptName2, gdi)
                            End If
                            cptName2 = ""
                        End If
                    Case Else
                        gdi = e.Graphics
                        Dim empty As Boolean = True
                        result = PrintLevel3_GjDetail(gdi, empty)

                End Select
                If Not result Then
                    If curItem.Level = 3 Then
                        IsNewPage = True
                        Dim y2 As Single = curY - 1
                        If Math.Abs(y1 - y2) < 1 Then
                            Return True
                        End If
                        result = PrintLevel2_GjDetail(curX + fields(0).width + cptNameLen, y1, y2, cptName, True, gdi)
                    End If
                    Return True
                End If
                nextItem = curItem
                curItem = GetNextItem(curItem)
            Loop
        End If
        Return False
    End Function

    ''' <summary>
    ''' Banded level-0 row in fontData, the same layout as PrintLevel0.
    ''' </summary>
    Private Function PrintLevel0_GjDetail(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行

        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Single = curX
        If needPrint Then
            rect.X = curX
            rect.Y = curY
            rect.Width = 0
            rect.Height = actualHeight
            Dim ii As Integer
            For ii = 0 To fields.Length - 1 '左右填充颜色
                rect.Width += fields(ii).width
            Next
            gdi.FillRectangle(PubJssClass.bbKCol, rect)

            '逐项输出
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                    gdi.DrawLine(Pens.Black, curX, curY, curX, curY + 15)
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If
        If needPrint Then gdi.DrawLine(Pens.Black, curX + fields(0).width + 2, curY, curX + fields(0).width + 2, curY + actualHeight)
        '再下边线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1
        Return True
    End Function
    Private Function PrintLevel1_GjDetail(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行

        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Single = curX
        If needPrint Then
            Dim ii As Integer
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If

        '再下边线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        curY += 1
        Return True
    End Function

    ''' <summary>
    ''' Level-2 row, used when level is 2 and groups print as rows of their own.
    ''' </summary>
    Private Function PrintLevel2_GjDetail(ByRef gdi As Graphics) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDataHeight(gdi) Then Return False    '整页放不下1行

        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        '逐项输出
        Dim ii As Integer
        If needPrint Then
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 3 '第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 4 '第2列、第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    rect.X = x
                    rect.Y = curY
                    rect.Width = fields(ii).width
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If

        '再下边线
        curY += actualHeight
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Tall group cell for PrintData_GjDetail, with the same geometry and border lines as the other
    ''' group-cell routines.
    ''' </summary>
    Private Function PrintLevel2_GjDetail(x1 As Integer, y1 As Single, y2 As Single, str As String, IsPage As Boolean, ByRef gdi As Graphics) As Boolean
        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        Dim i As Integer

        If needPrint Then
            If fields(i).AutoWrap Then '自动换行
                fmt.FormatFlags = StringFormatFlags.LineLimit
            Else '不自动换行
                fmt.FormatFlags = StringFormatFlags.NoWrap
            End If
            Select Case 2
                Case 0, 1, 2 '第1列、第2列、第3列
                    fmt.Alignment = StringAlignment.Center
                Case 3 '第4列
                    fmt.Alignment = StringAlignment.Far
                Case 4 '第5列
                    fmt.Alignment = StringAlignment.Near
                Case Else
                    '格式默认
            End Select
            fmt.LineAlignment = fields(i).LineAlignment
            rect.X = x
            rect.Y = y1  '单独描写起始位置，后续加上宽度进行预留召回
            rect.Width = fields(0).width + cptNameLen
            rect.Height = (y2 - y1)
            '单独写入
            gdi.DrawString(str, fontData, Brushes.Black, rect, fmt)

        End If

        '最后1列右边 线
        If needPrint = True Then
            If IsPage Then
                gdi.DrawLine(Pens.Black, CSng(x1), y1, CSng(x1), y2)
                gdi.DrawLine(Pens.Black, curX, y2, x + rect.Width, y2)
            Else
                gdi.DrawLine(Pens.Black, CSng(x1), y1, CSng(x1), y2)
                gdi.DrawLine(Pens.Black, CSng(x), y2, x + rect.Width, y2)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Draws str in one box starting at curX, as wide as columns 1 to 4 together and spanning y1 to
    ''' y2, without any border lines.
    ''' </summary>
    Private Function PrintLevel2_GjDetail(x1 As Integer, y1 As Single, y2 As Single, str As String, ByRef gdi As Graphics) As Boolean
        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Integer = curX
        Dim i As Integer

        If needPrint Then
            If fields(i).AutoWrap Then '自动换行
                fmt.FormatFlags = StringFormatFlags.LineLimit
            Else '不自动换行
                fmt.FormatFlags = StringFormatFlags.NoWrap
            End If
            Select Case 2
                Case 0, 1, 2 '第1列、第2列、第3列
                    fmt.Alignment = StringAlignment.Center
                Case 3 '第4列
                    fmt.Alignment = StringAlignment.Far
                Case 4 '第5列
                    fmt.Alignment = StringAlignment.Near
                Case Else
                    '格式默认
            End Select
            fmt.LineAlignment = fields(i).LineAlignment
            rect.X = x
            rect.Y = y1  '单独描写起始位置，后续加上宽度进行预留召回
            rect.Width = fields(1).width + fields(2).width + fields(3).width + fields(4).width
            rect.Height = (y2 - y1)
            '单独写入
            gdi.DrawString(str, fontData, Brushes.Black, rect, fmt)

        End If
        Return True

    End Function

    ''' <summary>
    ''' Detail row measured by CalcDetailDataHeight rather than CalcDataHeight. isNullValue is ByRef
    ''' and set to False once any non-empty cell is drawn, which lets the caller tell a row that
    ''' drew no text.
    ''' </summary>
    Private Function PrintLevel3_GjDetail(ByRef gdi As Graphics, Optional ByRef isNullValue As Boolean = True) As Boolean
        '序号高度计算（根据项名计算高度）
        '答：先确定本行高度
        If Not CalcDetailDataHeight(gdi) Then Return False    '整页放不下1行

        '答：下级(1)或下级同级（2）才处理
        If curItem.Level > level Then Return True    '跳过打印，不会停止

        '答：先画内容
        Dim x As Single = curX
        '逐项输出
        Dim ii As Integer
        If needPrint Then
            For ii = 0 To fields.Length - 1 '打印各列值
                If curItem.SubItems.Count <= ii OrElse curItem.SubItems(ii).Text = "" Then
                    '为空时不用处理背景色和边线
                    x += fields(ii).width
                Else
                    isNullValue = False
                    '确定单元格内容的位置
                    If fields(ii).AutoWrap Then '自动换行
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else '不自动换行
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case ii
                        Case 0, 2 '第1列、第3列
                            fmt.Alignment = StringAlignment.Center
                        Case 1, 3 '第2列、第4列
                            fmt.Alignment = StringAlignment.Far
                        Case 4 '第5列
                            fmt.Alignment = StringAlignment.Near
                        Case Else
                            '格式默认
                    End Select
                    fmt.LineAlignment = fields(ii).LineAlignment
                    If ii = 1 Then
                        rect.X = x + cptNameLen
                        rect.Width = fields(ii).width - cptNameLen
                    Else
                        rect.X = x
                        rect.Width = fields(ii).width
                    End If
                    rect.Y = curY
                    rect.Height = fields(ii).actualHeight
                    gdi.DrawString(curItem.SubItems(ii).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(ii).width '这个要边画边加
                End If
            Next
        End If

        '再下边线
        curY += actualHeight
        If needPrint Then
            x = curX + fields(0).width + cptNameLen
            gdi.DrawLine(Pens.Black, x, curY, margin.Right, curY)
            '如果是幼儿级，则需要打印出左侧边线
            If itemIdx(curItem.Level) = curItem.ParentNode.Items.Count - 1 Then
                gdi.DrawLine(Pens.Black, curX, curY, curX + fields(0).width, curY)
            End If
        End If

        curY += 1
        Return True
    End Function
    ''' <summary>
    ''' GJDetail export, the same scheme as ExportExcelByLevel_FBFXCSQDDEDetail one level up, with
    ''' level 2 as groups and level 3 as detail rows. In the grouped form each detail row is
    ''' numbered as its level-0 serial, a dot and its position under that serial.
    ''' </summary>
    Private Sub ExportExcelByLevel_GjDetail(ByRef workbook As XSSFWorkbook)
        Dim cell As ICell
        Dim _mergedCell As NPOI.SS.Util.CellRangeAddress = Nothing

        Dim ErowI As XSSFRow = Nothing '定义行
        Dim cellnum As Integer = 0 '用来列数
        Dim Le As Boolean = False '记录level
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        Dim recordrow1 As Integer = 0
        Dim recordrow3 As Integer = 3
        Dim exportok As Boolean = False
        Dim recordlevel3num As Integer = 0 '统计总数
        Dim levetwo As NPOI.SS.Util.CellRangeAddress = Nothing '二级合并域
        Dim curSheetMergeNum As Integer = 2

        If level = 2 Then
            Do While True
                If curItem.Level <= level Then
                    ErowI = curSheet.CreateRow(recordrow3)
                    Select Case curItem.Level
                        Case 0
                            ExpLevel0_GjDetail(ErowI)
                        Case 1
                            ExpLevel1_GjDetail(ErowI)
                        Case 2
                            ExpLevel2_GjDetail(ErowI)
                        Case 3
                            ExpLevel3_GjDetail(ErowI)
                        Case Else
                            ExpLevel0_GjDetail(ErowI)
                    End Select
                    recordrow3 += 1
                End If
                If curItem.HasChildren Then    '遍历下1级
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    '看看有没有兄弟节点
                    Dim pItem As TreeListNode
                    pItem = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            '从最上面（第1个）开始找
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                '已处理完，结束
                                exportok = True
                                Exit Do
                            End If
                            '打印下1个
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        Else
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                '已是最后1个，往上找
                                curItem = pItem
                                pItem = curItem.ParentNode
                                Continue Do
                            End If
                            '打印下1个
                            itemIdx(curItem.Level) += 1
                            curItem = pItem.Items(itemIdx(curItem.Level))
                        End If
                        Exit Do
                    Loop
                End If
                If exportok Then
                    Exit Do
                End If
                If recordrow3 > 65535 Then

                    curSheet = workbook.CreateSheet("列表" & curSheetMergeNum)
                    SetDetailExcelHead(workbook, curSheet, m_titleName)

                    curSheetMergeNum = curSheetMergeNum + 1
                    ' After a sheet break in this full-depth form, writing resumes at row 4.
                    recordrow3 = 4
                    recordrow1 = 4

                End If
            Loop
        Else
            ' preSerialNum holds the current level-0 serial and subSerialNum counts detail rows
            ' under it; both go ByRef to the row exporters, which update them.
            Dim preSerialNum As Integer = 0  '上一个序号
            Dim subSerialNum As Integer = 0  '当前小序号
            ' Holds how many rows of an unfinished group were merged on the previous sheet; it is
            ' subtracted from the group's count when its last child arrives, then reset.
            Dim isFirstRow As Integer = 0    '是否为第一行，也就是仅仅打印了第一项内容，则需要多添加1行
            Do While True
                If curItem.Level <= level Then
                    If curItem.Level <> 2 Then
                        ErowI = curSheet.CreateRow(recordrow3)
                    End If

                    Select Case curItem.Level
                        Case 0
                            curSheet.GetColumnWidth(0)
                            curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(recordrow3, recordrow3, 1, 2))
                            ExpLevel0_GjDetail(ErowI, preSerialNum, subSerialNum)
                            ' Row height comes from the line counts that the level-0 exporter
                            ' passed to maxrow.
                            ErowI.HeightInPoints = maxrownum
                            maxrownum = 0
                        Case 1
                            curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(recordrow3, recordrow3, 1, 2))
                            ExpLevel1_GjDetail(ErowI)
                        Case 2
                            levetwostr = "【" & curItem.SubItems(1).Text & "】" & curItem.SubItems(3).Text
                            Le = True
                            cellnum = 0
                            ' Number of detail rows after the first, as in the FBFXCSQDDEDetail
                            ' export.
                            recordlevel3num = curItem.Items.Count - 1
                        Case 3
                            If Le = True Then

                                recordrow1 = recordrow3

                                Le = False
                            End If
                            ExpLevel3_GjDetail(ErowI, preSerialNum, subSerialNum)
                            ErowI.HeightInPoints = maxh
                            maxh = 0
                            ' cellnum is not reset at a sheet break, so it keeps counting children
                            ' across sheets, while recordlevel3num is cut by isFirstRow before the
                            ' final merge. Example: 5 children with 2 on the old sheet give
                            ' isFirstRow 2, and at cellnum 4 the count drops to 2, merging rows 3
                            ' to 5 of the new sheet.
                            If cellnum >= recordlevel3num Then
                                If isFirstRow > 0 Then
                                    recordlevel3num = recordlevel3num - isFirstRow
                                    isFirstRow = 0
                                End If
                                _mergedCell = New NPOI.SS.Util.CellRangeAddress(recordrow1, recordrow1 + recordlevel3num, 1, 1)
                                cell = curSheet.GetRow(recordrow1).GetCell(1)
                                cell.CellStyle = style2
                                cell.SetCellValue(levetwostr)
                                If recordlevel3num <> 0 Then
                                    curSheet.AddMergedRegion(_mergedCell)
                                End If
                                '二级标题合并 
                            End If
                            cellnum += 1
                        Case Else
                            ExpLevel0_GjDetail(ErowI)
                    End Select

                    If curItem.Level <> 2 Then
                        recordrow3 += 1
                    End If

                End If
                If curItem.HasChildren Then    '遍历下1级
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    '看看有没有兄弟节点
                    Dim pItem As TreeListNode
                    pItem = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            '从最上面（第1个）开始找
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                '已处理完，结束
                                exportok = True
                                Exit Do
                            End If
                            '打印下1个
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        Else
                            If itemIdx(curItem.Level) = pItem.Items.Count - 1 Then
                                '已是最后1个，往上找
                                curItem = pItem
                                pItem = curItem.ParentNode
                                Continue Do
                            End If
                            '打印下1个
                            itemIdx(curItem.Level) += 1
                            curItem = pItem.Items(itemIdx(curItem.Level))
                        End If
                        Exit Do
                    Loop
                End If
                If exportok Then
                    Exit Do
                End If
                If recordrow3 > 65535 Then
                    ' Closes an unfinished group on the old sheet only when two or more of its
                    ' rows are there: label, style2 and a merge over those rows, whose number is
                    ' kept in isFirstRow.
                    If recordrow1 <> recordrow3 - 1 AndAlso cellnum > 0 AndAlso cellnum <= recordlevel3num Then
                        levetwo = New NPOI.SS.Util.CellRangeAddress(recordrow1, recordrow3 - 1, 1, 1)
                        cell = curSheet.GetRow(recordrow1).GetCell(1)
                        cell.CellStyle = style2
                        cell.SetCellValue(levetwostr)
                        curSheet.AddMergedRegion(levetwo)
                        isFirstRow = recordrow3 - recordrow1
                    End If

                    curSheet = workbook.CreateSheet("列表" & curSheetMergeNum)
                    SetDetailExcelHead(workbook, curSheet, m_titleName)

                    curSheetMergeNum = curSheetMergeNum + 1
                    recordrow3 = 3
                    recordrow1 = 3
                End If

            Loop
        End If

    End Sub

    Private Sub ExpLevel0_GjDetail(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        Dim rowii As Integer
        Dim iii As Integer
        ' Same shifted column mapping and styles 4 to 6 as the FBFXCSQDDEDetail level-1 exporter,
        ' with line counts passed to maxrow for the row height.
        For iii = 0 To curItem.SubItems.Count

            If iii >= 6 Then
                Continue For
            End If

            If iii = 1 Or iii = 0 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
                If curItem.SubItems(iii).Text <> "" Then
                    rowii = curItem.SubItems(iii).Text.Split(Chr(13)).Length
                    maxrow(rowii, row)
                End If
            Else
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
                If curItem.SubItems(iii - 1).Text <> "" Then
                    rowii = curItem.SubItems(iii - 1).Text.Split(Chr(13)).Length
                    maxrow(rowii, row)
                End If

            End If
            Select Case iii
                Case 1, 2, 5
                    cell.CellStyle = style4
                Case 0, 3
                    cell.CellStyle = style5
                Case 4
                    cell.CellStyle = style6
                Case Else
                    cell.CellStyle = style1
            End Select
        Next
    End Sub
    ''' <summary>
    ''' 新增ExpLevel0_GjDetail （工程量计算式明细）
    ''' </summary>
    Private Sub ExpLevel0_GjDetail(ByRef row As XSSFRow, ByRef xh As Integer, ByRef xh1 As Integer)

        xh1 = 0 '置零就是为了当执行到第一行时，序号都从.1开始
        Dim cell As XSSFCell
        Dim rowii As Integer
        Dim iii As Integer

        For iii = 0 To curItem.SubItems.Count

            If iii >= 6 Then
                Continue For
            End If

            If iii = 1 Or iii = 0 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
                If iii = 0 Then
                    ' The level-0 serial text is converted to Integer here, so column 0 of a
                    ' level-0 node must hold a number.
                    xh = curItem.SubItems(iii).Text
                End If
                If curItem.SubItems(iii).Text <> "" Then
                    rowii = curItem.SubItems(iii).Text.Split(Chr(13)).Length
                    maxrow(rowii, row)
                End If
            Else
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
                If curItem.SubItems(iii - 1).Text <> "" Then
                    rowii = curItem.SubItems(iii - 1).Text.Split(Chr(13)).Length
                    maxrow(rowii, row)
                End If

            End If
            Select Case iii
                Case 1, 2, 5
                    cell.CellStyle = style4
                Case 0, 3
                    cell.CellStyle = style5
                Case 4
                    cell.CellStyle = style6
                Case Else
                    cell.CellStyle = style1
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Level-1 row with the shifted column mapping and plain styles, and no height tracking.
    ''' </summary>
    Private Sub ExpLevel1_GjDetail(ByRef row As XSSFRow)
        Dim cell As XSSFCell    '表格对象

        Dim iii As Integer
        For iii = 0 To curItem.SubItems.Count

            If iii >= 6 Then
                Continue For
            End If

            If iii = 1 Or iii = 0 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
            Else
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
            End If
            Select Case iii
                Case 2, 5
                    cell.CellStyle = style2
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 4
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select

        Next
    End Sub

    ''' <summary>
    ''' Writes an empty style1 cell into column 5 when there are at least 6 subitems; the loop ends
    ''' at SubItems.Count - 1.
    ''' </summary>
    Private Sub ExpLevel2_GjDetail(ByRef row As XSSFRow)
        Dim cell As XSSFCell    '表格对象

        Dim iii As Integer
        For iii = 0 To curItem.SubItems.Count - 1

            If iii > 5 Then
                Continue For
            End If

            cell = row.CreateCell(iii)
            If iii = 5 Then
                cell.SetCellValue("")
                cell.CellStyle = style1
                Continue For
            End If
            If iii = 1 Or iii = 0 Then
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
            Else
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
            End If
            Select Case iii
                Case 2
                    cell.CellStyle = style2
                Case 0, 1
                    cell.CellStyle = style1
                Case 3, 4
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select

        Next
    End Sub
    ''' <summary>
    ''' Same as ExpLevel4_FBFXCSQDDEDetail: column 1 left blank for the group label and every text
    ''' measured so the caller can take the row height from maxh.
    ''' </summary>
    Private Sub ExpLevel3_GjDetail(ByRef row As XSSFRow)
        '序号高度计算（根据项名计算高度）

        If grd Is Nothing Then grd = Graphics.FromImage(b)
        Dim cell As XSSFCell    '表格对象
        '设置单元格样式
        Dim iii As Integer
        For iii = 0 To curItem.SubItems.Count - 1
            If iii >= 6 Then
                Continue For
            End If

            If iii = 0 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
                CalcHeight(grd, iii, curItem.SubItems(iii).Text, 0)
            ElseIf iii = 1 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue("")
                CalcHeight(grd, iii, levetwostr, 0)
            Else
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
                CalcHeight(grd, iii - 1, curItem.SubItems(iii - 1).Text, 0)
            End If
            Select Case iii
                Case 5
                    cell.CellStyle = style2
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2, 4
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select

        Next

    End Sub
    ''' <summary>
    ''' Numbered detail row: column 0 is first set to the subitem text and then overwritten with xh,
    ''' a dot and xh1 after xh1 is incremented. Example: level-0 serial 2 and the third detail row
    ''' since it give 2.3; the height measurement still uses the original text.
    ''' </summary>
    Private Sub ExpLevel3_GjDetail(ByRef row As XSSFRow, xh As Integer, ByRef xh1 As Integer)
        '序号高度计算（根据项名计算高度）

        If grd Is Nothing Then grd = Graphics.FromImage(b)
        Dim cell As XSSFCell    '表格对象
        '设置单元格样式
        Dim iii As Integer
        For iii = 0 To curItem.SubItems.Count - 1

            If iii >= 6 Then
                Continue For
            End If

            If iii = 0 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii).Text) '输入值
                xh1 = xh1 + 1
                cell.SetCellValue(xh.ToString + "." + xh1.ToString)
                CalcHeight(grd, iii, curItem.SubItems(iii).Text, 0)
            ElseIf iii = 1 Then
                cell = row.CreateCell(iii)
                cell.SetCellValue("")
                CalcHeight(grd, iii, levetwostr, 0)
            Else
                cell = row.CreateCell(iii)
                cell.SetCellValue(curItem.SubItems(iii - 1).Text) '输入值
                CalcHeight(grd, iii - 1, curItem.SubItems(iii - 1).Text, 0)
            End If

            Select Case iii
                Case 5
                    cell.CellStyle = style2
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2, 4
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select

        Next

    End Sub

#End Region

End Class
