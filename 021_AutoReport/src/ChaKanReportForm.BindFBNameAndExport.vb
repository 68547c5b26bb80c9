' Builds the sub-item tree for the auto-report view and drives Excel export from it.
' BindFBName_Auto reads sub-item names from the report index tables, puts the names listed in the
' template XML first (via GetXmlFBFXNameIndex) and the rest after them in sorted order. The
' batch-export handler walks the checked leaves of the export dialog's tree, and LoadOtherData
' matches each leaf's parent back to a first-level node of tvFBName_auto to pick the class names
' and project name passed to the report view. Applying rules clears and refills the shared result
' collections, then rebuilds the tree and repaints the report.
Imports System.Windows.Forms
Imports DevExpress.XtraTreeList.Columns
Imports System.Drawing.Printing

Partial Public Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

#Region "自动生成报告"
    ''' <summary>根据二级分项列表生成树形菜单源</summary>
    ''' <param name="dicNotShowReusltType">不显示的分项类型集合</param>
    Private Sub BindFBName_Auto(ByVal dicNotShowReusltType As Dictionary(Of String, String), ByRef isZero As Boolean, ByRef tv As System.Windows.Forms.TreeView)
        ' The root node is added before any query, so it exists even when a query fails or returns
        ' nothing; LoadOtherData relies on Nodes(0) being present.
        tv.Nodes.Clear()
        Dim parentNode As TreeNode = tv.Nodes.Add("所有二级分项")

        '获取所有的二级分项名称
        Dim _FBName As New Dictionary(Of String, String)
        Dim _dsFBName As DataSet = Nothing
        Dim sql As String = ""
        ' In zero mode the first level under the root holds only names that have at least one
        ' non-null result. The second query then returns names without a CL_CateId column, so the
        ' category grouping below is skipped.
        If isZero Then
            sql = "select wr.CL_Name from  Report_WaterReportIndex wr left join Report_WaterReportResults wres on wr.CL_GUID=wres.WaterReportResultIndexGUID where wres.WaterCBResults is not null group by wr.CL_Name"
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
            If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, _dsFBName, "TBAdmin") Then
                For Each row As DataRow In _dsFBName.Tables(0).Rows
                    ' Null or empty names are skipped so no blank nodes appear.
                    If IsDBNull(row(0)) OrElse String.IsNullOrEmpty(row(0)) Then Continue For
                    parentNode.Nodes.Add(row(0))
                Next
            End If

            ' This result has no CL_CateId column, which leaves _dicFBXM empty in zero mode.
            sql = "select distinct CL_Name from Report_WaterReportIndex"
        Else
            ' Ordering by CL_CateId means each category is first met, and added to _dicFBXM, in
            ' CL_CateId order.
            sql = "select CL_Name , CL_CateId from Report_WaterReportIndex group by CL_Name  , CL_CateId  order by CL_CateId "
        End If
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, _dsFBName, "TBAdmin") Then
            ' With no rows the method returns before expanding the root, and nodes added by the
            ' first query stay in the tree.
            If _dsFBName.Tables(0).Rows.Count = 0 Then
                _dsFBName.Dispose()
                _dsFBName = Nothing
                Exit Sub
            End If
            Dim FBNodeName As TreeNode = Nothing
            Dim _dicFBXM As New Dictionary(Of String, List(Of String))
            For Each _rowFB As DataRow In _dsFBName.Tables(0).Rows
                ' Groups names by category, skipping excluded names and duplicates within a
                ' category. Only rows that carry CL_CateId (the non-zero query) take part.
                If _rowFB.Table.Columns.Contains("CL_CateId") AndAlso Not dicNotShowReusltType.ContainsKey(_rowFB("CL_Name").ToString()) Then
                    If _dicFBXM.ContainsKey(_rowFB("CL_CateId")) Then
                        If Not _dicFBXM(_rowFB("CL_CateId")).Contains(_rowFB("CL_Name").ToString()) Then
                            _dicFBXM(_rowFB("CL_CateId")).Add(_rowFB("CL_Name").ToString())
                        End If
                    Else
                        Dim listFB As New List(Of String)
                        listFB.Add(_rowFB("CL_Name").ToString())
                        _dicFBXM.Add(_rowFB("CL_CateId").ToString(), listFB)
                    End If
                End If
                '先过滤一部分指定类型的二级分项
                If dicNotShowReusltType.ContainsKey(_rowFB("CL_Name").ToString()) Then
                    Continue For
                Else
                    ' _FBName is the de-duplicated, non-excluded name set used for ordering and
                    ' for node tags; each key maps to itself.
                    If _FBName.ContainsKey(_rowFB("CL_Name").ToString()) Then
                        Continue For
                    Else
                        _FBName.Add(_rowFB("CL_Name").ToString(), _rowFB("CL_Name").ToString())
                    End If
                End If
            Next

            '任务线：1.XML中 二级分项顺序添加到树形菜单，2.树形菜单中XML不存在的二级分项字符排序添加
            Dim dicList As Dictionary(Of String, String) = GetXmlFBFXNameIndex(RevitLib.Module1.m_clFBXM)
            Dim listXmlFB As New ArrayList '已按照Index排序好的
            Dim listExclusiveFB As New ArrayList '需排序的
            '1、遍历XML,将存在的二级分项添加
            If dicList.Count > 0 Then
                For Each fbxmName As String In dicList.Values
                    If _FBName.ContainsKey(fbxmName) Then
                        listXmlFB.Add(fbxmName)
                    End If
                Next
            End If

            '2、遍历所有中不存在的二级分项，并排序
            For Each fbxmName As String In _FBName.Keys
                If dicList.ContainsKey(fbxmName) Then

                Else
                    listExclusiveFB.Add(fbxmName)
                End If
            Next
            ' Example: XML order A, B and names {C, B, D} give listXmlFB = [B] and listExclusiveFB
            ' = [C, D], so B is placed first, then C, then D.
            listExclusiveFB.Sort()

            '增加替换操作的二级分项
            sql = "select TempName from Report_ReplaceTemp group by TempName"
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
            ' When any replace-template row exists, 不分类 is appended after the sort, so it stays
            ' behind the sorted names.
            If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, _dsFBName, "TBAdmin") Then
                If _dsFBName.Tables.Count > 0 AndAlso _dsFBName.Tables(0).Rows.Count > 0 Then
                    If Not _FBName.ContainsKey("不分类") Then
                        _FBName.Add("不分类", "不分类")
                        listExclusiveFB.Add("不分类")
                    End If
                End If
            End If

            ' Category mode adds one node per CL_CateId with its names beneath. The XML ordering
            ' lists are not used here, and 不分类 is added only under the category whose key equals
            ' singleName.
            If isZero = False Then
                For Each _FBXM As KeyValuePair(Of String, List(Of String)) In _dicFBXM
                    Dim FirstFBNode As TreeNode = parentNode.Nodes.Add(_FBXM.Key) '第一个子节点
                    For Each _FB As String In _FBXM.Value
                        FirstFBNode.Nodes.Add(_FB) '第一个子节点中的所有字节点
                    Next
                    '单个
                    If singleName = _FBXM.Key Then
                        If _FBName.ContainsKey("不分类") Then
                            FirstFBNode.Nodes.Add("不分类")
                        End If
                    End If
                Next
            Else
                '第一个子节点数量
                Dim firstNodeCount As Integer = parentNode.Nodes.Count
                '所有节点都生成
                If listXmlFB.Count > 0 Then
                    If firstNodeCount = 0 Then
                        For Each strNode As String In listXmlFB
                            FBNodeName = parentNode.Nodes.Add(strNode)
                            FBNodeName.Tag = _FBName(strNode) '忽略表示
                        Next
                    Else
                        For Each fistNode As TreeNode In parentNode.Nodes
                            '第一个节点下的所有XML二级分项节点
                            For Each strNode As String In listXmlFB
                                FBNodeName = fistNode.Nodes.Add(strNode)
                                FBNodeName.Tag = _FBName(strNode) '忽略表示
                            Next
                        Next
                    End If
                End If

                ' Names outside the XML follow the XML-ordered ones and use the same placement
                ' rule.
                If listExclusiveFB.Count > 0 Then
                    If firstNodeCount = 0 Then
                        For Each strNode As String In listExclusiveFB
                            FBNodeName = parentNode.Nodes.Add(strNode)
                            FBNodeName.Tag = _FBName(strNode) '忽略表示
                        Next
                    Else
                        For Each fistNode As TreeNode In parentNode.Nodes
                            '第一个节点下的所有Next二级分项节点
                            For Each strNode As String In listExclusiveFB
                                FBNodeName = fistNode.Nodes.Add(strNode)
                                FBNodeName.Tag = _FBName(strNode) '忽略表示
                            Next
                        Next
                    End If

                End If
            End If
            parentNode.ExpandAll()
            _dsFBName.Dispose()
            _dsFBName = Nothing
        End If
    End Sub

    ''' <summary>获取Xml文件中二级分项顺序</summary>
    ''' <remarks>Key:二级分项名称 Value：二级分项名称</remarks>
    Private Function GetXmlFBFXNameIndex(ByVal fileType As String) As Dictionary(Of String, String)
        Dim dicRestul As New Dictionary(Of String, String)
        Dim xmlDoc As New Xml.XmlDocument
        Dim strPath As String = RevitLib.Module1.SysPath & "\Template\项目信息(evsabex).xml"
        ' Any failure while loading or reading the file is swallowed, and the names collected
        ' before it are returned, possibly none.
        Try
            Dim DocConfig As New ProjectXmlAndImge.docConfigLib
            xmlDoc = DocConfig.loadXml(strPath)
            Dim firstFile As System.Xml.XmlNodeList = xmlDoc.GetElementsByTagName("item")
            For Each elem As Xml.XmlElement In firstFile
                ' Every item whose name attribute equals fileType adds the name attributes of its
                ' children. A name repeated across children or items is kept once, at its first
                ' position.
                If elem.GetAttribute("name") = fileType Then
                    For Each childElm As System.Xml.XmlElement In elem.ChildNodes
                        '添加二级分项项目
                        If dicRestul.ContainsKey(childElm.GetAttribute("name")) Then
                            '不重复添加
                        Else
                            dicRestul.Add(childElm.GetAttribute("name"), childElm.GetAttribute("name"))
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
        Return dicRestul
    End Function

    ''' <summary>导出Excel表格</summary>
    Private Sub btnExportExcel_auto_Click(sender As Object, e As EventArgs) Handles btnExportExcel_auto.Click
        ' The PrintDocument is only handed to Init. Tab 0 exports ItemTree as the breakdown sheet,
        ' tab 1 exports tlCSQD_auto as the ledger, and any other tab does nothing.
        Dim document As New PrintDocument

        '钢筋GCL
        If tabControlFBFXQD_auto.SelectedIndex = 0 Then
            Dim sumModule As Integer = 5
            Dim sumReport As New ReportCommonLib.SumModeReport
            ' Export runs only when Init returns True. Both branches pass the same arguments
            ' except the tree, its columns and the sheet title.
            If sumReport.Init(ItemTree, document, sumModule, "混凝土实体分区分项量单", "附表5:分解量单", ItemTree.Columns, False, -1, 4, ReportCommonLib.ReportBaseClass.ReportMode.rmAutoReports) Then
                sumReport.ExpExcelData(sender, e)
            End If
        ElseIf tabControlFBFXQD_auto.SelectedIndex = 1 Then '钢筋台账
            Dim sumModule As Integer = 5
            Dim sumReport As New ReportCommonLib.SumModeReport
            If sumReport.Init(tlCSQD_auto, document, sumModule, "混凝土实体分区分项量单", "台账", tlCSQD_auto.Columns, False, -1, 4, ReportCommonLib.ReportBaseClass.ReportMode.rmAutoReports) Then
                sumReport.ExpExcelData(sender, e)
            End If
        End If
    End Sub

    ''' <summary>多主体的导出</summary>
    Private Sub btnMultEptExcel_Click(sender As Object, e As EventArgs) Handles btnMultEptExcel.Click
        Dim watchBatchExpFrom As New WaterBatchExportForm
        watchBatchExpFrom.AddExportType(watchBatchExpFrom.tlType, tvFBName_auto)
        If watchBatchExpFrom.ShowDialog = DialogResult.OK AndAlso Not watchBatchExpFrom.tlType Is Nothing Then
            If watchBatchExpFrom.tlType.Nodes.Count > 0 Then
                Dim categoryType As TreeListView = Nothing

                Dim g_batchExp As New BatchExport
                Dim sheetName As String = ""
                If g_batchExp.Init Then
                    ' One off-screen TreeList with nine columns is reused for every sheet. Its
                    ' nodes are cleared before each load so rows from the previous sheet do not
                    ' carry over.
                    Dim tlCols As New DevExpress.XtraTreeList.TreeList '生成后模拟的Treelist
                    '添加列
                    tlCols.Columns.Add()
                    tlCols.Columns.Add()
                    tlCols.Columns.Add()
                    tlCols.Columns.Add()
                    tlCols.Columns.Add()
                    tlCols.Columns.Add()
                    tlCols.Columns.Add()
                    tlCols.Columns.Add()
                    tlCols.Columns.Add()
                    ' Three levels are walked. Only checked third-level nodes whose text is one of
                    ' the two bill names are exported; every other node is ignored.
                    For Each nodeCateId As DevExpress.XtraTreeList.Nodes.TreeListNode In watchBatchExpFrom.tlType.Nodes
                        For Each nodeCateName As DevExpress.XtraTreeList.Nodes.TreeListNode In nodeCateId.Nodes
                            For Each nodeProject As DevExpress.XtraTreeList.Nodes.TreeListNode In nodeCateName.Nodes
                                If Not nodeProject.Checked Then Continue For
                                Dim nodeName As String = nodeProject.GetDisplayText(0)
                                Select Case nodeName
                                    Case "汇总工程量清单表"
                                        ' Example: a checked 汇总工程量清单表 under a parent shown as P
                                        ' gives the sheet name 汇总工程量清单表（P）, with full-width
                                        ' brackets.
                                        sheetName = nodeProject.GetDisplayText(0) & String.Format("（{0}）", nodeProject.ParentNode.GetDisplayText(0))
                                        tlCols.Nodes.Clear() '先清空
                                        ' The parent's display text picks the matching first-level
                                        ' node of tvFBName_auto inside LoadOtherData, and the
                                        ' summary bill reads autoQdkResultCol.
                                        LoadOtherData(autoQdkResultCol, nodeProject.ParentNode, tlCols)
                                        g_batchExp.ExpItemBillExcel(tlCols, sheetName, nodeProject.ParentNode.GetDisplayText(0))
                                    Case "台账工程量清单表"
                                        sheetName = nodeProject.GetDisplayText(0) & String.Format("（{0}）", nodeProject.ParentNode.GetDisplayText(0))
                                        tlCols.Nodes.Clear()
                                        ' The ledger sheet reads autoCsqdResultcol and is written
                                        ' with ExpItemStepBillExcel instead of ExpItemBillExcel.
                                        LoadOtherData(autoCsqdResultcol, nodeProject.ParentNode, tlCols)

                                        g_batchExp.ExpItemStepBillExcel(tlCols, sheetName, nodeProject.ParentNode.GetDisplayText(0))
                                End Select
                            Next
                        Next
                    Next
                    ' Save runs once, after every selected sheet has been written.
                    g_batchExp.Save()
                End If
            End If
        End If
        ' The dialog is disposed on every path, including Cancel.
        watchBatchExpFrom.Dispose()
    End Sub

    ''' <summary>
    ''' 加载表格中
    ''' </summary>
    ''' <param name="node">元数据的二级子节点</param>
    Private Sub LoadOtherData(ByVal colData As Microsoft.VisualBasic.Collection, ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef tl As DevExpress.XtraTreeList.TreeList)
        Dim nodeFBXM As System.Windows.Forms.TreeNode
        Dim projectName As String = ""
        Dim arrayClassName As String() = Nothing
        ' Matches the given node's display text against the root's children. If several match, the
        ' last one wins; with no match the method exits and tl keeps what the caller left, which
        ' the batch export has already cleared.
        For Each nodeSub As TreeNode In tvFBName_auto.Nodes(0).Nodes
            If nodeSub.Text = node.GetDisplayText(0) Then
                nodeFBXM = nodeSub
            End If
        Next
        If nodeFBXM Is Nothing Then Exit Sub

        ' A first-level leaf, as in zero mode with names placed directly under the root, exports
        ' only itself, and its project name is the root's text.
        If nodeFBXM.Nodes.Count = 0 Then
            ReDim arrayClassName(0)
            arrayClassName(0) = nodeFBXM.Text
            projectName = nodeFBXM.Parent.Text
        Else
            If nodeFBXM.Parent Is Nothing Then
                If nodeFBXM.Nodes(0).Nodes.Count = 0 Then
                    AddClassName(nodeFBXM, arrayClassName) '单工程下所有不分类，单工程下一级子节点
                Else '一个工程下的所有类型的所有一级子节点
                    For Each _node As System.Windows.Forms.TreeNode In nodeFBXM.Nodes
                        AddClassName(_node, arrayClassName)
                    Next
                End If
            Else
                ' A first-level node with children supplies its own text as the project name, and
                ' AddClassName receives the node together with arrayClassName.
                projectName = nodeFBXM.Text
                AddClassName(nodeFBXM, arrayClassName) '添加所有一级子节点
            End If
        End If

        Dim loadProgress As New ReportCommonLib.LoadingProgressClass
        ' EndProgress sits in Finally so the progress indicator closes even if loading throws.
        Try
            loadProgress.StartProgress("提示")
            Dim fbQdView As New ReportCommonLib.FbQdView
            fbQdView.init(tl, colData, New Collection, New Collection)
            ' These calls take the form's current s_is* settings and singleName, not fixed values,
            ' while the two empty collections fill the remaining init arguments.
            fbQdView.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
            fbQdView.AddWaterDORLETORTree(arrayClassName, s_isShowCharacter, False, s_isAfterArrangement, s_isUnitTransform, True, "导出", False, True, projectName, s_isShowZero, singleName)
        Finally
            loadProgress.EndProgress()
        End Try
    End Sub

    ''' <summary>分项清单
    ''' </summary>
    Private Sub btnReportPreview_Click(sender As Object, e As EventArgs) Handles btnReportPreview_auto.Click
        DORLETOR_ReportSelect_auto(True)
    End Sub

    ''' <summary>显示设置</summary>
    Private Sub btnShowSetting_auto_Click(sender As Object, e As EventArgs) Handles btnShowSetting_auto.Click
        Dim displayFrm As DisplayControlFrm = DisplayControlFrm.InitForm
        displayFrm.ShowDialog()
        ' Data is reloaded and redrawn only when the dialog closes with Yes; the form is disposed
        ' either way.
        If displayFrm.DialogResult = DialogResult.Yes Then
            InitData()
            RepaintData()
        End If
        displayFrm.Dispose()
    End Sub

    ''' <summary>应用规则</summary>
    Private Sub btnApplyRule_auto_Click(sender As Object, e As EventArgs) Handles btnApplyRule_auto.Click
        '应用工程量清单规则
        Dim zdyApp As New ReportCommonLib.TJ.AutoQDDEApplication
        zdyApp.ApplyQDByZdyResult(Nothing, m_dicUnMatchedQD, m_dicUnMatchedDE, ReportCommonLib.TJ.AutoMode.cjcb)

        '刷新水电GCL数据
        Dim GetResultCommonus As New ReportCommonLib.GetDataClass
        ' ClearDataCollection must run before GetDataResluts_AutoQDDE, which receives the same
        ' collections, so rows from the previous load are not kept beside the new ones.
        ClearDataCollection()
        GetResultCommonus.GetDataResluts_AutoQDDE(mode, m_dicNotShowResultClassname, autoQdkResultCol, autoDekResultCol, autoCsqdResultcol, autoCsdeResultCol, autoSgqdkResultCol, autoSgDekResultCol, autoSgCsqdResultcol, autoSgCsdeResultCol, autoUnionqdkResultCol, autoUnionDekResultCol, autoUnionCsqdResultcol, autoUnionCsdeResultCol)
        '树形菜单根据原有设置，重新刷新
        BindFBName_Auto(m_dicNotShowResultType, s_isShowZero, tvFBName_auto)
        '报表重新刷新
        RepaintData()
    End Sub

    ''' <summary>
    ''' Empties the twelve result collections that btnApplyRule_auto_Click passes to
    ''' GetDataResluts_AutoQDDE; the two lists must be kept in step.
    ''' </summary>
    Private Sub ClearDataCollection()
        autoQdkResultCol.Clear()
        autoDekResultCol.Clear()
        autoCsqdResultcol.Clear()
        autoCsdeResultCol.Clear()
        autoSgqdkResultCol.Clear()
        autoSgDekResultCol.Clear()
        autoSgCsqdResultcol.Clear()
        autoSgCsdeResultCol.Clear()
        autoUnionqdkResultCol.Clear()
        autoUnionDekResultCol.Clear()
        autoUnionCsqdResultcol.Clear()
        autoUnionCsdeResultCol.Clear()
    End Sub

    ''' <summary>全部展开</summary>
    Private Sub btnExpand_auto_Click(sender As Object, e As EventArgs) Handles btnExpand_auto.Click
        ' The guard skips expanding when the tree has no nodes.
        If tvFBName_auto.Nodes.Count > 0 Then
            tvFBName_auto.ExpandAll()
        End If
    End Sub

    ''' <summary>全部收起</summary>
    Private Sub btnCollapse_auto_Click(sender As Object, e As EventArgs) Handles btnCollapse_auto.Click
        ' Same guard as for expanding, applied to collapsing.
        If tvFBName_auto.Nodes.Count > 0 Then
            tvFBName_auto.CollapseAll()
        End If
    End Sub

#End Region
End Class
