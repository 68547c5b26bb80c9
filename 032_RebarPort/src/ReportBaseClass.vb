' Base class for rebar quantity reports that serves both the printed preview and the Excel export.
' Init builds a new PreviewForm and, on its first call, a ReportViewHelper for the grid's main
' view; SetFields then turns the helper's visible columns into the fields array. BeginPrint
' creates the fonts and pen, and EndPrint disposes them, so every drawing method must run between
' those two events. The drawing methods share rect, fmt, margin and the cursor curX/curY: each one
' draws a band at curY and then moves curY down by that band's height. The NPOI half builds cell
' styles, a cover sheet and a unit footer row on HSSF workbooks.
Option Strict Off
Option Explicit On

Imports NPOI
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.HSSF.Util
Imports NPOI.HSSF.UserModel
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports SqlDbOperating
Imports RebarEngine
Public Class ReportBaseClass
    ''' <summary>
    ''' Workbook that ExpExcelDw creates its font in, so sheets passed to ExpExcelDw should come
    ''' from this workbook.
    ''' </summary>
    Public workbook As HSSFWorkbook = New HSSFWorkbook
    ''' <summary>
    ''' These four style slots are meant for GetCellStyle, which fills only the slots that are still
    ''' Nothing.
    ''' </summary>
    Public headerStyle As ICellStyle = Nothing
    Public summaryStyle As ICellStyle = Nothing
    Public commonStyle As ICellStyle = Nothing
    Public grayStyle As ICellStyle = Nothing
    '判断是否是Excel第一行
    Public Isfisrt As Boolean = True

    ''' <summary>
    ''' Replaced on every Init call; PrintHead reads its page count for the page number text.
    ''' </summary>
    Public print As PreviewForm = New PreviewForm
    Public gridC As GridControl = Nothing

    Public maxh As Single = 0

    ''' <summary>
    ''' Drawing cursor; curY is moved down by each Print* method after it draws its band.
    ''' </summary>
    Protected curX, curY, allx, ally As Single
    ''' <summary>
    ''' Collection of page entries, starting empty for each report instance.
    ''' </summary>
    Public allowPages As Collection = New Collection
    ''' <summary>
    ''' Set back to True and page 1 by BeginPrint at the start of every print run.
    ''' </summary>
    Public needCalcHeight As Boolean = True
    Public thisPage As Integer = 1

    Public ProjectName As String = "" '工程名

    Protected fontCaption As Font '表格标题
    Protected fontTitle As Font '列标题
    Protected fontHead As Font '表头
    Protected fontTail As Font '表尾
    Protected fontData As Font '数据
    Protected fbFont As Font

    ''' <summary>
    ''' Band heights used by PrintCaption (iCaption), PrintHead (iHead) and the title methods
    ''' (iTitle). They are read, not set, here.
    ''' </summary>
    Protected iCaption, iTitle, iHead, iTail, iTailY, iData As Single '标题、表头、列标题、表尾、数据行高度
    ''' <summary>
    ''' margin is read as the printable area by every drawing method, so it must be set before they
    ''' run; rect and fmt are reused scratch objects that each draw step overwrites.
    ''' </summary>
    Protected margin As RectangleF, rect As New RectangleF '白纸边界，绘制文字的矩形边界
    Protected fmt As New StringFormat '排版格式
    ''' <summary>
    ''' One entry per visible grid column, in display order, built by SetFields and read by the
    ''' title-drawing methods.
    ''' </summary>
    Protected fields() As PrintField 'DataGrid的各列信息
    Protected cptNameLen As Integer = 100
    Protected boldPen As Pen 'DataGrid中的画粗线的笔

    ''' <summary>
    ''' Six counters (indexes 0 to 5), all reset to zero by BeginPrint.
    ''' </summary>
    Protected itemIdx(5) As Integer

    Public data As DataTable
    Protected measureSize As SizeF
    Protected actualSize As SizeF
    Protected actualHeight As Single

    ''' <summary>
    ''' Styles 1 to 6 are filled by SetStyle and stay Nothing until it has run.
    ''' </summary>
    Public style1 As HSSFCellStyle
    Public style2 As HSSFCellStyle
    Public style3 As HSSFCellStyle
    Public style4 As HSSFCellStyle
    Public style5 As HSSFCellStyle
    Public style6 As HSSFCellStyle

    Public rowsIndex As Integer = 0
    '按造表格公共函数修改
    Public GjResultData As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Double))))
    ''' <summary>
    ''' Same nesting as GjResultData; LoadGJGJLXYL adds the leaf values under each floor entry,
    ''' unrounded, to the second total.
    ''' </summary>
    Public floorEleInfo As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Double))))
    ''' <summary>
    ''' Unit text; an empty value makes ExpExcelDw write nothing, and PrintHead draws it in the
    ''' header band.
    ''' </summary>
    Public DWvalue As String = ""
    Protected ReportViewHelper As ReportViewHelper = Nothing
    ''' <summary>
    ''' Disposes any earlier preview form and wires a new one to this report and the given print
    ''' document. The view helper is created only while it is still Nothing, so later calls keep the
    ''' helper and the data of the first call. gridC must already be set and its MainView must be a
    ''' GridView, or DirectCast throws.
    ''' </summary>
    Public Overridable Function Init(ByRef data As DataTable, ByRef docPrint As System.Drawing.Printing.PrintDocument, ByVal levelnum As Integer) As Boolean
        If print IsNot Nothing Then print.Dispose()
        print = New PreviewForm
        print.gridC = gridC
        print.ProjectName = ProjectName
        print.basePrint = Me
        print.docPrint = docPrint
        print.ctlPrint.Document = docPrint

        If ReportViewHelper Is Nothing Then
            Dim gv = DirectCast(gridC.MainView, GridView)
            ReportViewHelper = New ReportViewHelper(data, gv)
        End If
        Return True
    End Function
    Public Overridable Sub Clear()
    End Sub
    ''' <summary>
    ''' Rebuilds fields from scratch, one PrintField per visible column. Each width is the column's
    ''' percent width times widthVlaue: for example 0.25 × 800 gives 200. Init must have run first,
    ''' because ReportViewHelper is used here without a null check.
    ''' </summary>
    Public Sub SetFields(widthVlaue As Double)
        '设置数据列和标题列
#Region "设置数据列和标题列"
        fields = Nothing
        Dim isHasMixHeader = ReportViewHelper.IsMixHeader
        For i = 0 To ReportViewHelper.ListVisibleColumns.Count - 1
            If fields Is Nothing Then
                ReDim fields(0)
            Else
                ' Grows the array by one slot and keeps the existing entries, so the new field is
                ' always at fields.Length - 1.
                ReDim Preserve fields(fields.Length)
            End If
            fields(fields.Length - 1) = New PrintField
            fields(fields.Length - 1).className = ReportViewHelper.ListVisibleColumns(i).ColumnName
            fields(fields.Length - 1).width = ReportViewHelper.GetColumnPercentWidth(ReportViewHelper.ListVisibleColumns(i)) * widthVlaue
            fields(fields.Length - 1).PrentTitle = ReportViewHelper.ListVisibleColumns(i).Caption
            fields(fields.Length - 1).AutoWrap = True
            fields(fields.Length - 1).dtColumn = ReportViewHelper.ListVisibleColumns(i)
            ' For grouped headers the parent caption becomes the upper title, and title1 is the
            ' column caption with the parent text removed. For example, parent "A" and caption
            ' "A-B" give title1 "-B".
            If isHasMixHeader Then
                Dim strParentCaption = ReportViewHelper.GetParentColumnCaption(ReportViewHelper.ListVisibleColumns(i))
                If strParentCaption.Length > 0 Then
                    fields(fields.Length - 1).PrentTitle = strParentCaption
                End If
                fields(fields.Length - 1).title1 = ReportViewHelper.ListVisibleColumns(i).Caption.Replace(fields(fields.Length - 1).PrentTitle, "")
            End If
            ' The last column has no next column to compare with, so its IsDrawLin keeps the value
            ' PrintField starts with.
            If i = ReportViewHelper.ListVisibleColumns.Count - 1 Then
                Continue For
            End If
            Dim strCurrentParentCaption As String = ReportViewHelper.GetParentColumnCaption(ReportViewHelper.ListVisibleColumns(i))
            Dim strNextParentCaption As String = ReportViewHelper.GetParentColumnCaption(ReportViewHelper.ListVisibleColumns(i + 1))
            ' A divider is drawn after a column that has no parent or ends its group. Inside a
            ' group the parent title is cleared, so only the group's last column keeps it.
            ' Example: X and Y under P, then Z with no parent. X gets no line and an empty title;
            ' Y gets a line and keeps P.
            If strCurrentParentCaption = "" Then
                fields(fields.Length - 1).IsDrawLin = True
            Else

                If strCurrentParentCaption <> strNextParentCaption Then
                    fields(fields.Length - 1).IsDrawLin = True
                Else
                    fields(fields.Length - 1).IsDrawLin = False
                    fields(fields.Length - 1).PrentTitle = ""
                End If
            End If
        Next
#End Region
    End Sub
    ''' <summary>
    ''' Shows the preview modally, only if a form exists.
    ''' </summary>
    Public Sub PreviewPrint()
        If Not print Is Nothing Then
            print.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Creates the fonts and pen that the drawing methods use, and resets the row counters and page
    ''' state so that each print run starts at page 1.
    ''' </summary>
    Protected Overridable Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        '开始打印
        Dim Netwon As String = "じがんたびゐぎちしにあぢぢのぢだぐべわづぷぱ"

        '初始化各种字体，画笔等
        fontCaption = New Font(Netwon, 18, FontStyle.Bold) '表格标题
        fontTitle = New Font(Netwon, 10, FontStyle.Bold) '列标题
        fontHead = New Font(Netwon, 9) '表头
        fontTail = New Font(Netwon, 9) '表尾
        fontData = New Font(Netwon, 9) '数据

        boldPen = New Pen(Color.Black, 1)

        For i As Integer = 0 To itemIdx.Length - 1
            itemIdx(i) = 0
        Next
        needCalcHeight = True
        thisPage = 1

    End Sub

    ''' <summary>
    ''' Disposes what BeginPrint created; a drawing method called after this would use disposed
    ''' fonts and pen.
    ''' </summary>
    Protected Overridable Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        '结束打印
        rowsIndex = 0
        fontCaption.Dispose()
        fontTitle.Dispose()
        fontHead.Dispose()
        fontTail.Dispose()
        fontData.Dispose()

        boldPen.Dispose()

    End Sub

    ''' <summary>
    ''' Page drawing happens in subclasses; this base version draws nothing.
    ''' </summary>
    Protected Overridable Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '打印一页的内容，必须在子类进行实现，以提供不同的打印方法
    End Sub

    Protected Overridable Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
        '打印前的查询
    End Sub
    ''' <summary>
    ''' Creates only the styles whose ByRef variable is still Nothing, so repeat calls with the same
    ''' variables reuse the styles instead of adding new ones to the workbook each time.
    ''' </summary>
    Public Sub GetCellStyle(ByVal workbook As HSSFWorkbook, ByRef headerStyle As ICellStyle, ByRef summaryStyle As ICellStyle, ByRef commonStyle As ICellStyle, ByRef grayStyle As ICellStyle)
        '获取Excel单元格样式
        If headerStyle Is Nothing Then
            headerStyle = GetCellStyleOfHeader(workbook)
        End If
        If summaryStyle Is Nothing Then
            summaryStyle = GetCellStyleOfSummaryCell(workbook)
        End If
        If grayStyle Is Nothing Then
            grayStyle = GetCellStyleOfGray(workbook)
        End If
        If commonStyle Is Nothing Then
            commonStyle = GetCellStyleOfCommon(workbook)
        End If
    End Sub
    ''' <summary>
    '''获取通用的Excel单元格样式
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCellStyleOfCommon(ByVal workbook As HSSFWorkbook) As NPOI.SS.UserModel.ICellStyle
        ' Left-aligned, wrapped text with thin borders on all four sides and no fill.
        Dim commonStyle As NPOI.SS.UserModel.ICellStyle = workbook.CreateCellStyle
        commonStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        commonStyle.WrapText = True

        commonStyle.BorderBottom = BorderStyle.Thin
        commonStyle.BorderLeft = BorderStyle.Thin
        commonStyle.BorderRight = BorderStyle.Thin
        commonStyle.BorderTop = BorderStyle.Thin
        Return commonStyle
    End Function

    Public Function GetCellStyleOfHeader(ByVal workbook As HSSFWorkbook) As NPOI.SS.UserModel.ICellStyle
        '创建标题样式'''''Excel居左、居中、居右
        Dim headerStyle As ICellStyle = workbook.CreateCellStyle
        headerStyle.VerticalAlignment = VerticalAlignment.Center
        headerStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        headerStyle.WrapText = True
        Dim newFont As NPOI.SS.UserModel.IFont = workbook.CreateFont
        newFont.FontHeightInPoints = 9
        newFont.FontName = "とびゐあってちぢせわをちだし"
        newFont.IsBold = True
        headerStyle.SetFont(newFont)

        headerStyle.BorderBottom = BorderStyle.Thin
        headerStyle.BorderLeft = BorderStyle.Thin
        headerStyle.BorderRight = BorderStyle.Thin
        headerStyle.BorderTop = BorderStyle.Thin
        Return headerStyle
    End Function

    Public Function GetCellStyleOfSummaryCell(ByVal workbook As HSSFWorkbook) As NPOI.SS.UserModel.ICellStyle
        '设置单元格移动颜色等
        Dim summaryStyle As ICellStyle = workbook.CreateCellStyle
        Dim color As System.Drawing.Color = System.Drawing.Color.FromArgb(192, 255, 192)
        Dim palette As HSSFPalette = workbook.GetCustomPalette
        ' Reuses an existing palette entry with this RGB if there is one. Otherwise it overwrites
        ' palette index 53 and looks the colour up again, so hssfColor is found either way.
        Dim hssfColor As HSSFColor = palette.FindColor(color.R, color.G, color.B)
        If hssfColor Is Nothing Then
            palette.SetColorAtIndex(53, color.R, color.G, color.B)
            hssfColor = palette.FindColor(color.R, color.G, color.B)
        End If
        summaryStyle.FillPattern = FillPattern.SolidForeground
        summaryStyle.FillForegroundColor = hssfColor.Indexed
        summaryStyle.BorderBottom = BorderStyle.Thin
        summaryStyle.BorderLeft = BorderStyle.Thin
        summaryStyle.BorderRight = BorderStyle.Thin
        summaryStyle.BorderTop = BorderStyle.Thin
        summaryStyle.WrapText = True

        Return summaryStyle
    End Function

    Public Function GetCellStyleOfGray(ByVal workBook As HSSFWorkbook) As NPOI.SS.UserModel.ICellStyle
        '设置单元格 移动背景颜色
        Dim newStyle As ICellStyle = workBook.CreateCellStyle
        Dim color As System.Drawing.Color = System.Drawing.Color.FromArgb(228, 228, 228)
        Dim palette As HSSFPalette = workBook.GetCustomPalette
        ' Same lookup as the summary style, but this colour goes into index 54, so the gray and
        ' green fills do not overwrite each other.
        Dim hssfColor As HSSFColor = palette.FindColor(color.R, color.G, color.B)

        If hssfColor Is Nothing Then
            palette.SetColorAtIndex(54, color.R, color.G, color.B)
            hssfColor = palette.FindColor(color.R, color.G, color.B)
        End If
        newStyle.FillPattern = FillPattern.SolidForeground
        newStyle.FillForegroundColor = hssfColor.Indexed
        newStyle.BorderBottom = BorderStyle.Thin
        newStyle.BorderLeft = BorderStyle.Thin
        newStyle.BorderRight = BorderStyle.Thin
        newStyle.BorderTop = BorderStyle.Thin
        newStyle.WrapText = True
        Return newStyle
    End Function
    '加载钢筋工程量
    Public Sub LoadGJGJLXYL(ByRef ProprjSum As Double, ByRef csSum As Double)
        ProprjSum = 0
        csSum = 0
        For Each item In GjResultData
            Dim eleid = item.Value
            For Each prjdata In eleid
                Dim prjname = prjdata.Value
                For Each itemlevel In prjname
                    Dim proitem = itemlevel.Value
                    For Each proname In proitem
                        ProprjSum = ProprjSum + Math.Round(proname.Value, 3, MidpointRounding.AwayFromZero)
                    Next
                Next
            Next


        Next

        For Each item In floorEleInfo
            Dim tempFloor = item.Value
            For Each floorEle In tempFloor
                Dim eleid = floorEle.Key
                If Not tempFloor.ContainsKey(eleid) Then
                    Continue For
                End If

                Dim tablevel = tempFloor(eleid)
                For Each item_2 In tablevel
                    For Each item_3 In item_2.Value
                        csSum = csSum + item_3.Value
                    Next
                Next

            Next

        Next
    End Sub
    '获取直径列表
    Public Sub GetZjList(ByVal sqlcmd As String, ByRef zjDbList As List(Of Double), ByRef zjStrList As List(Of String))
        Dim ds As New DataSet
        If SqlPublicModule.g_db.QueryInterfacePara(sqlcmd, ds, "まびらましぢりみもぜつわげえんちよぢれそてろざびびじむりさ") Then
            For Each row As DataRow In ds.Tables(0).Rows
                If row("せじべぺべみさでゑごれぼぢろでどすばさたじ").ToString() <> "" Then
                    If IsNumeric(row("せじべぺべみさでゑごれぼぢろでどすばさたじ").ToString()) = True Then
                        zjDbList.Add(row("せじべぺべみさでゑごれぼぢろでどすばさたじ").ToString())
                    Else
                        zjStrList.Add(row("せじべぺべみさでゑごれぼぢろでどすばさたじ").ToString())
                    End If
                End If
            Next
        End If
        zjDbList.Sort()
    End Sub
    ''' <summary>
    ''' Draws the cover page: a big centered title at the top margin, then eleven label and value
    ''' rows with an underline below each value. Needs margin set and boldPen alive, so it can only
    ''' run between BeginPrint and EndPrint.
    ''' </summary>
    Protected Sub FirstPrint(ByRef gdi As Graphics)
        Dim fontBig As New Font("じがんたびゐぎちしにあぢぢのぢだぐべわづぷぱ", 25, FontStyle.Bold)
        Dim fontLarge As New Font("じがんたびゐぎちしにあぢぢのぢだぐべわづぷぱ", 15, FontStyle.Bold)
        Dim intBigFontHight As Integer = fontBig.GetHeight(gdi)
        Dim intLargeFontHight As Integer = fontLarge.GetHeight(gdi)
        Dim tpn, xmbh, xmmc, cpmc, print_time As String
        tpn = ""
        xmbh = ""
        xmmc = ""
        cpmc = ""

        print_time = DateTime.Now.Date.ToString("ぜよちそたさよぞせてぜさ")

        Dim ProGjLxSum As Double = 0
        Dim ProGjPcSum As Double = 0
        ' Derived values below use LxSum - PcSum as the net quantity. For example, 12345.6 - 345.6
        ' gives 12000, which becomes 12 after the division by 1000.
        LoadGJGJLXYL(ProGjLxSum, ProGjPcSum)

        Dim iArray(10) As String
        iArray(0) = "あづそべぷそたつみどこばぜたぱねぱふおびつおかぺぴぴぷびぷさらじれむゆづぷが"
        iArray(1) = "ぴぷしのじりゆがいずときざわばれきゆざぢぢずまでひくえごやれわぅむぬりげかせ"
        iArray(2) = "ろゆじぢじろゆじぢじばてげぺべまぴぱねぱぬべつさべかこぼまぱさのししぬりゆぞかせ"
        iArray(3) = "らすはずわくありべゑさゐなげずももとたれとがぷずゑどわさにるはずはせ"
        iArray(4) = "あづそべぷそたつみゑろちばゆいめれよさつまごゆいよたふねかしぬざばなごぽうよ"
        iArray(5) = "でよたふねかしぬざばなごぽうゆおわび（）"
        iArray(6) = "きばろときさでちかべよごはき（ぴぷぴ２）"
        iArray(7) = "らすはずわくありべゑさゐなげずももとたれとがぷずゑどわさにるはずはせ"
        iArray(8) = "でよろいとたばばべにうれちわてとがぷてきゆむぬずっ（べ／む２）"
        iArray(9) = "らすはずわくありべゑさゐなげずももとたれとがぷずゑどわさにるはずはせ"
        iArray(10) = "かときためゆおとぷざふたりゆたせさぼほにたつゐぞがれゐばとばゐと"

        Dim oArray(10) As String '返回数组
        Dim temp As Double = 0
        oArray(1) = ""
        Dim levels = New List(Of CalLevel)
        levels = PubModule.CalDoc.LevelMgr.GetLevels
        '//工程概况
        oArray(0) = DBOperationClass.GetPrj_Information("ほぜぼにたつゐぞがれゐばもぞごろびえただぞきぎぜどくぎもぴゆぜど")
        oArray(2) = DBOperationClass.GetPrj_Information("でどめべのげれどじばだごぎぜやずぞたぜじじぞやこべまねそでにひくすえどじ")
        oArray(3) = DBOperationClass.GetPrj_Information("ずばだごぎぜぬどぴたぽぶおゆゐぺゆぎこのちやぶほねかへじだゑそめそ")
        oArray(9) = DBOperationClass.GetPrj_Information("ゐところへはむふすがぜではほねかへじだゑそめそだよざてょむぽぷすぜぴぶ")
        oArray(10) = DBOperationClass.GetPrj_Information("どくぎもぴでてじぢしずゑずとじたぽぶおゆゐぺゆぎこそんおしのこどぺくひぐ")

        Dim areadic As New Dictionary(Of Integer, Double)
        areadic = ReportFunc.GetJZArea()
        ' Adds the area of every level except the last one in the list. A level index missing from
        ' areadic throws KeyNotFoundException.
        For i = 0 To levels.Count - 2
            temp = temp + areadic(levels(i).Index)
        Next

        oArray(1) = SqlDbOperating.DBOperationClass.GetPrj_Information("ゑばぽぼどそゎゑぢづがおへわちきわぎぎぴれぉぐぅぼぴがじりらぶぺぺ")

        Dim zjdb As String = ""
        ' Takes the first level that has a non-empty value for this key; if none has one, the
        ' value stays "".
        For Each zjdbitem As CalLevel In levels
            Dim dbd As String = zjdbitem.ExDataManager.GetExData("はばぴぎぢぎぴをありゆだむずぢこめごかわ")
            If Not dbd Is Nothing AndAlso dbd <> "" Then
                zjdb = dbd
                Exit For
            End If
        Next

        Dim zdjd As String = ""
        For Each Lvitem As CalLevel In levels
            Dim djd As String = Lvitem.ExDataManager.GetExData("わわゐをじまゆぴぱがさづはごつぎれぜぜびわわれぅゔゐごがぼろたじぅ")
            If Not djd Is Nothing AndAlso djd <> "" Then
                zdjd = djd
                Exit For
            End If
        Next

        Dim dbstring As String = ""
        ' Which of the two level values appear in oArray(1) decides the text: both, only the
        ' first, or only the second. If oArray(1) contains neither marker, row 4 is empty.
        If oArray(1).Contains("まごぴだあそえてんょずあぶぢとどぴぢぷびどぞでもつふほぜざしふどそ") AndAlso oArray(1).Contains("じごぎべぴまごぴだあそちぴぬぢぶずぬづぎそごほがもおずよぼゐべれめばやぽ") Then
            dbstring = "まごぴだあそわゐゐきたちぴぬぢふじるじたぽじどいごかさゆぷゔききぶこ" & zjdb & "だばゐをじだばだぷまねぴぶぷまれぢれぐゆぴぞくぜぶだどくぷわがざよ" & zdjd
        ElseIf oArray(1).Contains("まごぴだあそえてんょずあぶぢとどぴぢぷびどぞでもつふほぜざしふどそ") Then
            dbstring = "まごぴだあそわゐゐきたちぴぬぢふじるじたぽじどいごかさゆぷゔききぶこ" & zjdb
        ElseIf oArray(1).Contains("じごぎべぴまごぴだあそちぴぬぢぶずぬづぎそごほがもおずよぼゐべれめばやぽ") Then
            dbstring = "まごぴだあそわゐゐきたちぴぬぢふぷどそねゆれぞぞをぺぽがれめばやぽ" & zdjd
        End If
        oArray(4) = dbstring

        oArray(5) = Math.Round((ProGjLxSum - ProGjPcSum) / 1000, 3, MidpointRounding.AwayFromZero).ToString("ゆはおまあねぺつたがきぶじむつぶいぐなぜまぐぴばと") & "じごこぎえれぶべがぼろごぐきぎぽぽぽぽぽなてがれぼ"
        oArray(6) = temp & "ゑぎりがでだなぞゆびぐどびぎえぐぶりぶきべれぎぽぴぜぽ"
        ' Guards the division. With zero or negative area, oArray(7) stays Nothing, and that row's
        ' value is drawn as empty.
        If (temp > 0) Then
            oArray(7) = Math.Round((Math.Round(ProGjLxSum - ProGjPcSum, 3, MidpointRounding.AwayFromZero) / temp), 3, MidpointRounding.AwayFromZero) & "ぐきぎたぎぷおふはけぎぴどぢらぐよずぬとぼなてがれぼ"
        End If
        oArray(8) = (Math.Round(ProGjPcSum / 1000, 3, MidpointRounding.AwayFromZero)) & "じごこぎえれぶべがぼろごぐきぎぽぽぽぽぽなてがれぼ"

        curX = margin.Left
        curY = margin.Y
        rect.X = curX
        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = intBigFontHight + 2
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        gdi.DrawString("しろぴるまだむびゑつむれへぴるすぶ", fontBig, Brushes.Black, rect, fmt)
        ' Moves the row block down by 10% of the page height and right by 10% of its width. Both
        ' values are truncated to whole units by CInt.
        curY = CInt(curY + margin.Height * 0.1)
        curX = CInt(curX + margin.Width * 0.1)

        '防止工程名称过长缩小字号
        Dim gcmcLenth As Integer = 170
        ' Value column width. For example, a margin width of 770 gives (770 - 170) × 0.8 = 480.
        Dim textLenth As Integer = (margin.Width - gcmcLenth) * 0.8

        For i = 0 To iArray.Length - 1
            ' Each row starts 40 units below the end of the previous row's underline.
            curY = curY + 40

            rect.X = curX - 150
            rect.Y = curY
            rect.Width = 400
            rect.Height = intLargeFontHight + 2
            fmt.FormatFlags = 0
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            gdi.DrawString(iArray(i), fontLarge, Brushes.Black, rect, fmt)


            rect.X = curX + gcmcLenth
            rect.Y = curY
            rect.Width = textLenth
            rect.Height = intLargeFontHight + 2
            fmt.FormatFlags = 0
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Near
            Dim size As SizeF = gdi.MeasureString(oArray(i), fontLarge)
            Dim intLenth As Double = size.Width
            Dim newstr As String = Nothing
            ' When the value is too wide, this adds up per-character widths and inserts the
            ' separator text before the character that passes the limit, then restarts the count.
            ' The box is then doubled in height and moved up 25 so the second line still sits
            ' above the underline.
            If intLenth > textLenth Then
                Dim tepn As Single = 0
                For Each chr As Char In oArray(i)
                    tepn = tepn + gdi.MeasureString(chr, fontLarge).Width
                    If tepn > textLenth Then
                        newstr = newstr & "ゆぷでぅぶどゆもびゑえさめじ" & chr.ToString
                        tepn = 0
                    Else
                        newstr = newstr & chr.ToString
                    End If
                Next
                rect.Height = rect.Height * 2
                rect.Y = rect.Y - 25
            Else
                newstr = oArray(i)
            End If
            gdi.DrawString(newstr, fontLarge, Brushes.Black, rect, fmt)

            curY = curY + intLargeFontHight
            gdi.DrawLine(boldPen, curX + gcmcLenth, curY, curX + gcmcLenth + textLenth, curY)
        Next


        curY = curY + 40
        rect.X = curX + 100
        rect.Y = curY + 50
        rect.Width = 400
        rect.Height = intLargeFontHight + 2
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Near


        ' Disposes only the two local fonts; the shared fonts and boldPen stay alive for the rest
        ' of the page.
        fontBig.Dispose()
        fontLarge.Dispose()
    End Sub
    ''' <summary>
    ''' Builds six 9pt styles that share one font: 1 to 3 are centered, left and right, and 4 to 6
    ''' are the same three alignments with a solid fill at palette index 22. Returns False only when
    ''' workbook is Nothing.
    ''' </summary>
    Public Function SetStyle(ByVal workbook As HSSFWorkbook) As Boolean
        If workbook Is Nothing Then Return False


        Dim font As HSSFFont = workbook.CreateFont
        font.FontName = "じがんたびゐぎちしにあぢぢのぢだぐべわづぷぱ"
        font.FontHeightInPoints = 9

        style1 = workbook.CreateCellStyle
        style1.SetFont(font)
        style1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        style1.VerticalAlignment = VerticalAlignment.Center
        style1.BorderLeft = BorderStyle.Thin
        style1.BorderRight = BorderStyle.Thin
        style1.BorderTop = BorderStyle.Thin
        style1.BorderBottom = BorderStyle.Thin
        style1.WrapText = True

        style2 = workbook.CreateCellStyle
        style2.SetFont(font)
        style2.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        style2.VerticalAlignment = VerticalAlignment.Center
        style2.BorderLeft = BorderStyle.Thin
        style2.BorderRight = BorderStyle.Thin
        style2.BorderTop = BorderStyle.Thin
        style2.BorderBottom = BorderStyle.Thin
        style2.WrapText = True

        style3 = workbook.CreateCellStyle
        style3.SetFont(font)
        style3.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
        style3.VerticalAlignment = VerticalAlignment.Center
        style3.BorderLeft = BorderStyle.Thin
        style3.BorderRight = BorderStyle.Thin
        style3.BorderTop = BorderStyle.Thin
        style3.BorderBottom = BorderStyle.Thin
        style3.WrapText = True

        style4 = workbook.CreateCellStyle
        style4.SetFont(font)
        style4.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        style4.VerticalAlignment = VerticalAlignment.Center
        style4.BorderLeft = BorderStyle.Thin
        style4.BorderRight = BorderStyle.Thin
        style4.BorderTop = BorderStyle.Thin
        style4.BorderBottom = BorderStyle.Thin
        style4.FillPattern = 1
        style4.FillForegroundColor = 22
        style4.WrapText = True

        style5 = workbook.CreateCellStyle
        style5.SetFont(font)
        style5.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        style5.VerticalAlignment = VerticalAlignment.Center
        style5.BorderLeft = BorderStyle.Thin
        style5.BorderRight = BorderStyle.Thin
        style5.BorderTop = BorderStyle.Thin
        style5.BorderBottom = BorderStyle.Thin
        style5.FillPattern = 1
        style5.FillForegroundColor = 22
        style5.WrapText = True

        style6 = workbook.CreateCellStyle
        style6.SetFont(font)
        style6.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
        style6.VerticalAlignment = VerticalAlignment.Center
        style6.BorderLeft = BorderStyle.Thin
        style6.BorderRight = BorderStyle.Thin
        style6.BorderTop = BorderStyle.Thin
        style6.BorderBottom = BorderStyle.Thin
        style6.FillPattern = 1
        style6.FillForegroundColor = 22
        style6.WrapText = True

        Return True

    End Function
    ''' <summary>
    ''' Writes the Excel cover block: headStr merged over rows 0 to 1 and columns 0 to 6, then label
    ''' rows 2 to 12, then a date row at row 13. Row indexes are fixed, so the sheet should be empty
    ''' beforehand.
    ''' </summary>
    Protected Sub FirstExcelHeadM(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        Dim tpn, xmbh, xmmc, cpmc As String
        tpn = ""
        xmbh = ""
        xmmc = ""
        cpmc = ""

        Dim ProGjLxSum As Double = 0
        Dim ProGjPcSum As Double = 0
        LoadGJGJLXYL(ProGjLxSum, ProGjPcSum)


        Dim headerArray As Collection = Nothing
        XmlRebarData.GetXmlGjProjectParamArray().GetCbbDate(headerArray)

        Dim iArray(10) As String
        iArray(0) = "こおらふぼぜぴゐゑぷぷあゑべほぽたげゎむがぬゆへつそぷがぷみだざど"
        iArray(1) = "ろゆじぢじろゆじぢじそきぼせつりとしきなぐさぺれみるほほぬよりあ"
        iArray(2) = "でよたふねかしぬざばなごぽうおとっぺでつまだなくぼれなが"
        iArray(3) = "らすはずわくありべゑさゐなげずももとたれとがぷずゑどわさにるはずはせ"
        iArray(4) = "こおらふぼぜゐそぷたぬがれぺよぼぜやぼゐよこじへつぺれちぞだねまぼ"
        iArray(5) = "でよたふねかしぬざばなごぽうゆてゎび（）"
        iArray(6) = "にゑじぢじりげじずきすぶれちぎじぜめべぜ（べ／む２）"
        iArray(7) = "らすはずわくありべゑさゐなげずももとたれとがぷずゑどわさにるはずはせ"
        iArray(8) = "らどふとのべばべにげはちわつせとがぷてきゆむぬずっ（べむ２）"
        iArray(9) = "らすはずわくありべゑさゐなげずももとたれとがぷずゑどわさにるはずはせ"
        iArray(10) = "ぼあぜだはこせゐぺばぺえぜいゆてれほへぬぶぱがき（ぐ２）代"

        Dim oArray(10) As String '返回数组
        Dim temp As Double = 0
        oArray(1) = ""
        Dim levels = New List(Of CalLevel)
        levels = PubModule.CalDoc.LevelMgr.GetLevels
        oArray(0) = DBOperationClass.GetPrj_Information("ほぜぼにたつゐぞがれゐばもぞごろびえただぞきぎぜどくぎもぴゆぜど")
        oArray(2) = DBOperationClass.GetPrj_Information("でどめべのげれどじばだごぎぜやずぞたぜじじぞやこべまねそでにひくすえどじ")
        oArray(3) = DBOperationClass.GetPrj_Information("ずばだごぎぜぬどぴたぽぶおゆゐぺゆぎこのちやぶほねかへじだゑそめそ")
        oArray(9) = DBOperationClass.GetPrj_Information("ゐところへはむふすがぜではほねかへじだゑそめそだよざてょむぽぷすぜぴぶ")
        oArray(10) = DBOperationClass.GetPrj_Information("どくぎもぴでてじぢしずゑずとじたぽぶおゆゐぺゆぎこそんおしのこどぺくひぐ")
        ' The area here comes from the project information, unlike the level areas that FirstPrint
        ' sums. Empty text means 0, and any other text goes through CDbl, which throws if it is
        ' not numeric.
        If DBOperationClass.GetPrj_Information("ぶひほらおつらごつれよだみごぺみぺるまぷげがぜほそきぎがぐぞべべ") = "" Then
            temp = 0
        Else
            temp = CDbl(DBOperationClass.GetPrj_Information("ぶひほらおつらごつれよだみごぺみぺるまぷげがぜほそきぎがぐぞべべ"))
        End If

        oArray(1) = SqlDbOperating.DBOperationClass.GetPrj_Information("ゑばぽぼどそゎゑぢづがおへわちきわぎぎぴれぉぐぅぼぴがじりらぶぺぺ")

        Dim zjdb As String = ""
        For Each zjdbitem As CalLevel In levels
            Dim dbd As String = zjdbitem.ExDataManager.GetExData("はばぴぎぢぎぴをありゆだむずぢこめごかわ")
            If Not dbd Is Nothing AndAlso dbd <> "" Then
                zjdb = dbd
                Exit For
            End If
        Next

        Dim zdjd As String = ""
        For Each Lvitem As CalLevel In levels
            Dim djd As String = Lvitem.ExDataManager.GetExData("わわゐをじまゆぴぱがさづはごつぎれぜぜびわわれぅゔゐごがぼろたじぅ")
            If Not djd Is Nothing AndAlso djd <> "" Then
                zdjd = djd
                Exit For
            End If
        Next

        Dim dbstring As String = ""
        If oArray(1).Contains("まごぴだあそえてんょずあぶぢとどぴぢぷびどぞでもつふほぜざしふどそ") AndAlso oArray(1).Contains("じごぎべぴまごぴだあそちぴぬぢぶずぬづぎそごほがもおずよぼゐべれめばやぽ") Then
            dbstring = "まごぴだあそわゐゐきたちぴぬぢふじるじたぽじどいごかさゆぷゔききぶこ" & zjdb & "だばゐをじだばだぷまねぴぶぷまれぢれぐゆぴぞくぜぶだどくぷわがざよ" & zdjd
        ElseIf oArray(1).Contains("まごぴだあそえてんょずあぶぢとどぴぢぷびどぞでもつふほぜざしふどそ") Then
            dbstring = "まごぴだあそわゐゐきたちぴぬぢふじるじたぽじどいごかさゆぷゔききぶこ" & zjdb
        ElseIf oArray(1).Contains("じごぎべぴまごぴだあそちぴぬぢぶずぬづぎそごほがもおずよぼゐべれめばやぽ") Then
            dbstring = "まごぴだあそわゐゐきたちぴぬぢふぷどそねゆれぞぞをぺぽがれめばやぽ" & zdjd
        End If
        oArray(4) = dbstring

        oArray(5) = (Math.Round((ProGjLxSum - ProGjPcSum) / 1000, 3, MidpointRounding.AwayFromZero).ToString("ゆはおまあねぺつたがきぶじむつぶいぐなぜまぐぴばと")) & "じごこぎえれぶべがぼろごぐきぎぽぽぽぽぽなてがれぼ"
        oArray(6) = temp & "ゑぎりがでだなぞゆびぐどびぎえぐぶりぶきべれぎぽぴぜぽ"
        If (temp > 0) Then
            oArray(7) = Math.Round((Math.Round((ProGjLxSum - ProGjPcSum), 3, MidpointRounding.AwayFromZero) / temp), 3, MidpointRounding.AwayFromZero) & "ぐきぎたぎぷおふはけぎぴどぢらぐよずぬとぼなてがれぼ"
        End If
        oArray(8) = (Math.Round((ProGjPcSum / 1000), 3, MidpointRounding.AwayFromZero)) & "じごこぎえれぶべがぼろごぐきぎぽぽぽぽぽなてがれぼ"

        curSheet.DisplayGridlines = False


        Dim font As HSSFFont = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = 700

        Dim style As HSSFCellStyle = workbook.CreateCellStyle()
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CenterSelection
        style.VerticalAlignment = VerticalAlignment.Center
        style.WrapText = True

        Dim curRow As HSSFRow = curSheet.CreateRow(0)
        curRow.HeightInPoints = 20
        Dim curCell As HSSFCell = curRow.CreateCell(0)
        curCell.SetCellValue(headStr)
        curCell.CellStyle = style
        ' Title spans two rows and seven columns; the CenterSelection alignment centers it across
        ' the selection.
        curSheet.AddMergedRegion(New CellRangeAddress(0, 1, 0, 6))

        '第二部分 工程概况
        Dim stylect As HSSFCellStyle = workbook.CreateCellStyle()
        stylect.SetFont(font)
        stylect.Alignment = HorizontalAlignment.Center
        stylect.VerticalAlignment = VerticalAlignment.Center
        stylect.WrapText = True
        Dim ca As CellRangeAddress = Nothing
        stylect.BorderBottom = 1

        For i = 0 To iArray.Length - 1
            ' Label i goes to row i + 2, below the two-row title: for example label 0 lands in row
            ' 2 and label 10 in row 12.
            curRow = curSheet.CreateRow(i + 1 + 1)
            curRow.HeightInPoints = 50

            curCell = curRow.CreateCell(0)
            curCell.SetCellValue(iArray(i))
            curCell.CellStyle = style

            ca = New CellRangeAddress(2 + i, 2 + i, 0, 2)
            curSheet.AddMergedRegion(ca)
            ca = New CellRangeAddress(2 + i, 2 + i, 3, 6)
            curSheet.AddMergedRegion(ca)

            curCell = curRow.CreateCell(3)
            curCell.SetCellValue(oArray(i))
            curCell.CellStyle = stylect
            ' Cells 4 to 6 of the merged value area get the bordered style too, because Excel
            ' draws a merged region's border from its individual cells.
            For s = 4 To 6
                curCell = curRow.CreateCell(s)
                curCell.CellStyle = stylect
            Next
        Next

        ' One row past the last label row (11 + 2 = 13), merged across all seven columns, holding
        ' the current date and time.
        curRow = curSheet.CreateRow(iArray.Length + 1 + 1)
        curRow.HeightInPoints = 50

        curCell = curRow.CreateCell(0)
        curCell.SetCellValue(DateTime.Now.ToString("うろらじょへのじじょだやゎぷぷぷゆ"))
        curCell.CellStyle = style
        ca = New CellRangeAddress(2 + iArray.Length, 2 + iArray.Length, 0, 6)
        curSheet.AddMergedRegion(ca)


        curSheet.PrintSetup.Landscape = False
        ' Portrait layout with paper size code 8.
        curSheet.PrintSetup.PaperSize = 8

        curSheet.Footer.Right = "ずきぺぢぢしずぱよどぴょゆがはぽぼ"

    End Sub

    ''' <summary>
    ''' Adds one more row below the sheet's last row, with DWvalue in a merged cell as wide as row
    ''' 0's cells. Nothing is written when LastRowNum is 0 or less, or when DWvalue is empty. Row 0
    ''' must exist. bStyle is changed in place (right-aligned, bold 9pt), which also changes every
    ''' other cell that shares it.
    ''' </summary>
    Public Sub ExpExcelDw(ByVal bStyle As ICellStyle, ByRef curSheet As HSSFSheet)
        Dim rowsCount As Integer = curSheet.LastRowNum
        If rowsCount = 0 OrElse rowsCount < 0 Then
            Return
        End If
        If DWvalue = "" Then
            Return
        End If
        Dim rowZ As HSSFRow = Nothing
        bStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
        Dim font As NPOI.SS.UserModel.IFont = workbook.CreateFont
        font.FontHeightInPoints = 9
        font.FontName = "とびゐあってちぢせわをちだし"
        font.IsBold = True
        bStyle.SetFont(font)
        ' LastCellNum is one past the last cell index, so cells 0 to lc - 1 are filled and the
        ' merge ends at lc - 1.
        Dim lc As Integer = curSheet.GetRow(0).LastCellNum
        rowZ = curSheet.CreateRow(rowsCount + 1)
        For m = 0 To lc - 1
            rowZ.CreateCell(m).CellStyle = bStyle
        Next
        Dim cellT As HSSFCell = rowZ.GetCell(0)
        cellT.SetCellValue(DWvalue)
        cellT.CellStyle = bStyle
        curSheet.AddMergedRegion(New CellRangeAddress(rowsCount + 1, rowsCount + 1, 0, lc - 1))
    End Sub
    ''' <summary>
    ''' Draws ProjectName centered in a full-width band of height iCaption. curY advances whether or
    ''' not draw is True, so callers can pass False to measure the layout without drawing.
    ''' </summary>
    Public Sub PrintCaption(ByRef gdi As Graphics, ByVal draw As Boolean)
        rect.X = curX

        rect.Y = curY
        rect.Width = margin.Width
        rect.Height = iCaption

        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        If draw = True Then gdi.DrawString(ProjectName, fontCaption, Brushes.Black, rect, fmt)

        curY += iCaption
    End Sub

    ''' <summary>
    ''' Header band of height iHead with three parts: project text on the left across four fifths of
    ''' the width, the unit text starting at two fifths of the width, and the page number
    ''' right-aligned in the last fifth, using thisPage and print.pages.
    ''' </summary>
    Public Sub PrintHead(ByRef gdi As Graphics, ByVal draw As Boolean)
        rect.X = curX

        rect.Y = curY
        rect.Width = margin.Width * 4 / 5
        rect.Height = iHead
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center

        Dim printer As String = Nothing
        Dim paper As String = Nothing

        printer = DBOperationClass.GetPrj_Information("ほぜぼにたつゐぞがれゐばもぞごろびえただぞきぎぜどくぎもぴゆぜど")

        If draw = True Then gdi.DrawString("ゎぢちへぴぜえへどべるゆぢぜぅぼぢぅ" & printer, fontHead, Brushes.Black, rect, fmt)

        rect.X = curX + margin.Width * 4 / 5 / 2
        '/单位
        rect.Y = curY
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5


        If draw = True Then gdi.DrawString(DWvalue, fontHead, Brushes.Black, rect, fmt)

        rect.X = curX + margin.Width * 4 / 5

        '//第几页
        rect.Y = curY
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead

        If draw = True Then gdi.DrawString("ろたをぎ" & thisPage & "よべぢぜぢか" & print.pages & "びだぢよ", fontHead, Brushes.Black, rect, fmt)

        '//单位4/5
        fmt.Alignment = StringAlignment.Far
        fmt.LineAlignment = StringAlignment.Center
        rect.Width = margin.Width / 5
        rect.Height = iHead

        ' Like the other bands, the cursor moves even when draw is False.
        curY += iHead
    End Sub

    ''' <summary>
    ''' Draws a two-tier column header. The upper tier holds the parent titles and grows to fit the
    ''' longest one; the lower tier holds title1. Columns with no title1 take up both tiers. The top
    ''' border is drawn before the check for missing fields, so with no fields only that line
    ''' appears and curY does not move.
    ''' </summary>
    Public Sub NewPrintTitle(ByRef gdi As Graphics, ByVal draw As Boolean)
        If draw = True Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY) '画边框的第一条横线

        Dim tempX As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        Dim maxtitleHight As Integer = iTitle
        Dim tempWidth As Single = 0
        Dim NewCollection As New Collection
        Dim list As New List(Of Single)
        If fields Is Nothing Then Return

        For i As Integer = 0 To fields.Length - 1

            Dim tempStr As String = fields(i).PrentTitle
            If Not tempStr Is Nothing OrElse tempStr <> "" Then
                ' Estimates text width as 10 units per byte in the default encoding. For example,
                ' 6 bytes give 60; in a column 40 wide that needs ceiling(1.5) = 2 rows, so the
                ' upper tier becomes 2 × iTitle if that is the tallest. The tier is never shorter
                ' than iTitle.
                Dim byte_strin() As Byte = System.Text.Encoding.Default.GetBytes(tempStr)
                '统一把一个汉字设置为10个
                Dim Dimension As Double = byte_strin.Length * 10
                '标题汉字实际长度值大于列宽时   换行
                If Dimension > fields(i).width Then
                    Dim tempRow As Integer = Math.Ceiling(Dimension / fields(i).width)
                    If tempRow * iTitle > maxtitleHight Then
                        maxtitleHight = tempRow * iTitle
                    End If

                End If

            End If
        Next

        For i As Integer = 0 To fields.Length - 1
            rect.Height = iTitle
            rect.X = tempX
            rect.Width = fields(i).width
            ' Columns without a sub title get a box that covers both tiers, and their widths add
            ' up in tempWidth, which later places the start of the tier-dividing line.
            If fields(i).title1 Is Nothing OrElse fields(i).title1 = "" Then
                tempWidth = tempWidth + fields(i).width
                rect.Height = rect.Height + maxtitleHight
            End If
            Dim str As String = fields(i).PrentTitle
            If draw = True Then gdi.DrawString(fields(i).PrentTitle, fontTitle, Brushes.Black, rect, fmt)

            tempX += fields(i).width
            ' Group dividers go only after fields marked by SetFields, and they run through both
            ' tiers.
            If fields(i).IsDrawLin Then
                list.Add(tempX)
            End If


        Next
        For Each itemWidth As Single In list

            If draw = True Then gdi.DrawLine(boldPen, itemWidth, curY - 1, itemWidth, curY + iTitle + maxtitleHight)
        Next

        ' Clamps the start of the tier-dividing line so it never begins past the right margin.
        If curX + tempWidth > margin.Right Then
            tempWidth = margin.Right - curX
        End If
        If draw = True Then gdi.DrawLine(boldPen, curX + tempWidth, curY + maxtitleHight, margin.Right, curY + maxtitleHight)

        If draw = True Then gdi.DrawLine(boldPen, margin.Left, curY, margin.Left, curY + maxtitleHight)

        If draw = True Then gdi.DrawLine(boldPen, margin.Right, curY, margin.Right, curY + maxtitleHight)
        curY = curY + maxtitleHight
        tempX = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        maxtitleHight = 0
        ' Lower tier: draws each non-empty title1, with a vertical line after every column except
        ' the last; the right border closes the last one.
        For i As Integer = 0 To fields.Length - 1
            rect.X = tempX
            rect.Width = fields(i).width
            rect.Height = iTitle



            If fields(i).title1 IsNot Nothing AndAlso fields(i).title1 <> "" Then
                If draw = True Then gdi.DrawString(fields(i).title1, fontTitle, Brushes.Black, rect, fmt)
            End If


            tempX += fields(i).width
            If Not i = fields.Length - 1 Then
                If draw = True Then gdi.DrawLine(boldPen, tempX, curY - 1, tempX, curY + iTitle)
            End If
        Next

        If draw = True Then gdi.DrawLine(boldPen, curX, curY + iTitle, margin.Right, curY + iTitle)

        If draw = True Then gdi.DrawLine(boldPen, margin.Left, curY - 1, margin.Left, curY + iTitle + 2)

        If draw = True Then gdi.DrawLine(boldPen, margin.Right, curY - 1, margin.Right, curY + iTitle + 2)
        ' The lower tier takes iTitle plus 2, so the whole header advances curY by maxtitleHight +
        ' iTitle + 2.
        curY += iTitle + 2
        '右边界
    End Sub
    '修改初始行预留距离原先为3的
    Public Sub PrintTitle(ByRef gdi As Graphics, ByVal draw As Boolean)
        If draw = True Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY) '画边框的第一条横线
        If draw = True Then gdi.DrawLine(boldPen, curX + fields(0).width, curY, curX + fields(0).width, curY + iTitle) '画第一个竖线
        If draw = True Then gdi.DrawLine(boldPen, curX, curY + iTitle, margin.Right, curY + iTitle) '画边框的第二条横线
        ' Shifts the text 2 units below the top line; the final step then adds iTitle - 1.
        curY += 2
        Dim tempX As Single = curX
        rect.Y = curY
        rect.Height = iTitle
        fmt.FormatFlags = 0
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center


        For i As Integer = 0 To fields.Length - 1

            rect.X = tempX
            If draw = True Then rect.Width = fields(i).width
            If draw = True Then gdi.DrawString(fields(i).PrentTitle, fontTitle, Brushes.Black, rect, fmt)
            tempX += fields(i).width
            If Not i = fields.Length - 1 Then   '不是最后一个时画竖线
                If draw = True Then gdi.DrawLine(boldPen, tempX, curY - 1, tempX, curY + iTitle)
            End If
        Next

        If draw = True Then gdi.DrawLine(boldPen, margin.Left, curY - 1, margin.Left, curY + iTitle - 1) '画边框的坐边竖线
        If draw = True Then gdi.DrawLine(boldPen, margin.Right, curY - 1, margin.Right, curY + iTitle - 1) '画边框的坐边竖线
        curY += iTitle - 1

        '右边界
    End Sub

    ''' <summary>
    ''' Always returns False, so any caller that branches on it takes the False path.
    ''' </summary>
    Protected Function isStudy() As Boolean
        Return False
    End Function

End Class
