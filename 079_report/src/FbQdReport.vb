' Prints and exports to Excel a five-column, hierarchical quantity-calculation report held in a
' TreeListView. Init attaches this class's print and export handlers, and Clear detaches them.
' BeginPrint creates fonts and resets the tree cursor, and each PrintPage call lays out pages
' through PrintData, which walks the tree depth-first using the shared curItem and itemIdx and
' hands each row to a per-level drawing routine. Level-3 items are not drawn when reached: their
' label is kept and later drawn as one tall cell beside their level-4 children. ExpExcel walks the
' same tree into an HSSF workbook, merging column 1 down each level-3 group's rows.
Option Strict Off
Option Explicit On
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.POIFS.FileSystem
Imports System
Imports System.Drawing.Printing
''' <summary>
''' Init, Clear and the print handlers use Shadows rather than Overrides, so a call made through a
''' ReportBaseClass reference reaches the base versions, not these.
''' </summary>
Public Class FbQdReport

    Inherits ReportBaseClass

    ''' <summary>
    ''' Off-screen bitmap whose Graphics is created and disposed inside ExpLevel4, so Excel cell
    ''' text can be measured when no printer Graphics exists.
    ''' </summary>
    Private b As New Bitmap(200, 300)
    Private grd As Graphics

    ''' <summary>
    ''' Sheet being filled by ExpExcel; it is replaced with a fresh sheet once the row index passes
    ''' 65535.
    ''' </summary>
    Private curSheet As HSSFSheet

    ''' <summary>
    ''' Bracketed label of the current level-3 group in the export, built from its sub-items 1 and
    ''' 3; it is measured in ExpLevel4 and written into column 1 of the group's first child row.
    ''' </summary>
    Private levetwostr As String
    ''' <summary>
    ''' Tallest height in points that maxrow has seen for the current level-1 export row; ExpExcel
    ''' applies it to the row and then resets it to 0.
    ''' </summary>
    Private maxrownum As Integer = 0
    ''' <summary>
    ''' Returns False without calling the base or attaching handlers when the tree has no root
    ''' items, because BeginPrint and ExpExcel both read data.Items(0) without checking.
    ''' </summary>
    Public Shadows Function Init(ByRef data As TreeListView, ByRef docPrint As PrintDocument, ByVal levelnum As Integer) As Boolean
        If data.Items.Count = 0 Then
            Return False
        End If

        MyBase.Init(data, docPrint, levelnum)

        ' Each AddHandler here has a matching RemoveHandler in Clear; calling Init again without
        ' Clear would attach every handler a second time.
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings

        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

        SetFields()

        Init = True
    End Function

    ''' <summary>
    ''' Detaches the same delegates that Init attached.
    ''' </summary>
    Public Shadows Sub Clear()

        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings

        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub

    ''' <summary>
    ''' Defines the five report columns. Width 357 for column 4 is only a starting value: PrintPage
    ''' resets it so the five widths fill the widened margin.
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
    ''' Set by the first BeginPrint once it has forced A4 paper and the margins, so later print runs
    ''' keep any page settings changed afterwards.
    ''' </summary>
    Private isfirst As Boolean = False
    ''' <summary>
    ''' True when the current page is in allowPages or allowPages is empty. When False, every
    ''' routine skips drawing but still advances curY, so a skipped page consumes exactly the rows
    ''' it would have printed.
    ''' </summary>
    Private needPrint As Boolean
    '事件
    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        '初始资源
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)

        boldPen = New Pen(Color.Black, 1)

        ' Restart the tree cursor at the first root; PrintData then continues from curItem across
        ' successive PrintPage calls.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        If Not isfirst Then
            print.docPrint.DefaultPageSettings.Margins.Right = 80
            print.docPrint.DefaultPageSettings.Margins.Left = 80
            print.docPrint.DefaultPageSettings.Margins.Top = 100

            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            print.docPrint.DefaultPageSettings.PaperSize = New Printing.PaperSize("A4", 827, 1169)
            isfirst = True
        End If


        ' Forces PrintPage to measure the fonts and paginate again on the first page of every
        ' print run.
        needCalcHeight = True

        ' Page number and emitted-page count restart for each run; PrintPage uses both to skip
        ' pages not in allowPages.
        thisPage = 1
        printed = 0

    End Sub

    ''' <summary>
    ''' Disposes what BeginPrint created; the next run's BeginPrint creates them again.
    ''' </summary>
    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        '释放资源
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()

        boldPen.Dispose()

    End Sub

    ''' <summary>
    ''' Pages actually emitted in this run; when it reaches allowPages.Count, PrintPage ends the
    ''' job.
    ''' </summary>
    Private printed As Integer = 0

    ''' <summary>
    ''' Top Y of the current level-3 group cell. It is set when the level-3 item is reached, or at
    ''' the first data row of a page that continues a split group.
    ''' </summary>
    Dim y1 As Single = 0

    ''' <summary>
    ''' Set when a level-4 row does not fit, so the next page's first data row becomes the top of
    ''' the continued group cell.
    ''' </summary>
    Dim IsNewPage As Boolean = False
    ''' <summary>
    ''' Label of the current level-3 group as drawn in print, from its sub-items 1 and 3.
    ''' </summary>
    Dim cptName As String = ""
    ''' <summary>
    ''' Each call emits one physical page. Pages not wanted are laid out with needPrint False inside
    ''' the loop, so the cursor moves past their rows, and the loop ends after the first page that
    ''' is drawn or when the data runs out.
    ''' </summary>
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics

        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top

        Dim rcMargin As RectangleF
        If needCalcHeight Then
            '计算页头宽高
            rcMargin = e.MarginBounds

            '横向多留4厘米
            rcMargin.X = rcMargin.X - 40 '20mm
            ' The table extends 40 units beyond each margin; margin is shared with every drawing
            ' routine, and all rules use margin.Left and margin.Right.
            rcMargin.Width = rcMargin.Width + 80 '40mm
            margin = rcMargin

            measureSize.Height = margin.Height
            ' Column 4 takes what is left. With the A4 width of 827 and margins of 80 set in
            ' BeginPrint, MarginBounds is 667 wide, which widens to 747, so column 4 becomes 747 -
            ' (40+230+40+60) = 377.
            fields(4).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width

            iCaption = fontCaption.GetHeight(gdi)
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi) + 0

            iTailY = e.MarginBounds.Bottom

            '先计算分页
            GetAllpages(gdi, 3)

            ' Pagination runs once per run, before any page is drawn; clearing the flag stops
            ' later pages from repeating it.
            needCalcHeight = False
        End If

        Dim sx As Single
        Dim i As Integer
        Dim sit As Single

        While True
            curX = margin.Left
            curY = margin.Top

            ' allowPages holds page numbers as strings, so thisPage is converted before the
            ' lookup; an empty list selects every page.
            needPrint = (allowPages.Count = 0) OrElse allowPages.Contains(CStr(thisPage))

            PrintCaption(gdi)
            PrintHead(gdi)

            ' sit holds the top of the column-title band, so the vertical grid lines drawn below
            ' span both the titles and the data.
            sit = curY
            PrintTitle(gdi)

            ' On the page after a group was split, the continued group cell starts just below the
            ' title row.
            If IsNewPage Then
                y1 = curY
                IsNewPage = False
            End If

            ' PrintData returns True while items remain, which becomes HasMorePages.
            e.HasMorePages = PrintData(e)

            If needPrint Then
                '列表线
                gdi.DrawLine(boldPen, margin.Left, sit, margin.Left, curY - 1)
                gdi.DrawLine(boldPen, margin.Right, sit, margin.Right, curY - 1)

                sx = curX
                ' Dividers are drawn after columns 1, 2 and 3 only; the divider after column 0 is
                ' drawn row by row, because group cells span it. With widths 40, 230, 40 and 60,
                ' the lines fall at curX+270, +310 and +370.
                For i = 0 To fields.Length - 2
                    sx += fields(i).width
                    If Not i = 0 Then
                        gdi.DrawLine(Pens.Black, sx, sit, sx, curY - 1)
                    End If
                Next
                ' The closing bottom rule is drawn only on the last page of data.
                If Not e.HasMorePages Then
                    gdi.DrawLine(boldPen, curX, curY - 1, margin.Right, curY - 1)
                End If
            End If
            thisPage = thisPage + 1

            ' A drawn page ends this call; a skipped page loops to lay out the next one, unless
            ' the data has ended.
            If needPrint Then
                Exit While
            End If
            If Not e.HasMorePages Then
                Exit While
            End If
        End While

        printed = printed + 1
        ' Stops once every requested page is out, even if data remains. With an empty allowPages,
        ' Count is 0 and printed is at least 1, so the job runs until the data ends.
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If

        ' The base handler runs last, after HasMorePages has been decided here.
        MyBase.PrintPage(sender, e)
    End Sub

    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
        '定制页设置
    End Sub

    '输出一页的标题输出
    Private Sub PrintCaption(ByRef gdi As Graphics)
        ' The caption is centred across the full widened width, and curY advances even when the
        ' page is skipped.
        rect.X = curX : rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        If needPrint Then gdi.DrawString("分部清单工程量计算式", fontCaption, Brushes.Black, rect, fmt)
        curY = curY + iCaption
    End Sub
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX : rect.Y = curY
        ' The project name gets the left four fifths of the width and the page number over
        ' print.pages gets the right fifth; a 747-wide margin splits into 597.6 and 149.4.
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

        curY = curY + iHead
    End Sub
    ''' <summary>
    ''' Draws the title band's top and bottom rules and the column-0 divider. curY rises by 2 for
    ''' the text and then by iTitle-1, a net of iTitle+1, so the first data row starts one unit
    ''' below the bottom rule.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As Graphics)
        If needPrint Then
            '顶框
            gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
            gdi.DrawLine(boldPen, curX + fields(0).width, curY, curX + fields(0).width, curY + iTitle)
            '底框
            gdi.DrawLine(boldPen, curX, curY + iTitle, margin.Right, curY + iTitle)
        End If

        curY = curY + 2

        '输出标题
        Dim sx As Single = curX
        rect.Y = curY
        rect.Height = iTitle

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        Dim k As Integer

        For k = 0 To fields.Length - 1
            rect.X = sx
            rect.Width = fields(k).width
            If needPrint Then gdi.DrawString(fields(k).title, fontTitle, Brushes.Black, rect, fmt)

            sx = sx + fields(k).width
        Next

        curY = curY + iTitle - 1
    End Sub
    Private Sub PrintTail(ByRef gdi As Graphics)
        rect.X = curX : rect.Y = iTailY + 2
        rect.Width = margin.Width
        rect.Height = iTail

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center

        gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)
    End Sub

    ''' <summary>
    ''' Returns True when a row did not fit (the page ends and curItem stays on that row) and False
    ''' when the data is exhausted. When level is 3, the first loop walks the tree itself and draws
    ''' every item with its plain routine; any other level uses GetNextItem and draws level-3 items
    ''' as group cells.
    ''' </summary>
    Private Function PrintData(ByVal e As PrintPageEventArgs) As Boolean
        Dim succ As Boolean = False '打印成功标志

        If level = 3 Then
            While True
                Select Case curItem.Level
                    Case 0 : succ = PrintLevel0(e.Graphics)
                    Case 1 : succ = PrintLevel1(e.Graphics)
                    Case 2 : succ = PrintLevel2(e.Graphics)
                    Case 3 : succ = PrintLevel3(e.Graphics)
                    Case 4 : succ = PrintLevel4(e.Graphics)
                    Case Else : succ = PrintLevel1(e.Graphics)
                End Select

                ' After a row succeeds, the cursor goes to the first child if there is one.
                ' Otherwise it goes to the next sibling, climbing parents while the current item
                ' is the last child. itemIdx(n) must stay equal to curItem's index among its
                ' siblings at depth n, or the sibling step picks the wrong item.
                If succ Then
                    If curItem.ChildrenCount > 0 Then
                        curItem = curItem.Items(0)
                        itemIdx(curItem.Level) = 0
                    Else
                        Dim pitem As TreeListViewItem = curItem.Parent
                        While True
                            If curItem.Level = 0 Then
                                '最父一层
                                If itemIdx(0) = data.Items.Count - 1 Then Return False

                                itemIdx(0) = itemIdx(0) + 1
                                curItem = data.Items(itemIdx(0))

                                Exit While
                            Else
                                If itemIdx(curItem.Level) = pitem.Items.Count - 1 Then
                                    curItem = pitem
                                    pitem = curItem.Parent
                                Else
                                    itemIdx(curItem.Level) = itemIdx(curItem.Level) + 1
                                    curItem = pitem.Items(itemIdx(curItem.Level))

                                    Exit While
                                End If
                            End If
                        End While
                    End If
                Else
                    Return True
                End If
            End While
        End If

        While True
            ' GetNextItem returned Nothing once it passed the end of the tree.
            If curItem Is Nothing Then Return False

            Select Case curItem.Level
                Case 0 : succ = PrintLevel0(e.Graphics)
                Case 1 : succ = PrintLevel1(e.Graphics)
                Case 2 : succ = PrintLevel2(e.Graphics)
                    '自行绘制三级的
                Case 3
                    ' A level-3 item draws nothing by itself: it records the group's top one unit
                    ' above curY, so the cell meets the previous rule, and builds the label.
                    y1 = curY - 1
                    cptName = "【" & curItem.SubItems(1).Text & "】" & curItem.SubItems(3).Text
                Case 4
                    succ = PrintLevel4(e.Graphics)
                    If succ Then
                        ' Once the group's last child fits, the group cell is drawn from y1 to
                        ' this row's bottom. When x1, after CalcHeight, exceeds the height the
                        ' group occupies, the label is cut to its first three characters, then an
                        ' ellipsis, a closing bracket and sub-item 3.
                        If itemIdx(curItem.Level) = curItem.Parent.Items.Count - 1 Then
                            Dim y2 As Single = curY - 1
                            Dim tmpStr As String = ""
                            Dim str As String = ""

                            Dim len As Single = 100

                            Dim x1 As Single = len + fields(0).width

                            CalcHeight(e.Graphics, 1, cptName, x1)
                            If x1 > (y2 - y1) Then
                                tmpStr = cptName.Substring(0, 3)
                                str = tmpStr & "...】" & curItem.SubItems(3).Text
                            Else
                                str = cptName
                            End If

                            succ = PrintLevel3(curX + fields(0).width + cptNameLen, y1, y2, str, False, e.Graphics)
                        End If
                    End If
                Case Else : succ = PrintLevel1(e.Graphics)
            End Select

            ' For a level-4 row that does not fit, the part of its group already on this page is
            ' closed with a group cell from y1 to the current Y, and IsNewPage restarts y1 on the
            ' next page. If none of the group's rows reached this page (y1 and y2 less than 1
            ' apart), nothing is drawn.
            If succ = False Then
                '当4级不能打印时，打印3级
                If curItem.Level = 4 Then
                    IsNewPage = True
                    Dim y2 As Single = curY - 1

                    If Math.Abs(y1 - y2) < 1 Then
                        Return True
                    End If
                    succ = PrintLevel3(curX + fields(0).width + cptNameLen, y1, y2, cptName, True, e.Graphics)
                End If

                Return True
            End If
            ' The cursor advances only after a success, so an item that did not fit is retried at
            ' the top of the next page.
            curItem = GetNextItem(curItem)
        End While

        Return True
    End Function
    '输出0级别--验证
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        ' A False from CalcDataHeight is passed straight up, and PrintData ends the page there
        ' with curItem unchanged.
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        ' Items deeper than the chosen level count as printed without being drawn, so the
        ' traversal moves past them.
        If curItem.Level > level Then
            Return True
        End If

        Dim x2 As Integer = curX 'x2表示当前x坐标
        If needPrint Then
            For i = 0 To fields.Length - 1
                ' A missing or empty sub-item leaves its column blank but still advances x2,
                ' keeping the later columns aligned.
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x2 += fields(i).width
                    Continue For
                End If

                ' LineLimit shows only whole lines inside the rectangle's height; NoWrap keeps the
                ' text on one line.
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

                rect.X = x2 : rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                ' Level-0 rows use the bold data font; the other levels use fontData.
                gdi.DrawString(curItem.SubItems(i).Text, fbFont, Brushes.Black, rect, fmt)

                x2 += fields(i).width

            Next
        End If
        ' The column-0 divider starts 2 units above the row so it joins the rule under the
        ' previous row.
        If needPrint Then gdi.DrawLine(Pens.Black, curX + fields(0).width, curY - 2, curX + fields(0).width, curY + actualHeight)
        curY = curY + actualHeight
        '绘制边
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        ' The extra unit puts the next row's text below this rule rather than on it.
        curY += 1

        Return True
    End Function
    '输出1级别--验证
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If curItem.Level > level Then
            Return True
        End If

        Dim x2 As Integer = curX 'x2表示当前x坐标
        If needPrint Then
            rect.X = curX : rect.Y = curY
            rect.Width = 0
            rect.Height = actualHeight

            For i = 0 To fields.Length - 1
                rect.Width = rect.Width + fields(i).width
            Next i

            ' The row background is filled across the sum of all column widths before the text is
            ' drawn.
            gdi.FillRectangle(PubJssClass.bbKCol, rect)
            '输出各项
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x2 = x2 + fields(i).width
                    Continue For
                End If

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

                '文本输出矩形
                rect.X = x2 : rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                x2 = x2 + fields(i).width

            Next
        End If
        If needPrint Then gdi.DrawLine(Pens.Black, curX + fields(0).width, curY - 2, curX + fields(0).width, curY + actualHeight)
        curY = curY + actualHeight
        '绘制边
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1

        Return True
    End Function
    '输出2级别--验证
    Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If curItem.Level > level Then
            Return True
        End If

        Dim x2 As Integer = curX 'x2表示当前x坐标
        If needPrint Then
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    If i <> 0 Then
                        x2 = x2 + fields(i).width
                    End If
                    Continue For
                End If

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

                '文本输出矩形
                rect.X = x2 : rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                x2 = x2 + fields(i).width

            Next
        End If
        ' Unlike levels 0 and 1, a level-2 row draws no divider after column 0, only its bottom
        ' rule.
        curY = curY + actualHeight
        '绘制边
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1

        Return True
    End Function
    '输出3级别--用边框绘制
    Private Function PrintLevel3(ByVal x1 As Integer, ByVal y1 As Single, ByVal y2 As Single, ByVal str As String, ByVal IsPage As Boolean, ByRef gdi As Graphics) As Boolean
        If curItem.Level > level Then
            Return True
        End If

        Dim i As Integer
        Dim x2 As Integer = curX 'x2表示当前x坐标
        If needPrint Then
            If fields(i).AutoWrap Then
                fmt.FormatFlags = StringFormatFlags.LineLimit
            Else
                fmt.FormatFlags = StringFormatFlags.NoWrap
            End If
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = fields(i).LineAlignment

            '文本输出矩形
            rect.X = x2 : rect.Y = y1
            rect.Width = fields(0).width + cptNameLen
            rect.Height = y2 - y1

            gdi.DrawString(str, fontData, Brushes.Black, rect, fmt)

        End If

        If needPrint Then
            If IsPage Then
                gdi.DrawLine(Pens.Black, x1, y1, x1, y2)
                gdi.DrawLine(Pens.Black, curX, y2, x2 + rect.Width, y2)
            Else
                gdi.DrawLine(Pens.Black, x1, y1, x1, y2)
                gdi.DrawLine(Pens.Black, x2, y2, x2 + rect.Width, y2)
            End If
        End If

        Return True
    End Function
    '输出3级别--验证
    Private Function PrintLevel3(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If curItem.Level > level Then
            Return True
        End If

        Dim x2 As Integer = curX 'x2表示当前x坐标
        If needPrint Then
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x2 = x2 + fields(i).width
                    Continue For
                End If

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

                '文本输出矩形
                rect.X = x2 : rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                x2 = x2 + fields(i).width

            Next
        End If
        curY = curY + actualHeight
        '绘制边
        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If
        curY += 1

        Return True
    End Function
    '输出4级别
    Private Function PrintLevel4(ByRef gdi As Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then
            Return False
        End If
        If curItem.Level > level Then
            Return True
        End If

        Dim x2 As Single = curX 'x2表示当前x坐标
        If needPrint Then
            For i = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    x2 = x2 + fields(i).width
                    Continue For
                End If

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

                '文本输出矩形
                rect.X = x2 : rect.Y = curY
                rect.Width = fields(i).width
                rect.Height = fields(i).actualHeight

                gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                x2 = x2 + fields(i).width

            Next
        End If
        curY = curY + actualHeight
        '绘制边
        If needPrint Then
            ' The bottom rule starts right of the group cell, so the group cell stays unbroken;
            ' under column 0 it is drawn only after the group's last child.
            x2 = curX + fields(0).width + cptNameLen
            gdi.DrawLine(Pens.Black, x2, curY, margin.Right, curY)
            If itemIdx(curItem.Level) = curItem.Parent.Items.Count - 1 Then
                gdi.DrawLine(Pens.Black, curX, curY, curX + fields(0).width, curY)

            End If
        End If
        curY += 1

        Return True
    End Function

    ''' <summary>
    ''' Exports nothing when isStudy returns True. The export walks the tree in the same order as
    ''' PrintData's level-3 loop, writing one row per item from row 3. Level-3 items create no row;
    ''' their label goes into column 1 of their first child row and is merged down over all their
    ''' children.
    ''' </summary>
    Private Sub ExpExcel(ByVal sender As Object, ByVal e As EventArgs)
        '导出EXECL文件
        If isStudy() Then

            Return
        End If

        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "计算式(*.xls)|*.xls"
        saveFileDialog1.DefaultExt = "xls"
        saveFileDialog1.Title = ("导出Excel")
        '默认文件名
        saveFileDialog1.FileName = "分部清单工程量计算式"
        If saveFileDialog1.ShowDialog = DialogResult.Cancel Then Exit Sub

        Dim curFile As String = saveFileDialog1.FileName

        Dim hssfworkbook As HSSFWorkbook = New HSSFWorkbook

        curSheet = hssfworkbook.CreateSheet("列表1")
        ' Number for the next overflow sheet's name; the first sheet is number 1.
        Dim fileInt As Integer = 2
        Call ExcelHeadM(hssfworkbook, curSheet, "分部清单工程量计算式")

        If Not SetStyle(hssfworkbook) Then
            Exit Sub
        End If

        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim row2 As HSSFRow = Nothing

        Dim startrow As Integer = 0
        Dim curRow As Integer = 3

        Dim finished As Boolean = False

        Dim childrencount As Integer = 0
        Dim childrennum As Integer = 0
        Dim isfirst As Boolean = False

        ' Columns 1 and 2 of header row 2 are merged to match the per-row merges below, where the
        ' name column spans two cells.
        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(2, 2, 1, 2))
        While True
            If curItem.Level <= level Then
                ' A level-3 item creates no row, and the check below likewise leaves curRow
                ' unchanged for it.
                If (curItem.Level <> 3) Then
                    row2 = curSheet.CreateRow(curRow)
                End If

                Select Case curItem.Level
                    Case 0
                        Call ExpLevel0(row2)
                        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(curRow, curRow, 1, 2))
                    Case 1
                        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(curRow, curRow, 1, 2))
                        Call ExpLevel1(row2)
                        ' The row height comes from the tallest multi-line cell that maxrow
                        ' recorded while ExpLevel1 filled the row.
                        row2.HeightInPoints = maxrownum
                        maxrownum = 0

                    Case 2
                        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(curRow, curRow, 1, 2))
                        Call ExpLevel2(row2)


                    Case 3
                        levetwostr = "【" & curItem.SubItems(1).Text & "】" & curItem.SubItems(3).Text
                        isfirst = True
                        childrencount = 0
                        childrennum = curItem.Items.Count - 1

                    Case 4
                        '从起始行与最后一行的序号和
                        If isfirst Then
                            startrow = curRow

                            isfirst = False
                        End If
                        Call ExpLevel4(row2)
                        row2.HeightInPoints = maxh
                        maxh = 0
                        ' childrennum is the child count minus 1 and childrencount counts the
                        ' children already written, so equality means this is the last child. With
                        ' 3 children, the third has childrencount 2, which gives a merge of rows
                        ' startrow to startrow+2 in column 1; with a single child the label is
                        ' written but nothing is merged.
                        If childrencount >= childrennum Then


                            Dim reg As New NPOI.SS.Util.CellRangeAddress(startrow, startrow + childrennum, 1, 1)
                            Dim Cell1 As NPOI.SS.UserModel.ICell = curSheet.GetRow(startrow).GetCell(1)
                            Cell1.SetCellValue(levetwostr)
                            If childrennum > 0 Then curSheet.AddMergedRegion(reg)  ' NPOI 2 takes no merge of a single cell
                        End If
                        childrencount = childrencount + 1
                    Case Else
                        Call ExpLevel0(row2)
                End Select
                If (curItem.Level <> 3) Then
                    curRow = curRow + 1
                End If
            End If
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim pitem As TreeListViewItem = curItem.Parent
                While True
                    If curItem.Level = 0 Then
                        '最父一层
                        If itemIdx(0) = data.Items.Count - 1 Then
                            finished = True
                            Exit While
                        End If
                        itemIdx(0) = itemIdx(0) + 1
                        curItem = data.Items(itemIdx(0))

                        Exit While
                    Else
                        If itemIdx(curItem.Level) = pitem.Items.Count - 1 Then
                            curItem = pitem
                            pitem = curItem.Parent
                        Else
                            itemIdx(curItem.Level) = itemIdx(curItem.Level) + 1
                            curItem = pitem.Items(itemIdx(curItem.Level))

                            Exit While
                        End If
                    End If
                End While
            End If
            '跳转页
            If finished Then
                Exit While
            End If
            ' After row index 65535 a new sheet is started with ExcelHead, and rows resume at 3.
            If curRow > 65535 Then
                curSheet = hssfworkbook.CreateSheet("列表" & fileInt)
                Call ExcelHead(hssfworkbook, curSheet, "分部清单工程量计算式")
                fileInt = fileInt + 1
                curRow = 3
            End If
        End While

        Dim fs As System.IO.FileStream
        Try
            fs = New System.IO.FileStream(curFile, IO.FileMode.Create)
            hssfworkbook.Write(fs)
            fs.Close()
            fs.Dispose()
            fs = Nothing
        Catch ex As System.IO.IOException
            If fs IsNot Nothing Then fs.Close()
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try
        '释放Excel资源
        hssfworkbook.Dispose()
        hssfworkbook = Nothing
        curSheet = Nothing
        MsgBox("导出报表成功")
    End Sub
    ''' <summary>
    ''' Candidate height is the row's current height times the cell's line count; a row at 15 points
    ''' with 3 lines gives 45. Only the largest candidate is kept in maxrownum.
    ''' </summary>
    Public Sub maxrow(ByRef cellrow As Integer, ByVal row As NPOI.HSSF.UserModel.HSSFRow)
        Dim newH As Single = (row.HeightInPoints * cellrow)
        If maxrownum < newH Then
            maxrownum = (newH)
        End If


    End Sub
    '0级表头的生成
    Private Sub ExpLevel0(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim curCell As NPOI.HSSF.UserModel.HSSFCell
        ' Cells 0 and 1 take sub-items 0 and 1, and each cell j from 2 takes sub-item j-1, so
        ' sub-item 1 appears in both cell 1 and cell 2, which the caller merges. Cells after Count
        ' are padded empty up to cell 5; with 5 sub-items, cells 0 to 5 are all filled and no
        ' padding runs.
        For j = 0 To (curItem.SubItems.Count)
            If j = 1 Or j = 0 Then
                curCell = row.CreateCell(j)
                curCell.SetCellValue(curItem.SubItems(j).Text)
            Else
                curCell = row.CreateCell(j)
                curCell.SetCellValue(curItem.SubItems(j - 1).Text)
            End If
            '单元格输出并设置样式
            Select Case j
                Case 0, 2
                    curCell.CellStyle = style1
                Case 1, 4
                    curCell.CellStyle = style2
                Case 3
                    curCell.CellStyle = style3
            End Select

        Next
        If curItem.SubItems.Count < 6 Then
            For k As Integer = curItem.SubItems.Count + 1 To 5
                curCell = row.CreateCell(k)
                curCell.SetCellValue("")
                curCell.CellStyle = style1
            Next
        End If
    End Sub
    '1级表头的生成
    Private Sub ExpLevel1(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim curCell As NPOI.HSSF.UserModel.HSSFCell
        Dim rowh As Integer
        For j = 0 To (curItem.SubItems.Count)
            If j = 1 Or j = 0 Then
                curCell = row.CreateCell(j)
                curCell.SetCellValue(curItem.SubItems(j).Text)
                If curItem.SubItems(j).Text <> "" Then
                    ' The line count is the number of pieces left after splitting the text on
                    ' carriage returns.
                    rowh = curItem.SubItems(j).Text.Split(vbCr).Length
                    Call maxrow(rowh, row)
                End If
            Else
                curCell = row.CreateCell(j)
                curCell.SetCellValue(curItem.SubItems(j - 1).Text)
                If curItem.SubItems(j - 1).Text <> "" Then
                    rowh = curItem.SubItems(j - 1).Text.Split(vbCr).Length
                    Call maxrow(rowh, row)
                End If
            End If
            '单元格输出并设置样式
            Select Case j
                Case 1, 2, 5
                    curCell.CellStyle = style4
                Case 0, 3
                    curCell.CellStyle = style5
                Case 4
                    curCell.CellStyle = style6
            End Select

        Next
        If curItem.SubItems.Count < 6 Then
            For k As Integer = curItem.SubItems.Count + 1 To 5
                curCell = row.CreateCell(k)
                curCell.SetCellValue("")
                curCell.CellStyle = style1
            Next
        End If
    End Sub
    '2级表头的生成
    Private Sub ExpLevel2(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim curCell As NPOI.HSSF.UserModel.HSSFCell
        For j = 0 To (curItem.SubItems.Count)
            If j = 1 Or j = 0 Then
                curCell = row.CreateCell(j)
                curCell.SetCellValue(curItem.SubItems(j).Text)
            Else
                curCell = row.CreateCell(j)
                curCell.SetCellValue(curItem.SubItems(j - 1).Text)
            End If
            '单元格输出并设置样式
            Select Case j
                Case 1, 2, 5
                    curCell.CellStyle = style2
                Case 0, 3
                    curCell.CellStyle = style1
                Case 4
                    curCell.CellStyle = style3
            End Select

        Next
        If curItem.SubItems.Count < 6 Then
            For k As Integer = curItem.SubItems.Count + 1 To 5
                curCell = row.CreateCell(k)
                curCell.SetCellValue("")
                curCell.CellStyle = style1
            Next
        End If
    End Sub
    '3级表头的生成
    Private Sub ExpLevel3(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        Dim curCell As NPOI.HSSF.UserModel.HSSFCell
        For j = 0 To (curItem.SubItems.Count - 1)

            curCell = row.CreateCell(j)
            curCell.SetCellValue(curItem.SubItems(j).Text)
            Select Case j
                Case 4
                    curCell.CellStyle = style2
                Case 0, 1, 2
                    curCell.CellStyle = style1
                Case 3
                    curCell.CellStyle = style3


            End Select


        Next
        If curItem.SubItems.Count < 5 Then
            For k As Integer = curItem.SubItems.Count To 4
                curCell = row.CreateCell(k)
                curCell.SetCellValue("")
                curCell.CellStyle = style1
            Next
        End If
    End Sub


    '4级表头的生成
    Private Sub ExpLevel4(ByRef row As NPOI.HSSF.UserModel.HSSFRow)
        ' A Graphics over the bitmap is created for each call and disposed at the end; CalcHeight
        ' measures every cell's text against it. The caller sets the row height from maxh and then
        ' resets maxh.
        grd = System.Drawing.Graphics.FromImage(b)
        Dim curCell As NPOI.HSSF.UserModel.HSSFCell

        For j = 0 To (curItem.SubItems.Count - 1)
            ' At most six cells are written. Cell 1 is left empty and only measured with the group
            ' label, because ExpExcel writes that label into the group's first row; each cell j
            ' from 2 takes sub-item j-1.
            If j < 6 Then
                If j = 0 Then
                    curCell = row.CreateCell(j)
                    curCell.SetCellValue(curItem.SubItems(j).Text)
                    Call CalcHeight(grd, j, curItem.SubItems(j).Text, 0)
                Else
                    If j = 1 Then

                        curCell = row.CreateCell(j)
                        curCell.SetCellValue("")
                        Call CalcHeight(grd, j, levetwostr, 0)
                    Else
                        curCell = row.CreateCell(j)
                        curCell.SetCellValue(curItem.SubItems(j - 1).Text)
                        Call CalcHeight(grd, j - 1, curItem.SubItems(j - 1).Text, 0)
                    End If
                End If

                '单元格输出并设置样式
                Select Case j
                    Case 5
                        curCell.CellStyle = style2
                    Case 0, 1, 3
                        curCell.CellStyle = style1
                    Case 2, 4
                        curCell.CellStyle = style3

                End Select
            End If
        Next
        ' Padding starts at cell Count, since the loop above stopped at cell Count-1; with 4
        ' sub-items, cells 4 and 5 are blank.
        If curItem.SubItems.Count < 6 Then
            For k As Integer = curItem.SubItems.Count To 5
                curCell = row.CreateCell(k)
                curCell.SetCellValue("")
                curCell.CellStyle = style1
            Next
        End If
        grd.Dispose()
    End Sub

End Class
