' Shows rebar quantity reports in a window: a tree of report names is built from an XML file, and
' focusing a leaf builds a UserControlReport into the first tab. On load, GetSql builds the query,
' PortData (a RebarPortData) is filled from it, and each later UserControlReport is created over
' that PortData. ReportLoad is the common step: it sets up a fresh UserControlReport and calls its
' init to fill a DataTable and GridControl. Print preview, Excel export (one NPOI HSSF workbook)
' and PDF export all go through ReportLoad. dicDt and gridDic hold the focused report's table and
' grid, keyed by report name or name plus "_Fl" for the split tab. FocusedNodeChanged must fill
' them before PrintReport can find anything to print.
Imports RebarEngine
Imports System.IO
Imports System.Windows
Imports NPOI.HSSF.UserModel
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports BaseControlLib

Public Class NewReport

    ''' <summary>
    ''' Shared across every instance of this form. It is set True in Load when the form is not in
    ''' area-select mode and reset in FormClosed, so other code can check whether a full report
    ''' window is up.
    ''' </summary>
    Public Shared IsOpen As Boolean '主窗口是否显示
    ''' <summary>
    ''' Counterpart of IsOpen for area-select instances, set and cleared by the same Load and
    ''' FormClosed pair.
    ''' </summary>
    Public Shared IsSelectOpen As Boolean '划分区域查看
    ''' <summary>
    ''' Set only from the split-amount dialog; when True, two specific reports also get a second tab
    ''' and "_Fl" entries in exports.
    ''' </summary>
    Private IsFl As Boolean = False
    ''' <summary>
    ''' Holds -1 until the split dialog stores its combo index plus one. ReportLoad gets it positive
    ''' for the split tab and negated for the normal tab. For example, a stored 2 gives -2 to the
    ''' normal tab and 2 to the split tab, while the initial -1 gives 1 to the normal tab.
    ''' </summary>
    Private FlSelectIndex As Integer = -1
    ''' <summary>
    ''' Replaced each time a leaf report is focused; both double-click handlers read their grid rows
    ''' from whichever instance this field holds.
    ''' </summary>
    Public dialogUserControlReport As New UserControlReport
    ''' <summary>
    ''' One printer instance reused for every "工程概况" preview and Excel export, so its properties
    ''' carry over between uses unless reassigned.
    ''' </summary>
    Public _groupReportPrinter As New FirstRportClass
    ''' <summary>
    ''' Floor ids chosen in the display-control dialog; GetSql quotes each into the FloorId IN list,
    ''' and an empty collection makes the filtered query empty.
    ''' </summary>
    Public FloorIdCol As New Collection
    Public ClassNames As New Collection

    ''' <summary>
    ''' Starts as Nothing and is handed to every init call; the expand and collapse buttons do
    ''' nothing while it is Nothing, and printing reads its RowCount.
    ''' </summary>
    Dim GridView1 As GridView = Nothing
    ''' <summary>
    ''' Raw SQL condition that GetSql OR-appends to the query. In area-select mode an empty value
    ''' makes GetSql return without building any query.
    ''' </summary>
    Public ConditionStr As String = "" '查询条件 非当前楼层
    ''' <summary>
    ''' Passed on as dgRebarSelSql only in area-select mode; otherwise callers receive the empty
    ''' string they passed in.
    ''' </summary>
    Public NodeManualCalSql As String = ""
    Public IsStudy As Boolean = False
    Public IsAreaSelect As Boolean = False '是否选中钢筋
    Public isRevitReport As Boolean = False  'revit

    ''' <summary>
    ''' Passed into every init call and then to the grouped-report printers as _groupedRows.
    ''' </summary>
    Public _reportDataCache = New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Round-tripped through ReporeShowFrm.dic1 and replaced only when that dialog returns OK.
    ''' </summary>
    Public _displayNames As New List(Of String)
    ''' <summary>
    ''' Keys are category names and values are lists of sub-type fragments. GetSql turns them into
    ''' the WHERE clause, and ReportLoad hands the same dictionary to each control as dic.
    ''' </summary>
    Public _checkedDisplayItems As New Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Replaced with a new instance in Load and on every display-filter change; controls created
    ''' earlier keep the instance they were built with.
    ''' </summary>
    Public PortData As New RebarPortData
    ''' <summary>
    ''' Both dictionaries are recreated on each leaf focus, so only the currently shown report (and
    ''' its "_Fl" twin) can be printed.
    ''' </summary>
    Private dicDt As New Dictionary(Of String, DataTable)
    Private gridDic As New Dictionary(Of String, DevExpress.XtraGrid.GridControl)

    ''' <summary>
    ''' The order matters: the tree is built before data is loaded, and data is loaded before the
    ''' first leaf is focused at the end. Focusing that leaf is what renders the first report.
    ''' </summary>
    Public Sub NewReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '第一次加载
        PubModule.CalDoc.ClearCacheData()
        UserControlReport.ZdyRebarUpdate(isRevitReport)
        Call LoadTreeListTableName()

        Dim sql As String = ""
        Dim dgRebarSelSql As String = ""
        ' isShow False skips the floor and category filters, giving the base query plus any area
        ' condition.
        GetSql(sql, dgRebarSelSql, False)
        PortData = New RebarPortData
        PortData.LoadData(sql, IsStudy, isRevitReport, False)
        PortData.LoadDgReportData(FloorIdCol, False, _checkedDisplayItems, isRevitReport, dgRebarSelSql)
        dialogUserControlReport.PortData = PortData
        ' The second tab starts hidden; FocusedNodeChanged adds it back only for split reports.
        XtraTabControl1.TabPages.Remove(XtraTabPage2)

        If IsAreaSelect Then
            IsSelectOpen = True
        Else
            IsOpen = True
        End If

        '加载Excel
        Dim sc As New ServiceProcess.ServiceController("ExcelReportImportService")
        ' CanStop is False when the service is not running (or cannot be stopped), so Start is
        ' tried only then. WaitForStatus blocks the form until the service runs or the wait
        ' times out. Errors from the status check, Start or the wait are swallowed.
        Try
            If Not sc.CanStop Then
                sc.Start()
                sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
            End If
        Catch ex As Exception

        End Try


        ' Assigning FocusedNode raises FocusedNodeChanged, which loads the report. This line needs
        ' the tree to have at least one root with a child, which an absent XML file does not
        ' provide.
        TreeList_ReportItem.FocusedNode = TreeList_ReportItem.Nodes(0).Nodes(0)
    End Sub

    ''' <summary>
    ''' 钢筋工程量统计表
    ''' </summary>
    ''' <param name="dr"></param>
    ''' <param name="floorEleInfo"></param>
    Private Sub GetStatisticalSummaryTableOfMeasuresData(dr As DataRow, ByRef floorEleInfo As Dictionary(Of Integer, Dictionary(Of String, Collection)))
        ' Builds a nested index in floorEleInfo: standard layer, then span layer, then component
        ' name, then volumes keyed by bar segment. Only rows whose component type contains 梁 or 板
        ' are indexed.
        If String.IsNullOrEmpty(dr(ReportEnum.StandardLayer)) OrElse String.IsNullOrEmpty(dr(ReportEnum.SpanLayer)) Then Exit Sub
        If String.IsNullOrEmpty(dr(ReportEnum.ComponentName)) OrElse String.IsNullOrEmpty(ReportEnum.BarNumberSegment) Then Exit Sub
        Dim spanLayer As String = dr(ReportEnum.SpanLayer).ToString
        Dim ComponentType As String = dr(ReportEnum.ComponentType).ToString
        If Not ComponentType.Contains("梁") AndAlso Not ComponentType.Contains("板") Then Exit Sub
        Dim nextFloorDic As New Dictionary(Of String, Collection)
        ' The standard-layer cell is converted to Integer, so a non-numeric value throws here.
        Dim nextFloor As Integer = dr(ReportEnum.StandardLayer)
        If floorEleInfo.ContainsKey(nextFloor) Then
            nextFloorDic = floorEleInfo(nextFloor)
        Else
            ' The new empty dictionary is inserted before it is filled; because it is the same
            ' object, the additions below land inside floorEleInfo.
            floorEleInfo.Add(nextFloor, nextFloorDic)
        End If
        Dim nextEleColl As New Collection
        If nextFloorDic.ContainsKey(spanLayer) Then
            nextEleColl = nextFloorDic(spanLayer)
        Else
            nextFloorDic.Add(spanLayer, nextEleColl)
        End If
        Dim key As String = dr(ReportEnum.ComponentName)
        Dim snameColl As New Collection
        ' Collection.Contains checks by key, so this looks up the component name, not a stored
        ' item.
        If nextEleColl.Contains(key) Then
            snameColl = nextEleColl(key)
        Else
            nextEleColl.Add(snameColl, key)
        End If
        Dim eleName As String = dr(ReportEnum.BarNumberSegment)
        Dim eleVolume As Double = dr(ReportEnum.TotalVolume)
        ' A VB Collection item cannot be replaced in place, so a repeated segment is summed,
        ' removed and re-added. For example, volumes 1.5 then 2.0 for the same segment leave the
        ' string "3.5".
        If snameColl.Contains(eleName) Then
            eleVolume = CDbl(snameColl(eleName)) + eleVolume
            snameColl.Remove(eleName)
        End If
        snameColl.Add(CStr(eleVolume), eleName)
    End Sub

    ''' <summary>
    ''' 获取查询sql 条件
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <returns></returns>
    Public Sub GetSql(ByRef sql As String, ByRef dgRebarSelSql As String, isShow As Boolean)
        ' Builds the report query in sql and passes the manual-calculation SQL out in
        ' dgRebarSelSql. With isShow False it returns a base query of fixed empty columns filtered
        ' by TypeId or Category being empty. With isShow True it builds a query filtered by floor
        ' and category. Any area condition is OR-appended in both cases.
        Dim condition As String = ""
        If IsAreaSelect Then
            ' Returning here leaves both ByRef strings as the caller passed them; every caller
            ' here passes "", and CheckBox_DisplayControl_CheckedChanged then skips LoadData.
            If String.IsNullOrEmpty(ConditionStr) Then '防止选中构件后再取消
                Return
            End If
        End If
        If IsAreaSelect Then
            If ConditionStr.Length > 0 Then
                condition = ConditionStr
            End If
            dgRebarSelSql = NodeManualCalSql
        End If
        If isRevitReport = False Then
            sql = "SELECT '' AS ComponentName , '' ComponentSplayerNumber, '' As ComponentsEditionNum  from [dbo].[RebarPortCache] WHERE  TypeId ='' "
        Else
            'revit Revit_Rebar_Dic表中用ComponentNameCode作构件名称,对应dochand_new库中的ComponentType
            'Category revit专用,用来区分不同类型比如墙，板 revit不需要ComponentTypeFirst，因为已经从Category中分离，目前revit顶层只有一层文件夹
            sql = "SELECT Category, '' AS ComponentName ,'' AS ComponentNameCode, '' ComponentSplayerNumber, '' As ComponentsEditionNum, '' AS ComponentTypeFirst, 'T-0' AS ComponentNetFirst from [dbo].[Revit_RebarPortCache] WHERE  Category ='' "
        End If

        ' With no floors or no checked categories, sql ends up empty even when an area condition
        ' exists, and the method exits early.
        If isShow Then
            If FloorIdCol.Count = 0 Or _checkedDisplayItems.Count = 0 Then
                If condition.Length > 0 Then
                    sql = sql & " OR " & condition
                End If
                sql = ""
                Exit Sub
            End If
            Dim FloorIdStr As String = ""
            Dim classStr As String = ""
            ' Collection indexing is 1-based. Floors 3 and 5 build "'3','5',", and the trailing
            ' comma is trimmed further down.
            For i = 1 To FloorIdCol.Count
                FloorIdStr = FloorIdStr & "'" & FloorIdCol(i).ToString & "',"  ''F  标准层 S 跨标准层信息
            Next
            ' In Revit mode each checked key becomes a quoted entry for ComponentNameCode IN
            ' (...). A key equal to "Category" is not added to that list.
            If isRevitReport Then
                For Each kvp In _checkedDisplayItems
                    Dim value = ReplaceBrackets(kvp.Key)
                    If (value = "Category") Then
                        value = value & "  in ('墙','门','窗')"
                    Else
                        classStr = classStr & "'" & value & "',"
                    End If
                Next
            Else
                ' Each checked key becomes an OR group of the form Category like key AND one of
                ' its sub-type fragments. For example, key 梁 with values {KL, 杂} gives the group
                ' "(1=0 or ComponentTypeFirst like '%KL%')" plus the extra numSql term that 杂
                ' triggers.
                For Each kvp In _checkedDisplayItems

                    Dim value = ReplaceBrackets(kvp.Key)
                    Dim ClassSubStr As String = ""
                    Dim num As Integer = 0
                    For Each str1 In kvp.Value
                        If (str1 = "杂") Then
                            num = 1
                        Else
                            ClassSubStr = ClassSubStr & " or ComponentTypeFirst like '%" & str1 & "%'"
                        End If
                    Next
                    ' The "1=0" seed lets every fragment start with " or"; a key with no fragments
                    ' yields a group that matches nothing.
                    ClassSubStr = "(1=0" & ClassSubStr & ")"
                    Dim numSql = ""
                    If (num = 1) Then
                        numSql = " and ComponentTypeFirst='' or Count = '" & num & "'"
                    End If
                    ' 节点设置 contributes no clause, and 非钢筋 adds a fixed clause instead of the
                    ' Category match.
                    If value = "节点设置" Then
                    ElseIf value = "非钢筋" Then
                        classStr = classStr & " or (ComponentTypeFirst = 'TR' or TypeAndSub = '杂')"
                    ElseIf value = "Category" Then
                        classStr = classStr & " and ComponentTypeFirst in ('墙','门','窗')" & ClassSubStr & numSql & ")"
                    Else
                        classStr = classStr & " or  (Category like '%" & kvp.Key & "%' and " & ClassSubStr & numSql & ")"
                    End If
                Next

                ' Closes the parenthesis opened by "AND (1=0" in the final SQL, so with no usable
                ' keys the category part matches no rows.
                classStr = classStr & ")"

            End If

            If FloorIdStr IsNot Nothing Then FloorIdStr = FloorIdStr.TrimEnd(",")
            If classStr IsNot Nothing Then classStr = classStr.TrimEnd(",")

            If isRevitReport = False Then
                sql = "SELECT DISTINCT FloorId,ComponentType,ComponentName,ComponentSplayerNumber, ComponentsEditionNum  from [dbo].[RebarPortCache] " &
             " WHERE  FloorId in (" & FloorIdStr & ") AND (1=0" & classStr

            Else
                sql = "SELECT DISTINCT FloorId,ComponentType,ComponentName,ComponentSplayerNumber, ComponentsEditionNum  from [dbo].[Revit_RebarPortCache] " &
             " WHERE  FloorId in (" & FloorIdStr & ") AND (ComponentNameCode in (" & classStr & "))"
            End If
        End If

        ' The area condition widens whatever query was built, so area rows are included alongside
        ' the filtered ones.
        If condition.Length > 0 Then
            sql = sql & " OR " & condition
        End If

    End Sub

    ''' <summary>
    ''' Converts full-width parentheses to ASCII, so "墙柱（暗柱）" becomes "墙柱(暗柱)".
    ''' </summary>
    Private Function ReplaceBrackets(ByVal value As String) As String
        Return value.Replace("）", ")").Replace("（", "(")
    End Function

    ''' <summary>
    ''' Recursively sets this WinForms TreeNode and all its descendants back to a white background.
    ''' </summary>
    Private Sub getNodeBack(node As TreeNode)
        node.BackColor = Color.White
        If node.Nodes.Count > 0 Then
            For i = 0 To node.Nodes.Count - 1
                getNodeBack(node.Nodes(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The ByRef control parameter is overwritten with a new instance. Callers passing Nothing
    ''' discard it, and FocusedNodeChanged receives the new control in its local variable. GetSql is
    ''' called with isShow False, so init always gets the base query; the display filters reach the
    ''' control through PortData and dic.
    ''' </summary>
    Private Sub ReportLoad(className As String,
                            ByRef dialogUserControlReport As UserControlReport, FlSelectIndex As Integer,
                           ByRef dt As DataTable, ByRef gridC As DevExpress.XtraGrid.GridControl)
        dialogUserControlReport = New UserControlReport(PortData)
        dialogUserControlReport.IsShow = CheckBox_DisplayControl.Checked
        dialogUserControlReport.IsFL = IsFl
        dialogUserControlReport.FlSelectIndex = FlSelectIndex
        dialogUserControlReport.FloorIdCol = FloorIdCol
        dialogUserControlReport.ClassNames = ClassNames
        dialogUserControlReport.dic = _checkedDisplayItems
        dialogUserControlReport.isRevitReport = isRevitReport
        dialogUserControlReport.ReportClass = className
        Dim sql As String = ""
        Dim dgRebarSelSql As String = ""
        GetSql(sql, dgRebarSelSql, False)
        Select Case className
            ' The exact-match names call init without the dgRebarSelSql argument; all other names
            ' pass it.
            Case "柱（墙柱）截面施工节点", "梁钢筋归边表（长辉）"
                StatusLabel.Text = "长城归边表属性：钢筋归边显示"
                dialogUserControlReport.init(className, className, gridC, GridView1, dt, _reportDataCache, sql, "", "")
            Case Else

                StatusLabel.Text = "工程量重构明细及属性表属性：按构件分组批注"
                ' Branches are tested in order and the first match wins. "钢筋量统计表" therefore hits
                ' the Equals branch and gets an empty label, and the later Contains branch only
                ' catches longer names. Unmatched names keep the default set just above.
                Dim isCfyjs As Boolean = className.Contains("槽坑预留、后浇带")
                If isCfyjs Then
                    StatusLabel.Text = "工程量重构明细及属性表属性：按最下层构件进行分组批注"
                ElseIf className = "墙柱归边表（长辉）" Then
                    StatusLabel.Text = "工程量重构明细及属性表属性：按墙身基表梁表分组批注"
                ElseIf className.Contains("钢筋下料明细及属性（长度）") OrElse
                    className.Equals("墙柱归边表（长辉）") OrElse
                    className.Equals("钢筋量统计表") OrElse
                    className.Contains("钢筋直径及级别统计表") Then
                    StatusLabel.Text = ""
                ElseIf className.Contains("钢筋图表") Then
                    StatusLabel.Text = "长城归边表属性：钢筋归边显示"
                ElseIf className.Contains("钢筋量统计表") Then
                    StatusLabel.Text = "长城归边表属性：钢筋归边显示"

                ElseIf className = "工程概况" Then
                    StatusLabel.Text = ""
                End If
                dialogUserControlReport.init(className, className, gridC, GridView1, dt, _reportDataCache, sql, "", dgRebarSelSql)
        End Select
        ' Runs after init so the view's columns exist when their captions are filled.
        SetDataTableColumenCaptio(dt, GridView1)
        dt.TableName = className
    End Sub

    ''' <summary>
    ''' Gives every grid column with an empty caption its field name, so a column with FieldName
    ''' "Weight" and no caption prints with header "Weight". Columns that already have a caption are
    ''' left alone.
    ''' </summary>
    Private Sub SetDataTableColumenCaptio(ByVal dt As DataTable, ByVal GridView1 As GridView)
        '当DataTable.Columns的列名和ColumnView.Columns的Caption列名不一样时
        For index As Integer = 0 To GridView1.Columns.Count - 1
            Dim strCaption As String = GridView1.Columns(index).Caption
            Dim strFieldname As String = GridView1.Columns(index).FieldName
            If strCaption = "" AndAlso strFieldname <> "" Then
                GridView1.Columns(index).Caption = strFieldname
            End If
        Next
    End Sub



    ''' <summary>
    ''' Reads 屏蔽数据.xml from the system path; if it cannot be loaded, the tree stays empty. Only
    ''' elements whose parent is not the same tag become root nodes.
    ''' </summary>
    Private Sub LoadTreeListTableName()
        TreeList_ReportItem.ClearNodes()
        Dim docCofig As New ProjectXmlAndImge.docConfigLib
        Dim filePathStr = CalDoc.SysPath & "\屏蔽数据.xml"
        Dim doc = docCofig.loadXml(filePathStr)
        If doc Is Nothing Then Exit Sub
        Dim NodeList = doc.GetElementsByTagName(ProjectXmlAndImge.docConfigLib.TagNodeName)
        For Each node As Xml.XmlElement In NodeList
            If node.ParentNode IsNot Nothing AndAlso node.ParentNode.Name = ProjectXmlAndImge.docConfigLib.TagNodeName Then Continue For
            Dim key1 As String = node.GetAttribute(ProjectXmlAndImge.docConfigLib.ColumnName)
            ' In area-select mode, groups whose IsArea attribute reads false are left out of the
            ' tree.
            If IsAreaSelect = True Then
                If Not GetBoolAttribute(node, "IsArea") Then
                    Continue For
                End If
            End If
            Dim tn = TreeList_ReportItem.Nodes.Add(New Object() {key1})
            ' GetElementsByTagName returns all descendants, so grandchildren appear as direct
            ' children of the root node alongside real children.
            Dim NextNodeList = node.GetElementsByTagName(ProjectXmlAndImge.docConfigLib.TagNodeName)
            For Each node1 As Xml.XmlElement In NextNodeList
                Dim key As String = node1.GetAttribute(ProjectXmlAndImge.docConfigLib.ColumnName)
                ' In Revit mode, reports whose IsRevit attribute reads false are left out.
                If isRevitReport AndAlso Not GetBoolAttribute(node1, "IsRevit") Then
                    Continue For
                End If
                tn.Nodes.Add(New Object() {key})
            Next
        Next
        TreeList_ReportItem.ExpandAll()
    End Sub

    ''' <summary>
    ''' A missing or blank attribute counts as True. Only a case-insensitive "false" gives False, so
    ''' a value such as "0" still yields True.
    ''' </summary>
    Private Function GetBoolAttribute(ByVal node As Xml.XmlElement, ByVal columnName As String) As Boolean
        Dim str As String = node.GetAttribute(columnName)
        If String.IsNullOrWhiteSpace(str) Then
            Return True
        ElseIf str.ToLower.Equals("false") Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Also called directly with Nothing arguments after split or display settings change, to
    ''' rebuild the current report.
    ''' </summary>
    Private Sub TreeList_ReportItem_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList_ReportItem.FocusedNodeChanged
        If TreeList_ReportItem.FocusedNode Is Nothing Then
            Exit Sub
        End If
        XtraTabPage1.Text = "正常回筋"
        Dim dialogUserControlReportAll As New UserControlReport(PortData)
        XtraTabControl1.TabPages.Remove(XtraTabPage2)
        ' Focusing a group moves focus to its first child, which raises this handler again for
        ' that child. Nodes that still have children are never loaded.
        If TreeList_ReportItem.FocusedNode.Nodes.Count > 0 Then

            TreeList_ReportItem.FocusedNode = TreeList_ReportItem.FocusedNode.Nodes(0)
        End If
        If TreeList_ReportItem.FocusedNode.Nodes.Count > 0 Then
            Exit Sub
        End If
        ' Fresh dictionaries drop the previous report's tables, so PrintReport can only find the
        ' one shown now.
        dicDt = New Dictionary(Of String, DataTable)
        gridDic = New Dictionary(Of String, DevExpress.XtraGrid.GridControl)
        Dim dt As New DataTable
        Dim gridC As New DevExpress.XtraGrid.GridControl
        Dim className = TreeList_ReportItem.FocusedNode.GetValue(0).ToString

        ' The normal tab always loads with the negated split index.
        ReportLoad(className, dialogUserControlReportAll, FlSelectIndex * (-1), dt, gridC)
        dicDt.Add(TreeList_ReportItem.FocusedNode.GetValue(0), dt)
        gridDic.Add(TreeList_ReportItem.FocusedNode.GetValue(0), gridC)
        ' Controls.Clear does not dispose controls, so the old report control is disposed first.
        ' The ToList copy is needed because disposing a control removes it from the collection
        ' being iterated.
        For Each oldControl As Control In XtraTabPage1.Controls.Cast(Of Control)().ToList()
            oldControl.Dispose()
        Next
        XtraTabPage1.Controls.Clear()
        dialogUserControlReportAll.Dock = DockStyle.Fill
        XtraTabPage1.Controls.Add(dialogUserControlReportAll)
        ' Split mode for the two named reports runs ReportLoad a second time with the positive
        ' index, stores the result under "_Fl" and shows the second tab. ReportLoad replaces the
        ' local control, so tab 1 keeps the first control and tab 2 gets the new one.
        If IsFl Then
            If TreeList_ReportItem.FocusedNode.GetValue(0).ToString = "钢筋下料明细及属性（重量）" OrElse
                        TreeList_ReportItem.FocusedNode.GetValue(0).ToString = "XXX(梁名称)" Then
                XtraTabPage1.Text = "合并（直铁1）"
                dt = New DataTable
                gridC = New DevExpress.XtraGrid.GridControl
                ReportLoad(TreeList_ReportItem.FocusedNode.GetValue(0).ToString, dialogUserControlReportAll, FlSelectIndex, dt, gridC)
                dicDt.Add(TreeList_ReportItem.FocusedNode.GetValue(0) & "_Fl", dt)
                gridDic.Add(TreeList_ReportItem.FocusedNode.GetValue(0) & "_Fl", gridC)
                XtraTabControl1.TabPages.Add(XtraTabPage2)
                For Each oldControl As Control In XtraTabPage2.Controls.Cast(Of Control)().ToList()
                    oldControl.Dispose()
                Next
                XtraTabPage2.Controls.Clear()
                dialogUserControlReportAll.Dock = DockStyle.Fill
                XtraTabPage2.Controls.Add(dialogUserControlReportAll)
            End If
        End If

        ' The field ends up on the last control created, which is the split-tab control when split
        ' mode applied.
        dialogUserControlReport = dialogUserControlReportAll

        ' Row double-clicks on the control's two grids are forwarded as this form's
        ' NodeDoubleClick and Node1DoubleClick events.
        AddHandler dialogUserControlReportAll.gvRebarDetail.DoubleClick, AddressOf GridView2_DoubleClick
        AddHandler dialogUserControlReportAll.gvGj.DoubleClick, AddressOf BandedGridView1_DoubleClick
    End Sub

    Private Sub Button_PrintPreview_Click(sender As Object, e As EventArgs) Handles Button_PrintPreview.Click
        PrintReport(False)

    End Sub

    Private Sub Button_ShowExpandView_Click(sender As Object, e As EventArgs) Handles Button_ShowExpandView.Click
        PrintReport(True)
    End Sub

    ''' <summary>
    ''' IsExpened True previews the stored table as it is, while False reloads it first. The printer
    ''' class is chosen from the report name.
    ''' </summary>
    Public Sub PrintReport(ByVal IsExpened As Boolean)
        Dim HjCellList As List(Of Integer) = New List(Of Integer)
        ' The focused node's Tag is read as a comma list, keeping only the numeric entries;
        ' "2,x,5" gives {2, 5}.
        If TreeList_ReportItem.FocusedNode.Tag IsNot Nothing AndAlso TreeList_ReportItem.FocusedNode.Tag.ToString <> "" Then

            Dim list = TreeList_ReportItem.FocusedNode.Tag.ToString.Split(",").ToList
            For i = 0 To list.Count - 1
                If list(i) IsNot Nothing AndAlso list(i) <> "" AndAlso IsNumeric(list(i)) Then
                    HjCellList.Add(list(i))
                End If
            Next
        End If
        Dim dName As String = TreeList_ReportItem.FocusedNode.GetValue(0).ToString
        Dim dt As New DataTable
        Dim gridC As DevExpress.XtraGrid.GridControl
        ' Tab index 1 is the split tab, whose data is stored under the name plus "_Fl".
        If XtraTabControl1.SelectedTabPageIndex = 1 Then
            dName += "_Fl"
        End If
        ' Nothing is printed unless FocusedNodeChanged stored this name.
        If dicDt.ContainsKey(dName) = False Then
            Exit Sub
        End If
        If gridDic.ContainsKey(dName) = False Then
            Exit Sub
        End If
        dt = dicDt(dName)
        gridC = gridDic(dName)
        ' The "_合并" suffix is added after the dictionary lookup, so the keys never carry it. The
        ' name passed to the unit text and to the printer does carry it; ReportLoad gets the bare name.
        If XtraTabControl1.SelectedTabPage.Text = "合并（直铁1）" Then
            dName += "_合并"
        End If

        Dim printDoc As New Printing.PrintDocument
        Dim ProjectName As String = dName
        If isRevitReport Then
            ProjectName = "Revit" & dName
        End If

        ' The reload reuses the stored table and grid, choosing the index sign by tab the same way
        ' FocusedNodeChanged did.
        If IsExpened = False Then
            ReportLoad(TreeList_ReportItem.FocusedNode.GetValue(0).ToString, Nothing, If(XtraTabControl1.SelectedTabPageIndex = 1, FlSelectIndex, FlSelectIndex * (-1)), dt, gridC)
        End If

        Dim DWvalue As String = ""
        ' These are the same rules as GetFormUnit. A name carrying a "_Fl" or "_合并" suffix cannot
        ' match the exact cases, so only the Contains tests apply to it.
        Select Case dName
            Case "柱（墙柱）截面施工节点", "梁钢筋归边表（长辉）"
                DWvalue = "长城归边表属性：钢筋归边显示"
            Case Else
                DWvalue = "工程量重构明细及属性表属性：按构件分组批注"
                Dim isCfyjs As Boolean = dName.Contains("槽坑预留、后浇带")
                If isCfyjs Then
                    DWvalue = "工程量重构明细及属性表属性：按最下层构件进行分组批注"
                ElseIf dName = "墙柱归边表（长辉）" Then
                    DWvalue = "工程量重构明细及属性表属性：按墙身基表梁表分组批注"
                ElseIf dName.Contains("钢筋下料明细及属性（长度）") OrElse
                    dName.Equals("墙柱归边表（长辉）") OrElse
                    dName.Equals("钢筋量统计表") OrElse
                    dName.Contains("钢筋直径及级别统计表") Then
                    DWvalue = ""
                ElseIf dName.Contains("钢筋图表") Then
                    DWvalue = "长城归边表属性：钢筋归边显示"
                ElseIf dName.Contains("钢筋量统计表") Then
                    DWvalue = "长城归边表属性：钢筋归边显示"
                End If
        End Select
        ' Printer branches are tested in order and the first match wins; each preview runs only
        ' when Init returns True.
        If dName.Contains("楼层钢筋材料汇总表明细") OrElse dName = "其他" Then
            Dim r As New RebarPortClass
            If dName = "其他" Then
                r.IsLength = True
            End If
            r.DWvalue = DWvalue
            r.IsExpaned = IsExpened
            r.gridC = gridC
            r.GridViewTable = GridView1
            If dName.Contains("节点设置") Then
                r.IsOverviewMode = True
            End If
            r.ProjectName = ProjectName
            Dim printDoc1 As New Printing.PrintDocument
            If r.Init(dt, printDoc1, GridView1.RowCount) Then
                r.PreviewPrint()
            End If
        ElseIf dName.Contains("工程概况") Then
            _groupReportPrinter.gridC = gridC
            _groupReportPrinter.ProjectName = ProjectName
            Dim printDoc1 As New Printing.PrintDocument
            _groupReportPrinter.GjResultData = PortData.floorClassCol
            _groupReportPrinter.floorEleInfo = PortData.floorEleInfo
            _groupReportPrinter.Init(printDoc1)
            _groupReportPrinter.PreviewPrint()
        ElseIf dName.Contains("归边表") OrElse dName = "梁钢筋归边表A" OrElse dName.Contains("墙柱归边表（长辉）") Then
            Dim r As New RebarPortClass
            r.gridC = gridC
            r.DWvalue = DWvalue
            r.ProjectName = ProjectName
            r.HjCellList = HjCellList
            r._groupedRows = _reportDataCache
            printDoc = New Printing.PrintDocument
            If r.Init(dt, printDoc, GridView1.RowCount) Then
                r.PreviewPrint()
            End If
        ElseIf dName = "箍筋" OrElse dName = "纵筋" OrElse dName = "钢筋直径及级别统计表" Then
            Dim r As New RebarPortClass
            r.gridC = gridC
            r.DWvalue = DWvalue
            r.ProjectName = ProjectName
            r.GridViewTable = GridView1
            r.HjCellList = HjCellList
            r.IsExpaned = IsExpened
            r._groupedRows = _reportDataCache
            printDoc = New Printing.PrintDocument
            If r.Init(dt, printDoc, GridView1.RowCount) Then
                r.PreviewPrint()
            End If
        Else
            Dim r As New RebarPortClass
            r.DWvalue = DWvalue
            r.gridC = gridC
            r.ProjectName = ProjectName
            r.HjCellList = HjCellList
            printDoc = New Printing.PrintDocument
            If r.Init(dt, printDoc, GridView1.RowCount) Then
                r.PreviewPrint()
            End If
        End If

    End Sub

    ''' <summary>
    ''' A project must be saved first, because the save dialog's folder comes from the project path.
    ''' </summary>
    Private Sub Button_ExprotExcel_Click(sender As Object, e As EventArgs) Handles Button_ExprotExcel.Click
        If PubModule.CalDoc.PrjFileInfo.PrjectPathName.Length = 0 Then
            MessageHelper.MessageBoxEx.ShowMessageBox("请保存工程以后再导出Excel！", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Exit Sub
        End If

        Dim exclefrm As New PortExcelFrm

        exclefrm.Init(IsAreaSelect, isRevitReport)
        If exclefrm.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        Else
            Dim listNode = exclefrm.listNode
            Dim listNodeDic As New Dictionary(Of String, String)
            For Each node In listNode
                Dim Value1 As String = ""
                If node.Tag IsNot Nothing Then
                    Value1 = node.Tag.ToString
                End If
                ' In split mode the two split reports yield two keys, "_合并" and "_Fl". FileExcel
                ' maps them to the normal and split loads.
                If (node.GetValue(0).ToString = "钢筋下料明细及属性（重量）" OrElse
                        node.GetValue(0).ToString = "XXX(梁名称)") AndAlso IsFl Then
                    listNodeDic.Add(node.GetValue(0).ToString & "_合并", Value1)
                    listNodeDic.Add(node.GetValue(0).ToString & "_Fl", Value1)
                Else
                    listNodeDic.Add(node.GetValue(0).ToString, Value1)
                End If
            Next

            Dim sfd = New SaveFileDialog()
            Dim filename = IO.Path.GetFileNameWithoutExtension(PubModule.CalDoc.PrjFileInfo.PrjectName)
            sfd.Filter = filename & ".xls|.xls"

            sfd.DefaultExt = ".xls"
            sfd.Title = "导出"
            sfd.FileName = filename
            ' Cuts the project path after its last backslash, so the dialog opens in the project's
            ' folder.
            sfd.InitialDirectory = PubModule.CalDoc.PrjFileInfo.PrjectPathName.Substring(0, PubModule.CalDoc.PrjFileInfo.PrjectPathName.LastIndexOf("\") + 1)
            Dim result = sfd.ShowDialog()
            ' Only Cancel aborts here; any other result goes on to export.
            If result = Windows.Forms.DialogResult.Cancel Then Return
            Dim IsOK As Boolean = False
            Dim MarqueeTime As String = ""
            Progress.MarqueeTimeProgress.Start()
            Progress.MarqueeTimeProgress.SetTipInfo("正在执行中...")
            ' A ProgressException is swallowed and leaves IsOK False; other exceptions propagate
            ' after Finally closes the progress display. The success message appears only when
            ' FileExcel returned True.
            Try
                IsOK = FileExcel(sfd.FileName, listNodeDic)
                MarqueeTime = Progress.MarqueeTimeProgress.GetNumTime
            Catch ex As Exceptions.ProgressException
            Finally
                Progress.MarqueeTimeProgress.close()
            End Try
            If IsOK Then
                MessageHelper.MessageBoxEx.ShowMessageBox("导出Excel成功，导出耗时： " & MarqueeTime, "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            End If

        End If
    End Sub

    ''' <summary>
    ''' All reports are written into one HSSFWorkbook, and each is reloaded fresh through
    ''' ReportLoad. The file is written once at the end with FileMode.Create, replacing any existing
    ''' file.
    ''' </summary>
    Public Function FileExcel(fileName As String, listNodeDic As Dictionary(Of String, String)) As Boolean
        Dim doc = New NPOI.HSSF.UserModel.HSSFWorkbook
        For Each kvp In listNodeDic
            Dim className As String = kvp.Key
            Dim dt As New DataTable
            Dim gridC As New DevExpress.XtraGrid.GridControl
            Dim className1 As String
            ' A "_Fl" key loads its base name with the positive index, so "X_Fl" loads "X" with
            ' FlSelectIndex.
            If className.EndsWith("_Fl") Then
                className1 = className.Replace("_Fl", "")
                ReportLoad(className1, Nothing, FlSelectIndex, dt, gridC)
            Else
                ' Other keys lose any "_合并" suffix and load with the negated split index.
                className1 = className.Replace("_合并", "")
                ReportLoad(className1, Nothing, FlSelectIndex * (-1), dt, gridC)
            End If

            ' Same numeric parsing as the node Tag in PrintReport, applied to the value chosen in
            ' the export dialog.
            Dim listHjStr As List(Of Integer) = New List(Of Integer)()
            If kvp.Value IsNot Nothing AndAlso kvp.Value.ToString <> "" Then

                Dim list = kvp.Value.ToString.Split(",").ToList
                For i = 0 To list.Count - 1
                    If list(i) IsNot Nothing AndAlso list(i) <> "" AndAlso IsNumeric(list(i)) Then
                        listHjStr.Add(list(i))
                    End If
                Next
            End If

            ' Only the exact key 工程概况 uses the shared group printer, which works from PortData
            ' instead of dt.
            If className.ToString = "工程概况" Then
                _groupReportPrinter.GjResultData = PortData.floorClassCol
                _groupReportPrinter.floorEleInfo = PortData.floorEleInfo
                _groupReportPrinter.workbook = doc
                _groupReportPrinter.Isfisrt = False
                _groupReportPrinter.ExpExcel(Nothing, Nothing)
            Else
                ' The unit text is taken from the key including any suffix. In Revit mode the name
                ' given to the printer gets a "Revit" prefix.
                Dim DWvalue = GetFormUnit(className)
                Dim ProjectName1 = className
                If isRevitReport Then
                    className = "Revit" & className
                End If
                Dim r As New RebarPortClass
                If className.ToString.Contains("节点设置") Then
                    r.IsOverviewMode = True
                ElseIf className.ToString = "其他" Then
                    r.IsLength = True
                End If
                ' Every printer receives the same workbook with Isfisrt False.
                r.workbook = doc
                r.Isfisrt = False
                r.DWvalue = DWvalue
                r.gridC = gridC
                r.ProjectName = className
                r.HjCellList = listHjStr
                r.GridViewTable = GridView1
                Dim printDoc As New Printing.PrintDocument
                If r.Init(dt, printDoc, GridView1.RowCount) Then
                    r.ExpExcel()
                End If
            End If
        Next
        ' An IOException while writing closes the progress, shows the file-in-use warning and
        ' returns False instead of throwing.
        Try
            Using xlsstream As New FileStream(fileName, FileMode.Create)
                doc.Write(xlsstream)
            End Using
        Catch ioe As IOException
            Progress.MarqueeTimeProgress.close()
            MessageHelper.MessageBoxEx.ShowMessageBox("Excel文件正在使用中,请关闭后操作!", "警告", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Reports are chosen and loaded by SelectReport; nothing happens when it returns Nothing or an
    ''' empty list.
    ''' </summary>
    Private Sub Button_ExportPDF_Click(sender As Object, e As EventArgs) Handles Button_ExportPDF.Click
        If PubModule.CalDoc.PrjFileInfo.PrjectPathName.Length = 0 Then
            MessageHelper.MessageBoxEx.ShowMessageBox("请保存工程以后再导出Excel！", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Exit Sub
        End If
        Dim ExportPDFList As List(Of Tuple(Of DataTable, DevExpress.XtraGrid.GridControl)) = SelectReport("导出PDF")
        If ExportPDFList Is Nothing OrElse ExportPDFList.Count = 0 Then
            Exit Sub
        End If
        Dim sfd = New SaveFileDialog()
        Dim filename = PubModule.CalDoc.PrjFileInfo.PrjectName
        ' Removes the 钢筋结算模式 marker from the suggested file name.
        If filename.Contains("（钢筋结算模式）") Then
            filename = filename.Replace("（钢筋结算模式）", "")
        End If
        sfd.Filter = filename & ".pdf|.pdf"

        sfd.DefaultExt = ".pdf"
        sfd.Title = "保存文件路径"
        sfd.FileName = filename
        sfd.InitialDirectory = PubModule.CalDoc.PrjFileInfo.PrjectPathName.Substring(0, PubModule.CalDoc.PrjFileInfo.PrjectPathName.LastIndexOf("\") + 1)
        Dim result = sfd.ShowDialog()
        If result = Windows.Forms.DialogResult.Cancel Then Return

        Dim ReportView As New CreateReportView
        Dim printDoc As New System.Drawing.Printing.PrintDocument
        ' The floor data is assigned after Init and before CreatePdf; the success message depends
        ' only on Init returning True.
        If ReportView.Init(ExportPDFList, printDoc) Then
            ReportView.GjResultData = PortData.floorClassCol
            ReportView.floorEleInfo = PortData.floorEleInfo
            ReportView.CreatePdf(sfd.FileName)
            MessageHelper.MessageBoxEx.ShowMessageBox("导出PDF成功！", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
        End If
    End Sub

    ''' <summary>
    ''' Any dialog result other than Cancel counts as confirmation. Each selected report is loaded
    ''' through ReportLoad and paired with its grid in dictionary order. A Cancel returns Nothing.
    ''' </summary>
    Private Function SelectReport(ByVal DialogName As String) As List(Of Tuple(Of DataTable, DevExpress.XtraGrid.GridControl))
        Dim exclefrm As New PortExcelFrm
        exclefrm.Text = DialogName
        exclefrm.Init(IsAreaSelect, isRevitReport)
        If exclefrm.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            Dim listNode = exclefrm.listNode
            Dim listNodeDic As New Dictionary(Of String, String)
            For Each node In listNode
                Dim Value1 As String = ""
                If node.Tag IsNot Nothing Then
                    Value1 = node.Tag.ToString
                End If
                If (node.GetValue(0).ToString = "钢筋下料明细及属性（重量）" OrElse
                        node.GetValue(0).ToString = "XXX(梁名称)") AndAlso IsFl Then
                    listNodeDic.Add(node.GetValue(0).ToString & "_合并", Value1)
                    listNodeDic.Add(node.GetValue(0).ToString & "_Fl", Value1)
                Else
                    listNodeDic.Add(node.GetValue(0).ToString, Value1)
                End If
            Next
            Dim exportPDFList As New List(Of Tuple(Of DataTable, DevExpress.XtraGrid.GridControl))
            For Each kvp In listNodeDic

                Dim className As String = kvp.Key
                Dim dt As New DataTable
                Dim gridC As New DevExpress.XtraGrid.GridControl
                Dim className1 As String
                ' Split keys load with the positive index; other keys drop any "_合并" suffix and
                ' load with the negated index.
                If className.EndsWith("_Fl") Then
                    className1 = className.Replace("_Fl", "")
                    ReportLoad(className1, Nothing, FlSelectIndex, dt, gridC)
                Else
                    className1 = className.Replace("_合并", "")
                    ReportLoad(className1, Nothing, FlSelectIndex * (-1), dt, gridC)
                End If
                exportPDFList.Add(New Tuple(Of DataTable, DevExpress.XtraGrid.GridControl)(dt, gridC))


                Dim listHjStr As List(Of Integer) = New List(Of Integer)()
                If kvp.Value IsNot Nothing AndAlso kvp.Value.ToString <> "" Then

                    Dim list = kvp.Value.ToString.Split(",").ToList
                    For i = 0 To list.Count - 1
                        If list(i) IsNot Nothing AndAlso list(i) <> "" AndAlso IsNumeric(list(i)) Then
                            listHjStr.Add(list(i))
                        End If
                    Next
                End If
            Next
            Return exportPDFList
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Maps a report name to the unit/description text given to printers, using the same ordered
    ''' rules as ReportLoad and PrintReport, so all three must change together. For example,
    ''' "钢筋量统计表" maps to "" and an unknown name maps to the default text.
    ''' </summary>
    Private Function GetFormUnit(ByVal header As String) As String
        Dim DWvalue As String = ""
        Select Case header
            Case "柱（墙柱）截面施工节点", "梁钢筋归边表（长辉）"
                DWvalue = "长城归边表属性：钢筋归边显示"
            Case Else
                DWvalue = "工程量重构明细及属性表属性：按构件分组批注"
                Dim isCfyjs As Boolean = header.Contains("槽坑预留、后浇带")
                If isCfyjs Then
                    DWvalue = "工程量重构明细及属性表属性：按最下层构件进行分组批注"
                ElseIf header = "墙柱归边表（长辉）" Then
                    DWvalue = "工程量重构明细及属性表属性：按墙身基表梁表分组批注"
                ElseIf header.Contains("钢筋下料明细及属性（长度）") OrElse
                    header.Equals("墙柱归边表（长辉）") OrElse
                    header.Equals("钢筋量统计表") OrElse
                    header.Contains("钢筋直径及级别统计表") Then
                    DWvalue = ""
                ElseIf header.Contains("钢筋图表") Then
                    DWvalue = "长城归边表属性：钢筋归边显示"
                ElseIf header.Contains("钢筋量统计表") Then
                    DWvalue = "长城归边表属性：钢筋归边显示"
                End If
        End Select
        Return DWvalue
    End Function

    Private Sub Button_ExpandAll_Click(sender As Object, e As EventArgs) Handles Button_ExpandAll.Click
        If GridView1 Is Nothing Then Exit Sub
        GridView1.ExpandAllGroups()
    End Sub

    Private Sub Button_ShrinkAll_Click(sender As Object, e As EventArgs) Handles Button_ShrinkAll.Click
        If GridView1 Is Nothing Then Exit Sub
        GridView1.CollapseAllGroups()
    End Sub

    ''' <summary>
    ''' The combo is seeded only when an index has been stored, since stored values are 1-based. The
    ''' report is rebuilt afterwards whether or not the dialog returned OK.
    ''' </summary>
    Private Sub Button_SplitAmountSetting_Click(sender As Object, e As EventArgs) Handles Button_SplitAmountSetting.Click
        Dim dialogAngleFloorFrm As New AngleFloorFrm
        dialogAngleFloorFrm.CheckBox1.Checked = IsFl
        If FlSelectIndex > 0 Then
            dialogAngleFloorFrm.ComboBoxEdit1.SelectedIndex = FlSelectIndex - 1
        End If
        dialogAngleFloorFrm.ShowDialog()
        If dialogAngleFloorFrm.DialogResult = Windows.Forms.DialogResult.OK Then
            IsFl = dialogAngleFloorFrm.CheckBox1.Checked
            FlSelectIndex = dialogAngleFloorFrm.ComboBoxEdit1.SelectedIndex + 1
        End If
        TreeList_ReportItem_FocusedNodeChanged(Nothing, Nothing)
    End Sub

    Private Sub Button_CoveredAreaSetting_Click(sender As Object, e As EventArgs) Handles Button_CoveredAreaSetting.Click
        Dim NewWritingAreaFrm As New WritingAreaFrm
        ' The dialog gets a reference to this form.
        NewWritingAreaFrm.mNewReport = Me
        NewWritingAreaFrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The current filters are handed to the dialog and replaced only on OK. Data is reloaded only
    ''' while the display-control checkbox is checked.
    ''' </summary>
    Private Sub Button_DisplayControl_Click(sender As Object, e As EventArgs) Handles Button_DisplayControl.Click
        Dim ReporeShowFrm As New ReporeShowFrm
        ReporeShowFrm.FloorIdCol = FloorIdCol
        ReporeShowFrm.ClassNames = ClassNames
        ReporeShowFrm.DisplayCheckedDic = _checkedDisplayItems
        ReporeShowFrm.dic1 = _displayNames
        ReporeShowFrm.isRevitReport = isRevitReport
        If ReporeShowFrm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FloorIdCol = ReporeShowFrm.FloorIdCol
            ClassNames = ReporeShowFrm.ClassNames
            _checkedDisplayItems = ReporeShowFrm.DisplayCheckedDic
            _displayNames = ReporeShowFrm.dic1
        End If
        If CheckBox_DisplayControl.Checked Then
            CheckBox_DisplayControl_CheckedChanged(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds PortData from the filters when checked, or from the base query when unchecked.
    ''' LoadData is skipped when GetSql yields no SQL, but LoadDgReportData always runs, and the
    ''' focused report is then re-rendered.
    ''' </summary>
    Private Sub CheckBox_DisplayControl_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_DisplayControl.CheckedChanged
        Dim sql As String = ""
        Dim dgRebarSelSql As String = ""
        GetSql(sql, dgRebarSelSql, CheckBox_DisplayControl.Checked)
        PortData = New RebarPortData
        If sql IsNot Nothing AndAlso sql.Length > 0 Then
            PortData.LoadData(sql, IsStudy, isRevitReport, False)
        End If

        PortData.LoadDgReportData(FloorIdCol, CheckBox_DisplayControl.Checked, _checkedDisplayItems, isRevitReport, dgRebarSelSql)
        TreeList_ReportItem_FocusedNodeChanged(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Same selection path as PDF export, but shows a print preview instead of writing a file.
    ''' </summary>
    Private Sub Button_Preview_Click(sender As Object, e As EventArgs) Handles Button_Preview.Click
        If PubModule.CalDoc.PrjFileInfo.PrjectPathName.Length = 0 Then
            MessageHelper.MessageBoxEx.ShowMessageBox("请保存工程以后再导出Excel！", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Exit Sub
        End If
        Dim ExportPDFList As List(Of Tuple(Of DataTable, DevExpress.XtraGrid.GridControl)) = SelectReport("导出")
        If ExportPDFList Is Nothing OrElse ExportPDFList.Count = 0 Then
            Exit Sub
        End If

        Dim ReportView As New CreateReportView
        Dim printDoc As New System.Drawing.Printing.PrintDocument
        If ReportView.Init(ExportPDFList, printDoc) Then
            ReportView.PreviewPrint()
        End If
    End Sub

    Public Event NodeDoubleClick(sender As Object, e As EventArgs, b As Boolean, fid As String)
    ''' <summary>
    ''' The focused row's vobs1 value is raised as fid. b tells whether the table has a column
    ''' captioned vobs1. A negative row handle, meaning no data row is focused, raises the event
    ''' with True and an empty id.
    ''' </summary>
    Private Sub GridView2_DoubleClick(sender As Object, e As EventArgs)
        '翻样图标
        If TreeList_ReportItem.FocusedNode Is Nothing = False AndAlso
           TreeList_ReportItem.FocusedNode.GetValue(0) = "筛筋" Then
            Exit Sub
        End If
        Dim HjCellList As List(Of Integer) = New List(Of Integer)()
        Dim rowIndex As Integer = dialogUserControlReport.gvRebarDetail.FocusedRowHandle
        If rowIndex < 0 Then
            RaiseEvent NodeDoubleClick(Me, e, True, "")
            Return
        End If

        Dim dt As DataTable = dialogUserControlReport.gvRebarDetail.GetDataRow(rowIndex).Table
        Dim hasVobs1 As Boolean = False
        For i As Integer = 0 To dt.Columns.Count - 1
            If dt.Columns(i).Caption = "vobs1" Then
                hasVobs1 = True
                Exit For
            End If
        Next
        Dim fid As String = If(hasVobs1, dialogUserControlReport.gvRebarDetail.GetDataRow(rowIndex)("vobs1").ToString, "")
        RaiseEvent NodeDoubleClick(Me, e, hasVobs1, fid)

    End Sub


    Public Event Node1DoubleClick(sender As Object, rowIndex As Integer, dt As DataTable, e As EventArgs, b As Boolean, fid As String)
    ''' <summary>
    ''' Same as GridView2_DoubleClick for the banded grid, but it exits silently when the row is
    ''' missing or has no column named vobs1. After raising, it minimizes this window.
    ''' </summary>
    Private Sub BandedGridView1_DoubleClick(sender As Object, e As EventArgs)
        Dim rowIndex As Integer = dialogUserControlReport.gvGj.FocusedRowHandle
        If rowIndex < 0 Then
            RaiseEvent Node1DoubleClick(Me, rowIndex, Nothing, e, True, "")
            Return
        End If

        If Nothing Is dialogUserControlReport.gvGj.GetDataRow(rowIndex) Then Exit Sub
        Dim dt As DataTable = dialogUserControlReport.gvGj.GetDataRow(rowIndex).Table
        Dim hasVobs1 As Boolean = False
        For i As Integer = 0 To dt.Columns.Count - 1
            If dt.Columns(i).Caption = "vobs1" Then
                hasVobs1 = True
                Exit For
            End If
        Next
        Dim dataRow As System.Data.DataRow = dialogUserControlReport.gvGj.GetDataRow(rowIndex)
        If dataRow Is Nothing Then
            Exit Sub
        End If
        If dataRow.Table.Columns.Contains("vobs1") = False Then
            Exit Sub
        End If
        Dim fId As String = dialogUserControlReport.gvGj.GetDataRow(rowIndex)("vobs1").ToString
        RaiseEvent Node1DoubleClick(Me, rowIndex, dt, e, hasVobs1, fId)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Public Event Ruback(cmd As Class1.EReportCmd, ByRef Reoib As Object)
    ''' <summary>
    ''' Raises Ruback with ReadJZMJ; because Reoib is passed ByRef, a handler can assign the result
    ''' the caller receives.
    ''' </summary>
    Public Sub Getinfo(ByRef Reoib As Object)
        RaiseEvent Ruback(Class1.EReportCmd.ReadJZMJ, Reoib)
    End Sub
    '关闭报表窗口 发送关闭消息命令
    Private Sub NewReport_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' Clears whichever shared open flag Load set for this instance's mode.
        If IsAreaSelect Then
            IsSelectOpen = False
        Else
            IsOpen = False
        End If
    End Sub

End Class
