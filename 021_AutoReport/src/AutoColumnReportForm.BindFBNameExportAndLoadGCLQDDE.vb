' Lists the distinct result types in the tvFBName_auto tree view, then fills one of two DevExpress
' tree lists with the bills of the chosen type. It also exports those lists and opens the rule and
' check windows. Applying rules first reruns the matching, then empties and refetches the twelve
' shared result collections, then rebuilds the tree through BindFBName_Auto and repaints. A node
' click or a tab change calls LoadGCLQDDE_auto, which reads those collections into FloorTreeList
' on tab 0 or tlCSQD_auto on tab 1. Columns always come from lisStaticColumn followed by
' lisCharacter. The flags m_isRuleFrmShow and m_isCheckFrmShow keep each child window to one open
' copy.
Imports ReportCommonLib
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports ReportCommonLib.Common.DE
Imports ReportCommonLib.Common.Qd
Imports SqlDbOperating
Imports RevitLib


Partial Public Class AutoColumnReportForm
    Inherits System.Windows.Forms.Form






#Region "全部展开"
    ''' <summary>
    ''' 根据指定的层级展开结构
    ''' </summary>
    ''' <param name="tl">树结构表格</param>
    ''' <param name="level">指定展开的层级</param>
    ''' <remarks></remarks>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef tl As DevExpress.XtraTreeList.TreeList)
        ' A missing tree, or one with no top-level nodes, leaves the display untouched.
        If tl Is Nothing OrElse tl.Nodes.Count = 0 Then Exit Sub
        For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            ' Top-level nodes are at level 0, so any level of 1 or more expands them. With the
            ' level 1 used by LoadGCLQDDE_auto, every root expands and the recursion collapses
            ' each of their children.
            If item.Level < level Then
                item.Expand()
            Else
                item.Collapse()
                ' Exit Sub leaves the whole method, so the first top-level node at or beyond the
                ' level stops the loop, and later roots are neither expanded nor collapsed.
                Exit Sub
            End If
            If item.Nodes.Count > 0 Then
                For Each nd As DevExpress.XtraTreeList.Nodes.TreeListNode In item.Nodes
                    ' Each child goes to the node overload, which applies the same rule down its
                    ' own branch.
                    Me.ExpandNodesByLevel(level, nd)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' 根据指定的层级展开结构
    ''' </summary>
    ''' <param name="node">指定的结构节点</param>
    ''' <param name="level">指定展开的层级</param>
    ''' <remarks></remarks>
    Private Sub ExpandNodesByLevel(ByVal level As Integer,
                                   ByRef node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        If node Is Nothing Then Exit Sub
        If node.Level < level Then
            node.Expand()
        Else
            ' Returning right after the collapse means nodes below this one are not visited and
            ' keep their current state; only the caller's loop moves on to the next sibling.
            node.Collapse()
            Exit Sub
        End If
        If node.Nodes.Count > 0 Then
            For Each nd As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                Me.ExpandNodesByLevel(level, nd)
            Next
        End If
    End Sub
#End Region

#Region "单位工程分部分项清单"
    ''' <summary>
    ''' Rebuilds the tree under a single root: each distinct result type from the query, minus the
    ''' hidden ones, becomes a child whose Tag holds the type text.
    ''' </summary>
    Private Sub BindFBName_Auto(ByVal dicNotShowReusltType As Dictionary(Of String, String), ByRef isZero As Boolean, ByRef tv As TreeView)
        tv.Nodes.Clear()
        Dim Root As System.Windows.Forms.TreeNode
        ' The root is added before any query, so a failed or empty query leaves the tree showing
        ' only this root.
        Root = tv.Nodes.Add(SetLanguageByXML.strAllFBNameAuto)
        Dim TemReusltType As New Dictionary(Of String, String)
        '不显示的结果类型        
        Dim res As DataSet = Nothing
        Dim sqlText As String = ""
        ' When isZero is True the query that keeps zero-value rows is used; otherwise the query
        ' returning only non-zero values is used.
        If isZero Then
            sqlText = SetLanguageByXML.strFDFXAutoDORLETOR_FBNameSql
        Else
            sqlText = SetLanguageByXML.strFDFXAutoDORLETOR_FBNameSql_OnlyNoZeroValue
        End If
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlText, res, SetLanguageByXML.strFDFXAutoDORLETOR_AutoQdkClass) Then
            Exit Sub
        End If

        If res.Tables(0).Rows.Count = 0 Then
            res.Dispose()
            res = Nothing
            Exit Sub
        End If
        Dim CurrentNode As System.Windows.Forms.TreeNode = Nothing

        For Each row As DataRow In res.Tables(0).Rows
            ' Hidden types are dropped before de-duplication, so a type listed in
            ' dicNotShowReusltType never reaches the tree.
            If dicNotShowReusltType.ContainsKey(row(SetLanguageByXML.strAutoSgAndZDYFBFXColName_ResultType).ToString) Then
                Continue For
            End If
            ' Key and value are both the type text, so the dictionary works as a set; rows A, B, A
            ' give the two entries A and B.
            If TemReusltType.ContainsKey(row(SetLanguageByXML.strAutoSgAndZDYFBFXColName_ResultType).ToString) Then
                Continue For
            Else
                TemReusltType.Add(row(SetLanguageByXML.strAutoSgAndZDYFBFXColName_ResultType).ToString, row(SetLanguageByXML.strAutoSgAndZDYFBFXColName_ResultType).ToString)
            End If
        Next
        Dim xmlFBFXName As Dictionary(Of String, String)
        xmlFBFXName = GetXmlFBFXNameIndex(SetLanguageByXML.strFDFXAutoDORLETOR_fileType)
        Dim hasFBDicKey As ArrayList
        Dim dicNoXmlFbName As ArrayList
        hasFBDicKey = New ArrayList
        dicNoXmlFbName = New ArrayList

        ' Walking the XML values rather than the query rows keeps the configured order for listed
        ' types. For example, an XML order of C, A against query types A, B, C yields C, A.
        If xmlFBFXName.Count > 0 Then
            For Each item As String In xmlFBFXName.Values
                If TemReusltType.ContainsKey(item) Then
                    hasFBDicKey.Add(item)
                End If
            Next
        End If
        ' Types the XML does not list are gathered separately, so in the example above B lands
        ' here. The key lookup works because GetXmlFBFXNameIndex stores each name as both key and
        ' value.
        For Each item As String In TemReusltType.Keys
            If Not xmlFBFXName.ContainsKey(item) Then
                dicNoXmlFbName.Add(item)
            End If
        Next
        ' Sorting happens before the measures entry is appended, so that entry sits after the
        ' sorted unlisted types.
        dicNoXmlFbName.Sort()
        '增加措施部分的Sql2016
        sqlText = SetLanguageByXML.strFBFXDetailCSBJForAutoDorletor
        g_db.SqlParameters.Clear()
        ' This second query reuses res. Any row at all adds the measures result name, but a name
        ' already present from the first query is not added twice.
        If g_db.QueryInterfacePara(sqlText, res, SetLanguageByXML.strFDFXAutoDORLETOR_AutoQdkClass) Then
            If res.Tables.Count > 0 AndAlso res.Tables(0).Rows.Count > 0 Then
                If Not TemReusltType.ContainsKey(SetLanguageByXML.CsfxResultName) Then
                    TemReusltType.Add(SetLanguageByXML.CsfxResultName, SetLanguageByXML.CsfxResultName)
                    dicNoXmlFbName.Add(SetLanguageByXML.CsfxResultName)
                End If
            End If
        End If

        ' Children are added listed types first in XML order, then the sorted unlisted types, then
        ' the measures entry.
        If hasFBDicKey.Count > 0 Then
            For Each item As String In hasFBDicKey
                CurrentNode = Root.Nodes.Add(item)
                CurrentNode.Tag = TemReusltType(item)
            Next
        End If
        If dicNoXmlFbName.Count > 0 Then
            For Each item As String In dicNoXmlFbName
                CurrentNode = Root.Nodes.Add(item)
                CurrentNode.Tag = TemReusltType(item)
            Next
        End If

        Root.ExpandAll()
        res.Dispose()
        res = Nothing
    End Sub

    ''' <summary>
    ''' Only elements with the report-type tag whose file-type attribute equals fileType are read.
    ''' Each of their child elements supplies its value of that same attribute as both key and
    ''' value, and the first occurrence wins.
    ''' </summary>
    Private Function GetXmlFBFXNameIndex(ByVal fileType As String) As Dictionary(Of String, String)
        Dim dicFBFXIndex As New Dictionary(Of String, String)
        Dim xmlDoc As New XmlDocument
        Dim xmlPath As String = SysPath & SetLanguageByXML.strFDFXAutoDORLETOR_xmlPath
        ' Any exception here is swallowed and the entries gathered so far are returned. A load
        ' failure therefore gives an empty dictionary, and BindFBName_Auto then treats every type
        ' as unlisted.
        Try
            Dim XmlLib As New ProjectXmlAndImge.docConfigLib
            xmlDoc = XmlLib.loadXml(xmlPath) '读取xml文件
            Dim xmlNodes As XmlNodeList
            xmlNodes = xmlDoc.GetElementsByTagName(SetLanguageByXML.strFDFXAutoDORLETOR_ReportType)
            For Each xe As XmlElement In xmlNodes
                If xe.GetAttribute(SetLanguageByXML.strFDFXAutoDORLETOR_fileTypeName) = fileType Then
                    For Each item As XmlElement In xe.ChildNodes
                        If dicFBFXIndex.ContainsKey(item.GetAttribute(SetLanguageByXML.strFDFXAutoDORLETOR_fileTypeName)) Then
                            Continue For
                        Else
                            dicFBFXIndex.Add(item.GetAttribute(SetLanguageByXML.strFDFXAutoDORLETOR_fileTypeName), item.GetAttribute(SetLanguageByXML.strFDFXAutoDORLETOR_fileTypeName))
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
        Return dicFBFXIndex
    End Function


    Private Sub btnExportExcel_auto_Click(sender As Object, e As EventArgs) Handles btnExportExcel_auto.Click
        Dim document As New Printing.PrintDocument
        Dim pages As Integer
        ' Tab 0 exports FloorTreeList and tab 1 exports tlCSQD_auto; any other tab does nothing.
        If Me.tabControlFBFXQD_auto.SelectedIndex = 0 Then
            pages = 5
            Dim fbfxData As New ReportCommonLib.ZdyhzReport()
            ' ExpExcel runs only when Init returns True; the PrintDocument and the page count of 5
            ' are passed only because Init takes them.
            If fbfxData.Init(Me.FloorTreeList, document, pages, m_FbNamePrintText, Me.FloorTreeList.Columns, False, True, -1, ReportBaseClass.ReportMode.DORLETOR, True, Nothing) Then
                fbfxData.ExpExcel(sender, e)
            End If
        ElseIf Me.tabControlFBFXQD_auto.SelectedIndex = 1 Then
            pages = 5
            Dim fbfxData As New ReportCommonLib.ZdyhzReport()
            If fbfxData.Init(Me.tlCSQD_auto, document, pages, m_FbNamePrintText, Me.tlCSQD_auto.Columns, False, True, -1, ReportBaseClass.ReportMode.DORLETOR, True, Nothing) Then
                fbfxData.ExpExcel(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' One off-screen TreeList is reused for every checked type: it is cleared, refilled and handed
    ''' to the batch tool for each type, and Save runs once after the loop.
    ''' </summary>
    Private Sub btnMultExport_Click(sender As Object, e As EventArgs) Handles btnMultExport.Click

        Dim frm As New BatchExportForm()
        frm.AddExportType(frm.tlType)

        Dim document As New Printing.PrintDocument
        Dim pages As Integer = 5
        If frm.ShowDialog() = DialogResult.OK Then
            If Not frm.tlType Is Nothing AndAlso frm.tlType.Nodes.Count > 0 Then
                Dim lv As System.Windows.Forms.TreeListView = Nothing
                Dim batchExportTool As New ReportCommonLib.BatchExport()
                Dim xmlFolder As String = ""
                ' If the export tool fails to initialise, nothing is exported.
                If Not batchExportTool.Init() Then
                    Exit Sub
                End If
                Dim tl As New DevExpress.XtraTreeList.TreeList()
                '添加静态列
                For i = 0 To lisStaticColumn.Count - 1
                    tl.Columns.AddField(lisStaticColumn(i))
                Next
                '添加动态列
                For i = 0 To lisCharacter.Count - 1
                    tl.Columns.AddField(lisCharacter(i))
                Next
                For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In frm.tlType.Nodes
                    If Not node.Checked Then
                        Continue For
                    End If
                    tl.Nodes.Clear()
                    ' The first-column text of the checked node picks the collection: one caption
                    ' loads autoQdkResultCol, the other loads autoCsqdResultcol. The same caption
                    ' also names the export folder.
                    Select Case node.GetDisplayText(0)
                        Case SetLanguageByXML.LTRFFxzbxmLsitTxt
                            xmlFolder = SetLanguageByXML.LTRFFxzbxmLsitTxt
                            Me.LoadOtherData(autoQdkResultCol, node, tl)
                        Case SetLanguageByXML.LTRCsxmLsitTxt
                            xmlFolder = SetLanguageByXML.LTRCsxmLsitTxt
                            LoadOtherData(autoCsqdResultcol, node, tl)
                    End Select
                    ' A caption that matches neither case still reaches this export, with the
                    ' previous folder name and an emptied list.
                    batchExportTool.ExpAutoColumnReportExcel(tl, xmlFolder, Me.FloorTreeList.Columns, False, Nothing)

                Next
                batchExportTool.Save(False)
            End If
        End If
    End Sub

    Private Sub btnReportPreview_Click(sender As Object, e As EventArgs) Handles btnReportPreview_auto.Click
        DORLETOR_ReportSelect_auto(True)
    End Sub

    Private Sub btnShowSetting_auto_Click(sender As Object, e As EventArgs) Handles btnShowSetting_auto.Click
        Dim frm As DisplayControlFrm = DisplayControlFrm.InitForm()
        ' Only a Yes result reloads; InitData runs before RepaintData.
        If frm.ShowDialog() = DialogResult.Yes Then
            Me.InitData()
            Me.RepaintData()
        End If
    End Sub

    ''' <summary>
    ''' 造价提取规则按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnApplyRule_auto_Click(sender As Object, e As EventArgs) Handles btnApplyRule_auto.Click
        ' Rules are applied with the current characteristic list and the two unmatched
        ' dictionaries before any data is reloaded.
        Dim Project_Character As List(Of String) = lisCharacter
        Dim autoDEQD As New ReportCommonLib.TJ.AutoQDDEApplication()
        autoDEQD.ApplyQDByZdyResult(Project_Character, m_dicUnMatchedQD, m_dicUnMatchedDE, ReportCommonLib.TJ.AutoMode.DORLETOR)

        Dim data As New ReportCommonLib.GetDataClass
        ' All twelve collections are emptied before the fetch. If the fetch reports failure, the
        ' method returns with them empty, and the tree and lists are not rebuilt.
        ClearDataCollection()
        If Not data.GetDataResluts_AutoQDDE(Me.mode, Me.m_dicNotShowResultClassname,
                                            Me.autoQdkResultCol, Me.autoDekResultCol, Me.autoCsqdResultcol, Me.autoCsdeResultCol,
                                            autoSgqdkResultCol, autoSgDekResultCol, autoSgCsqdResultcol, autoSgCsdeResultCol,
                                            autoUnionqdkResultCol, autoUnionDekResultCol, autoUnionCsqdResultcol, autoUnionCsdeResultCol) Then Exit Sub
        '获取数据之后更新树
        Call BindFBName_Auto(Me.m_dicNotShowResultType, s_isShowZero, Me.tvFBName_auto)
        Me.RepaintData()
    End Sub

    ''' <summary>
    ''' Empties the four collection kinds for each of the auto, Sg and Union sets, in the same order
    ''' GetDataResluts_AutoQDDE receives them.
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

    Private Sub btnExpand_auto_Click(sender As Object, e As EventArgs) Handles btnExpand_auto.Click
        If Me.tvFBName_auto.Nodes.Count > 0 Then
            Me.tvFBName_auto.ExpandAll()
        End If
    End Sub

    Private Sub btnCollapse_auto_Click(sender As Object, e As EventArgs) Handles btnCollapse_auto.Click
        If Me.tvFBName_auto.Nodes.Count > 0 Then
            Me.tvFBName_auto.CollapseAll()
        End If
    End Sub

    ''' <summary>
    ''' Fills tl for batch export from colData alone. The two slots that LoadGCLQDDE_auto fills with
    ''' the Sg and Union sets get new empty collections here. The names always come from the tree's
    ''' root, not from the user's selection.
    ''' </summary>
    Private Sub LoadOtherData(colData As Collection, node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef tl As DevExpress.XtraTreeList.TreeList)
        Dim fbName() As String = Nothing
        Dim lisColumn As New List(Of String)
        lisColumn.AddRange(lisStaticColumn)
        lisColumn.AddRange(lisCharacter)

        Dim tvSelectedNode As TreeNode = tvFBName_auto.Nodes(0)
        If tvSelectedNode Is Nothing Then Exit Sub
        ' A root with no children passes only its own text as the single name; otherwise
        ' AddClassName fills fbName from the subtree.
        If tvSelectedNode.Nodes.Count = 0 Then
            ReDim fbName(0)
            fbName(0) = tvSelectedNode.Text
        Else
            Call AddClassName(tvSelectedNode, fbName)
        End If

        Dim progressClass As New ReportCommonLib.LoadingProgressClass
        ' EndProgress sits in Finally, so the progress display closes even if loading throws.
        Try
            progressClass.StartProgress(SetLanguageByXML.strLoadDataLoadList)
            Dim FbQdView As New ReportCommonLib.FbQdView()
            FbQdView.init(tl,
                          colData, New Collection, New Collection)
            FbQdView.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
            FbQdView.AddAutoColumnDORLETORTree(fbName, s_isShowCharacter, False, True, s_isUnitTransform, True, SetLanguageByXML.strOtherQdList, False, True, s_isShowZero, m_dicCharacter, lisColumn)
            ' After the fill, every column is forced visible, whatever visibility the tree builder
            ' left.
            For i = 0 To tl.Columns.Count - 1
                tl.Columns(i).Visible = True
            Next
        Finally
            progressClass.EndProgress()
        End Try
    End Sub

    ''' <summary>
    ''' 设置节点颜色
    ''' </summary>
    ''' <param name="tvSelectedNode"></param>
    ''' <remarks></remarks>
    Private Sub LoadGCLQDDE_auto(tvSelectedNode As TreeNode, tv As TreeView)
        ' Highlights the clicked type and loads its bills into the list of the active tab. On a
        ' tab other than 0 or 1, only the highlight changes.
        Dim lisColumn As New List(Of String)
        lisColumn.AddRange(lisStaticColumn)
        lisColumn.AddRange(lisCharacter)

        '绘制时选中节点的颜色变为天蓝色
        For i = 0 To tv.Nodes.Count - 1
            Dim root As TreeNode = tv.Nodes(i)
            root.BackColor = Color.White
            If root.Nodes.Count <> 0 Then
                SetColor(root)
            End If
        Next
        Dim fbName() As String = Nothing
        Dim tvNode As TreeNode = tvSelectedNode
        tvNode.BackColor = Color.SkyBlue
        If tvNode.Nodes.Count = 0 Then '没有子集的时候
            ReDim fbName(0)
            fbName(0) = tvNode.Text
        Else
            Call AddClassName(tvNode, fbName)
        End If

        ' The flag is cleared just before it is tested, so this guard never stops the load; each
        ' call reloads and leaves the flag True.
        DORLETOR_FBQDIsLoad = False
        If Me.tabControlFBFXQD_auto.SelectedIndex = 0 Then

            If DORLETOR_FBQDIsLoad Then
                Exit Sub
            Else
                DORLETOR_FBQDIsLoad = True
            End If

            Dim progressClass As New ReportCommonLib.LoadingProgressClass
            Try
                progressClass.StartProgress(SetLanguageByXML.strLoadDataLoadList)
                Dim FbQdView As New ReportCommonLib.FbQdView()
                ' The lookup is set before init: the sub-item dictionary here, the measure
                ' dictionary in the tab 1 branch.
                FbQdView.m_dicDataResultKeyIsFBNameAndXmbh = Me.m_dicFbfxmxDataResultKeyIsFBNameAndXmbh
                FbQdView.init(Me.FloorTreeList,
                              autoQdkResultCol, autoSgqdkResultCol, autoUnionqdkResultCol)
                FbQdView.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
                FbQdView.AddAutoColumnDORLETORTree(fbName, s_isShowCharacter, False, True, s_isUnitTransform, True, SetLanguageByXML.strOtherQdList, False, True, s_isShowZero, m_dicCharacter, lisColumn)
            Finally
                progressClass.EndProgress()
            End Try
            ' Level 1 expands each top-level row and collapses their children, giving a two-level
            ' view.
            Me.ExpandNodesByLevel(1, Me.FloorTreeList)
            ShowInfoInStatus(Me.FloorTreeList, 1, 4, 5, Me.tlstatusFBFXQD_auto)
            Me.FloorTreeList.Focus()
        Else

            ' As with the tab 0 flag, clearing it here means every call reloads.
            DORLETOR_CSQDIsload = False
            If Me.tabControlFBFXQD_auto.SelectedIndex = 1 Then

                If DORLETOR_CSQDIsload Then
                    Exit Sub
                Else
                    DORLETOR_CSQDIsload = True
                End If

                Dim progressClass As New ReportCommonLib.LoadingProgressClass
                Try
                    progressClass.StartProgress(SetLanguageByXML.strLoadDataLoadList)
                    Dim FbQdView As New ReportCommonLib.FbQdView()
                    FbQdView.m_dicDataResultKeyIsFBNameAndXmbh = Me.m_dicCsmxDataResultKeyIsFBNameAndXmbh
                    FbQdView.init(Me.tlCSQD_auto,
                                  autoCsqdResultcol, autoSgCsqdResultcol, autoUnionCsqdResultcol)
                    FbQdView.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
                    ' Unlike tab 0, the fourth argument here follows s_isAfterArrangement instead
                    ' of being fixed at True.
                    FbQdView.AddAutoColumnDORLETORTree(fbName, s_isShowCharacter, False, s_isAfterArrangement, s_isUnitTransform, True, SetLanguageByXML.strOtherQdList, False, True, s_isShowZero, m_dicCharacter, lisColumn)
                Finally
                    progressClass.EndProgress()
                End Try

                Me.ExpandNodesByLevel(1, Me.tlCSQD_auto)
                ShowInfoInStatus(Me.tlCSQD_auto, 1, 4, 5, Me.tlstatusCSQD_auto)
                Me.tlCSQD_auto.Focus()
            End If

        End If
    End Sub

    Private Sub btnExpandAll_auto_Click(sender As Object, e As EventArgs) Handles btnExpandAll_auto.Click
        If Me.tabControlFBFXQD_auto.SelectedIndex = 0 Then
            Me.FloorTreeList.ExpandAll()
        ElseIf Me.tabControlFBFXQD_auto.SelectedIndex = 1 Then
            Me.tlCSQD_auto.ExpandAll()
        End If
    End Sub

    Private Sub btnColapseAll_auto_Click(sender As Object, e As EventArgs) Handles btnColapseAll_auto.Click
        If Me.tabControlFBFXQD_auto.SelectedIndex = 0 Then
            Me.FloorTreeList.CollapseAll()
        ElseIf Me.tabControlFBFXQD_auto.SelectedIndex = 1 Then
            Me.tlCSQD_auto.CollapseAll()
        End If
    End Sub
    ''' <summary>
    ''' The load uses e.Node directly. SelectedNode is set afterwards, so a later tab change can
    ''' reload the same type.
    ''' </summary>
    Private Sub tvFBName_auto_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvFBName_auto.NodeMouseClick

        LoadGCLQDDE_auto(e.Node, tvFBName_auto)
        '设置选中节点
        tvFBName_auto.SelectedNode = e.Node
    End Sub

#End Region

#Region "造价规则"

    Private Sub btnSetRule_auto_Click(sender As Object, e As EventArgs) Handles btnSetRule_auto.Click
        ' A new window is created on each click but shown only while m_isRuleFrmShow is False; the
        ' closing handler is attached either way.
        Dim frm = New CommonLib.ZdytemplateFrm()
        '复位窗口按钮状态
        If m_isRuleFrmShow = False Then
            ' The window's owner is resolved from the Autodesk application window handle.
            Dim la As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
            frm.g_db = g_db
            frm.Show(Control.FromHandle(la))
            m_isRuleFrmShow = True
        End If
        AddHandler frm.FormClosing, AddressOf OnRuleFormClosing
    End Sub


    ''' <summary>
    ''' 复位按钮状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetRuleFormState()
        ' Clearing the flag lets the next click show a new rule window.
        m_isRuleFrmShow = False
    End Sub

#End Region

    ''' <summary>
    ''' Switching tabs reloads the current type into the newly shown list. With no selection, the
    ''' root is selected and loaded.
    ''' </summary>
    Private Sub tabControlFBFXQD_auto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabControlFBFXQD_auto.SelectedIndexChanged
        If Not Me.tvFBName_auto Is Nothing AndAlso Me.tvFBName_auto.Nodes.Count > 0 Then
            If Not Me.tvFBName_auto.SelectedNode Is Nothing Then
                Call LoadGCLQDDE_auto(Me.tvFBName_auto.SelectedNode, Me.tvFBName_auto)
            Else
                Me.tvFBName_auto.SelectedNode = Me.tvFBName_auto.Nodes(0)
                Call LoadGCLQDDE_auto(Me.tvFBName_auto.Nodes(0), Me.tvFBName_auto)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reruns the rule matching, then passes the unmatched bills, hidden types and characteristics
    ''' to a check window that is shown only while m_isCheckFrmShow is False.
    ''' </summary>
    Private Sub btnCheck_auto_Click(sender As Object, e As EventArgs) Handles btnCheck_auto.Click
        Dim Project_Character As List(Of String) = lisCharacter
        Dim autoDEQD As New ReportCommonLib.TJ.AutoQDDEApplication()
        autoDEQD.ApplyQDByZdyResult(Project_Character, m_dicUnMatchedQD, m_dicUnMatchedDE, ReportCommonLib.TJ.AutoMode.DORLETOR)
        Dim frm = New ReportCheckFrm
        frm.m_dicUnMatchedQD = m_dicUnMatchedQD
        frm.m_dicNotShowResultType = m_dicNotShowResultType
        frm.isSWReport = True
        frm.lisCharater = lisCharacter
        If m_isCheckFrmShow = False Then
            Dim la As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
            frm.Show(Control.FromHandle(la))
            m_isCheckFrmShow = True
        End If
        ' The handler takes no parameters, which VB's relaxed delegate conversion allows; closing
        ' the window clears the flag so the next click can show a new one.
        AddHandler frm.FormClosing, AddressOf ResetCheckFormState
    End Sub


    ''' <summary>
    ''' 复位按钮状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetCheckFormState()
        m_isCheckFrmShow = False
    End Sub

End Class
