' Exports the form's result trees to Excel and builds the per-floor area index summary. The
' general export button checks which main tab is showing, and within some tabs which sub-tab, then
' hands the matching tree list to a ReportCommonLib report object, which does the actual export.
' The index view reads floor numbers from the database into a grid, turns the grid into a
' floor-to-value Collection and feeds it, with the entered building area, to ZbView, which fills
' tlZbhz. ExpExcel writes tlZbhz to an .xls workbook through NPOI. The formula-merge menu clears
' the shared result collections, refills them through GetDataClass, then redraws the form.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports System.Runtime
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports ReportCommonLib
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports System.Drawing.Printing
Imports System.IO
Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs at most one report branch per click, chosen by the Name of the selected main tab; a tab
    ''' name that matches no branch does nothing. Detail-style tabs use DetailModeReport and summary
    ''' tabs use SumModeReport. ExpExcel is called only when Init returns True, so a failed Init
    ''' exits silently. The new PrintDocument is only handed to Init; nothing here prints it.
    ''' </summary>
    Private Sub btnExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportExcel.Click
        Dim pd As New PrintDocument
        If TabZong.SelectedTab.Name = "qddegj" Then
            ' The per-component tree has nothing to export until a component type has been picked,
            ' so the user is told to choose one and the export stops.
            If gjviewObj Is Nothing Then
                MsgBox("请选择构件类型", MsgBoxStyle.Information, "算量")
                Exit Sub
            End If
            Dim a As New ReportCommonLib.DetailModeReport
            ' The level 5 and the ReportMode value are passed straight to Init. Each branch in
            ' this method pairs one tree list with its own Columns and a report title.
            If a.Init(tlQddemx, pd, 5, "工程量计算式（按构件）", tlQddemx.Columns,False, , , ReportBaseClass.ReportMode.Qddemx) Then
                a.ExpExcel(sender, e)
            End If
        ElseIf TabZong.SelectedTab.Name = "qddefbfx" Then
            Dim initLevel As Integer = 5
            ' These three checks are separate Ifs rather than ElseIf, but SelectedIndex has one
            ' value, so only one of them can run.
            If TabFbFormula.SelectedIndex = 0 Then
                Dim a As New ReportCommonLib.DetailModeReport
                If a.Init(tlFbfxqd, pd, initLevel, "分部清单", tlFbfxqd.Columns,  False, , , ReportBaseClass.ReportMode.Qddegj) Then
                    a.ExpExcel(sender, e)
                End If
            End If
            If TabFbFormula.SelectedIndex = 1 Then
                Dim a As New ReportCommonLib.DetailModeReport
                If a.Init(TreeFbDeFormual, pd, initLevel, "分部清单定额", TreeFbDeFormual.Columns, False, , , ReportBaseClass.ReportMode.Qddegj) Then
                    a.ExpExcel(sender, e)
                End If
            End If
            If TabFbFormula.SelectedIndex = 2 Then
                Dim a As New ReportCommonLib.DetailModeReport
                If a.Init(TreeDEJJ, pd, initLevel, "分部定额计价", TreeDEJJ.Columns, False, , , ReportBaseClass.ReportMode.Qddegj) Then
                    a.ExpExcel(sender, e)
                End If
            End If
        ElseIf TabZong.SelectedTab.Name = "qddecsqd" Then
            Dim initLevel As Integer = 5
            If TabControCuos.SelectedIndex = 0 Then
                Dim a As New ReportCommonLib.DetailModeReport
                If a.Init(tlCsqd1, pd, initLevel, "措施清单", tlCsqd1.Columns, False, , , ReportBaseClass.ReportMode.Qddegj) Then
                    a.ExpExcel(sender, e)
                End If
            ElseIf TabControCuos.SelectedIndex = 1 Then
                Dim a As New ReportCommonLib.DetailModeReport
                If a.Init(TreeCSqdde1, pd, initLevel, "措施清单定额", TreeCSqdde1.Columns, False, , , ReportBaseClass.ReportMode.Qddegj) Then
                    a.ExpExcel(sender, e)
                End If
            ElseIf TabControCuos.SelectedIndex = 2 Then
                Dim a As New ReportCommonLib.DetailModeReport
                If a.Init(TreeCSJJ1, pd, initLevel, "措施定额计价", TreeCSJJ1.Columns, False, , , ReportBaseClass.ReportMode.Qddegj) Then
                    a.ExpExcel(sender, e)
                End If
            End If
        ElseIf TabZong.SelectedTab.Name = "qddegcl" Then
            Dim initLevel As Integer = 5
            ' The summary tab has six sub-pages. Indexes 0 to 4 map to the five quantity trees,
            ' and all of them use the fixed level 5.
            If TabDORLETOR.SelectedIndex = 0 Then
                Dim a As New ReportCommonLib.SumModeReport
                If a.Init(tlGclqd, pd, initLevel, "分部清单工程量（不含定额）", tlGclqd.Columns, False, , , ReportBaseClass.ReportMode.Qdgclhz) Then
                    a.ExpExcel(sender, e)
                End If
            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                Dim a As New ReportCommonLib.SumModeReport
                If a.Init(TreeQdDeResult, pd, initLevel, "分部清单工程量（含定额）", TreeQdDeResult.Columns, False, , , ReportBaseClass.ReportMode.Qdgclhz) Then
                    a.ExpExcel(sender, e)
                End If
            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                Dim a As New ReportCommonLib.SumModeReport
                If a.Init(TreeCSQdResult, pd, initLevel, "措施清单工程量（不含定额）", TreeCSQdResult.Columns, False, , , ReportBaseClass.ReportMode.Qdgclhz) Then
                    a.ExpExcel(sender, e)
                End If
            ElseIf TabDORLETOR.SelectedIndex = 3 Then
                Dim a As New ReportCommonLib.SumModeReport
                If a.Init(TreeCSQdDeResults, pd, initLevel, "措施清单工程量（含定额）", TreeCSQdDeResults.Columns, False, , , ReportBaseClass.ReportMode.Qdgclhz) Then
                    a.ExpExcel(sender, e)
                End If
            ElseIf TabDORLETOR.SelectedIndex = 4 Then
                Dim a As New ReportCommonLib.SumModeReport
                If a.Init(TreeFBde, pd, initLevel, "分部定额工程量", TreeFBde.Columns, False, , , ReportBaseClass.ReportMode.Qdgclhz) Then
                    a.ExpExcel(sender, e)
                End If
            ElseIf TabDORLETOR.SelectedIndex = 5 Then

            End If
        ElseIf TabZong.SelectedTab.Name = "qddezshz" Then
            Dim a As New ReportCommonLib.SumModeReport
            Dim initLevel As Integer = 0
            ' Unlike the fixed level 5 used above, the room-decoration and door-window summaries
            ' take their level from GetLevel on the tree being exported.
            initLevel = GetLevel(tlZshz)
            If a.Init(tlZshz, pd, initLevel, "房间装饰汇总表", tlZshz.Columns, , , , ReportBaseClass.ReportMode.Qdgclhz) Then
                a.ExpExcel(sender, e)
            End If
        ElseIf TabZong.SelectedTab.Name = "qddemcdhz" Then
            Dim a As New ReportCommonLib.SumModeReport
            Dim initLevel As Integer = 0
            initLevel = GetLevel(tlMcdhz)
            If a.Init(tlMcdhz, pd, initLevel, "门窗洞汇总表", tlMcdhz.Columns, , , , ReportBaseClass.ReportMode.Qdgclhz) Then
                a.ExpExcel(sender, e)
            End If
        ElseIf TabZong.SelectedTab.Name = "swlgj" Then
            Dim s As New ReportCommonLib.DetailModeReport
            If zdyviewObj Is Nothing Then
                MsgBox("请选择构件类型", MsgBoxStyle.Information, "算量")
                Return
            End If
            Dim reportName As String = ""
            ' m_isQDMxRule picks which of two titles the quantity-detail export gets. The tree and
            ' the mode stay the same.
            If m_isQDMxRule Then
                reportName = "清单规则实物量明细"
            Else
                reportName = "定额规则实物量明细"
            End If

            If s.Init(tlSwlmx, pd, 5, reportName, tlSwlmx.Columns, , , , ReportBaseClass.ReportMode.Qddemx) Then
                s.ExpExcel(sender, e)
            End If
        ElseIf TabZong.SelectedTab.Name = "swlgcl" Then
            Dim initLevel As Integer = 0
            Dim swlhd As New ReportCommonLib.SumModeReport
            initLevel = GetLevel(tlSwlhz)
            If swlhd.Init(tlSwlhz, pd, initLevel, "实物量工程量", tlSwlhz.Columns, , , , ReportBaseClass.ReportMode.Qdgclhz) Then
                swlhd.ExpExcel(sender, e)
            End If
        End If
    End Sub



    ''' <summary>
    ''' Copies the shared s_isTopmost flag onto the form's TopMost. The checkbox's own state is not
    ''' read, so the flag must already be updated when this runs.
    ''' </summary>
    Private Sub chkTopMost_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If s_isTopmost Then
            Me.TopMost = True
        Else
            Me.TopMost = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the data first and then redraws, so the repaint shows the rebuilt data.
    ''' </summary>
    Private Sub chkChange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        InitData()

        RepaintData()
    End Sub
    ''' <summary>
    ''' Builds the index summary. It needs a selected type and a positive numeric building area. The
    ''' progress indicator starts before validation, and the early exits sit inside Try, so Finally
    ''' still closes it. Those exits also skip the status-bar update after the Try block.
    ''' </summary>
    Private Sub BtnYesLook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYesLook.Click
        If ComboBoxType.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim load As New LoadingProgressClass()

        load.StartProgress("正在取数据")
        Dim jzmj As Double
        Dim floorcol As Collection
        Try
            jzmj = 0.0
            ' Text that is not numeric, or a value of zero or less, ends the handler without
            ' building anything. For example, "abc", "0" and "-5" all stop here, while "1200" goes
            ' on.
            If Not IsNumeric(TextBoxJZMJ.Text) Then
                Exit Sub
            End If
            jzmj = CDbl(TextBoxJZMJ.Text)
            If jzmj <= 0.0 Then
                Exit Sub
            End If
            ' The selected type text is stored before the view is built, and ZbView is set up
            ' afterwards.
            Set_pub_zb_pro_type(ComboBoxType.Text)

            LoadFloorZBMJ()
            ' If the floor grid is still empty after loading, GetFloorZBMJ leaves floorcol as
            ' Nothing, and ZbView receives Nothing for floorjzmj.
            GetFloorZBMJ(floorcol)
            Dim zbview As New ZbView()
            ' floorjzmj has to be set before init, Initdata and AddTreeListView1 run in that order
            ' and fill tlZbhz.
            zbview.floorjzmj = floorcol
            zbview.init(g_db, db, tlZbhz, jzmj)
            zbview.Initdata()
            zbview.AddTreeListView1()
        Finally
            load.EndProgress()
        End Try

        ' Checks the text again because this line is reached only after validation passed. The
        ' area is stored through Update_jzmj, and the status bar is then refreshed from tlZbhz.
        If IsNumeric(TextBoxJZMJ.Text) Then
            Dim dtotal As Double
            dtotal = 0
            dtotal = CDbl(TextBoxJZMJ.Text)
            Update_jzmj(dtotal)
        End If

        ShowInfoInStatus(tlZbhz, 1, 2, 3, tlStatusZbhz)
    End Sub
    ''' <summary>
    ''' Fills the floor grid once, only while it has no rows, so rows the user has already edited
    ''' are kept on later clicks. Each row holds a floor number and a default value of "1".
    ''' </summary>
    Private Sub LoadFloorZBMJ()
        If DataGridView1.RowCount = 0 Then
            Dim sqlstr As String
            ' The query returns a single row. Column 0 is the highest floorfrom and column 1 is
            ' the lowest.
            sqlstr = "select max(floorfrom),min(floorfrom) from ins_compute_zdy_result "
            g_db.SqlParameters.Clear()
            Dim ds As DataSet = Nothing
            g_db.QueryInterfacePara(sqlstr, ds, "")
            If ds.Tables(0).Rows.Count = 0 Then
                Return
            End If
            ' Despite the names, iMax takes column 1 (the lowest floor) and iMin takes column 0
            ' (the highest). That is why the loop below runs upward. Integer.MaxValue marks a NULL
            ' result.
            Dim iMax As Integer = Integer.MaxValue
            If Not IsDBNull(ds.Tables(0).Rows(0).Item(1)) Then
                iMax = ds.Tables(0).Rows(0).Item(1)
            End If
            Dim iMin As Integer = Integer.MaxValue
            If Not IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
                iMin = ds.Tables(0).Rows(0).Item(0)
            End If

            ' If either aggregate came back NULL (for example, an empty table), no rows are added.
            If iMax = Integer.MaxValue OrElse iMin = Integer.MaxValue Then
                Return
            Else
                ' Floor 0 is skipped. For floors from -2 to 3, the rows added are -2, -1, 1, 2 and
                ' 3. If the lowest floor were above the highest, the loop would add nothing.
                For i As Integer = iMax To iMin
                    If i = 0 Then
                        Continue For
                    End If

                    DataGridView1.Rows.Add(New Object() {i, "1"})
                Next
            End If

        End If
    End Sub
    ''' <summary>
    ''' Turns the grid into a Collection keyed by the floor number in column 0, with the column 1
    ''' value as the item. floorCol is assigned only when the grid has rows, otherwise the caller's
    ''' variable is left unchanged.
    ''' </summary>
    Private Sub GetFloorZBMJ(ByRef floorCol As Collection)
        If DataGridView1.RowCount = 0 Then
            Return
        End If

        floorCol = New Collection()
        For i = 0 To DataGridView1.Rows.Count - 1
            ' A Visual Basic Collection throws when the same key is added twice, so each floor
            ' number in column 0 must be unique.
            floorCol.Add(DataGridView1.Rows(i).Cells(1).Value, DataGridView1.Rows(i).Cells(0).Value)
        Next
    End Sub
    ''' <summary>
    ''' Opens the index-type settings form without blocking. Setting Owner keeps it tied to this
    ''' form, and it shares the same two database objects.
    ''' </summary>
    Private Sub BtnSetType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSetType.Click
        Setzbtypeform = New ZBForm()
        Setzbtypeform.Init(g_db, db)
        Setzbtypeform.Owner = Me
        Setzbtypeform.Show()
    End Sub
    Private Sub BtnExcelOutPut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExcelOutPut.Click
        ExpExcel()
    End Sub
    ''' <summary>
    ''' Writes tlZbhz to a legacy .xls workbook. Row 0 of every sheet is the header. Only top-level
    ''' nodes and their direct children are written, each as one row in tree order. Deeper levels
    ''' are not exported.
    ''' </summary>
    Private Sub ExpExcel()
        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "指标(*.xls)|*.xls"

        saveFileDialog1.DefaultExt = "xls"

        saveFileDialog1.Title = "导出Excel"

        saveFileDialog1.FileName = "指标汇总"

        Dim result As DialogResult = saveFileDialog1.ShowDialog()

        If result = System.Windows.Forms.DialogResult.Cancel Then
            Return
        End If

        Dim sFileName As String = saveFileDialog1.FileName
        ' HSSFWorkbook writes the .xls format, which allows at most 65536 rows per sheet, numbered
        ' 0 to 65535.
        Dim workBook As New HSSFWorkbook()

        Dim sheet As ISheet = workBook.CreateSheet("列表1")  '创建工作薄
        sheet.DisplayGridlines = False
        Call CreateHeader(workBook, sheet)
        ' row holds the index of the last row written, and it starts at the header row. sheetnum
        ' is the number to use for the next sheet's name.
        Dim row As Integer = 0
        Dim sheetnum As Integer = 2
        Dim font As HSSFFont = workBook.CreateFont()

        font.FontHeightInPoints = 9
        font.FontName = "宋体"
        Dim styleCenter As HSSFCellStyle = workBook.CreateCellStyle()
        styleCenter.SetFont(font)
        styleCenter.Alignment = HorizontalAlignment.CENTER
        styleCenter.BorderLeft = BorderStyle.THIN
        styleCenter.BorderRight = BorderStyle.THIN
        styleCenter.BorderTop = BorderStyle.THIN
        styleCenter.BorderBottom = BorderStyle.THIN
        styleCenter.WrapText = True

        If tlZbhz.Nodes.Count > 0 Then
            For Each node As TreeListNode In tlZbhz.Nodes
                row += 1
                ' When a row would pass index 65535, a new sheet named 列表2, then 列表3 and so on,
                ' gets its own header, and writing carries on at row 1. So row 65536 of the data
                ' lands on row 1 of 列表2.
                If row > 65535 Then
                    sheet = workBook.CreateSheet("列表" & sheetnum)
                    Call CreateHeader(workBook, sheet)
                    sheetnum += 1
                    row = 1
                End If

                Dim rowInfo As IRow = sheet.CreateRow(row)
                Call ExpLevel0(rowInfo, node, styleCenter)
                ' Children go straight below their parent, using the same overflow check so a
                ' sheet break can fall between a parent and its children.
                If node.Nodes.Count > 0 Then
                    For nodei As Integer = 0 To node.Nodes.Count - 1
                        row += 1
                        If row > 65535 Then
                            sheet = workBook.CreateSheet("列表" & sheetnum)
                            Call CreateHeader(workBook, sheet)
                            sheetnum += 1
                            row = 1
                        End If
                        rowInfo = sheet.CreateRow(row)
                        Dim nodechild As TreeListNode = node.Nodes(nodei)

                        Call ExpLevel0(rowInfo, nodechild, styleCenter)
                    Next
                End If
            Next

        End If

        ' FileMode.Create overwrites any file that is already there. An IOException, such as the
        ' file being open in another program, shows a message and skips the success message.
        Try
            Using fs As New FileStream(sFileName, FileMode.Create)
                workBook.Write(fs)
            End Using
        Catch ex As IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        End Try

        MsgBox("导出报表成功", MsgBoxStyle.OkOnly, "提示")

    End Sub
    ''' <summary>
    ''' Sets up column widths, the bold header row and print settings on one sheet. It is called for
    ''' the first sheet and again for every overflow sheet, so each sheet looks the same.
    ''' </summary>
    Private Sub CreateHeader(ByRef workBook As HSSFWorkbook, ByRef sheet As HSSFSheet)
        sheet.DisplayGridlines = False
        Dim font As HSSFFont = workBook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = 700
        Dim style As HSSFCellStyle = workBook.CreateCellStyle()
        style.SetFont(font)
        style.Alignment = HorizontalAlignment.CENTER
        style.BorderLeft = BorderStyle.THIN
        style.BorderRight = BorderStyle.THIN
        style.BorderTop = BorderStyle.THIN
        style.BorderBottom = BorderStyle.THIN
        style.WrapText = True

        ' Widths are in 1/256 of a character. 512 * 4 gives 8 characters and 256 * 15 gives 15, so
        ' column 1 (16 characters) and column 5 (25 characters) are the widest.
        sheet.SetColumnWidth(0, 512 * 4)
        sheet.SetColumnWidth(1, 512 * 10)
        sheet.SetColumnWidth(2, 512 * 4)
        sheet.SetColumnWidth(3, 256 * 15)
        sheet.SetColumnWidth(4, 256 * 15)
        sheet.SetColumnWidth(5, 256 * 25)
        sheet.SetColumnWidth(6, 256 * 15)
        Dim row As HSSFRow = sheet.CreateRow(0)
        Dim cellTemp As HSSFCell = row.CreateCell(0)
        cellTemp.SetCellValue("序号")
        cellTemp.CellStyle = style

        cellTemp = row.CreateCell(1)
        cellTemp.SetCellValue("汇总指标")
        cellTemp.CellStyle = style

        cellTemp = row.CreateCell(2)
        cellTemp.SetCellValue("单位")
        cellTemp.CellStyle = style

        cellTemp = row.CreateCell(3)
        cellTemp.SetCellValue("工程量")
        cellTemp.CellStyle = style

        cellTemp = row.CreateCell(4)
        cellTemp.SetCellValue("平米指标")
        cellTemp.CellStyle = style

        cellTemp = row.CreateCell(5)
        cellTemp.SetCellValue("参考指标")
        cellTemp.CellStyle = style

        cellTemp = row.CreateCell(6)
        cellTemp.SetCellValue("是否异常")
        cellTemp.CellStyle = style

        sheet.PrintSetup.Landscape = False
        sheet.PrintSetup.PaperSize = 8
        ' &P and &N are Excel footer codes for the current page number and the total page count.
        sheet.Footer.Right = "第&P页，共&N页"

    End Sub

    ''' <summary>
    ''' Copies columns 0 to 6 of the node into seven centered cells. The cells match the header
    ''' columns one to one. Each value is read into a String, and Nothing becomes an empty string,
    ''' so every cell is written as text, numbers included.
    ''' </summary>
    Private Sub ExpLevel0(ByRef row As HSSFRow, ByRef node As TreeListNode, ByVal styleCenter As HSSFCellStyle)
        Dim sname As String = ""
        Dim cellTemp As HSSFCell = row.CreateCell(0)
        cellTemp.CellStyle = styleCenter
        sname = node(0)
        If sname Is Nothing Then
            sname = ""
        End If
        cellTemp.SetCellValue(sname)

        cellTemp = row.CreateCell(1)
        cellTemp.CellStyle = styleCenter
        sname = node(1)
        If sname Is Nothing Then
            sname = ""
        End If
        cellTemp.SetCellValue(sname)

        cellTemp = row.CreateCell(2)
        cellTemp.CellStyle = styleCenter
        sname = node(2)
        If sname Is Nothing Then
            sname = ""
        End If
        cellTemp.SetCellValue(sname)

        cellTemp = row.CreateCell(3)
        cellTemp.CellStyle = styleCenter
        sname = node(3)
        If sname Is Nothing Then
            sname = ""
        End If
        cellTemp.SetCellValue(sname)


        cellTemp = row.CreateCell(4)
        cellTemp.CellStyle = styleCenter
        sname = node(4)
        If sname Is Nothing Then
            sname = ""
        End If
        cellTemp.SetCellValue(sname)


        cellTemp = row.CreateCell(5)
        cellTemp.CellStyle = styleCenter
        sname = node(5)
        If sname Is Nothing Then
            sname = ""
        End If
        cellTemp.SetCellValue(sname)

        cellTemp = row.CreateCell(6)
        cellTemp.CellStyle = styleCenter
        sname = node(6)
        If sname Is Nothing Then
            sname = ""
        End If
        cellTemp.SetCellValue(sname)


    End Sub

    ''' <summary>
    ''' Merges formulas in the tree on the current main tab. Index 0 is the quantity-detail tree and
    ''' index 2 is the list-and-quota detail tree. The result collections that tab depends on are
    ''' then emptied and reloaded, and the form is rebuilt and redrawn.
    ''' </summary>
    Private Sub 合并计算式ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 合并计算式ToolStripMenuItem.Click
        Dim GetData As New ReportCommonLib.GetDataClass()
        If TabZong.SelectedIndex = 0 Then
            ' When the selected node in the type tree is titled "自定义", merging is skipped.
            If tvSwlmx.SelectedNode IsNot Nothing AndAlso tvSwlmx.SelectedNode.Text = "自定义" Then
                Return
            End If
            UnionFormula(tlSwlmx, tvSwlmx, True, m_isQDMxRule)
            If m_isQDMxRule Then
                ' m_isQDMxRule decides which set of collections is cleared and reloaded, so the
                ' list-rule and quota-rule results stay separate.
                ClearZdyQD()
                GetData.GetZDYDataResluts(mode, m_dicNotShowResultClassname, True, swlQDResultCol, zdyQDUnionqdkResultCol, zdyQDUnionDekResultCol, zdyQDUnionCsqdResultcol, zdyQDUnionCsdeResultCol)
            Else
                ClearZdy()
                GetData.GetZDYDataResluts(mode, m_dicNotShowResultClassname, False, swlResultCol, zdyUnionqdkResultCol, zdyUnionDekResultCol, zdyUnionCsqdResultcol, zdyUnionCsdeResultCol)
            End If
            Me.InitData()
            Me.RepaintData()
        ElseIf TabZong.SelectedIndex = 2 Then
            If tvQddemx.SelectedNode IsNot Nothing AndAlso tvQddemx.SelectedNode.Text = "自定义" Then
                Return
            End If
            UnionFormula(tlQddemx, tvQddemx, False, m_isQDMxRule)

            ' All twelve collections are emptied before GetDataResluts receives them, so they are
            ' refilled from scratch after the merge.
            Call ClearQdde()
            GetData.GetDataResluts(mode, m_dicNotShowResultClassname, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, _
                                       sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, unionqdkResultCol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultCol)
            InitData()

            RepaintData()
        End If

    End Sub
    ''' <summary>
    ''' Empties the twelve collections that GetDataResluts fills for the list-and-quota detail view.
    ''' </summary>
    Private Sub ClearQdde()
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()

        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()

        unionqdkResultCol.Clear()
        unionDekResultCol.Clear()
        unionCsqdResultcol.Clear()
        unionCsdeResultCol.Clear()

    End Sub
    ''' <summary>
    ''' Empties the quota-rule quantity results and their four related collections before
    ''' GetZDYDataResluts reloads them.
    ''' </summary>
    Private Sub ClearZdy()
        swlResultCol.Clear()

        zdyUnionqdkResultCol.Clear()
        zdyUnionDekResultCol.Clear()
        zdyUnionCsqdResultcol.Clear()
        zdyUnionCsdeResultCol.Clear()
    End Sub
    ''' <summary>
    ''' Does the same as ClearZdy for the list-rule collections. The two sets are kept apart so each
    ''' rule mode reloads only its own data.
    ''' </summary>
    Private Sub ClearZdyQD()
        swlQDResultCol.Clear()

        zdyQDUnionqdkResultCol.Clear()
        zdyQDUnionDekResultCol.Clear()
        zdyQDUnionCsqdResultcol.Clear()
        zdyQDUnionCsdeResultCol.Clear()
    End Sub
End Class
