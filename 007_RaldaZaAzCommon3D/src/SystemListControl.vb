' Shows the systems of an AzSystemManager in a DevExpress tree list, lets the user add, insert,
' move, delete, copy, cut and paste system nodes, and reports focus changes through the
' ActiveSystemChanging and ActiveSystemChanged events. Setting SystemManager builds an ArrayList
' from GetViewDatas and binds it as the tree's data source. Each editing handler first changes the
' data model through the manager or the focused system, then patches that same ArrayList in place
' or refills it from GetViewDatas before calling RefreshDataSource. The raiseSystemChanging and
' raiseSystemChanged flags switch off the focus handlers while a handler moves focus itself. Node
' expand states are kept per manager in a shared dictionary: Load restores them, and the
' BeginDispose handler saves them when project systems are shown.
Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.EventArg
Imports RaldaZa.AzCommon3D.AzControl
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Public Class SystemListControl

#Region "变量"
    ''' <summary>
    ''' While True, AfterFocusNode returns at once, so a focus change does not touch the active
    ''' system, the property grid or ActiveSystemChanged.
    ''' </summary>
    Private isDisposing As Boolean
    ''' <summary>
    ''' Set by Load once a manager is bound and the saved expand state has been applied; the
    ''' BeginDispose handler saves state only when this is True.
    ''' </summary>
    Private isRecoveredExpandState As Boolean

    ''' <summary>
    ''' True after SaveExpandedState has stored a snapshot. The BeginDispose handler does not save
    ''' again while it is set, and paste sets it back to False after restoring.
    ''' </summary>
    Private savedExpandedState As Boolean
    ''' <summary>
    ''' Shared by all instances. Maps each manager to a table of system ID to Expanded flag, so a
    ''' later control bound to the same manager can restore the tree layout. Lookups use the manager
    ''' type's own equality.
    ''' </summary>
    Private Shared ReadOnly dicSystemExpandState As New Dictionary(Of AzSystemManager, Dictionary(Of Integer, Boolean))

    ''' <summary>
    ''' When False, BeforeFocusNode does not raise ActiveSystemChanging. Handlers that raise that
    ''' event themselves, with the right new/old pair, clear it around their own focus change so
    ''' subscribers get it once.
    ''' </summary>
    Private raiseSystemChanging As Boolean = True
    ''' <summary>
    ''' When False, AfterFocusNode does nothing, so a focus change does not update the active
    ''' system, menus, property grid or ActiveSystemChanged.
    ''' </summary>
    Private raiseSystemChanged As Boolean = True
    Private _activeSystem As AzSystemBase
    Private _systemManager As AzSystemManager
#End Region


#Region "事件"

    ''' <summary>
    ''' Private, so only this class can raise it; its handler below stores the expand states before
    ''' the control goes away.
    ''' </summary>
    Private Event BeginDispose(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' 当前活动系统发生改变时触发
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    <ComponentModel.Description("当前活动系统发生改变时触发")>
    Public Event ActiveSystemChanging(ByVal sender As Object, ByVal e As ActiveSystemChangingEventArgs)
    ''' <summary>
    ''' 当前活动系统发生改变后触发
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    <ComponentModel.Description("当前活动系统发生改变后触发")>
    Public Event ActiveSystemChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' 系统节点鼠标单击时触发。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    <ComponentModel.Description("系统节点鼠标单击时触发。")>
    Public Event NodeClick(ByVal sender As Object, ByVal e As EventArgs)


    ''' <summary>
    ''' 系统节点删除时触发。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    <ComponentModel.Description("系统节点删除时触发。")>
    Public Event NodeDeleting(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "属性"

    ''' <summary>
    ''' Shared by all instances. VisibleChanged reads it to decide whether the second split panel is
    ''' shown, and only when the control's direct parent is a Form.
    ''' </summary>
    Public Shared Property ShowSystemEditor As Boolean = False
    ''' <summary>
    ''' 获取或设置当前活动的系统
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False)>
    Public Property ActiveSystem As AzSystemBase
        Get
            Return _activeSystem
        End Get
        Set(ByVal value As AzSystemBase)
            ' Ignored when the value or the manager is Nothing, or when the system belongs to
            ' another manager, so this control does not focus a system it did not load.
            If value Is Nothing OrElse SystemManager Is Nothing Then
                Exit Property
            End If
            If value.SystemManager.Equals(SystemManager) = False Then
                Exit Property
            End If
            If _activeSystem IsNot Nothing AndAlso value IsNot Nothing AndAlso _activeSystem.Equals(value) Then Exit Property
            ' AfterFocusNode is switched off so it does not raise ActiveSystemChanged a second
            ' time; this setter assigns the field and raises the event once itself.
            raiseSystemChanged = False
            ' FindNodeByKeyID returns Nothing when no node in the current view has this ID, for
            ' example a deleted system that ShowDeleteSystem hides.
            tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(value.ID)
            _activeSystem = value
            RaiseEvent ActiveSystemChanged(Me, New EventArgs)
            raiseSystemChanged = True
        End Set
    End Property


    ''' <summary>
    ''' 指示当不存在系统数据时是否自动创建一个系统数据节点。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("指示当不存在系统数据时是否自动创建一个系统数据节点。")>
    <ComponentModel.DefaultValue(True)>
    Public Property AutoCreateSystem As Boolean = True

    ''' <summary>
    ''' 指示系统目录节点是否允许多选。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("指示系统目录节点是否允许多选。")>
    <ComponentModel.DefaultValue(False)>
    Public Property MultipleSelect As Boolean
        Get
            ' Kept only in the tree list's options; GetSelectedSystems and the delete handler read
            ' the Selection that this governs.
            Return tlSystemList.OptionsSelection.MultiSelect
        End Get
        Set(ByVal value As Boolean)
            tlSystemList.OptionsSelection.MultiSelect = value
        End Set
    End Property

    ''' <summary>
    ''' 指示控件是否加载系统管理器中被标记为删除状态的系统数据到树形目录中。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("指示控件是否加载系统管理器中被标记为删除状态的系统数据到树形目录中。")>
    <ComponentModel.DefaultValue(False)>
    Public Property ShowDeleteSystem As Boolean = False


    ''' <summary>
    ''' 指示控件是否加载系统管理器中的工程系统数据到树形目录中。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("指示控件是否加载系统管理器中的工程系统数据到树形目录中。")>
    <ComponentModel.DefaultValue(False)>
    Public Property ShowProjectSystem As Boolean = False

    ''' <summary>
    ''' 指示当前系统视图控件是否只读。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("指示当前系统视图控件是否只读。")>
    <ComponentModel.DefaultValue(False)>
    Public Property [ReadOnly] As Boolean
        Get
            ' Derived from the name column's AllowEdit, so there is no backing field. Setting it
            ' also hides tsrPowerEdit, and cmsSystemList_Opening cancels the context menu while it
            ' is True.
            Return tlcSystemName.OptionsColumn.AllowEdit = False
        End Get
        Set(ByVal value As Boolean)
            tlcSystemName.OptionsColumn.AllowEdit = Not value
            tsrPowerEdit.Visible = Not value
        End Set
    End Property

    ''' <summary>
    ''' 指示UI界面上是否显示添加系统菜单项。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("指示UI界面上是否显示添加系统菜单项。")>
    <ComponentModel.DefaultValue(True)>
    Public Property ShowAddSystemMenu As Boolean
        Get
            ' The toolbar button and the context-menu item are set together, but the getter
            ' reports the button only.
            Return tsrBtnAddSystem.Visible
        End Get
        Set(ByVal value As Boolean)
            tsrBtnAddSystem.Visible = value
            tsrMnuAddSystem.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置系统目录结构。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False)>
    Public Property SystemManager As AzSystemManager
        Get
            Return _systemManager
        End Get
        Set(ByVal value As AzSystemManager)
            ' Assigning the same manager again does nothing, so the tree is not rebuilt and focus
            ' stays where it is.
            If _systemManager IsNot Nothing AndAlso value IsNot Nothing AndAlso _systemManager.Equals(value) Then Exit Property
            _systemManager = value
            ' The old binding is cleared first, so a Nothing value leaves an empty tree.
            tlSystemList.DataSource = Nothing
            If value Is Nothing Then Exit Property
            ' An ArrayList is bound because the editing handlers cast DataSource back to ArrayList
            ' and change it in place.
            Dim dataSource As New ArrayList
            dataSource.AddRange(GetViewDatas(value))
            tlSystemList.DataSource = dataSource
            tlSystemList.ExpandAll()
            SetSystemMenuEnable()
            If tlSystemList.Nodes.Count = 0 Then Exit Property
            ' Focus goes to the manager's LatestUseSystem when it is in the view, otherwise to the
            ' first root node. Setting FocusedNode runs the focus handlers, which raise
            ' ActiveSystemChanging, update _activeSystem and raise ActiveSystemChanged.
            If value.LatestUseSystem Is Nothing Then
                tlSystemList.FocusedNode = tlSystemList.Nodes(0)
            Else
                Dim focusNode As TreeListNode = tlSystemList.FindNodeByKeyID(value.LatestUseSystem.ID)
                If focusNode IsNot Nothing Then tlSystemList.FocusedNode = focusNode
            End If

        End Set
    End Property

#End Region

#Region "方法"
    ''' <summary>
    ''' 返回当前选中的系统节点所对象的系统数据。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectedSystems() As AzSystemBase()
        ' Collects the bound record of each node in Selection, in Selection's order; the array is
        ' empty when nothing is selected.
        Dim lisSystems As New List(Of AzSystemBase)
        For Each selectNode As TreeListNode In tlSystemList.Selection
            lisSystems.Add(tlSystemList.GetDataRecordByNode(selectNode))
        Next
        Return lisSystems.ToArray
    End Function
    ''' <summary>
    ''' 返回当前选中的工程系统对象。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectedProjectSystems() As AzSystemBase()
        Dim lisSystems As New List(Of AzSystemBase)
        For Each selectNode As TreeListNode In tlSystemList.Selection
            Dim systemBase As AzSystemBase = tlSystemList.GetDataRecordByNode(selectNode)
            ' Records whose IsBaseType is True are skipped, so only the other systems are
            ' returned.
            If systemBase.IsBaseType Then Continue For
            lisSystems.Add(tlSystemList.GetDataRecordByNode(selectNode))
        Next
        Return lisSystems.ToArray
    End Function

    ''' <summary>
    ''' 将处于激活状态中的系统向前或者向后插入一个新的节点。
    ''' </summary>
    ''' <param name="isBefore">指示在当前节点的向前还是向后插入一个新的节点。</param>
    ''' <remarks></remarks>
    Public Sub InsertNode(ByVal isBefore As Boolean)
        ' Reuses the menu click handlers, passing the menu item as sender. When nothing is
        ' focused, both fall back to adding a child node.
        If isBefore Then
            tsrInsertNodeBefore_Click(tsrMnuInsertNodeBefore, New EventArgs)
        Else
            tsrInsertNodeAfter_Click(tsrMnuInsertNodeAfter, New EventArgs)
        End If

    End Sub
    ''' <summary>
    ''' 刷新当前激活节点的显示。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshFocusedNode()
        If tlSystemList.FocusedNode Is Nothing Then Exit Sub
        ' Any open in-cell editor is closed first, so the node is redrawn from its record rather
        ' than from the editor.
        tlSystemList.CloseEditor()
        tlSystemList.RefreshNode(tlSystemList.FocusedNode)
    End Sub
    ''' <summary>
    ''' 刷新整个系统树显示。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshSystemView()
        If SystemManager Is Nothing Then
            tlSystemList.DataSource = Nothing
            Return
        End If
        ' A new ArrayList is bound instead of refilling the old one, so the tree builds its nodes
        ' again. GetViewDatas may first add a default node when AutoCreateSystem is on and the
        ' manager is empty.
        Dim dataSource As New ArrayList
        dataSource.AddRange(GetViewDatas(SystemManager))
        tlSystemList.DataSource = dataSource
    End Sub
    ''' <summary>
    ''' recursive comes from the delete handler's prompt and says whether child systems go with a
    ''' removed node.
    ''' </summary>
    Private Sub RemoveNodes(ByVal hashRemoveNode As HashSet(Of TreeListNode), Optional ByVal recursive As Boolean = False)
        For Each selectNode As TreeListNode In hashRemoveNode
            Dim systemBase As AzSystemBase = tlSystemList.GetDataRecordByNode(selectNode)
            ' GetType compares exact types. Any subclass of AzSystemBase goes through Delete; a
            ' plain AzSystemBase catalogue node goes through Remove(recursive).
            If Not systemBase.GetType = GetType(AzSystemBase) Then
                systemBase.Delete()
                Continue For
            End If
            systemBase.Remove(recursive)
        Next
    End Sub

    ''' <summary>
    ''' [系统级别]。保存当前系统列表的展开或者收缩的状态信息。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveExpandedState()
        ' Walks every node depth-first, recording Expanded per system ID, then replaces this
        ' manager's entry in the shared dictionary. Dictionary.Add throws on a repeated key, so
        ' system IDs must be unique within the view, and _systemManager must not be Nothing, since
        ' it is the dictionary key.
        Dim lisNodes As New List(Of TreeListNode)
        GetAllSystemNodes(tlSystemList.Nodes, lisNodes)
        Dim dicExpanedState As New Dictionary(Of Integer, Boolean)
        For Each systemNode As TreeListNode In lisNodes
            Dim systemBase As AzSystemBase = tlSystemList.GetDataRecordByNode(systemNode)
            dicExpanedState.Add(systemBase.ID, systemNode.Expanded)
        Next
        dicSystemExpandState(_systemManager) = dicExpanedState
        savedExpandedState = True
    End Sub

    ''' <summary>
    ''' 设置不能在系统管理器中添加新的子节点。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetUnableAddChildNode()
        ' SetSystemMenuEnable recomputes both items on the next focus change, so this lasts only
        ' until then.
        tsrBtnAddChildNode.Enabled = False
        tsrMnuAddChildNode.Enabled = False
    End Sub
#End Region

#Region "事件"


    Private Sub SystemListControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.ParentForm IsNot Nothing Then
            ' When the parent form closes, the tree's current edit is cancelled, so an unfinished
            ' in-cell edit is discarded.
            AddHandler Me.ParentForm.FormClosing, New FormClosingEventHandler(Sub(form, eClose) tlSystemList.CancelCurrentEdit())
        End If
        ' Without a manager there is nothing to restore. Otherwise this records that restoration
        ' ran, which the BeginDispose handler checks before it saves.
        If _systemManager Is Nothing Then Return
        isRecoveredExpandState = True
        RecoverExpandedState()
    End Sub
    Private Sub SystemListControl_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        ' The editor panel is shown only when the shared ShowSystemEditor is True and the
        ' immediate parent is a Form; inside any other container it is collapsed. Nothing changes
        ' while the control is hidden.
        If ShowSystemEditor AndAlso TypeOf (Me.Parent) Is Form Then
            SplitContainer1.Panel2Collapsed = False
        Else
            SplitContainer1.Panel2Collapsed = True
        End If
    End Sub

    Private Sub SystemListControl_BeginDispose(ByVal sender As Object, ByVal e As EventArgs) Handles Me.BeginDispose
        'SystemListControl控件加载的过程中，若工程系统数据加载到控件中，需要保存当前系统的展开收缩状态信息。
        '因为加载工程系统之后，将会使系统在工程默认状态下一级级的展开，这样用户没有在进入该界面，列表就一级级展开了，用户体验不好，所以要进行优化操作
        If _systemManager Is Nothing OrElse savedExpandedState Then
            Exit Sub
        End If
        If Not isRecoveredExpandState OrElse Not ShowProjectSystem Then Exit Sub

        SaveExpandedState()
    End Sub

    Private Sub cmsSystemList_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsSystemList.Opening
        ' With more than one node selected, every single-node item is disabled; items not listed
        ' here, such as delete, keep their state. With one node selected, the listed items are all
        ' re-enabled here, replacing the states SetSystemMenuEnable gave the menu items.
        If tlSystemList.Selection.Count > 1 Then
            tsrMnuNodeCopy.Enabled = False
            tsrMnuNodeClip.Enabled = False
            tsrMnuNodePaste.Enabled = False

            tsrMnuNodeRename.Enabled = False
            tsrMnuEditSystem.Enabled = False

            tsrMnuExpandChildNode.Enabled = False
            tsrMnuCollapseChildNode.Enabled = False
            tsrMnuNodeMoveUp.Enabled = False
            tsrMnuNodeMoveDown.Enabled = False

            tsrMnuAddChildNode.Enabled = False
            tsrMnuAddSystem.Enabled = False
            tsrMnuAddParentNode.Enabled = False
            tsrMnuInsertNodeAfter.Enabled = False
            tsrMnuInsertNodeBefore.Enabled = False
        Else
            tsrMnuNodeCopy.Enabled = True
            tsrMnuNodeClip.Enabled = True
            tsrMnuNodePaste.Enabled = True

            tsrMnuNodeRename.Enabled = True
            tsrMnuEditSystem.Enabled = True

            tsrMnuExpandChildNode.Enabled = True
            tsrMnuCollapseChildNode.Enabled = True
            tsrMnuNodeMoveUp.Enabled = True
            tsrMnuNodeMoveDown.Enabled = True

            tsrMnuAddChildNode.Enabled = True
            tsrMnuAddSystem.Enabled = True
            tsrMnuAddParentNode.Enabled = True
            tsrMnuInsertNodeAfter.Enabled = True
            tsrMnuInsertNodeBefore.Enabled = True
        End If

        ' Read-only mode cancels the whole menu, and so does a focused node that has no record.
        If [ReadOnly] Then
            e.Cancel = True
        Else
            Dim ctlSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(tlSystemList.FocusedNode)
            If ctlSystem Is Nothing Then
                e.Cancel = True
            Else
                ' Paste is offered when the clipboard type equals the focused system's exact type,
                ' or when the clipboard holds a non-base type and the focused node has no
                ' children, or when the focused node's first child has the clipboard type.
                ' Example: clipboard of a derived type T on an empty catalogue node enables paste;
                ' on a catalogue node whose first child is a plain AzSystemBase it stays disabled.
                If Not SystemManager.CanPaste Then
                    tsrMnuNodePaste.Enabled = False
                ElseIf ctlSystem.GetType = SystemManager.PasteSystemType Then
                    tsrMnuNodePaste.Enabled = True
                ElseIf (SystemManager.PasteSystemType <> GetType(AzSystemBase) AndAlso ctlSystem.ChildDatas.Count = 0) OrElse (ctlSystem.ChildDatas.Count > 0 AndAlso ctlSystem.ChildDatas(0).GetType = SystemManager.PasteSystemType) Then
                    tsrMnuNodePaste.Enabled = True
                Else
                    tsrMnuNodePaste.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub tlSystemList_CustomColumnDisplayText(ByVal sender As Object, ByVal e As CustomColumnDisplayTextEventArgs) Handles tlSystemList.CustomColumnDisplayText
        ' Applies only while project systems are hidden. A node whose first child is not a plain
        ' AzSystemBase gets a ▽ prefix in the name column. Only the displayed text changes; Name
        ' is left as it is.
        If ShowProjectSystem Then
            Exit Sub
        End If
        If e.Column.Equals(tlcSystemName) Then
            Dim systemBase As AzSystemBase = tlSystemList.GetDataRecordByNode(e.Node)
            If systemBase.ChildDatas.Count > 0 AndAlso systemBase.ChildDatas(0).GetType <> GetType(AzSystemBase) Then
                e.DisplayText = "▽" & systemBase.Name
            End If
        End If
    End Sub

    Private Sub tlSystemList_BeforeFocusNode(ByVal sender As Object, ByVal e As BeforeFocusNodeEventArgs) Handles tlSystemList.BeforeFocusNode
        ' Raised before focus moves, with the records of the new and old nodes; either one can be
        ' Nothing when its node has no record.
        If Not raiseSystemChanging Then Exit Sub

        Dim oldSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(e.OldNode)
        Dim newSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(e.Node)
        RaiseEvent ActiveSystemChanging(Me, New ActiveSystemChangingEventArgs(newSystem, oldSystem))
    End Sub

    Private Sub tlSystemList_AfterFocusNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles tlSystemList.AfterFocusNode
        If Not raiseSystemChanged Then
            Exit Sub
        End If
        If isDisposing Then
            Exit Sub
        End If
        Dim ctlList As ArrayList = tlSystemList.DataSource
        SetSystemMenuEnable()
        ' GetFocusedRow gives the bound record of the new focused node, which becomes the active
        ' system; it is Nothing when no node is focused.
        _activeSystem = tlSystemList.GetFocusedRow()
        ' The wait cursor stays on while ActiveSystemChanged subscribers run and is reset after
        ' they return.
        Me.Cursor = Cursors.WaitCursor
        ' An empty focus and items where IsBaseType is true are not shown in the property grid.
        If _activeSystem Is Nothing OrElse _activeSystem.IsBaseType Then
            prgSystem.SelectedObject = Nothing
        Else
            prgSystem.SelectedObject = _activeSystem
        End If

        RaiseEvent ActiveSystemChanged(Me, New EventArgs)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub tlSystemList_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tlSystemList.LostFocus
        ' Closes the context menu when the tree loses focus, and on a left click below, so the
        ' menu does not stay open over the tree.
        cmsSystemList.Close()
    End Sub

    Private Sub tlSystemList_MouseClick(sender As Object, e As MouseEventArgs) Handles tlSystemList.MouseClick
        If e.Button = MouseButtons.Left Then
            cmsSystemList.Close()
        End If
    End Sub

    Private Sub tlSystemList_RowClick(sender As Object, e As DevExpress.XtraTreeList.RowClickEventArgs) Handles tlSystemList.RowClick
        ' Only clicks inside a row cell raise NodeClick; clicks elsewhere in the row, such as the
        ' indent area, do not.
        If Not e.HitInfo.InRowCell Then Exit Sub
        RaiseEvent NodeClick(Me, New EventArgs)
    End Sub

    Private Sub tsrAddSystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrBtnAddSystem.Click, tsrMnuAddSystem.Click
        ' Where the new system goes depends on focus. With nothing focused it goes to the
        ' manager's top level. On a plain catalogue node it is added as a child, named from its
        ' first child's next name when children exist. On a derived-type system it copies that
        ' system and is inserted after it in the same parent, using the same False flag as
        ' insert-after.
        Dim selectedSystem As AzSystemBase = tlSystemList.GetFocusedRow
        Dim newSystem As AzSystemBase = SystemManager.CreateSystem()
        If selectedSystem Is Nothing Then
            SystemManager.AddChildData(newSystem)
        ElseIf selectedSystem.GetType = GetType(AzSystemBase) Then
            If selectedSystem.ChildDatas.Count > 0 Then
                newSystem.Name = DirectCast(selectedSystem.ChildDatas(0), AzSystemBase).GetNextSystemName(False)
            End If
            selectedSystem.AddChildData(newSystem, True)
        Else
            newSystem.CopyFrom(selectedSystem)
            newSystem.Name = selectedSystem.GetNextSystemName(False)
            selectedSystem.Parent.InsertChildData(newSystem, selectedSystem, False, True)
        End If

        ' The bound ArrayList is refilled in place, so DataSource stays the same object the other
        ' handlers cast and edit; RefreshDataSource then rebuilds the nodes.
        Dim lisData As ArrayList = tlSystemList.DataSource
        lisData.Clear()
        lisData.AddRange(GetViewDatas(SystemManager))
        tlSystemList.RefreshDataSource()
        tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(newSystem.ID)

        ' Opens the in-cell editor on the new node so the user can rename it at once.
        tlSystemList.ShowEditor()
    End Sub

    Private Sub tsrNodeRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrBtnNodeRename.Click, tsrMnuNodeRename.Click
        tlSystemList.ShowEditor()
    End Sub

    Private Sub tsrMnuEditSystem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsrMnuEditSystem.Click
        If tlSystemList.FocusedNode Is Nothing Then Exit Sub
        Dim systemBase As AzSystemBase = tlSystemList.GetFocusedRow()
        ' Plain catalogue nodes have no editor form. Only derived-type systems open
        ' SystemEditForm, and the node is redrawn only when the dialog returns OK.
        If systemBase.GetType = GetType(AzSystemBase) Then Exit Sub

        Dim systemEdit As New SystemEditForm(systemBase)
        Dim dlgResult As DialogResult = systemEdit.ShowDialog(Me)
        If dlgResult = Windows.Forms.DialogResult.OK Then
            tlSystemList.RefreshNode(tlSystemList.FocusedNode)
        End If
    End Sub

    Private Sub tsrInsertNodeBefore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrMnuInsertNodeBefore.Click
        Dim focusedNode As TreeListNode = tlSystemList.FocusedNode
        ' With nothing focused, this falls back to adding a child, which in turn adds a top-level
        ' node.
        If focusedNode Is Nothing Then
            tsrAddChildNode_Click(tsrBtnAddChildNode, New System.EventArgs)
            Exit Sub
        End If
        Dim baseSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(focusedNode)
        ' The new plain catalogue node is named from the focused system's GetNextSystemName.
        Dim newSystem As New AzSystemBase(SystemManager, baseSystem.GetNextSystemName(False), 0)
        ' True places it before baseSystem among the parent's children. The flat list gets it at
        ' baseSystem's index, so both orders agree.
        baseSystem.Parent.InsertChildData(newSystem, baseSystem, True, True)
        Dim dataSource As ArrayList = tlSystemList.DataSource
        dataSource.Insert(dataSource.IndexOf(baseSystem), newSystem)
        ' ActiveSystemChanging is raised here with the exact new/old pair, so the raise in
        ' BeforeFocusNode is switched off to avoid a second one. AfterFocusNode still runs and
        ' raises ActiveSystemChanged.
        raiseSystemChanging = False
        RaiseEvent ActiveSystemChanging(Me, New ActiveSystemChangingEventArgs(newSystem, baseSystem))
        tlSystemList.RefreshDataSource()
        '定位到当前新插入的节点上
        tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(newSystem.ID)
        raiseSystemChanging = True
        tlSystemList.ShowEditor()
    End Sub

    Private Sub tsrAddChildNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrBtnAddChildNode.Click, tsrMnuAddChildNode.Click
        ' With no focused node, the new node goes to the manager's top level with the default
        ' name.
        Dim focusedSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(tlSystemList.FocusedNode)
        Dim newSystem As AzSystemBase = Nothing
        Dim dataSource As ArrayList = tlSystemList.DataSource

        If focusedSystem Is Nothing Then
            newSystem = New AzSystemBase(SystemManager, "新建节点1", 0)
            SystemManager.AddChildData(newSystem)
        Else
            ' A catalogue node that already holds derived-type systems takes no catalogue
            ' children, so the click does nothing there; SetSystemMenuEnable applies the same rule
            ' to the buttons.
            If focusedSystem.ChildDatas.Count > 0 AndAlso Not focusedSystem.ChildDatas(0).GetType = GetType(AzSystemBase) Then
                Exit Sub
            End If
            Dim nodeName As String = "新建节点1"
            ' With existing children, the name comes from the last child's GetNextSystemName;
            ' otherwise the default name is kept.
            If focusedSystem.ChildDatas.Count > 0 Then
                nodeName = DirectCast(focusedSystem.ChildDatas(focusedSystem.ChildDatas.Count - 1), AzSystemBase).GetNextSystemName(False)
            End If
            newSystem = New AzSystemBase(focusedSystem.SystemManager, nodeName, 0)
            focusedSystem.AddChildData(newSystem, True)
        End If

        ' Only the new record is added to the bound list; the other records are not reloaded.
        dataSource.Add(newSystem)
        raiseSystemChanging = False
        RaiseEvent ActiveSystemChanging(Me, New ActiveSystemChangingEventArgs(newSystem, focusedSystem))
        tlSystemList.RefreshDataSource()
        '定位当新新建的节点上
        tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(newSystem.ID)
        ' The new node's parent and all its descendants are expanded, so the new node is visible
        ' for editing.
        If tlSystemList.FocusedNode.ParentNode IsNot Nothing Then
            tlSystemList.FocusedNode.ParentNode.ExpandAll()
        End If
        raiseSystemChanging = True

        tlSystemList.ShowEditor()
    End Sub
    Private Sub tsrMnuCollapseChildNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrMnuCollapseChildNode.Click
        ' GetNodeList gives the tree's nodes. Only nodes whose first child has IsBaseType False
        ' are collapsed, so catalogue-only levels keep their state. BeginUpdate and EndUpdate
        ' redraw the tree once for the whole loop.
        Dim lisNode As List(Of TreeListNode) = tlSystemList.GetNodeList
        tlSystemList.BeginUpdate()
        For Each node As TreeListNode In lisNode
            If node.Nodes.Count = 0 Then Continue For
            Dim systemBase As AzSystemBase = tlSystemList.GetDataRecordByNode(node.Nodes(0))
            If systemBase.IsBaseType Then
                Continue For
            Else
                node.Collapse()
            End If
        Next
        tlSystemList.EndUpdate()
    End Sub
    Private Sub tsrMnuExpandChildNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrMnuExpandChildNode.Click
        ' Mirrors collapse: only nodes whose first child has IsBaseType False are expanded, and
        ' the whole loop is drawn once.
        Dim lisNode As List(Of TreeListNode) = tlSystemList.GetNodeList
        tlSystemList.BeginUpdate()
        For Each node As TreeListNode In lisNode
            If node.Nodes.Count = 0 Then Continue For
            Dim systemBase As AzSystemBase = tlSystemList.GetDataRecordByNode(node.Nodes(0))
            If systemBase.IsBaseType Then
                Continue For
            Else
                node.Expand()
            End If
        Next
        tlSystemList.EndUpdate()
    End Sub

    Private Sub tsrNodeMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrBtnNodeMoveUp.Click, tsrMnuNodeMoveUp.Click
        If tlSystemList.FocusedNode Is Nothing Then Exit Sub
        Dim selectNode As TreeListNode = tlSystemList.FocusedNode
        ' PrevNode is the sibling above. SwopData swaps the two in the parent's data, and the list
        ' is changed only when it reports success.
        Dim nextNode As TreeListNode = selectNode.PrevNode
        Dim selectSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(selectNode)
        Dim nextSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(nextNode)
        If selectSystem.Parent.SwopData(selectSystem, nextSystem) Then
            Dim dataSource As ArrayList = tlSystemList.DataSource
            ' The bound list follows the swap: selectSystem is removed and put back at
            ' nextSystem's index, just before it. Example: [A,B,C] with C moved up gives [A,C,B].
            dataSource.Remove(selectSystem)
            dataSource.Insert(dataSource.IndexOf(nextSystem), selectSystem)
            ' Both focus events are switched off because the active system stays the same and only
            ' its position changes, so SetSystemMenuEnable is called directly to refresh the move
            ' states.
            raiseSystemChanged = False
            raiseSystemChanging = False
            tlSystemList.RefreshDataSource()
            tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(selectSystem.ID)
            SetSystemMenuEnable()
            raiseSystemChanged = True
            raiseSystemChanging = True
        End If
    End Sub

    Private Sub tsrNodeMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrBtnNodeMoveDown.Click, tsrMnuNodeMoveDown.Click
        If tlSystemList.FocusedNode Is Nothing Then Exit Sub
        Dim selectNode As TreeListNode = tlSystemList.FocusedNode
        ' NextNode is the sibling below; its record is swapped with the focused one in the
        ' parent's data.
        Dim nextNode As TreeListNode = selectNode.NextNode
        Dim selectSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(selectNode)
        Dim nextSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(nextNode)
        If selectSystem.Parent.SwopData(selectSystem, nextSystem) Then
            Dim dataSource As ArrayList = tlSystemList.DataSource
            ' Here the lower record moves: nextSystem is removed and put back before selectSystem.
            ' Example: [A,B,C] with A moved down gives [B,A,C].
            dataSource.Remove(nextSystem)
            dataSource.Insert(dataSource.IndexOf(selectSystem), nextSystem)
            raiseSystemChanged = False
            raiseSystemChanging = False
            tlSystemList.RefreshDataSource()
            tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(selectSystem.ID)
            SetSystemMenuEnable()
            raiseSystemChanged = True
            raiseSystemChanging = True
        End If
    End Sub

    Private Sub tsrDeleteNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrBtnDeleteNode.Click, tsrMnuDeleteNode.Click
        ' A focused node is required, but the whole Selection is deleted; the HashSet removes any
        ' repeated nodes.
        If tlSystemList.FocusedNode Is Nothing Then Exit Sub
        Dim hasChildNode As Boolean = False, hasProjectChildNode As Boolean = False
        Dim hashNode As New HashSet(Of TreeListNode)
        For Each selectNode As TreeListNode In tlSystemList.Selection
            hashNode.Add(selectNode)
        Next
        Dim lisSelectNode As New List(Of TreeListNode)
        lisSelectNode.AddRange(hashNode)
        ' A selected node whose direct parent is also selected is dropped, since removing the
        ' parent covers it. Only the direct parent is checked.
        For Each selectNode As TreeListNode In lisSelectNode
            If selectNode.ParentNode Is Nothing Then Continue For
            If hashNode.Contains(selectNode.ParentNode) Then
                hashNode.Remove(selectNode)
            End If
        Next
        ' Only plain catalogue nodes with children decide the prompt. A derived-type first child
        ' with more than one sibling in the parent gives a Yes/No warning. Any other case gives
        ' Yes/No/Cancel, where Yes removes children too and No does not. The warning wins when
        ' both apply.
        For Each selectNode As TreeListNode In hashNode
            Dim baseSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(selectNode)
            If baseSystem.GetType <> GetType(AzSystemBase) OrElse baseSystem.ChildDatas.Count <= 0 Then Continue For
            If baseSystem.ChildDatas(0).GetType <> GetType(AzSystemBase) AndAlso baseSystem.Parent.ChildDatas.Count > 1 Then
                hasChildNode = True
            Else
                hasProjectChildNode = True
            End If
        Next
        If hasChildNode Then
            Dim dlgResult As DialogResult = MessageBox.Show(Me, "删除当前系统将会把其所辖的所有子系统一并删除，是否继续？", "系统删除", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If dlgResult = DialogResult.Yes Then
                RemoveNodes(hashNode, True)
            Else
                Exit Sub
            End If
        ElseIf hasProjectChildNode Then
            Dim dlgResult As DialogResult = MessageBox.Show(Me, "是否删除当前系统及其所辖的所有子系统？", "系统删除", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button3)
            If dlgResult = DialogResult.Yes Then
                RemoveNodes(hashNode, True)
            ElseIf dlgResult = DialogResult.No Then
                RemoveNodes(hashNode, False)
            Else
                Exit Sub
            End If
        Else
            RemoveNodes(hashNode, False)
        End If
        ' NodeDeleting is raised after the data has already been removed. The list is then
        ' refilled from the manager, which drops delete-flagged records unless ShowDeleteSystem is
        ' set.
        RaiseEvent NodeDeleting(Me, New EventArgs)
        Dim lisData As ArrayList = tlSystemList.DataSource
        lisData.Clear()
        lisData.AddRange(GetViewDatas(SystemManager))
        tlSystemList.RefreshDataSource()
    End Sub

    Private Sub tsrInsertNodeAfter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsrBtnInsertNodeAfter.Click, tsrMnuInsertNodeAfter.Click
        Dim focusedNode As TreeListNode = tlSystemList.FocusedNode
        If focusedNode Is Nothing Then
            tsrAddChildNode_Click(tsrBtnAddChildNode, New System.EventArgs)
            Exit Sub
        End If
        Dim baseSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(focusedNode)
        Dim newSystem As New AzSystemBase(SystemManager, baseSystem.GetNextSystemName(False), 0)
        baseSystem.Parent.InsertChildData(newSystem, baseSystem, False, True)
        Dim dataSource As ArrayList = tlSystemList.DataSource
        ' Index + 1 places the new record right after baseSystem's own record in the flat list,
        ' matching the False (after) flag passed to InsertChildData.
        dataSource.Insert(dataSource.IndexOf(baseSystem) + 1, newSystem)
        raiseSystemChanging = False
        RaiseEvent ActiveSystemChanging(Me, New ActiveSystemChangingEventArgs(newSystem, baseSystem))
        tlSystemList.RefreshDataSource()
        '定位到当前新插入的节点上
        tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(newSystem.ID)
        raiseSystemChanging = True
        tlSystemList.ShowEditor()
    End Sub

    Private Sub tsrMnuAddParentNode_Click(sender As Object, e As EventArgs) Handles tsrMnuAddParentNode.Click
        Dim focusedNode As TreeListNode = tlSystemList.FocusedNode
        If focusedNode Is Nothing Then
            tsrAddChildNode_Click(tsrBtnAddChildNode, New System.EventArgs)
            Exit Sub
        End If
        Dim focusedSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(focusedNode)
        Dim insertData As TreeData = Nothing
        Dim dataSource As ArrayList = tlSystemList.DataSource
        '如果是在系统管理器下面添加的父节点，那么直接添加父节点即可。
        If focusedSystem.GetType = GetType(AzSystemBase) OrElse focusedSystem.ParentID = 0 Then
            insertData = focusedSystem.AddParentData("新建节点")
            dataSource.Insert(dataSource.IndexOf(focusedSystem), insertData)
        Else
            '如果不是在系统管理器下面添加节点，那么添加一个子节点到父节点之上，
            insertData = focusedSystem.Parent.AddParentData("新建节点")
            insertData.AddChildData(focusedSystem.Parent, True)
            insertData.Name = focusedSystem.Parent.Name
            focusedSystem.Parent.Name = "新建节点"
            insertData = focusedSystem.Parent
            dataSource.Clear()
            dataSource.AddRange(GetViewDatas(SystemManager))
        End If
        raiseSystemChanging = False
        RaiseEvent ActiveSystemChanging(Me, New ActiveSystemChangingEventArgs(insertData, focusedSystem))
        tlSystemList.RefreshDataSource()
        '定位到当前新插入的节点上
        tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(insertData.ID)
        ' The focused node is expanded down to its descendants, so the moved children stay
        ' visible.
        tlSystemList.FocusedNode.ExpandAll()
        raiseSystemChanging = True
        tlSystemList.ShowEditor()
    End Sub

    Private Sub tsrMnuNodeCopy_Click(sender As Object, e As EventArgs) Handles tsrMnuNodeCopy.Click
        If tlSystemList.FocusedNode Is Nothing Then Exit Sub
        Dim focusedSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(tlSystemList.FocusedNode)
        ' The flag separates copy (True) from cut (False), matching the two menu handlers.
        SystemManager.SetSystemToClipboard(focusedSystem, True)
    End Sub

    Private Sub tsrMnuNodeClip_Click(sender As Object, e As EventArgs) Handles tsrMnuNodeClip.Click
        If tlSystemList.FocusedNode Is Nothing Then Exit Sub
        Dim focusedSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(tlSystemList.FocusedNode)
        SystemManager.SetSystemToClipboard(focusedSystem, False)
        ' Same as copy but passes False, and removes the focused node from the tree.
        tlSystemList.FocusedNode.Remove()
    End Sub

    Private Sub tsrMnuNodePaste_Click(sender As Object, e As EventArgs) Handles tsrMnuNodePaste.Click
        Dim focusedSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(tlSystemList.FocusedNode)
        ' PasteSystem returns Nothing when the focused system cannot take the clipboard content,
        ' and the user is told so.
        Dim pastedSystem As AzSystemBase = SystemManager.PasteSystem(focusedSystem, False)
        If pastedSystem Is Nothing Then
            MessageBox.Show(Me, "当前系统节点不支持进行粘贴操作！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim dataSource As ArrayList = tlSystemList.DataSource
        ' The expand state is saved before the refill and restored after, so rebuilding the nodes
        ' keeps the user's layout. savedExpandedState is reset so the BeginDispose handler can
        ' still save later. The pasted node is not in the snapshot and is then expanded fully.
        SaveExpandedState()
        dataSource.Clear()
        dataSource.AddRange(GetViewDatas(SystemManager))
        tlSystemList.RefreshDataSource()
        RecoverExpandedState()
        savedExpandedState = False

        tlSystemList.FocusedNode = tlSystemList.FindNodeByKeyID(pastedSystem.ID)
        tlSystemList.FocusedNode.ExpandAll()
        tlSystemList.ShowEditor()
    End Sub

    Private Sub tsrPowerEdit_MouseEnter(sender As Object, e As EventArgs) Handles tsrPowerEdit.MouseEnter
        ' Gives tsrPowerEdit focus as soon as the pointer enters it.
        tsrPowerEdit.Focus()
    End Sub

#End Region

#Region "私有方法"

    Private Function GetViewDatas(ByVal manager As AzSystemManager) As TreeData()
        ' With AutoCreateSystem on, an empty manager is seeded with a default catalogue node
        ' holding one system from CreateSystem, so the first view is not empty.
        If AutoCreateSystem Then
            If manager.ChildDatas.Count = 0 Then
                '直接添加一个尚未建立系统数据的节点。
                Dim firstSystem As New AzSystemBase(SystemManager, "新建节点1", 0)
                SystemManager.AddChildData(firstSystem)
                firstSystem.AddChildData(SystemManager.CreateSystem(), True)
            End If
        End If

        Dim lisAllDatas() As TreeData = Nothing
        ' ShowProjectSystem picks between GetAllDatas(True) and the overload filtered by the
        ' AzSystemBase type.
        If ShowProjectSystem Then
            lisAllDatas = manager.GetAllDatas(True)
        Else
            lisAllDatas = manager.GetAllDatas(GetType(AzSystemBase))
        End If

        ' Delete-flagged records are left out unless ShowDeleteSystem is set.
        If ShowDeleteSystem Then Return lisAllDatas
        Dim lisSystemDatas As New List(Of TreeData)
        For Each systemData As AzSystemBase In lisAllDatas
            ''排除加载工程系统管理器当中已经打上删除标记的节点
            If systemData.IsDelete Then Continue For
            lisSystemDatas.Add(systemData)
        Next

        Return lisSystemDatas.ToArray
    End Function


    ''' <summary>
    ''' 恢复当前系统的展开状态。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RecoverExpandedState()
        ' Does nothing when no snapshot exists for the current manager. Nodes whose ID is not in
        ' the snapshot, such as newly added ones, keep their current state.
        If Not dicSystemExpandState.ContainsKey(_systemManager) Then Exit Sub
        Dim isExpanded As Boolean = False
        Dim lisNodes As New List(Of TreeListNode)
        Dim dicExpanedState As Dictionary(Of Integer, Boolean) = dicSystemExpandState(_systemManager)
        GetAllSystemNodes(tlSystemList.Nodes, lisNodes)
        For Each systemNode As TreeListNode In lisNodes
            Dim systemBase As AzSystemBase = tlSystemList.GetDataRecordByNode(systemNode)
            If Not dicExpanedState.TryGetValue(systemBase.ID, isExpanded) Then Continue For
            systemNode.Expanded = isExpanded
        Next
    End Sub

    Private Sub SetSystemMenuEnable()
        ' With no focus, only the move and edit items are disabled; the add and insert items keep
        ' the state they already had.
        If tlSystemList.FocusedNode Is Nothing Then
            tsrBtnNodeMoveUp.Enabled = False
            tsrMnuNodeMoveUp.Enabled = False
            tsrBtnNodeMoveDown.Enabled = False
            tsrMnuEditSystem.Enabled = False
            tsrMnuNodeMoveDown.Enabled = False
            Exit Sub
        End If
        Dim selectedNode As TreeListNode = tlSystemList.FocusedNode
        ' GetNodeIndex is the position among siblings. Up is enabled for any index above 0, and
        ' down unless the node is the last sibling, at root level or under a parent. Example: the
        ' third of three children has index 2 = Count - 1, so down is disabled.
        Dim nodeIndex As Integer = tlSystemList.GetNodeIndex(selectedNode)
        tsrBtnNodeMoveUp.Enabled = nodeIndex > 0
        If selectedNode.ParentNode Is Nothing AndAlso tlSystemList.Nodes.Count - 1 = nodeIndex OrElse selectedNode.ParentNode IsNot Nothing AndAlso selectedNode.ParentNode.Nodes.Count - 1 = nodeIndex Then
            tsrBtnNodeMoveDown.Enabled = False
        Else
            tsrBtnNodeMoveDown.Enabled = True
        End If
        Dim baseType As Type = GetType(AzSystemBase)
        Dim selectSystem As AzSystemBase = tlSystemList.GetDataRecordByNode(selectedNode)
        Dim selectType As Type = selectSystem.GetType
        ' Only derived-type systems can be edited in SystemEditForm, matching the check in
        ' tsrMnuEditSystem_Click.
        tsrMnuEditSystem.Enabled = selectType <> baseType

        ' Add-child needs a plain catalogue node that is empty or whose first child is also a
        ' catalogue node, the same rule tsrAddChildNode_Click applies.
        If selectSystem.GetType = baseType AndAlso (selectSystem.ChildDatas.Count = 0 OrElse selectSystem.ChildDatas(0).GetType = baseType) Then
            tsrBtnAddChildNode.Enabled = True
        Else
            tsrBtnAddChildNode.Enabled = False
        End If
        tsrMnuAddChildNode.Enabled = tsrBtnAddChildNode.Enabled

        ' Add-system is enabled on a derived-type system, on an empty node, or on a node whose
        ' first child is a derived type. It is blocked only for a catalogue node whose first child
        ' is a catalogue node.
        If (selectType <> baseType OrElse selectSystem.ChildDatas.Count = 0) OrElse selectSystem.ChildDatas(0).GetType <> baseType Then
            tsrMnuAddSystem.Enabled = True
        Else
            tsrMnuAddSystem.Enabled = False
        End If
        tsrBtnAddSystem.Enabled = tsrMnuAddSystem.Enabled

        ' Sibling insertion is offered only beside plain catalogue nodes, and both insert menu
        ' items follow the toolbar button.
        tsrBtnInsertNodeAfter.Enabled = selectType = baseType
        tsrMnuInsertNodeAfter.Enabled = tsrBtnInsertNodeAfter.Enabled
        tsrMnuInsertNodeBefore.Enabled = tsrBtnInsertNodeAfter.Enabled
        tsrMnuNodeMoveUp.Enabled = tsrBtnNodeMoveUp.Enabled
        tsrMnuNodeMoveDown.Enabled = tsrBtnNodeMoveDown.Enabled
    End Sub

    ''' <summary>
    ''' Depth-first and pre-order: each node is added before its children, and collapsed branches
    ''' are included, so save and restore cover every node.
    ''' </summary>
    Private Sub GetAllSystemNodes(ByVal nodes As TreeListNodes, ByRef lisNode As List(Of TreeListNode))
        For Each selectNode As TreeListNode In nodes
            lisNode.Add(selectNode)
            GetAllSystemNodes(selectNode.Nodes, lisNode)
        Next
    End Sub
#End Region

End Class
