' Lays a tree list out as a paged, ruled price table and exports the same rows to Excel or PDF.
' Each initializer stores the layout options, calls the base Init, hooks the print document events
' and the Excel button, and Clear unhooks them. On each PrintPage the code draws the caption, head
' and column titles, then PrintData walks the tree depth-first and draws rows until one no longer
' fits. Pages outside allowPages are laid out without their rows being drawn, which keeps page
' breaks where a full print would put them. The Excel exporters reuse the same cursor, curItem and
' itemIdx, to write every visible column through NPOI, and start a new sheet once the row index
' passes 65535.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

'''总价措施项目清单计价表
Public Class SumModeReport
    Inherits ReportBaseClass
    ''' <summary>
    ''' Set for each logical page in PrintPage. When False, rows, grid lines and borders are not
    ''' drawn, but curY still advances, so the pagination matches a full print.
    ''' </summary>
    Private needPrint As Boolean


    ''' <summary>
    ''' Defaults to SUM and is overwritten by the reportMode argument of every initializer.
    ''' </summary>
    Private m_reportMode As ReportMode = ReportMode.SUM

    ''' <summary>
    ''' Returns False on an empty tree before it touches any state or subscribes any event. The
    ''' handlers are attached after MyBase.Init because they go through print. This overload leaves
    ''' m_workbookName as it is, so the Excel and PDF names fall back to the title only while that
    ''' field is empty.
    ''' </summary>
    Public Overloads Function Init(ByRef data As TreeList, ByRef docPrint As Printing.PrintDocument, ByVal levelnum As Integer, ByVal titleName As String, ByVal tlColumnCol As TreeListColumnCollection, Optional adaptiveColumnPosition As Boolean = False, Optional ByVal landScape As Boolean = False, Optional ByVal fillWidthColumnIndex As Integer = -1, Optional ByVal reportMode As ReportMode = ReportMode.SUM) As Boolean
        If data.Nodes.Count = 0 Then Return False

        m_landScape = landScape
        m_titleName = titleName
        m_fillWidthColumnIndex = fillWidthColumnIndex
        m_reportMode = reportMode

        m_tlColumnCol = tlColumnCol
        MyBase.Init(data, docPrint, levelnum)
        ' Every initializer adds these handlers again. Clear must run before a second
        ' initialization, or each event reaches the handlers twice.
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel
        SetFields(tlColumnCol, adaptiveColumnPosition)
        Return True
    End Function

    ''' <summary>
    ''' Same as the first overload with every option required, and it also stores m_workbookName.
    ''' That name becomes the default save file name, the first sheet name and the print document
    ''' name.
    ''' </summary>
    Public Overloads Function Init(ByRef data As TreeList, ByRef docPrint As Printing.PrintDocument, ByVal levelnum As Integer, ByVal titleName As String,
        ByVal workbookName As String, ByVal tlColumnCol As TreeListColumnCollection, adaptiveColumnPosition As Boolean, ByVal landScape As Boolean,
        ByVal fillWidthColumnIndex As Integer, ByVal reportMode As ReportMode) As Boolean
        If data.Nodes.Count = 0 Then Return False

        m_landScape = landScape
        m_titleName = titleName
        m_workbookName = workbookName
        m_fillWidthColumnIndex = fillWidthColumnIndex
        m_reportMode = reportMode

        m_tlColumnCol = tlColumnCol
        MyBase.Init(data, docPrint, levelnum)
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel
        SetFields(tlColumnCol, adaptiveColumnPosition)
        Return True
    End Function

    '' <summary>
    '' 复杂的标题布局
    '' </summary>
    Public Function ReportInit(ByRef data As TreeList, ByRef docPrint As Printing.PrintDocument, ByVal levelnum As Integer, ByVal titleName As String,
                               ByVal workbookName As String, ByVal tlColumnCol As TreeListColumnCollection, adaptiveColumnPosition As Boolean, ByVal landScape As Boolean,
                               ByVal fillWidthColumnIndex As Integer, ByVal reportMode As ReportMode, ByVal isComplexTitle As Boolean) As Boolean

        ' Sets m_isComplexTitle, which makes PrintPage draw the three-band header from
        ' PrintComplexTitle. It also wires the Excel button to ExpExcelData, whose data rows start
        ' at index 5 rather than 3.
        If data.Nodes.Count = 0 Then Return False

        m_landScape = landScape
        m_titleName = titleName
        m_workbookName = workbookName
        m_fillWidthColumnIndex = fillWidthColumnIndex
        m_reportMode = reportMode

        m_tlColumnCol = tlColumnCol
        m_isComplexTitle = isComplexTitle
        MyBase.Init(data, docPrint, levelnum)
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcelData
        SetFields(tlColumnCol, adaptiveColumnPosition)
        Return True
    End Function

    ''' <summary>
    ''' Both Excel handlers are removed because either initializer may have attached one. Removing a
    ''' handler that was never added does nothing in VB.
    ''' </summary>
    Public Shadows Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcelData
    End Sub

    ''' <summary>
    ''' Called once per physical sheet. It can step through several logical pages when some of them
    ''' are excluded by allowPages, and it reports through e.HasMorePages whether another sheet
    ''' follows.
    ''' </summary>
    Protected Shadows Sub PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim gdi As Graphics = e.Graphics
        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top
        margin = e.MarginBounds

        measureSize.Height = margin.Height

        SetFillColumnFieldWidth()

        ' Font line heights and the page count are measured only on the first call. GetAllpages
        ' works with these heights, and the flag stops any later page from measuring again.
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

        ' Each pass lays out one logical page from the top margin. allowPages holds page numbers
        ' as strings, and an empty list means every page is printed. For example, with allowPages
        ' = {"3"}, the two earlier pages are walked with needPrint False and the loop stops once
        ' page 3 has been drawn.
        Do
            curX = e.MarginBounds.Left
            curY = e.MarginBounds.Top
            needPrint = allowPages.Count = 0 OrElse allowPages.Contains(CStr(thisPage))
            PrintCaption(gdi)
            PrintHead(gdi)
            ' Top of the title block. The bold left and right borders run from here down to the
            ' last row.
            Dim orgY As Integer = curY
            If m_isComplexTitle = True Then
                PrintComplexTitle(gdi)
            Else
                PrintTitle(gdi)
            End If

            ' Bottom of the title block. The complex title draws its own column separators, so in
            ' that mode the inner grid lines start here instead of at orgY.
            Dim orgY2 As Integer = curY

            ' PrintData moves curItem forward as rows fit. When it returns True, the row that did
            ' not fit stays current and starts the next page.
            e.HasMorePages = PrintData(e)
            If needPrint Then
                gdi.DrawLine(boldPen, margin.Left, orgY, margin.Left, curY)
                gdi.DrawLine(boldPen, margin.Right, orgY, margin.Right, curY)

                '竖线
                Dim x As Integer = curX
                ' Draws the inner separator at the right edge of every column except the last,
                ' because the last edge is the bold right border. For example, with widths 40, 100
                ' and 60 starting at x = 50, the lines fall at x = 90 and x = 190.
                For i As Integer = 0 To fields.Length - 2
                    x += fields(i).width
                    If m_isComplexTitle = True Then
                        gdi.DrawLine(System.Drawing.Pens.Black, x, orgY2, x, curY)
                    Else
                        gdi.DrawLine(System.Drawing.Pens.Black, x, orgY, x, curY)
                    End If

                Next
                ' The closing bold bottom rule is drawn only after the final row of the whole
                ' report.
                If e.HasMorePages = False Then
                    gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
                End If
            End If
            thisPage += 1
            ' Stops on a page that was drawn, or when the data runs out. A skipped page with rows
            ' still left goes round the loop again on the same sheet.
            If needPrint OrElse Not e.HasMorePages Then Exit Do
        Loop
        ' Counts the sheets actually printed. Once that count reaches the number of allowed pages,
        ' printing ends even if rows remain. With allowPages = {"3"}, the first sheet gives
        ' printed = 1, which matches the count of one.
        printed += 1
        If printed = allowPages.Count Then
            e.HasMorePages = False
        End If
        MyBase.PrintPage(sender, e)
    End Sub

    ''' <summary>
    ''' Uses two passes. The first finds the tallest wrapped caption, never less than iTitle. The
    ''' second draws every caption with that common height so they centre on one line. For example,
    ''' with iTitle = 14 and a caption that wraps to 28, h becomes 28 and curY moves down 2 + 32 in
    ''' total.
    ''' </summary>
    Private Sub PrintTitle(ByRef gdi As System.Drawing.Graphics)
        Dim x, h As Single
        gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        curY += 2

        x = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        h = iTitle

        For i As Integer = 0 To fields.Length - 1
            rect.X = x
            rect.Width = fields(i).width

            Dim hh As Single = gdi.MeasureString(fields(i).title, fontTitle, CInt(rect.Width), fmt).Height
            h = Math.Max(h, hh)
        Next
        For i As Integer = 0 To fields.Length - 1
            rect.X = x
            rect.Width = fields(i).width
            rect.Height = h
            gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)
            x += fields(i).width
        Next

        ' Leaves 4 units under the captions, then draws the bold rule 1 below the new curY, which
        ' is where the data rows start.
        curY += (h + 4)
        gdi.DrawLine(boldPen, curX, curY + 1, margin.Right, curY + 1)
    End Sub

    ''' <summary>
    ''' Draws three header bands and needs at least nine fields, because it reads fields(0) to
    ''' fields(8). Band 0 puts one merged caption over columns 6 to 8. Band 1 names columns 0 to 5
    ''' and gives column 8 a caption of its own. Band 2 captions columns 6, 7 and 8. h carries over
    ''' from band to band and only ever grows.
    ''' </summary>
    Private Sub PrintComplexTitle(ByRef gdi As System.Drawing.Graphics)
        Dim x, h As Single
        gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        curY += 2

        x = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        ' The band height starts at the font line height. Because h never shrinks, a tall caption
        ' in an early band also makes every later band that tall.
        h = iTitle
        For block As Integer = 0 To 2
            Select Case block
                Case 0
                    Dim localFields(6) As PrintField
                    localFields(0) = New PrintField()
                    localFields(0).title = ""
                    localFields(0).width = Me.fields(0).width
                    localFields(0).AutoWrap = True
                    localFields(1) = New PrintField()
                    localFields(1).title = ""
                    localFields(1).width = Me.fields(1).width
                    localFields(1).AutoWrap = True
                    localFields(2) = New PrintField()
                    localFields(2).title = ""
                    localFields(2).width = Me.fields(2).width
                    localFields(2).AutoWrap = True
                    localFields(3) = New PrintField()
                    localFields(3).title = ""
                    localFields(3).width = Me.fields(3).width
                    localFields(3).AutoWrap = True
                    localFields(4) = New PrintField()
                    localFields(4).title = ""
                    localFields(4).width = Me.fields(4).width
                    localFields(4).AutoWrap = True
                    localFields(5) = New PrintField()
                    localFields(5).title = ""
                    localFields(5).width = Me.fields(5).width
                    localFields(5).AutoWrap = True
                    localFields(6) = New PrintField()
                    localFields(6).title = "金额"
                    ' The merged caption spans the summed widths of columns 6, 7 and 8, so its
                    ' right edge lines up with the right edge of column 8.
                    localFields(6).width = Me.fields(6).width + Me.fields(7).width + Me.fields(8).width
                    localFields(6).AutoWrap = True
                    For i As Integer = 0 To localFields.Length - 1
                        rect.X = x
                        rect.Width = localFields(i).width
                        Dim hh As Single = gdi.MeasureString(localFields(i).title, fontTitle, CInt(rect.Width), fmt).Height
                        h = Math.Max(h, hh)
                    Next
                    For q As Integer = 0 To localFields.Length - 1
                        rect.X = x
                        rect.Width = localFields(q).width
                        rect.Height = h
                        gdi.DrawString(localFields(q).title, fontTitle, Brushes.Black, rect, fmt)
                        x += localFields(q).width
                        ' Each vertical separator reaches 2 above the band top and 4 below the
                        ' caption height, which closes the gaps left by the curY offsets.
                        gdi.DrawLine(boldPen, x, curY - 2, x, curY + h + 4)
                    Next
                    curY += (h + 4)
                Case 1
                    rect.Y = curY + 2
                    x = curX

                    Dim localFields(8) As PrintField
                    localFields(0) = New PrintField()
                    localFields(0).title = "序号"
                    localFields(0).width = Me.fields(0).width
                    localFields(0).AutoWrap = True

                    localFields(1) = New PrintField()
                    localFields(1).title = "项目编码"
                    localFields(1).width = Me.fields(1).width
                    localFields(1).AutoWrap = True

                    localFields(2) = New PrintField()
                    localFields(2).title = "项目名称"
                    localFields(2).width = Me.fields(2).width
                    localFields(2).AutoWrap = True

                    localFields(3) = New PrintField()
                    localFields(3).title = "项目特征描述"
                    localFields(3).width = Me.fields(3).width
                    localFields(3).AutoWrap = True

                    localFields(4) = New PrintField()
                    localFields(4).title = "计量单位"
                    localFields(4).width = Me.fields(4).width
                    localFields(4).AutoWrap = True

                    localFields(5) = New PrintField()
                    localFields(5).title = "工程量"
                    localFields(5).width = Me.fields(5).width
                    localFields(5).AutoWrap = True

                    localFields(6) = New PrintField()
                    localFields(6).title = ""
                    localFields(6).width = Me.fields(6).width
                    localFields(6).AutoWrap = True

                    localFields(7) = New PrintField()
                    localFields(7).title = ""
                    localFields(7).width = Me.fields(7).width
                    localFields(7).AutoWrap = True

                    localFields(8) = New PrintField()
                    localFields(8).title = "其中"
                    localFields(8).width = Me.fields(8).width
                    localFields(8).AutoWrap = True

                    For i As Integer = 0 To localFields.Length - 1
                        rect.X = x
                        rect.Width = localFields(i).width

                        Dim hh As Single = gdi.MeasureString(localFields(i).title, fontTitle, CInt(rect.Width), fmt).Height
                        h = Math.Max(h, hh)
                    Next
                    For i As Integer = 0 To localFields.Length - 1
                        rect.X = x
                        rect.Width = localFields(i).width
                        rect.Height = h
                        gdi.DrawString(localFields(i).title, fontTitle, Brushes.Black, rect, fmt)
                        ' Columns 6 to 8 get a top rule in band 1, which separates them from the
                        ' merged caption above. Columns 0 to 5 get none, so their cells read as
                        ' one tall cell through all three bands.
                        If i > 5 Then
                            gdi.DrawLine(boldPen, x, curY, x + localFields(i).width, curY)
                        End If
                        x += localFields(i).width
                        gdi.DrawLine(boldPen, x, curY, x, curY + h + 4)
                    Next
                    curY += (h + 4)
                Case 2
                    Dim y As Single
                    ' Saves the top of band 1, so the captions of columns 6 and 7 can be centred
                    ' over bands 1 and 2 together. Those two columns have empty captions in band
                    ' 1.
                    y = rect.Y
                    rect.Y = curY + 2
                    x = curX
                    Dim localFields(8) As PrintField
                    localFields(0) = New PrintField()
                    localFields(0).title = ""
                    localFields(0).width = Me.fields(0).width
                    localFields(0).AutoWrap = True

                    localFields(1) = New PrintField()
                    localFields(1).title = ""
                    localFields(1).width = Me.fields(1).width
                    localFields(1).AutoWrap = True

                    localFields(2) = New PrintField()
                    localFields(2).title = ""
                    localFields(2).width = Me.fields(2).width
                    localFields(2).AutoWrap = True

                    localFields(3) = New PrintField()
                    localFields(3).title = ""
                    localFields(3).width = Me.fields(3).width
                    localFields(3).AutoWrap = True

                    localFields(4) = New PrintField()
                    localFields(4).title = ""
                    localFields(4).width = Me.fields(4).width
                    localFields(4).AutoWrap = True

                    localFields(5) = New PrintField()
                    localFields(5).title = ""
                    localFields(5).width = Me.fields(5).width
                    localFields(5).AutoWrap = True

                    localFields(6) = New PrintField()
                    localFields(6).title = "综合单价"
                    localFields(6).width = Me.fields(6).width
                    localFields(6).AutoWrap = True

                    localFields(7) = New PrintField()
                    localFields(7).title = "合价"
                    localFields(7).width = Me.fields(7).width
                    localFields(7).AutoWrap = True

                    localFields(8) = New PrintField()
                    localFields(8).title = "暂估价"
                    localFields(8).width = Me.fields(8).width
                    localFields(8).AutoWrap = True
                    For i As Integer = 0 To localFields.Length - 1
                        rect.X = x
                        rect.Width = localFields(i).width

                        Dim hh As Single = gdi.MeasureString(localFields(i).title, fontTitle, CInt(rect.Width), fmt).Height
                        h = Math.Max(h, hh)
                    Next
                    For i As Integer = 0 To localFields.Length - 1
                        rect.X = x
                        rect.Width = localFields(i).width
                        rect.Height = h

                        If i = 6 OrElse i = 7 Then
                            ' The rectangle runs from the saved band 1 top to the bottom of this
                            ' band's captions. Its height is curY - y + h.
                            Dim rect1 As System.Drawing.RectangleF = New System.Drawing.RectangleF(x, y, rect.Width, curY - y + h)
                            gdi.DrawString(localFields(i).title, fontTitle, Brushes.Black, rect1, fmt)
                        Else
                            gdi.DrawString(localFields(i).title, fontTitle, Brushes.Black, rect, fmt)
                        End If

                        ' Only column 8 gets a rule between bands 1 and 2, because it alone has a
                        ' caption in band 1.
                        If i = 8 Then
                            gdi.DrawLine(boldPen, x, curY, x + localFields(i).width, curY)
                        End If
                        x += localFields(i).width
                        gdi.DrawLine(boldPen, x, curY, x, curY + h + 4)
                    Next
                    curY += (h + 4)
            End Select
        Next


        ' The bold rule under the last band marks where the data rows begin.
        gdi.DrawLine(boldPen, curX, curY + 1, margin.Right, curY + 1)
    End Sub

    ''' <summary>
    ''' Returns True when a row did not fit and another page is needed, and False once the last node
    ''' has been handled. Level 0 rows use PrintLevel0 and every deeper level uses PrintLevel1. The
    ''' walk is pre-order. itemIdx(n) holds the index of the current level-n node within its parent,
    ''' or among the roots for level 0.
    ''' </summary>
    Private Function PrintData(e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
        Dim bret As Boolean = False

        While True
            Select Case curItem.Level
                Case 0
                    bret = PrintLevel0(e.Graphics)
                Case 1
                    bret = PrintLevel1(e.Graphics)
                Case Else
                    bret = PrintLevel1(e.Graphics)
            End Select

            If Not bret Then Return True

            ' Goes down to the first child when there is one. Otherwise it climbs past every
            ' parent whose last child has already been handled. For example, with root A whose
            ' children are A1 and A2, after A2 (itemIdx(1) = 1 = Count - 1) the cursor climbs to A
            ' and then moves to the next root, or finishes if A is the last root.
            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            Return False
                        End If
                        itemIdx(0) += 1
                        curItem = data.Items(itemIdx(0))
                        Exit Do
                    End If
                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        '已处于其父节点集合的最后一项
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        '移向下一个同级节点
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
        End While
    End Function

    ''' <summary>
    ''' Draws a level 0 row in fbFont. When CalcDataHeight reports that the row does not fit, it
    ''' returns False and the page ends with curItem unchanged. Nodes deeper than level count as
    ''' handled without drawing anything or moving curY.
    ''' </summary>
    Private Function PrintLevel0(ByRef gdi As System.Drawing.Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        '检查是否需输出
        Dim curXX As Integer = curX

        If needPrint Then
            ' The tallest measured cell sets one height for the whole row, so every cell's line
            ' alignment works inside the same box.
            Dim maxHeight As Integer = 0

            For i As Integer = 0 To fields.Length - 1
                maxHeight = Math.Max(maxHeight, fields(i).actualHeight)
            Next
            For i As Integer = 0 To fields.Length - 1
                ' A missing or empty cell still moves x by its column width, which keeps the later
                ' columns under their titles.
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    curXX += fields(i).width
                Else
                    If fields(i).AutoWrap = True Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        Case 0, 4
                            fmt.Alignment = StringAlignment.Center

                        Case 5
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 2, 3
                            fmt.Alignment = StringAlignment.Near
                    End Select
                    fmt.LineAlignment = fields(i).LineAlignment
                    fmt.Alignment = StringAlignment.Center
                    rect.X = curXX
                    ' Level 0 text sits 2 units below the row top. Level 1 rows draw at curY
                    ' itself.
                    rect.Y = curY + 2
                    rect.Width = fields(i).width
                    rect.Height = maxHeight
                    gdi.DrawString(curItem.SubItems(i).Text, fbFont, Brushes.Black, rect, fmt)
                    curXX += fields(i).width
                End If
            Next
        End If

        ' The row advances by actualHeight plus one more unit for the separator drawn at curY + 1.
        ' Later rows therefore begin below the line.
        curY += actualHeight

        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY + 1, margin.Right, curY + 1)
        End If
        curY += 1
        Return True
    End Function

    ''' <summary>
    ''' Works like PrintLevel0 but uses fontData with no top offset, and PrintData uses it for every
    ''' level from 1 down.
    ''' </summary>
    Private Function PrintLevel1(ByRef gdi As System.Drawing.Graphics) As Boolean
        If Not CalcDataHeight(gdi) Then Return False
        If curItem.Level > level Then Return True

        '检查是否需输出
        Dim curXX As Integer = curX

        If needPrint Then
            Dim maxHeight As Integer = 0

            For i As Integer = 0 To fields.Length - 1
                maxHeight = Math.Max(maxHeight, fields(i).actualHeight)
            Next
            For i As Integer = 0 To fields.Length - 1
                If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
                    curXX += fields(i).width
                Else
                    If fields(i).AutoWrap = True Then
                        fmt.FormatFlags = StringFormatFlags.LineLimit
                    Else
                        fmt.FormatFlags = StringFormatFlags.NoWrap
                    End If
                    Select Case i
                        Case 0, 3, 7, 8, 9
                            fmt.Alignment = StringAlignment.Center
                        Case 6
                            fmt.Alignment = StringAlignment.Far
                        Case 1, 2, 4, 5
                            fmt.Alignment = StringAlignment.Near
                    End Select
                    fmt.LineAlignment = fields(i).LineAlignment
                    fmt.Alignment = StringAlignment.Center
                    rect.X = curXX
                    rect.Y = curY
                    rect.Width = fields(i).width
                    rect.Height = maxHeight
                    gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
                    curXX += fields(i).width
                End If
            Next
        End If

        curY += actualHeight

        If needPrint Then
            gdi.DrawLine(Pens.Black, curX, curY + 1, margin.Right, curY + 1)
        End If
        curY += 1
        Return True
    End Function

    ''' <summary>
    ''' Button handler for the simple layout. The default file name is the workbook name, or the
    ''' title when no workbook name is set. An empty workbook name also gives the first sheet the
    ''' default name.
    ''' </summary>
    Public Sub ExpExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgSave As SaveFileDialog = New SaveFileDialog
        dlgSave.Filter = "计算式(*.xlsx)|*.xlsx"
        dlgSave.DefaultExt = "xlsx"
        dlgSave.Title = "导出Excel"
        If String.IsNullOrEmpty(m_workbookName) Then
            dlgSave.FileName = m_titleName
        Else
            dlgSave.FileName = m_workbookName
        End If
        If dlgSave.ShowDialog() = DialogResult.Cancel Then
            Return
        End If

        Dim filePath As String = dlgSave.FileName
        Dim workbook As NPOI.XSSF.UserModel.XSSFWorkbook = New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim curSheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(IIf(String.IsNullOrEmpty(m_workbookName), "列表1", m_workbookName))

        MyBase.SetAdaptiveExcelHead(workbook, curSheet, m_titleName, m_tlColumnCol, False, False, Nothing)

        ' When SetStyle reports failure, the export ends without a message and without writing the
        ' file.
        Dim styleSuccess = SetStyle(workbook)
        If styleSuccess = False Then
            Return
        End If

        ExportExcelByLevel_Sum(workbook, curSheet)

        ' FileMode.Create replaces any existing file. An IOException, such as a file held open
        ' elsewhere, shows a message and aborts. Other exceptions are not caught here.
        Try
            Dim writeStream As System.IO.FileStream = New System.IO.FileStream(filePath, IO.FileMode.Create)
            workbook.Write(writeStream)
            writeStream.Close()
            writeStream.Dispose()
            writeStream = Nothing
        Catch ex As System.IO.IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        End Try

        workbook = Nothing
        curSheet = Nothing
        MsgBox("导出报表成功", MsgBoxStyle.Information, "提示")
    End Sub

    ''' <summary>
    ''' Button handler for the complex-title layout. It writes its header with SetExcelHead and
    ''' fills the rows through ExportExcelByLevel_Sum1, which starts at row 5.
    ''' </summary>
    Public Sub ExpExcelData(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgSave As SaveFileDialog = New SaveFileDialog
        dlgSave.Filter = "计算式(*.xlsx)|*.xlsx"
        dlgSave.DefaultExt = "xlsx"
        dlgSave.Title = "导出Excel"
        If String.IsNullOrEmpty(m_workbookName) Then
            dlgSave.FileName = m_titleName
        Else
            dlgSave.FileName = m_workbookName
        End If
        If dlgSave.ShowDialog() = DialogResult.Cancel Then
            Return
        End If

        Dim filePath As String = dlgSave.FileName
        Dim workbook As NPOI.XSSF.UserModel.XSSFWorkbook = New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim curSheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(IIf(String.IsNullOrEmpty(m_workbookName), "列表1", m_workbookName))

        SetExcelHead(workbook, curSheet, m_titleName, "")

        Dim styleSuccess = SetStyle(workbook)
        If styleSuccess = False Then
            Return
        End If

        ExportExcelByLevel_Sum1(workbook, curSheet)

        Try
            Dim writeStream As System.IO.FileStream = New System.IO.FileStream(filePath, IO.FileMode.Create)
            workbook.Write(writeStream)
            writeStream.Close()
            writeStream.Dispose()
            writeStream = Nothing
        Catch ex As System.IO.IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        End Try

        workbook = Nothing
        curSheet = Nothing
        MsgBox("导出报表成功", MsgBoxStyle.Information, "提示")
    End Sub

    ''' <summary>
    ''' Resets the shared cursor curItem and itemIdx to the first root, so it must not run during a
    ''' print job that is still using that cursor. It needs at least one root node. The first
    ''' sheet's data rows start at index 3.
    ''' </summary>
    Public Sub ExportExcelByLevel_Sum(ByRef workbook As NPOI.XSSF.UserModel.XSSFWorkbook, ByRef curSheet As NPOI.XSSF.UserModel.XSSFSheet)
        Dim row As NPOI.XSSF.UserModel.XSSFRow = Nothing
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        Dim rowIndex As Integer
        rowIndex = 3

        Dim IsFinish As Boolean = False

        Dim sheetIndex As Integer = 2
        While True
            ' Writes every node down to the configured level. Deeper nodes are still walked, so
            ' their descendants are skipped too, but they produce no row.
            If curItem.Level <= level Then    '输出当前级
                '输出当前项目
                row = curSheet.CreateRow(rowIndex)
                ExpByLevel(row)
                rowIndex += 1
            End If

            If curItem.HasChildren Then
                '有子项则输出子项
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '统计到了第一级, 检查是否已到了最后一项
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            IsFinish = True
                            Exit While
                        End If

                        itemIdx(0) += 1
                        curItem = data.Items(itemIdx(0))
                        Exit While
                    End If
                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        '已处于其父节点集合的最后一项
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        '移向下一个同级节点
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If

            If IsFinish = True Then
                '所有数据已输出闭
                Return
            End If

            ' After row 65535 is filled, rowIndex becomes 65536 and the next row goes to a new
            ' sheet named with the next sheet number. That sheet gets a fresh header and its rows
            ' restart at index 3.
            If rowIndex > 65535 Then
                curSheet = workbook.CreateSheet("列表" & sheetIndex)
                MyBase.SetAdaptiveExcelHead(workbook, curSheet, m_titleName, m_tlColumnCol, False, False, Nothing)
                sheetIndex = sheetIndex + 1
                rowIndex = 3
            End If
        End While
    End Sub

    ''' <summary>
    ''' Same walk as ExportExcelByLevel_Sum. The first sheet's rows start at index 5, under the
    ''' header SetExcelHead wrote. Overflow sheets get the adaptive header and restart at index 3.
    ''' </summary>
    Public Sub ExportExcelByLevel_Sum1(ByRef workbook As NPOI.XSSF.UserModel.XSSFWorkbook, ByRef curSheet As NPOI.XSSF.UserModel.XSSFSheet)
        Dim row As NPOI.XSSF.UserModel.XSSFRow = Nothing
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        Dim rowIndex As Integer
        rowIndex = 5

        Dim IsFinish As Boolean = False

        Dim sheetIndex As Integer = 2
        While True
            If curItem.Level <= level Then    '输出当前级
                '输出当前项目
                row = curSheet.CreateRow(rowIndex)
                ExpByLevel(row)
                rowIndex += 1
            End If

            If curItem.HasChildren Then
                '有子项则输出子项
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '统计到了第一级, 检查是否已到了最后一项
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            IsFinish = True
                            Exit While
                        End If

                        itemIdx(0) += 1
                        curItem = data.Items(itemIdx(0))
                        Exit While
                    End If
                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        '已处于其父节点集合的最后一项
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        '移向下一个同级节点
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If

            If IsFinish = True Then
                '所有数据已输出闭
                Return
            End If

            If rowIndex > 65535 Then
                curSheet = workbook.CreateSheet("列表" & sheetIndex)
                MyBase.SetAdaptiveExcelHead(workbook, curSheet, m_titleName, m_tlColumnCol, False, False, Nothing)
                sheetIndex = sheetIndex + 1
                rowIndex = 3
            End If
        End While
    End Sub

    ''' <summary>
    ''' The cell column index equals the tree column index, so a hidden column leaves an empty
    ''' spreadsheet column rather than shifting the cells after it. Null text is written as an empty
    ''' string.
    ''' </summary>
    Private Sub ExpByLevel(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For j As Integer = 0 To curItem.SubItems.Count - 1
            If Not IsNeedExportColumn(j) Then
                Continue For
            End If

            cell = row.CreateCell(j)
            If curItem.SubItems(j).Text Is Nothing Then
                cell.SetCellValue("")
            Else
                cell.SetCellValue(curItem.SubItems(j).Text)
            End If
            SetCellStyle(j, cell)
        Next
    End Sub

    ''' <summary>
    ''' Exports only columns that exist in the stored collection and are visible. With no collection
    ''' stored, no column is exported.
    ''' </summary>
    Private Function IsNeedExportColumn(ByVal columnIndex As Integer) As Boolean
        If Not m_tlColumnCol Is Nothing Then
            If Not m_tlColumnCol(columnIndex) Is Nothing Then
                If m_tlColumnCol(columnIndex).Visible = True Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Compares the caption after trimming it and removing any inner spaces, so a spaced caption
    ''' still matches one of the listed names. A match gets style1. Every other case gets style2,
    ''' including a hidden column or no stored collection.
    ''' </summary>
    Private Sub SetCellStyle(ByVal columnIndex As Integer, ByRef cell As NPOI.XSSF.UserModel.XSSFCell)

        If Not m_tlColumnCol Is Nothing Then
            If Not m_tlColumnCol(columnIndex) Is Nothing Then
                If m_tlColumnCol(columnIndex).Visible = True Then
                    '序号，单位，工程量，数量，项目名称  居中
                    Dim strTitle = m_tlColumnCol(columnIndex).GetTextCaption().Trim().Replace(" ", "")
                    If Not String.IsNullOrWhiteSpace(strTitle) Then
                        If strTitle = "序号" OrElse strTitle = "单位" OrElse
                            strTitle = "工程量" OrElse strTitle = "数量" OrElse strTitle = "项目名称" Then
                            cell.CellStyle = style1
                            Return
                        End If
                    End If

                End If
            End If
        End If

        cell.CellStyle = style2
    End Sub


    ''' <summary>
    ''' Exports the given tree list directly through its own PDF export, not through this report's
    ''' page layout. The print fonts it sets stay set after the call.
    ''' </summary>
    Public Sub ExpPdf(ByVal tl As TreeList, ByVal title As String)
        Dim dlgSave As SaveFileDialog = New SaveFileDialog()
        dlgSave.Filter = "计算式(*.pdf)|*.pdf"
        dlgSave.DefaultExt = "pdf"
        dlgSave.Title = "导出pdf"
        dlgSave.FileName = m_titleName
        If (dlgSave.ShowDialog() = DialogResult.Cancel) Then Return
        Dim filePath As String = dlgSave.FileName
        Try
            tl.AppearancePrint.HeaderPanel.Font = New Font("宋体", 8.25F)
            tl.AppearancePrint.Row.Font = New Font("宋体", 8.25F)
            Dim column As DevExpress.XtraTreeList.Columns.TreeListColumn
            For Each column In tl.Columns
                ' Memo editors make the exported cells show multi-line text. They are reset to
                ' Nothing only after a successful export, which also drops any editor the column
                ' had before. When the export fails, the memo editors stay.
                column.ColumnEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
            Next

            tl.ExportToPdf(filePath)
            Dim c As DevExpress.XtraTreeList.Columns.TreeListColumn
            For Each c In tl.Columns
                c.ColumnEdit = Nothing
            Next
            MsgBox("导出pdf成功", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            MsgBox("导出失败", MsgBoxStyle.Information, "提示")
        End Try

    End Sub

    ''' <summary>
    ''' Sends the paged report to a printer whose name contains "PDF" when the current printer's
    ''' name does not. When no such printer is installed, the job goes to the current printer with
    ''' PrintToFile set. Any exception shows a generic failure message.
    ''' </summary>
    Public Sub ExportPDF()
        Try
            print.docPrint.PrinterSettings.PrintToFile = True
            If String.IsNullOrEmpty(m_workbookName) Then
                print.docPrint.DocumentName = m_titleName
            Else
                print.docPrint.DocumentName = m_workbookName
            End If
            If Not print.docPrint.PrinterSettings.PrinterName.Contains("PDF") Then
                For Each item As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                    If item.Contains("PDF") Then
                        print.docPrint.PrinterSettings.PrinterName = item
                        Exit For
                    End If
                Next
            End If
            print.docPrint.Print()
            MsgBox("导出pdf成功", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            MsgBox("导出失败", MsgBoxStyle.Information, "提示")
        End Try
    End Sub
End Class
