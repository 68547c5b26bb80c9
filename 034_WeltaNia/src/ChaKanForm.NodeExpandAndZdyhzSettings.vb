' Provides the "expand" and "collapse" buttons for the form's many tree lists, and the event
' handlers for the user-defined summary table. The two button handlers read the outer tab's name,
' and where needed an inner tab's index, to pick the one visible TreeList, then run a recursive
' walk inside BeginUpdate/EndUpdate. The summary-table handlers pass the current type node and the
' shared m_dicCharacter and m_dicCountItem dictionaries to settings, filter and order dialogs, and
' rebuild the view with InitData and RepaintData whenever a setting changes. Filter events set
' m_isSelectedFilterCondition, and the next cell draw uses that flag to refresh the status bar
' once.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors

Imports ReportCommonLib

Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

#Region "当前类用到的一些私有变量"
#End Region

#Region "节点展开与折叠"

    ''' <summary>
    ''' Only the tree on the visible page is expanded: the outer tab name picks the page, and the
    ''' inner tab's index picks the tree. For inner indexes with no matching branch nothing happens,
    ''' except on "qddegcl", where any index above 2 falls to the last tree. BeginUpdate/EndUpdate
    ''' wrap each walk so the tree redraws once instead of once for every node whose state changes.
    ''' </summary>
    Private Sub btnNodeExpand_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnNodeExpand.Click
        If TabZong.SelectedTab.Name = "qddegj" Then
            tlQddemx.BeginUpdate()
            TreeListNodeExpand(tlQddemx)
            tlQddemx.EndUpdate()
        End If
        If TabZong.SelectedTab.Name = "qddefbfx" Then
            If TabFbFormula.SelectedIndex = 0 Then '分部分项清单
                tlFbfxqd.BeginUpdate()
                TreeListNodeExpand(tlFbfxqd)
                tlFbfxqd.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 1 Then
                TreeFbDeFormual.BeginUpdate()
                TreeListNodeExpand(TreeFbDeFormual)
                TreeFbDeFormual.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 2 Then
                TreeDEJJ.BeginUpdate()
                TreeListNodeExpand(TreeDEJJ)
                TreeDEJJ.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 3 Then
                tlCsqd.BeginUpdate()
                TreeListNodeExpand(tlCsqd)
                tlCsqd.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 4 Then
                TreeCSqdde.BeginUpdate()
                TreeListNodeExpand(TreeCSqdde)
                TreeCSqdde.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 5 Then
                TreeCSJJ.BeginUpdate()
                TreeListNodeExpand(TreeCSJJ)
                TreeCSJJ.EndUpdate()
            End If
        End If

        If TabZong.SelectedTab.Name = "qddecsqd" Then
            If TabControCuos.SelectedIndex = 0 Then '措施清单
                tlCsqd1.BeginUpdate()
                TreeListNodeExpand(tlCsqd1)
                tlCsqd1.EndUpdate()
            ElseIf TabControCuos.SelectedIndex = 1 Then '措施定额
                TreeCSqdde1.BeginUpdate()
                TreeListNodeExpand(TreeCSqdde1)
                TreeCSqdde1.EndUpdate()
            ElseIf TabControCuos.SelectedIndex = 2 Then '措施设备
                TreeCSJJ1.BeginUpdate()
                TreeListNodeExpand(TreeCSJJ1)
                TreeCSJJ1.EndUpdate()
            End If
        End If

        If TabZong.SelectedTab.Name = "qddegcl" Then
            If TabDORLETOR.SelectedIndex = 0 Then '工程量清单
                tlGclqd.BeginUpdate()
                TreeListNodeExpand(tlGclqd)
                tlGclqd.EndUpdate()
            ElseIf TabDORLETOR.SelectedIndex = 1 Then '工程量定额
                TreeQdDeResult.BeginUpdate()
                TreeListNodeExpand(TreeQdDeResult)
                TreeQdDeResult.EndUpdate()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then '措施清单
                TreeCSQdResult.BeginUpdate()
                TreeListNodeExpand(TreeCSQdResult)
                TreeCSQdResult.EndUpdate()
            Else
                TreeCSQdDeResults.BeginUpdate()
                TreeListNodeExpand(TreeCSQdDeResults)
                TreeCSQdDeResults.EndUpdate()
            End If
        End If

        If TabZong.SelectedTab.Name = "qddezshz" Then
            tlZshz.BeginUpdate()
            TreeListNodeExpand(tlZshz)
            tlZshz.EndUpdate()
        End If

        If TabZong.SelectedTab.Name = "qddemcdhz" Then
            tlMcdhz.BeginUpdate()
            TreeListNodeExpand(tlMcdhz)
            tlMcdhz.EndUpdate()
        End If

        If TabZong.SelectedTab.Name = "swlgj" Then
            tlSwlmx.BeginUpdate()
            TreeListNodeExpand(tlSwlmx)
            tlSwlmx.EndUpdate()
        End If

        If TabZong.SelectedTab.Name = "swlgcl" Then
            tlSwlhz.BeginUpdate()
            TreeListNodeExpand(tlSwlhz)
            tlSwlhz.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Works one level at a time. Each collapsed root is opened and not descended into, and only
    ''' roots that are already open have their children passed on. So the first click opens the
    ''' roots, and the next click opens their children. An empty tree returns at once.
    ''' </summary>
    Private Sub TreeListNodeExpand(ByVal treeListItem As TreeList)
        If treeListItem.Nodes.Count = 0 Then Exit Sub
        For i As Integer = 0 To treeListItem.Nodes.Count - 1
            If Not treeListItem.Nodes(i).Expanded Then
                treeListItem.Nodes(i).Expanded = True
            Else
                TreeIsNodeExpand(treeListItem.Nodes(i))
            End If
        Next
    End Sub
    '遍历节点进行展开
    Private Sub TreeIsNodeExpand(ByVal item As TreeListNode)
        ' Opens collapsed children of an open node. Children that are already open are handed to
        ' TreeIsExpand, which applies the next step further down.
        If item.Nodes.Count = 0 Then Exit Sub
        For j As Integer = 0 To item.Nodes.Count - 1
            If Not item.Nodes(j).Expanded Then
                item.Nodes(j).Expanded = True
            Else
                TreeIsExpand(item.Nodes(j))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same page and tab selection as the expand handler, so both buttons always act on
    ''' the same tree.
    ''' </summary>
    Private Sub btnNodeCollapse_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnNodeCollapse.Click


        If TabZong.SelectedTab.Name = "qddegj" Then
            tlQddemx.BeginUpdate()
            TreeisCollApse(tlQddemx)
            tlQddemx.EndUpdate()
        End If
        If TabZong.SelectedTab.Name = "qddefbfx" Then
            If TabFbFormula.SelectedIndex = 0 Then '分部分项清单
                tlFbfxqd.BeginUpdate()
                TreeisCollApse(tlFbfxqd)
                tlFbfxqd.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 1 Then
                TreeFbDeFormual.BeginUpdate()
                TreeisCollApse(TreeFbDeFormual)
                TreeFbDeFormual.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 2 Then
                TreeDEJJ.BeginUpdate()
                TreeisCollApse(TreeDEJJ)
                TreeDEJJ.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 3 Then
                tlCsqd.BeginUpdate()
                TreeisCollApse(tlCsqd)
                tlCsqd.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 4 Then
                TreeCSqdde.BeginUpdate()
                TreeisCollApse(TreeCSqdde)
                TreeCSqdde.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 5 Then
                TreeCSJJ.BeginUpdate()
                TreeisCollApse(TreeCSJJ)
                TreeCSJJ.EndUpdate()
            End If
        End If

        If TabZong.SelectedTab.Name = "qddecsqd" Then
            If TabControCuos.SelectedIndex = 0 Then '措施清单
                tlCsqd1.BeginUpdate()
                TreeisCollApse(tlCsqd1)
                tlCsqd1.EndUpdate()
            ElseIf TabControCuos.SelectedIndex = 1 Then '措施定额
                TreeCSqdde1.BeginUpdate()
                TreeisCollApse(TreeCSqdde1)
                TreeCSqdde1.EndUpdate()
            ElseIf TabControCuos.SelectedIndex = 2 Then '措施设备
                TreeCSJJ1.BeginUpdate()
                TreeisCollApse(TreeCSJJ1)
                TreeCSJJ1.EndUpdate()
            End If
        End If

        If TabZong.SelectedTab.Name = "qddegcl" Then
            If TabDORLETOR.SelectedIndex = 0 Then '工程量清单
                tlGclqd.BeginUpdate()
                TreeisCollApse(tlGclqd)
                tlGclqd.EndUpdate()
            ElseIf TabDORLETOR.SelectedIndex = 1 Then '工程量定额
                TreeQdDeResult.BeginUpdate()
                TreeisCollApse(TreeQdDeResult)
                TreeQdDeResult.EndUpdate()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then '措施清单
                TreeCSQdResult.BeginUpdate()
                TreeisCollApse(TreeCSQdResult)
                TreeCSQdResult.EndUpdate()
            Else
                TreeCSQdDeResults.BeginUpdate()
                TreeisCollApse(TreeCSQdDeResults)
                TreeCSQdDeResults.EndUpdate()
            End If
        End If

        If TabZong.SelectedTab.Name = "qddezshz" Then
            tlZshz.BeginUpdate()
            TreeisCollApse(tlZshz)
            tlZshz.EndUpdate()
        End If

        If TabZong.SelectedTab.Name = "qddemcdhz" Then
            tlMcdhz.BeginUpdate()
            TreeisCollApse(tlMcdhz)
            tlMcdhz.EndUpdate()
        End If

        If TabZong.SelectedTab.Name = "swlgj" Then
            tlSwlmx.BeginUpdate()
            TreeisCollApse(tlSwlmx)
            tlSwlmx.EndUpdate()
        End If

        If TabZong.SelectedTab.Name = "swlgcl" Then
            tlSwlhz.BeginUpdate()
            TreeisCollApse(tlSwlhz)
            tlSwlhz.EndUpdate()
        End If
    End Sub

    '根据等级进行折叠操作
    Private Sub TreeisCollApse(ByVal data As TreeList)
        ' GetLevel gives a 1-based level for the tree, and it is converted to the 0-based
        ' TreeListNode.Level. For example, a result of 2 gives k = 1, so the children of the roots
        ' are folded and the roots stay open. A result of 0 means there is nothing to fold.
        If data.Nodes.Count = 0 Then Exit Sub
        Dim level As Integer = 0       '获取树的层级,根据不同的树进行获取

        level = GetLevel(data)
        If level = 0 Then Exit Sub
        Dim k As Integer = level - 1
        If k < 0 Then Exit Sub
        For Each node As TreeListNode In data.Nodes  '遍历所有根节点
            ' Only nodes that have children are folded. Nodes at any other depth are searched with
            ' IsCollapse, so the fold reaches every branch.
            If node.Level = k Then          '判断根节点的层级是否是选择的折叠层级
                '是则进行折叠操作
                If node.Nodes.Count > 0 Then  '一级节点下存在其他节点或者父节点,则进行折叠
                    If node.Expanded Then   '该节点是否已经折叠,如果是展开状态则折叠
                        node.Expanded = False
                    Else                  ' 该节点是折叠状态
                    End If
                End If
            Else
                IsCollapse(node, k) '根节点不是选择的折叠等级,则遍历其子节点
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recursive helper for TreeisCollApse. It folds each open node that has children and sits
    ''' exactly at the given level, and recurses into every child at any other level. Leaves end the
    ''' recursion.
    ''' </summary>
    Private Sub IsCollapse(ByVal node As TreeListNode, ByVal level As Integer)
        If node.Nodes.Count = 0 Then Exit Sub    '判断该节点是否为父节点,是则遍历下一级
        For Each node1 As TreeListNode In node.Nodes
            If node1.Level = level Then       '判断节点的层级是否是选择的折叠层级
                '是则进行折叠操作
                If node1.Nodes.Count > 0 Then  '一级节点下存在其他节点或者父节点,则进行折叠
                    If node1.Expanded Then   '该节点是否已经折叠,如果是展开状态则折叠
                        node1.Expanded = False
                    End If
                End If
            Else
                IsCollapse(node1, level) '根节点不是选择的折叠等级,则遍历其子节点
            End If
        Next
    End Sub


    ''' <summary>
    ''' 将所有的根节点下的指定层级节点展开
    ''' </summary>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef tl As TreeList)
        ' Opens roots shallower than the given level and hands their children to the node
        ' overload. At the first root at or past the level, that root is collapsed and the loop
        ' stops, so any roots after it are not visited.
        If tl Is Nothing OrElse tl.Nodes.Count = 0 Then
            Exit Sub
        End If

        For Each tln As TreeListNode In tl.Nodes
            If tln.Level < level Then
                tln.Expand()
            Else
                tln.Collapse()
                Exit For
            End If
            If tln.Nodes.Count > 0 Then
                For Each subNode As TreeListNode In tln.Nodes
                    ExpandNodesByLevel(level, subNode)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the node and recurses while its depth is below the given level. The first node at or
    ''' past that depth is collapsed, and nothing below it is visited. For example, with a level of
    ''' 2, nodes at depths 0 and 1 are opened and nodes at depth 2 are closed.
    ''' </summary>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef node As TreeListNode)
        If node Is Nothing Then
            Exit Sub
        End If

        If node.Level < level Then
            node.Expand()
        Else
            node.Collapse()
            Exit Sub
        End If

        If node.Nodes.Count > 0 Then
            For Each subNode As TreeListNode In node.Nodes
                ExpandNodesByLevel(level, subNode)
            Next
        End If

    End Sub
#End Region

#Region "用户自定义汇总表"
    ''' <summary>
    ''' 用户自定义树的节点单击事件
    ''' </summary>
    Private Sub tvZdyhzb_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvZdyhzb.NodeMouseClick
        '更新选中的节点
        Me.tvZdyhzb.SelectedNode = e.Node
        '通过当前选中的节点，去数据库中读取需要的类型的数据内容，并进行绑定
        zdyhzbView.BindZdyhzbData(e.Node, m_isQDUserdefinedRule, tvZdyhzb, False, "", m_dicCharacter, m_dicCountItem, CalculationMode.chakan, True, GetZdyDataTable(), tlZdyhzb)
        '更新最下面条状中各类型汇总个数的情况
        ShowInfoInUserdefineStatus(tlZdyhzb, tlStatusZdyhzb)

        '用户自定义汇总表中更新当前的汇总类型的一些属性值
        zdyhzbView.UpdateZdyhzbStatusData(tvZdyhzb, m_dicCharacter, m_dicCountItem, tlZdyhzb, tlStatusZdyhzb)
    End Sub
    ''' <summary>
    ''' 显示用户自定义汇总表的汇总模式
    ''' </summary>
    Private Sub ShowZdyhzMode()
        Dim zdyhzMode As Integer
    End Sub
    ''' <summary>
    ''' 设置用户自定义汇总表中的汇总表的模式
    ''' </summary>
    Private Sub SetZdyhzMode(zdyhzMode As Integer)
        ' The settings form is used only for its methods and is never displayed. The new total
        ' mode is written through it, and the character data is reloaded into m_dicCharacter.
        ' Callers then run InitData and RepaintData so the table reflects the change.
        Dim userdefindSettingFrm As New UserDefineReportSettingFrm
        userdefindSettingFrm.ModifyTotalMode(zdyhzMode)
        userdefindSettingFrm.LoadCharacterData(True, m_dicCharacter)

    End Sub
    ''' <summary>
    ''' 根据合并同类项的选择情况，进行汇总
    ''' </summary>
    Private Function GetEnumerationMode(dicCharacter As Dictionary(Of String, ArrayList)) As Integer
        ' The result defaults to 1 when there is no character data. Otherwise only the isUnion
        ' value of the first ReportCharacter in the first dictionary entry is read.
        Dim enumerationMode As Integer = 1
        If dicCharacter Is Nothing OrElse dicCharacter.Count = 0 Then
            Return enumerationMode
        End If
        Dim reportCharacterList = dicCharacter.Values(0)
        Dim reportCharacter = CType(reportCharacterList.Item(0), ReportCommonLib.ReportCharacter)
        enumerationMode = reportCharacter.isUnion

        Return enumerationMode
    End Function
    Private Sub ShowZdyhzEnumeration()
        Dim unionMode As Integer = GetEnumerationMode(m_dicCharacter)
        ' The checkbox is ticked for any mode other than 1, so an isUnion of 0 shows it checked.
        ' Changing Checked here raises chkEnumerationMode_CheckedChanged, which rebuilds the
        ' table.
        Me.chkEnumerationMode.Checked = IIf(unionMode = 1, False, True)
    End Sub
    ''' <summary>
    ''' 设置汇总表中类型的枚举项的值
    ''' </summary>
    Private Sub SetZdyhzEnumeration(unionMode As Integer)
        ' Same pattern as SetZdyhzMode, but it writes the union mode instead of the total mode.
        Dim userdefindSettingFrm As New UserDefineReportSettingFrm
        userdefindSettingFrm.ModifyUnionMode(unionMode)
        userdefindSettingFrm.LoadCharacterData(True, m_dicCharacter)

    End Sub

    Private Sub btnUserdefineSetting_Click(sender As Object, e As EventArgs) Handles btnUserdefineSetting.Click
        ' The dialog gets a freshly built type tree rather than tvZdyhzb itself. It is loaded with
        ' the same rule flag and hidden-type list.
        Dim typeTreeNew As New System.Windows.Forms.TreeView
        ZdyhzbGjTree_load(m_isQDUserdefinedRule, m_dicNotShowReusltType, typeTreeNew)
        Dim userdefindSettingFrm As New UserDefineReportSettingFrm
        userdefindSettingFrm.m_tvType = typeTreeNew
        '默认以首先选择的结点为主的
        If Not Me.tvZdyhzb.SelectedNode Is Nothing Then
            ' The current type is passed as "parent|child". When a root is selected, its first
            ' child stands in for it; Nodes(0).Parent is the root itself, so the root's text
            ' becomes the first part.
            If Me.tvZdyhzb.SelectedNode.Level = 0 Then
                userdefindSettingFrm.m_curTypename = String.Format("{0}|{1}", Me.tvZdyhzb.SelectedNode.Nodes(0).Parent.Text, Me.tvZdyhzb.SelectedNode.Nodes(0).Text)
            Else
                userdefindSettingFrm.m_curTypename = String.Format("{0}|{1}", Me.tvZdyhzb.SelectedNode.Parent.Text, Me.tvZdyhzb.SelectedNode.Text)
            End If
        End If
        userdefindSettingFrm.ShowDialog()
        '如果设置了，进行更新
        If userdefindSettingFrm.DialogResult = Windows.Forms.DialogResult.Yes Then
            m_dicCharacter = userdefindSettingFrm.m_dicCharacter
            m_dicCountItem = userdefindSettingFrm.m_dicCountItem
            InitData()
            RepaintData()
        End If
        userdefindSettingFrm.Dispose()
    End Sub

    Private Sub tlZdyhzb_CustomDrawNodeCell(sender As Object, e As CustomDrawNodeCellEventArgs) Handles tlZdyhzb.CustomDrawNodeCell
        ' Rows whose first column contains a total or subtotal marker are painted light gray.
        ' DBNull cells are skipped so that CStr does not fail.
        If Not IsDBNull(e.Node(0)) Then
            If CStr(e.Node(0)).Contains("总计") OrElse CStr(e.Node(0)).Contains("小计") Then
                '修改颜色为浅灰色，避免进度条的进度显示不正确
                CType(e, DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs).Appearance.BackColor = System.Drawing.Color.LightGray
            End If
        End If
        ' The filter events only set a flag. The status update is done here, during the first cell
        ' draw after the filter is applied, so it sees the filtered rows. Clearing the flag stops
        ' the update from repeating for every cell.
        If m_isSelectedFilterCondition Then
            '更新用户自定义汇总表的状态
            Me.zdyhzbView.UpdateZdyhzbStatusData(Me.tvZdyhzb, m_dicCharacter, m_dicCountItem, tlZdyhzb, tlStatusZdyhzb)
            m_isSelectedFilterCondition = False
        End If
    End Sub

    Private Sub rbtnZdyhzStyle1_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnZdyhzStyle1.CheckedChanged
        ' CheckedChanged fires on both the button being cleared and the button being set. The
        ' Checked test lets only the newly chosen style (mode 0, 1 or 2) rebuild the table, so
        ' each switch rebuilds it once.
        If Me.rbtnZdyhzStyle1.Checked Then
            SetZdyhzMode(0)
            InitData()
            RepaintData()
        End If
    End Sub

    Private Sub rbtnZdyhzStyle2_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnZdyhzStyle2.CheckedChanged
        If Me.rbtnZdyhzStyle2.Checked Then
            SetZdyhzMode(1)
            InitData()
            RepaintData()
        End If
    End Sub

    Private Sub rbtnZdyhzStyle3_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnZdyhzStyle3.CheckedChanged
        If Me.rbtnZdyhzStyle3.Checked Then
            SetZdyhzMode(2)
            InitData()
            RepaintData()
        End If
    End Sub

    Private Sub btnZdyhzFilter_Click(sender As Object, e As EventArgs) Handles btnZdyhzFilter.Click
        ' Filtering needs a level-1 node, meaning a type under its parent group. A root or no
        ' selection does nothing.
        If Me.tvZdyhzb.SelectedNode Is Nothing OrElse Me.tvZdyhzb.SelectedNode.Level <> 1 Then
            Return
        End If
        Dim filterFrm As New FilterFrm
        filterFrm.m_specName = Me.tvZdyhzb.SelectedNode.Parent.Text()
        filterFrm.m_curTypename = Me.tvZdyhzb.SelectedNode.Text()
        filterFrm.m_dicCharacter = m_dicCharacter
        filterFrm.m_dicCountItem = m_dicCountItem
        filterFrm.m_isQDRule = Me.m_isQDUserdefinedRule
        ' The filter dialog is given the list-rule data table or the quota-rule data table, chosen
        ' by m_isQDUserdefinedRule to match the rule the table is built with.
        If Me.m_isQDUserdefinedRule Then
            filterFrm.m_zdyData = Me.m_Zdy_Qd_DtData
        Else
            filterFrm.m_zdyData = Me.m_Zdy_De_DtData
        End If
        filterFrm.ShowDialog()
        If filterFrm.DialogResult = Windows.Forms.DialogResult.Yes Then
            InitData()
            RepaintData()
        End If
        filterFrm.Dispose()
    End Sub

    Private Sub btnZdyhzOrder_Click(sender As Object, e As EventArgs) Handles btnZdyhzOrder.Click
        ' Has the same level-1 requirement as the filter button. The order dialog needs only the
        ' character dictionary.
        If Me.tvZdyhzb.SelectedNode Is Nothing OrElse Me.tvZdyhzb.SelectedNode.Level <> 1 Then
            Return
        End If
        Dim orderFrm As New OrderFrm
        orderFrm.m_specName = Me.tvZdyhzb.SelectedNode.Parent.Text()
        orderFrm.m_curTypename = Me.tvZdyhzb.SelectedNode.Text()
        orderFrm.m_dicCharacter = m_dicCharacter
        orderFrm.ShowDialog()
        If orderFrm.DialogResult = Windows.Forms.DialogResult.Yes Then
            InitData()
            RepaintData()
        End If
        orderFrm.Dispose()
    End Sub

    Private Sub chkEnumerationMode_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnumerationMode.CheckedChanged
        ' A checked box maps to union mode 0 and an unchecked box to 1, which is the reverse of
        ' the mapping in ShowZdyhzEnumeration. The table is rebuilt either way.
        If chkEnumerationMode.Checked Then
            SetZdyhzEnumeration(0)
        Else
            SetZdyhzEnumeration(1)
        End If
        InitData()
        RepaintData()
    End Sub

    Private Sub llblTip_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblTip.LinkClicked
        ' Shows the style tip form modally, then disposes it.
        Dim deffrm As New DifferentStyleTipFrm
        deffrm.ShowDialog()
        deffrm.Dispose()
    End Sub

    ''' <summary>
    ''' Opening the Excel-style filter popup marks the status counts as stale.
    ''' tlZdyhzb_CustomDrawNodeCell refreshes them on the next draw.
    ''' </summary>
    Private Sub tlZdyhzb_FilterPopupExcelQueryFilterCriteria(sender As Object, e As FilterPopupExcelQueryFilterCriteriaEventArgs) Handles tlZdyhzb.FilterPopupExcelQueryFilterCriteria
        '筛选条件会自动触发执行该函数
        '这边假设一种情况：一旦发生筛选条件的设置，状态面板中的个数肯定会发生变化
        m_isSelectedFilterCondition = True
    End Sub

    ''' <summary>
    ''' A column change also marks the status counts as stale, using the same flag as the filter
    ''' popup.
    ''' </summary>
    Private Sub tlZdyhzb_ColumnChanged(sender As Object, e As ColumnChangedEventArgs) Handles tlZdyhzb.ColumnChanged
        '筛选条件会自动触发执行该函数
        '这边假设一种情况：一旦发生筛选条件的设置，状态面板中的个数肯定会发生变化
        m_isSelectedFilterCondition = True
    End Sub
#End Region

End Class
