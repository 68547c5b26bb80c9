' Provides a dialog where the user picks a child node in a copied type tree and then checks,
' unchecks and reorders two flat lists for it: characters and count items. Rows from the ins_
' tables are loaded twice, into a snapshot dictionary and a separate working dictionary, and rows
' from the sys_ tables into a default dictionary; all are keyed by typename and hold
' ReportCharacter or ReportCountItem objects. Check, menu and reorder actions write into the
' working dictionaries, and OK moves those lists into the snapshot and writes orderIndex and state
' back to the ins_ tables. The reset buttons copy default states into the snapshot, rewrite the
' ins_ tables from it and reload the working copies. Import replaces the ins_ tables from a
' template database file and reloads everything.
Imports DevExpress.XtraTreeList.Nodes
Imports ReportCommonLib
Imports DevExpress.XtraTreeList
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraTreeList.Nodes.Operations

''' <summary>
''' The form keeps three pairs of dictionaries (snapshot, working, default) for characters and count
''' items, and every list shown is rebuilt from one of them through BindCharacterNodes or
''' BindCountItemNodes.
''' </summary>
Public Class UserDefineReportSettingFrm
    ''' <summary>
    ''' When this is set, a successful import calls its InitData and then RepaintData so that it
    ''' shows the new rows.
    ''' </summary>
    Public Shared s_resultFrm As ChaKanForm
    ''' <summary>
    ''' Selection to restore on load: either "type|spec" text, where the part before the bar is
    ''' matched against root nodes and the part after against their children, or plain text that is
    ''' used as the child name.
    ''' </summary>
    Public m_curTypename As String
    ''' <summary>
    ''' Source tree whose node texts are copied into tvType on load; when it is Nothing the load
    ''' handler returns before any data is read or bound.
    ''' </summary>
    Public m_tvType As System.Windows.Forms.TreeView


    ''' <summary>
    ''' Snapshot of ins_userdefine_report_character keyed by typename; GetTreelistNodeData, the id
    ''' and model lookups, tlCharacter_Click and the reset buttons read it, and OK swaps the working
    ''' lists into it.
    ''' </summary>
    Public m_dicCharacter As Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Snapshot of ins_userdefine_report_countitem keyed by typename; the count-item lookups and
    ''' the reset buttons read it, and OK swaps the working lists into it.
    ''' </summary>
    Public m_dicCountItem As Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Working copy loaded from the same table as the snapshot but as separate objects; check, menu
    ''' and reorder handlers write into it, and clicking a tree node binds the character list from
    ''' it.
    ''' </summary>
    Public m_dicChangeCharacter As Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Working copy of the count items, filled and used the same way as the character working copy.
    ''' </summary>
    Public m_dicChangeCountItem As Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Defaults from sys_userdefine_report_character; only the reset buttons read them, and only
    ''' their state values are copied into the snapshot.
    ''' </summary>
    Public m_dicDefualtCharacter As Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Defaults from sys_userdefine_report_countitem; only the reset buttons read them, and only
    ''' their state values are copied into the snapshot.
    ''' </summary>
    Public m_dicDefaultCountItem As Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Copies the tree, loads all six dictionaries, prepares both lists, then restores a selection
    ''' and binds the lists for it; the tree copy must come first because an empty copy ends the
    ''' handler before anything else runs.
    ''' </summary>
    Private Sub UserDefineReportSettingFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_tvType Is Nothing Then Return
        LoadType(m_tvType, tvType)
        ' Stopping on an empty tree keeps the fallback selection below from indexing
        ' Nodes(0).Nodes(0) on a tree with no roots.
        If tvType Is Nothing OrElse tvType.Nodes.Count = 0 Then Return

        ' The snapshot and the working copy read the same ins_ table, but each call builds new
        ' entry objects, so edits to the working copy leave the snapshot untouched until OK.
        LoadCharacterData(True, m_dicCharacter)
        LoadCountItemData(True, m_dicCountItem)
        LoadCharacterData(True, m_dicChangeCharacter)
        LoadCountItemData(True, m_dicChangeCountItem)
        LoadCharacterData(False, m_dicDefualtCharacter)
        LoadCountItemData(False, m_dicDefaultCountItem)
        ' Both lists get the same read-only, checkbox and multi-select setup before any node is
        ' added.
        SetTreelistProperty(tlCharacter)
        SetTreelistProperty(tlCountItem)

        Dim specName As String = ""
        Dim typename As String = ""
        If Not String.IsNullOrWhiteSpace(m_curTypename) Then
            ' The bar must sit at index 2 or later: "AB|C" gives typename "AB" and specName "C",
            ' while "A|B" (bar at index 1) is taken whole as specName and typename stays "".
            If m_curTypename.IndexOf("|") > 1 Then
                Dim typeArr As String() = m_curTypename.Split("|"c)
                typename = typeArr(0)
                specName = typeArr(1)
            Else
                specName = m_curTypename
            End If
            Dim resultNode As System.Windows.Forms.TreeNode = Nothing
            ' Only root nodes whose text equals typename are searched, and under them the first
            ' child whose text equals specName; the inner Exit For ends the child loop and the
            ' check below ends the root loop.
            For Each treeNode As System.Windows.Forms.TreeNode In tvType.Nodes
                If treeNode.Text = typename Then
                    For Each specNode As System.Windows.Forms.TreeNode In treeNode.Nodes
                        If specNode.Text = specName Then
                            resultNode = specNode
                            Exit For
                        End If
                    Next
                    If resultNode IsNot Nothing Then
                        Exit For
                    End If
                End If
            Next
            ' A found node becomes the selection and is highlighted the same way a clicked node is
            ' in tvType_NodeMouseClick.
            If resultNode IsNot Nothing Then
                tvType.SelectedNode = resultNode
                tvType.SelectedNode.BackColor = Drawing.Color.SkyBlue
            Else
                ' Fallback when nothing matched, for example typename "" with no root of empty
                ' text: the first child of the first root is selected, so that root needs at least
                ' one child, and typename is then taken from its parent.
                specName = tvType.Nodes(0).Nodes(0).Text
                tvType.SelectedNode = tvType.Nodes(0).Nodes(0)
                tvType.Nodes(0).Nodes(0).BackColor = Drawing.Color.SkyBlue
                typename = tvType.SelectedNode.Parent.Text
            End If
        Else
            ' Same fallback when no selection text was given.
            specName = tvType.Nodes(0).Nodes(0).Text
            tvType.SelectedNode = tvType.Nodes(0).Nodes(0)
            tvType.Nodes(0).Nodes(0).BackColor = Drawing.Color.SkyBlue
            typename = tvType.SelectedNode.Parent.Text
        End If

        ' Arguments go in as (typename, specName) into parameters (specName, typename), so the
        ' parent text becomes the spec filter and the child text the dictionary key, the same
        ' mapping tvType_NodeMouseClick uses; here the lists are bound from the snapshot.
        BindCharacterNodes(typename, specName, m_dicCharacter, tlCharacter)
        BindCountItemNodes(typename, specName, m_dicCountItem, tlCountItem)
    End Sub
    ''' <summary>
    ''' Only node texts are copied, at every depth: each source root gets a new root in tvDest, and
    ''' AddNode fills its subtree.
    ''' </summary>
    Private Sub LoadType(ByVal tvSource As TreeView, ByRef tvDest As TreeView)
        If tvSource Is Nothing Then Return

        For Each treeNode As TreeNode In tvSource.Nodes
            Dim destNode As TreeNode = tvDest.Nodes.Add(treeNode.Text)
            If treeNode.Nodes.Count > 0 Then
                AddNode(treeNode, destNode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Depth-first copy that keeps the source order of children at each level.
    ''' </summary>
    Private Sub AddNode(ByVal sourceNode As TreeNode, ByRef destNode As TreeNode)
        For Each treeNode As TreeNode In sourceNode.Nodes
            Dim chilNode As TreeNode = destNode.Nodes.Add(treeNode.Text)
            If treeNode.Nodes.Count > 0 Then
                AddNode(treeNode, chilNode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 填充treelist中的特征信息
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FillCharacterData()

    End Sub

    ''' <summary>
    ''' 加载特征数据集合
    ''' </summary>
    ''' <param name="dicCharacter"></param>
    ''' <remarks></remarks>
    Public Sub LoadCharacterData(ByVal isInstance As Boolean, ByRef dicCharacter As Dictionary(Of String, ArrayList))
        ' The caller's field is replaced by a new empty dictionary before the query, so on a
        ' failed query or a result with no tables it ends up empty rather than Nothing or still
        ' holding older data.
        dicCharacter = New Dictionary(Of String, ArrayList)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        ' isInstance selects the ins_ table; False selects the sys_ table used for the defaults.
        If isInstance Then
            sqlstr = "select * from ins_userdefine_report_character"
        Else
            sqlstr = "select * from sys_userdefine_report_character"
        End If
        ' Parameters are cleared so that none left over from an earlier call on the shared g_db go
        ' with this query.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub

        If ds.Tables.Count = 0 Then Return

        Dim characterArr As ArrayList = Nothing
        ' Rows without typename or characterName are skipped; every other null column falls back
        ' to 0 or "", except ascending, which falls back to 1.
        For Each dataR As DataRow In ds.Tables(0).Rows
            If IsDBNull(dataR("typename")) OrElse IsDBNull(dataR("characterName")) Then Continue For
            Dim specName As String = dataR("specName")
            Dim typename As String = dataR("typename")
            Dim characterName As String = dataR("characterName")
            Dim orderIndex As Integer = 0
            If IsDBNull(dataR("orderIndex")) = False Then
                orderIndex = dataR("orderIndex")
            End If
            Dim state As Integer = 0
            If IsDBNull(dataR("state")) = False Then
                state = dataR("state")
            End If
            Dim id As Integer = 0
            If IsDBNull(dataR("id")) = False Then
                id = dataR("id")
            End If
            Dim isTotal As Integer = 0
            If IsDBNull(dataR("isTotal")) = False Then
                isTotal = dataR("isTotal")
            End If
            Dim totalIndex As Integer = 0
            If IsDBNull(dataR("totalIndex")) = False Then
                totalIndex = dataR("totalIndex")
            End If
            Dim ascending As Integer = 1
            If IsDBNull(dataR("ascending")) = False Then
                ascending = dataR("ascending")
            End If
            Dim isFilter As Integer = 0
            If IsDBNull(dataR("isFilter")) = False Then
                isFilter = dataR("isFilter")
            End If
            Dim filterSymbol As String = ""
            If IsDBNull(dataR("filterSymbol")) = False Then
                filterSymbol = dataR("filterSymbol")
            End If
            Dim filterValue As String = ""
            If IsDBNull(dataR("filterValue")) = False Then
                filterValue = dataR("filterValue")
            End If
            Dim isParameter As Integer = 0
            If IsDBNull(dataR("isParameter")) = False Then
                isParameter = dataR("isParameter")
            End If
            Dim parameterValue As String = ""
            If IsDBNull(dataR("parameterValue")) = False Then
                parameterValue = dataR("parameterValue")
            End If
            Dim parameterUnit As String = ""
            If IsDBNull(dataR("parameterUnit")) = False Then
                parameterUnit = dataR("parameterUnit")
            End If
            Dim isUnion As Integer = 0
            If IsDBNull(dataR("isUnion")) = False Then
                isUnion = dataR("isUnion")
            End If
            Dim totalMode As Integer = 0
            If IsDBNull(dataR("totalMode")) = False Then
                totalMode = dataR("totalMode")
            End If

            ' Entries are grouped by typename: the first row with a new typename creates its list
            ' and later rows append in query order; specName stays a field of each entry, so one
            ' list can hold entries of several specs.
            If dicCharacter.ContainsKey(typename) Then
                characterArr = dicCharacter(typename)
            Else
                characterArr = New ArrayList
                dicCharacter.Add(typename, characterArr)
            End If
            ' Every column read above is copied into one new ReportCharacter, so each call yields
            ' objects that no other dictionary shares.
            Dim lst As New ReportCharacter
            lst.id = id
            lst.specName = specName
            lst.typename = typename
            lst.characterName = characterName
            lst.orderIndex = orderIndex
            lst.state = state
            lst.isTotal = isTotal
            lst.totalIndex = totalIndex
            lst.ascending = ascending
            lst.isFilter = isFilter
            lst.filterSymbol = filterSymbol
            lst.filterValue = filterValue
            lst.isParameter = isParameter
            lst.parameterValue = parameterValue
            lst.parameterUnit = parameterUnit
            lst.isUnion = isUnion
            lst.totalMode = totalMode
            characterArr.Add(lst)
        Next
    End Sub

    ''' <summary>
    ''' 加载计算项目数据集合
    ''' </summary>
    ''' <param name="dicCountItem"></param>
    ''' <remarks></remarks>
    Public Sub LoadCountItemData(ByVal isInstance As Boolean, ByRef dicCountItem As Dictionary(Of String, ArrayList))
        ' Same replace-then-query rule as for characters: the field is a new empty dictionary even
        ' if the query fails.
        dicCountItem = New Dictionary(Of String, ArrayList)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        If isInstance Then
            sqlstr = "select * from ins_userdefine_report_countitem"
        Else
            sqlstr = "select * from sys_userdefine_report_countitem"
        End If
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub

        If ds.Tables.Count = 0 Then Return

        Dim countItemArr As ArrayList = Nothing
        For Each dataR As DataRow In ds.Tables(0).Rows
            ' Rows without typename or countItem are skipped; orderIndex, state and id fall back
            ' to 0 when null.
            If IsDBNull(dataR("typename")) OrElse IsDBNull(dataR("countItem")) Then Continue For
            Dim specName As String = dataR("specName")
            Dim typename As String = dataR("typename")
            Dim countItem As String = dataR("countItem")
            Dim orderIndex As Integer = 0
            If IsDBNull(dataR("orderIndex")) = False Then
                orderIndex = dataR("orderIndex")
            End If
            Dim state As Integer = 0
            If IsDBNull(dataR("state")) = False Then
                state = dataR("state")
            End If
            Dim id As Integer = 0
            If IsDBNull(dataR("id")) = False Then
                id = dataR("id")
            End If
            ' Grouped by typename the same way as characters, so one list can hold count items of
            ' several specs.
            If dicCountItem.ContainsKey(typename) Then
                countItemArr = dicCountItem(typename)
            Else
                countItemArr = New ArrayList
                dicCountItem.Add(typename, countItemArr)
            End If
            ' Count-item entries carry only id, spec, type, name, order and state.
            Dim lst As New ReportCountItem
            lst.id = id
            lst.specName = specName
            lst.typename = typename
            lst.countItem = countItem
            lst.orderIndex = orderIndex
            lst.state = state
            countItemArr.Add(lst)
        Next
    End Sub

    ''' <summary>
    ''' Header hidden and column 0 fixed and read-only, so node text changes only through code;
    ''' checkboxes and multi-select are on so several nodes can be toggled together.
    ''' </summary>
    Private Sub SetTreelistProperty(ByVal tl As TreeList)
        tl.OptionsView.ShowColumns = False
        tl.Columns(0).OptionsColumn.AllowEdit = False
        tl.Columns(0).OptionsColumn.AllowSort = False
        tl.Columns(0).OptionsColumn.AllowMove = False
        tl.Columns(0).OptionsColumn.ReadOnly = True
        tl.OptionsView.ShowCheckBoxes = True
        tl.OptionsSelection.MultiSelect = True
        tl.OptionsView.ShowIndicator = False
    End Sub

    ''' <summary>
    ''' Every cell paint goes through SetSelectionNodeColor, which marks selected nodes.
    ''' </summary>
    Private Sub tlCharacter_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tlCharacter.CustomDrawNodeCell
        SetSelectionNodeColor(e, tlCharacter)
    End Sub

    ''' <summary>
    ''' The new check state is first copied to every selected node, and only then is the working
    ''' dictionary synced from all nodes, so it sees the copied states as well.
    ''' </summary>
    Private Sub tlCharacter_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles tlCharacter.AfterCheckNode
        SetSelectionNodeState(e, tlCharacter)
        ChangeCharacterDataState(tlCharacter, m_dicChangeCharacter)
    End Sub
    ''' <summary>
    ''' Paints a cell SkyBlue when its node is in the current selection; other cells keep the
    ''' appearance the event supplies.
    ''' </summary>
    Private Sub SetSelectionNodeColor(ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs, ByVal tl As DevExpress.XtraTreeList.TreeList)
        Dim selectNodes As DevExpress.XtraTreeList.TreeListMultiSelection = tl.Selection
        If selectNodes IsNot Nothing AndAlso selectNodes.Count > 0 Then
            For Each lst As TreeListNode In selectNodes
                If e.Node.Equals(lst) Then
                    e.Appearance.BackColor = Drawing.Color.SkyBlue
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' isChecked is true for Checked and for Indeterminate, and every selected node is set to that
    ''' value, so toggling one node of a multi-selection toggles them all.
    ''' </summary>
    Private Sub SetSelectionNodeState(ByVal e As DevExpress.XtraTreeList.NodeEventArgs, ByVal tl As DevExpress.XtraTreeList.TreeList)
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = e.Node
        Dim isChecked As Boolean = node.CheckState <> CheckState.Unchecked
        Dim selectNodes As DevExpress.XtraTreeList.TreeListMultiSelection = tl.Selection

        If selectNodes IsNot Nothing AndAlso selectNodes.Count > 0 Then
            For Each lst As TreeListNode In selectNodes
                lst.Checked = isChecked
            Next
        End If
    End Sub
    ''' <summary>
    ''' Key and spec come from the tree selection: at level 1 the node text is the key and the
    ''' parent text the spec; at level 0 the first child's text is the key and the root's own text
    ''' the spec. Selecting child "C" of root "R" or selecting "R" itself both give key "C" and spec
    ''' "R".
    ''' </summary>
    Private Sub ChangeCharacterDataState(ByVal tl As DevExpress.XtraTreeList.TreeList, ByRef dicCharacter As Dictionary(Of String, ArrayList))
        If tvType.SelectedNode Is Nothing Then Return
        Dim typename As String = ""
        Dim specName As String = ""
        If tvType.SelectedNode.Level = 1 Then
            typename = tvType.SelectedNode.Text
            specName = tvType.SelectedNode.Parent.Text
        Else
            typename = tvType.SelectedNode.Nodes(0).Text
            specName = tvType.SelectedNode.Nodes(0).Parent.Text
        End If
        If String.IsNullOrWhiteSpace(typename) Then Return
        ' Nothing changes when the key has no list in the working dictionary or the list control
        ' is empty.
        If dicCharacter Is Nothing OrElse dicCharacter.ContainsKey(typename) = False OrElse tl.Nodes.Count = 0 Then Exit Sub
        Dim characterArr = dicCharacter(typename)
        ' For each node with non-blank text, the first entry with the same spec and name gets
        ' state 1 if the node is checked or indeterminate, else 0; entries without a node and
        ' nodes without an entry are left alone.
        For Each nd As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            If String.IsNullOrWhiteSpace(nd.GetDisplayText(0)) Then Continue For
            For Each ce As ReportCharacter In characterArr
                If ce.specName = specName AndAlso ce.characterName = nd.GetDisplayText(0) Then
                    ce.state = IIf(nd.CheckState <> CheckState.Unchecked, 1, 0)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same key and spec rules and sync as ChangeCharacterDataState, matching entries by countItem
    ''' name instead of characterName.
    ''' </summary>
    Private Sub ChangeCountItemDataState(ByVal tl As DevExpress.XtraTreeList.TreeList, ByRef dicCountItem As Dictionary(Of String, ArrayList))
        If tvType.SelectedNode Is Nothing Then Return
        Dim typename As String = ""
        Dim specName As String = ""
        If tvType.SelectedNode.Level = 1 Then
            typename = tvType.SelectedNode.Text
            specName = tvType.SelectedNode.Parent.Text
        Else
            typename = tvType.SelectedNode.Nodes(0).Text
            specName = tvType.SelectedNode.Nodes(0).Parent.Text
        End If
        If String.IsNullOrWhiteSpace(typename) Then Return
        If dicCountItem Is Nothing OrElse dicCountItem.ContainsKey(typename) = False OrElse tl.Nodes.Count = 0 Then Exit Sub
        Dim countItemArr = dicCountItem(typename)
        For Each nd As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            If String.IsNullOrWhiteSpace(nd.GetDisplayText(0)) Then Continue For
            For Each ce As ReportCountItem In countItemArr
                If ce.specName = specName AndAlso ce.countItem = nd.GetDisplayText(0) Then
                    ce.state = IIf(nd.CheckState <> CheckState.Unchecked, 1, 0)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Count-item cells use the same selection painting as character cells.
    ''' </summary>
    Private Sub tlCountItem_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tlCountItem.CustomDrawNodeCell
        SetSelectionNodeColor(e, tlCountItem)
    End Sub

    ''' <summary>
    ''' Same order as for characters: spread the check state over the selection first, then sync the
    ''' count-item working dictionary.
    ''' </summary>
    Private Sub tlCountItem_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles tlCountItem.AfterCheckNode
        SetSelectionNodeState(e, tlCountItem)
        ChangeCountItemDataState(tlCountItem, m_dicChangeCountItem)
    End Sub

    ''' <summary>
    ''' Rebuilds the list for one key and spec. The first two guards return before Clear, so the old
    ''' nodes stay; once past them the list is cleared, and it stays empty when the key is missing
    ''' or its list is empty.
    ''' </summary>
    Private Sub BindCharacterNodes(ByVal specName As String, ByVal typename As String, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByRef tl As DevExpress.XtraTreeList.TreeList)
        If typename Is Nothing OrElse String.IsNullOrWhiteSpace(typename) Then Return
        If dicCharacter Is Nothing OrElse dicCharacter.Count = 0 Then Return
        tl.Nodes.Clear()
        Dim characterArr As ArrayList = Nothing
        If dicCharacter.ContainsKey(typename) Then
            characterArr = dicCharacter(typename)
            If characterArr Is Nothing OrElse characterArr.Count = 0 Then Return
            ' Sorting happens in place on the dictionary's own ArrayList, so the stored order for
            ' every spec under this key changes too; CharacterOrder decides the order.
            characterArr.Sort(New CharacterOrder)
            For Each character As ReportCharacter In characterArr
                ' Entries of other specs under the same key are skipped, so only one spec's
                ' characters are shown.
                If character.specName <> specName Then
                    Continue For
                End If
                Dim value(0) As String
                value(0) = character.characterName
                Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode = tl.Nodes.Add(value)
                ' Only state 1 checks a node; 0 and any other stored value, such as 2 written from
                ' an indeterminate check state, show as unchecked.
                nd.Checked = IIf(character.state = 1, True, False)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Same rebuild rules as BindCharacterNodes, applied to count items.
    ''' </summary>
    Private Sub BindCountItemNodes(ByVal specName As String, ByVal typename As String, ByVal dicCountItem As Dictionary(Of String, ArrayList), ByRef tl As DevExpress.XtraTreeList.TreeList)
        If typename Is Nothing OrElse String.IsNullOrWhiteSpace(typename) Then Return
        If dicCountItem Is Nothing OrElse dicCountItem.Count = 0 Then Return
        tl.Nodes.Clear()
        Dim countItemArr As ArrayList = Nothing
        If dicCountItem.ContainsKey(typename) Then
            countItemArr = dicCountItem(typename)
            If countItemArr Is Nothing OrElse countItemArr.Count = 0 Then Return
            ' In-place sort of the shared count-item list by CountItemOrder, affecting all specs
            ' under this key.
            countItemArr.Sort(New CountItemOrder)
            For Each countItem As ReportCountItem In countItemArr
                If countItem.specName <> specName Then
                    Continue For
                End If
                Dim value(0) As String
                value(0) = countItem.countItem
                Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode = tl.Nodes.Add(value)
                ' As for characters, only state 1 shows as checked.
                nd.Checked = IIf(countItem.state = 1, True, False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clicks on root nodes are ignored; for a child node every node is reset to white, the clicked
    ''' one turns SkyBlue, and both lists are bound from the working dictionaries with the parent
    ''' text as spec and the node text as key.
    ''' </summary>
    Private Sub tvType_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvType.NodeMouseClick
        If e.Node.Level = 0 Then Return
        Dim typename As String = e.Node.Text
        ' Each root is whitened here and SetColor whitens all its descendants, so no earlier
        ' highlight survives at any depth.
        For i = 0 To tvType.Nodes.Count - 1
            Dim tempNode As TreeNode = tvType.Nodes.Item(i)
            tempNode.BackColor = Drawing.Color.White
            If tempNode.Nodes.Count = 0 Then Continue For
            Call SetColor(tempNode)
        Next
        Dim specName As String = Nothing
        Dim typeNameArr() As String = Nothing
        Dim curNode As TreeNode = e.Node
        curNode.BackColor = Drawing.Color.SkyBlue
        specName = e.Node.Parent.Text

        BindCharacterNodes(specName, typename, m_dicChangeCharacter, tlCharacter)
        BindCountItemNodes(specName, typename, m_dicChangeCountItem, tlCountItem)
    End Sub
    ''' <summary>
    ''' Recursively sets every descendant of node to white; a leaf ends the recursion.
    ''' </summary>
    Private Sub SetColor(ByVal node As TreeNode)
        If node.Nodes.Count = 0 Then Exit Sub
        For i = 0 To node.Nodes.Count - 1
            Dim tempNode As TreeNode = node.Nodes.Item(i)
            tempNode.BackColor = Drawing.Color.White
            If tempNode.Nodes.Count = 0 Then Continue For
            Call SetColor(tempNode)
        Next

    End Sub
    ''' <summary>
    ''' Expands every level of the type tree.
    ''' </summary>
    Private Sub btnExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandAll.Click
        tvType.ExpandAll()
    End Sub

    ''' <summary>
    ''' Collapses every level of the type tree.
    ''' </summary>
    Private Sub btnCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseAll.Click
        tvType.CollapseAll()
    End Sub

    ''' <summary>
    ''' Acts only when exactly one node is selected; a node at index 0 does not move, but the
    ''' working dictionary is still rebuilt from the list. A node at index 3 moves to index 2.
    ''' </summary>
    Private Sub MoveUpNode(ByRef tl As DevExpress.XtraTreeList.TreeList, ByVal isCharacter As Boolean)
        Dim selNodes As DevExpress.XtraTreeList.TreeListMultiSelection = tl.Selection
        If selNodes Is Nothing OrElse selNodes.Count = 0 Then Exit Sub
        If selNodes.Count <> 1 Then Exit Sub
        Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode = selNodes(0)
        Dim ind As Integer = tl.GetNodeIndex(nd)
        If ind > 0 Then
            tl.SetNodeIndex(nd, ind - 1)
        End If
        UpdateDataFromTreelist(tl, isCharacter)
    End Sub

    ''' <summary>
    ''' Mirror of MoveUpNode: the last node (index Count - 1) stays in place, and the working
    ''' dictionary is rebuilt in either case.
    ''' </summary>
    Private Sub MoveDownNode(ByRef tl As DevExpress.XtraTreeList.TreeList, ByVal isCharacter As Boolean)
        Dim selNodes As DevExpress.XtraTreeList.TreeListMultiSelection = tl.Selection
        If selNodes Is Nothing OrElse selNodes.Count = 0 Then Exit Sub
        If selNodes.Count <> 1 Then Exit Sub
        Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode = selNodes(0)
        Dim ind As Integer = tl.GetNodeIndex(nd)
        If ind < tl.Nodes.Count - 1 Then
            tl.SetNodeIndex(nd, ind + 1)
        End If
        UpdateDataFromTreelist(tl, isCharacter)
    End Sub
    ''' <summary>
    ''' Replaces the working entries of the current key and spec with entries rebuilt from the list
    ''' in its shown order. specName is set only at level 1; at level 0 it stays "" and the root's
    ''' own text is used as the key.
    ''' </summary>
    Private Sub UpdateDataFromTreelist(ByVal tl As DevExpress.XtraTreeList.TreeList, ByVal isCharacter As Boolean)
        Dim typename As String = ""
        Dim specName As String = ""
        If tvType.SelectedNode IsNot Nothing Then
            typename = tvType.SelectedNode.Text
            If tvType.SelectedNode.Level = 1 Then
                specName = tvType.SelectedNode.Parent.Text
            End If
        End If
        If String.IsNullOrWhiteSpace(typename) Then Exit Sub
        If isCharacter Then
            Dim characterArr As ArrayList = GetTreelistNodeData(tl, True, typename, specName)
            ' The key must already exist in the working dictionary; otherwise the rebuilt list is
            ' dropped and nothing changes.
            If m_dicChangeCharacter.ContainsKey(typename) Then
                Dim arr As ArrayList = m_dicChangeCharacter(typename)
                Dim arr2 As New ArrayList
                ' Matching entries are collected first and removed in a second loop, because
                ' removing from an ArrayList while For Each walks it throws
                ' InvalidOperationException.
                For Each lst As ReportCharacter In arr
                    If lst.specName = specName Then
                        arr2.Add(lst)
                    End If
                Next
                For Each lst As ReportCharacter In arr2
                    arr.Remove(lst)
                Next
                ' The rebuilt entries are appended after the other specs' entries; their order
                ' lives in orderIndex, not in their position in the list.
                arr.AddRange(characterArr)
            End If

        Else
            ' Count items are rebuilt the same way, keeping only order and state from the list.
            Dim countItemArr As ArrayList = GetTreelistNodeData(tl, False, typename, specName)
            If m_dicChangeCountItem.ContainsKey(typename) Then
                Dim arr As ArrayList = m_dicChangeCountItem(typename)
                Dim arr2 As New ArrayList
                For Each lst As ReportCountItem In arr
                    If lst.specName = specName Then
                        arr2.Add(lst)
                    End If
                Next
                For Each lst As ReportCountItem In arr2
                    arr.Remove(lst)
                Next
                arr.AddRange(countItemArr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' True routes the move to the character list and the character working dictionary; the
    ''' count-item buttons pass False.
    ''' </summary>
    Private Sub btnCharacterUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCharacterUp.Click
        MoveUpNode(tlCharacter, True)
    End Sub

    Private Sub btnCharacterDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCharacterDown.Click
        MoveDownNode(tlCharacter, True)
    End Sub

    Private Sub btnCountItemUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCountItemUp.Click
        MoveUpNode(tlCountItem, False)
    End Sub

    Private Sub btnCountItemDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCountItemDown.Click
        MoveDownNode(tlCountItem, False)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' For each working key, the snapshot's list is replaced by the working list object itself, but
    ''' only if the snapshot already has that key; the list is written to the ins_ table in either
    ''' case. Afterwards both dictionaries share these list objects.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        For Each typename As String In m_dicChangeCharacter.Keys
            Dim characterArr As ArrayList = m_dicChangeCharacter(typename)
            If m_dicCharacter.ContainsKey(typename) Then
                m_dicCharacter.Remove(typename)
                m_dicCharacter.Add(typename, characterArr)
            End If
            ' Only orderIndex and state are written, through UpdateData; all other columns keep
            ' their stored values.
            UpdateData("ins_userdefine_report_character", characterArr, True)
        Next

        For Each typename As String In m_dicChangeCountItem.Keys
            Dim countItemArr As ArrayList = m_dicChangeCountItem(typename)
            If m_dicCountItem.ContainsKey(typename) Then
                m_dicCountItem.Remove(typename)
                m_dicCountItem.Add(typename, countItemArr)
            End If
            UpdateData("ins_userdefine_report_countitem", countItemArr, False)
        Next

        ' DialogResult.Yes marks a confirmed close; the cancel button only closes the form and
        ' sets no result itself.
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds one entry per list node in shown order. Returns Nothing when the list is empty or
    ''' classname is blank.
    ''' </summary>
    Private Function GetTreelistNodeData(ByVal tl As DevExpress.XtraTreeList.TreeList, ByVal isCharacter As Boolean, ByVal classname As String, ByVal specName As String) As ArrayList
        If tl Is Nothing OrElse tl.Nodes.Count = 0 Then Return Nothing
        If String.IsNullOrWhiteSpace(classname) Then Return Nothing
        Dim arr As New ArrayList

        For Each nd As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            If isCharacter Then
                ' A snapshot entry with the same key, name and spec is taken through its ToCopy
                ' result; when there is none, a new entry gets its id from GetCharacterId.
                Dim character As ReportCharacter = GetCharacterModel(classname, nd.GetDisplayText(0), specName)
                If character Is Nothing Then
                    character = New ReportCharacter
                    character.id = GetCharacterId(classname, nd.GetDisplayText(0))
                    character.characterName = nd.GetDisplayText(0)
                    character.specName = specName
                    character.typename = classname
                End If
                ' orderIndex is the node's zero-based position; state takes the CheckState value,
                ' so unchecked stores 0, checked 1 and indeterminate 2.
                character.orderIndex = tl.GetNodeIndex(nd)
                character.state = nd.CheckState
                Dim isExist As Boolean = False
                ' The report settings are copied from the snapshot entry with the same name and
                ' spec, which is the entry GetCharacterModel matched when it found one.
                If m_dicCharacter IsNot Nothing AndAlso m_dicCharacter.ContainsKey(classname) Then
                    Dim characterArr As ArrayList = m_dicCharacter(classname)
                    For Each lst As ReportCharacter In characterArr
                        If lst.characterName = character.characterName AndAlso lst.specName = character.specName Then
                            character.isTotal = lst.isTotal
                            character.totalIndex = lst.totalIndex
                            character.ascending = lst.ascending
                            character.isFilter = lst.isFilter
                            character.filterSymbol = lst.filterSymbol
                            character.filterValue = lst.filterValue
                            character.isParameter = lst.isParameter
                            character.parameterValue = lst.parameterValue
                            character.parameterUnit = lst.parameterUnit
                            character.isUnion = lst.isUnion
                            character.totalMode = lst.totalMode
                            isExist = True
                            Exit For
                        End If
                    Next
                End If
                ' A name not in the snapshot gets default settings, with totalIndex following its
                ' position: the third node gets orderIndex 2 and totalIndex 2.
                If isExist = False Then
                    character.isTotal = 0
                    character.totalIndex = character.orderIndex
                    character.ascending = 1
                    character.isFilter = 0
                    character.filterSymbol = ""
                    character.filterValue = ""
                    character.isParameter = 0
                    character.parameterValue = ""
                    character.parameterUnit = ""
                    character.isUnion = 0
                    character.totalMode = 0
                End If
                arr.Add(character)
            Else
                ' Count items have no report settings, so only order and state are taken from the
                ' list.
                Dim countItem As ReportCountItem = GetCountItemModel(classname, nd.GetDisplayText(0), specName)
                If countItem Is Nothing Then
                    countItem = New ReportCountItem
                    ' Unlike the character id lookup, this one also matches the spec.
                    countItem.id = GetCountItemId(classname, nd.GetDisplayText(0), specName)
                    countItem.countItem = nd.GetDisplayText(0)
                    countItem.specName = specName
                    countItem.typename = classname
                End If
                countItem.orderIndex = tl.GetNodeIndex(nd)
                countItem.state = nd.CheckState
                arr.Add(countItem)
            End If
        Next
        Return arr
    End Function

    ''' <summary>
    ''' Looks for an id by name only, across every spec under classname, and the first match wins;
    ''' when there is none, and also for blank input, the largest id in the ins_ character table is
    ''' returned.
    ''' </summary>
    Private Function GetCharacterId(ByVal classname As String, ByVal characterName As String) As Integer
        If String.IsNullOrWhiteSpace(classname) OrElse String.IsNullOrWhiteSpace(characterName) Then
            Return GetTableMaxId("ins_userdefine_report_character")
        End If
        If m_dicCharacter.ContainsKey(classname) Then
            Dim characterArr As ArrayList = m_dicCharacter(classname)
            For Each lst As ReportCharacter In characterArr
                If lst.characterName = characterName Then
                    Return lst.id
                End If
            Next
        End If
        Return GetTableMaxId("ins_userdefine_report_character")
    End Function

    ''' <summary>
    ''' Returns the ToCopy result of the first snapshot entry matching name and spec, or Nothing;
    ''' GetTreelistNodeData then changes order and state on what it gets.
    ''' </summary>
    Private Function GetCharacterModel(ByVal classname As String, ByVal characterName As String, ByVal specName As String) As ReportCharacter
        If m_dicCharacter.ContainsKey(classname) Then
            Dim characterArr As ArrayList = m_dicCharacter(classname)
            For Each lst As ReportCharacter In characterArr
                If lst.characterName = characterName AndAlso lst.specName = specName Then
                    Return lst.ToCopy()
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks for an id by count-item name and spec under classname; otherwise, and for blank input,
    ''' returns the largest id in the ins_ count-item table.
    ''' </summary>
    Private Function GetCountItemId(ByVal classname As String, ByVal countItem As String, ByVal specName As String) As Integer
        If String.IsNullOrWhiteSpace(classname) OrElse String.IsNullOrWhiteSpace(countItem) Then
            Return GetTableMaxId("ins_userdefine_report_countitem")
        End If
        If m_dicCountItem.ContainsKey(classname) Then
            Dim countItemArr As ArrayList = m_dicCountItem(classname)
            For Each lst As ReportCountItem In countItemArr
                If lst.countItem = countItem AndAlso lst.specName = specName Then
                    Return lst.id
                End If
            Next
        End If
        Return GetTableMaxId("ins_userdefine_report_countitem")
    End Function

    ''' <summary>
    ''' Returns the ToCopy result of the first snapshot count item matching name and spec, or
    ''' Nothing.
    ''' </summary>
    Private Function GetCountItemModel(ByVal classname As String, ByVal countItem As String, ByVal specName As String) As ReportCountItem
        If m_dicCountItem.ContainsKey(classname) Then
            Dim countItemArr As ArrayList = m_dicCountItem(classname)
            For Each lst As ReportCountItem In countItemArr
                If lst.countItem = countItem AndAlso lst.specName = specName Then
                    Return lst.ToCopy()
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the value of max(id) in the first cell of the first row, or -1 when no DataSet or
    ''' table comes back.
    ''' </summary>
    Private Function GetTableMaxId(ByVal tableName As String) As Integer
        Dim sqlstr As String = "select max(id) from " & tableName
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlstr, ds, "")
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return -1
        Return ds.Tables(0).Rows(0)(0)
    End Function

    ''' <summary>
    ''' Doubles each single quote so that the value stays one quoted SQL literal: "it's" becomes
    ''' "it''s". Nothing gives "", and DBNull gives "" through its ToString.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return value.ToString().Replace("'", "''")
    End Function

    ''' <summary>
    ''' Turns a value into a culture-independent number or "": whole numbers are tried first ("12"
    ''' gives "12"), then floats in round-trip form ("2.50" gives "2.5"); Nothing, DBNull, NaN,
    ''' infinities and text such as "abc" give "".
    ''' </summary>
    Private Shared Function SqlNumber(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Dim text As String = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture).Trim()
        Dim whole As Long
        If Long.TryParse(text, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, whole) Then
            Return whole.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Dim number As Double
        If Double.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, number) AndAlso Not Double.IsNaN(number) AndAlso Not Double.IsInfinity(number) Then
            Return number.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Sends one UPDATE per entry, setting only orderIndex and state on rows matched by spec,
    ''' typename and name; an entry with no matching row changes nothing.
    ''' </summary>
    Private Sub UpdateData(ByVal tableName As String, ByVal arr As ArrayList, ByVal isCharacter As Boolean)
        If arr Is Nothing OrElse arr.Count = 0 Then Return
        Dim sqlstr As String = ""
        If isCharacter Then

            ' The text values pass through SqlText, while orderIndex and state are integers put
            ' straight into the statement.
            For Each lst As ReportCharacter In arr
                sqlstr = String.Format("update " & tableName & " set orderIndex={0},state={1} where specName='{2}' and typename='{3}' and characterName='{4}'", lst.orderIndex, lst.state, SqlText(lst.specName), SqlText(lst.typename), SqlText(lst.characterName))
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            Next
        Else
            For Each lst As ReportCountItem In arr
                sqlstr = String.Format("update " & tableName & " set orderIndex={0},state={1} where specName='{2}' and typename='{3}' and countItem='{4}'", lst.orderIndex, lst.state, SqlText(lst.specName), SqlText(lst.typename), SqlText(lst.countItem))
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets totalMode on every row of the instance character table, since the statement has no
    ''' WHERE clause.
    ''' </summary>
    Public Sub ModifyTotalMode(ByVal zdyhzMode As Integer)
        Dim sqlstr As String = ""
        sqlstr = String.Format("update ins_userdefine_report_character set totalMode={0}", zdyhzMode)
        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Sets isUnion on every row of the instance character table, again without a WHERE clause.
    ''' </summary>
    Public Sub ModifyUnionMode(ByVal unionMode As Integer)
        Dim sqlstr As String = ""
        sqlstr = String.Format("update ins_userdefine_report_character set isUnion={0}", unionMode)
        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Writes parameterValue only on rows that match spec, typename and characterName.
    ''' </summary>
    Public Sub ModifyParameterValue(ByVal specName As String, ByVal classname As String, ByVal characterName As String, ByVal paramVal As String)
        Dim sqlstr As String = ""
        sqlstr = String.Format("update ins_userdefine_report_character set parameterValue='{0}' where specName='{1}' and typename='{2}' and characterName='{3}'", SqlText(paramVal), SqlText(specName), SqlText(classname), SqlText(characterName))
        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Writes isFilter, filterSymbol and filterValue on rows that match spec, typename and
    ''' characterName; the two text values pass through SqlText.
    ''' </summary>
    Public Sub ModifyFilterValue(ByVal specName As String, ByVal classname As String, ByVal characterName As String, ByVal isFilter As Integer, ByVal filterSymbol As String, ByVal filterValue As String)
        Dim sqlstr As String = ""
        sqlstr = String.Format("update ins_userdefine_report_character set isFilter={0},filterSymbol='{1}',filterValue='{2}' where specName='{3}' and typename='{4}' and characterName='{5}'", isFilter, SqlText(filterSymbol), SqlText(filterValue), SqlText(specName), SqlText(classname), SqlText(characterName))
        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Writes orderIndex, isTotal, totalIndex and ascending on rows that match spec, typename and
    ''' characterName.
    ''' </summary>
    Public Sub ModifyOrderValue(ByVal specName As String, ByVal classname As String, ByVal characterName As String, ByVal orderIndex As Integer, ByVal isTotal As Integer, ByVal totalIndex As Integer, ByVal ascending As Integer)
        Dim sqlstr As String = ""
        sqlstr = String.Format("update ins_userdefine_report_character set orderIndex={0},isTotal={1}, totalIndex={2},ascending={3} where specName='{4}' and typename='{5}' and characterName='{6}'", orderIndex, isTotal, totalIndex, ascending, SqlText(specName), SqlText(classname), SqlText(characterName))
        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Uses only the first selected node and only while a level-1 tree node is current. For the
    ''' matching snapshot entry, it enables the parameter button when isParameter is 1 and sets that
    ''' entry's state to 1, and otherwise disables it and sets state 0; this changes memory only.
    ''' </summary>
    Private Sub tlCharacter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlCharacter.Click

        If tlCharacter.Selection Is Nothing OrElse tlCharacter.Selection.Count = 0 Then Exit Sub

        Dim selNode As DevExpress.XtraTreeList.Nodes.TreeListNode = tlCharacter.Selection.Item(0)
        If tvType IsNot Nothing AndAlso tvType.SelectedNode IsNot Nothing AndAlso tvType.SelectedNode.Level = 1 Then
            Dim typename = tvType.SelectedNode.Text
            Dim specName = tvType.SelectedNode.Parent.Text
            If m_dicCharacter IsNot Nothing AndAlso m_dicCharacter.ContainsKey(typename) Then
                Dim arrList As ArrayList = m_dicCharacter(typename)
                ' Item(0) is the value of the node's first column, the entry name shown in the
                ' list.
                Dim characterName As String = selNode.Item(0)
                For Each lst As ReportCharacter In arrList
                    If lst.specName = specName AndAlso lst.characterName = characterName Then
                        If lst.isParameter = 1 Then
                            btnParamSetting.Enabled = True
                            lst.state = 1
                        Else
                            btnParamSetting.Enabled = False
                            lst.state = 0
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the parameter dialog modally and hands it the snapshot dictionary itself, so the
    ''' dialog works on the same entry objects; it expects a selected tree node that has a parent.
    ''' </summary>
    Private Sub btnParamSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParamSetting.Click
        If tlCharacter.Selection Is Nothing OrElse tlCharacter.Selection.Count = 0 Then Exit Sub

        Dim selNode As DevExpress.XtraTreeList.Nodes.TreeListNode = tlCharacter.Selection.Item(0)
        Dim typename = tvType.SelectedNode.Text
        Dim specName = tvType.SelectedNode.Parent.Text
        Dim samplasss As New ParameterSettingFrm
        samplasss.m_dicCharacter = m_dicCharacter
        samplasss.m_classname = typename
        samplasss.m_characterName = selNode.Item(0)
        samplasss.ShowDialog()
    End Sub

    ''' <summary>
    ''' Copies the .cxa file that sits next to the current document to the chosen target,
    ''' overwriting it, and reports failure when there is no such file; the target name comes from
    ''' the save dialog.
    ''' </summary>
    Private Sub btnExportZdyhzStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportZdyhzStyle.Click
        Dim dlg As New SaveFileDialog
        With dlg
            .Filter = "样板文件(*.cxa,*.CXA)|*.cxa;*.CXA"
            .DefaultExt = "cxa"
            .Title = "导出自定义报表设置样板"
            .FileName = "自定义报表设置样板"
        End With

        If dlg.ShowDialog() = DialogResult.Cancel Then
            Return
        End If

        Dim sampleName As String = m_doc.PathName

        '将文件另存。
        Dim filename As String = My.Computer.FileSystem.GetName(sampleName)
        If filename IsNot Nothing AndAlso filename.Length > 0 Then
            filename = filename.Replace("rvt", "cxa")
        End If

        ' The source path is the document path with ".rvt" replaced by ".cxa": "a.rvt" becomes
        ' "a.cxa". Every ".rvt" in the path is replaced, not only the extension.
        sampleName = sampleName.Replace(".rvt", ".cxa")
        If System.IO.File.Exists(sampleName) = True Then
            System.IO.File.Copy(sampleName, dlg.FileName, True)
            MsgBox("导出成功", MsgBoxStyle.OkOnly, "提示")
        Else
            MsgBox("导出失败", MsgBoxStyle.OkOnly, "提示")
        End If
    End Sub

    ''' <summary>
    ''' Reads both tables from the chosen template through a separate connection, replaces the
    ''' matching ins_ tables in g_db with those rows, then reloads the dictionaries and refreshes
    ''' the lists and the result form.
    ''' </summary>
    Private Sub btnImportZdyhzStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportZdyhzStyle.Click
        Dim dia As New OpenFileDialog()
        With dia
            .Title = "导入自定义报表设置样板"
            .Filter = "样板文件(*.cxa,*.CXA)|*.cxa;*.CXA"
            .Multiselect = False
        End With
        If dia.ShowDialog() = DialogResult.Cancel Then
            Return
        End If
        Try
            Dim db As New SqlDB.DbClass
            db.DbLogin(dia.FileName, "<template-db-password>")

            '2.0改为从样板中读取
            Dim sqlstr As String = "select * from ins_userdefine_report_character"

            Dim dsSource As DataSet = Nothing
            db.QueryInterfacePara(sqlstr, dsSource, "")
            ' The delete happens only when the template read returned a DataSet, so a failed read
            ' leaves the current rows alone; the INSERT uses positional VALUES, so its 17 values
            ' must follow the table's column order.
            If dsSource IsNot Nothing Then
                sqlstr = "delete from ins_userdefine_report_character"
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                For Each dataSR As DataRow In dsSource.Tables(0).Rows
                    ' Numbers go through SqlNumber and texts through SqlText, so a number column
                    ' that cannot be parsed is written as an empty slot in the statement.
                    sqlstr = String.Format("insert into ins_userdefine_report_character values({0},'{1}','{2}','{3}',{4},{5},{6},{7},{8},{9},'{10}','{11}',{12},'{13}','{14}',{15},{16})", _
                                           SqlNumber(dataSR("id")), SqlText(dataSR("specName")), SqlText(dataSR("typename")), SqlText(dataSR("characterName")), SqlNumber(dataSR("orderIndex")), SqlNumber(dataSR("state")), SqlNumber(dataSR("isTotal")), SqlNumber(dataSR("totalIndex")), _
                                           SqlNumber(dataSR("ascending")), SqlNumber(dataSR("isFilter")), SqlText(dataSR("filterSymbol")), SqlText(dataSR("filterValue")), SqlNumber(dataSR("isParameter")), SqlText(dataSR("parameterValue")), SqlText(dataSR("parameterUnit")), SqlNumber(dataSR("isUnion")), SqlNumber(dataSR("totalMode")))
                    g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                Next
            End If

            sqlstr = "select * from ins_userdefine_report_countitem"
            dsSource = Nothing
            db.QueryInterfacePara(sqlstr, dsSource, "")
            ' Count items are replaced the same way, with six positional values per row.
            If dsSource IsNot Nothing Then
                sqlstr = "delete from ins_userdefine_report_countitem"
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                For Each dataSR As DataRow In dsSource.Tables(0).Rows
                    ' orderIndex for count items is written through SqlText inside quotes, while
                    ' UpdateInstanceCharacterData writes it unquoted as a number.
                    sqlstr = String.Format("insert into ins_userdefine_report_countitem values({0},'{1}','{2}','{3}','{4}',{5})", _
                                         SqlNumber(dataSR("id")), SqlText(dataSR("specName")), SqlText(dataSR("typename")), SqlText(dataSR("countItem")), SqlText(dataSR("orderIndex")), SqlNumber(dataSR("state")))
                    g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                Next
            End If
            MsgBox("导入成功", MsgBoxStyle.OkOnly, "提示")

            '重新读取数据
            Dim typename As String = ""
            ' After the tables are rewritten, the key comes from the tree selection as in the
            ' other handlers and the spec from the selected node's parent, and both lists are
            ' rebound from the snapshot.
            If tvType IsNot Nothing AndAlso tvType.Nodes.Count > 0 Then
                If tvType.SelectedNode IsNot Nothing Then
                    If tvType.SelectedNode.Level = 1 Then
                        typename = tvType.SelectedNode.Text
                    Else
                        typename = tvType.SelectedNode.Nodes(0).Text
                    End If
                    ' Snapshot and working copies are both reloaded from the rewritten tables, so
                    ' they hold the same values again.
                    LoadCharacterData(True, m_dicCharacter)
                    LoadCountItemData(True, m_dicCountItem)
                    LoadCharacterData(True, m_dicChangeCharacter)
                    LoadCountItemData(True, m_dicChangeCountItem)
                    Dim specName As String = tvType.SelectedNode.Parent.Text
                    BindCharacterNodes(specName, typename, m_dicCharacter, tlCharacter)
                    BindCountItemNodes(specName, typename, m_dicCountItem, tlCountItem)
                End If
            End If

            ' The result form reloads its data and repaints so that it reflects the imported
            ' settings.
            If s_resultFrm IsNot Nothing Then
                s_resultFrm.InitData()
                s_resultFrm.RepaintData()
            End If

        Catch ex As Exception
            ' Any exception in the block, including one thrown after the tables were already
            ' rewritten, lands here and shows the same message.
            MsgBox("当前样板不存在,无法导入", MsgBoxStyle.OkOnly, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' Needs non-empty defaults. Default states are copied into the snapshot for the current key
    ''' and spec, the whole ins_ count-item table is rewritten from the snapshot, the working copy
    ''' is reloaded from that table, and the list is rebound from the snapshot.
    ''' </summary>
    Private Sub btnResetCountItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetCountItem.Click
        If m_dicDefaultCountItem Is Nothing OrElse m_dicDefaultCountItem.Count = 0 Then Exit Sub
        Dim typename As String = ""
        Dim specName As String = ""
        If tvType IsNot Nothing AndAlso tvType.Nodes.Count > 0 Then
            If tvType.SelectedNode Is Nothing Then Exit Sub
            ' At level 1 the node is the key and its parent the spec; at level 0 the first child
            ' is the key and the root itself the spec.
            If tvType.SelectedNode.Level = 1 Then
                typename = tvType.SelectedNode.Text
                specName = tvType.SelectedNode.Parent.Text
            Else
                typename = tvType.SelectedNode.Nodes(0).Text
                specName = tvType.SelectedNode.Text
            End If
            ModifyCountItemState(specName, typename, m_dicDefaultCountItem, m_dicCountItem)
            ' Flags False and True mean only the count-item table is deleted and rewritten.
            UpdateInstanceCharacterData(m_dicCharacter, False, m_dicCountItem, True)
            LoadCountItemData(True, m_dicChangeCountItem)
            BindCountItemNodes(specName, typename, m_dicCountItem, tlCountItem)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the count-item reset, applied to characters: the defaults' states go into the
    ''' snapshot, the ins_ character table is rewritten, and the working copy is reloaded.
    ''' </summary>
    Private Sub btnResetCharacter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetCharacter.Click
        If m_dicDefualtCharacter Is Nothing OrElse m_dicDefualtCharacter.Count = 0 Then Exit Sub
        Dim typename As String = ""
        Dim specName As String = ""
        If tvType IsNot Nothing AndAlso tvType.Nodes.Count > 0 Then
            If tvType.SelectedNode Is Nothing Then Exit Sub
            If tvType.SelectedNode.Level = 1 Then
                typename = tvType.SelectedNode.Text
                specName = tvType.SelectedNode.Parent.Text
            Else
                typename = tvType.SelectedNode.Nodes(0).Text
                specName = tvType.SelectedNode.Text
            End If
            ModifyCharacterState(specName, typename, m_dicDefualtCharacter, m_dicCharacter)
            ' Only the character table is rewritten here, because the count-item flag is False.
            UpdateInstanceCharacterData(m_dicCharacter, True, m_dicCountItem, False)
            LoadCharacterData(True, m_dicChangeCharacter)
            BindCharacterNodes(specName, typename, m_dicCharacter, tlCharacter)
        End If
    End Sub
    ''' <summary>
    ''' Overload used by the reset-all button: for each default key that also exists in the
    ''' snapshot, each default entry copies its state to the first snapshot entry with the same spec
    ''' and name; snapshot entries without a default partner keep their state.
    ''' </summary>
    Private Sub ModifyCharacterState(ByVal dicDefaultCharacter As Dictionary(Of String, ArrayList), ByRef dicCharacter As Dictionary(Of String, ArrayList))
        If dicDefaultCharacter Is Nothing OrElse dicCharacter Is Nothing Then Exit Sub
        For Each key As String In dicDefaultCharacter.Keys
            If dicCharacter.ContainsKey(key) = False Then
                Continue For
            End If
            Dim defualtCharacter As ArrayList = dicDefaultCharacter(key)
            Dim changeCharacter As ArrayList = dicCharacter(key)
            For Each lst As ReportCharacter In defualtCharacter
                For Each lst2 As ReportCharacter In changeCharacter
                    If lst.specName = lst2.specName AndAlso lst.characterName = lst2.characterName Then
                        lst2.state = lst.state
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Count-item version of the all-keys overload, matching entries on spec and countItem name.
    ''' </summary>
    Private Sub ModifyCountItemState(ByVal dicDefaultCountItem As Dictionary(Of String, ArrayList), ByRef dicCountItem As Dictionary(Of String, ArrayList))
        If dicDefaultCountItem Is Nothing OrElse dicCountItem Is Nothing Then Exit Sub
        For Each key As String In dicDefaultCountItem.Keys
            If dicCountItem.ContainsKey(key) = False Then
                Continue For
            End If
            Dim defualtCountItem As ArrayList = dicDefaultCountItem(key)
            Dim changeCountItem As ArrayList = dicCountItem(key)
            For Each lst As ReportCountItem In defualtCountItem
                For Each lst2 As ReportCountItem In changeCountItem
                    If lst.specName = lst2.specName AndAlso lst.countItem = lst2.countItem Then
                        lst2.state = lst.state
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Single-key overload: a snapshot entry matches when its spec equals the specName argument and
    ''' its name equals the default entry's name; the default entry's own spec is not compared, so
    ''' when several defaults share a name the last one processed wins.
    ''' </summary>
    Private Sub ModifyCharacterState(ByVal specName As String, ByVal typeName As String, ByVal dicDefaultCharacter As Dictionary(Of String, ArrayList), ByRef dicCharacter As Dictionary(Of String, ArrayList))
        If dicDefaultCharacter Is Nothing OrElse dicCharacter Is Nothing Then Exit Sub
        If dicDefaultCharacter.ContainsKey(typeName) = False Then Exit Sub
        If dicCharacter.ContainsKey(typeName) = False Then Exit Sub
        Dim defualtCharacter As ArrayList = dicDefaultCharacter(typeName)
        Dim changeCharacter As ArrayList = dicCharacter(typeName)
        For Each lst As ReportCharacter In defualtCharacter
            For Each lst2 As ReportCharacter In changeCharacter
                If specName = lst2.specName AndAlso lst.characterName = lst2.characterName Then
                    lst2.state = lst.state
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Count-item single-key overload with the same matching rule: the snapshot spec is compared
    ''' with the argument, not with the default entry's spec.
    ''' </summary>
    Private Sub ModifyCountItemState(ByVal specName As String, ByVal typeName As String, ByVal dicDefaultCountItem As Dictionary(Of String, ArrayList), ByRef dicCountItem As Dictionary(Of String, ArrayList))
        If dicDefaultCountItem Is Nothing OrElse dicCountItem Is Nothing Then Exit Sub
        If dicDefaultCountItem.ContainsKey(typeName) = False Then Exit Sub
        If dicCountItem.ContainsKey(typeName) = False Then Exit Sub
        Dim defualtCountItem As ArrayList = dicDefaultCountItem(typeName)
        Dim changeCountItem As ArrayList = dicCountItem(typeName)
        For Each lst As ReportCountItem In defualtCountItem
            For Each lst2 As ReportCountItem In changeCountItem
                If lst2.specName = specName AndAlso lst.countItem = lst2.countItem Then
                    lst2.state = lst.state
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rewrites whole tables from the dictionaries: all rows are deleted, then one row is inserted
    ''' per entry in dictionary order. A table whose flag is False or whose dictionary is empty is
    ''' left untouched, with no delete.
    ''' </summary>
    Private Sub UpdateInstanceCharacterData(ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal isCharacter As Boolean, ByVal dicCountItem As Dictionary(Of String, ArrayList), ByVal isCountItem As Boolean)
        Dim sqlstr As String = ""
        If isCharacter Then
            If dicCharacter IsNot Nothing AndAlso dicCharacter.Count > 0 Then
                sqlstr = "delete from ins_userdefine_report_character"
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                For Each characterArr As ArrayList In dicCharacter.Values
                    If characterArr Is Nothing OrElse characterArr.Count = 0 Then Continue For
                    For Each character As ReportCharacter In characterArr
                        ' 17 positional values in the same column order as the template import,
                        ' with texts through SqlText and numbers written directly.
                        sqlstr = String.Format("insert into ins_userdefine_report_character values({0},'{1}','{2}','{3}',{4},{5},{6},{7},{8},{9},'{10}','{11}',{12},'{13}','{14}',{15},{16})", _
                                               character.id, SqlText(character.specName), SqlText(character.typename), SqlText(character.characterName), character.orderIndex, character.state, character.isTotal, character.totalIndex, _
                                               character.ascending, character.isFilter, SqlText(character.filterSymbol), SqlText(character.filterValue), character.isParameter, SqlText(character.parameterValue), SqlText(character.parameterUnit), character.isUnion, character.totalMode)
                        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                    Next
                Next
            End If
        End If

        If isCountItem Then
            If dicCountItem IsNot Nothing AndAlso dicCountItem.Count > 0 Then
                sqlstr = "delete from ins_userdefine_report_countitem"
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                For Each countItemArr As ArrayList In dicCountItem.Values
                    If countItemArr Is Nothing OrElse countItemArr.Count = 0 Then Continue For
                    For Each countItem As ReportCountItem In countItemArr
                        ' Six positional values per count item, with orderIndex and state written
                        ' as numbers.
                        sqlstr = String.Format("insert into ins_userdefine_report_countitem values({0},'{1}','{2}','{3}',{4},{5})", _
                                               countItem.id, SqlText(countItem.specName), SqlText(countItem.typename), SqlText(countItem.countItem), countItem.orderIndex, countItem.state)
                        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' CheckAll checks every node in the list.
    ''' </summary>
    Private Sub CheckAllNodes(ByRef tl As DevExpress.XtraTreeList.TreeList)
        If tl Is Nothing Then Exit Sub
        tl.CheckAll()
    End Sub

    ''' <summary>
    ''' UncheckAll clears the check on every node in the list.
    ''' </summary>
    Private Sub UnCheckAllNodes(ByRef tl As DevExpress.XtraTreeList.TreeList)
        If tl Is Nothing Then Exit Sub
        tl.UncheckAll()
    End Sub

    ''' <summary>
    ''' Flips the Checked value of each top-level node one by one.
    ''' </summary>
    Private Sub CheckOpposite(ByRef tl As DevExpress.XtraTreeList.TreeList)
        If tl Is Nothing Then Exit Sub
        For Each nd As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            nd.Checked = Not nd.Checked
        Next
    End Sub
    ''' <summary>
    ''' After a bulk check change the character working dictionary is synced explicitly from all
    ''' nodes; the three count-item menu handlers below do the same for their list.
    ''' </summary>
    Private Sub 全选ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全选ToolStripMenuItem.Click
        CheckAllNodes(tlCharacter)
        ChangeCharacterDataState(tlCharacter, m_dicChangeCharacter)
    End Sub

    Private Sub 全清ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全清ToolStripMenuItem.Click
        UnCheckAllNodes(tlCharacter)
        ChangeCharacterDataState(tlCharacter, m_dicChangeCharacter)
    End Sub

    Private Sub 反选ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 反选ToolStripMenuItem.Click
        CheckOpposite(tlCharacter)
        ChangeCharacterDataState(tlCharacter, m_dicChangeCharacter)
    End Sub

    Private Sub 全选ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全选ToolStripMenuItem1.Click
        CheckAllNodes(tlCountItem)
        ChangeCountItemDataState(tlCountItem, m_dicChangeCountItem)
    End Sub

    Private Sub 全清ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全清ToolStripMenuItem1.Click
        UnCheckAllNodes(tlCountItem)
        ChangeCountItemDataState(tlCountItem, m_dicChangeCountItem)
    End Sub

    Private Sub 反选ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 反选ToolStripMenuItem1.Click
        CheckOpposite(tlCountItem)
        ChangeCountItemDataState(tlCountItem, m_dicChangeCountItem)
    End Sub

    ''' <summary>
    ''' Needs both default dictionaries to be non-empty. States for every key are reset in both
    ''' snapshots, both ins_ tables are rewritten and both working copies reloaded before the tree
    ''' selection is checked, so these changes happen even with no node selected; the lists are
    ''' rebound only when one is.
    ''' </summary>
    Private Sub btnResetAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetAll.Click
        If m_dicDefualtCharacter Is Nothing OrElse m_dicDefualtCharacter.Count = 0 OrElse m_dicDefaultCountItem Is Nothing OrElse m_dicDefaultCountItem.Count = 0 Then Exit Sub
        ModifyCharacterState(m_dicDefualtCharacter, m_dicCharacter)
        ModifyCountItemState(m_dicDefaultCountItem, m_dicCountItem)
        UpdateInstanceCharacterData(m_dicCharacter, True, m_dicCountItem, True)
        LoadCharacterData(True, m_dicChangeCharacter)
        LoadCountItemData(True, m_dicChangeCountItem)
        Dim typename As String = ""
        Dim specName As String = ""
        If tvType IsNot Nothing AndAlso tvType.Nodes.Count > 0 Then
            If tvType.SelectedNode Is Nothing Then Exit Sub
            If tvType.SelectedNode.Level = 1 Then
                typename = tvType.SelectedNode.Text
            Else
                typename = tvType.SelectedNode.Nodes(0).Text
            End If
            ' The spec is taken from the selected node's parent in both branches.
            specName = tvType.SelectedNode.Parent.Text
            BindCharacterNodes(specName, typename, m_dicCharacter, tlCharacter)
            BindCountItemNodes(specName, typename, m_dicCountItem, tlCountItem)
        End If
    End Sub
End Class
