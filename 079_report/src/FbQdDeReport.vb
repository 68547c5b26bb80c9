' Lays out a five-level tree list as a bordered printed table and as an Excel workbook, with the
' columns 序号, 项目名称/构件位置, 单位, 工程量 and 计算式子. Init attaches this class's print and export handlers,
' and Clear detaches them. On printing, BeginPrint resets the cursor to the first top-level item,
' and each PrintPage walks the items in PrintData, which calls a drawing routine per level until a
' row no longer fits. Level-3 items get no row of their own: their name is held and drawn later as
' one tall cell beside their level-4 rows, closed at the group's end or at the page break.
' ExpExcel walks the same tree depth first, using itemIdx as the per-level position, and writes
' one styled row per item with merged cells.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util


''' <summary>
''' 分部清单定额工程量计算式
''' </summary>
''' <remarks></remarks>
Public Class FbQdDeReport
    Inherits ReportBaseClass


    ''' <summary>
    ''' Starts at 0 and becomes -1 after the first BeginPrint. `Not isfirst` is a bitwise Not on an
    ''' Integer: Not 0 = -1 (True) and Not -1 = 0 (False), so the margins are set only once per
    ''' instance.
    ''' </summary>
    Private isfirst As Integer = 0

    ''' <summary>
    ''' Serves only as a drawing surface for measuring text in ExpLevel4. grd is created over it and
    ''' disposed on each call.
    ''' </summary>
    Dim b As New Bitmap(200, 300)
    Dim grd As Graphics

    ''' <summary>
    ''' Sheet currently being filled by ExpExcel. It is replaced by a new sheet when the row counter
    ''' passes the .xls row limit.
    ''' </summary>
    Dim curSheet As HSSFSheet

    ''' <summary>
    ''' True when the current page is really drawn, False when it is only laid out so that pages not
    ''' in allowPages can be skipped.
    ''' </summary>
    Private needPrint As Boolean

    ''' <summary>
    ''' 初始化报表
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="docPrint"></param>
    ''' <param name="levelnum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows Function Init(ByRef data As TreeListView, _
                  ByRef docPrint As PrintDocument, _
                  ByVal levelnum As Integer) As Boolean


        ' With no top-level items, nothing is attached and False is returned. BeginPrint and
        ' ExpExcel both read data.Items(0), so they rely on this check.
        If data.Items.Count = 0 Then
            Return False
        End If

        ' The base Init runs first because the handlers below are reached through print.docPrint
        ' and print.btnExpExcel.
        MyBase.Init(data, docPrint, levelnum)

        ' Clear removes exactly these five handlers. Calling Init twice without Clear would attach
        ' each one twice, and each event would then run twice.
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel
        ' Column definitions are rebuilt on every Init, after the base class has been initialised.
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
        ' ReDim fields(4) gives five columns, indexes 0–4. Their widths sum to 40+230+40+60+357 =
        ' 727, but column 4 is recomputed in PrintPage to fill the widened margin.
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

    Protected Shadows Sub BeginPrint(ByVal sender As Object, _
                             ByVal e As PrintEventArgs)

        ' Fonts and the pen are created anew for every print job and disposed in EndPrint, so the
        ' two handlers must stay paired.
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 11, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        fbFont = New Font("宋体", 9, FontStyle.Bold)
        boldPen = New Pen(Color.Black, 1.0)

        ' Restarts the traversal at the first top-level item. itemIdx records the position among
        ' siblings for each level and is advanced by the traversal code.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0


        If Not isfirst Then
            ' PrintDocument margins are in hundredths of an inch, so these values are 0.8 in at
            ' the sides and 1 in at top and bottom. Because of the isfirst test, a user's later
            ' change to the margins is not overwritten.
            print.docPrint.DefaultPageSettings.Margins.Right = 80
            print.docPrint.DefaultPageSettings.Margins.Left = 80
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            isfirst = -1

        End If

        ' Forces the first PrintPage of this job to recompute fonts' heights, column widths and
        ' the page count.
        needCalcHeight = True
        thisPage = 1

        printed = 0
    End Sub


    Protected Shadows Sub EndPrint(ByVal sender As Object, _
                           ByVal e As PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()


        boldPen.Dispose()

    End Sub

    ''' <summary>
    ''' Counts pages actually emitted in this job, for comparison with allowPages.Count. y1 is the
    ''' top of the current level-3 group on the page and is shared by PrintPage, PrintData and
    ''' PrintLevel3.
    ''' </summary>
    Dim printed As Integer = 0
    Dim y1 As Single = 0

    Protected Shadows Sub PrintPage(ByVal sender As Object, _
                            ByVal e As PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics

        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top

        Dim marginRect As RectangleF
        ' The layout is done once per job. The printable area is widened by 40 on each side: with
        ' MarginBounds.Width = 667, margin is 747 wide and column 4 gets 747 − 40 − 230 − 40 − 60
        ' = 377.
        If needCalcHeight Then
            marginRect = e.MarginBounds
            marginRect.X -= 40
            marginRect.Width += 80
            margin = marginRect
            measureSize.Height = margin.Height

            '根据边界调整最后一列宽度
            fields(4).width = margin.Width - fields(0).width - _
                                fields(1).width - fields(2).width - _
                                fields(3).width

            '计算文字高度
            iCaption = fontCaption.GetHeight(gdi)
            ' Title, head and tail heights get 2 units of padding; caption and data heights use
            ' the bare font height.
            iTitle = fontTitle.GetHeight(gdi) + 2
            iHead = fontHead.GetHeight(gdi) + 2
            iTail = fontTail.GetHeight(gdi) + 2
            iData = fontData.GetHeight(gdi)
            ' The footer position comes from the unwidened margin bounds.
            iTailY = e.MarginBounds.Bottom

            ' Runs once, after the font heights and column widths above are set, and before any
            ' page is drawn.
            Call GetAllpages(gdi, 3)
            needCalcHeight = False

        End If


' Pages that are skipped jump back here within the same PrintPage event, so one event can lay out
' several pages before it draws one.
Begin:

        '重新初始化起点和剩余空间
        curX = margin.Left
        curY = margin.Top


        ' An empty allowPages means every page is printed. Otherwise only the listed page numbers
        ' are drawn: with {3}, pages 1 and 2 are laid out invisibly and page 3 is drawn.
        needPrint = If(allowPages.Count = 0 OrElse allowPages.Contains(thisPage), _
                        True, False)

        '打印标题、表头
        If needPrint Then
            Call PrintCaption(gdi)
            Call PrintHead(gdi)
        Else
            ' When nothing is drawn, curY still advances by the same heights, so row positions and
            ' page breaks match those of a drawn page.
            curY += iCaption + iHead
        End If

        '表头和表格本身记录纵坐标值
        Dim y As Single = curY

        '打印表头标题
        If needPrint Then
            Call PrintTitle(gdi)
        Else
            ' Matches PrintTitle's net advance of 2 + (iTitle − 1) = iTitle + 1.
            curY += iTitle + 1
        End If
        'MOD    允许新一页的h2继续引用h1
        If IsNewPage Then
            ' PrintData sets IsNewPage when a level-4 group is cut by a page break. On the next
            ' page the group's name cell then restarts just below the table title.
            y1 = curY
            IsNewPage = False
        End If
        '打印表格内容,并检查是否继续打印
        'MOD    加入了续打标志
        e.HasMorePages = PrintData(e)

        '多加打印画横线尾部,防止两页连续打印中断
        If needPrint Then
            '打印表头横线
            gdi.DrawLine(boldPen, margin.Left, y, margin.Left, curY - 1)
            '右边也要画线
            gdi.DrawLine(boldPen, margin.Right, y, margin.Right, curY - 1)
            '打印表头竖线
            Dim x As Single = curX
            ' Dividers are drawn after columns 1, 2 and 3 (i = 1 to 3). The divider after column 0
            ' is skipped here because PrintTitle, the level 0/1 rows and PrintLevel3 draw it
            ' piecewise.
            For i As Integer = 0 To fields.Length - 2
                x += fields(i).width
                If i <> 0 Then
                    gdi.DrawLine(Pens.Black, x, y, x, curY - 1)
                End If
            Next

            ' The closing bottom rule is drawn only on the last page. Otherwise the table stays
            ' open at the page edge.
            If e.HasMorePages = False Then
                gdi.DrawLine(boldPen, curX, curY - 1, margin.Right, curY - 1)
            End If

        End If

        '需要换页
        thisPage += 1


        '不满足打印条件的页码,跳过
        If needPrint = False AndAlso _
            e.HasMorePages = True Then
            ' A skipped page with more data must not return, because returning would emit it as a
            ' blank page. Control loops to lay out the next page instead.
            GoTo Begin
        End If

        ' Once as many pages have been emitted as allowPages lists, the job stops even if data
        ' remains. With an empty allowPages the count is 0 and printed (at least 1) never equals
        ' it.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If


        ' The base handler is called last, after HasMorePages has been settled.
        MyBase.PrintPage(sender, e)
    End Sub

    ''' <summary>
    ''' Attached in Init, but leaves each page's settings as they are.
    ''' </summary>
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, _
                            ByVal e As QueryPageSettingsEventArgs)

    End Sub

    ''' <summary>
    ''' Draws the report caption centred across the full widened width, then moves curY below it.
    ''' </summary>
    Private Sub PrintCaption(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = CType(0, StringFormatFlags)
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("分部清单定额工程量计算式", fontCaption, Brushes.Black, rect, fmt)
        curY += iCaption
    End Sub

    ''' <summary>
    ''' Splits the header line: the project name takes the left 4/5 and the page count the right
    ''' 1/5. For a width of 747 that is 597.6 and 149.4.
    ''' </summary>
    Private Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = CType(0, StringFormatFlags)
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Dim prjName As String = ""

        ' prjName holds whatever GetPrjName leaves in it, starting from an empty string.
        Call PubJssClass.GetPrjName(prjName)

        gdi.DrawString("工程名称:" & prjName, fontHead, Brushes.Black, rect, fmt)

        rect.X = curX + rect.Width
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead
        gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", _
                       fontHead, Brushes.Black, rect, fmt)
        curY += iHead
    End Sub

    '表格表头
    Private Sub PrintTitle(ByRef gdi As Graphics)
        '画表头横线
        gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        ' Draws the top rule, the divider after column 0 and the bottom rule of the title band.
        ' The other dividers come from PrintPage, which draws them from y down to the last row.
        gdi.DrawLine(boldPen, curX + fields(0).width, curY, curX + fields(0).width, curY + iTitle)
        gdi.DrawLine(boldPen, curX, curY + iTitle, margin.Right, curY + iTitle)


        ' The 2-unit offset plus the final iTitle − 1 gives a net advance of iTitle + 1.
        curY += 2

        '逐个写每个字段名称
        Dim x As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = CType(0, StringFormatFlags)
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        For j As Integer = 0 To fields.Length - 1
            rect.X = x
            rect.Width = fields(j).width
            gdi.DrawString(fields(j).title, _
                           fontTitle, Brushes.Black, rect, fmt)
            x += fields(j).width


        Next
        curY += iTitle - 1
    End Sub

    ''' <summary>
    ''' Draws a right-aligned footer just below the margin bounds at iTailY + 2, labelled with the
    ''' current page number.
    ''' </summary>
    Private Sub PrintTail(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = iTailY + 2
        rect.Width = margin.Width
        rect.Height = iTail
        fmt.FormatFlags = CType(0, StringFormatFlags)
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("页脚" & thisPage, _
                       fontTail, Brushes.Black, rect, fmt)
    End Sub
    ''' <summary>
    ''' cptName is the current level-3 label, built as 【subitem 1】 followed by subitem 3, and drawn
    ''' beside its level-4 rows. maxrownum is the tallest height, in points, found for the current
    ''' level-1 Excel row; it is reset after use.
    ''' </summary>
    Dim cptName As String = ""
    Dim maxrownum As Integer = 0
    ''' <summary>
    ''' 打印每类项目
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrintData(ByVal e As PrintPageEventArgs) As Boolean
        ' Each PrintLevelN returns False when CalcDataHeight fails. In that case curItem is not
        ' advanced, so the same item is retried at the top of the next page.
        Dim printOver As Boolean = False

        Do
            ' Running out of items ends the traversal, and False means no more pages.
            If curItem Is Nothing Then
                Return False
            End If
            Select Case curItem.Level
                Case 0
                    printOver = PrintLevel0(e.Graphics)
                Case 1
                    printOver = PrintLevel1(e.Graphics)
                Case 2
                    printOver = PrintLevel2(e.Graphics)
                Case 3
                    ' A level-3 item draws nothing. It records y1 just above where its children
                    ' start and stores its label for PrintLevel3.
                    y1 = curY - 1
                    cptName = "【" & DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(1).Text & "】" & DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(3).Text
                Case 4


                    printOver = PrintLevel4(e.Graphics)
                    If printOver Then


                        ' After the last child of the group, the name cell is drawn over the whole
                        ' span from y1 to the bottom of this row.
                        If itemIdx(curItem.Level) = (curItem.Parent.Items.Count - 1) Then
                            '项目名称/构件位置
                            Dim y2 As Single = curY - 1
                            Dim str1 As String = ""
                            Dim str2 As String = ""
                            ' cptNameWith starts at 100 + 40 = 140 and goes through CalcHeight for
                            ' column 1. Its resulting value is compared with the group height y2 −
                            ' y1.
                            Dim xw As Single = 100
                            Dim cptNameWith As Single = xw + fields(0).width
                            Call CalcHeight(e.Graphics, 1, cptName, cptNameWith)
                            If cptNameWith > y2 - y1 Then
                                ' When the label does not fit, it is cut to its first 3 characters
                                ' plus "...】" and subitem 3. For example, 【ABCDE】x becomes
                                ' 【AB...】x.
                                str1 = cptName.Substring(0, 3)
                                str2 = str1 & "...】" & DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(3).Text
                            Else
                                str2 = cptName

                            End If


                            ' x1 is the right edge of the name cell: column 0 width plus
                            ' cptNameLen to the right of curX.
                            printOver = PrintLevel3(curX + fields(0).width + cptNameLen, y1, y2, str2, False, e.Graphics)
                        End If

                    End If

                Case Else
                    printOver = PrintLevel1(e.Graphics)
            End Select

            If Not printOver Then

                ' A level-4 group cut by the page break is closed at the page bottom with IsPage
                ' True, and the next page is flagged to restart y1.
                If curItem.Level = 4 Then
                    IsNewPage = True

                    Dim y2 As Single = curY - 1
                    ' If none of the group's rows landed on this page (y1 ≈ y2), no name cell is
                    ' drawn.
                    If Math.Abs(y1 - y2) < 1 Then
                        Return True
                    End If

                    printOver = PrintLevel3(curX + fields(0).width + cptNameLen, y1, y2, cptName, True, e.Graphics)

                End If
                Return True
            End If
            Dim thisItem As TreeListViewItem = curItem
            curItem = GetNextItem(thisItem)
        Loop
    End Function

    ''' <summary>
    ''' Set when a page break splits a level-4 group. PrintPage clears it after resetting y1 on the
    ''' next page.
    ''' </summary>
    Private IsNewPage As Boolean = False

    '逐字段输出

    '打印分项
    Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
        ' A False result tells PrintData the row does not fit this page. The height used below is
        ' actualHeight, along with each field's actualHeight.
        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        ' Items deeper than the level limit are not drawn but report success, so traversal moves
        ' past them.
        If curItem.Level > level Then
            Return True
        End If

        Dim x As Integer = curX

        If needPrint Then
            For i As Integer = 0 To fields.Length - 1
                ' A missing or empty subitem leaves its column blank but still advances x, so
                ' later columns keep their positions.
                If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count <= i OrElse DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(i).Text = "" Then
                    x += fields(i).width
                Else

                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If

                    ' Alignment per column: number and unit are centred, quantity is
                    ' right-aligned, and name and formula are left-aligned. Level-0 rows use the
                    ' bold fbFont.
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


                    gdi.DrawString(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(i).Text, fbFont, Brushes.Black, rect, fmt)

                    x += fields(i).width
                End If
            Next

        End If
        '打印列间竖线
        If needPrint Then gdi.DrawLine(Pens.Black, curX + fields(0).width, curY - 2, curX + fields(0).width, curY + actualHeight)
        '最后打印下边横线(多加打一行上，保证连续性)
        curY += actualHeight

        If needPrint Then
            '打印段尾上横线
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If

        ' The extra unit keeps the next row clear of this row's bottom rule. Every row printer
        ' advances by actualHeight + 1.
        curY += 1


        Return True
    End Function
    '打印主体
    Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
        ' Same flow as PrintLevel0, except that the whole row is first shaded with
        ' PubJssClass.bbKCol and text uses the regular data font.
        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        If curItem.Level > level Then
            Return True
        End If
        Dim x As Integer = curX

        If needPrint Then

            ' The shaded rectangle spans the sum of all five column widths, starting at curX.
            rect.X = curX
            rect.Y = curY
            rect.Width = 0
            rect.Height = actualHeight

            For i As Integer = 0 To fields.Length - 1
                rect.Width += fields(i).width
            Next

            gdi.FillRectangle(PubJssClass.bbKCol, rect)
            For i As Integer = 0 To fields.Length - 1
                If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count <= i OrElse DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(i).Text = "" Then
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


                    gdi.DrawString(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(i).width
                End If


            Next


        End If
        '打印列间竖线
        If needPrint Then gdi.DrawLine(Pens.Black, curX + fields(0).width, curY - 2, curX + fields(0).width, curY + actualHeight)


        '最后打印下边横线(多加打一行上，保证连续性)
        curY += actualHeight

        If needPrint Then
            '打印段尾上横线
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If


        curY += 1

        Return True
    End Function
    '打印子项
    Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean

        ' Like PrintLevel1 but without shading, and without its own divider after column 0.
        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        If curItem.Level > level Then
            Return True
        End If


        Dim x As Integer = curX

        If needPrint Then
            For i As Integer = 0 To fields.Length - 1
                If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count <= i OrElse DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(i).Text = "" Then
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


                    gdi.DrawString(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(i).width
                End If
            Next

        End If

        curY += actualHeight

        If needPrint Then
            '打印段尾上横线
            gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
        End If




        curY += 1

        Return True
    End Function


    ''' <summary>
    ''' Excel counterpart of cptName. It is set at each level-3 item in ExpExcel, then written into
    ''' the merged cell and measured by ExpLevel4.
    ''' </summary>
    Private levetwostr As String

    ''' <summary>
    ''' Draws a label centred in a cell from curX, fields(0).width + cptNameLen wide and spanning y1
    ''' to y2, then the divider at x1 and the rule under the cell. i is never assigned, so it stays
    ''' 0 and column 0's wrap and line-alignment settings apply.
    ''' </summary>
    Private Function PrintLevel3(ByVal x1 As Integer, ByVal y1 As Single, ByVal y2 As Single, ByVal str As String, ByVal IsPage As Boolean, ByRef gdi As Graphics) As Boolean
        If curItem.Level > level Then
            Return True
        End If
        Dim i As Integer
        Dim x As Integer = curX

        If needPrint Then
            If fields(i).AutoWrap Then
                fmt.FormatFlags = StringFormatFlags.LineLimit
            Else
                fmt.FormatFlags = StringFormatFlags.NoWrap
            End If


            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = fields(i).LineAlignment

            rect.X = x
            rect.Y = y1
            rect.Width = fields(0).width + cptNameLen
            rect.Height = y2 - y1


            gdi.DrawString(str, fontData, Brushes.Black, rect, fmt)


        End If
        '打印纵向竖线
        If needPrint Then

            ' IsPage is True when the cell is closed at a page break rather than at the end of its
            ' group.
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

    '打印计算式子
    Private Function PrintLevel4(ByRef gdi As Graphics) As Boolean
        ' Formula rows follow the same fit check and level limit as the other row printers.
        If Not CalcDataHeight(gdi) Then
            Return False
        End If

        If curItem.Level > level Then
            Return True
        End If

        Dim x As Single = curX

        If needPrint Then


            For i As Integer = 0 To fields.Length - 1
                If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count <= i OrElse DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(i).Text = "" Then
                    x += fields(i).width

                Else

                    If fields(i).AutoWrap Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If

                    ' Unlike the other levels, column 1 is right-aligned here, along with the
                    ' quantity column 3.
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


                    gdi.DrawString(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(i).Text, fontData, Brushes.Black, rect, fmt)

                    x += fields(i).width

                End If
            Next

        End If

        curY += actualHeight

        If needPrint Then
            '打印段尾上横线
            x = curX + fields(0).width + cptNameLen
            gdi.DrawLine(Pens.Black, x, curY, margin.Right, curY)


            ' Only under the group's last child is the short rule under column 0 added, closing
            ' the group's first column.
            If itemIdx(curItem.Level) = curItem.Parent.Items.Count - 1 Then
                '打印段尾下横线
                gdi.DrawLine(Pens.Black, curX, curY, curX + fields(0).width, curY)

            End If
        End If


        curY += 1


        Return True

    End Function


    ''' <summary>
    ''' 导出Excel报表
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ExpExcel(ByVal sender As Object, _
                         ByVal e As EventArgs)
        ' When isStudy reports True, nothing is exported.
        If isStudy() Then
            Exit Sub
        End If

        Dim dlg As New SaveFileDialog
        '指定用户只能输入扩展名为xls的文件名
        dlg.Filter = "计算式(*.xls)|*.xls"
        dlg.DefaultExt = "xls"

        dlg.Title = "导出Excel"
        dlg.FileName = "分部清单定额工程量计算式"
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Dim strFilePath As String = dlg.FileName '要导出的文件名

        '创建Excel工作表
        Dim hssfworkBook As New HSSFWorkbook
        ' The first sheet is "列表1". n is the number of the next sheet to create.
        curSheet = hssfworkBook.CreateSheet("列表1")
        '表头
        Dim n As Integer = 2
        '表头标题
        Call ExcelHeadM(hssfworkBook, curSheet, "分部清单定额工程量计算式")
        ' If the styles cannot be prepared, the export stops before any rows or file are written.
        If Not SetStyle(hssfworkBook) Then
            Exit Sub
        End If

        ' Reuses the same cursor fields as printing, so an export resets curItem and itemIdx.
        ' BeginPrint restarts them for each print job anyway.
        curItem = data.Items(0)

        itemIdx(curItem.Level) = 0

        ' Data starts at row 3. Columns 1–2 of row 2 are merged like those of every data row.
        Dim xxcellrow As Integer = 3
        Dim jj As Boolean = False
        Dim CellNum As Integer = 0
        Dim level3cellrow1 As Integer = 0


        Dim itemcellnum As Integer = 0
        Dim istwo As Boolean = False
        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(2, 2, 1, 2))

        Do
            ' Items deeper than the level limit produce no row but are still walked, so their
            ' siblings and later items are reached.
            If curItem.Level <= level Then
                Dim r5 As HSSFRow
                If Not curItem.Level = 3 Then
                    r5 = curSheet.CreateRow(xxcellrow)
                End If
                Select Case curItem.Level
                    '分项
                    Case 0
                        Call ExpLevel0(r5)
                        '合并单元格
                        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(xxcellrow, xxcellrow, 1, 2))
                        '单位工程
                    Case 1
                        '合并单元格
                        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(xxcellrow, xxcellrow, 1, 2))
                        Call ExpLevel1(r5)
                        ' ExpLevel1 collects the tallest measured height into maxrownum through
                        ' maxrow, and the row takes that height.
                        r5.HeightInPoints = maxrownum
                        maxrownum = 0
                    Case 2
                        curSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(xxcellrow, xxcellrow, 1, 2))
                        Call ExpLevel2(r5)
                        '项目名称/构件位置
                    Case 3
                        ' Level 3 creates no row. It saves its label, flags that its first child
                        ' starts the span, and records the child count minus one as the span
                        ' length.
                        levetwostr = "【" & DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(1).Text & "】" & DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(3).Text
                        istwo = True
                        itemcellnum = 0
                        CellNum = curItem.Items.Count - 1
                    Case 4
                        If istwo Then
                            level3cellrow1 = xxcellrow
                            istwo = False
                        End If

                        Call ExpLevel4(r5)
                        ' The height left in maxh after ExpLevel4's measurements becomes the row
                        ' height, and maxh is zeroed for the next row.
                        r5.HeightInPoints = maxh
                        maxh = 0
                        ' After the group's last child, the label goes into column 1 of the
                        ' group's first row and is merged down the group. With 3 children on rows
                        ' 10–12, CellNum = 2 and rows 10 to 12 are merged.
                        If itemcellnum >= CellNum Then
                            Dim r As New NPOI.SS.Util.CellRangeAddress(level3cellrow1, level3cellrow1 + CellNum, 1, 1)
                            Dim sells As ICell = curSheet.GetRow(level3cellrow1).GetCell(1)
                            sells.SetCellValue(levetwostr)
                            If CellNum > 0 Then curSheet.AddMergedRegion(r)  ' NPOI 2 takes no merge of a single cell
                        End If
                        itemcellnum += 1
                    Case Else
                        Call ExpLevel0(r5)

                End Select

                If Not curItem.Level = 3 Then
                    xxcellrow += 1
                End If


            End If

            ' Depth-first step: go to the first child if there is one. Otherwise move to the next
            ' sibling, climbing through parents that are exhausted. itemIdx holds the position
            ' among siblings at each level.
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListViewItem = curItem.Parent
                Do

                    If curItem.Level = 0 Then
                        ' At level 0 the siblings are data.Items. Finishing the last top-level
                        ' item sets jj, which ends the export loop.
                        If itemIdx(0) = data.Items.Count - 1 Then
                            '到头了
                            jj = True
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
            If jj Then
                Exit Do
            End If
            ' An .xls sheet holds at most 65536 rows (0–65535). Past that, a new sheet named 列表2,
            ' 列表3 and so on is started, and data resumes at row 3.
            If xxcellrow > 65535 Then
                curSheet = hssfworkBook.CreateSheet("列表" & n)
                '表头标题
                Call ExcelHead(hssfworkBook, curSheet, "分部清单定额工程量计算式")
                n = n + 1
                xxcellrow = 3
            End If
        Loop

        Dim file As FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file of the same name.
            file = New FileStream(strFilePath, FileMode.Create)
            hssfworkBook.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing

        Catch msg As IOException
            ' An IOException, typically because the file is open in another program, closes the
            ' stream and shows a message instead of the success notice.
            If file IsNot Nothing Then file.Close()

            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try
        hssfworkBook.Dispose()
        hssfworkBook = Nothing
        curSheet = Nothing
        MsgBox("导出报表成功")

    End Sub
    ''' <summary>
    ''' Multiplies the row's current height by a line count and keeps the largest product in
    ''' maxrownum. With a height of 15 points and 3 lines, 45 is stored if it exceeds the current
    ''' maximum.
    ''' </summary>
    Public Sub maxrow(ByRef cellrow As Integer, ByVal row As HSSFRow)
        Dim xxx As Single
        xxx = row.HeightInPoints * cellrow
        If maxrownum < xxx Then
            maxrownum = xxx
        End If
    End Sub

    '分项
    Private Sub ExpLevel0(ByRef row As HSSFRow)
        ' Excel columns 0 and 1 take subitems 0 and 1, and each column o ≥ 2 takes subitem o − 1.
        ' Subitem 1 therefore fills both columns 1 and 2, which the caller merges.
        Dim cell As HSSFCell

        ' The loop runs to SubItems.Count inclusive: with 5 subitems, columns 0–5 are written, and
        ' column 5 gets subitem 4.
        For o As Integer = 0 To DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count
            If o = 1 Or o = 0 Then
                cell = row.CreateCell(o)
                cell.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o).Text)

            Else
                cell = row.CreateCell(o)
                cell.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o - 1).Text)

            End If
            Select Case o
                Case 1, 4
                    cell.CellStyle = style2


                Case 0, 2

                    cell.CellStyle = style1
                Case 3

                    cell.CellStyle = style3
            End Select
        Next
        '合并这一行的单元格


        If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count < 6 Then
            ' Pads the row up to column 5 with empty styled cells. With 4 subitems only column 5
            ' is added; with 5 or more the loop does nothing.
            For i As Integer = DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next

        End If

    End Sub
    '单位工程


    Private Sub ExpLevel1(ByRef row As HSSFRow)
        Dim cell As HSSFCell

        ' Also counts the lines in each non-empty text by splitting on Chr(13), and passes the
        ' count to maxrow to size the row.
        Dim rowqty As Integer
        For o As Integer = 0 To DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count
            If o = 1 Or o = 0 Then
                cell = row.CreateCell(o)
                cell.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o).Text)
                If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o).Text <> "" Then
                    rowqty = DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o).Text.Split(Chr(13)).Length
                    maxrow(rowqty, row)
                End If


            Else
                cell = row.CreateCell(o)
                cell.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o - 1).Text)
                If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o - 1).Text <> "" Then
                    rowqty = DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o - 1).Text.Split(Chr(13)).Length
                    maxrow(rowqty, row)
                End If


            End If
            ' Level-1 rows use their own style set: style4 for columns 1, 2 and 5, style5 for
            ' columns 0 and 3, style6 for column 4.
            Select Case o
                Case 1, 2, 5
                    cell.CellStyle = style4

                Case 0, 3
                    cell.CellStyle = style5


                Case 4
                    cell.CellStyle = style6

            End Select
        Next

        '合并这一行的单元格
        If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count < 6 Then
            For i As Integer = DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub


    '打印子项
    Private Sub ExpLevel2(ByRef row As HSSFRow)
        ' Same column mapping as ExpLevel0, with its own style per column.
        Dim sheel As HSSFCell

        For o As Integer = 0 To DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count
            If o = 1 Or o = 0 Then
                sheel = row.CreateCell(o)
                sheel.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o).Text)
            Else
                sheel = row.CreateCell(o)
                sheel.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o - 1).Text)
            End If

            '给单元格加样式
            Select Case o

                Case 1, 2, 5
                    sheel.CellStyle = style2

                Case 0, 3
                    sheel.CellStyle = style1

                Case 4
                    sheel.CellStyle = style3

            End Select
        Next
        '合并这一行的单元格
        If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count < 6 Then
            For i As Integer = DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count + 1 To 5
                sheel = row.CreateCell(i)
                sheel.SetCellValue("")
                sheel.CellStyle = style1
            Next
        End If
    End Sub

    '项目名称/构件位置
    Private Sub ExpLevel3(ByRef row As HSSFRow)

        ' Writes subitem o straight into column o, without the duplicated column 1, and pads the
        ' row up to column 4.
        Dim level2cell As HSSFCell

        For o As Integer = 0 To DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count - 1

            level2cell = row.CreateCell(o)
            level2cell.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o).Text)
            Select Case o
                Case 4
                    level2cell.CellStyle = style2

                Case 0, 1, 2
                    level2cell.CellStyle = style1

                Case 3

                    level2cell.CellStyle = style3
            End Select
        Next
        '合并这一行的单元格
        If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count < 5 Then
            For i As Integer = DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count To 4
                level2cell = row.CreateCell(i)
                level2cell.SetCellValue("")
                level2cell.CellStyle = style1
            Next

        End If

    End Sub

    '计算式子
    Private Sub ExpLevel4(ByRef row As HSSFRow)
        ' A Graphics over bitmap b is used only to measure text when no printer Graphics is
        ' available.
        grd = Graphics.FromImage(b)

        Dim len As Single
        Dim abc As HSSFCell
        ' Each column's text goes through CalcHeight, with the printer's column index (o − 1 for o
        ' ≥ 2), before ExpExcel applies maxh as the row height.
        For o As Integer = 0 To DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count

            ' Only columns 0–5 are written, even when more subitems exist.
            If o < 6 Then
                If o = 0 Then
                    abc = row.CreateCell(o)
                    abc.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o).Text)
                    len = 0
                    Call CalcHeight(grd, o, DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o).Text, len)
                ElseIf o = 1 Then
                    abc = row.CreateCell(o)
                    ' Column 1 is left empty here. ExpExcel writes the level-3 label into the
                    ' group's first row once the group ends, but its height is still measured from
                    ' levetwostr.
                    abc.SetCellValue("")
                    len = 0
                    Call CalcHeight(grd, o, levetwostr, len)

                Else
                    abc = row.CreateCell(o)
                    abc.SetCellValue(DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o - 1).Text)
                    len = 0
                    Call CalcHeight(grd, o - 1, DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems(o - 1).Text, len)

                End If


                Select Case o
                    Case 5
                        abc.CellStyle = style2

                    Case 0, 1, 3
                        abc.CellStyle = style1
                    Case 2
                        abc.CellStyle = style3
                    Case 4
                        abc.CellStyle = style3
                End Select
            End If
        Next
        '合并这一行的单元
        If DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count < 6 Then
            For i As Integer = DirectCast(curItem, System.Windows.Forms.ListViewItem).SubItems.Count + 1 To 5
                abc = row.CreateCell(i)
                abc.SetCellValue("")
                abc.CellStyle = style1
            Next
        End If
        ' The measuring Graphics is disposed on every call; the bitmap b is kept for reuse.
        grd.Dispose()
    End Sub

End Class
