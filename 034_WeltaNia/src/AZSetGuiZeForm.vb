' Provides a dialog where the user chooses, per spec name and component type, which result models
' stay checked, and hands the unchecked ones back to the calling result form. On load, a two-level
' tree of spec names and types is built from m_SpecShowReusltModelList. Selecting a type node
' fills tvCountItem with that pair's distinct component names, whose check boxes read and write
' each model's IsChecked. Two checked combo boxes drive those checks through lookup tables built
' from RuleData, while m_isLoad and m_isAuto stop handlers from acting during loading and during
' check changes made in code. The model list and RuleData must be set before the form loads, and
' s_resultFrm before OK is pressed; OK copies every unchecked model into s_resultFrm and refreshes
' it.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.VCollectionExtension
Imports DevExpress.XtraEditors.Controls
Imports System.Linq


Public Class AZSetGuiZeForm
    ''' <summary>
    ''' Spec name to preselect in the tree on load; when m_curTypename is also set, the matching
    ''' type node under it is selected instead.
    ''' </summary>
    Public m_specName As String
    ''' <summary>
    ''' Component type to preselect; it is only used together with a non-empty m_specName.
    ''' </summary>
    Public m_curTypename As String
    ''' <summary>
    ''' Form that receives the unchecked models on OK and is then told to reload and repaint.
    ''' </summary>
    Friend s_resultFrm As ChaKanForm
    ''' <summary>
    ''' Single shared instance handed out by InitForm and cleared again when the form closes.
    ''' </summary>
    Public Shared s_frm As AZSetGuiZeForm
    ''' <summary>
    ''' True until load has finished filling the combo boxes, so their EditValueChanged handlers do
    ''' nothing while items are being added.
    ''' </summary>
    Dim m_isLoad As Boolean = True
    ''' <summary>
    ''' Spec name -&gt; dictionary of "spec|type" -&gt; collection holding "spec|type" once per
    ''' rule; built by InitCategoryData and read by the category combo handler.
    ''' </summary>
    Dim m_colCategoryItem As New Collection
    ''' <summary>
    ''' Key "spec|typeRule" -&gt; dictionary with that same key -&gt; collection of the rules'
    ''' units; built by InitCountItemData.
    ''' </summary>
    Dim m_colUnitItem As New Collection
    ''' <summary>
    ''' Entries for checked categories, keyed by the inner dictionary key joined to each stored
    ''' string; for example, "A|B" &amp; "A|B" gives "A|BA|B".
    ''' </summary>
    Dim m_dicAllCategoryItem As New Dictionary(Of String, String)
    ''' <summary>
    ''' Same key scheme as m_dicAllCategoryItem, filled from the count-item combo, with the unit as
    ''' the value.
    ''' </summary>
    Dim m_dicAllUnitItem As New Dictionary(Of String, String)
    ''' <summary>
    ''' Set while handlers change tvCountItem checks in code, so tvCountItem_AfterCheck does not
    ''' copy those changes into the models.
    ''' </summary>
    Dim m_isAuto As Boolean = False
    ''' <summary>
    ''' Models shown in both trees; IsChecked is changed here in place and read back by OK.
    ''' </summary>
    Friend m_SpecShowReusltModelList As List(Of AzSpecShowReusltModel)
    ''' <summary>
    ''' RuleModelData items used to build the combo lookup tables; when this is empty, InitNode
    ''' leaves the class tree blank.
    ''' </summary>
    Friend RuleData As New Collection
    ''' <summary>
    ''' This form's own list of floor ranges, keyed by layerfrom.
    ''' </summary>
    Dim colFloorData As New Collection

    ''' <summary>
    ''' Copies each range into a new floorFromTo before adding it. Because layerfrom is the
    ''' Collection key, two ranges with the same start raise an error on Add.
    ''' </summary>
    Friend Sub SetColFloorData(floorDataColl As Collection)
        colFloorData.Clear()
        For Each newFloor As ReportCommonLib.floorFromTo In floorDataColl
            Dim fromTo As New ReportCommonLib.floorFromTo
            fromTo.layerfrom = newFloor.layerfrom
            fromTo.layerto = newFloor.layerto
            colFloorData.Add(fromTo, newFloor.layerfrom)
        Next
    End Sub


    ''' <summary>
    ''' Returns the shared instance, creating it when none exists; because FormClosed resets s_frm,
    ''' the next call after a close builds a fresh form.
    ''' </summary>
    Public Shared Function InitForm() As AZSetGuiZeForm
        If s_frm Is Nothing Then
            s_frm = New AZSetGuiZeForm
        End If
        Return s_frm
    End Function

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        ' The result form's unchecked list is rebuilt from scratch: only models left with
        ' IsChecked False are passed back, so earlier contents are discarded.
        s_resultFrm.m_UnSpecShowReusltModelList.Clear()

        For Each result In m_SpecShowReusltModelList.Where(Function(x) Not x.IsChecked)
            s_resultFrm.m_UnSpecShowReusltModelList.Add(result)
        Next

        DialogResult = DialogResult.Yes
        Me.Close()

        If Not s_resultFrm Is Nothing Then
            ' InitData and RepaintData run after the list above has been filled, so the result
            ' form rebuilds from the new unchecked set.
            s_resultFrm.InitData()
            s_resultFrm.RepaintData()
        End If
    End Sub

    Private Sub AddCheckedListBoxItem(chkBox As CheckedComboBoxEdit, ByRef col As Collection)
        col.Clear()
        For Each cb As CheckedListBoxItem In chkBox.Properties.Items
            If cb.CheckState = CheckState.Checked Then
                col.Add(cb.Value, cb.Value)
            End If
        Next
    End Sub


    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CalcComponent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' InitNode builds the class tree and selects a node, which also fills tvCountItem from the
        ' models' IsChecked values.
        InitNode()
        FloorFilterFrm.s_indexFlag = 2
        Dim chkListBoxFloor As New CheckedListBox
        InitFloor(chkListBoxFloor)

        InitCategory(chkCboxCategory)
        InitCategoryData(m_colCategoryItem)

        InitCountItem(chkCboxCountItem)
        InitCountItemData(m_colUnitItem)

        ' Cleared before the saved selections are restored, so any EditValueChanged raised by that
        ' restore is processed rather than skipped.
        m_isLoad = False

        ' Checks the combo items whose values appear in ChaKanForm's saved collections; items not
        ' found keep their state and are never unchecked here.
        SetCheckedBoxEditState(ChaKanForm.s_colCategory, chkCboxCategory)
        SetCheckedBoxEditState(ChaKanForm.s_colUnit, chkCboxCountItem)
    End Sub


    Private Sub SetCheckedBoxEditState(col As Collection, chkBox As CheckedComboBoxEdit)
        For Each cb As CheckedListBoxItem In chkBox.Properties.Items
            If col.Contains(cb.Value) Then
                cb.CheckState = CheckState.Checked
            End If
        Next
    End Sub
    '初始化TreeView
    Private Sub InitNode()
        tvClassname.Nodes.Clear()

        ' Without rules, no tree is built, no node is selected and tvCountItem is not filled.
        If RuleData.Count = 0 Then
            Exit Sub
        End If

        ' TempColl maps each spec name to a one-entry dictionary of its root node and the types
        ' already added under it. Repeated spec/type pairs therefore produce one root per spec and
        ' one child per type. VB Collection keys ignore case, so spec names that differ only in
        ' case share one root.
        Dim TempColl As New Collection

        Dim dic As Dictionary(Of TreeNode, List(Of String))
        Dim tempList As New List(Of String)
        Dim tempNode As TreeNode
        Dim tempchild As TreeNode
        Dim selectionNode As TreeNode = Nothing
        For Each rules In (From x In m_SpecShowReusltModelList Select New With {.SpecName = x.SpecName, .CptType = x.CptType}).ToList.Distinct

            If TempColl.Contains(rules.SpecName) Then
                dic = TempColl.Item(rules.SpecName)
                ' dic has exactly one entry, so Keys(0) and Values(0) are that spec's root node
                ' and its type list.
                tempNode = dic.Keys(0)
                tempList = dic.Values(0)
            Else
                tempNode = tvClassname.Nodes.Add(rules.SpecName)
                dic = New Dictionary(Of TreeNode, List(Of String))
                tempList = New List(Of String)
                dic.Add(tempNode, tempList)
                TempColl.Add(dic, rules.SpecName)
            End If

            If tempList.Contains(rules.CptType) = False Then
                tempList.Add(rules.CptType)
                tempchild = tempNode.Nodes.Add(rules.CptType)

                ' Preselection: with only m_specName set, that spec's root is chosen; with both
                ' names set, the child whose own text and parent text match is chosen. For
                ' example, "A" and "B" select child B under root A, while "A" alone selects root
                ' A.
                If String.IsNullOrEmpty(m_curTypename) AndAlso Not String.IsNullOrEmpty(m_specName) AndAlso tempNode.Text = m_specName Then
                    selectionNode = tempNode
                ElseIf Not String.IsNullOrEmpty(m_specName) AndAlso Not String.IsNullOrEmpty(m_curTypename) AndAlso tempchild.Text = m_curTypename AndAlso tempchild.Parent.Text = m_specName Then
                    selectionNode = tempchild
                End If

            End If

        Next

        ' Nodes start collapsed. A selected type node re-expands its parent and loads its
        ' component names, while a selected root is only highlighted and does not fill
        ' tvCountItem. With no match, the first type under the first root is chosen instead.
        tvClassname.CollapseAll()
        If selectionNode IsNot Nothing Then
            selectionNode.BackColor = System.Drawing.Color.SkyBlue
            tvClassname.SelectedNode = selectionNode
            If selectionNode.Level = 1 Then
                selectionNode.Parent.ExpandAll()
                SelectLoadNode(selectionNode)
            End If
        Else
            SetSelectionNode(tvClassname)
        End If
    End Sub

    ''' <summary>
    ''' Fallback selection: expands the first root and, if it has children, highlights and selects
    ''' its first type node, lists that pair's component names and sets their checks. An empty tree
    ''' or a childless first root stops after the expand.
    ''' </summary>
    Private Sub SetSelectionNode(ByRef tv As TreeView)
        If Not tv Is Nothing AndAlso tv.Nodes.Count > 0 Then
            Dim tn As TreeNode = tv.Nodes(0)
            tn.Expand()
            If Not tn.Nodes.Count = 0 Then
                tn.Nodes(0).BackColor = System.Drawing.Color.SkyBlue
                tv.SelectedNode = tn.Nodes(0)
                AddCountItemNode(tn.Nodes(0), (tn.Nodes(0).Tag), tvCountItem)
                '获取当前选择的节点信息
                Dim nodeText = String.Format("{0}|{1}", tn.Nodes(0).Parent.Text, tn.Nodes(0).Text)
                Dim specname = tn.Nodes(0).Parent.Text
                Dim typename = tn.Nodes(0).Text
                '获取数据实体列表
                Dim tempList = m_SpecShowReusltModelList.Where(Function(x) x.SpecName = specname AndAlso x.CptType = typename).ToList
                For Each tvItem As TreeNode In tvCountItem.Nodes
                    ' FirstOrDefault takes the first model with that name, so when several models
                    ' share spec, type and name, the first one's IsChecked decides the box; names
                    ' with no model are unchecked.
                    Dim item = tempList.FirstOrDefault(Function(x) x.CptName = tvItem.Text)
                    If Not item Is Nothing Then
                        tvItem.Checked = item.IsChecked
                    Else
                        tvItem.Checked = False
                    End If
                Next
            End If
        End If
    End Sub
    '点击树形控件添加相应构件项到tvCountItem
    Private Sub AddCountItemNode(PNode As TreeNode, pid As Integer, tv As TreeView)
        ' The list is cleared first, so it only ever shows one pair. PNode must be a type node
        ' (level 1), because its parent's text supplies the spec name. Names are distinct and
        ' follow model-list order.
        tv.Nodes.Clear()
        Dim tmpNode As TreeNode
        For Each itemString As String In (From x In m_SpecShowReusltModelList Where x.SpecName = PNode.Parent.Text AndAlso x.CptType = PNode.Text Select x.CptName).Distinct

            tmpNode = tv.Nodes.Add(itemString)

        Next
    End Sub

    '初始化类型下拉选择框
    Private Sub InitCategory(ByRef chkCbItem As CheckedComboBoxEdit)
        ' Adds one item per distinct spec name; these values are the keys looked up in
        ' m_colCategoryItem.
        chkCbItem.Properties.Items.Clear()
        For Each spec As String In (From x In m_SpecShowReusltModelList Select x.SpecName).Distinct
            chkCbItem.Properties.Items.Add(spec)
        Next
    End Sub

    Private Sub InitCategoryData(ByRef colCategoryItem As Collection)
        Dim dic As Dictionary(Of String, Collection) = Nothing
        Dim col As Collection = Nothing

        For Each Model As ReportCommonLib.RuleModelData In RuleData
            ' Groups rules by spec name, then by "spec|type", and each rule adds the same
            ' "spec|type" string again. For example, two rules with spec A and type B give
            ' colCategoryItem("A") = {"A|B": ["A|B", "A|B"]}; Add without a key accepts the
            ' repeats.
            Dim strName = String.Format("{0}|{1}", Model.SpecName, Model.CPTType)
            If colCategoryItem.Contains(Model.SpecName) Then
                dic = colCategoryItem.Item(Model.SpecName)
            Else
                dic = New Dictionary(Of String, Collection)
                colCategoryItem.Add(dic, Model.SpecName)
            End If

            If dic.ContainsKey(strName) Then
                col = dic.Item(strName)
            Else
                col = New Collection
                dic.Add(strName, col)
            End If
            col.Add(strName)
        Next

    End Sub

    Private Sub InitCountItem(ByRef chkCbItem As CheckedComboBoxEdit)
        ' Adds each model's CptType, one item per model in list order, unlike InitCategory, which
        ' takes distinct values.
        chkCbItem.Properties.Items.Clear()
        For Each model As AzSpecShowReusltModel In m_SpecShowReusltModelList
            chkCbItem.Properties.Items.Add(model.CptType)
        Next
    End Sub

    Private Sub InitCountItemData(ByRef colUnitItem As Collection)
        Dim dic As Dictionary(Of String, Collection) = Nothing
        Dim col As Collection = Nothing

        For Each Model As ReportCommonLib.RuleModelData In RuleData
            ' The key is the spec, "|", then the type and rule name run together; spec A, type B
            ' and rule R give "A|BR". The inner dictionary reuses that key and collects every
            ' matching rule's Unit under it.
            Dim strName = String.Format("{0}|{1}{2}", Model.SpecName, Model.CPTType, Model.RuleName)
            If colUnitItem.Contains(strName) Then
                dic = colUnitItem.Item(strName)
            Else
                dic = New Dictionary(Of String, Collection)
                colUnitItem.Add(dic, strName)
            End If

            If dic.ContainsKey(strName) Then
                col = dic.Item(strName)
            Else
                col = New Collection
                dic.Add(strName, col)
            End If
            col.Add(Model.Unit)
        Next
    End Sub

    Private Sub TreeViewCom_Aftercheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvClassname.AfterCheck
        ' Checking or unchecking a node in tvClassname pushes the same state down to all of its
        ' descendants.
        CheckNode(e.Node, e.Node.Checked)
    End Sub

    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        ' Each child takes the state before recursion handles its own children, so every depth
        ' ends with the parent's state.
        If Node.Nodes.Count <> 0 Then
            For i As Integer = 0 To Node.Nodes.Count - 1
                Node.Nodes(i).Checked = state
                Dim tnSon As TreeNode = Node.Nodes(i)
                If tnSon.Nodes.Count > 0 Then
                    CheckNode(tnSon, tnSon.Checked)
                End If
            Next
        End If
    End Sub

    Private Sub CheckNode(ByVal node As TreeNode)
        If node.Nodes.Count <> 0 Then
            Dim ischecked As Boolean = True
            For Each nodeChild As TreeNode In node.Nodes
                If nodeChild.Nodes.Count > 0 Then
                    For Each nodeChildChild As TreeNode In nodeChild.Nodes
                        CheckNode(nodeChildChild)
                    Next
                End If
                If nodeChild.Checked = False Then
                    ischecked = False
                    Exit For
                End If
            Next
            If ischecked = True Then
                node.Checked = True
            Else
                node.Checked = False
            End If
        End If

    End Sub

    Private Sub InitFloor(ByVal chkListBoxFloor As CheckedListBox)
        For Each newFloor As ReportCommonLib.floorFromTo In colFloorData
            ' Each range is added checked as "from~to"; SetFloorCheck splits on the same "~", so
            ' both places must keep this format.
            chkListBoxFloor.Items.Add(String.Format("{0}~{1}", newFloor.layerfrom, newFloor.layerto), True)
        Next
        SetFloorCheck(chkListBoxFloor)
    End Sub

    Private Sub SetCheckState(ByVal chkListBox As System.Windows.Forms.CheckedListBox, ByVal state As Boolean)

        If Not (chkListBox.Items.Count = 0) Then
            For i As Integer = 0 To chkListBox.Items.Count - 1
                chkListBox.SetItemChecked(i, state)
            Next
        End If
    End Sub

    Private Sub SetFloorCheck(ByRef chkListBoxFloor As CheckedListBox)
        ' Parses each item back into two integers and checks it when ChaKanForm.floorCol holds a
        ' range with both ends equal. Items without a match keep their current state, and CInt
        ' throws if either part is not a number.
        For i As Integer = 0 To chkListBoxFloor.Items.Count - 1
            Dim array As String() = chkListBoxFloor.GetItemText(chkListBoxFloor.Items.Item(i)).Split("~"c)
            Dim from As Integer = CInt(array(0))
            Dim toV As Integer = CInt(array(1))
            For Each newFloor As ReportCommonLib.floorFromTo In ChaKanForm.floorCol
                If (newFloor.layerfrom = from AndAlso newFloor.layerto = toV) Then
                    chkListBoxFloor.SetItemChecked(i, True)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each change goes through tvCountItem_AfterCheck, and because m_isAuto is False here, every
    ''' name's new state is written into the matching models' IsChecked.
    ''' </summary>
    Private Sub btnCountItemAll_Click(sender As Object, e As EventArgs) Handles btnCountItemAll.Click
        SetTreeViewCheckState(tvCountItem, True)
    End Sub

    Private Sub btnCountItemNotAll_Click(sender As Object, e As EventArgs) Handles btnCountItemNotAll.Click
        SetTreeViewCheckState(tvCountItem, False)
    End Sub

    ''' <summary>
    ''' Sets every root node and, through SetTreeNodeCheckState, all of its descendants to the same
    ''' state.
    ''' </summary>
    Private Sub SetTreeViewCheckState(tv As TreeView, checkState As Boolean)
        For Each tvNode As TreeNode In tv.Nodes
            tvNode.Checked = checkState
            If tv.Nodes.Count > 0 Then
                For Each childNode As TreeNode In tvNode.Nodes
                    SetTreeNodeCheckState(childNode, checkState)
                Next
            End If
        Next
    End Sub

    Private Sub SetTreeNodeCheckState(tvNode As TreeNode, checkState As Boolean)
        tvNode.Checked = checkState
        If tvNode.Nodes.Count > 0 Then
            For Each childNode As TreeNode In tvNode.Nodes
                SetTreeNodeCheckState(childNode, checkState)
            Next
        End If
    End Sub


    Private Sub chkCboxCategory_EditValueChanged(sender As Object, e As EventArgs) Handles chkCboxCategory.EditValueChanged
        ' Ignored during load, and also when RuleData produced no categories.
        If m_isLoad Then
            Exit Sub
        End If

        If m_colCategoryItem.Count = 0 Then
            Exit Sub
        End If

        ' Brings m_dicAllCategoryItem in line with the combo: each checked spec adds all of its
        ' "spec|type" entries under key & value, and each unchecked spec removes them. Specs
        ' missing from the lookup are skipped. For example, spec A checked with rule type B adds
        ' key "A|BA|B" with value "A|B".
        For Each Item As CheckedListBoxItem In chkCboxCategory.Properties.Items
            If m_colCategoryItem.Contains(Item.Value.ToString) Then
                Dim dic As Dictionary(Of String, Collection) = m_colCategoryItem.Item(Item.Value.ToString)
                For Each dicKeyValue As KeyValuePair(Of String, Collection) In dic
                    For Each strName As String In dicKeyValue.Value
                        If Item.CheckState = Windows.Forms.CheckState.Checked Then
                            If m_dicAllCategoryItem.ContainsKey(dicKeyValue.Key & strName) = False Then
                                m_dicAllCategoryItem.Add(dicKeyValue.Key & strName, strName)
                            End If
                        Else
                            If m_dicAllCategoryItem.ContainsKey(dicKeyValue.Key & strName) Then
                                m_dicAllCategoryItem.Remove(dicKeyValue.Key & strName)
                            End If
                        End If
                    Next
                Next
            End If
        Next
        ' Keeps tvCountItem_AfterCheck from writing the checks set below into the models.
        m_isAuto = True
        If Not tvClassname.SelectedNode Is Nothing AndAlso tvClassname.SelectedNode.Level = 1 Then
            ' Here specName holds the type node's text, and categoryKey is "parent|type"; doubling
            ' it gives the same "A|BA|B" form stored above.
            Dim specName = tvClassname.SelectedNode.Text
            Dim categoryKey = String.Format("{0}|{1}", tvClassname.SelectedNode.Parent.Text, specName)
            For Each item As TreeNode In tvCountItem.Nodes
                ' A name is checked only when the selected pair's category is active. In that case
                ' all names are checked if no unit entries exist; otherwise only names whose type
                ' text plus name is a key in m_dicAllUnitItem.
                If m_dicAllCategoryItem.ContainsKey(categoryKey & categoryKey) Then
                    If m_dicAllUnitItem.Count = 0 Then
                        item.Checked = True
                    Else
                        If m_dicAllUnitItem.ContainsKey(specName & item.Text) Then
                            item.Checked = True
                        Else
                            item.Checked = False
                        End If
                    End If
                Else
                    item.Checked = False
                End If
            Next
        End If
        m_isAuto = False
    End Sub
    '设置分类参数，如果分类与构件类型的参数组合在 dic中存在代表必须选择
    Private Sub SetNodeState(ByRef tvNode As TreeNode, dic As Dictionary(Of String, Collection))
        Select Case tvNode.Level
            Case 0
                If tvNode.Nodes.Count > 0 Then
                    For Each item As TreeNode In tvNode.Nodes
                        SetNodeState(item, dic)
                    Next
                End If

            Case 1
                '如果包含选择该节点
                If dic.ContainsKey(tvNode.Text) Then
                    tvNode.Checked = True
                    Dim col As Collection = dic.Item(tvNode.Text)
                    If tvNode.Nodes.Count > 0 Then
                        For Each item As TreeNode In tvNode.Nodes
                            For Each value As String In col
                                If item.Text = value Then
                                    item.Checked = True
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                Else
                    tvNode.Checked = False
                    If tvNode.Nodes.Count > 0 Then
                        For Each item As TreeNode In tvNode.Nodes
                            item.Checked = False
                        Next
                    End If
                End If
        End Select
    End Sub

    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        tvClassname.ExpandAll()
    End Sub

    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        tvClassname.CollapseAll()
    End Sub

    Private Sub btnFloorSetting_Click(sender As Object, e As EventArgs) Handles btnFloorSetting.Click
        ' Opens the floor filter modally with this form's own range list and disposes it once it
        ' closes.
        Dim filterFrm As New FloorFilterFrm
        filterFrm.SetColFloorData(colFloorData)
        filterFrm.ShowDialog()
        filterFrm.Dispose()

    End Sub

    Private Sub tvClassname_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvClassname.NodeMouseClick
        '先设置所有颜色为空白
        Dim parentNode As TreeNode
        ' Removes the highlight from every node at all depths before the clicked node is
        ' highlighted.
        For i As Integer = 0 To tvClassname.Nodes.Count - 1
            parentNode = tvClassname.Nodes(i)
            parentNode.BackColor = Color.White
            If parentNode.Nodes.Count <> 0 Then
                SetColor(parentNode)
            End If
        Next

        Dim Str() As String = Nothing

        parentNode = e.Node
        parentNode.BackColor = System.Drawing.Color.SkyBlue

        ' Clicking a root clears the component list; only type nodes load names.
        If e.Node Is Nothing OrElse Not e.Node.Level = 1 Then
            tvCountItem.Nodes.Clear()
            Exit Sub
        End If

        ' Loads the pair's names and sets each box from the first matching model's IsChecked, the
        ' same way SetSelectionNode does.
        AddCountItemNode(e.Node, CInt(e.Node.Tag), tvCountItem)
        '获取当前选择的节点信息
        Dim nodeText = String.Format("{0}|{1}", e.Node.Parent.Text, e.Node.Text)

        Dim specname = e.Node.Parent.Text
        Dim typename = e.Node.Text
        '获取数据实体列表
        Dim tempList = m_SpecShowReusltModelList.Where(Function(x) x.SpecName = specname AndAlso x.CptType = typename).ToList
        For Each tvItem As TreeNode In tvCountItem.Nodes
            Dim item = tempList.FirstOrDefault(Function(x) x.CptName = tvItem.Text)
            If Not item Is Nothing Then
                tvItem.Checked = item.IsChecked
            Else
                tvItem.Checked = False
            End If
        Next
        m_isAuto = False
    End Sub
    '加载窗体时，需要根据数据实体中的IsChecked属性设置值
    Private Sub SelectLoadNode(tvNode As TreeNode)
        ' Used on load for a preselected type node; it fills tvCountItem like a click does, and
        ' the highlight was already set by InitNode.
        AddCountItemNode(tvNode, CInt(tvNode.Tag), tvCountItem)
        '获取当前选择的节点信息
        Dim nodeText = String.Format("{0}|{1}", tvNode.Parent.Text, tvNode.Text)

        Dim specname = tvNode.Parent.Text
        Dim typename = tvNode.Text
        '获取数据实体列表
        Dim tempList = m_SpecShowReusltModelList.Where(Function(x) x.SpecName = specname AndAlso x.CptType = typename).ToList
        Dim item As AzSpecShowReusltModel
        For Each tvItem As TreeNode In tvCountItem.Nodes
            item = tempList.FirstOrDefault(Function(x) x.CptName = tvItem.Text)
            If Not item Is Nothing Then
                tvItem.Checked = item.IsChecked
            Else
                tvItem.Checked = False
            End If
        Next
    End Sub
    Private Sub AddData(ByRef colAllItem As Collection, classname As String, countItem As String)
        If colAllItem.Contains(classname & countItem) Then
            Exit Sub
        Else
            colAllItem.Add(countItem, classname & countItem)
        End If
    End Sub

    Private Sub RemoveData(ByRef colAllItem As Collection, classname As String, countItem As String)
        If colAllItem.Contains(classname & countItem) Then
            colAllItem.Remove(classname & countItem)
        End If
    End Sub
    ''' <summary>
    '''设置所有子节点颜色为空白 
    ''' </summary>
    ''' <param name="node"></param>
    Private Sub SetColor(node As TreeNode)
        Dim nodeChild As TreeNode
        If node.Nodes.Count = 0 Then
            Exit Sub
        Else
            For i As Integer = 0 To node.Nodes.Count - 1
                nodeChild = node.Nodes(i)
                nodeChild.BackColor = Color.White
                If nodeChild.Nodes.Count <> 0 Then
                    SetColor(nodeChild)
                End If
            Next

        End If

    End Sub

    Private Sub chkCboxCountItem_EditValueChanged(sender As Object, e As EventArgs) Handles chkCboxCountItem.EditValueChanged

        If m_isLoad Then
            Exit Sub
        End If

        If m_colUnitItem.Count = 0 Then
            Exit Sub
        End If

        ' Same add/remove scheme as the category handler, keyed by the combo value: entries become
        ' key & unit, so key "A|BR" with unit "m" gives "A|BRm".
        For Each Item As CheckedListBoxItem In chkCboxCountItem.Properties.Items
            If m_colUnitItem.Contains(Item.Value.ToString) Then
                Dim dic As Dictionary(Of String, Collection) = m_colUnitItem.Item(Item.Value.ToString)
                For Each dicKeyValue As KeyValuePair(Of String, Collection) In dic
                    For Each strName As String In dicKeyValue.Value
                        If Item.CheckState = Windows.Forms.CheckState.Checked Then
                            If m_dicAllUnitItem.ContainsKey(dicKeyValue.Key & strName) = False Then
                                m_dicAllUnitItem.Add(dicKeyValue.Key & strName, strName)
                            End If
                        Else
                            If m_dicAllUnitItem.ContainsKey(dicKeyValue.Key & strName) Then
                                m_dicAllUnitItem.Remove(dicKeyValue.Key & strName)
                            End If
                        End If
                    Next
                Next
            End If
        Next

        m_isAuto = True
        If Not tvClassname.SelectedNode Is Nothing AndAlso tvClassname.SelectedNode.Level = 1 Then
            Dim specName = tvClassname.SelectedNode.Text
            ' A name stays checked only when its type text plus name is a key in both
            ' m_dicAllCategoryItem and m_dicAllUnitItem; otherwise it is unchecked.
            For Each item As TreeNode In tvCountItem.Nodes
                If m_dicAllCategoryItem.ContainsKey(specName & item.Text) Then
                    If m_dicAllUnitItem.ContainsKey(specName & item.Text) Then
                        item.Checked = True
                    Else
                        item.Checked = False
                    End If
                Else
                    item.Checked = False
                End If
            Next
        End If
        m_isAuto = False
    End Sub

    Private Sub tvCountItem_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvCountItem.AfterCheck
        ' Only a selected type node supplies the spec/type pair needed to find models.
        If tvClassname.SelectedNode Is Nothing OrElse Not tvClassname.SelectedNode.Level = 1 Then
            Exit Sub
        End If

        ' Changes made in code by the combo handlers are skipped, so only direct clicks and the
        ' All/None buttons reach the models.
        If m_isAuto Then
            Exit Sub
        End If
        '获取当前选择的节点信息
        Dim nodeText = String.Format("{0}|{1}{2}", tvClassname.SelectedNode.Parent.Text, tvClassname.SelectedNode.Text, e.Node.Text)

        ' Every model matching spec, type and name is updated. These IsChecked values are
        ' what the OK button reads.
        For Each model In m_SpecShowReusltModelList.Where(Function(x) x.SpecName = tvClassname.SelectedNode.Parent.Text AndAlso x.CptType = tvClassname.SelectedNode.Text AndAlso x.CptName = e.Node.Text)
            model.IsChecked = e.Node.Checked
        Next
    End Sub

    Private Sub SetGuiZeForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the shared instance makes InitForm create a new form next time.
        s_frm = Nothing
    End Sub
    Private Sub btnAllType_Click(sender As Object, e As EventArgs) Handles btnAllType.Click
        ' Checks every item in both combo boxes without clearing any; any EditValueChanged this
        ' raises updates the lookup tables and tvCountItem.
        ChangeAllState(chkCboxCategory)
        ChangeAllState(chkCboxCountItem)

    End Sub

    Private Sub ChangeAllState(ckhComboBoxEdit As CheckedComboBoxEdit)
        For Each Item As CheckedListBoxItem In ckhComboBoxEdit.Properties.Items
            If Item.CheckState <> Windows.Forms.CheckState.Checked Then
                Item.CheckState = Windows.Forms.CheckState.Checked
            End If
        Next
    End Sub
End Class
