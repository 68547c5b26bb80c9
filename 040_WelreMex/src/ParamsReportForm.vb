' Shows a report of elements whose type names a replace operation changed or left unchanged, and
' lets the user rename them from the grid. The flat TreeNodeItem list `_treeListData` holds all
' the state. Root IDs -1, -2 and -3 mark changed elements, unchanged elements and chosen
' parameters, and each child points to its root through ParentID. That list is copied into
' `_dtSource` for the tree grid and, after edits, copied back and saved to document storage.
' Opening the form highlights unchanged elements in the active view, and closing it resets that
' highlight. The refresh button changes element types to the names typed in the Tag1 column.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors.Controls
Imports System.ComponentModel
Imports RevitDevHelper

Public Class ParamsReportForm
    ''' <summary>
    ''' Provides the target type, the real results, the selected or collected element ids, the
    ''' available types and each element's level.
    ''' </summary>
    Private _replaceBll As ElementReplaceBLL
    Private doc As Autodesk.Revit.DB.Document = RevitData.Revit.Doc
    ''' <summary>
    ''' Parameter nodes chosen by the user; each Tag becomes a column name and each ID is cast to a
    ''' BuiltInParameter.
    ''' </summary>
    Private _listParams As List(Of TreeNodeItem) = New List(Of TreeNodeItem)
    Private _treeListData As List(Of TreeNodeItem) = New List(Of TreeNodeItem)
    ''' <summary>
    ''' Flat table bound to treeReport; its ID and ParentID columns build the hierarchy and its Tag1
    ''' column carries the type name to apply.
    ''' </summary>
    Private _dtSource As DataTable = New DataTable
    Private _allElementCount As Integer = 0
    ''' <summary>
    ''' Number of items under the changed root, recomputed by RefreshFormView.
    ''' </summary>
    Private _handledElemCount As Integer = 0
    ''' <summary>
    ''' Created only when the form loads with at least one unchanged element; it holds the colour
    ''' overrides that ApplyData and FormClosed later reset.
    ''' </summary>
    Private _elemViewSettingBll As ElementViewSettingBLL
    Private _targetType As TargetType = TargetType.柱
    
    ''' <summary>
    ''' Builds a new report from a replace result and saves it at once. SaveData writes to the
    ''' document, so it runs inside its own transaction.
    ''' </summary>
    Public Sub New(ByVal replaceBll As ElementReplaceBLL, ByVal listParams As List(Of TreeNodeItem))

        InitializeComponent()
        _replaceBll = replaceBll
        _targetType = replaceBll.TargetType
        _listParams = listParams

        LoadTreeData()

        Using trans = New Transaction(doc)
            trans.Start("save data")
            SaveData()
            trans.Commit()
        End Using


    End Sub
    ''' <summary>
    ''' Reopens an existing report list, laid out as LoadTreeData builds it, without rebuilding or
    ''' saving it.
    ''' </summary>
    Public Sub New(ByVal listResult As List(Of TreeNodeItem), ByVal replaceBll As ElementReplaceBLL)

        InitializeComponent()
        _treeListData = listResult

        _replaceBll = replaceBll
        _targetType = replaceBll.TargetType
        InitTreeList()

    End Sub
    Private Sub ParamsReportForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Counts are shown before the highlight is applied, so the labels never depend on whether
        ' a colour override is created.
        RefreshFormView()

        '初始化elemsetting
        Dim listId As List(Of ElementId) = New List(Of ElementId)
        For Each node As TreeNodeItem In _treeListData

            ' Only elements under the unchanged root are highlighted; ids that no longer resolve
            ' in the document are skipped.
            If node.ParentID = -2 Then
                Dim elem As Element = doc.GetElement(New ElementId(node.ID))
                If elem IsNot Nothing Then
                    listId.Add(elem.Id)
                End If
            End If
        Next
        If listId.Count > 0 Then
            _elemViewSettingBll = New ElementViewSettingBLL(doc, listId, doc.ActiveView)
            Using trans = New Transaction(doc)
                trans.Start("apply new setting")
                ' This is the same red used by treeReport_CustomDrawNodeCell, so grid rows and
                ' model elements match.
                _elemViewSettingBll.ApplyNewSetting(New Color(255, 80, 80), False)
                trans.Commit()
            End Using

        End If

        '加载树形列表数据
        LoadLevelData()


    End Sub
    ''' <summary>
    ''' Fills the level filter tree with an "all" root (ID -1) and one child per level, whose Text
    ''' is later matched against the LevelName column.
    ''' </summary>
    Private Sub LoadLevelData()
        Dim listLevel = PublicBLL.GetLevelList(doc)
        If listLevel IsNot Nothing Then
            Dim listData As List(Of TreeNodeItem) = New List(Of TreeNodeItem)
            Dim objAll As TreeNodeItem = New TreeNodeItem(-1, -10, "全部", 0)
            listData.Add(objAll)

            For Each lv In listLevel
                Dim objLevel As TreeNodeItem = New TreeNodeItem(lv.Id.IntegerValue, -1, lv.Name, 0)
                listData.Add(objLevel)
            Next
            Me.treeFloorLevel.DataSource = listData
            Me.treeFloorLevel.ExpandAll()
        End If

    End Sub
    ''' <summary>
    ''' Builds `_treeListData` in a fixed order: the three roots, then the parameter nodes, then
    ''' changed elements, then unchanged ones. The unchanged pass depends on the changed ids already
    ''' being in the list.
    ''' </summary>
    Private Sub LoadTreeData()
        '已改、未修改、自选参数
        Dim nodeChanged As TreeNodeItem = New TreeNodeItem(-1, -10, "已修改", 0)
        Dim nodeNoChanged As TreeNodeItem = New TreeNodeItem(-2, -10, "未修改", 0)
        Dim nodeUserDiy As TreeNodeItem = New TreeNodeItem(-3, -10, "自选参数", 0)

        _treeListData.Add(nodeChanged)
        _treeListData.Add(nodeNoChanged)
        _treeListData.Add(nodeUserDiy)

        Dim tag As Integer = 0
        For Each item In _listParams
            ' A running index is passed to the constructor, but Tag and Tag1 are then copied from
            ' the source item, so the column name and the type-or-instance flag come from the
            ' caller.
            Dim nodeItem As TreeNodeItem = New TreeNodeItem(item.ID, -3, item.Text, tag)

            nodeItem.Tag = item.Tag
            nodeItem.Tag1 = item.Tag1
            _treeListData.Add(nodeItem)
            tag += 1
        Next

        Dim listRealResult = _replaceBll.ListRealResult
        For Each realItem In listRealResult
            ' Each element id of a result becomes a child of the changed root: Tag keeps the
            ' original type name and Tag1 the new one.
            For Each elemId As ElementId In realItem.ListElemIds
                Dim elem = doc.GetElement(elemId)
                Dim node As New TreeNodeItem(elemId.IntegerValue, -1, elem.Id.ToString(), 0)
                node.Tag = realItem.OriginName
                node.Tag1 = realItem.Name


                _treeListData.Add(node)
            Next
        Next


        ' The user's selection wins over the full collected list; an empty selection falls back to
        ' every collected id.
        Dim listElementId As List(Of ElementId) = IIf(_replaceBll.ListSelectedIds.Count > 0, _replaceBll.ListSelectedIds, _replaceBll.ListElementIds)

        Dim listOtherElementIds = listElementId.Where(Function(e)
                                                          ' Any id already present in the list, such as a
                                                          ' changed element, is excluded, so no element
                                                          ' appears under both roots.
                                                          Return Not _treeListData.Exists(Function(n) n.ID = e.IntegerValue)

                                                      End Function)
        If listOtherElementIds IsNot Nothing AndAlso listOtherElementIds.Count > 0 Then
            For Each elemId As ElementId In listOtherElementIds
                Dim elem = doc.GetElement(elemId)
                Dim noChangedNode As TreeNodeItem = New TreeNodeItem(elemId.IntegerValue, -2, elemId.ToString(), 0)
                ' Tag holds the current type name; Tag1 is left unset and is filled only when the
                ' user picks a new name.
                noChangedNode.Tag = doc.GetElement(elem.GetTypeId())?.Name
                _treeListData.Add(noChangedNode)
            Next
        End If

        InitTreeList()

    End Sub
    ''' <summary>
    ''' Adds one string column per chosen parameter, then copies only the changed and unchanged
    ''' branches into the table.
    ''' </summary>
    Private Sub InitTreeList()


        Dim listParams = _treeListData.Where(Function(n) n.ParentID = -3).ToList

        ' The table has no primary key and its columns are added without checks, so this method
        ' may run only once per form.
        _dtSource.Columns.Add("ID", GetType(Integer))
        '添加一级父节点标签
        _dtSource.Columns.Add("ParentID", GetType(Integer))
        _dtSource.Columns.Add("Text", GetType(String))
        _dtSource.Columns.Add("LevelName", GetType(String))
        _dtSource.Columns.Add("Tag", GetType(String))
        _dtSource.Columns.Add("Tag1", GetType(String))

        For Each item In listParams
            ' The parameter's Tag is used as column name, field name and caption alike, so two
            ' parameters with the same Tag would collide.
            _dtSource.Columns.Add(item.Tag, GetType(String))
            '添加动态字段
            Dim tlc As TreeListColumn = New TreeListColumn
            tlc.Name = item.Tag
            tlc.FieldName = item.Tag
            tlc.Caption = item.Tag
            tlc.Visible = True
            tlc.OptionsColumn.AllowEdit = False
            tlc.OptionsColumn.ReadOnly = True

            treeReport.Columns.Add(tlc)
        Next

        For Each item In _treeListData

            ' Passes when ID is -1 or -2 or ParentID is -1 or -2. Example: a parameter node with
            ' ParentID -3 fails every test and is dropped, as is the -3 root itself.
            If Not (item.ID <> -1 AndAlso item.ID <> -2 AndAlso item.ParentID <> -1) OrElse item.ParentID = -2 Then

                Dim row As DataRow = _dtSource.NewRow

                row.Item("ID") = item.ID
                row.Item("ParentID") = item.ParentID

                row.Item("Text") = item.Text
                row.Item("Tag") = item.Tag
                row.Item("Tag1") = item.Tag1
                ' Root rows have negative ids that resolve to no element, so they keep empty level
                ' and parameter cells.
                Dim elem = doc.GetElement(New ElementId(item.ID))
                If elem IsNot Nothing Then
                    Dim level = _replaceBll.GetElementLevel(elem)
                    If level IsNot Nothing Then
                        row.Item("LevelName") = level.Name
                    End If
                    Dim elemType = doc.GetElement(elem.GetTypeId())
                    For Each realItem In listParams

                        Dim param As Parameter = Nothing
                        ' A Tag1 of "0" means the parameter is read from the element's type, and
                        ' any other value means it is read from the instance. Only non-empty
                        ' string values are shown.
                        If realItem.Tag1.Equals("0") Then
                            param = elemType.Parameter(CType(realItem.ID, BuiltInParameter))
                        Else
                            param = elem.Parameter(CType(realItem.ID, BuiltInParameter))
                        End If
                        If param IsNot Nothing AndAlso Not String.IsNullOrEmpty(param.AsString()) Then
                            row.Item(realItem.Tag) = param.AsString()
                        End If
                    Next


                End If

                _dtSource.Rows.Add(row)
            End If
        Next
        Me.treeReport.DataSource = _dtSource
        Me.treeReport.ExpandAll()

    End Sub
    ''' <summary>
    ''' Writes the whole node list, including the parameter nodes and the current Tag1 names, into
    ''' the storage entry under key "1". The caller must hold an open transaction.
    ''' </summary>
    Private Sub SaveData()
        Dim bll As DataStorageBLL = New DataStorageBLL(doc)
        Dim dataStorage = bll.GetDataStorage(CStr(1))

        dataStorage.Set(_treeListData)


    End Sub


    Private Sub treeReport_DoubleClick(sender As Object, e As EventArgs) Handles treeReport.DoubleClick
        If treeReport.FocusedNode IsNot Nothing Then
            ' Level 0 nodes are the roots; only element rows are selected and zoomed to.
            If treeReport.FocusedNode.Level > 0 Then
                Dim dtrView As DataRowView = treeReport.GetDataRecordByNode(treeReport.FocusedNode)

                Dim elem As Element = doc.GetElement(New ElementId(Integer.Parse(dtrView("ID"))))
                If elem IsNot Nothing Then

                    RevitData.Revit.UIDoc.Selection.SetElementIds(New Autodesk.Revit.DB.ElementId() {elem.Id})
                    RevitData.Revit.UIDoc.ShowElements(New Autodesk.Revit.DB.ElementId() {elem.Id})
                End If

            End If
        End If

    End Sub

    Private Sub treeReport_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles treeReport.FocusedNodeChanged

    End Sub

    Private Sub treeReport_CustomDrawNodeCell(sender As Object, e As CustomDrawNodeCellEventArgs) Handles treeReport.CustomDrawNodeCell
        Dim dtrView As DataRowView = treeReport.GetDataRecordByNode(e.Node)
        ' Only element rows under the unchanged root are painted. The root row itself has ParentID
        ' -10 and stays unpainted.
        If dtrView("ParentID") = -2 Then
            e.Appearance.BackColor = System.Drawing.Color.FromArgb(255, 80, 80)
        End If
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' The document edit does not run directly in the click handler; ApplyData is handed to
        ' ExterEventHandler.Raise, which supplies a UIApplication.
        RevitDevHelper.ExterEventHandler.Raise(AddressOf ApplyData)
    End Sub
    ''' <summary>
    ''' For each row with a Tag1 name that differs from its current type, the element is switched to
    ''' an existing type of that name, or a copy of its current type is created under that name.
    ''' Elements that reach the wanted name move from unchanged to changed.
    ''' </summary>
    Private Sub ApplyData(uiapp As UIApplication)
        Using trans = New Transaction(doc)
            trans.Start("名称修改")
            For Each row As DataRow In _dtSource.Rows
                Dim valueTag1 = row("Tag1")
                ' Rows whose Tag1 was never set hold DBNull and are skipped before the string
                ' test.
                If valueTag1 Is DBNull.Value Then
                    Continue For
                End If
                '获取tag1列
                If Not String.IsNullOrEmpty(row("Tag1")) Then


                    Dim elem As Element = doc.GetElement(New ElementId(Integer.Parse(row("ID"))))
                    If elem IsNot Nothing Then
                        If elem.IsValidObject Then
                            Dim elemType As ElementType = doc.GetElement(elem.GetTypeId())

                            ' Already on the wanted type, so there is nothing to change.
                            If elemType.Name.Equals(row("Tag1")) Then
                                Continue For
                            End If


                            Dim symbol = _replaceBll.GetElementTypes()?.FirstOrDefault(Function(s)
                                                                                           Return s.Name.Equals(row("Tag1"))
                                                                                       End Function)
                            ' No existing type has the name, so the current type is duplicated
                            ' under it. The duplicate is committed as its own step, and the
                            ' transaction is reopened so the rest of the loop still runs inside
                            ' one.
                            If symbol Is Nothing Then
                                '就地框复制类型
                                Dim newElemType As ElementType = elemType.Duplicate(row("Tag1"))
                                trans.Commit()
                                trans.Start("名称修改")
                                elem.ChangeTypeId(newElemType.Id)
                            Else
                                elem.ChangeTypeId(symbol.Id)
                            End If

                            ' The type is read again after the change so that the move below
                            ' happens only when the name really matches.
                            elemType = doc.GetElement(elem.GetTypeId())


                            ' Moves the row and its list item to the changed root and removes that
                            ' element's red override. Rows already under the changed root are left
                            ' where they are.
                            If row("ParentID") = -2 AndAlso elemType.Name.Equals(row("Tag1")) Then
                                row("ParentID") = -1
                                Dim changedItem = _treeListData.FirstOrDefault(Function(n) n.ID = elem.Id.IntegerValue)
                                If changedItem IsNot Nothing Then
                                    changedItem.ParentID = -1
                                End If
                                treeReport.RefreshDataSource()

                                If _elemViewSettingBll IsNot Nothing Then
                                    _elemViewSettingBll.Reset(elem.Id)
                                End If

                            End If


                        End If

                    End If

                End If

            Next
            ' The grid edits are copied into the list before counting and saving, so the stored
            ' data includes the names just applied.
            UpdateDataFromView()
            RefreshFormView()
            SaveData()
            trans.Commit()

        End Using


    End Sub
    ''' <summary>
    ''' Counts only element items, because the roots carry ParentID -10. Example: 5 changed and 3
    ''' unchanged items show a total of 8.
    ''' </summary>
    Private Sub RefreshFormView()
        Dim listChanged = _treeListData.Where(Function(n) n.ParentID = -1)
        Dim listUnchange = _treeListData.Where(Function(n) n.ParentID = -2)

        Dim unchangeElementCount As Integer = 0
        If listChanged IsNot Nothing Then

            _handledElemCount = listChanged.Count
        End If
        If listUnchange IsNot Nothing Then


            unchangeElementCount = listUnchange.Count
        End If

        lblElementCount.Text = "共有构件数量：" + (_handledElemCount + unchangeElementCount).ToString() + "个"
        lblChangedCount.Text = "已修改名称：" + _handledElemCount.ToString() + "个"
        lblUnchangeCount.Text = "未修改名称：" + unchangeElementCount.ToString() + "个"


    End Sub
    ''' <summary>
    ''' Copies each row's Tag1 onto the first list item with the same ID; rows with no match are
    ''' ignored.
    ''' </summary>
    Private Sub UpdateDataFromView()
        For Each row As DataRow In _dtSource.Rows
            Dim id = Integer.Parse(row("ID"))
            Dim tag1 As String = row("Tag1").ToString()
            Dim item = _treeListData.FirstOrDefault(Function(n) n.ID = id)
            If item IsNot Nothing Then
                item.Tag1 = tag1
            End If

        Next

    End Sub

    Private Sub treeReport_ShowingEditor(sender As Object, e As CancelEventArgs) Handles treeReport.ShowingEditor
        Dim dtrView As DataRowView = treeReport.GetDataRecordByNode(treeReport.FocusedNode)
        ' The two root rows cannot be edited. Opening an editor on an element row first refills
        ' the type list for that element.
        If dtrView("ID") = -1 OrElse dtrView("ID") = -2 Then
            e.Cancel = True
        Else
            '刷新显示
            Dim elem As Element = doc.GetElement(New ElementId(Integer.Parse(dtrView("ID"))))
            If elem IsNot Nothing Then
                RefreshSymbolCombobox(elem)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fills the type drop-down with type names of the element's own family, chosen by its
    ''' category. When the type has no family name, every type of the matching categories is listed.
    ''' </summary>
    Private Sub RefreshSymbolCombobox(ByVal elem As Element)
        cbxElemTypes.Items.Clear()

        Dim symbolNames As IEnumerable(Of String) = Nothing

        '过滤出与族名相同的其他类型
        Dim familyName As String = Nothing
        Dim elemType As ElementType = doc.GetElement(elem.GetTypeId())
        If elemType IsNot Nothing Then
            familyName = elemType.FamilyName
        End If

        ' Each category-id branch gathers types from its own category set: framing, columns,
        ' walls, or doors and windows.
        If elem.Category.Id.IntegerValue = -2001320 Then

            symbolNames = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFraming).OfClass(GetType(FamilySymbol)).Where(Function(et As ElementType)
                                                                                                                                        Return String.IsNullOrEmpty(familyName) OrElse et.FamilyName.Equals(familyName)
                                                                                                                                    End Function).Select(Function(el) el.Name)
        ElseIf elem.Category.Id.IntegerValue = -2001330 OrElse elem.Category.Id.IntegerValue = -2000100 Then


            symbolNames = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).WherePasses(New ElementMulticategoryFilter(New BuiltInCategory() {BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns})).Where(Function(et As ElementType)
                                                                                                                                                                                                                       Return String.IsNullOrEmpty(familyName) OrElse et.FamilyName.Equals(familyName)
                                                                                                                                                                                                                   End Function).Select(Function(el) el.Name)

        ElseIf elem.Category.Id.IntegerValue = -2000011 Then


            symbolNames = New FilteredElementCollector(doc).OfClass(GetType(WallType)).OfCategory(BuiltInCategory.OST_Walls).Where(Function(et As ElementType)
                                                                                                                                        Return String.IsNullOrEmpty(familyName) OrElse et.FamilyName.Equals(familyName)
                                                                                                                                    End Function).Select(Function(el) el.Name)

        ElseIf elem.Category.Id.IntegerValue = -2000023 OrElse elem.Category.Id.IntegerValue = -2000014 Then

            symbolNames = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).WherePasses(New ElementMulticategoryFilter(New BuiltInCategory() {BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows})).Where(Function(et As ElementType)
                                                                                                                                                                                                                                      Return String.IsNullOrEmpty(familyName) OrElse et.FamilyName.Equals(familyName)
                                                                                                                                                                                                                                  End Function).Select(Function(el) el.Name)
        End If
        cbxElemTypes.Items.AddRange(symbolNames.ToList())


    End Sub


    Private Sub btnExpandAll_Click(sender As Object, e As EventArgs) Handles btnExpandAll.Click
        treeFloorLevel.ExpandAll()
    End Sub

    Private Sub btnCloseAll_Click(sender As Object, e As EventArgs) Handles btnCloseAll.Click
        ' Only the first root is collapsed; its child levels keep their own expanded state.
        treeFloorLevel.Nodes(0).Expanded = False
    End Sub

    Private Sub treeFloorLevel_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles treeFloorLevel.FocusedNodeChanged
        If treeFloorLevel.FocusedNode IsNot Nothing Then
            ' Selects the first visible report row before filtering, so a selection stays in the
            ' grid.
            Dim FocusedNode As TreeListNode = treeReport.GetNodeByVisibleIndex(0)

            If FocusedNode IsNot Nothing Then
                FocusedNode.Selected = True

            End If

            ' The "all" root is at level 0 and clears the filter; any other node filters by its
            ' level name.
            If treeFloorLevel.FocusedNode.Level = 0 Then
                NodeVisible()
            Else
                Dim dr As TreeNodeItem = CType(treeFloorLevel.GetDataRecordByNode(treeFloorLevel.FocusedNode), TreeNodeItem)
                NodeVisible(dr.Text)
            End If

        End If


    End Sub
    ''' <summary>
    ''' Without a name, every root and its direct children are shown. With a name, only the
    ''' second-level rows are shown or hidden by comparing their LevelName with it, and the roots
    ''' stay visible.
    ''' </summary>
    Private Sub NodeVisible(Optional LevelName As String = Nothing)
        Dim Nodes As TreeListNodes = treeReport.Nodes
        For Each Node As TreeListNode In Nodes
            Dim dr As DataRowView = CType(treeReport.GetDataRecordByNode(Node), DataRowView)
            If LevelName Is Nothing Then
                Node.Visible = True
                ChildNodesVisible(Node, Node.Visible)
            Else
                For Each NN As TreeListNode In Node.Nodes
                    Dim drr As DataRowView = CType(treeReport.GetDataRecordByNode(NN), DataRowView)
                    ' A row with no level found holds DBNull, which never equals a name, so it is
                    ' hidden under any level filter.
                    If drr.Item("LevelName").Equals(LevelName) Then
                        NN.Visible = True
                    Else
                        NN.Visible = False
                    End If
                Next
            End If
        Next
    End Sub
    Private Sub ChildNodesVisible(ByVal node As TreeListNode, ByVal isVisiable As Boolean)
        For Each subNode As TreeListNode In node.Nodes
            subNode.Visible = isVisiable
        Next
    End Sub


    Private Sub ParamsReportForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If _elemViewSettingBll IsNot Nothing Then
            ' All colour overrides created at load are removed in a transaction run through the
            ' same Raise helper used by the refresh button.
            RevitDevHelper.ExterEventHandler.Raise(Function(uiapp)
                                                       Using t = New Transaction(doc)
                                                           t.Start("reset")
                                                           _elemViewSettingBll.Reset()
                                                           t.Commit()
                                                       End Using

                                                   End Function)
        End If
    End Sub
End Class
