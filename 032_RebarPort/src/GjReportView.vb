' Builds a printable and Excel-exportable rebar report from a DevExpress grid view. Init first
' flattens the grid into a new DataTable: group rows become header rows with id -1, and data rows
' are copied column by column. It then hooks the print document's events. BeginPrint sets up
' fonts, margins and counters. The first PrintPage call makes a dry pass that counts pages into
' print.pages, then each call draws rows from rowsIndex onward until one no longer fits. ExpExcel
' writes the same flattened table to an HSSF workbook, starting a new sheet every 20000 rows.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports SqlDbOperating
Imports System.IO
Imports RebarEngine

Public Class GjReportView : Inherits ReportBaseClass

    ''' <summary>
    ''' Set after the first BeginPrint so the A4 paper and 75/100 margins are applied only once;
    ''' later print runs keep whatever page settings are current.
    ''' </summary>
    Dim isFirst As Boolean = False '定义是否第一次打印，设置页面边距
    Dim needPrint As Boolean
    Dim b As Bitmap = New Bitmap(200, 300) '新建200*300的bmp对象
    Dim grd As Graphics
    Private curSheet As HSSFSheet
    Dim maxrownum As Integer = 0
    ''' <summary>
    ''' Counts the physical pages emitted by PrintPage in this print run; once it equals print.pages
    ''' the run is ended.
    ''' </summary>
    Dim printed As Integer = 0
    ''' <summary>
    ''' Captures curY after the title on a page flagged by IsNewPage.
    ''' </summary>
    Dim y1 As Single = 0
    Dim IsNewPage As Boolean = False
    Dim cptName As String = ""
    Dim levetwostr As String = ""
    ''' <summary>
    ''' Passed to PrintGrid as its collection argument.
    ''' </summary>
    Public HeightCol As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Base height of every printed row; GetRowLineHeight and PrintGrid add 18 per extra wrapped
    ''' line on top of it.
    ''' </summary>
    Public HeightValue As Integer = 36
    Public isJdjs As Boolean = False
    ''' <summary>
    ''' When True, children of collapsed group rows are left out of the flattened report table.
    ''' </summary>
    Public IsExpaned As Boolean = False
    Public IsLength As Boolean = False
    ''' <summary>
    ''' Must be assigned before Init, because GetNewDateTable reads its rows, groups and expansion
    ''' state.
    ''' </summary>
    Public GridViewTable As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Keys are row handles already copied into the report table, so a handle reached both by
    ''' recursion and by the visible-row loop is added once.
    ''' </summary>
    Public col As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' 初始化函数，由调用者在调用本类时首先调用此函数
    ''' </summary>
    ''' <param name="data">数据源（DataTable）</param>
    ''' <param name="docPrint">页面模板</param>
    ''' <returns>如果初始化成功，返回true，否则返回false</returns>
    ''' <remarks>返回false时必须停止执行。</remarks>
    Public Shadows Function Init(ByRef data As DataTable, ByRef docPrint As System.Drawing.Printing.PrintDocument, levelnum As Integer) As Boolean
        ' GetNewDateTable runs before the base Init so the base class receives the flattened
        ' table, not the caller's DataTable.
        Me.data = data
        Me.GetNewDateTable()
        MyBase.Init(data, docPrint, levelnum)
        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler print.btnExpExcel.Click, AddressOf ExpExcel
        ' 150 equals the two 75-unit side margins set in BeginPrint, and 80 equals the widening
        ' applied to margin in PrintPage. For an 827-wide A4 sheet the fields therefore share 757
        ' units.
        Dim w As Double = print.docPrint.DefaultPageSettings.PaperSize.Width - 150 + 80
        SetFields(w)
        Return True
    End Function
    ''' <summary>
    ''' 获得分组的子节点数据
    ''' </summary>
    ''' <param name="rowIndex"></param>
    ''' <remarks></remarks>
    Public Sub GetChildRowData(ByRef dt As DataTable, ByVal rowIndex As Integer, ByVal sys_rebar_graphy_nameDic As Dictionary(Of String, List(Of DataRow)), ByVal sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)))


        ' The guard must come before the row is built; otherwise a child added by its group's
        ' recursion would be added again when the visible-row loop reaches it.
        If col.Contains(rowIndex.ToString) Then
            Exit Sub
        End If
        col.Add(rowIndex.ToString, rowIndex.ToString)

        Dim newRow As DataRow = dt.NewRow
        Dim IsGroup As Boolean = GridViewTable.IsGroupRow(rowIndex)
        Dim HasMainNumber As Boolean = False
        For i As Integer = 0 To GridViewTable.Columns.Count - 1
            If GridViewTable.Columns(i).FieldName.ToUpper = "MAINNUMBER" Then
                HasMainNumber = True
                Exit For
            End If
        Next
        ' Data rows copy only the listed columns; the Floor/Total columns created in
        ' GetNewDateTable stay empty.
        If IsGroup = False Then
            Dim dr As DataRow = GridViewTable.GetDataRow(rowIndex)
            newRow("id") = dr("id")
            newRow("g_i") = dr("g_i")
            newRow("rebarname") = dr("rebarname")
            newRow("projectName") = dr("projectName")
            newRow("rebarpicture") = dr("rebarpicture")
            newRow("rebarname_graphy") = dr("rebarname_graphy")
            newRow("rebarkind") = dr("rebarkind")
            newRow("unitengineername") = dr("unitengineername")
            newRow("singlenumber") = dr("singlenumber")
            newRow("cellnumber") = dr("cellnumber")
            newRow("shortrebarname") = dr("shortrebarname")
            newRow("steelgrade") = dr("steelgrade")
            newRow("rebarsinglelengthsum") = dr("rebarsinglelengthsum")
            newRow("rebarNumberPerCell") = dr("rebarNumberPerCell")
            newRow("barWidth") = dr("barWidth")
            newRow("rohcountedwidth") = dr("rohcountedwidth")
            newRow("rohcountedheight") = dr("rohcountedheight")
            newRow("rebarheight") = dr("rebarheight")
            newRow("remark") = dr("remark")
            newRow("rowindex") = dr("rowindex")
            newRow("lessindex") = dr("lessindex")
            newRow("CustomCorrectData") = dr("CustomCorrectData")
            newRow("GroupByStr") = dr("GroupByStr")
            newRow("realNumberPerCell") = dr("realNumberPerCell")
            newRow("customposition") = dr("customposition")
            dt.Rows.Add(newRow)
        Else
            ' Column 0 is "id"; the value -1 marks a group header, which PrintGrid,
            ' GetRowLineHeight and ExpLeveData all detect with id < 0.
            newRow(0) = -1
            newRow("rebarname") = Me.GridViewTable.GetGroupRowValue(rowIndex)

            Me.ReportViewHelper.SetRowAllColumnMerge(newRow, CStr(Me.GridViewTable.GetGroupRowValue(rowIndex)))
            dt.Rows.Add(newRow)
            ' The group header is already added at this point, so a collapsed group still appears
            ' as a header row with no children under it.
            If IsExpaned Then
                If Me.GridViewTable.GetRowExpanded(rowIndex) = False Then Exit Sub
            End If
            Dim argi As Integer = Me.GridViewTable.GetChildRowCount(rowIndex)
            ' Recursion walks nested groups depth-first, so rows keep the grid's tree order: each
            ' header comes before its own children.
            For index As Integer = 0 To argi - 1
                Dim childRowIndex As Integer = Me.GridViewTable.GetChildRowHandle(rowIndex, index)
                GetChildRowData(dt, childRowIndex, sys_rebar_graphy_nameDic, sys_rebar_graphyDic)
            Next
        End If
    End Sub
    Public Sub GetNewDateTable()
        ' Reset so a rebuild starts with no row handles marked as copied.
        col = New Microsoft.VisualBasic.Collection
        Dim dt As New DataTable
        dt.Columns.Add("id", GetType(Integer))
        dt.Columns.Add("g_i", GetType(Integer))
        dt.Columns.Add("GroupByStr", GetType(String))  '分组依据
        dt.Columns.Add("projectName", GetType(String))
        dt.Columns.Add("rebarpicture", GetType(Byte())) '钢筋图号
        dt.Columns.Add("rebarname_graphy", GetType(String))  '钢筋图型
        dt.Columns.Add("rebarkind", GetType(Integer))  '类型
        dt.Columns.Add("unitengineername", GetType(String))  '单元号
        dt.Columns.Add("singlenumber", GetType(Double))  '单根数量
        dt.Columns.Add("cellnumber", GetType(String))  '构件数量
        dt.Columns.Add("shortrebarname", GetType(String)) '钢筋名称缩写
        dt.Columns.Add("steelgrade", GetType(String))   '钢筋级别
        dt.Columns.Add("rebarsinglelengthsum", GetType(Double))  '单根下料长度
        dt.Columns.Add("rebarNumberPerCell", GetType(Integer))  '单构件内钢筋数量
        dt.Columns.Add("barWidth", GetType(String))  '钢筋直径
        dt.Columns.Add("rohcountedwidth", GetType(Integer))  '宽（mm)
        dt.Columns.Add("rohcountedheight", GetType(Integer))  '高
        dt.Columns.Add("rebarheight", GetType(Integer))  '保护层
        dt.Columns.Add("remark", GetType(String))   '备注
        dt.Columns.Add("rebarname", GetType(String)) '钢筋名称
        dt.Columns.Add("rowindex", GetType(String))  '行号
        dt.Columns.Add("lessindex", GetType(Integer))  '行号
        dt.Columns.Add("CustomCorrectData", GetType(String))  '自定义修正值
        dt.Columns.Add("realNumberPerCell", GetType(String))
        dt.Columns.Add("customposition", GetType(String))
        dt.Columns.Add("FloorNumberPerCell", GetType(String))
        dt.Columns.Add("TotalFloorNumberPerCell", GetType(String))
        dt.Columns.Add("TotalRealNumberPerCell", GetType(String))
        ' The helper is created with the new table and the grid; GetChildRowData relies on it to
        ' mark group rows as merged across all columns.
        Me.ReportViewHelper = New ReportViewHelper(dt, Me.GridViewTable)
        Dim sys_rebar_graphy_nameDic As New Dictionary(Of String, List(Of DataRow))
        Dim sys_rebar_graphyDic As New Dictionary(Of String, List(Of DataRow))

        DrawBitmapClass.GetRebarGraphy(sys_rebar_graphy_nameDic, sys_rebar_graphyDic)
        ' Walks visible handles in display order; GetChildRowData skips handles already added
        ' through a parent group's recursion.
        For i As Integer = 0 To Me.GridViewTable.RowCount - 1
            Dim rowIndex As Integer = Me.GridViewTable.GetVisibleRowHandle(i)
            GetChildRowData(dt, rowIndex, sys_rebar_graphy_nameDic, sys_rebar_graphyDic)
        Next
        ' Replaces the table given to Init; printing and export both read this flattened copy.
        data = dt
    End Sub
    ''' <summary>
    ''' 清除函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Sub Clear()
        ' Detaches exactly the handlers Init attached, so calling Init again after Clear does not
        ' make each event fire twice.
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
    End Sub
    ''' <summary>
    ''' BeginPrint事件处理函数，主要用于字体、画笔的初始化
    ''' </summary>
    ''' <remarks></remarks>
    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)

        ' Fonts and the pen are created here for each print run because EndPrint disposes them.
        fontCaption = New Font("宋体", 18, FontStyle.Bold)
        fontTitle = New Font("宋体", 10, FontStyle.Bold)
        fontHead = New Font("宋体", 9)
        fontTail = New Font("宋体", 9)
        fontData = New Font("宋体", 9)
        boldPen = New Pen(Color.Black, 1)
        '没有分页
        For i As Integer = 0 To itemIdx.Length - 1
            itemIdx(i) = 0
        Next
        ' Paper and margins are forced to A4 only on the first run; fields were sized in Init from
        ' the paper width known at that time.
        If Not isFirst Then
            print.docPrint.DefaultPageSettings.Margins.Right = 75
            print.docPrint.DefaultPageSettings.Margins.Left = 75
            print.docPrint.DefaultPageSettings.Margins.Top = 100
            print.docPrint.DefaultPageSettings.Margins.Bottom = 100
            print.docPrint.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 827, 1169)
            isFirst = True
        End If
        ' Makes the next PrintPage call recount pages from scratch and restart page numbering and
        ' the printed counter.
        needCalcHeight = True
        thisPage = 1
        printed = 0
    End Sub

    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Me.curX = e.MarginBounds.Left
        Me.curY = e.MarginBounds.Top
        '获得页数
        If needCalcHeight Then
            needPrint = True
            print.pages = 0
            Dim RectH As RectangleF = e.MarginBounds
            ' The layout area is 40 units wider on each side than the margin bounds, matching the
            ' +80 used to size the fields in Init.
            RectH.X -= 40
            RectH.Width += 80
            margin = RectH
            measureSize.Height = margin.Height
            iCaption = fontCaption.GetHeight(g)
            iTitle = fontTitle.GetHeight(g) + 2
            iHead = fontHead.GetHeight(g) + 2
            iTail = fontTail.GetHeight(g) + 2
            iData = fontData.GetHeight(g)
            ' Rows whose bottom would pass this margin bottom are pushed to the next page.
            iTailY = e.MarginBounds.Bottom

            rowsIndex = 0
            Do
                curX = margin.Left
                curY = margin.Top
                PrintCaption(g, False)
                PrintHead(g, False)
                Dim t As Single = curY
                PrintTitle(g, False)
                If IsNewPage Then
                    y1 = curY
                    IsNewPage = False
                End If
                ' In counting mode PrintData adds one to print.pages for each page it fills and
                ' for the final partial page.
                e.HasMorePages = Me.PrintData(e, False)
                ' The counting loop ends only when PrintData reports that no rows remain,
                ' or when there are no rows.
                If (Not e.HasMorePages) OrElse data.Rows.Count = 0 Then
                    Exit Do
                End If
            Loop
            ' The dry pass advanced rowsIndex, so it is reset and the page surface is cleared
            ' before real drawing begins.
            rowsIndex = 0
            needCalcHeight = False
            needPrint = False
            e.Graphics.Clear(Color.White)
        End If
        Do
            curX = margin.Left
            curY = margin.Top
            ' With an allowPages list, pages not on it are laid out without being drawn. The loop
            ' then runs again on the same Graphics until an allowed page is reached or the rows
            ' run out.
            needPrint = (allowPages.Count = 0) OrElse allowPages.Contains(CStr(thisPage))
            PrintCaption(g, True)
            PrintHead(g, True)
            Dim t As Single = curY
            PrintTitle(g, True)
            If IsNewPage Then
                y1 = curY
                IsNewPage = False
            End If
            '打印行数
            e.HasMorePages = PrintData(e, True)
            ' The closing bottom line is drawn only under the last row of the report.
            If needPrint AndAlso Not e.HasMorePages Then
                g.DrawLine(boldPen, curX, curY - 1, margin.Right, curY - 1)
            End If
            thisPage += 1
            If (needPrint OrElse Not e.HasMorePages) Then
                Exit Do
            End If
        Loop
        printed += 1

        ' Stops the job once as many physical pages have been emitted as the dry pass counted.
        If printed = print.pages Then
            e.HasMorePages = False
        End If
        MyBase.PrintPage(sender, e)
    End Sub
    ''' <summary>
    ''' 获得所有页数
    ''' </summary>
    ''' <param name="gdi"></param>
    ''' <remarks></remarks>
    Public Sub GetAllpages(ByVal gdi As Graphics, ByVal ItemLevel As Integer)
        Dim ResetPage As Boolean = False
        allx = curX
        ally = curY
        ' Each page's first row starts below the caption, title and head, plus one unit.
        ally += iCaption + iTitle + iHead + 1
        ' idx starts at 1 because row 0 is already taken as the current item.
        Dim item As DataRow = data.Rows(0)
        Dim idx As Integer = 1
        Do While True
            If item Is Nothing Then
                print.pages += 1
                Exit Do
            End If
            '计算数据行的高度，返回值为true则已经翻页。
            ResetPage = GetDataHeight(gdi, item)
            If ResetPage Then
                item = GetNextItem(item, idx)
            Else
                ' Stepping idx back makes GetNextItem return the same row that failed. For
                ' example, if row 1 fails, idx goes from 2 to 1 and row 1 is retried on the new
                ' page.
                idx -= 1
                item = GetNextItem(item, idx)
                print.pages += 1
                allx = curX
                ally = curY
                ally += iCaption + iTitle + iHead + 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' 计算一行高度
    ''' </summary>
    ''' <param name="gdi"></param>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDataHeight(ByRef gdi As Graphics, ByVal item As DataRow) As Boolean
        actualHeight = iData
        fmt.FormatFlags = StringFormatFlags.LineLimit
        Dim i As Integer = 0
        Do While i < fields.Length
            If fields(i).AutoWrap Then
                fmt.Alignment = fields(i).Alignment
                fmt.LineAlignment = fields(i).LineAlignment
                measureSize.Width = fields(i).width
                actualSize = gdi.MeasureString(item(fields(i).className).ToString, fontData, measureSize, fmt)
                '换页判断，当计算出的高度超过页面相应位置的宽度时，返回true重新调用PrintPage函数
                If (ally + (actualSize.Height + 1)) > iTailY Then
                    '已经在最上面不必翻页
                    If (ally = (curY + iCaption + iTitle + iHead + 1)) Then
                        ally += (actualHeight + 1)
                        Return True
                    End If
                    Return False
                End If
                fields(i).actualHeight = actualSize.Height
                If actualHeight < actualSize.Height Then
                    actualHeight = actualSize.Height
                End If
            End If
            i += 1
        Loop
        ally += HeightValue
        Return True
    End Function
    ''' <summary>
    ''' Returns data.Rows(i) and then advances i, or Nothing once i reaches the row count; the Item
    ''' argument is not read.
    ''' </summary>
    Public Function GetNextItem(ByVal Item As DataRow, ByRef i As Integer) As DataRow
        If i < data.Rows.Count Then
            Dim row As DataRow = data.Rows(i)
            i += 1
            Return row
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' 行数据打印方法
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrintData(ByVal e As PrintPageEventArgs, ByVal b As Boolean) As Boolean
        Dim Res As Boolean = False
        '根据条数循环打印
        For i As Integer = Me.rowsIndex To data.Rows.Count - 1
            Dim dr As DataRow
            dr = data.Rows(i)
            Res = PrintGrid(e.Graphics, dr, HeightCol, b)
            If Res = False Then
                Me.rowsIndex = i
                If b = False Then print.pages += 1
                Return True
            End If
            ' Leaves rowsIndex on the last row once every row has been placed.
            If i = data.Rows.Count - 1 Then
                Me.rowsIndex = i
            End If
        Next
        If b = False Then print.pages += 1
        Return False
    End Function
    ''' <summary>
    ''' 计算行数据高度
    ''' </summary>
    ''' <param name="gdi"></param>
    ''' <param name="dr"></param>
    ''' <param name="b">true测量自动换行高度 false测量不换行文字像素</param>
    ''' <param name="col"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function CalcDataHeight(ByRef gdi As Graphics, ByVal dr As DataRow, ByRef b As Boolean, ByRef col As Microsoft.VisualBasic.Collection) As Boolean
        actualHeight = iData
        fmt.FormatFlags = StringFormatFlags.LineLimit
        For i As Integer = 0 To fields.Length - 1
            If fields(i).AutoWrap Then
                fmt.Alignment = fields(i).Alignment
                fmt.LineAlignment = fields(i).LineAlignment
                If b Then
                    measureSize.Width = 737
                Else
                    measureSize.Width = fields(i).width
                End If

                actualSize = gdi.MeasureString(dr(fields(i).className).ToString, fontData, measureSize, fmt)
                '换页判断，当计算出的高度超过页面相应位置的宽度时，返回true重新调用PrintPage函数
                If (curY + HeightValue + GetRowLineHeight(gdi, dr) + 1) > iTailY Then
                    ' At the top of a page the row is accepted even if too tall, so printing
                    ' always progresses.
                    If curY <= (margin.Top + iCaption + iHead + iTitle + 1) Then
                        actualHeight = actualSize.Height
                        Return True
                    End If
                    Return False
                End If
                fields(i).actualHeight = actualSize.Height
                If actualHeight < actualSize.Height Then
                    actualHeight = actualSize.Height
                End If
                If b = True Then Exit For
            End If

        Next
        Return True
    End Function
    ''' <summary>
    ''' Extra height for wrapped text, 18 per line beyond the base row. For a 100-wide field: text
    ''' 250 wide gives ceil(0.5) = 1 line and 18 extra. Text 180 wide gives ceil(-0.2) = 0 and a
    ''' remainder of 80, below 84, so no extra. Text 190 wide gives 0 plus 1 because its remainder
    ''' of 90 is at least 100 - 16, so 18 extra. The largest field wins.
    ''' </summary>
    Private Function GetRowLineHeight(ByRef gdi As Graphics, ByVal dr As DataRow) As Integer
        Dim LineHt As Integer = 0
        ' Group header rows never add extra height.
        If CInt(dr("id")) < 0 Then Return 0
        For k As Integer = 0 To fields.Length - 1
            ' Picture cells are excluded because their images are scaled to a fixed 36-unit
            ' height.
            If fields(k).className <> "rebarpicture" Then
                Dim sizef As SizeF = gdi.MeasureString(dr(fields(k).className).ToString, fontData)
                Dim MyRowCount As Integer = CInt(Math.Ceiling(sizef.Width / fields(k).width - 2))
                Dim cooi As Double = Math.Ceiling(sizef.Width Mod fields(k).width)
                If cooi >= fields(k).width - 16 Then MyRowCount += 1
                If LineHt < MyRowCount * 18 AndAlso MyRowCount > 0 Then LineHt = MyRowCount * 18
            End If
        Next
        Return LineHt
    End Function
    ''' <summary>
    ''' Lays out one row at curY and advances curY by HeightValue plus the wrapped-line extra plus
    ''' 1. It draws only when b is True. It returns False without moving curY when CalcDataHeight
    ''' says the row needs the next page.
    ''' </summary>
    Private Function PrintGrid(ByRef gdi As Graphics, ByVal dr As DataRow, ByVal col As Microsoft.VisualBasic.Collection, ByVal b As Boolean) As Boolean
        If Not CalcDataHeight(gdi, dr, True, col) Then Return False
        If data Is Nothing Then Return True
        Dim tempx As Single = Me.curX
        Dim LineHt As Integer = 0
        Dim k As Integer = 0
        ' When the page is being skipped, cell layout is bypassed, and the extra height comes from
        ' GetRowLineHeight instead (see below), so curY advances by the same amount either way.
        If needPrint Then
            Me.rect.X = Me.curX
            Me.rect.Y = Me.curY
            Me.rect.Width = 0
            Me.rect.Height = HeightValue
            ' The background rectangle spans the sum of all field widths.
            For k = 0 To fields.Length - 1
                Me.rect.Width += fields(k).width
            Next

            If b = True Then
                gdi.FillRectangle(Brushes.White, rect)
            End If
            For k = 0 To fields.Length - 1
                '文字位置
                If fields(k).AutoWrap Then
                    fmt.FormatFlags = StringFormatFlags.LineLimit
                Else
                    fmt.FormatFlags = StringFormatFlags.NoWrap
                End If
                fmt.Alignment = StringAlignment.Center
                fmt.LineAlignment = fields(k).LineAlignment
                Me.rect.X = tempx
                Me.rect.Y = Me.curY
                ' A group header is drawn as one 700-wide, left-aligned text across the row, and
                ' the loop exits after the first field.
                If CInt(dr("id")) < 0 Then
                    Me.rect.Width = 700
                    fmt.Alignment = StringAlignment.Near
                Else
                    Me.rect.Width = fields(k).width
                End If

                Me.rect.Height = HeightValue
                If CInt(dr("id")) < 0 Then
                    If b = True Then gdi.DrawString(dr("rebarname").ToString, Me.fontData, Brushes.Black, Me.rect, Me.fmt)
                ElseIf fields(k).className = "rebarpicture" Then
                    If Not IsDBNull(dr(fields(k).className)) Then
                        Dim Mybm As Bitmap = ByteToBitmap(CType(dr(fields(k).className), Byte()))
                        Dim srcBm As Bitmap = Mybm
                        ' The stored image is rescaled to the field width and a height of 36, the
                        ' default HeightValue, then drawn at the cell's top-left corner.
                        Mybm = New Bitmap(Mybm, CInt(fields(k).width), 36)
                        srcBm.Dispose()
                        Dim pon As Point
                        pon = New Point
                        pon = New Point(CInt(tempx), CInt(Me.curY))
                        If b = True Then gdi.DrawImage(Mybm, pon)
                        Mybm.Dispose()
                    End If
                Else

                    Dim sizef As SizeF = gdi.MeasureString(dr(fields(k).className).ToString, fontData)
                    ' Same line-count rule as GetRowLineHeight. Here it also grows this cell's
                    ' text rectangle, and LineHt keeps the tallest cell so the grid lines span the
                    ' whole row.
                    Dim MyRowCount As Integer = CInt(Math.Ceiling(sizef.Width / fields(k).width - 2))
                    Dim cooi As Double = Math.Ceiling(sizef.Width Mod fields(k).width)

                    If cooi >= fields(k).width - 16 Then
                        MyRowCount += 1
                    End If
                    If LineHt < MyRowCount * 18 AndAlso MyRowCount > 0 Then
                        LineHt = MyRowCount * 18
                    End If
                    If MyRowCount > 0 Then
                        Me.rect.Height += MyRowCount * 18
                    End If
                    If b = True Then gdi.DrawString(dr(fields(k).className).ToString, Me.fontData, Brushes.Black, Me.rect, Me.fmt)
                End If
                If CInt(dr("id")) < 0 Then Exit For
                tempx += fields(k).width
            Next
        End If
        ' Outer left and right borders run from just above the row to its full height, including
        ' wrapped lines.
        If b = True Then gdi.DrawLine(Me.boldPen, Me.margin.Left, Me.curY - 1, Me.margin.Left, Me.curY + HeightValue + LineHt)
        If b = True Then gdi.DrawLine(Me.boldPen, Me.margin.Right, Me.curY - 1, Me.margin.Right, Me.curY + HeightValue + LineHt)
        If CInt(dr("id")) < 0 Then
            '类型栏不画竖向线条
        Else
            Dim colIndex As Integer = 0
            Dim CurColX As Single = Me.curX
            ' Inner column separators go after every field but the last; the last field's right
            ' edge is the margin border.
            For colIndex = 0 To fields.Length - 2
                CurColX += fields(colIndex).width
                If b = True Then gdi.DrawLine(Pens.Black, CurColX, Me.curY - 1, CurColX, Me.curY + HeightValue + LineHt - 1)
            Next
        End If
        ' Skipped pages never reach the cell loop, so the extra height is computed here to keep
        ' the vertical layout identical to a drawn page.
        If Not needPrint Then LineHt = GetRowLineHeight(gdi, dr)
        Me.curY += HeightValue + LineHt
        If needPrint Then
            '下边线
            If b = True Then gdi.DrawLine(Pens.Black, Me.curX, Me.curY, Me.margin.Right, Me.curY)
        End If
        ' The extra unit leaves room for the next row's border, which starts at curY - 1.
        Me.curY += 1
        Return True
    End Function
    ''' <summary>
    ''' Decodes image bytes such as the rebarpicture column into a Bitmap through a stream
    ''' positioned at its start.
    ''' </summary>
    Public Function ByteToBitmap(ByVal bytes As Byte()) As Bitmap
        Dim ms As New MemoryStream(bytes)
        ms.Position = 0
        Dim retBitmap As Bitmap = Image.FromStream(ms)
        Return retBitmap
    End Function
    ''' <summary>
    ''' EndPrint事件处理函数，主要用于资源的释放
    ''' </summary>
    ''' <remarks></remarks>
    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        ' Resets paging and disposes the fonts and the pen created in BeginPrint; a new print run
        ' depends on BeginPrint recreating them.
        rowsIndex = 0
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        boldPen.Dispose()
    End Sub
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub
    Public Sub ExpExcel(ByVal sender As Object, ByVal e As EventArgs)
        If isStudy() Then Exit Sub
        Dim filename As String = ""
        ' When Isfisrt is set, the user picks a file and a fresh workbook is created and written
        ' here. Otherwise the sheet is added to the existing workbook and nothing is saved by this
        ' call.
        If Isfisrt Then
            Dim sfd As New SaveFileDialog()
            sfd.Filter = ProjectName & "|*.xls"
            sfd.DefaultExt = ".xls"
            sfd.Title = "导出EXCEL"
            sfd.FileName = ProjectName
            If sfd.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            filename = sfd.FileName
            workbook = New HSSFWorkbook()
        End If
        Dim row As HSSFRow = Nothing
        ' Export stops before any sheet is created if SetStyle fails.
        If Not SetStyle(workbook) Then Exit Sub

        Dim rowindex As Integer = 0
        ExpLeveData(row, rowindex, workbook)
        If Isfisrt Then
            Try
                Using fs As New FileStream(filename, FileMode.Create)
                    workbook.Write(fs)
                End Using
                MsgBox("导出成功", MsgBoxStyle.OkOnly, "提示")
            Catch ex As IOException
                MsgBox("请将已经打开的文件关闭。", MsgBoxStyle.Information, "提示")
                Exit Sub
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Writes a header row of field titles, then one row per table row. Group headers become a
    ''' single cell merged across all columns. Picture bytes become anchored images. A new sheet
    ''' with its own header starts every 20000 data rows, and the last sheet is passed to
    ''' ExpExcelDw.
    ''' </summary>
    Private Sub ExpLeveData(ByRef row As HSSFRow, ByVal index As Integer, ByVal workbook As HSSFWorkbook)
        Dim cell As HSSFCell
        Dim iRow As Integer = 0
        Dim imgByte As Byte() = Nothing
        Dim orgsheet As HSSFSheet = Nothing
        ' The incoming index is overwritten; it counts the next sheet row, with row 0 reserved for
        ' the header.
        index = 1
        orgsheet = workbook.CreateSheet(ProjectName)
        row = orgsheet.CreateRow(0)
        row.Height = 800
        If data Is Nothing Then Exit Sub
        Dim s_title As ICellStyle = workbook.CreateCellStyle
        Dim s_head As ICellStyle = workbook.CreateCellStyle
        Dim s_head_paper As ICellStyle = workbook.CreateCellStyle
        Dim s_data As ICellStyle = workbook.CreateCellStyle

        GetCellStyle(workbook, s_title, s_head, s_head_paper, s_data)
        Dim i As Integer = 0
        Dim rowIndex As Integer = 0
        For i = 0 To fields.Length - 1
            cell = row.CreateCell(i)
            ' Width in 1/256-character units: a 100-wide field gives 30 × 180 = 5400.
            orgsheet.SetColumnWidth(i, CInt(30 * (fields(i).width + 80)))
            cell.SetCellValue(fields(i).PrentTitle)
            cell.CellStyle = s_title
        Next
        For rowIndex = 0 To data.Rows.Count - 1
            Dim divement As Integer = CInt(Math.Floor(rowIndex / 20000))
            Dim modulement As Integer = rowIndex Mod 20000
            ' At data rows 20000, 40000 and so on, a new sheet is started. For example, row 20000
            ' opens "<ProjectName>_P1_续页" with its own header, and writing resumes at sheet row 1.
            If modulement = 0 AndAlso divement > 0 Then
                index = 1
                orgsheet = workbook.CreateSheet(ProjectName & "_P" & divement & "_续页")
                row = orgsheet.CreateRow(0)
                row.Height = 800
                For i = 0 To fields.Length - 1
                    cell = row.CreateCell(i)
                    orgsheet.SetColumnWidth(i, CInt(30 * (fields(i).width + 80)))
                    cell.SetCellValue(fields(i).PrentTitle)
                    cell.CellStyle = s_head_paper
                Next
            End If

            iRow = index
            row = orgsheet.CreateRow(iRow)
            row.Height = 600
            ' Group header rows, with negative id, are merged across every field column and show
            ' the group text in the first cell.
            If data.Rows(rowIndex)("id") < 0 Then
                For i = 0 To fields.Length - 1
                    cell = row.CreateCell(i)
                    cell.CellStyle = s_head_paper
                Next
                cell = row.GetCell(0)
                cell.SetCellValue(data.Rows(rowIndex)("rebarname").ToString)
                Dim cellRangeAddress As New NPOI.SS.Util.CellRangeAddress(iRow, iRow, 0, fields.Length - 1)
                Dim region As Integer = orgsheet.AddMergedRegion(cellRangeAddress)
                index += 1
            Else
                For i = 0 To fields.Length - 1
                    '插入图片
                    If data.Rows(rowIndex)(fields(i).className) Is Nothing Then
                        cell = row.CreateCell(i)
                        cell.SetCellValue("")
                    Else
                        cell = row.CreateCell(i)
                        If fields(i).className = "rebarpicture" Then
                            ' An empty or DBNull picture leaves a styled blank cell and no image.
                            If data.Rows(rowIndex)(fields(i).className) Is Nothing OrElse data.Rows(rowIndex)(fields(i).className).ToString = "" Then
                                cell.CellStyle = s_head_paper
                                Continue For
                            End If
                            imgByte = data.Rows(rowIndex)(fields(i).className)
                            If Not imgByte Is Nothing AndAlso imgByte.Length > 0 Then
                                ' Image bytes are registered as JPEG and anchored to exactly this
                                ' cell, from (i, iRow) to (i+1, iRow+1), inset by 70 and 10.
                                Dim index2 As Integer = workbook.AddPicture(imgByte, PictureType.JPEG)
                                Dim patriarch As HSSFPatriarch = orgsheet.CreateDrawingPatriarch()
                                Dim anchor As HSSFClientAnchor = New HSSFClientAnchor(70, 10, 0, 0, i, iRow, i + 1, iRow + 1)
                                Dim pic As HSSFPicture = patriarch.CreatePicture(anchor, index2)
                                imgByte = Nothing
                            End If
                        Else
                            If data.Rows(rowIndex)(fields(i).className) Is Nothing Then
                                cell.SetCellValue("")
                            Else
                                cell.SetCellValue(data.Rows(rowIndex)(fields(i).className).ToString.ToString)
                            End If

                        End If
                    End If
                    cell.CellStyle = s_head_paper
                Next
                index += 1
            End If
        Next
        ' Receives only the last sheet created, together with the title style.
        ExpExcelDw(s_title, orgsheet)
    End Sub
End Class
