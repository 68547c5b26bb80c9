' Manages named export-setting schemes for the drawing export form. Each scheme lives in
' AllSetting under the display text of its tree node, and the grid controls are bound to the lists
' of whichever scheme is focused. Before the focus moves, the grids are written back into the
' scheme being left. Schemes can be reset to defaults, exported to a three-sheet .xls file
' (DevExpress writes it, then NPOI adds a note row), or imported from such a file. Pressing OK
' rewrites the whole database table from every scheme in AllSetting.
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.IO
Imports NPOI.SS.Util
Imports SqlDbOperating
Imports System.Text.RegularExpressions

Partial Public Class ModifyExportSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds blank copies of the default package. Architecture and structure rows keep only
    ''' number, style and component style; annotation rows keep only number, major and annotation
    ''' style, so colours and hatches start empty. It then appends the two standard prefix rows. All
    ''' four lists are filled in place, and defaultpackage must contain the keys 建筑, 结构 and 注释.
    ''' </summary>
    Private Sub GetTheNull(ByRef newArc As List(Of DefinitionClass), ByRef newStruct As List(Of DefinitionClass), ByRef newAnno As List(Of DefinitionClass), newPre As List(Of DefinitionClass))

        For Each arc In defaultpackage.Item("建筑")
            Dim newMember As DefinitionClass = New DefinitionClass With {
            .Number = arc.Number,
            .Style = arc.Style,
            .ComponentStyle = arc.ComponentStyle
            }
            newArc.Add(newMember)
        Next
        ''设置结构
        For Each stru In defaultpackage.Item("结构")
            Dim newMember As DefinitionClass = New DefinitionClass With {
            .Number = stru.Number,
            .Style = stru.Style,
            .ComponentStyle = stru.ComponentStyle
            }
            newStruct.Add(newMember)
        Next
        For Each anno In defaultpackage.Item("注释")
            Dim newMember As DefinitionClass = New DefinitionClass With {
            .Number = anno.Number,
            .Major = anno.Major,
            .AnnotationStyle = anno.AnnotationStyle
            }
            newAnno.Add(newMember)
        Next
        '初始化前缀
        Dim TempStr As New List(Of String) From {1, 2}
        Dim major As New List(Of String) From {"建筑", "结构"}
        Dim prefix As New List(Of String) From {"A", "S"}
        ' The three lists are read in parallel by index, giving Number "1" / 建筑 / "A" and Number
        ' "2" / 结构 / "S"; the integer literals above become strings when they are added to a
        ' List(Of String).
        For index = 0 To TempStr.Count - 1
            Dim newMember As New DefinitionClass
            newMember.Number = TempStr(index)
            newMember.Major = major(index)
            newMember.Prefix = prefix(index)
            newPre.Add(newMember)
        Next
    End Sub
    ''' <summary>
    ''' Fires while the old node is still focused, so sdf is the name of the scheme being left. The
    ''' current grid sources, colour mode and CAD version are packed into a new SettingClass, which
    ''' replaces that scheme's entry. A node with no entry in AllSetting gets nothing stored.
    ''' </summary>
    Private Sub TreeList1_BeforeFocusNode(sender As Object, e As DevExpress.XtraTreeList.BeforeFocusNodeEventArgs) Handles TreeList1.BeforeFocusNode
        ' The null-conditional gives Nothing when no node is focused yet, for example on the first
        ' focus, and then there is nothing to save.
        Dim sdf As String = TreeList1.FocusedNode?.GetDisplayText(0)
        If (sdf Is Nothing) Then
            Return
        End If
        Dim s As Integer = 0
        If RadioButtonReal.Checked = True Then
            s = 1
        Else
            s = 0
        End If
        Dim newSetting As SettingClass = New SettingClass(ArcControl.DataSource, StructControl.DataSource, Definition.DataSource, AnnotationCon.DataSource, PrefixControl.DataSource, s, ComboBoxEdit1.Text)
        If Not AllSetting.ContainsKey(sdf) Then
        Else
            AllSetting(sdf) = newSetting
        End If


    End Sub
    ''' <summary>
    ''' One handler serves three grid views. The header indicator cell gets a caption shifted 25 px
    ''' right and is marked handled. Each data row's indicator shows its 1-based position, so
    ''' RowHandle 0 shows "1". Negative handles, such as group or new-item rows, keep their default
    ''' text.
    ''' </summary>
    Private Sub GridView2_CustomDrawRowIndicator(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventArgs) Handles GridView2.CustomDrawRowIndicator, GridView3.CustomDrawRowIndicator, Custom.CustomDrawRowIndicator

            If e.Info.Kind = DevExpress.Utils.Drawing.IndicatorKind.Header Then
                Dim rect = e.Bounds
                rect.Offset(25, 0)
                e.Appearance.DrawString(e.Cache, "序号", rect)
                e.Info.HeaderPosition = DevExpress.Utils.Drawing.HeaderPositionKind.Center
                e.Handled = True
            End If
            ' 绘制行号
            e.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            If e.Info.IsRowIndicator Then
                If e.RowHandle >= 0 Then
                    e.Info.DisplayText = (e.RowHandle + 1).ToString.Trim
                End If

            End If

    End Sub
    Private Sub Recover_Click(sender As Object, e As EventArgs) Handles Recover.Click

        Dim targetName As String = TreeList1.FocusedNode.GetDisplayText(0)

        If targetName = "默认导出设置" Then
            ' A fresh dictionary lets LoadDataFromXml fill a clean default package instead of
            ' adding to the old one.
            defaultpackage = New Dictionary(Of String, List(Of DefinitionClass))
            LoadDataFromXml(defaultpackage)
            SetCadVersion()
            ' The default scheme has no custom definitions, so Nothing is passed; SetIntoSql skips
            ' a Nothing list when saving.
            Dim newSetting = New SettingClass(defaultpackage.Item("建筑"), defaultpackage.Item("结构"), Nothing, defaultpackage.Item("注释"), defaultpackage.Item("常规"), 0, CadVerSion)
            Definition.DataSource = Nothing
            PrefixControl.DataSource = newSetting._PreClass
            ArcControl.DataSource = newSetting._ArcClass
            StructControl.DataSource = newSetting._StructClass
            AnnotationCon.DataSource = newSetting._AnnotationClass
            ComboBoxEdit1.SelectedItem = newSetting._CadVersion
            RadioButton.Checked = True
            ' Item assignment replaces the stored scheme, so the reset survives later focus
            ' changes.
            AllSetting.Item(targetName) = newSetting
        Else
            Dim newArc As New List(Of DefinitionClass)
            Dim newStruct As New List(Of DefinitionClass)
            Dim newAnno As New List(Of DefinitionClass)
            Dim newPre As New List(Of DefinitionClass)

            GetTheNull(newArc, newStruct, newAnno, newPre)
            ' A non-default scheme is reset to blank rows from GetTheNull, with an empty custom
            ' list rather than Nothing so the Definition grid stays bound.
            Dim newSetting = New SettingClass(newArc, newStruct, New List(Of DefinitionClass), newAnno, newPre, 0, CadVerSion)
            Definition.DataSource = newSetting._DefinitionClass
            ArcControl.DataSource = newSetting._ArcClass
            StructControl.DataSource = newSetting._StructClass
            AnnotationCon.DataSource = newSetting._AnnotationClass
            PrefixControl.DataSource = newSetting._PreClass
            ComboBoxEdit1.SelectedText = newSetting._CadVersion
            ComboBoxEdit1.Text = AllSetting.Item(selectedNode)._CadVersion
            RadioButton.Checked = True
            AllSetting.Item(targetName) = newSetting
        End If
        ExpandGroup()
    End Sub

    Private Sub ExportBtn_Click(sender As Object, e As EventArgs) Handles ExportBtn.Click
        Dim sdf As String = TreeList1.FocusedNode.GetDisplayText(0)
        Dim sfd As New SaveFileDialog
        sfd.Title = "导出Excel"
        sfd.Filter = "Excel 97-2003 工作簿(*.xls)|*.xls"
        If sdf.Trim <> "" Then sfd.FileName = sdf
        If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                GridView1.OptionsPrint.AutoWidth = True
                GridView2.OptionsPrint.AutoWidth = True
                GridView3.OptionsPrint.AutoWidth = True
                ' Each grid becomes its own page through CreatePageForEachLink, and
                ' SingleFilePageByPage writes each page to its own sheet. Sheets 0, 1 and 2
                ' therefore hold architecture, structure and annotation, and both the renaming
                ' below and ImportBtn_Click rely on that order.
                Dim collection(2) As DevExpress.XtraPrinting.IPrintable
                collection(0) = ArcControl
                collection(1) = StructControl
                collection(2) = AnnotationCon
                Dim i As New DevExpress.XtraPrinting.XlsExportOptions()
                i.SheetName = "建筑"
                Dim compositeLink As New DevExpress.XtraPrintingLinks.CompositeLink(New DevExpress.XtraPrinting.PrintingSystem())

                For Each component As DevExpress.XtraPrinting.IPrintable In collection
                    Dim pcl As New DevExpress.XtraPrinting.PrintableComponentLink()
                    pcl.Component = component
                    compositeLink.Links.Add(pcl)
                Next component
                Dim pageForComponent As Boolean = True
                compositeLink.CreatePageForEachLink()
                Dim createCaption As Boolean = True
                i.ExportMode = DevExpress.XtraPrinting.XlsExportMode.SingleFilePageByPage
                compositeLink.ExportToXls(sfd.FileName, i)

                ' The file DevExpress just wrote is reopened and loaded fully into an NPOI
                ' workbook. The read stream is closed before the same path is opened again for
                ' writing.
                Dim fs As FileStream = File.Open(sfd.FileName, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite)
                Dim myexcel As HSSFWorkbook
                Using fs
                    myexcel = New NPOI.HSSF.UserModel.HSSFWorkbook(fs)
                End Using
                Dim cellStyle As ICellStyle = myexcel.CreateCellStyle()
                cellStyle.WrapText = True
                cellStyle.VerticalAlignment = VerticalAlignment.Center
                myexcel.SetSheetName(0, "建筑")
                myexcel.SetSheetName(1, "结构")
                myexcel.SetSheetName(2, "注释")
                ' Notes are picked by sheet index in the loop below, so there must be at least as
                ' many messages as sheets.
                Dim message As New List(Of String) From {"1.配置文件调整修改注意书写格式，格式不正确将无法识别；" & vbCrLf &
"2.配置文件1~33条目，请勿修改；" & vbCrLf &
"3.用户增添构件类型项目按算量类型名称进行筛选；",
                                                    "1.配置文件调整修改注意书写格式，格式不正确将无法识别；" & vbCrLf &
"2.配置文件1~33条目，请勿修改；" & vbCrLf &
"3.用户增添构件类型项目按算量类型名称进行筛选；",
                                                    "1.配置文件调整修改注意书写格式，格式不正确将无法识别；" & vbCrLf &
"2.配置文件1~28条目，请勿修改；" & vbCrLf &
"3.用户增添注释类别项目按文字注释类别名称进行筛选；"}
                For sheetIndex = 0 To myexcel.NumberOfSheets - 1
                    Dim sheet As ISheet = myexcel.GetSheetAt(sheetIndex)
                    ' Moves every existing row down by one to free row 0 for the note, so the
                    ' grid's header row becomes row 1.
                    sheet.ShiftRows(0, sheet.LastRowNum, 1)
                    Dim row As IRow = sheet.CreateRow(0)
                    Dim cell As ICell = row.CreateCell(0)
                    cell.SetCellValue(message(sheetIndex))
                    cell.CellStyle = cellStyle

                    ' Removes the sheet's first merged region before the two merges below are
                    ' added.
                    sheet.RemoveMergedRegion(0)

                    ' Spreads the note across columns A–E of row 0, and the wrap style lets its
                    ' three lines show.
                    Dim region = New CellRangeAddress(0, 0, 0, 4)
                    sheet.AddMergedRegion(region)

                    ' Merges columns A–B of row 1, the shifted grid header row, which ImportExcel
                    ' later reads as column names.
                    region = New CellRangeAddress(1, 1, 0, 1)
                    sheet.AddMergedRegion(region)

                    ' 行高单位为twip，一个磅等于20个twip
                    row.Height = 20 * 50
                Next

                Using outFile As New FileStream(sfd.FileName, FileMode.OpenOrCreate)
                    myexcel.Write(outFile)
                    outFile.Close()
                    outFile.Dispose()
                End Using
                Dim openfiledlg As New OpenFileDialog
                Dim textmsg As MsgBoxResult = MsgBox("导出成功！是否打开文件", MsgBoxStyle.YesNo, "提示")
                If textmsg = MsgBoxResult.Yes Then
                    ' Opens the exported file with the program the system associates with .xls.
                    System.Diagnostics.Process.Start(sfd.FileName)
                End If
            Catch ex As Exception

                MsgBox("导出失败,原因：" + ex.Message)
            End Try
        End If
    End Sub

    Private Sub ImportBtn_Click(sender As Object, e As EventArgs) Handles ImportBtn.Click
        Dim openfiledlg As New OpenFileDialog
        openfiledlg.Title = "Excel文件"
        openfiledlg.FileName = ""
        openfiledlg.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        openfiledlg.Filter = "Excel文件(*.xls)|*.xls"
        openfiledlg.ValidateNames = True
        openfiledlg.CheckFileExists = True
        openfiledlg.CheckPathExists = True
        Dim directory As String = String.Empty
        Dim GetFileName As String = "导入方案"
        If openfiledlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            directory = openfiledlg.FileName
            ' Takes the text before the first dot as the scheme name, so "方案.v2.xls" becomes "方案".
            GetFileName = openfiledlg.SafeFileName.Split(".")(0)
        End If
        If directory = "" Then
            MsgBox("没有选择Excel文件！无法进行数据导入", MsgBoxStyle.Information, "提示")
            Return
        End If
        Dim Arc As New DataTable
        Dim Struc As New DataTable
        Dim Anno As New DataTable
        ' Duplicate names are rejected before any sheet is read, because AllSetting is keyed by
        ' name.
        If AllSetting.ContainsKey(GetFileName) Then
            MsgBox("存在同名设置，请修改名称", MsgBoxStyle.Information, "提示")
            Return
        End If
        ' Reads sheets in the same order that export writes them. Each call reopens the file, and
        ' any failure returns Nothing after showing a message.
        Arc = ImportExcel(directory, 0)
        Struc = ImportExcel(directory, 1)
        Anno = ImportExcel(directory, 2)
        If Arc Is Nothing OrElse Struc Is Nothing OrElse Anno Is Nothing Then Return
        '初始化前缀
        Dim newPre As New List(Of DefinitionClass)
        GetPre(newPre)
        ' parentNodeId -1 appends the node at root level.
        Dim ParentNode = TreeList1.AppendNode(New Object() {GetFileName}, -1, "默认")
        ' Changing focus fires BeforeFocusNode, which saves the current grids under the previously
        ' focused scheme. The new name is not yet in AllSetting at that moment, so nothing is
        ' stored under it until the Add below.
        TreeList1.FocusedNode = ParentNode
        Dim newSetting As SettingClass = New SettingClass(AnalysiExcel(Arc), AnalysiExcel(Struc), New List(Of DefinitionClass), AnalysiExcelZs(Anno), newPre, 0, CadVerSion)
        AllSetting.Add(GetFileName, newSetting)
        Definition.DataSource = newSetting._DefinitionClass
        ArcControl.DataSource = newSetting._ArcClass
        StructControl.DataSource = newSetting._StructClass
        AnnotationCon.DataSource = newSetting._AnnotationClass
        PrefixControl.DataSource = newSetting._PreClass
        ExpandGroup()
        RadioButton.Checked = True
    End Sub
    ''' <summary>
    ''' Fills newPre with the same two prefix rows that GetTheNull creates: "1"/建筑/"A" and
    ''' "2"/结构/"S".
    ''' </summary>
    Private Sub GetPre(ByRef newPre As List(Of DefinitionClass))
        '初始化前缀
        Dim TempStr As New List(Of String) From {1, 2}
        Dim major As New List(Of String) From {"建筑", "结构"}
        Dim prefix As New List(Of String) From {"A", "S"}
        For index = 0 To TempStr.Count - 1
            Dim newMember As New DefinitionClass
            newMember.Number = TempStr(index)
            newMember.Major = major(index)
            newMember.Prefix = prefix(index)
            newPre.Add(newMember)
        Next
    End Sub
    ''解析Excel表成设置类
    Private Function AnalysiExcel(dt As DataTable) As List(Of DefinitionClass)
        ' sv holds the current group style. A row whose first cell contains "类型:" starts a group,
        ' and the text after its first colon becomes the style of the rows that follow. For
        ' example, "类型:墙" sets sv to "墙". Other data rows map column 1 to component style, column
        ' 2 to line hatch, column 3 to an "r,g,b" colour and column 4 to fill hatch.
        Dim sv As String = ""
        Dim newMember As New List(Of DefinitionClass)
        For Each row As DataRow In dt.Rows
            Dim newDefinition As New DefinitionClass
            If row.ItemArray(0).ToString.Contains("类型:") Then
                sv = row.ItemArray(0).ToString.Split(":")(1)
            ElseIf row.ItemArray(0).ToString <> "构件类型" Then
                If row.ItemArray.Length < 5 Then
                    Continue For
                End If
                ' Skips the column header row, which ImportExcel includes as data because its loop
                ' starts at the header row.
                If row.ItemArray(3) = "图层颜色" Then Continue For
                newDefinition.PatchColor = GetColor(row.ItemArray(3))
                newDefinition.Style = sv.Trim
                newDefinition.ComponentStyle = row.ItemArray(1)
                newDefinition.LineHatchName = row.ItemArray(2)
                newDefinition.FillHatch = row.ItemArray(4)
                newMember.Add(newDefinition)
            End If
        Next
        Return newMember
    End Function

    ''' <summary>
    ''' Annotation sheets have no group rows. Columns map 0 to number, 1 to major, 2 to annotation
    ''' style, 3 to line hatch and 4 to colour.
    ''' </summary>
    Private Function AnalysiExcelZs(dt As DataTable) As List(Of DefinitionClass)
        Dim sv As String = ""
        Dim newMember As New List(Of DefinitionClass)
        For Each row As DataRow In dt.Rows
            If row.ItemArray.Length < 5 Then Continue For
            ' Skips the header row, identified by its colour column caption.
            If row.ItemArray(4) = "图层颜色" Then Continue For
            Dim newDefinition As New DefinitionClass
            newDefinition.PatchColor = GetColor(row.ItemArray(4))
            newDefinition.Number = row.ItemArray(0)
            newDefinition.LineHatchName = row.ItemArray(3)
            newDefinition.AnnotationStyle = row.ItemArray(2)
            newDefinition.Major = row.ItemArray(1)
            newMember.Add(newDefinition)
        Next
        Return newMember
    End Function

    ''' <summary>
    ''' Parses "r,g,b" text into an opaque colour, so "255,0,0" becomes Color.FromArgb(255,0,0).
    ''' Empty text gives a default Color. Fewer than three parts, non-numeric parts or values
    ''' outside 0–255 throw, which aborts the import.
    ''' </summary>
    Private Function GetColor(v As Object) As Color
        If v = "" Then
            Return New System.Drawing.Color
        Else
            Dim strArray() As String = v.Split(",")
            Dim r As Integer = strArray(0)
            Dim g As Integer = strArray(1)
            Dim b As Integer = strArray(2)
            Return Color.FromArgb(r, g, b)
        End If
    End Function

    ''' <summary>
    ''' Reads sheet v of an .xls file into a DataTable of strings. Column names come from row 1,
    ''' because export put the note in row 0, and the column count comes from that row's
    ''' LastCellNum. Empty cells stay DBNull. Any exception, including a non-.xls path that leaves
    ''' sheet as Nothing, is shown in a message box, and the function then returns Nothing.
    ''' </summary>
    Private Function ImportExcel(strName As String, v As Integer) As DataTable
        Try
            Dim newDt As New DataTable
            Dim fs As New FileStream(strName, FileMode.Open, FileAccess.Read)
            Dim myexcel As HSSFWorkbook
            Dim sheet As ISheet = Nothing

            Using fs
                If strName.EndsWith(".xls", StringComparison.OrdinalIgnoreCase) Then
                    myexcel = New HSSFWorkbook(fs)
                    sheet = myexcel.GetSheetAt(v) ' 取得第v个sheet表

                End If
            End Using
            Dim rows = sheet.GetRowEnumerator()

            Dim headerRow As IRow = sheet.GetRow(1)


            Dim cellCount As Integer = headerRow.LastCellNum
            For j As Integer = 0 To cellCount - 1
                Dim c As ICell = headerRow.GetCell(j)
                newDt.Columns.Add(c.ToString())
            Next
            ' When FirstRowNum is 0, this starts at row 1, so the header row itself is also added
            ' as data; the Analysi functions filter it out. A missing row in the range makes
            ' GetRow return Nothing and fails the whole import.
            For i As Integer = sheet.FirstRowNum + 1 To sheet.LastRowNum
                Dim cRow As IRow = sheet.GetRow(i)

                Dim dataRow As System.Data.DataRow = newDt.NewRow()

                For j As Integer = cRow.FirstCellNum To cellCount - 1
                    If cRow.GetCell(j) IsNot Nothing Then
                        dataRow(j) = cRow.GetCell(j).ToString()
                    End If
                Next
                newDt.Rows.Add(dataRow)


            Next
            Return newDt
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' DialogResult is set first, so the form closes with OK even if the database save fails; that
    ''' error is only shown in a message box.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Dim nodeName As String = TreeList1.FocusedNode.GetDisplayText(0)
        ' Copies the custom definitions back from the grid. This line is outside the Try, so a
        ' focused name with no AllSetting entry throws here.
        AllSetting(nodeName)._DefinitionClass = Definition.DataSource
        Dim s As Integer = 0
        If RadioButtonReal.Checked = True Then
            s = 1
        Else
            s = 0
        End If
        AllSetting(nodeName)._ColorSet = s
        Try
            SetDataInSql(nodeName)
        Catch ex As Exception
            MsgBox("错误：" + ex.Message.ToString(), , Nothing)
        End Try

        Me.Close()
    End Sub
    ''' <summary>
    ''' Deletes the whole table, then reinserts every scheme in AllSetting. Only the rows of
    ''' nodeName are flagged selected = 1. If an insert throws, the deleted rows are not restored
    ''' here, and the exception reaches OkButton_Click.
    ''' </summary>
    Private Sub SetDataInSql(nodeName As String)
        Dim Sql As String = "delete from pub_cpt_class_ExportSetting"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.ExecSQLPara(Sql, True, "", CommandType.Text)
        For Each SetKey As String In AllSetting.Keys
            Dim selected As Integer = 0
            If SetKey = nodeName Then selected = 1
            ' Has sixteen positional placeholders, filled in the exact order SetIntoSql adds its
            ' parameters.
            Dim sqlStr As String = "insert into pub_cpt_class_ExportSetting values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            SqlPublicModule.g_db.SqlParameters.Clear()
            Dim newSet As SettingClass = AllSetting(SetKey)
            Dim dictionary As Dictionary(Of String, List(Of DefinitionClass)) = New Dictionary(Of String, List(Of DefinitionClass))
            SetIntoSql(sqlStr, newSet._ArcClass, "建筑", newSet, SetKey, selected)
            SetIntoSql(sqlStr, newSet._StructClass, "结构", newSet, SetKey, selected)
            SetIntoSql(sqlStr, newSet._DefinitionClass, "自定义", newSet, SetKey, selected)
            SetIntoSql(sqlStr, newSet._AnnotationClass, "注释", newSet, SetKey, selected)
            SetIntoSql(sqlStr, newSet._PreClass, "常规", newSet, SetKey, selected)
        Next

    End Sub

    ''' <summary>
    ''' Runs one insert per member. Each row holds the category text v, the member's fields, and the
    ''' scheme-level colour mode, CAD version, name and selected flag repeated on every row. A
    ''' Nothing list, such as the default scheme's custom list, writes no rows.
    ''' </summary>
    Private Sub SetIntoSql(sql As String, arcClass As List(Of DefinitionClass), v As String, newSetting As SettingClass, nameString As String, isseleted As Integer)
        If arcClass Is Nothing Then Return
        For Each member As DefinitionClass In arcClass

            SqlPublicModule.g_db.SqlParameters.Add(v, Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.Style), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.ComponentStyle), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.LineHatchName), Nothing, Nothing, Nothing)
            ' Colour is stored as its 32-bit ARGB integer.
            SqlPublicModule.g_db.SqlParameters.Add(member.PatchColor.ToArgb, Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.FillHatch), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.Major), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.AnnotationStyle), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.Number), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.Rules), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.Keyword), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(JudgeNothing(member.Prefix), Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(newSetting._ColorSet, Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(newSetting._CadVersion, Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(nameString, Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.SqlParameters.Add(isseleted, Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
    End Sub

    ''' <summary>
    ''' Turns Nothing into an empty string so no parameter is passed as null; any other value is
    ''' returned unchanged.
    ''' </summary>
    Private Function JudgeNothing(judge) As Object
        If judge Is Nothing Then
            Return ""
        Else
            Return judge
        End If
    End Function
    ''' <summary>
    ''' Returns True for empty text or text without any forbidden character. Otherwise it shows the
    ''' list of forbidden characters and returns False, so "a/b" gives False. Clearing strin changes
    ''' only the local copy, since it is passed ByVal. The return type is undeclared, so the Boolean
    ''' comes back as Object.
    ''' </summary>
    Public Shared Function JudgeStr(strin As String)
        Dim judge As Boolean = True
        If strin = "" Then
            Return judge
        End If
        ' Matches any one of: \ / : | < > ? * , ; = ` or a double quote.
        Dim regs = New Regex("(\\|\/|\:|\||\<|\>|\?|\*|\,|\;|\=|\||\`|\"")")
        If regs.IsMatch(strin) Then
            MsgBox("名称不能包含下列任一字符：" & Chr(10) & " < > / \ "" : ; ? * | , = ` ", MsgBoxStyle.Information, "提示")
            strin = ""
            judge = False
        End If
        Return judge
    End Function
End Class
