' Lays out a DevExpress TreeList as a paged printout, and writes NPOI Excel header rows and cell
' styles for the same kinds of report. Init ties the tree and a PrintDocument to a PreviewForm.
' SetFields and SetFillColumnFieldWidth turn the visible column widths into print widths.
' BeginPrint creates the fonts and resets the page counters, and EndPrint disposes of them. Page
' counting walks the tree with GetNextItem on the allx/ally cursor, while row fitting measures
' curItem against curY and iTailY. The shared rect, fmt, measureSize, actualSize and itemIdx
' fields are overwritten by every call that uses them.
Imports DevExpress.XtraTreeList.Nodes
Imports System.Drawing.Printing
Imports DevExpress.XtraTreeList
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel
Imports NpoiOperation
Imports DevExpress.XtraTreeList.Columns
Imports AZCommInit
Imports SqlDbOperating
Imports NPOI.SS.Util
Imports NPOI.SS.UserModel

''' <summary>
''' Most drawing state lives in fields rather than parameters, so a report is driven by one instance
''' at a time. PrintPage and QueryPageSettings are empty overridables, and BeginPrint/EndPrint can
''' be overridden, so the per-page drawing that calls PrintCaption, PrintHead, the Calc*DataHeight
''' checks and PrintTail is supplied by an override.
''' </summary>
Public Class ReportBaseClass
    ''' <summary>
    ''' Same value as each of the four page margins that BeginPrint applies to the document's
    ''' default page settings.
    ''' </summary>
    Protected Const ConstMarginSize As Single = 50
    ''' <summary>
    ''' Created at declaration and replaced by a fresh form on every Init call. PrintHead reads its
    ''' pages count, which the GetAllpages routines fill, so page counting must run before the
    ''' header is drawn.
    ''' </summary>
    Public print As New PreviewForm     '预览窗口
    ''' <summary>
    ''' Tree whose nodes are printed. BeginPrint, GetNextItem and the page counters read
    ''' data.Items(0) as the first row, so the tree must hold at least one node before printing
    ''' starts.
    ''' </summary>
    Protected data As TreeList   '项目数据
    ''' <summary>
    ''' Written by CalcHeight and readable by callers, since CalcHeight hands its row height back
    ''' through this field.
    ''' </summary>
    Public maxh As Single = 0     '数据项高度
    '当前打印位置
    Protected curX As Single
    ''' <summary>
    ''' Drawing cursor for the page being printed. PrintCaption and PrintHead move curY down, and
    ''' each Calc*DataHeight check tests curY plus the measured cell height against iTailY.
    ''' </summary>
    Protected curY As Single

    '所有页占用的空间//所有页 所有条目的区域
    Protected allx As Single
    ''' <summary>
    ''' Separate cursor for page counting, so the GetAllpages routines can simulate the layout
    ''' without moving the real drawing position in curX/curY. Each counted page restarts it from
    ''' curX/curY plus the header bands.
    ''' </summary>
    Protected ally As Single
    ''' <summary>
    ''' A Collection that BeginPrint does not reset. Anything stored here stays across print runs of
    ''' the same instance.
    ''' </summary>
    Public allowPages As New Collection     '每页最后一行的指针//所有页对应的第一个记录
    ''' <summary>
    ''' BeginPrint sets this back to True on every run, so page heights are recomputed for each
    ''' print or preview.
    ''' </summary>
    Public needCalcHeight As Boolean = True 'allowPages中第一个元素没有计算，因为它必定为true 
    ''' <summary>
    ''' One-based page number printed by PrintHead and PrintTail. BeginPrint resets it to 1, so a
    ''' second preview starts again at page 1.
    ''' </summary>
    Public thisPage As Integer = 1    '//当前页
    '字体字号
    Protected fontCaption As Font   '报表名称
    ''' <summary>
    ''' All six fonts and boldPen are created in BeginPrint and disposed in EndPrint. Any drawing or
    ''' measuring call must fall between the two, or it meets Nothing or a disposed font.
    ''' </summary>
    Protected fontTitle As Font     '列名
    Protected fontHead As Font      '表头
    Protected fontTail As Font      '表尾
    Protected fontData As Font      '数据
    Protected fbFont As Font
    '各部分的高度
    Protected iCaption As Single
    Protected iTitle As Single
    Protected iHead As Single
    Protected iTail As Single
    ''' <summary>
    ''' Y position where the footer starts. A row is taken to overflow when its top plus measured
    ''' height plus 1 exceeds this value, and PrintTail draws 2 units below it.
    ''' </summary>
    Protected iTailY As Single
    ''' <summary>
    ''' Minimum height of one data row. Each height check starts actualHeight from this value and
    ''' only raises it when a cell measures taller.
    ''' </summary>
    Protected iData As Single
    ''' <summary>
    ''' Printable area. Its Width drives the fill column and the head and caption bands. Its Top,
    ''' Height and origin feed the first-row check, the split-text room and the cover page.
    ''' </summary>
    Protected margin As RectangleF   '打印区域

    ''' <summary>
    ''' Scratch rectangle shared by every drawing and measuring routine. Each routine sets all four
    ''' members before use, and callers must not expect it unchanged after a call.
    ''' </summary>
    Protected rect As New RectangleF    '字符串所占区域
    ''' <summary>
    ''' Shared StringFormat. The height checks switch FormatFlags to LineLimit while the drawing
    ''' routines set it to 0, so each routine sets flags and alignments itself before drawing or
    ''' measuring.
    ''' </summary>
    Protected fmt As New StringFormat   '字符串描述
    ''' <summary>
    ''' One entry per visible column in print order, built by SetFields. The height checks use field
    ''' i for cell i of a node, except the DORLETOR check, which shifts cells from index 6 on.
    ''' </summary>
    Protected fields() As PrintField    '列
    ''' <summary>
    ''' CalcDetailDataHeight takes this many units off column 1's width before measuring its text.
    ''' </summary>
    Protected cptNameLen As Integer = 100   '名称宽度
    ''' <summary>
    ''' One-unit black pen created in BeginPrint. FirstPrint draws its underlines with it, so
    ''' FirstPrint also needs BeginPrint to have run.
    ''' </summary>
    Protected boldPen As Pen    '线型
    '增量打印使用的变量
    Protected curItem As TreeListNode   '当前需要处理的数据项
    ''' <summary>
    ''' Once True, BeginPrint skips its page-setting block. Margins, paper size and landscape are
    ''' therefore applied on the first run only, for the life of this instance.
    ''' </summary>
    Protected isfirst As Boolean = False    '是否第一次调用
    ''' <summary>
    ''' Count of rows already printed. BeginPrint zeroes it with the other counters.
    ''' </summary>
    Protected printed As Integer = 0        '已打印了多少行

    '实际所占区域 //确定一个条目占用的实际矩形大小
    Protected measureSize As SizeF
    '实际所占区域 //实际一个条目占用的实际矩形大小
    Protected actualSize As SizeF
    ''' <summary>
    ''' Height of the tallest cell in the row being checked, set by every height check. Callers add
    ''' it, plus 1, to the cursor once the row is accepted.
    ''' </summary>
    Protected actualHeight As Single    '一行实际占用的高度
    ''' <summary>
    ''' Child position at each tree level for GetNextItem's walk: entry n is the current node's
    ''' index among its siblings at level n. Six entries cover levels 0 to 5, so a deeper tree would
    ''' index past the array.
    ''' </summary>
    Protected itemIdx(5) As Integer     '每个层次的数据下标//用于计算所有页数的时候使用
    ''' <summary>
    ''' The page-count routines zero all six entries before each walk.
    ''' </summary>
    Protected allItemIdx(5) As Integer
    ''' <summary>
    ''' SetStyle fills style1 to style6. Styles 1–3 are centre, left and right aligned with thin
    ''' borders. Styles 4–6 repeat those alignments with a solid 25% grey fill.
    ''' </summary>
    Public style1 As XSSFCellStyle
    Public style2 As XSSFCellStyle
    Public style3 As XSSFCellStyle
    Public style4 As XSSFCellStyle
    Public style5 As XSSFCellStyle
    Public style6 As XSSFCellStyle
    ''' <summary>
    ''' Deepest tree level to print. Every height check returns True at once for a deeper node
    ''' without measuring it, so such rows take no space and never force a page break.
    ''' </summary>
    Public level As Integer = 5         '打印小于等于多少的等级 
    ''' <summary>
    ''' Target total width for the printed columns. SetFields overwrites it with 969 for landscape
    ''' or 627 for portrait before scaling the columns to it.
    ''' </summary>
    Protected m_totalPrintWidth As Integer = 627   '打印列总长度 是手动设置的的长度和：
    ''' <summary>
    ''' Read by SetFields for the print width and by BeginPrint's first-run setup to turn the page
    ''' landscape.
    ''' </summary>
    Protected m_landScape As Boolean = False  '是否横向打印
    Protected m_titleName As String = ""   '报表标题
    Protected m_workbookName As String = ""   'excel工作薄名称
    ''' <summary>
    ''' Column that receives the leftover page width in SetFillColumnFieldWidth. -1 means the last
    ''' column.
    ''' </summary>
    Protected m_fillWidthColumnIndex As Integer = -1
    ''' <summary>
    ''' Column collection kept with the report settings. m_isColumnWidthConfiguration and
    ''' m_dicColumnData work with it.
    ''' </summary>
    Protected m_tlColumnCol As TreeListColumnCollection
    ''' <summary>
    ''' When True and m_dicColumnData holds a column's caption, the configured ColumnWidth replaces
    ''' the on-screen width in SetFields.
    ''' </summary>
    Protected m_isColumnWidthConfiguration As Boolean = False
    ''' <summary>
    ''' Switches PrintHead from the project-name line to the fixed section text drawn 220 units in
    ''' from the left.
    ''' </summary>
    Protected m_isComplexTitle As Boolean = False
    ''' <summary>
    ''' Width settings keyed by column caption text, so two columns with the same caption share one
    ''' setting.
    ''' </summary>
    Protected m_dicColumnData As Dictionary(Of String, ReportColumnSettingData)
    ''' <summary>
    ''' When non-empty, GetProjeName returns this value without querying the database or the project
    ''' manager.
    ''' </summary>
    Public ProjectName As String = String.Empty
    ''' <summary>
    ''' When False, PrintHead and SetAdaptiveExcelHead leave the project-name text empty. The band
    ''' or row is still laid out.
    ''' </summary>
    Public m_isShowProjectName As Boolean = True

    ''' <summary>
    ''' Report layouts passed to the mode overloads of GetAllpages and GetDataHeight. Of these
    ''' members, only FBFXCSQDDEDetail and GJDetail change the shown height check, by skipping one
    ''' tree level; every other mode falls through to the plain level test.
    ''' </summary>
    Public Enum ReportMode
        FBFXCSQDDEDetail '分部分项措施清单计价格式详细
        GJDetail
        SUM
        ZDYHZ
        ' the modes that the report windows (034 ChaKanForm, 021) name; they count pages like the overload without a mode
        Qdgclhz
        Qddegj
        Qddemx
        SumValueComponentsMode
        DEFAULT_SELECTION
        CUSTOM_SELECTION
        SUM_SELECTION
        SimpleMode
        UserdefinedMode
        AutoCalculate
        DORLETOR
        DORLETORCheck
        ' the modes that 021's water-supply report window (ChaKanReportForm) names
        rmAutoReports
        DCitem2
    End Enum

    ''' <summary>
    ''' Stores the tree and print level, and builds a new PreviewForm that points back at this
    ''' report and shows docPrint in its print control. Any previous preview form is replaced, and
    ''' the result is always True.
    ''' </summary>
    Public Overridable Function Init(ByRef data As TreeList, ByRef docPrint As PrintDocument, levelnum As Integer) As Boolean
        Me.data = data
        print = New PreviewForm
        print.basePrint = Me
        print.docPrint = docPrint
        print.ctlPrint.Document = docPrint
        Me.level = levelnum
        Return True
    End Function

    ''' <summary>
    ''' Builds fields from the visible columns, scaling each width so the columns together span
    ''' m_totalPrintWidth. For example, in landscape, visible widths 100 and 200 sum to 300, so the
    ''' fields get 100/300*969 = 323 and 200/300*969 = 646.
    ''' </summary>
    Protected Friend Sub SetFields(tlColumnsCol As TreeListColumnCollection, adaptiveColumnPosition As Boolean)
        ' The total is reset here on every call, so changing m_landScape before SetFields is
        ' enough to switch between the two widths.
        If m_landScape Then
            m_totalPrintWidth = 969
        Else
            m_totalPrintWidth = 627
        End If
        '计算可是区域的总长度
        Dim count As Integer = 0, width As Integer = 0
        ' First pass: count the visible columns and sum the same widths, configured or on-screen,
        ' that the second pass scales. Numerator and denominator then agree and the fields add up
        ' to the target.
        For Each col As TreeListColumn In tlColumnsCol
            If Not col.Visible Then Continue For
            ' Configured widths are matched by caption text. A caption missing from the dictionary
            ' falls back to the column's on-screen Width.
            If m_isColumnWidthConfiguration AndAlso (Not m_dicColumnData Is Nothing) AndAlso m_dicColumnData.ContainsKey(col.GetTextCaption()) Then
                width += m_dicColumnData(col.GetTextCaption()).ColumnWidth
            Else
                width += col.Width
            End If
            count += 1
        Next
        If width = 0 Then width = 677
        ' Sizes fields to the visible-column count. Any widths from a previous call are discarded.
        ReDim fields(count - 1)
        ' Adaptive mode orders fields by each column's VisibleIndex, the on-screen order, instead
        ' of the collection order.
        If adaptiveColumnPosition Then
            Dim columnNameList As New ArrayList()
            For Each col As TreeListColumn In tlColumnsCol
                If Not col.Visible Then Continue For
                columnNameList.Add(col.VisibleIndex)
            Next
            ' Sorting the VisibleIndex values gives the left-to-right order. Entry i of the sorted
            ' list becomes fields(i).
            columnNameList.Sort()
            ' Leaves fields as sized above, empty, when no column is visible.
            If columnNameList.Count = 0 Then Exit Sub
            Dim colHandle As Integer = 0
            For i As Integer = 0 To columnNameList.Count - 1
                ' Finds the column whose VisibleIndex equals the i-th smallest value and takes its
                ' ColumnHandle. The loop stops at the first match.
                For Each col As TreeListColumn In tlColumnsCol
                    If col.VisibleIndex = columnNameList(i) Then
                        colHandle = col.ColumnHandle
                        Exit For
                    End If
                Next
                fields(i) = New PrintField
                ' The handle found above is used as the index into the collection to read the
                ' caption and width.
                fields(i).title = tlColumnsCol(colHandle).GetTextCaption
                If m_isColumnWidthConfiguration AndAlso (Not m_dicColumnData Is Nothing) AndAlso m_dicColumnData.ContainsKey(tlColumnsCol(colHandle).GetTextCaption()) Then
                    ' Same proportional scaling as the first pass, using the configured width when
                    ' the caption has a setting.
                    fields(i).width = m_dicColumnData(tlColumnsCol(colHandle).GetTextCaption()).ColumnWidth / width * m_totalPrintWidth
                Else
                    fields(i).width = tlColumnsCol(colHandle).Width / width * m_totalPrintWidth
                End If
                fields(i).AutoWrap = True
            Next
        Else
            ' temp counts hidden columns seen so far. Subtracting it packs visible columns into
            ' consecutive slots: visible, hidden, visible at 0, 1, 2 go to fields 0 and 1.
            Dim temp As Integer = 0
            For i As Integer = 0 To tlColumnsCol.Count - 1
                If Not tlColumnsCol(i).Visible Then
                    temp += 1
                    Continue For
                End If
                ' Slot in fields for collection column i once the hidden columns before it are
                ' skipped.
                Dim index As Integer = i - temp
                fields(index) = New PrintField
                fields(index).title = tlColumnsCol(i).GetTextCaption
                If m_isColumnWidthConfiguration AndAlso (Not m_dicColumnData Is Nothing) AndAlso m_dicColumnData.ContainsKey(tlColumnsCol(i).GetTextCaption()) Then
                    fields(index).width = m_dicColumnData(tlColumnsCol(i).GetTextCaption()).ColumnWidth / width * m_totalPrintWidth
                Else
                    fields(index).width = tlColumnsCol(i).Width / width * m_totalPrintWidth
                End If
                fields(index).AutoWrap = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives one column whatever part of margin.Width the other columns leave, so the table meets
    ''' the right margin. It needs SetFields and margin to be set first. For example, margin width
    ''' 727 and other columns 300 and 200 leave 227 for the fill column.
    ''' </summary>
    Protected Friend Sub SetFillColumnFieldWidth()
        Dim margin_width = Me.margin.Width
        ' Default -1 fills the last column. With a single field the subtraction loop is skipped,
        ' and that field takes the whole margin width.
        If m_fillWidthColumnIndex = -1 Then '默认填充最后一行
            If Not fields Is Nothing AndAlso fields.Length >= 2 Then
                For i = 0 To fields.Length - 2
                    margin_width -= fields(i).width
                Next
            End If
            ' The result can be smaller than the column's scaled width if the others already take
            ' most of the margin.
            fields(fields.Length - 1).width = margin_width
        Else
            ' A configured fill index is used only while it lies inside fields. The loop subtracts
            ' every other column, wherever the fill column sits.
            If Not fields Is Nothing AndAlso fields.Length - 1 >= m_fillWidthColumnIndex Then
                For i = 0 To fields.Length - 1
                    If m_fillWidthColumnIndex = i Then Continue For
                    margin_width -= fields(i).width
                Next
                ' The configured column takes the remainder; columns to its left and right keep
                ' their scaled widths.
                fields(m_fillWidthColumnIndex).width = margin_width
            Else
                ' When the index lies outside fields, the last column takes the unreduced margin
                ' width.
                fields(fields.Length - 1).width = margin_width
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overridable with no body here; calling it on this class does nothing.
    ''' </summary>
    Public Overridable Sub Clear()
    End Sub

    ''' <summary>
    ''' Shows the preview modally; control returns once the preview form is closed.
    ''' </summary>
    Public Sub PreviewPrint()
        If print IsNot Nothing Then
            print.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Prepares each print run. It creates fonts and pen, points curItem at the first node, and
    ''' applies margins and paper size on the first run only. It resets the page counters so preview
    ''' and printing can repeat.
    ''' </summary>
    Protected Overridable Sub BeginPrint(sender As Object, e As PrintEventArgs)
        fontCaption = New System.Drawing.Font("宋体", 18, FontStyle.Bold)
        fontTitle = New System.Drawing.Font("宋体", 11, FontStyle.Bold)
        fontHead = New System.Drawing.Font("宋体", 9)
        fontTail = New System.Drawing.Font("宋体", 9)
        fontData = New System.Drawing.Font("宋体", 9)
        fbFont = New System.Drawing.Font("宋体", 9, FontStyle.Bold)
        boldPen = New Pen(Color.Black, 1)  '加粗线型 
        ' Printing starts at the tree's first node, and its own level index is zeroed for
        ' GetNextItem's walk.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        ' isfirst gates this block, so a later change to m_landScape is not pushed to the document
        ' by this code.
        If Not isfirst Then
            print.docPrint.DefaultPageSettings.Margins.Right = 50
            print.docPrint.DefaultPageSettings.Margins.Left = 50
            print.docPrint.DefaultPageSettings.Margins.Top = 50
            print.docPrint.DefaultPageSettings.Margins.Bottom = 50
            ' PaperSize takes hundredths of an inch, so 827 x 1169 is 8.27 x 11.69 inches. The
            ' 50-unit margins are half an inch.
            print.docPrint.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 827, 1169) 'A4纸210*297mm
            If Me.m_landScape Then
                print.docPrint.DefaultPageSettings.Landscape = True
            End If
            isfirst = True
        End If
        '重新开始计算有几页
        needCalcHeight = True
        ' Page numbering restarts with each run, together with the printed-row count.
        thisPage = 1
        printed = 0
    End Sub
    ''' <summary>
    ''' Disposes what BeginPrint created. Every font and the pen must be recreated by the next
    ''' BeginPrint before any further drawing.
    ''' </summary>
    Protected Overridable Sub EndPrint(sender As Object, e As PrintEventArgs)
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()
        fbFont.Dispose()
        boldPen.Dispose()
        Return
    End Sub
    ''' <summary>
    ''' Empty here; each page is drawn by an override.
    ''' </summary>
    Protected Overridable Sub PrintPage(sender As Object, e As PrintPageEventArgs)
    End Sub

    ''' <summary>
    ''' Empty here, so page settings are not changed per page unless overridden.
    ''' </summary>
    Protected Overridable Sub QueryPageSettings(sender As Object, e As QueryPageSettingsEventArgs)
        Return
    End Sub
    '打印报表名
    Protected Friend Sub PrintCaption(ByRef gdi As Graphics)
        ' Draws the report title centred in a band as wide as the margin and iCaption tall at the
        ' cursor, then moves curY below the band.
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString(m_titleName, fontCaption, Brushes.Black, rect, fmt)
        curY += iCaption
    End Sub

    ''' <summary>
    ''' Draws the head band: project text in the left four fifths and the page counter in the right
    ''' fifth, then moves curY down by iHead. For a margin width of 700 the text takes 560 units and
    ''' the counter 140 units starting 560 to the right.
    ''' </summary>
    Protected Friend Sub PrintHead(ByRef gdi As Graphics)
        rect.X = curX
        rect.Y = curY
        ' Four fifths of the printable width is left for the project text.
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        '获取工程名称
        Dim prjName As String = Me.GetProjeName

        ' Three cases: no project text, a fixed section label offset 220 units right, or the
        ' project name fetched above.
        If m_isShowProjectName Then
            ' The complex title draws at curX + 220 with the same width, so its rectangle reaches
            ' 220 units past the text area.
            If m_isComplexTitle Then
                '当前工程信息
                Dim curPrjRect As New RectangleF(curX + 220, rect.Y, rect.Width, rect.Height)
                gdi.DrawString("标段:清单库", fontHead, Brushes.Black, curPrjRect, fmt)
            Else
                gdi.DrawString("工程名称:" & prjName, fontHead, Brushes.Black, rect, fmt)
            End If
        Else
            ' Draws an empty string, so the band stays but shows nothing on the left.
            gdi.DrawString("", fontHead, Brushes.Black, rect, fmt)
        End If
        '页码
        rect.X = curX + rect.Width
        ' The counter rectangle starts where the text area ends and is right aligned.
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        ' The remaining fifth of the width; together the two rectangles cover the margin width.
        rect.Width = margin.Width / 5
        rect.Height = iHead
        ' The total comes from print.pages, so GetAllpages or GetZdyAllpages must run before the
        ' first page is drawn, or the total shows whatever count was left from before.
        gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)
        curY += iHead
    End Sub
    ''' <summary>
    ''' Draws the footer label with the page number right aligned just below iTailY. It does not
    ''' change curY, so the next page's cursor is not affected.
    ''' </summary>
    Protected Friend Sub PrintTail(ByRef gdi As Graphics)
        rect.X = curX
        ' Anchored to iTailY rather than curY, so the footer sits at the same height on every page
        ' however full the page is.
        rect.Y = iTailY + 2
        rect.Width = margin.Width
        rect.Height = iTail
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)
    End Sub
    ''' <summary>
    ''' 获取工程信息
    ''' </summary>
    Public Sub GetProjectSettingInformation(ByRef prjName As String, ByRef sjdw As String,
                                            ByRef jzdw As String, ByRef bzr As String, ByRef shr As String)
        ' Reads the five project values by their fixed keys through
        ' DBOperationClass.GetPrj_Information and returns them through the ByRef parameters.
        prjName = DBOperationClass.GetPrj_Information("工程名称")
        sjdw = DBOperationClass.GetPrj_Information("设计单位")
        jzdw = DBOperationClass.GetPrj_Information("建筑单位")
        bzr = DBOperationClass.GetPrj_Information("编制人员")
        shr = DBOperationClass.GetPrj_Information("审核人员")
    End Sub
    '第一页要打印工程信息
    Protected Sub FirstPrint(prjName As String, sjdw As String, jsdw As String,
                             bzr As String, shr As String, ByRef gdi As Graphics)
        ' Draws a cover page: a centred heading, then six caption/value rows with an underline
        ' under each value. Both fonts are created here and disposed at the end, while boldPen
        ' must still be alive from BeginPrint.
        Dim bigFont As New Font("宋体", 25, FontStyle.Bold)
        Dim boldFont As New Font("宋体", 15, FontStyle.Bold)
        ' Font heights are taken for this Graphics and stored as Integer, which rounds them to
        ' whole units.
        Dim captionHeight As Integer = bigFont.GetHeight(gdi)
        Dim boldFontHeight As Integer = boldFont.GetHeight(gdi)
        Dim dateOfPrint As String
        dateOfPrint = Date.Now.Date.ToString("D")
        ' Fetches project data only when all five values arrive empty. If even one is supplied,
        ' the others stay as passed, blanks included.
        If (String.IsNullOrEmpty(prjName) AndAlso String.IsNullOrEmpty(sjdw)) AndAlso (String.IsNullOrEmpty(jsdw) AndAlso String.IsNullOrEmpty(bzr)) AndAlso String.IsNullOrEmpty(shr) Then
            GetProjectSettingInformation(prjName, sjdw, jsdw, bzr, shr)
        End If
        Dim caption(5) As String
        caption(0) = "工程名称："
        caption(1) = "设计单位："
        caption(2) = "建设单位："
        caption(3) = "编制人："
        caption(4) = "审核人："
        caption(5) = "打印日期："
        Dim strInfo(5) As String
        strInfo(0) = prjName
        strInfo(1) = sjdw
        strInfo(2) = jsdw
        strInfo(3) = bzr
        strInfo(4) = shr
        strInfo(5) = dateOfPrint

        ' Moves the shared cursor to the margin's top-left corner, discarding any position the
        ' caller had set.
        curX = Me.margin.Left
        curY = Me.margin.Y
        rect.X = curX
        rect.Y = curY
        rect.Width = Me.margin.Width
        rect.Height = captionHeight + 2
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("工程量计算式", bigFont, Brushes.Black, rect, fmt)
        ' The block of rows starts 20% of the margin height below the top and 10% of the width in
        ' from the left. With a margin height of 1069, that is about 213.8 units down.
        curY = curY + Me.margin.Height * 0.2
        curX = curX + Me.margin.Width * 0.1
        '打印信息
        Dim captionWidth As Integer = 150, infoWidth As Integer = (Me.margin.Width - captionWidth) * 0.8

        ' Each row moves down 30 units, draws caption and value, then moves down by the text
        ' height and underlines the value. Every row thus takes 30 plus the bold font height. With
        ' captionWidth 150 and a 727-wide margin, infoWidth is (727-150)*0.8 = 461.6, stored as
        ' Integer 462.
        For i = 0 To caption.Length - 1
            curY += 30
            rect.X = curX
            rect.Y = curY
            rect.Width = captionWidth
            rect.Height = boldFontHeight + 2
            fmt.FormatFlags = 0
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            gdi.DrawString(caption(i), boldFont, Brushes.Black, rect, fmt)
            rect.X = curX + captionWidth
            rect.Y = curY
            rect.Width = infoWidth
            rect.Height = boldFontHeight + 2
            fmt.FormatFlags = 0
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Near
            gdi.DrawString(strInfo(i), boldFont, Brushes.Black, rect, fmt)
            '底下划线
            curY += boldFontHeight
            ' The underline spans only the value column, from the caption's right edge to the end
            ' of the value width.
            gdi.DrawLine(boldPen, curX + captionWidth, curY, curX + captionWidth + infoWidth, curY)
        Next
        ' Disposed here because only this call uses these two fonts.
        bigFont.Dispose()
        boldFont.Dispose()
    End Sub
    '函数功能：获取下一个数据项，如果没有了则返回nothing
    Public Function GetNextItem(ByVal Item As TreeListNode) As TreeListNode
        ' Returns the next node in depth-first pre-order, or Nothing after the last root, keeping
        ' each level's sibling position in itemIdx. Example: roots A (children A1, A2) and B. A
        ' gives A1; A1 gives A2; A2 climbs to A and gives B; B gives Nothing.
        If Item.HasChildren Then '有子节点则取第一个子节点
            Dim curItem As TreeListNode = Item.Items(0)
            itemIdx(curItem.Level) = 0
            Return curItem
        Else '取下一个，如果没有则取父节点的下一个，一直到根节点
            ' Leaf case: climb until some ancestor level has a next sibling. Each level passed
            ' through gets its index reset, so the next descent at that level starts from 0.
            Dim parent As TreeListNode = Item
            Do
                ' Moves to the next sibling at this node's level. This relies on itemIdx holding
                ' the node's real sibling position, which is true when the walk began at
                ' data.Items(0) and only GetNextItem has moved it.
                itemIdx(parent.Level) += 1
                If parent.Level = 0 Then '到根了
                    ' Root level: past the last root the walk ends and itemIdx(0) is zeroed, so
                    ' the next walk starts clean.
                    If itemIdx(parent.Level) > data.Nodes.Count - 1 Then
                        itemIdx(0) = 0   '清零
                        Return Nothing  '到结束了
                    Else
                        Return data.Items(itemIdx(parent.Level))
                    End If
                Else
                    Dim cur As TreeListNode = parent.ParentNode
                    ' This level has no more siblings. Reset its index and go up one level; the
                    ' next loop pass advances the parent's position.
                    If itemIdx(parent.Level) > cur.Items.Count - 1 Then
                        itemIdx(parent.Level) = 0   '继续向上搜寻 搜索上一级，如果上一个级没有的话接着往上推
                        parent = cur
                    Else
                        Return cur.Items(itemIdx(parent.Level))
                    End If
                End If
            Loop
        End If
    End Function
    ''' <summary>
    ''' Counts pages for a report mode by simulating the layout on ally. A row that fits is added
    ''' and the walk moves on. A row that does not fit closes a page, and the same row is tried
    ''' again on a fresh page. The final increment counts the last, partly filled page, so the count
    ''' is at least 1.
    ''' </summary>
    Public Sub GetAllpages(ByVal gdi As Graphics, reporMode As ReportMode)
        print.pages = 0
        Dim pgzd As Boolean = False   '可以分页标志 true 可以分页 false 不能分业 
        allx = curX
        ally = curY
        ' Fresh-page start: caption, the fixed iTitle header height, head band and 1 unit. The
        ' mode overload of GetDataHeight compares against the same sum to spot the first row of a
        ' page.
        ally += iCaption + iTitle + iHead + 1 '去掉表头 

        ' Zeroes the counting copy of the level indexes. The walk itself moves itemIdx through
        ' GetNextItem, which ends with itemIdx(0) back at 0.
        For i = 0 To allItemIdx.Length - 1
            allItemIdx(i) = 0
        Next i

        ' The walk starts at data.Items(0), so the tree must hold at least one node.
        Dim dataItem As TreeListNode = data.Items(0)
        While dataItem IsNot Nothing
            pgzd = GetDataHeight(gdi, dataItem, reporMode)   '获取实际占用的高度
            ' GetDataHeight returns True when the row was placed (ally already advanced) and False
            ' when it must go to the next page.
            If pgzd Then '不能分页
                '获取下一个
                dataItem = GetNextItem(dataItem)
            Else '分页
                '到头了，算一页 
                print.pages += 1
                '新页重新开始，从表头开始
                allx = curX
                ally = curY
                ally += iCaption + iTitle + iHead + 1
            End If
        End While
        ' Counts the page holding the last rows. An empty walk still yields 1.
        print.pages += 1
    End Sub

    ''' <summary>
    ''' Page count without a mode, using the header height that CalcTitle measures from the captions
    ''' instead of the fixed iTitle, so multi-line captions push the first row down. Apart from that
    ''' it follows the mode overload.
    ''' </summary>
    Public Sub GetAllpages(ByVal gdi As Graphics)
        print.pages = 0
        Dim pgzd As Boolean = False   '可以分页标志 true 可以分页 false 不能分业 
        allx = curX
        ally = curY

        ' Measures the header once; every page restart reuses titleHeight. CalcTitle overwrites
        ' rect and fmt.
        Dim titleHeight As Single = CalcTitle(gdi, ally)
        ally += iCaption + titleHeight + iHead + 1 '去掉表头 

        For i = 0 To allItemIdx.Length - 1
            allItemIdx(i) = 0
        Next i

        Dim dataItem As TreeListNode = data.Items(0)
        While dataItem IsNot Nothing
            ' The first-row check in the overload without a mode compares with this same start
            ' value, so an oversized row is accepted on a fresh page rather than looping.
            pgzd = GetDataHeight(gdi, dataItem)   '获取实际占用的高度
            If pgzd Then '不能分页
                '获取下一个
                dataItem = GetNextItem(dataItem)
            Else '分页
                '到头了，算一页 
                print.pages += 1
                '新页重新开始，从表头开始
                allx = curX
                ally = curY
                ally += iCaption + titleHeight + iHead + 1
            End If
        End While
        ' Counts the last, partly filled page.
        print.pages += 1
    End Sub
    ''' <summary>
    ''' Counts pages when a long cell may be split across pages. The split state (start index,
    ''' length, end flag, split column and row) passes through CalcAllPagesZdyDataHeight by
    ''' reference. A row still being split is fed in again on a new page until its text is used up.
    ''' marginSize is the space kept free at the bottom of the margin.
    ''' </summary>
    Public Sub GetZdyAllpages(ByVal gdi As Graphics, enableHeight As Single, marginSize As Single)
        print.pages = 0
        Dim pgzd As Boolean = False   '可以分页标志 true 可以分页 false 不能分业 
        allx = curX
        ally = curY
        '去掉表头 
        ally += iCaption + iHead + 1
        ' Here the header height is measured after caption and head, and added afterwards. The
        ' start value equals the one GetAllpages without a mode uses.
        Dim titleHeight As Single = CalcTitle(gdi, ally)
        ally += titleHeight

        For i = 0 To allItemIdx.Length - 1
            allItemIdx(i) = 0
        Next i

        Dim dataItem As TreeListNode = data.Items(0)
        ' Character position inside the split cell where the next piece begins, and the length of
        ' the last piece placed. Both stay 0 while no cell is being split.
        Dim strContentStartIndex As Integer = 0
        Dim len As Integer = 0
        Dim isEnd As Boolean = False
        Dim formerFieldIndex As Integer = -1
        Dim formerTreelistViewItem As TreeListNode = Nothing
        While dataItem IsNot Nothing
            Dim fieldIndex2 As Integer = -1
            ' fieldIndex2 is reset to -1 on every call and set only when a cell is being split or
            ' continued.
            pgzd = CalcAllPagesZdyDataHeight(dataItem, marginSize, gdi, fieldIndex2, strContentStartIndex, len, isEnd, formerFieldIndex, formerTreelistViewItem)   '获取实际占用的高度
            If pgzd Then '不能分页
                ' The cursor moves only for printable levels; deeper nodes return True from the
                ' check without taking space.
                If dataItem.Level <= Me.level Then ally += actualHeight + 1
            Else '分页
                '到头了，算一页 
                print.pages += 1
                ' Overflow carried to the next page: how far ally lies past the usable height
                ' (margin height less marginSize). With height 1000, reserve 40 and ally 980 that
                ' is +20; with ally 950 it is -10.
                Dim offsetRows As Single = ally - (Me.margin.Height - marginSize)
                '新页重新开始，从表头开始
                allx = curX
                ally = curY
                ally += iCaption + titleHeight + iHead + 1 + offsetRows
                Continue While
            End If

            Dim isSkip = False 'false 不忽略 true，忽略 
            ' -1 means the row fitted whole; isEnd means the split text is used up. In both cases
            ' the split counters are cleared and the walk moves to the next node.
            If fieldIndex2 = -1 OrElse isEnd Then  '表示遍历过，在进行下一个的时候需要重新计算 表头是重新开始的
                strContentStartIndex = 0
                len = 0
                isEnd = False
                isSkip = True
            Else
                isSkip = False
            End If
            ' A piece of a split cell was placed but text remains, so a page is closed and the
            ' same node is measured again from the new start index.
            If isSkip = False Then
                print.pages += 1
                Dim offsetRows As Single = ally - (Me.margin.Height - marginSize)
                '新页重新开始，从表头开始
                allx = curX
                ally = curY
                ally += iCaption + titleHeight + iHead + 1 + offsetRows
            Else
                dataItem = GetNextItem(dataItem)
            End If
        End While
        ' Counts the last page, so the result is at least 1.
        print.pages += 1
    End Sub

    ''' <summary>
    ''' Counting-side height check that may split one cell's text across pages, advancing the ByRef
    ''' split state. It returns True when the row, or a piece of it, is placed, and False when not
    ''' even one character fits, so the caller starts a new page. fieldIndex reports which column is
    ''' split or continued, and formerFieldIndex/formerTreelistViewItem remember that cell for the
    ''' next page.
    ''' </summary>
    Protected Function CalcAllPagesZdyDataHeight(dataItem As TreeListNode, marginSize As Single, ByRef gdi As Graphics, ByRef fieldIndex As Integer, ByRef strContentStartIndex As Integer, ByRef len As Integer, ByRef isEnd As Boolean, ByRef formerFieldIndex As Integer, ByRef formerTreelistViewItem As TreeListNode) As Boolean
        ' Reset so the caller sees -1 unless this call splits or continues a cell.
        fieldIndex = -1
        '需要求的条目大于需要打印的条目大小
        If dataItem.Level > Me.level Then Return True
        ' Starts the row at the minimum height and raises it for each taller cell. Unlike
        ' CalcZdyDataHeight, fields' actualHeight values are not reset to iData first.
        actualHeight = Me.iData  '一行实际占用的高度
        Dim i As Integer
        ' Measuring uses LineLimit, so only whole lines that fit the layout count toward the
        ' measured height.
        fmt.FormatFlags = StringFormatFlags.LineLimit    '不折行
        For i = 0 To fields.Length - 1 '求出加上每一个数据项后占用的高度，如果大于合理的高度（可用高度），则停止
            '判断是否折行
            If Not fields(i).AutoWrap OrElse dataItem.SubItems.Count <= i OrElse dataItem.SubItems(i).Text = "" Then Continue For
            ' Measuring uses the column's own alignments and width so the height matches how the
            ' cell is drawn. Cells beyond the node's SubItems, empty cells and non-wrapping fields
            ' are skipped.
            fmt.Alignment = fields(i).Alignment
            fmt.LineAlignment = fields(i).LineAlignment
            measureSize.Width = fields(i).width  '一行实际占用的高度
            ' Measures the full cell text at the column width; the overflow test below uses this
            ' height.
            actualSize = gdi.MeasureString(dataItem.SubItems(i).Text, fontData, measureSize, fmt)
            fields(i).actualHeight = actualSize.Height
            ' The cell would cross into the footer.
            If ally + actualSize.Height + 1 > iTailY Then
                ' At the top of a page, with only caption, head and title above, the cell is
                ' accepted whole even though it overflows. Splitting would not help, and the
                ' caller would otherwise loop.
                If ally <= margin.Top + iCaption + iHead + iTitle + 1 Then
                    '一个cell都容不下，可以分页吗？
                    actualHeight = actualSize.Height
                    Return True
                Else
                    '放不下了，到页末了;
                    fieldIndex = i
                    ' Remembers which cell is being split so the next page recognises its
                    ' continuation.
                    formerFieldIndex = i
                    formerTreelistViewItem = dataItem
                End If

                Dim text As String = dataItem.SubItems(i).Text
                ' Skips the characters placed on earlier pages. On the first split both values are
                ' 0, so measuring starts at character 0.
                strContentStartIndex += len
                Dim validate As Boolean = False
                ' Grows the piece one character at a time until its height exceeds the room left
                ' (margin height minus ally minus marginSize). If six characters measure taller
                ' than the room and five do not, len becomes 5.
                For substringLen = 1 To text.Length - strContentStartIndex
                    ' The room is measured from the margin height, not iTailY, and marginSize is
                    ' kept free below the piece.
                    If gdi.MeasureString(text.Substring(strContentStartIndex, substringLen), fontData, measureSize, fmt).Height > (margin.Height - ally - marginSize) Then
                        len = substringLen - 1
                        If len <> 0 Then
                            fields(i).actualHeight = gdi.MeasureString(text.Substring(strContentStartIndex, len), fontData, measureSize, fmt).Height
                            actualHeight = fields(i).actualHeight
                        End If
                        validate = True
                        Exit For
                    End If
                Next

                ' The remaining text fits whole, so this piece ends the split: isEnd is set and
                ' the remembered row is cleared.
                If Not validate Then
                    len = text.Length - strContentStartIndex
                    fields(i).actualHeight = gdi.MeasureString(text.Substring(strContentStartIndex, len), fontData, measureSize, fmt).Height
                    actualHeight = fields(i).actualHeight
                    isEnd = True
                    formerTreelistViewItem = Nothing
                End If

                ' Not one character fits: clear the split state and return False so the caller
                ' starts a new page before retrying the row.
                If len = 0 Then
                    fieldIndex = -1
                    strContentStartIndex = 0
                    isEnd = False
                    Return False
                End If
                Return True
            Else
                ' Continuation on a later page: the same row, matched by cell text, and the same
                ' column. The rest of the text after start + len is measured, and the split is
                ' marked finished.
                If Me.IsSameTreelistviewItem(formerTreelistViewItem, dataItem) AndAlso formerFieldIndex <> -1 AndAlso formerFieldIndex = i Then
                    '当前item分为几次打印
                    Dim text = dataItem.SubItems(formerFieldIndex).Text
                    ' Moves past the piece placed on the previous page. After a 5-character first
                    ' piece, start becomes 5 and len becomes the text length minus 5.
                    strContentStartIndex += len
                    len = text.Length - strContentStartIndex
                    ' The row height grows only when the leftover text is taller than what the row
                    ' already needs.
                    If Me.actualHeight < gdi.MeasureString(text.Substring(strContentStartIndex, len), fontData, measureSize, fmt).Height Then
                        fields(i).actualHeight = gdi.MeasureString(text.Substring(strContentStartIndex, len), fontData, measureSize, fmt).Height
                        Me.actualHeight = fields(i).actualHeight
                    End If
                    fieldIndex = i
                    formerFieldIndex = -1
                    isEnd = True
                    formerTreelistViewItem = Nothing
                Else
                    ' Ordinary fitting cell: the row height becomes the tallest cell so far.
                    If actualHeight < actualSize.Height Then
                        actualHeight = actualSize.Height
                        fields(i).actualHeight = actualSize.Height
                    End If
                End If
            End If
        Next
        Return True
    End Function

    '求出打印完当前项目在打印完后，下一页的起始打印x, y
    Protected Function CalcZdyDataHeight(marginSize As Single, ByRef gdi As Graphics, ByRef fieldIndex As Integer, ByRef strContentStartIndex As Integer, ByRef len As Integer, ByRef isEnd As Boolean, ByRef formerFieldIndex As Integer, ByRef formerTreelistViewItem As TreeListNode) As Boolean
        ' Drawing-side twin of CalcAllPagesZdyDataHeight: it measures curItem against curY with
        ' the same ByRef split state and the same return meanings. A print routine can call it
        ' once per page to place successive pieces of a long cell.
        fieldIndex = -1
        '需要求的条目大于需要打印的条目大小
        If curItem.Level > Me.level Then Return True
        ' Every field starts at the minimum row height, so cells skipped below keep iData instead
        ' of a height left from the previous row.
        actualHeight = Me.iData  '一行实际占用的高度
        Dim i As Integer
        For i = 0 To fields.Length - 1
            fields(i).actualHeight = actualHeight
        Next i
        ' LineLimit keeps measured heights to whole lines that fit.
        fmt.FormatFlags = StringFormatFlags.LineLimit    '不折行
        For i = 0 To fields.Length - 1 '求出加上每一个数据项后占用的高度，如果大于合理的高度（可用高度），则停止
            '判断是否折行
            If Not fields(i).AutoWrap OrElse curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then Continue For
            fmt.Alignment = fields(i).Alignment
            fmt.LineAlignment = fields(i).LineAlignment
            measureSize.Width = fields(i).width  '一行实际占用的高度
            actualSize = gdi.MeasureString(curItem.SubItems(i).Text, fontData, measureSize, fmt)
            fields(i).actualHeight = actualSize.Height
            ' Overflow is tested against the footer line from the current drawing position.
            If curY + actualSize.Height + 1 > iTailY Then
                If curY <= margin.Top + iCaption + iHead + iTitle + 1 Then
                    '一个cell都容不下，可以分页吗？
                    Me.actualHeight = actualSize.Height
                    Return True
                Else
                    '放不下了，到页末了;
                    fieldIndex = i
                    formerFieldIndex = i
                    formerTreelistViewItem = curItem
                End If

                Dim text As String = curItem.SubItems(i).Text
                strContentStartIndex += len
                Dim validate As Boolean = False
                ' This local exists only inside the overflow branch. It carries the piece height
                ' into both the field and Me.actualHeight; outside the branch, actualHeight names
                ' the field again.
                Dim actualHeight As Single = 0
                For substringLen = 1 To text.Length - strContentStartIndex
                    ' Room for the piece is the margin height minus curY minus the bottom reserve.
                    ' Characters are added until the next one would not fit.
                    If gdi.MeasureString(text.Substring(strContentStartIndex, substringLen), fontData, measureSize, fmt).Height > (margin.Height - Me.curY - marginSize) Then
                        len = substringLen - 1
                        If len <> 0 Then
                            actualHeight = gdi.MeasureString(text.Substring(strContentStartIndex, len), fontData, measureSize, fmt).Height
                            fields(i).actualHeight = actualHeight
                            Me.actualHeight = actualHeight
                        End If
                        validate = True
                        Exit For
                    End If
                Next

                If Not validate Then
                    len = text.Length - strContentStartIndex
                    actualHeight = gdi.MeasureString(text.Substring(strContentStartIndex, len), fontData, measureSize, fmt).Height
                    fields(i).actualHeight = actualHeight
                    Me.actualHeight = actualHeight
                    isEnd = True
                    formerTreelistViewItem = Nothing
                End If

                If len = 0 Then
                    fieldIndex = -1
                    strContentStartIndex = 0
                    isEnd = False
                    Return False
                End If
                Return True
            Else '放得下，放下了，再接着看，放下一组试下,确定放不放的下这一组
                ' The split cell continues on this page. From the saved start plus the previous
                ' piece length, the rest of the text is measured, and the flags are set so the
                ' caller knows the split is finished.
                If Me.IsSameTreelistviewItem(formerTreelistViewItem, curItem) AndAlso formerFieldIndex <> -1 AndAlso formerFieldIndex = i Then
                    '当前item分为几次打印
                    Dim text = curItem.SubItems(formerFieldIndex).Text
                    strContentStartIndex += len
                    len = text.Length - strContentStartIndex
                    If Me.actualHeight < gdi.MeasureString(text.Substring(strContentStartIndex, len), fontData, measureSize, fmt).Height Then
                        fields(i).actualHeight = gdi.MeasureString(text.Substring(strContentStartIndex, len), fontData, measureSize, fmt).Height
                        Me.actualHeight = fields(i).actualHeight
                    End If
                    fieldIndex = i
                    formerFieldIndex = -1
                    isEnd = True
                    formerTreelistViewItem = Nothing
                Else
                    ' Here actualHeight is the field, so the row height becomes the tallest
                    ' fitting cell.
                    If actualHeight < actualSize.Height Then
                        actualHeight = actualSize.Height
                        fields(i).actualHeight = actualSize.Height
                    End If
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compares two rows by the text of every cell, not by reference. Two different rows with
    ''' identical cell texts count as the same, and a Nothing argument gives False.
    ''' </summary>
    Private Function IsSameTreelistviewItem(formerTreeListviewItem As TreeListNode, nextTreeListviewItem As TreeListNode) As Boolean
        If formerTreeListviewItem Is Nothing OrElse nextTreeListviewItem Is Nothing Then Return False
        ' Rows with a different number of cells are never the same.
        If formerTreeListviewItem.SubItems.Count <> nextTreeListviewItem.SubItems.Count Then Return False
        For i As Integer = 0 To formerTreeListviewItem.SubItems.Count - 1
            Dim formerField = formerTreeListviewItem.SubItems(i).Text
            Dim nextField = nextTreeListviewItem.SubItems(i).Text
            ' The explicit Nothing checks keep a Nothing cell text distinct from an empty one.
            ' VB's <> on strings would treat Nothing and "" as equal.
            If formerField Is Nothing AndAlso nextField Is Nothing Then
                Continue For
            End If
            If formerField Is Nothing AndAlso Not nextField Is Nothing Then
                Return False
            End If
            If Not formerField Is Nothing AndAlso nextField Is Nothing Then
                Return False
            End If
            ' Plain string inequality; it follows the project's Option Compare setting.
            If formerField <> nextField Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns the header height: the tallest caption measured at its field width, at least iTitle,
    ''' plus 4 and then 2. With iTitle 20 and a tallest caption of 33.4, hg is 33.4, ret becomes 37
    ''' (37.4 rounded to Integer), and the result is 39. It overwrites rect and fmt; y only sets
    ''' rect.Y.
    ''' </summary>
    Private Function CalcTitle(ByVal gdi As Graphics, y As Single) As Single
        Dim fieldX As Single = curX
        rect.Y = y + 2
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        ' iTitle is the floor, so one-line captions still reserve the configured title height.
        Dim hg As Single = iTitle
        '求出所需高度
        For i As Integer = 0 To fields.Length - 1
            rect.X = fieldX
            rect.Width = fields(i).width

            ' Captions are measured centred in the title font with no LineLimit, at exactly the
            ' field width they are drawn in.
            Dim su As SizeF = gdi.MeasureString(fields(i).title, fontTitle,
                                  rect.Width, fmt)
            '求最高的一个表头
            rect.Height = su.Height

            hg = Math.Max(hg, su.Height)
            fieldX = fieldX + fields(i).width
        Next
        ' ret is Integer, so adding hg + 4 rounds to a whole unit before the final 2 is added.
        Dim ret As Integer = 0
        ret += hg + 4
        ret += 2
        Return ret
    End Function
    ''' <summary>
    ''' Measures text str in the 9-point 宋体 font and reports a height through maxh or the ByRef
    ''' Height. i is a column number held as a string and converted where it is used. A nonzero
    ''' Height on entry is used as the layout width and is replaced with the measured height.
    ''' </summary>
    Protected Function CalcHeight(ByRef gdi As Graphics, i As String, str As String, Optional ByRef Height As Single = 0) As Boolean
        ' Column "1" is measured centred both ways; any other column uses its field's alignments.
        ' i must therefore be numeric text.
        If CDbl(i) = 1 Then
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
        Else
            fmt.Alignment = fields(i).Alignment
            fmt.LineAlignment = fields(i).LineAlignment
        End If

        ' A nonzero Height supplies the measuring width instead of the field's width.
        If Not Height = 0 Then
            measureSize.Width = Height  '一行实际占用的高度
        Else
            measureSize.Width = fields(i).width  '一行实际占用的高度
        End If

        fmt.FormatFlags = StringFormatFlags.LineLimit    '不折行
        ' A separate font is created and disposed for this one measurement, so the call does not
        ' need BeginPrint's fonts.
        Using measureFont As New Font("宋体", 9)
            actualSize = gdi.MeasureString(str, measureFont, measureSize, fmt)
        End Using

        ' Without a width override, the measured height only raises maxh. With one, the height is
        ' passed back through Height.
        If Height = 0 Then
            If maxh < actualSize.Height Then   '这里计算该项目占多少行,因为是折行显示，可能占多行//多个
                maxh = actualSize.Height
            End If
        Else
            Height = actualSize.Height
        End If
        ' maxh is then set from the text length alone: 15 units per 60 characters, plus one line.
        ' For example, 90 characters give 15 * (1.5 + 1) = 37.5.
        Dim iHg As Double
        iHg = str.Length
        maxh = 15 * (iHg / 60 + 1)

    End Function
    '求出打印完当前项目在打印完后，下一页的起始打印x, y
    Protected Function CalcDataHeightDORLETOR(ByRef gdi As Graphics) As Boolean
        '需要求的条目大于需要打印的条目大小
        If curItem.Level > Me.level Then Return True
        ' Variant of CalcDataHeight for a layout whose cells from index 8 on feed print columns 6
        ' onward. Column i reads cell i for i < 6 and cell i + 2 after that, so cells 6 and 7 are
        ' never measured. It returns True when the row fits and False when it must move to the
        ' next page.
        actualHeight = Me.iData  '一行实际占用的高度
        fmt.FormatFlags = StringFormatFlags.LineLimit    '不折行
        For i As Integer = 0 To fields.Length - 1 '求出加上每一个数据项后占用的高度，如果大于合理的高度（可用高度），则停止
            '判断是否折行
            If i < 6 Then
                ' Columns below 6 map straight onto cells 0 to 5. Missing or empty cells are
                ' skipped.
                If Not fields(i).AutoWrap OrElse curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then Continue For
            Else
                ' From column 6 on, the cell two positions further along is checked, so the node
                ' needs at least i + 3 cells for column i to count.
                If Not fields(i).AutoWrap OrElse curItem.SubItems.Count <= i + 2 OrElse curItem.SubItems(i + 2).Text = "" Then Continue For
            End If

            fmt.Alignment = fields(i).Alignment
            fmt.LineAlignment = fields(i).LineAlignment
            measureSize.Width = fields(i).width  '一行实际占用的高度
            ' Measures the same shifted cell at field i's width.
            If i < 6 Then
                actualSize = gdi.MeasureString(curItem.SubItems(i).Text, fontData, measureSize, fmt)
            Else
                actualSize = gdi.MeasureString(curItem.SubItems(i + 2).Text, fontData, measureSize, fmt)
            End If

            ' If a cell would cross the footer, the row is moved to the next page, unless nothing
            ' but the header sits above it on this page.
            If curY + actualSize.Height + 1 > iTailY Then
                ' Top-of-page test: curY has not moved past caption, head and title, so the
                ' oversized row is accepted to avoid an endless page break.
                If curY <= margin.Top + iCaption + iHead + iTitle + 1 Then
                    '一个cell都容不下，可以分页吗？
                    actualHeight = actualSize.Height
                    Return True
                Else
                    '放不下了，到页末了;
                    Return False
                End If

            Else
                fields(i).actualHeight = actualSize.Height
                If actualHeight < actualSize.Height Then
                    actualHeight = actualSize.Height
                End If
            End If
        Next
        Return True
    End Function

    '求出打印完当前项目在打印完后，下一页的起始打印x, y
    Protected Function CalcDataHeight(ByRef gdi As Graphics) As Boolean
        ' Standard fit check for curItem at curY. It raises actualHeight to the tallest wrapped
        ' cell and returns False as soon as a cell would cross iTailY, unless the row is first on
        ' the page. The caller adds actualHeight + 1 to curY only after a True result.
        Dim i As Integer
        '需要求的条目大于需要打印的条目大小
        If curItem.Level > Me.level Then Return True
        actualHeight = Me.iData  '一行实际占用的高度
        ' Every field starts at iData, so skipped cells print with the minimum height rather than
        ' a height left from the previous row.
        For i = 0 To fields.Length - 1
            fields(i).actualHeight = actualHeight
        Next i
        fmt.FormatFlags = StringFormatFlags.LineLimit    '不折行
        For i = 0 To fields.Length - 1 '求出加上每一个数据项后占用的高度，如果大于合理的高度（可用高度），则停止
            '判断是否折行
            If Not fields(i).AutoWrap OrElse curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then Continue For
            fmt.Alignment = fields(i).Alignment
            fmt.LineAlignment = fields(i).LineAlignment
            measureSize.Width = fields(i).width  '一行实际占用的高度
            actualSize = gdi.MeasureString(curItem.SubItems(i).Text, fontData, measureSize, fmt)

            ' One overflowing cell decides for the whole row; the remaining cells are not
            ' measured.
            If curY + actualSize.Height + 1 > iTailY Then
                If curY <= margin.Top + iCaption + iHead + iTitle + 1 Then
                    '一个cell都容不下，可以分页吗？
                    actualHeight = actualSize.Height
                    Return True
                Else
                    '放不下了，到页末了;
                    Return False
                End If

            Else
                ' Per-column heights are kept so drawing can size each cell, while actualHeight
                ' holds the row's maximum.
                fields(i).actualHeight = actualSize.Height
                If actualHeight < actualSize.Height Then
                    actualHeight = actualSize.Height
                End If
            End If
        Next
        Return True
    End Function

    '详细计算式教正求出打印完当前项目在打印完后，下一页的起始打印x, y
    Protected Function CalcDetailDataHeight(ByRef gdi As Graphics) As Boolean
        '需要求的条目大于需要打印的条目大小
        If curItem.Level > Me.level Then Return True

        ' Same fit check as CalcDataHeight, except that column 1 is measured narrower, and fields'
        ' heights are not reset to iData first.
        actualHeight = Me.iData  '一行实际占用的高度
        fmt.FormatFlags = StringFormatFlags.LineLimit    '不折行
        For i As Integer = 0 To fields.Length - 1 '求出加上每一个数据项后占用的高度，如果大于合理的高度（可用高度），则停止
            '判断是否折行
            If Not fields(i).AutoWrap OrElse curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then Continue For
            fmt.Alignment = fields(i).Alignment
            fmt.LineAlignment = fields(i).LineAlignment
            ' Column 1 is measured cptNameLen units narrower than the field: a 300-wide field with
            ' the default 100 measures text at 200 and wraps sooner.
            If i = 1 Then
                measureSize.Width = fields(i).width - cptNameLen  '一行实际占用的高度
            Else
                measureSize.Width = fields(i).width  '一行实际占用的高度
            End If

            actualSize = gdi.MeasureString(curItem.SubItems(i).Text, fontData, measureSize, fmt)
            If curY + actualSize.Height + 1 > iTailY Then
                If curY <= margin.Top + iCaption + iHead + iTitle + 1 Then
                    '一个cell都容不下，可以分页吗？
                    actualHeight = actualSize.Height
                    Return True
                Else
                    '放不下了，到页末了;
                    Return False
                End If
            Else
                fields(i).actualHeight = actualSize.Height
                If actualHeight < actualSize.Height Then
                    actualHeight = actualSize.Height
                End If
            End If
        Next
        Return True
    End Function

    '求出打印完当前项目在打印完后，下一页的起始打印x, y
    Private Function GetDataHeight(ByRef gdi As Graphics, item As TreeListNode) As Boolean
        '需要求的条目大于需要打印的条目大小
        If item.Level > Me.level Then Return True

        ' Counting-side check for the overload of GetAllpages without a mode. It works like
        ' CalcDataHeight but tests and advances ally itself. True means the row is placed and ally
        ' is already past it; False means ally is unchanged and the row belongs on a new page.
        actualHeight = Me.iData  '一行实际占用的高度
        fmt.FormatFlags = StringFormatFlags.LineLimit    '不折行
        For i As Integer = 0 To fields.Length - 1 '求出加上每一个数据项后占用的高度，如果大于合理的高度（可用高度），则停止
            '判断是否折行
            If Not fields(i).AutoWrap OrElse item.SubItems.Count <= i OrElse item.SubItems(i).Text = "" Then Continue For
            fmt.Alignment = fields(i).Alignment
            fmt.LineAlignment = fields(i).LineAlignment
            measureSize.Width = fields(i).width  '一行实际占用的高度
            actualSize = gdi.MeasureString(item.SubItems(i).Text, fontData, measureSize, fmt)
            ' The overflow test runs against the footer line, as on the drawing side.
            If ally + actualSize.Height + 1 > iTailY Then
                ' ally still equals the fresh-page start the overload of GetAllpages without a mode
                ' sets, so no row is on this page yet. The row is accepted even though it overflows.
                ' Otherwise the caller would break and meet the same row again on every new page.
                If ally = curY + (iCaption + CalcTitle(gdi, ally) + iHead + 1) Then
                    '一个cell都容不下，可以分页吗？
                    actualHeight = actualSize.Height
                    ' The accepted oversized row still moves ally, so the next row sees a full
                    ' page and forces a break.
                    ally += actualHeight + 1
                    Return True
                Else
                    '放不下了，到页末了
                    Return False
                End If
            Else
                fields(i).actualHeight = actualSize.Height
                If actualHeight < actualSize.Height Then
                    actualHeight = actualSize.Height
                End If
            End If
        Next
        ' Fitting row: ally moves by the tallest cell plus 1, the same step the drawing side
        ' takes.
        ally += actualHeight + 1
        Return True
    End Function

    '求出打印完当前项目在打印完后，下一页的起始打印x, y
    Private Function GetDataHeight(ByRef gdi As Graphics, item As TreeListNode, mode As ReportMode) As Boolean
        ' Mode-aware counting check. Two modes skip a whole tree level unless that level is the
        ' print level: FBFXCSQDDEDetail skips level 3 and GJDetail skips level 2. Skipped rows
        ' return True without moving ally, as deeper-than-level rows do.
        Select Case mode
            Case ReportMode.FBFXCSQDDEDetail
                If item.Level = 3 AndAlso item.Level <> Me.level Then
                    Return True
                End If
            Case ReportMode.GJDetail
                If item.Level = 2 AndAlso item.Level <> Me.level Then
                    Return True
                End If
        End Select
        '需要求的条目大于需要打印的条目大小
        If item.Level > Me.level Then Return True


        actualHeight = Me.iData  '一行实际占用的高度
        fmt.FormatFlags = StringFormatFlags.LineLimit    '不折行
        For i As Integer = 0 To fields.Length - 1 '求出加上每一个数据项后占用的高度，如果大于合理的高度（可用高度），则停止
            '判断是否折行
            If Not fields(i).AutoWrap OrElse item.SubItems.Count <= i OrElse item.SubItems(i).Text = "" Then Continue For
            fmt.Alignment = fields(i).Alignment
            fmt.LineAlignment = fields(i).LineAlignment
            measureSize.Width = fields(i).width  '一行实际占用的高度
            actualSize = gdi.MeasureString(item.SubItems(i).Text, fontData, measureSize, fmt)
            If ally + actualSize.Height + 1 > iTailY Then
                ' First-row test against the start value of the mode overload of GetAllpages,
                ' which uses the fixed iTitle, not the measured header height.
                If ally = curY + iCaption + iTitle + iHead + 1 Then
                    '一个cell都容不下，可以分页吗？
                    actualHeight = actualSize.Height
                    ally += actualHeight + 1
                    Return True
                Else
                    '放不下了，到页末了
                    Return False
                End If
            Else
                fields(i).actualHeight = actualSize.Height
                If actualHeight < actualSize.Height Then
                    actualHeight = actualSize.Height
                End If
            End If
        Next
        ' Row placed: advance by its height plus 1.
        ally += actualHeight + 1
        Return True
    End Function

    ''' <summary>
    ''' Builds the six shared cell styles for a binary-format workbook and returns True, or False at
    ''' once for Nothing. All six share one 9-point 宋体 font and thin borders on every side with
    ''' wrapping on. They differ only in horizontal alignment and the grey fill on styles 4 to 6.
    ''' </summary>
    Public Function SetStyle(workbook As HSSFWorkbook) As Boolean
        If workbook Is Nothing Then Return False
        ' One font object is shared by every style, so changing it later changes text in all six
        ' styles.
        Dim boldFont As HSSFFont = workbook.CreateFont
        boldFont.FontName = "宋体"
        boldFont.FontHeightInPoints = 9

        ' Styles 1 to 3: centre, left and right aligned, with no fill.
        style1 = workbook.CreateCellStyle
        style1.SetFont(boldFont)
        style1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        style1.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style1.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style1.WrapText = True

        style2 = workbook.CreateCellStyle
        style2.SetFont(boldFont)
        style2.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        style2.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style2.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style2.WrapText = True

        style3 = workbook.CreateCellStyle
        style3.SetFont(boldFont)
        style3.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
        style3.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style3.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style3.WrapText = True

        ' Styles 4 to 6 repeat left, centre and right alignment with a solid 25% grey fill for
        ' highlighted rows.
        style4 = workbook.CreateCellStyle
        style4.SetFont(boldFont)
        style4.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        style4.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style4.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style4.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
        style4.FillForegroundColor = NPOI.HSSF.Util.HSSFColor.Grey25Percent.Index
        style4.WrapText = True

        style5 = workbook.CreateCellStyle
        style5.SetFont(boldFont)
        style5.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        style5.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style5.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style5.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
        style5.FillForegroundColor = NPOI.HSSF.Util.HSSFColor.Grey25Percent.Index
        style5.WrapText = True

        style6 = workbook.CreateCellStyle
        style6.SetFont(boldFont)
        style6.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
        style6.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style6.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style6.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
        style6.FillForegroundColor = NPOI.HSSF.Util.HSSFColor.Grey25Percent.Index
        style6.WrapText = True
        ' Every call replaces all six style fields. Cells styled earlier keep the style objects
        ' they were given.
        Return True
    End Function
    ''' <summary>
    ''' Same six styles for an .xlsx workbook: same font, borders, alignments and grey fill as the
    ''' binary-format overload.
    ''' </summary>
    Public Function SetStyle(workbook As XSSFWorkbook) As Boolean
        If workbook Is Nothing Then Return False
        Dim boldFont As XSSFFont = workbook.CreateFont
        boldFont.FontName = "宋体"
        boldFont.FontHeightInPoints = 9

        style1 = workbook.CreateCellStyle
        style1.SetFont(boldFont)
        style1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        style1.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style1.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style1.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style1.WrapText = True

        style2 = workbook.CreateCellStyle
        style2.SetFont(boldFont)
        style2.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        style2.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style2.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style2.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style2.WrapText = True

        style3 = workbook.CreateCellStyle
        style3.SetFont(boldFont)
        style3.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
        style3.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style3.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style3.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style3.WrapText = True

        style4 = workbook.CreateCellStyle
        style4.SetFont(boldFont)
        style4.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        style4.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style4.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style4.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style4.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
        style4.FillForegroundColor = NPOI.HSSF.Util.HSSFColor.Grey25Percent.Index
        style4.WrapText = True

        style5 = workbook.CreateCellStyle
        style5.SetFont(boldFont)
        style5.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        style5.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style5.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style5.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style5.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
        style5.FillForegroundColor = NPOI.HSSF.Util.HSSFColor.Grey25Percent.Index
        style5.WrapText = True

        style6 = workbook.CreateCellStyle
        style6.SetFont(boldFont)
        style6.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
        style6.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        style6.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        style6.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        style6.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
        style6.FillForegroundColor = NPOI.HSSF.Util.HSSFColor.Grey25Percent.Index
        style6.WrapText = True
        Return True
    End Function

    ''' <summary>
    ''' Project name for headers: ProjectName when set; otherwise, when the database connection's
    ''' DataSource contains ".cxa", the 3D project manager's name; otherwise whatever
    ''' PubJssClass.GetPrjName writes into the variable.
    ''' </summary>
    Private Function GetProjeName() As String
        Dim prjName As String = ProjectName
        If String.IsNullOrEmpty(prjName) Then
            ' The choice rests on the connection string's DataSource text, so the same report gets
            ' its name from different places depending on the open project.
            If SqlDbOperating.SqlPublicModule.g_db.m_cn.DataSource.Contains(".cxa") Then
                prjName = CommInit.ProjectDocment3DManager.ProjectInfo.Name
            Else
                ' GetPrjName fills prjName by reference; if it leaves it untouched, the empty
                ' ProjectName value is returned.
                PubJssClass.GetPrjName(prjName)
            End If
        End If
        Return prjName
    End Function

    ''' <summary>
    ''' Writes the detail-sheet header into rows 0 to 2: title, project name, then six column
    ''' captions. Captions 1 and 2 share one merged cell. Gridlines are hidden and page setup and
    ''' footer are set, so data rows start at row 3.
    ''' </summary>
    Protected Sub SetDetailExcelHead(workbook As XSSFWorkbook, curSheet As XSSFSheet, titleName As String)
        curSheet.DisplayGridlines = False
        Dim curRow As XSSFRow
        Dim cell As XSSFCell
        Dim titleFont As XSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As XSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        ' CenterSelection centres the title across the following cells. The merged region below
        ' also joins columns 0 to 4 into one cell.
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True
        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(titleName)
        cell.CellStyle = titleStyle
        ' Title and project rows are merged over columns 0 to 4 only, while the header row uses
        ' columns 0 to 5.
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))

        Dim prjFont As XSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As XSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True
        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        '序号+项目名称/构件位置
        curSheet.SetColumnWidth(0, 1536)
        ' Widths are in 1/256 of a character: 1536 is 6 characters, 5120 is 20, 2560 is 10 and
        ' 11520 is 45.
        curSheet.SetColumnWidth(1, 5120)
        curSheet.SetColumnWidth(2, 5120)
        '单位 
        curSheet.SetColumnWidth(3, 1536)
        '工程量
        curSheet.SetColumnWidth(4, 2560)
        '计算式
        curSheet.SetColumnWidth(5, 11520)
        '创建标题行
        Dim allFont As XSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As XSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        ' Every header cell, including the blank one at column 2, gets the bordered style, so the
        ' merged cell keeps its borders.
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目名称/构件位置")
        cell.CellStyle = allStyle


        cell = curRow.CreateCell(2)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("计算式子")
        cell.CellStyle = allStyle

        ' Columns 1 and 2 of the header row form one caption cell, matching the two 20-character
        ' columns beneath.
        curSheet.AddMergedRegion(New CellRangeAddress(2, 2, 1, 2))
        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        ' In Excel footer codes &P is the current page and &N the page count, giving page x of y
        ' at the right.
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' Binary-format copy of the .xlsx detail header, with the same rows, widths, merges and page
    ''' setup.
    ''' </summary>
    Protected Sub SetDetailExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, titleName As String)
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True
        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(titleName)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))

        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True
        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        '序号+项目名称/构件位置
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 5120)
        curSheet.SetColumnWidth(2, 5120)
        '单位 
        curSheet.SetColumnWidth(3, 1536)
        '工程量
        curSheet.SetColumnWidth(4, 2560)
        '计算式
        curSheet.SetColumnWidth(5, 11520)
        '创建标题行
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目名称/构件位置")
        cell.CellStyle = allStyle


        cell = curRow.CreateCell(2)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("计算式子")
        cell.CellStyle = allStyle

        curSheet.AddMergedRegion(New CellRangeAddress(2, 2, 1, 2))
        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    '设置标题和表头  
    Protected Sub SetEnterpriseExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headstr As String)
        ' Writes a ten-column header (number, code, name, unit, content, rule, quantity, taxed
        ' unit price, total, remark) in rows 0 to 2 and sets page setup. Data rows start at row 3.
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        ' Title and project rows are merged over columns 0 to 5, although ten header columns
        ' follow.
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 5))
        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 5))

        '序号、项目编号、项目名称、单位、内容、计算规则、工程量、含税综合单价=直接费+综合费+税费、合价、备注
        curSheet.SetColumnWidth(0, 1536)
        ' In 1/256-character units: 3840 is 15 characters, 5888 is 23, 5120 is 20 and 1536 is 6.
        curSheet.SetColumnWidth(1, 3840)
        curSheet.SetColumnWidth(2, 5888)
        curSheet.SetColumnWidth(3, 1536)
        curSheet.SetColumnWidth(4, 5888)
        curSheet.SetColumnWidth(5, 5888)
        curSheet.SetColumnWidth(6, 1536)
        curSheet.SetColumnWidth(7, 5120)
        curSheet.SetColumnWidth(8, 1536)
        curSheet.SetColumnWidth(9, 1536)

        '创建标题行
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        ' Unlike the detail header, this header style also centres captions vertically, which
        ' suits the long unit-price caption that wraps.
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目编号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("内容")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("计算规则")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("含税综合单价=直接费+综合费+税费")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("合价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(9)
        cell.SetCellValue("备注")
        cell.CellStyle = allStyle


        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        ' Paper size, portrait orientation and a page x of y footer are stored with the sheet.
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub

    ''' <summary>
    ''' .xlsx copy of the ten-column enterprise header, with the same rows, widths and merges.
    ''' </summary>
    Protected Sub SetEnterpriseExcelHead(workbook As XSSFWorkbook, curSheet As XSSFSheet, headstr As String)
        curSheet.DisplayGridlines = False

        Dim curRow As XSSFRow
        Dim cell As XSSFCell
        Dim titleFont As XSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As XSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        ' As in the binary-format overload, the title merge stops at column 5.
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 5))
        Dim prjFont As XSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As XSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 5))

        '序号、项目编号、项目名称、单位、内容、计算规则、工程量、含税综合单价=直接费+综合费+税费、合价、备注
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 3840)
        curSheet.SetColumnWidth(2, 5888)
        curSheet.SetColumnWidth(3, 1536)
        curSheet.SetColumnWidth(4, 5888)
        curSheet.SetColumnWidth(5, 5888)
        curSheet.SetColumnWidth(6, 1536)
        curSheet.SetColumnWidth(7, 5120)
        curSheet.SetColumnWidth(8, 1536)
        curSheet.SetColumnWidth(9, 1536)


        '创建标题行
        Dim allFont As XSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As XSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目编号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("内容")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("计算规则")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("含税综合单价=直接费+综合费+税费")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("合价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(9)
        cell.SetCellValue("备注")
        cell.CellStyle = allStyle


        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' Header for a sheet that mirrors the tree's columns. Returns without touching the sheet when
    ''' there are no columns. In adaptive mode header cells follow VisibleIndex order from column 0,
    ''' and widths are set at those positions; otherwise both follow the collection index.
    ''' </summary>
    Protected Sub SetAdaptiveExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headstr As String, tlCol As TreeListColumnCollection, adaptiveColumnPosition As Boolean, isColumnWidthConfiguration As Boolean, dicColumnData As Dictionary(Of String, ReportColumnSettingData))
        ' No columns means no header at all: not even the title row is created.
        If tlCol Is Nothing OrElse tlCol.Count = 0 Then Exit Sub
        ' Visible columns set how far the title and project rows are merged.
        Dim columnCount = 0
        For Each col As TreeListColumn In tlCol
            If Not col.Visible Then
                Continue For
            End If
            columnCount += 1
        Next
        ' Gridlines are hidden only once there is at least one column to write.
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        ' A single visible column gives a last index of 0, and no merge is added for one cell.
        If columnCount - 1 > 0 Then curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, columnCount - 1))
        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        ' The project row is created either way, empty when the name is hidden, so row numbers
        ' stay the same.
        If Me.m_isShowProjectName Then
            cell.SetCellValue("工程名称：" & prjName)
        Else
            cell.SetCellValue("")
        End If

        cell.CellStyle = prjStyle
        If columnCount - 1 > 0 Then
            curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, columnCount - 1))
        End If

        ' Width pass over the collection. For each visible column the width goes to its packed
        ' position or its collection index, matching where its header cell goes below.
        For i As Integer = 0 To tlCol.Count - 1
            If Not tlCol(i).Visible Then Continue For
            ' Adaptive mode puts a column at the count of visible columns to its left. Otherwise
            ' it keeps its collection index, and hidden columns leave empty sheet columns.
            Dim sheetCol As Integer = If(adaptiveColumnPosition, GetPackedColumnIndex(tlCol, tlCol(i)), i)
            ' Width rules by caption: 计算式子 gets 50 characters, 内容 gets 30, a configured caption
            ' gets its ColumnWidth, a caption of up to 6 characters gets 5 per character, and a
            ' longer one gets 30.
            If tlCol(i).GetTextCaption = "计算式子" Then
                curSheet.SetColumnWidth(sheetCol, 256 * 50)
            ElseIf tlCol(i).GetTextCaption = "内容" Then
                curSheet.SetColumnWidth(sheetCol, 256 * 30)
            Else
                If isColumnWidthConfiguration AndAlso (Not dicColumnData Is Nothing) AndAlso dicColumnData.ContainsKey(tlCol(i).GetTextCaption()) Then
                    curSheet.SetColumnWidth(sheetCol, 256 * dicColumnData(tlCol(i).GetTextCaption()).ColumnWidth)
                Else
                    ' A 4-character caption gives 4 * 5 = 20 characters, 256 * 20 = 5120 units; a
                    ' 7-character caption gets 30.
                    If (tlCol(i).GetTextCaption().Length <= 6) Then
                        curSheet.SetColumnWidth(sheetCol, 256 * (tlCol(i).GetTextCaption().Length * 5))
                    Else
                        curSheet.SetColumnWidth(sheetCol, 256 * 30)
                    End If
                End If

            End If
        Next

        '创建标题行
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        ' Header positions are packed 0, 1, 2… in VisibleIndex order, as the widths set above.
        If adaptiveColumnPosition Then
            ' Header cells go at 0, 1, 2… in order of ascending VisibleIndex, the same order
            ' SetFields uses for the printed columns.
            Dim columnNameList As New ArrayList()
            For Each col As TreeListColumn In tlCol
                If Not col.Visible Then Continue For
                columnNameList.Add(col.VisibleIndex)
            Next
            columnNameList.Sort()
            Dim colHandle As Integer = 0
            For i As Integer = 0 To columnNameList.Count - 1
                ' The handle is reset every pass, so a VisibleIndex with no matching column falls
                ' back to handle 0.
                colHandle = 0
                For Each col As TreeListColumn In tlCol
                    If col.VisibleIndex = columnNameList(i) Then
                        colHandle = col.ColumnHandle
                        Exit For
                    End If
                Next
                '循环写数据表头
                cell = curRow.CreateCell(i)
                cell.SetCellValue(tlCol(colHandle).GetTextCaption)

                ' Runs after the width pass, so in adaptive mode a configured width overrides the
                ' fixed 50 or 30 given to 计算式子 and 内容.
                If isColumnWidthConfiguration AndAlso (Not dicColumnData Is Nothing) AndAlso dicColumnData.ContainsKey(tlCol(colHandle).GetTextCaption()) Then
                    curSheet.SetColumnWidth(i, 256 * dicColumnData(tlCol(colHandle).GetTextCaption()).ColumnWidth)
                End If
                cell.CellStyle = allStyle
            Next
        Else
            ' Non-adaptive headers sit at each column's collection index, keeping the same gaps as
            ' the widths set above.
            For i As Integer = 0 To tlCol.Count - 1
                If Not tlCol(i).Visible Then
                    Continue For
                End If
                '循环写数据表头
                cell = curRow.CreateCell(i)
                cell.SetCellValue(tlCol(i).GetTextCaption)
                cell.CellStyle = allStyle
            Next
        End If


        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' .xlsx copy of the adaptive header: same early exit for no columns, same merges, width rules
    ''' and two placement modes.
    ''' </summary>
    Protected Sub SetAdaptiveExcelHead(workbook As XSSFWorkbook, curSheet As XSSFSheet, headstr As String, tlCol As TreeListColumnCollection, adaptiveColumnPosition As Boolean, isColumnWidthConfiguration As Boolean, dicColumnData As Dictionary(Of String, ReportColumnSettingData))
        If tlCol Is Nothing OrElse tlCol.Count = 0 Then Exit Sub
        Dim columnCount = 0
        For Each col As TreeListColumn In tlCol
            If Not col.Visible Then
                Continue For
            End If
            columnCount += 1
        Next
        curSheet.DisplayGridlines = False

        Dim curRow As XSSFRow
        Dim cell As XSSFCell
        Dim titleFont As XSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As XSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        If columnCount - 1 > 0 Then curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, columnCount - 1))
        Dim prjFont As XSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As XSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        If Me.m_isShowProjectName Then
            cell.SetCellValue("工程名称：" & prjName)
        Else
            cell.SetCellValue("")
        End If
        cell.CellStyle = prjStyle
        If columnCount - 1 > 0 Then
            curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, columnCount - 1))
        End If

        For i As Integer = 0 To tlCol.Count - 1
            If Not tlCol(i).Visible Then Continue For
            ' Same placement as the binary-format overload: packed position in adaptive mode,
            ' collection index otherwise.
            Dim sheetCol As Integer = If(adaptiveColumnPosition, GetPackedColumnIndex(tlCol, tlCol(i)), i)
            If tlCol(i).GetTextCaption = "计算式子" Then
                curSheet.SetColumnWidth(sheetCol, 256 * 50)
            ElseIf tlCol(i).GetTextCaption = "内容" Then
                curSheet.SetColumnWidth(sheetCol, 256 * 30)
            Else
                If isColumnWidthConfiguration AndAlso (Not dicColumnData Is Nothing) AndAlso dicColumnData.ContainsKey(tlCol(i).GetTextCaption()) Then
                    curSheet.SetColumnWidth(sheetCol, 256 * dicColumnData(tlCol(i).GetTextCaption()).ColumnWidth)
                Else
                    If (tlCol(i).GetTextCaption().Length <= 6) Then
                        curSheet.SetColumnWidth(sheetCol, 256 * (tlCol(i).GetTextCaption().Length * 5))
                    Else
                        curSheet.SetColumnWidth(sheetCol, 256 * 30)
                    End If
                End If
            End If
        Next

        '创建标题行
        Dim allFont As XSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As XSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        ' The header written here comes after the width loop, so configured widths set here take
        ' precedence.
        If adaptiveColumnPosition Then
            Dim columnNameList As New ArrayList()
            For Each col As TreeListColumn In tlCol
                If Not col.Visible Then Continue For
                columnNameList.Add(col.VisibleIndex)
            Next
            columnNameList.Sort()
            Dim colHandle As Integer = 0
            For i As Integer = 0 To columnNameList.Count - 1
                colHandle = 0
                For Each col As TreeListColumn In tlCol
                    If col.VisibleIndex = columnNameList(i) Then
                        colHandle = col.ColumnHandle
                        Exit For
                    End If
                Next
                '循环写数据表头
                cell = curRow.CreateCell(i)
                cell.SetCellValue(tlCol(colHandle).GetTextCaption)

                If isColumnWidthConfiguration AndAlso (Not dicColumnData Is Nothing) AndAlso dicColumnData.ContainsKey(tlCol(colHandle).GetTextCaption()) Then
                    curSheet.SetColumnWidth(i, 256 * dicColumnData(tlCol(colHandle).GetTextCaption()).ColumnWidth)
                End If
                cell.CellStyle = allStyle
            Next
        Else
            For i As Integer = 0 To tlCol.Count - 1
                If Not tlCol(i).Visible Then
                    Continue For
                End If
                '循环写数据表头
                cell = curRow.CreateCell(i)
                cell.SetCellValue(tlCol(i).GetTextCaption)
                cell.CellStyle = allStyle
            Next
        End If

        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' Writes the five-column material header (number, material name, specification, unit,
    ''' quantity) in rows 0 to 2, with title and project rows merged over columns 0 to 4. Binary
    ''' format only.
    ''' </summary>
    Protected Sub SetRationExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headStr As String)
        curSheet.DisplayGridlines = False
        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True
        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headStr)
        cell.CellStyle = titleStyle
        ' Title merge covers exactly the five header columns.
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))

        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True
        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        '序号+材料名称+规格及型号
        curSheet.SetColumnWidth(0, 2560)
        ' In 1/256-character units: 2560 is 10 characters, 6400 is 25 and 3840 is 15.
        curSheet.SetColumnWidth(1, 6400)
        curSheet.SetColumnWidth(2, 6400)
        '单位 
        curSheet.SetColumnWidth(3, 2560)
        '数量
        curSheet.SetColumnWidth(4, 3840)

        '创建标题行
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("材料名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("规格及型号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("数量")
        cell.CellStyle = allStyle


        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub

    ''' <summary>
    ''' Writes a six-column summary header (number, code, name, features, unit, quantity) in rows 0
    ''' to 2. A non-empty fileName is shown in place of the project name.
    ''' </summary>
    Protected Sub SetHzExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headstr As String, Optional fileName As String = "")
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 5))
        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String
        ' An empty or omitted fileName falls back to GetProjeName.
        If String.IsNullOrEmpty(fileName) Then
            prjName = Me.GetProjeName
        Else
            prjName = fileName
        End If

        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 5))

        '序号、项目编码、项目名称、项目特征、单位、工程量
        curSheet.SetColumnWidth(0, 1536)
        ' 6912 units give the features column 27 characters, the widest here.
        curSheet.SetColumnWidth(1, 3840)
        curSheet.SetColumnWidth(2, 5888)
        curSheet.SetColumnWidth(3, 6912)
        curSheet.SetColumnWidth(4, 1536)
        curSheet.SetColumnWidth(5, 2560)

        '创建标题行
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目编码")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("项目特征")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' .xlsx copy of the summary header, with the same fileName fallback, widths and captions.
    ''' </summary>
    Protected Sub SetHzExcelHead(workbook As XSSFWorkbook, curSheet As XSSFSheet, headstr As String, Optional fileName As String = "")
        curSheet.DisplayGridlines = False

        Dim curRow As XSSFRow
        Dim cell As XSSFCell
        Dim titleFont As XSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As XSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 5))
        Dim prjFont As XSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As XSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String
        If String.IsNullOrEmpty(fileName) Then
            prjName = Me.GetProjeName
        Else
            prjName = fileName
        End If

        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 5))

        '序号、项目编码、项目名称、项目特征、单位、工程量
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 3840)
        curSheet.SetColumnWidth(2, 5888)
        curSheet.SetColumnWidth(3, 6912)
        curSheet.SetColumnWidth(4, 1536)
        curSheet.SetColumnWidth(5, 2560)

        '创建标题行
        Dim allFont As XSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As XSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目编码")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("项目特征")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' Writes the room/item header in rows 0 to 2: five columns, plus a sixth 计算式子 column only when
    ''' isContainDetail is True. Title and project rows are merged over columns 0 to 4 either way.
    ''' </summary>
    Protected Sub SetFjZsExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headstr As String, isContainDetail As Boolean)
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        ' The merge does not grow with the optional sixth column.
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))
        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        '序号+房间名称/项目编码+项目名称
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 5120)
        curSheet.SetColumnWidth(2, 5120)
        '单位 
        curSheet.SetColumnWidth(3, 1536)
        '工程量
        curSheet.SetColumnWidth(4, 3840)
        '计算式
        If isContainDetail Then
            ' The optional formula column is 50 characters wide (12800 / 256). Without it column 5
            ' keeps the sheet's default width.
            curSheet.SetColumnWidth(5, 12800)
        End If
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("房间名称/项目编码")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        '计算式
        If isContainDetail Then
            ' Caption cell for the optional column, written only with its width above.
            cell = curRow.CreateCell(5)
            cell.SetCellValue("计算式子")
            cell.CellStyle = allStyle
        End If


        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' .xlsx copy of the room/item header, with the same optional sixth column.
    ''' </summary>
    Protected Sub SetFjZsExcelHead(workbook As XSSFWorkbook, curSheet As XSSFSheet, headstr As String, isContainDetail As Boolean)
        curSheet.DisplayGridlines = False

        Dim curRow As XSSFRow
        Dim cell As XSSFCell
        Dim titleFont As XSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As XSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))
        Dim prjFont As XSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As XSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        '序号+房间名称/项目编码+项目名称
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 5120)
        curSheet.SetColumnWidth(2, 5120)
        '单位 
        curSheet.SetColumnWidth(3, 1536)
        '工程量
        curSheet.SetColumnWidth(4, 3840)
        '计算式
        If isContainDetail Then
            curSheet.SetColumnWidth(5, 12800)
        End If
        Dim allFont As XSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As XSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("房间名称/项目编码")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        '计算式
        If isContainDetail Then
            cell = curRow.CreateCell(5)
            cell.SetCellValue("计算式子")
            cell.CellStyle = allStyle
        End If


        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub

    ''' <summary>
    ''' Writes a five-column header (number, component/floor, size description, count, area) in rows
    ''' 0 to 2 of an .xlsx sheet, with title and project merged over columns 0 to 4.
    ''' </summary>
    Protected Sub SetMCDExcelHead(workbook As XSSFWorkbook, curSheet As XSSFSheet, headstr As String)
        curSheet.DisplayGridlines = False

        Dim curRow As XSSFRow
        Dim cell As XSSFCell
        Dim titleFont As XSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As XSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))
        Dim prjFont As XSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As XSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        '序号、构件名称/楼层、构件尺寸描述、数量、面积
        curSheet.SetColumnWidth(0, 1536)
        ' Same column widths as the detail header's first five columns.
        curSheet.SetColumnWidth(1, 5120)
        curSheet.SetColumnWidth(2, 5120)
        curSheet.SetColumnWidth(3, 1536)
        curSheet.SetColumnWidth(4, 3840)
        Dim allFont As XSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As XSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("构件名称/楼层")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("构件尺寸描述")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("数量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("面积")
        cell.CellStyle = allStyle

        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' Binary-format copy of the five-column component header.
    ''' </summary>
    Protected Sub SetMCDExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headstr As String)
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 4))
        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 4))

        '序号、构件名称/楼层、构件尺寸描述、数量、面积
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 5120)
        curSheet.SetColumnWidth(2, 5120)
        curSheet.SetColumnWidth(3, 1536)
        curSheet.SetColumnWidth(4, 3840)
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("构件名称/楼层")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("构件尺寸描述")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("数量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("面积")
        cell.CellStyle = allStyle

        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub

    ''' <summary>
    ''' Writes a seven-column indicator header (number, indicator name, unit, quantity,
    ''' per-square-metre value, reference value, abnormal flag) in rows 0 to 2. Binary format only.
    ''' </summary>
    Protected Sub SetZBExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headstr As String)
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        ' Title and project rows span all seven columns, 0 to 6.
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 6))
        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True

        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 6))

        '序号、汇总指标名称、单位、工程量、平米指标、参考指标、是否异常
        curSheet.SetColumnWidth(0, 1536)
        ' The four numeric columns share 3328 units, 13 characters each.
        curSheet.SetColumnWidth(1, 5120)
        curSheet.SetColumnWidth(2, 1536)
        curSheet.SetColumnWidth(3, 3328)
        curSheet.SetColumnWidth(4, 3328)
        curSheet.SetColumnWidth(5, 3328)
        curSheet.SetColumnWidth(6, 3328)

        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        '循环写数据表头
        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("汇总指标名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("平米指标")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("参考指标")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("是否异常")
        cell.CellStyle = allStyle

        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' Writes the fourteen-column bill header in rows 0 to 2, covering pricing, adjustment amount,
    ''' audit basis and calculation and pricing method, with title and project merged over all
    ''' fourteen columns.
    ''' </summary>
    Protected Sub SetBillExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headstr As String)
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        ' Merge through column 13 matches the fourteen captions below.
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 13))
        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True
        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 13))
        '序号、项目编号、项目名称、单位、内容、计算规则、工程量、含税综合单价、含税合价、增减金额、审核依据、计算方式、计价方式、备注
        curSheet.SetColumnWidth(0, 1536)
        ' Columns 4 and 5, content and rule, get 25 characters (6400 units); most others get 14
        ' (3584).
        curSheet.SetColumnWidth(1, 3584)
        curSheet.SetColumnWidth(2, 5120)
        curSheet.SetColumnWidth(3, 1536)
        curSheet.SetColumnWidth(4, 6400)
        curSheet.SetColumnWidth(5, 6400)
        curSheet.SetColumnWidth(6, 3584)
        curSheet.SetColumnWidth(7, 3584)
        curSheet.SetColumnWidth(8, 3584)
        curSheet.SetColumnWidth(9, 3584)
        curSheet.SetColumnWidth(10, 3584)
        curSheet.SetColumnWidth(11, 3584)
        curSheet.SetColumnWidth(12, 3584)
        curSheet.SetColumnWidth(13, 3584)
        '循环写数据表头
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目编号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("内容")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("计算规则")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("含税综合单价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("含税合价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(9)
        cell.SetCellValue("增减金额")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(10)
        cell.SetCellValue("审核依据")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(11)
        cell.SetCellValue("计算方式")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(12)
        cell.SetCellValue("计价方式")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(13)
        cell.SetCellValue("备注")
        cell.CellStyle = allStyle


        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' .xlsx copy of the fourteen-column bill header.
    ''' </summary>
    Protected Sub SetBillExcelHead(workbook As XSSFWorkbook, curSheet As XSSFSheet, headstr As String)
        curSheet.DisplayGridlines = False

        Dim curRow As XSSFRow
        Dim cell As XSSFCell
        Dim titleFont As XSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As XSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 13))
        Dim prjFont As XSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As XSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True
        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        Dim prjName As String = Me.GetProjeName
        cell.SetCellValue("工程名称：" & prjName)
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 13))
        '序号、项目编号、项目名称、单位、内容、计算规则、工程量、含税综合单价、含税合价、增减金额、审核依据、计算方式、计价方式、备注
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 3584)
        curSheet.SetColumnWidth(2, 5120)
        curSheet.SetColumnWidth(3, 1536)
        curSheet.SetColumnWidth(4, 6400)
        curSheet.SetColumnWidth(5, 6400)
        curSheet.SetColumnWidth(6, 3584)
        curSheet.SetColumnWidth(7, 3584)
        curSheet.SetColumnWidth(8, 3584)
        curSheet.SetColumnWidth(9, 3584)
        curSheet.SetColumnWidth(10, 3584)
        curSheet.SetColumnWidth(11, 3584)
        curSheet.SetColumnWidth(12, 3584)
        curSheet.SetColumnWidth(13, 3584)
        '循环写数据表头
        Dim allFont As XSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As XSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目编号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("内容")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("计算规则")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("含税综合单价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("含税合价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(9)
        cell.SetCellValue("增减金额")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(10)
        cell.SetCellValue("审核依据")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(11)
        cell.SetCellValue("计算方式")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(12)
        cell.SetCellValue("计价方式")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(13)
        cell.SetCellValue("备注")
        cell.CellStyle = allStyle


        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub
    ''' <summary>
    ''' Writes a three-row grouped header. Columns 0 to 5 span rows 2 to 4. The amount group heads
    ''' columns 6 to 8 in row 2, row 3 names them, and column 8 adds a sub-caption in row 4. Data
    ''' therefore starts at row 5. The project name is passed in, not looked up.
    ''' </summary>
    Protected Sub SetExcelHead(workbook As HSSFWorkbook, curSheet As HSSFSheet, headstr As String, prjName As String)
        curSheet.DisplayGridlines = False

        Dim curRow As HSSFRow
        Dim cell As HSSFCell
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As HSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 8))
        Dim prjFont As HSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As HSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True
        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        ' With an empty name the cell is created and styled but holds no value.
        If Not String.IsNullOrEmpty(prjName) Then
            cell.SetCellValue("工程名称：" & prjName)
        End If
        cell.CellStyle = prjStyle
        ' The section label starts at column 3, so the name gets columns 0 to 2 and the label
        ' columns 3 to 8.
        cell = curRow.CreateCell(3)
        cell.SetCellValue("标段：清单库")
        cell.CellStyle = prjStyle
        ' Two merges split row 1 into the name part and the section-label part.
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 2))
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 3, 8))
        '序号、项目编码、项目名称、项目特征描述、计量单位、工程量、综合单价、合价、其中暂估价
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 3584)
        curSheet.SetColumnWidth(2, 5120)
        curSheet.SetColumnWidth(3, 7680)
        curSheet.SetColumnWidth(4, 2560)
        curSheet.SetColumnWidth(5, 6400)
        curSheet.SetColumnWidth(6, 3584)
        curSheet.SetColumnWidth(7, 3584)
        curSheet.SetColumnWidth(8, 3584)

        '循环写数据表头
        Dim allFont As HSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As HSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目编码")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("项目特征描述")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("计量单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("金额(元)")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        ' The amount caption spans columns 6 to 8 of row 2.
        curSheet.AddMergedRegion(New CellRangeAddress(2, 2, 6, 8))

        ' Row 3 repeats bordered blanks under the vertically merged columns so the borders stay
        ' whole, and names the three amount columns.
        curRow = curSheet.CreateRow(3)
        cell = curRow.CreateCell(0)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("综合单价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("合价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("其中")
        cell.CellStyle = allStyle

        ' Row 4 is blank except column 8, which holds the 暂估价 sub-caption under 其中.
        curRow = curSheet.CreateRow(4)
        cell = curRow.CreateCell(0)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("暂估价")
        cell.CellStyle = allStyle


        ' Columns 0 to 5 each merge rows 2 to 4 into one tall caption cell.
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 0, 0))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 1, 1))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 2, 2))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 3, 3))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 4, 4))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 5, 5))

        ' Columns 6 and 7 merge rows 3 and 4. Column 8 stays split so 其中 and 暂估价 each keep a row.
        curSheet.AddMergedRegion(New CellRangeAddress(3, 4, 6, 6))
        curSheet.AddMergedRegion(New CellRangeAddress(3, 4, 7, 7))

        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub

    ''' <summary>
    ''' .xlsx copy of the three-row grouped header, with the same merges and the data start at row
    ''' 5.
    ''' </summary>
    Protected Sub SetExcelHead(workbook As XSSFWorkbook, curSheet As XSSFSheet, headstr As String, prjName As String)
        curSheet.DisplayGridlines = False

        Dim curRow As XSSFRow
        Dim cell As XSSFCell
        Dim titleFont As XSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = FontBoldWeight.Bold
        Dim titleStyle As XSSFCellStyle = workbook.CreateCellStyle
        titleStyle.SetFont(titleFont)
        titleStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        titleStyle.WrapText = True

        curRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        cell.SetCellValue(headstr)
        cell.CellStyle = titleStyle
        curSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 8))
        Dim prjFont As XSSFFont = workbook.CreateFont
        prjFont.FontHeightInPoints = 8
        prjFont.Boldweight = FontBoldWeight.Bold
        Dim prjStyle As XSSFCellStyle = workbook.CreateCellStyle
        prjStyle.SetFont(prjFont)
        prjStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        prjStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        prjStyle.WrapText = True
        curRow = curSheet.CreateRow(1)
        curRow.HeightInPoints = 20
        cell = curRow.CreateCell(0)
        ' As in the binary-format overload, an empty name leaves the cell styled but blank.
        If Not String.IsNullOrEmpty(prjName) Then
            cell.SetCellValue("工程名称：" & prjName)
        End If
        cell.CellStyle = prjStyle
        cell = curRow.CreateCell(3)
        cell.SetCellValue("标段：清单库")
        cell.CellStyle = prjStyle
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 0, 2))
        curSheet.AddMergedRegion(New CellRangeAddress(1, 1, 3, 8))

        '序号、项目编码、项目名称、项目特征描述、计量单位、工程量、综合单价、合价、其中暂估价
        curSheet.SetColumnWidth(0, 1536)
        curSheet.SetColumnWidth(1, 3584)
        curSheet.SetColumnWidth(2, 5120)
        curSheet.SetColumnWidth(3, 7680)
        curSheet.SetColumnWidth(4, 2560)
        curSheet.SetColumnWidth(5, 6400)
        curSheet.SetColumnWidth(6, 3584)
        curSheet.SetColumnWidth(7, 3584)
        curSheet.SetColumnWidth(8, 3584)

        '循环写数据表头
        Dim allFont As XSSFFont = workbook.CreateFont
        allFont.FontHeightInPoints = 11
        allFont.Boldweight = FontBoldWeight.Bold
        Dim allStyle As XSSFCellStyle = workbook.CreateCellStyle
        allStyle.SetFont(allFont)
        allStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        allStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        allStyle.BorderLeft = BorderStyle.Thin
        allStyle.BorderRight = BorderStyle.Thin
        allStyle.BorderTop = BorderStyle.Thin
        allStyle.BorderBottom = BorderStyle.Thin
        allStyle.WrapText = True
        curRow = curSheet.CreateRow(2)

        cell = curRow.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("项目编码")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("项目名称")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("项目特征描述")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("计量单位")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("工程量")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("金额(元)")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        ' Same amount-group merge across columns 6 to 8.
        curSheet.AddMergedRegion(New CellRangeAddress(2, 2, 6, 8))

        curRow = curSheet.CreateRow(3)
        cell = curRow.CreateCell(0)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("综合单价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("合价")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("其中")
        cell.CellStyle = allStyle

        curRow = curSheet.CreateRow(4)
        cell = curRow.CreateCell(0)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(1)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(2)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(3)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(4)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(5)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(6)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(7)
        cell.SetCellValue("")
        cell.CellStyle = allStyle

        cell = curRow.CreateCell(8)
        cell.SetCellValue("暂估价")
        cell.CellStyle = allStyle


        ' Same vertical merges as the binary-format overload; column 8 stays unmerged.
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 0, 0))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 1, 1))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 2, 2))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 3, 3))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 4, 4))
        curSheet.AddMergedRegion(New CellRangeAddress(2, 4, 5, 5))

        curSheet.AddMergedRegion(New CellRangeAddress(3, 4, 6, 6))
        curSheet.AddMergedRegion(New CellRangeAddress(3, 4, 7, 7))

        ' 设置excel页面，打印属性
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
        curSheet.Footer.Right = "第&P页，共&N页"
    End Sub

    ''' <summary>
    ''' Returns False on every call in this class.
    ''' </summary>
    Protected Function isStudy() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Sheet column of a visible column when header cells are packed in VisibleIndex order.
    ''' </summary>
    Private Function GetPackedColumnIndex(tlCol As TreeListColumnCollection, column As TreeListColumn) As Integer
        ' Counts the visible columns with a smaller VisibleIndex; that count is the column's
        ' packed sheet position. With visible indexes 0, 2 and 5, the column at 5 lands in sheet
        ' column 2.
        Dim position As Integer = 0
        For Each col As TreeListColumn In tlCol
            If col.Visible AndAlso col.VisibleIndex < column.VisibleIndex Then position += 1
        Next
        Return position
    End Function
End Class
