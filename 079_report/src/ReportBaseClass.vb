' Provides the shared machinery for reports drawn from a TreeListView: a paginated print preview
' and Excel sheets built with NPOI. Init binds the tree and a PrintDocument to a fresh
' PreviewForm, and the overridable event hooks leave the page drawing to subclasses. GetAllpages
' counts pages by walking every tree item in depth-first order through GetNextItem. It measures
' each row with GetDataHeight on its own cursor (allx/ally), so the drawing cursor curX/curY is
' left in place. All measuring methods share fmt, measureSize, actualSize, actualHeight and
' fields, so margin, the header heights, iTailY, fields and fontData must be set before any of
' them runs. On the Excel side, SetStyle builds six reusable cell styles, and each ExcelHead*
' variant writes the title, project and column-header rows 0 to 2 and sets up printing.
Imports NPOI.HSSF.Util
Imports NPOI.SS.Util
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports System.Windows.Forms.TreeListView
Public Class ReportBaseClass
    ''' <summary>
    ''' Created with the object and replaced in Init; PreviewPrint shows it, and GetAllpages writes
    ''' its pages count.
    ''' </summary>
    Public print As New PreviewForm '预览窗体
    ''' <summary>
    ''' Tree whose items are paginated; GetNextItem reads the top-level siblings straight from
    ''' data.Items.
    ''' </summary>
    Protected data As System.Windows.Forms.TreeListView '数据
    ''' <summary>
    ''' Only CalcHeight raises this, when it is called with Height = 0, and nothing in this class
    ''' resets it, so it keeps the largest height seen until it is set from outside.
    ''' </summary>
    Public maxh As Single = 0 '最大行高
    ''' <summary>
    ''' Drawing cursor; FirstPrint moves it, CalcDataHeight tests curY against iTailY, and
    ''' GetAllpages takes curY as the top of every page it simulates.
    ''' </summary>
    Protected curX As Single '当前x轴
    Protected curY As Single '当前y轴
    ''' <summary>
    ''' Pagination cursor kept apart from curX/curY so that counting pages does not move the real
    ''' drawing position; ally restarts at curY + iCaption + iTitle + iHead + 1 on each simulated
    ''' page.
    ''' </summary>
    Protected allx As Single '预查打印用的坐标X
    Protected ally As Single '预查打印用的坐标Y
    Public allowPages As New Collection
    Public needCalcHeight As Boolean = True '是否需要计算高度
    Public thisPage As Integer = 1 '当前打印页号
    Protected fontCaption As System.Drawing.Font '标题字体
    Protected fontTitle As System.Drawing.Font '表头字体
    Protected fontHead As System.Drawing.Font '表头字体
    Protected fontTail As System.Drawing.Font '表尾字体
    ''' <summary>
    ''' Font used to measure every wrapped data cell in CalcDataHeight and both GetDataHeight
    ''' overloads, so it must match the font the rows are drawn with or the page count drifts.
    ''' </summary>
    Protected fontData As System.Drawing.Font '数据字体
    Protected fbFont As System.Drawing.Font

    ''' <summary>
    ''' iCaption, iTitle and iHead are added together (plus 1) to give the space reserved at the top
    ''' of every page before the first data row.
    ''' </summary>
    Protected iCaption As Single '标题高度
    Protected iTitle As Single '表头高度
    Protected iHead As Single '抬头高度
    Protected iTail As Single
    ''' <summary>
    ''' Lower limit for data rows: a row whose bottom plus a 1-unit gap passes this value does not
    ''' fit on the current page.
    ''' </summary>
    Protected iTailY As Single
    Protected iData As Single '数据行高度

    ''' <summary>
    ''' Printable area; FirstPrint lays the cover page out inside it, and CalcDataHeight uses
    ''' margin.Top to tell whether a row is the first on its page.
    ''' </summary>
    Protected margin As System.Drawing.RectangleF
    Protected rect As New RectangleF
    ''' <summary>
    ''' One StringFormat is shared by every measure and draw call, so each method sets its alignment
    ''' and flags again before use rather than relying on what the last call left behind.
    ''' </summary>
    Protected fmt As New StringFormat '文本框对齐方式

    ''' <summary>
    ''' Per-column layout read by index i, matching SubItems(i): width bounds the wrapping,
    ''' Alignment/LineAlignment feed fmt, AutoWrap selects the columns that are measured, and
    ''' actualHeight receives each measured height.
    ''' </summary>
    Protected fields() As PrintField
    Protected cptNameLen As Integer = 100

    ''' <summary>
    ''' FirstPrint draws its underlines with this pen but never creates it, so it must be assigned
    ''' before FirstPrint runs.
    ''' </summary>
    Protected boldPen As Pen
    ''' <summary>
    ''' Item whose row CalcDataHeight measures; the caller sets it before each call.
    ''' </summary>
    Protected curItem As TreeListViewItem
    ''' <summary>
    ''' Only Width is set (per column) before each MeasureString call; the result lands in
    ''' actualSize.
    ''' </summary>
    Protected measureSize As New SizeF
    Protected actualSize As SizeF
    ''' <summary>
    ''' Height of the row just measured: it starts at iData and grows to the tallest wrapped cell.
    ''' </summary>
    Protected actualHeight As Single
    ''' <summary>
    ''' Holds, per tree level, the index of the current item among its siblings; GetNextItem reads
    ''' and advances it. Six slots cover levels 0 to 5, so a deeper level would index past the end.
    ''' </summary>
    Protected itemIdx() As Integer = New Integer(5) {}
    Protected allItemIdx() As Integer = New Integer(5) {}

    ''' <summary>
    ''' Filled by SetStyle: styles 1 to 3 are centre, left and right data cells, and 4 to 6 use the
    ''' same alignments with a grey fill.
    ''' </summary>
    Public style1 As HSSFCellStyle
    Public style2 As HSSFCellStyle
    Public style3 As HSSFCellStyle
    Public style4 As HSSFCellStyle
    Public style5 As HSSFCellStyle
    Public style6 As HSSFCellStyle
    ''' <summary>
    ''' Deepest tree level that takes space on a page; the measuring methods return True at once for
    ''' deeper items. Init replaces the default of 5.
    ''' </summary>
    Public level As Integer = 5
    ''' <summary>
    ''' Stores the tree and builds a new PreviewForm that points back to this report and prints
    ''' docPrint through its preview control; the result is always True.
    ''' </summary>
    Public Overridable Function Init(ByRef data As System.Windows.Forms.TreeListView, ByRef docPrint As System.Drawing.Printing.PrintDocument, ByVal levelnum As Integer) As Boolean
        Me.data = data
        print = New PreviewForm
        print.basePrint = Me
        print.docPrint = docPrint
        print.ctlPrint.Document = docPrint
        level = levelnum

        Return True
    End Function
    ''' <summary>
    ''' Empty hook that subclasses can override to drop their own report state.
    ''' </summary>
    Public Overridable Sub Clear()

    End Sub

    ''' <summary>
    ''' Opens the preview window that Init built; nothing happens if print has been set to Nothing.
    ''' </summary>
    Public Sub PreviewPrint()

        If Not print Is Nothing Then
            print.Show()
        End If

    End Sub


    ''' <summary>
    ''' Empty hook with the PrintDocument.BeginPrint signature, so a subclass can override it and
    ''' attach it as that event's handler.
    ''' </summary>
    Protected Overridable Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

    End Sub


    '打印结束函数，在此做打印后的清理工作
    Protected Overridable Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

    End Sub
    ''' <summary>
    ''' Empty hook with the PrintDocument.PrintPage signature; a subclass draws one page per call
    ''' here.
    ''' </summary>
    Protected Overridable Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

    End Sub
    ''' <summary>
    ''' Empty hook with the PrintDocument.QueryPageSettings signature, for settings that change per
    ''' page.
    ''' </summary>
    Protected Overridable Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub

    ''' <summary>
    ''' Draws a cover page: a centred caption across the top of margin, then six label/value rows
    ''' placed 20% of the margin height down and 10% of its width in, each value underlined with
    ''' boldPen. Both fonts are local and are disposed at the end; curX/curY are left at the last
    ''' row.
    ''' </summary>
    Protected Sub FirstPrint(ByRef gdi As System.Drawing.Graphics)
        Dim fTitle As New System.Drawing.Font("宋体", 25, FontStyle.Bold)
        Dim fText As New System.Drawing.Font("宋体", 15, FontStyle.Bold)
        ' GetHeight returns a Single, and assigning it to an Integer rounds it, so both line
        ' heights are whole units.
        Dim iTitleHeight As Integer = fTitle.GetHeight(gdi)
        Dim ilineHeight As Integer = fText.GetHeight(gdi)
        Dim prjName As String = ""
        Dim ownUnit As String = ""
        Dim buildUnit As String = ""
        Dim compiled As String = ""
        Dim reviewed As String = ""
        Dim d As Date = Date.Now
        ' "D" is the long date pattern of the current culture, so the text drawn follows the
        ' machine's locale.
        Dim printedDate As String = d.Date.ToString("D")
        PubJssClass.GetPrj(prjName, buildUnit, ownUnit, compiled)
        ' arr1 and arr2 are parallel: row i draws label arr1(i) next to value arr2(i), so both
        ' must keep the same length and order.
        Dim arr1() As String = New String(5) {"工程名称：", "设计单位：", "建设单位：", "编制人：", "审核人：", "打印日期："}
        Dim arr2() As String = New String(5) {prjName, buildUnit, ownUnit, compiled, reviewed, printedDate}
        Dim w As Integer
        curX = margin.Left
        curY = margin.Y
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iTitleHeight + 2
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("工程数量计算式", fTitle, Brushes.Black, rect, fmt)
        ' Worked example: a margin at (100,100), 700 wide and 1000 high, moves the cursor to y =
        ' 100 + 200 = 300 and x = 100 + 70 = 170.
        curY = curY + margin.Height * 0.2
        curX = curX + margin.Width * 0.1
        Dim w1 As Integer = 150
        ' With the 700-wide margin, w = (700 - 150) * 0.8 = 440, so each value box spans x = 320
        ' to 760 after the 150-wide label box.
        w = (margin.Width - w1) * 0.8
        For i As Integer = 0 To arr1.Length - 1
            ' Each row advances 30 before drawing and ilineHeight after it, so the row pitch is 30
            ' + ilineHeight.
            curY += 30
            rect.X = curX
            rect.Y = curY
            rect.Width = w1
            rect.Height = ilineHeight + 2
            fmt.FormatFlags = 0
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            gdi.DrawString(arr1(i), fText, Brushes.Black, rect, fmt)
            rect.X = curX + w1
            rect.Y = curY
            rect.Width = w
            rect.Height = ilineHeight + 2
            fmt.FormatFlags = 0
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Near
            gdi.DrawString(arr2(i), fText, Brushes.Black, rect, fmt)
            curY += ilineHeight
            ' curY has just moved down by ilineHeight, so the underline runs under the value box,
            ' 2 units above its bottom edge (the box is ilineHeight + 2 high).
            gdi.DrawLine(boldPen, curX + w1, curY, curX + w1 + w, curY)
        Next i
        fTitle.Dispose()
        fText.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the depth-first pre-order successor of Item: the first child if it has one,
    ''' otherwise the next sibling of the nearest ancestor that has one. It relies on itemIdx
    ''' holding Item's position at each level. That holds only if the walk began at data.Items(0)
    ''' with all slots at 0 and every step came through this method.
    ''' </summary>
    Public Function GetNextItem(ByVal Item As TreeListViewItem) As TreeListViewItem
        If Item.ChildrenCount > 0 Then
            GetNextItem = Item.Items.Item(0)
            ' A descent starts the child level counting at 0.
            itemIdx(GetNextItem.Level) = 0
        Else
            Dim Parent As TreeListViewItem = Item
            Dim ParentParent As TreeListViewItem
            ' Trace for tree A(A1, A2), B: from A1, slot 1 becomes 1 and A2 is returned. From A2,
            ' slot 1 becomes 2, which is past the end, so it is reset to 0 and the climb reaches
            ' A. Slot 0 then becomes 1 and B is returned. From B, slot 0 becomes 2, which is past
            ' the end, so Nothing is returned.
            Do
                itemIdx(Parent.Level) += 1
                If Parent.Level = 0 Then
                    ' Level 0 items have no Parent, so their siblings are read from the tree's own
                    ' Items collection.
                    If itemIdx(Parent.Level) <= data.Items.Count - 1 Then
                        GetNextItem = data.Items.Item(itemIdx(Parent.Level))
                    Else
                        ' Resetting slot 0 at the end, as the deeper slots were reset on the way
                        ' up, leaves every slot at 0 so a new walk can start from data.Items(0).
                        itemIdx(0) = 0
                        GetNextItem = Nothing
                    End If
                    Exit Function
                End If
                ParentParent = Parent.Parent
                ' The sibling list of Parent is its parent's Items; while the incremented index is
                ' still in range, that sibling is the answer.
                If itemIdx(Parent.Level) <= ParentParent.Items.Count - 1 Then
                    GetNextItem = ParentParent.Items.Item(itemIdx(Parent.Level))
                    Exit Function
                Else
                    ' This level is used up: its slot is cleared for the next descent, and the
                    ' loop climbs one level to advance the parent's index instead.
                    itemIdx(Parent.Level) = 0
                    Parent = ParentParent
                    ParentParent = ParentParent.Parent
                End If
            Loop
        End If
    End Function
    ''' <summary>
    ''' Counts pages into print.pages by laying out rows on the ally cursor alone. Items at
    ''' ItemLevel, or deeper than level, take no space. When a row does not fit, the page is
    ''' counted, the cursor returns to the top of the data area, and the same item is measured
    ''' again. GetDataHeight forces a row that does not fit even on an empty page, so the loop
    ''' always moves forward.
    ''' </summary>
    Public Sub GetAllpages(ByVal gdi As System.Drawing.Graphics, ByVal ItemLevel As Integer)
        print.pages = 0
        Dim item As TreeListViewItem
        Dim bOut As Boolean = False

        allx = curX
        ally = curY
        ' The top of the data area must equal exactly the sum GetDataHeight compares ally against;
        ' otherwise its first-row forcing branch never matches and an oversize row would repeat
        ' forever.
        ally = ally + iCaption + iTitle + iHead + 1
        For i As Integer = 0 To allItemIdx.Length - 1
            allItemIdx(i) = 0
        Next i

        ' The walk starts at the first top-level item, and GetNextItem's itemIdx slots are
        ' expected to be 0 at this point.
        item = data.Items(0)

        While item Is Nothing = False
            bOut = GetDataHeight(gdi, item, ItemLevel)
            If bOut Then
                item = GetNextItem(item)
            Else
                ' The item is not advanced here, so the row that overflowed is measured again at
                ' the top of the next simulated page.
                print.pages += 1
                allx = curX
                ally = curY
                ally = ally + iCaption + iTitle + iHead + 1
            End If
        End While
        ' The last, partly filled page is counted after the loop, so pages is at least 1.
        print.pages += 1
    End Sub
    ''' <summary>
    ''' Same page count as the overload above, except that every item down to level takes space.
    ''' </summary>
    Public Sub GetAllpages(ByVal gdi As System.Drawing.Graphics)
        print.pages = 0
        Dim item As TreeListViewItem
        Dim bOut As Boolean = False

        allx = curX
        ally = curY
        ally = ally + iCaption + iTitle + iHead + 1
        For i As Integer = 0 To allItemIdx.Length - 1
            allItemIdx(i) = 0
        Next i

        item = data.Items(0)

        While item Is Nothing = False
            bOut = GetDataHeight(gdi, item)
            If bOut Then
                item = GetNextItem(item)
            Else
                print.pages += 1
                allx = curX
                ally = curY
                ally = ally + iCaption + iTitle + iHead + 1
            End If
        End While
        print.pages += 1
    End Sub
    ''' <summary>
    ''' Measures str in 9 pt 宋体 using column j's alignment, or centred when j is 1. The wrap width
    ''' is Height when that is non-zero, otherwise fields(j).width. With Height = 0, the result only
    ''' raises maxh: a 36 measured against a maxh of 24 sets maxh to 36, and a later 18 leaves it.
    ''' With a non-zero Height, the measured height is written back through Height. j is a String
    ''' and is converted to a number both for the comparison and for the index.
    ''' </summary>
    Protected Function CalcHeight(ByRef gdi As System.Drawing.Graphics, ByVal j As String, ByVal str As String, ByRef Height As Single) As Boolean
        If j = 1 Then
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
        Else
            fmt.Alignment = fields(j).Alignment
            fmt.LineAlignment = fields(j).LineAlignment
        End If

        If Not Height = 0 Then
            measureSize.Width = Height
        Else
            measureSize.Width = fields(j).width
        End If
        fmt.FormatFlags = StringFormatFlags.LineLimit
        actualSize = gdi.MeasureString(str, New System.Drawing.Font("宋体", 9), measureSize, fmt)
        If Height = 0 Then
            If maxh < actualSize.Height Then
                maxh = actualSize.Height
            End If
        Else
            Height = actualSize.Height

        End If

    End Function

    ''' <summary>
    ''' Height check for curItem during real drawing. It sets actualHeight to the larger of iData
    ''' and every non-empty AutoWrap cell's wrapped height, and records each cell's height in
    ''' fields(i).actualHeight. It returns False when a cell would pass iTailY on a page that
    ''' already has rows, so the caller starts a new page. It does not move curY. Items deeper than
    ''' level return True without touching actualHeight.
    ''' </summary>
    Protected Function CalcDataHeight(ByRef gdi As System.Drawing.Graphics) As Boolean
        If curItem.Level > level Then
            Return True
        End If
        actualHeight = iData
        fmt.FormatFlags = StringFormatFlags.LineLimit
        For i As Integer = 0 To fields.Length - 1
            If fields(i).AutoWrap = True AndAlso curItem.SubItems.Count > i Then
                ' Empty cells are skipped, so they neither raise the row height nor trigger a page
                ' break.
                If curItem.SubItems.Item(i).Text = "" Then Continue For
                fmt.Alignment = fields(i).Alignment
                fmt.LineAlignment = fields(i).LineAlignment
                measureSize.Width = fields(i).width
                actualSize = gdi.MeasureString(curItem.SubItems(i).Text, fontData, measureSize, fmt)
                ' The extra 1 is the gap between rows, the same one GetDataHeight adds when it
                ' advances ally.
                If curY + actualSize.Height + 1 > iTailY Then
                    ' Example: margin.Top 50, iCaption 30, iHead 20 and iTitle 25 give a threshold
                    ' of 126. At curY 150 the row moves to a new page (False). At curY 126 the
                    ' page is empty, so the row is forced in with this cell's height, and the
                    ' remaining columns are not measured.
                    If curY > margin.Top + iCaption + iHead + iTitle + 1 Then
                        Return False
                    Else
                        actualHeight = actualSize.Height
                        Return True
                    End If
                Else
                    fields(i).actualHeight = actualSize.Height
                    If actualHeight < actualSize.Height Then
                        actualHeight = actualSize.Height
                    End If
                End If
            End If
        Next i
        Return True
    End Function


    ''' <summary>
    ''' Pagination twin of CalcDataHeight: it measures the same way but against ally, and adds
    ''' actualHeight + 1 to ally when the row fits. Example with iTailY 1000: at ally 980 a 30-high
    ''' cell gives 1011 &gt; 1000 and, since ally is not at the page top, returns False. GetAllpages
    ''' then resets ally to the top, say 126. The retry fits, and ally becomes 126 + max(iData, 30)
    ''' + 1.
    ''' </summary>
    Private Function GetDataHeight(ByRef gdi As System.Drawing.Graphics, ByVal item As TreeListViewItem) As Boolean
        ' Items deeper than level return True without moving ally, so they occupy no space in the
        ' count.
        If item.Level > level Then
            Return True
        End If
        actualHeight = iData
        fmt.FormatFlags = StringFormatFlags.LineLimit
        For i As Integer = 0 To fields.Length - 1
            If fields(i).AutoWrap = True AndAlso item.SubItems.Count > i Then
                If item.SubItems(i).Text = "" Then Continue For
                fmt.Alignment = fields(i).Alignment
                fmt.LineAlignment = fields(i).LineAlignment
                measureSize.Width = fields(i).width
                actualSize = gdi.MeasureString(item.SubItems(i).Text, fontData, measureSize, fmt)
                If ally + actualSize.Height + 1 > iTailY Then
                    ' Exact equality holds only at a page start, because GetAllpages sets ally to
                    ' exactly this sum and nothing changes it until a row fits. The forced row
                    ' advances ally by this one cell's height and skips the remaining columns.
                    If ally = curY + iCaption + iTitle + iHead + 1 Then
                        actualHeight = actualSize.Height
                        ally = ally + actualHeight + 1
                        Return True
                    Else
                        Return False
                    End If
                Else
                    fields(i).actualHeight = actualSize.Height
                    If actualHeight < actualSize.Height Then
                        actualHeight = actualSize.Height
                    End If
                End If
            End If
        Next i
        ally = ally + actualHeight + 1
        Return True
    End Function

    ''' <summary>
    ''' Same as the overload above, except that items exactly at itemLevel are skipped too, taking
    ''' no space and leaving ally unchanged.
    ''' </summary>
    Private Function GetDataHeight(ByRef gdi As System.Drawing.Graphics, ByVal item As TreeListViewItem, ByVal itemLevel As Integer) As Boolean
        If item.Level = itemLevel Then
            Return True
        End If
        If item.Level > level Then
            Return True
        End If
        actualHeight = iData
        fmt.FormatFlags = StringFormatFlags.LineLimit
        For i As Integer = 0 To fields.Length - 1
            If fields(i).AutoWrap = True AndAlso item.SubItems.Count > i Then
                If item.SubItems(i).Text = "" Then Continue For
                fmt.Alignment = fields(i).Alignment
                fmt.LineAlignment = fields(i).LineAlignment
                measureSize.Width = fields(i).width
                actualSize = gdi.MeasureString(item.SubItems(i).Text, fontData, measureSize, fmt)
                If ally + actualSize.Height + 1 > iTailY Then
                    If ally = curY + iCaption + iTitle + iHead + 1 Then
                        actualHeight = actualSize.Height
                        ally = ally + actualHeight + 1
                        Return True
                    Else
                        Return False
                    End If
                Else
                    fields(i).actualHeight = actualSize.Height
                    If actualHeight < actualSize.Height Then
                        actualHeight = actualSize.Height
                    End If
                End If
            End If
        Next i
        ally = ally + actualHeight + 1
        Return True
    End Function


    ''' <summary>
    ''' Builds the six data-cell styles in workbook, all sharing one 9 pt 宋体 font, with thin
    ''' borders, text wrap and vertical centring. Styles 4 to 6 repeat 1 to 3 with a solid grey
    ''' fill. The styles are created inside the workbook passed in, so a new workbook needs its own
    ''' call. The result is False only when workbook is Nothing.
    ''' </summary>
    Public Function SetStyle(ByVal workbook As HSSFWorkbook) As Boolean
        If workbook Is Nothing Then Return False
        Dim font As HSSFFont = workbook.CreateFont()
        font.FontName = "宋体"
        font.FontHeightInPoints = 9
        '数据
        style1 = workbook.CreateCellStyle
        style1.SetFont(font)
        style1.Alignment = HorizontalAlignment.CENTER
        style1.VerticalAlignment = VerticalAlignment.CENTER
        style1.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style1.WrapText = True

        style2 = workbook.CreateCellStyle
        style2.SetFont(font)
        style2.Alignment = HorizontalAlignment.LEFT
        style2.VerticalAlignment = VerticalAlignment.CENTER
        style2.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style2.WrapText = True

        style3 = workbook.CreateCellStyle
        style3.SetFont(font)
        style3.Alignment = HorizontalAlignment.RIGHT
        style3.VerticalAlignment = VerticalAlignment.CENTER
        style3.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style3.WrapText = True

        '表头数据
        style4 = workbook.CreateCellStyle
        style4.SetFont(font)
        style4.Alignment = HorizontalAlignment.LEFT
        style4.VerticalAlignment = VerticalAlignment.CENTER
        style4.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        ' The fill colour appears only because the pattern is SolidForeground; without a pattern
        ' FillForegroundColor has no visible effect.
        style4.FillPattern = FillPattern.SolidForeground
        style4.FillForegroundColor = HSSFColor.Grey25Percent.Index
        style4.WrapText = True

        style5 = workbook.CreateCellStyle
        style5.SetFont(font)
        style5.Alignment = HorizontalAlignment.CENTER
        style5.VerticalAlignment = VerticalAlignment.CENTER
        style5.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style5.FillPattern = FillPattern.SolidForeground
        style5.FillForegroundColor = HSSFColor.Grey25Percent.Index
        style5.WrapText = True

        style6 = workbook.CreateCellStyle
        style6.SetFont(font)
        style6.Alignment = HorizontalAlignment.RIGHT
        style6.VerticalAlignment = VerticalAlignment.CENTER
        style6.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style6.FillPattern = FillPattern.SolidForeground
        style6.FillForegroundColor = HSSFColor.Grey25Percent.Index
        style6.WrapText = True
        Return True

    End Function
    ''' <summary>
    ''' Writes rows 0 to 2 of a five-column sheet: a 16 pt bold title merged over A to E, a
    ''' project-name line merged the same way, and bordered header cells. It then sets the column
    ''' widths, A4 portrait, a page-x-of-y footer and rows 0 to 2 repeating on every printed page.
    ''' The rows are created here, so data must start at row 3.
    ''' </summary>
    Protected Sub ExcelHead(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        curSheet.DisplayGridlines = False
        Dim font As HSSFFont
        Dim style As HSSFCellStyle
        Dim cell As HSSFCell
        font = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        ' CenterSelection centres the text across the selected cells, which suits the merged title
        ' row.
        style.Alignment = HorizontalAlignment.CenterSelection
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        Dim _row As HSSFRow
        _row = curSheet.CreateRow(0)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        cell.SetCellValue(headStr)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))

        font = workbook.CreateFont()
        font.FontHeightInPoints = 8
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.LEFT
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True

        _row = curSheet.CreateRow(1)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        Dim prjName As String = ""
        ' The project name shown comes from whatever PubJssClass.GetPrjName leaves in prjName,
        ' which starts empty.
        PubJssClass.GetPrjName(prjName)
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        ' Column widths are in 1/256 of a character, so 256 * 6 = 1536 gives about six characters.
        curSheet.SetColumnWidth(0, 256 * 6)
        curSheet.SetColumnWidth(1, 256 * 20)
        curSheet.SetColumnWidth(2, 256 * 6)
        curSheet.SetColumnWidth(3, 256 * 10)
        curSheet.SetColumnWidth(4, 256 * 45)


        '表头数据******************************************************************************************
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CENTER
        style.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style.WrapText = True
        _row = curSheet.CreateRow(2)
        cell = _row.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = style
        cell = _row.CreateCell(1)
        cell.SetCellValue("项目名称/构件位置")
        cell.CellStyle = style
        cell = _row.CreateCell(2)
        cell.SetCellValue("单位")
        cell.CellStyle = style
        cell = _row.CreateCell(3)
        cell.SetCellValue("工程量")
        cell.CellStyle = style
        cell = _row.CreateCell(4)
        cell.SetCellValue("计算式子")
        cell.CellStyle = style

        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = NPOI.SS.UserModel.PaperSize.A4
        ' &P and &N are header/footer codes for the current page number and the total page count.
        curSheet.Footer.Right = "第&P页，共&N页"
        ' Rows 0 to 2 (title, project line, column headers) repeat at the top of each printed
        ' page.
        curSheet.RepeatingRows = New CellRangeAddress(0, 2, 0, 4) : curSheet.RepeatingColumns = New CellRangeAddress(0, 2, 0, 4)
    End Sub

    ''' <summary>
    ''' Variant of ExcelHead with six columns: an unlabelled column 2 sits between the name and unit
    ''' columns, and every column after it shifts right by one. The merged title rows and the repeat
    ''' ranges still cover columns 0 to 4, while the header cells reach column 5.
    ''' </summary>
    Protected Sub ExcelHeadM(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        curSheet.DisplayGridlines = False
        Dim font As HSSFFont
        Dim style As HSSFCellStyle
        Dim cell As HSSFCell
        font = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CenterSelection
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        Dim _row As HSSFRow
        _row = curSheet.CreateRow(0)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        cell.SetCellValue(headStr)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))

        font = workbook.CreateFont()
        font.FontHeightInPoints = 8
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.LEFT
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True

        _row = curSheet.CreateRow(1)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        curSheet.SetColumnWidth(0, 256 * 6)
        curSheet.SetColumnWidth(1, 256 * 20)
        curSheet.SetColumnWidth(2, 256 * 20)
        curSheet.SetColumnWidth(3, 256 * 6)
        curSheet.SetColumnWidth(4, 256 * 10)
        curSheet.SetColumnWidth(5, 256 * 45)


        '表头数据******************************************************************************************
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CENTER
        style.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style.WrapText = True
        _row = curSheet.CreateRow(2)
        cell = _row.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = style
        cell = _row.CreateCell(1)
        cell.SetCellValue("项目名称/构件位置")
        cell.CellStyle = style
        cell = _row.CreateCell(2)
        cell.SetCellValue("")
        cell.CellStyle = style
        cell = _row.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = style
        cell = _row.CreateCell(4)
        cell.SetCellValue("工程量")
        cell.CellStyle = style
        cell = _row.CreateCell(5)
        cell.SetCellValue("计算式子")
        cell.CellStyle = style

        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = NPOI.SS.UserModel.PaperSize.A4
        curSheet.Footer.Right = "第&P页，共&N页"
        curSheet.RepeatingRows = New CellRangeAddress(0, 2, 0, 4) : curSheet.RepeatingColumns = New CellRangeAddress(0, 2, 0, 4)
    End Sub
    ''' <summary>
    ''' Six-column header (number, item code, item name, feature description, unit, quantity); the
    ''' title merges and the repeat range span columns 0 to 5 to match.
    ''' </summary>
    Protected Sub ExcelHeadResult(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headstr As String)
        curSheet.DisplayGridlines = False
        Dim font As HSSFFont
        Dim style As HSSFCellStyle
        font = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CenterSelection
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        Dim _row As HSSFRow
        _row = curSheet.CreateRow(0)
        _row.HeightInPoints = 20
        Dim cell As HSSFCell
        cell = _row.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 5))

        font = workbook.CreateFont()
        font.FontHeightInPoints = 8
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.LEFT
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True

        _row = curSheet.CreateRow(1)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 5))

        curSheet.SetColumnWidth(0, 256 * 6)
        curSheet.SetColumnWidth(1, 256 * 15)
        curSheet.SetColumnWidth(2, 256 * 23)
        curSheet.SetColumnWidth(3, 256 * 27)
        curSheet.SetColumnWidth(4, 256 * 6)
        curSheet.SetColumnWidth(5, 256 * 10)


        '表头数据
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CENTER
        style.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style.WrapText = True
        _row = curSheet.CreateRow(2)
        cell = _row.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = style
        cell = _row.CreateCell(1)
        cell.SetCellValue("项目编码")
        cell.CellStyle = style
        cell = _row.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = style
        cell = _row.CreateCell(3)
        cell.SetCellValue("项目特征描述")
        cell.CellStyle = style
        cell = _row.CreateCell(4)
        cell.SetCellValue("单位")
        cell.CellStyle = style
        cell = _row.CreateCell(5)
        cell.SetCellValue("工程量")
        cell.CellStyle = style

        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = NPOI.SS.UserModel.PaperSize.A4
        curSheet.Footer.Right = "第&P页，共&N页"
        curSheet.RepeatingRows = New CellRangeAddress(0, 2, 0, 5) : curSheet.RepeatingColumns = New CellRangeAddress(0, 2, 0, 5)
    End Sub

    ''' <summary>
    ''' Five-column header with a 45-wide item-name column: number, code, name, unit, quantity.
    ''' </summary>
    Protected Sub ExcelHeadCsResult(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headstr As String)
        curSheet.DisplayGridlines = False
        Dim font As HSSFFont
        Dim style As HSSFCellStyle
        font = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CenterSelection
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        Dim _row As HSSFRow
        _row = curSheet.CreateRow(0)
        _row.HeightInPoints = 20
        Dim cell As HSSFCell
        cell = _row.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))

        font = workbook.CreateFont()
        font.FontHeightInPoints = 8
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.LEFT
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True

        _row = curSheet.CreateRow(1)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        curSheet.SetColumnWidth(0, 256 * 6)
        curSheet.SetColumnWidth(1, 256 * 15)
        curSheet.SetColumnWidth(2, 256 * 45)
        curSheet.SetColumnWidth(3, 256 * 6)
        curSheet.SetColumnWidth(4, 256 * 15)


        '表头数据
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CENTER
        style.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style.WrapText = True
        _row = curSheet.CreateRow(2)
        cell = _row.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = style
        cell = _row.CreateCell(1)
        cell.SetCellValue("项目编码")
        cell.CellStyle = style
        cell = _row.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = style
        cell = _row.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = style
        cell = _row.CreateCell(4)
        cell.SetCellValue("工程量")
        cell.CellStyle = style

        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = NPOI.SS.UserModel.PaperSize.A4
        curSheet.Footer.Right = "第&P页，共&N页"
        curSheet.RepeatingRows = New CellRangeAddress(0, 2, 0, 4) : curSheet.RepeatingColumns = New CellRangeAddress(0, 2, 0, 4)
    End Sub
    ''' <summary>
    ''' Five-column header whose second column holds either a room name or an item code, followed by
    ''' item name, unit and quantity.
    ''' </summary>
    Protected Sub ExcelHeadFjZs(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headstr As String)
        curSheet.DisplayGridlines = False
        Dim font As HSSFFont
        Dim style As HSSFCellStyle
        font = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CenterSelection
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        Dim _row As HSSFRow
        _row = curSheet.CreateRow(0)
        _row.HeightInPoints = 20
        Dim cell As HSSFCell
        cell = _row.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))

        font = workbook.CreateFont()
        font.FontHeightInPoints = 8
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.LEFT
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True

        _row = curSheet.CreateRow(1)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        curSheet.SetColumnWidth(0, 256 * 6)
        curSheet.SetColumnWidth(1, 256 * 20)
        curSheet.SetColumnWidth(2, 256 * 20)
        curSheet.SetColumnWidth(3, 256 * 6)
        curSheet.SetColumnWidth(4, 256 * 15)


        '表头数据
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CENTER
        style.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style.WrapText = True
        _row = curSheet.CreateRow(2)
        cell = _row.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = style
        cell = _row.CreateCell(1)
        cell.SetCellValue("房间名称/项目编码")
        cell.CellStyle = style
        cell = _row.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = style
        cell = _row.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = style
        cell = _row.CreateCell(4)
        cell.SetCellValue("工程量")
        cell.CellStyle = style

        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = NPOI.SS.UserModel.PaperSize.A4
        curSheet.Footer.Right = "第&P页，共&N页"
        curSheet.RepeatingRows = New CellRangeAddress(0, 2, 0, 4) : curSheet.RepeatingColumns = New CellRangeAddress(0, 2, 0, 4)
    End Sub

    ''' <summary>
    ''' Five-column header for component/floor, size description, count and area, with the same
    ''' layout rules as ExcelHead.
    ''' </summary>
    Protected Sub ExcelHeadMCD(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headstr As String)
        curSheet.DisplayGridlines = False
        Dim font As HSSFFont
        Dim style As HSSFCellStyle
        font = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CenterSelection
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        Dim _row As HSSFRow
        _row = curSheet.CreateRow(0)
        _row.HeightInPoints = 20
        Dim cell As HSSFCell
        cell = _row.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))

        font = workbook.CreateFont()
        font.FontHeightInPoints = 8
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.LEFT
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True

        _row = curSheet.CreateRow(1)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        curSheet.SetColumnWidth(0, 256 * 6)
        curSheet.SetColumnWidth(1, 256 * 20)
        curSheet.SetColumnWidth(2, 256 * 20)
        curSheet.SetColumnWidth(3, 256 * 6)
        curSheet.SetColumnWidth(4, 256 * 15)


        '表头数据
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CENTER
        style.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style.WrapText = True
        _row = curSheet.CreateRow(2)
        cell = _row.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = style
        cell = _row.CreateCell(1)
        cell.SetCellValue("构件名称/楼层")
        cell.CellStyle = style
        cell = _row.CreateCell(2)
        cell.SetCellValue("尺寸描述")
        cell.CellStyle = style
        cell = _row.CreateCell(3)
        cell.SetCellValue("数量")
        cell.CellStyle = style
        cell = _row.CreateCell(4)
        cell.SetCellValue("面积")
        cell.CellStyle = style

        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = NPOI.SS.UserModel.PaperSize.A4
        curSheet.Footer.Right = "第&P页，共&N页"
        curSheet.RepeatingRows = New CellRangeAddress(0, 2, 0, 4) : curSheet.RepeatingColumns = New CellRangeAddress(0, 2, 0, 4)
    End Sub

    ''' <summary>
    ''' Seven-column header for a summary sheet: quantity, per-square-metre value, reference value
    ''' and an anomaly flag, with the title merges and repeat range across columns 0 to 6.
    ''' </summary>
    Protected Sub ExcelHeadZB(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headstr As String)
        curSheet.DisplayGridlines = False
        Dim font As HSSFFont
        Dim style As HSSFCellStyle
        font = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CenterSelection
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        Dim _row As HSSFRow
        _row = curSheet.CreateRow(0)
        _row.HeightInPoints = 20
        Dim cell As HSSFCell
        cell = _row.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 6))

        font = workbook.CreateFont()
        font.FontHeightInPoints = 8
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.LEFT
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True

        _row = curSheet.CreateRow(1)
        _row.HeightInPoints = 20
        cell = _row.CreateCell(0)
        Dim prjName As String = ""
        PubJssClass.GetPrjName(prjName)
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = style
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 6))

        curSheet.SetColumnWidth(0, 256 * 6)
        curSheet.SetColumnWidth(1, 256 * 20)
        curSheet.SetColumnWidth(2, 256 * 6)
        curSheet.SetColumnWidth(3, 256 * 13)
        curSheet.SetColumnWidth(4, 256 * 13)
        curSheet.SetColumnWidth(5, 256 * 13)
        curSheet.SetColumnWidth(6, 256 * 13)


        '表头数据
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = FontBoldWeight.BOLD
        style = workbook.CreateCellStyle
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CENTER
        style.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style.WrapText = True
        _row = curSheet.CreateRow(2)
        cell = _row.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = style
        cell = _row.CreateCell(1)
        cell.SetCellValue("汇总指标名称")
        cell.CellStyle = style
        cell = _row.CreateCell(2)
        cell.SetCellValue("单位")
        cell.CellStyle = style
        cell = _row.CreateCell(3)
        cell.SetCellValue("工程量")
        cell.CellStyle = style
        cell = _row.CreateCell(4)
        cell.SetCellValue("平米指标")
        cell.CellStyle = style
        cell = _row.CreateCell(5)
        cell.SetCellValue("参考指标")
        cell.CellStyle = style
        cell = _row.CreateCell(6)
        cell.SetCellValue("是否异常")
        cell.CellStyle = style

        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = NPOI.SS.UserModel.PaperSize.A4
        curSheet.Footer.Right = "第&P页，共&N页"
        curSheet.RepeatingRows = New CellRangeAddress(0, 2, 0, 6) : curSheet.RepeatingColumns = New CellRangeAddress(0, 2, 0, 6)
    End Sub

    ''' <summary>
    ''' Always returns False here; it is Protected, so any subclass test of it takes the False
    ''' branch.
    ''' </summary>
    Protected Function isStudy() As Boolean
        Return False
    End Function
End Class
