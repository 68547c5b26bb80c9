' Lets the user browse bill items through a category tree beside an item grid, or search them by
' text, and pick one for the host form. Selecting a tree node builds a comma-joined path of node
' names from the root and loads the matching items into the grid. Typing search text fills the
' grid with query results instead; while in that mode, focusing a grid row selects the row's tree
' node without reloading the grid. The two private flags carry this state between the tree and
' grid handlers, and the manager's BillTagChanged event reloads the tree whenever its tag changes.
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace AzControl
''' <summary>
''' 工程量清单导航控件。
''' </summary>
Public Class BillNavigateControl

#Region "  声明  "

#Region "  成员变量  "

    ''' <summary>
    ''' True while the grid shows search results rather than the items of the selected tree node;
    ''' set by the search box and cleared whenever a tree selection reloads the grid.
    ''' </summary>
    Private onDisplaySearch As Boolean = False
    ''' <summary>
    ''' Turned off while a grid focus change moves the tree selection, so that AfterSelect returns
    ''' early and the search results stay in the grid.
    ''' </summary>
    Private handleListNodeSelected As Boolean = True
    Private _billQuotaManager As BillQuotaManager
    ''' <summary>
    ''' Starts as Add and changes only when a call-type radio button raises CheckedChanged.
    ''' </summary>
    Private _callType As BillQuotaCallType = BillQuotaCallType.Add

#End Region

#Region "  事件  "

    ''' <summary>
    ''' 鼠标单击清单导航控件上的清单项时触发。
    ''' </summary>
    <Description("鼠标单击清单导航控件上的清单项时触发。")> _
    Public Event ItemClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    ''' <summary>
    ''' Raised after a grid double-click has filled SelectNodeData, so handlers can read the chosen
    ''' item there.
    ''' </summary>
    Public Event ItemDouble(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#End Region

#Region "  属性  "

    ''' <summary>
    ''' 获取或设置用于管理指定工程量清单类别的工程量清单构件表的工程量清单构件管理器。
    ''' </summary>
    ''' <value>使用 <see cref="RaldaZa.AzBase3D.Document.BillQuotaManager"> 构件量计算规则定义器</see> 对象
    ''' 的 <see cref="RaldaZa.AzBase3D.Document.BillQuotaManager.BillItem"> 构件工程量清单表</see> 属性
    ''' 可以得到所关联的工程量清单构件表中的所有构件工程量清单。</value>
    ''' <returns>工程量清单构件管理器。</returns>
    Public Property BillQuotaManager() As BillQuotaManager
        Get
            Return _billQuotaManager
        End Get
        Set(ByVal value As BillQuotaManager)
            ' Assigning the manager already held returns early and leaves the tree and grid
            ' untouched; otherwise the old manager's handler is detached so it can no longer
            ' reload this tree.
            If _billQuotaManager IsNot Nothing Then
                If _billQuotaManager.Equals(value) Then
                    Exit Property
                Else
                    RemoveHandler _billQuotaManager.BillTagChanged, AddressOf billQuotaManager_BillTagChanged
                End If
            End If
            _billQuotaManager = value
            ' Grid rows from the previous manager are dropped before the new tree is loaded.
            gcBillItem.DataSource = Nothing
            If _billQuotaManager Is Nothing Then
                tvwBillList.Nodes.Clear()
                Exit Property
            Else
                ' Calling the handler directly fills the label and the tree at once instead of
                ' waiting for the first tag change; the subscription follows.
                billQuotaManager_BillTagChanged(_billQuotaManager, New System.EventArgs)
                AddHandler _billQuotaManager.BillTagChanged, AddressOf billQuotaManager_BillTagChanged
            End If
        End Set
    End Property
    ''' <summary>
    ''' 获取当前工程量清单调用方式。
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property CallType() As BillQuotaCallType
        Get
            Return _callType
        End Get
    End Property
    ''' <summary>
    ''' 获取当前工程量清单导航控件中选择的工程量清单项。
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property FocusedItem() As BillItemData
        Get
            Return Me.gvwBillItem.GetFocusedRow
        End Get
    End Property
    ''' <summary>
    ''' 指示清单导航控件上是否显示清单项调用方式面板。
    ''' </summary>
    <Description("指示清单导航控件上是否显示清单项调用方式面板。"), _
    DefaultValue(False)> _
    Public Property ShowCallTypePanel() As Boolean
        Get
            ' The panel counts as shown while its controls are in the layout, whether or not a
            ' parent is hidden.
            Return tpnlMain.Controls.Contains(lblItemCallType)
        End Get
        Set(ByVal value As Boolean)
            ' Returns when nothing changes, so a repeated set never adds the controls twice.
            If value = tpnlMain.Controls.Contains(lblItemCallType) Then Exit Property
            If value Then
                ' With the panel shown, the grid spans two rows, leaving row 2 for the label and
                ' the two radio buttons in columns 2 to 4; when hidden, it spans three rows and
                ' fills that space.
                tpnlMain.SetRowSpan(gcBillItem, 2)
                tpnlMain.Controls.Add(lblItemCallType)
                tpnlMain.Controls.Add(radAddBill)
                tpnlMain.Controls.Add(radReplaceBill)
                tpnlMain.SetCellPosition(lblItemCallType, New TableLayoutPanelCellPosition(2, 2))
                tpnlMain.SetCellPosition(radAddBill, New TableLayoutPanelCellPosition(3, 2))
                tpnlMain.SetCellPosition(radReplaceBill, New TableLayoutPanelCellPosition(4, 2))
            Else
                tpnlMain.SetRowSpan(gcBillItem, 3)
                tpnlMain.Controls.Remove(lblItemCallType)
                tpnlMain.Controls.Remove(radAddBill)
                tpnlMain.Controls.Remove(radReplaceBill)
            End If
            lblItemCallType.Visible = value
            radAddBill.Visible = value
            radReplaceBill.Visible = value
        End Set
    End Property

#End Region

#Region "  构造函数  "

    ''' <summary>
    ''' 初始化一个新的工程量清单导航控件。
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Because the getter reads the layout, this removes any call-type controls the designer
        ' placed in the panel.
        ShowCallTypePanel = False
    End Sub

#End Region

#Region "  方法  "

    ''' <summary>
    ''' Uses the first item whose code matches and returns False if no item or no tree node is
    ''' found. Setting SelectedNode to the node already selected would not raise AfterSelect, so the
    ''' handler is called directly to reload the grid before the row is focused. A manager must be
    ''' assigned first.
    ''' </summary>
    Public Function LocateItemByCode(ByVal billCode As String) As Boolean
        Dim billItem As BillItemData = Nothing
        For Each item As BillItemData In BillQuotaManager.BillItem
            If item.ItemCode = billCode Then
                billItem = item
                Exit For
            End If
        Next
        If billItem Is Nothing Then Return False
        Dim findNode As TreeNode = FindListNode(billItem)
        If findNode Is Nothing Then Return False
        If Me.tvwBillList.SelectedNode Is findNode Then
            tvwBillList_AfterSelect(tvwBillList, New TreeViewEventArgs(findNode))
        Else
            Me.tvwBillList.SelectedNode = findNode
        End If
        gvwBillItem.FocusedRowHandle = gvwBillItem.FindRow(billItem)
        Return True
    End Function

#End Region

#Region "  私有过程  "

    ''' <summary>
    ''' The sender is ignored; the label and the tree are always taken from the current manager.
    ''' </summary>
    Private Sub billQuotaManager_BillTagChanged(ByVal sender As Object, ByVal e As EventArgs)
        lblBillType.Text = BillQuotaManager.BillTag
        BillQuotaManager.LoadBillList(Me.tvwBillList)
    End Sub

    Private Sub gvwItem_CustomDrawRowIndicator(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventArgs) _
    Handles gvwBillItem.CustomDrawRowIndicator
        ' Data rows show 1-based numbers (row handle 0 shows "1"); negative handles keep the
        ' default indicator.
        If e.RowHandle >= 0 AndAlso e.Info.IsRowIndicator Then
            e.Info.DisplayText = (e.RowHandle + 1).ToString
        End If
    End Sub

    Private Sub gvwBillItem_FocusedRowChanged( _
    ByVal sender As System.Object, _
    ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) _
    Handles gvwBillItem.FocusedRowChanged
        ' Only in search mode does focus move the tree selection; the flag is cleared around that
        ' move and restored after it.
        Dim billItemData As BillItemData = Me.gvwBillItem.GetRow(e.FocusedRowHandle)
        If billItemData Is Nothing Then Exit Sub
        If onDisplaySearch Then
            handleListNodeSelected = False
            Dim findNode As TreeNode = FindListNode(billItemData)
            If findNode IsNot Nothing Then Me.tvwBillList.SelectedNode = findNode
            handleListNodeSelected = True
        End If
    End Sub

    Private Sub gvwBillItem_RowClick( _
    ByVal sender As System.Object, _
    ByVal e As DevExpress.XtraGrid.Views.Grid.RowClickEventArgs) _
    Handles gvwBillItem.RowClick
        RaiseEvent ItemClick(Me, e)
    End Sub

    Private Sub radCallType_CheckedChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles radReplaceBill.CheckedChanged, _
    radAddBill.CheckedChanged
        ' Both radio buttons share this handler, and any state in which the Add button is
        ' unchecked counts as Replace.
        If radAddBill.Checked Then
            _callType = BillQuotaCallType.Add
        Else
            _callType = BillQuotaCallType.Replace
        End If
    End Sub

    Private Sub tvwBillList_AfterSelect( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles tvwBillList.AfterSelect
        ' Names are prepended from the selected node up to the root, each followed by a comma:
        ' node "03" under root "01" yields "01,03,".
        If Not handleListNodeSelected Then Exit Sub
        Dim curNode As TreeNode = e.Node
        Dim levelId As String = ""
        Do
            levelId = curNode.Name & "," & levelId
            If curNode.Parent Is Nothing Then Exit Do
            curNode = curNode.Parent
        Loop
        gcBillItem.DataSource = BillQuotaManager.GetBillItemByLevleId(levelId)
        onDisplaySearch = False
    End Sub

    Private Sub txtBillSearchText_TextChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles txtBillSearchText.TextChanged
        ' Whitespace-only text counts as empty; the query itself uses the trimmed text.
        onDisplaySearch = Not String.IsNullOrWhiteSpace(txtBillSearchText.Text)
        If onDisplaySearch Then
            gcBillItem.DataSource = BillQuotaManager.QuerBillItem(txtBillSearchText.Text.Trim)
            If gvwBillItem.RowCount > 0 Then
                ' Passes row handle 0 as focused so the tree moves to the first result's node.
                gvwBillItem_FocusedRowChanged(gvwBillItem, New FocusedRowChangedEventArgs(-1, 0))
            End If
        Else
            ' Clearing the box restores the selected node's items; with no node selected, the grid
            ' keeps the last search results.
            txtBillSearchText.Text = Nothing
            If tvwBillList.SelectedNode Is Nothing Then Exit Sub
            tvwBillList_AfterSelect(tvwBillList, New TreeViewEventArgs(tvwBillList.SelectedNode))
        End If
    End Sub

    Private Function FindListNode(ByVal billItem As BillItemData) As TreeNode
        ' Expects LevelId in the comma-terminated form built in AfterSelect: "01,03," becomes
        ' "01,03" and then "03", the deepest node's name, which is matched against node names.
        Dim levelCode As String = billItem.LevelId.Substring(0, billItem.LevelId.Length - 1)
        levelCode = levelCode.Substring(levelCode.LastIndexOf(","c) + 1)
        Dim findNode As TreeNode = Me.tvwBillList.FindNode(Function(curNode As TreeNode) curNode.Name = levelCode)
        Return findNode
    End Function

#End Region

    ''' <summary>
    ''' Filled on each grid double-click; Nothing when there is no focused row or no tree node is
    ''' selected. The parent node comes from the item's LevelId, not from the current tree
    ''' selection.
    ''' </summary>
    Public SelectNodeData As SelectBillData

    Private Sub gvwBillItem_DoubleClick(sender As Object, e As EventArgs) Handles gvwBillItem.DoubleClick
        If gvwBillItem.GetFocusedRow Is Nothing OrElse Me.tvwBillList.SelectedNode Is Nothing Then
            SelectNodeData = Nothing
        Else
            SelectNodeData = New SelectBillData
            SelectNodeData.BillItemData = gvwBillItem.GetFocusedRow()
            SelectNodeData.SelectParnetNode = FindListNode(SelectNodeData.BillItemData)
        End If
        RaiseEvent ItemDouble(Me, e)
    End Sub

    ''' <summary>
    ''' Expands or collapses every node in the tree at once.
    ''' </summary>
    Private Sub btnExtend_Click(sender As Object, e As EventArgs) Handles btnExtend.Click
        Me.tvwBillList.ExpandAll()
    End Sub

    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        Me.tvwBillList.CollapseAll()
    End Sub
End Class
End Namespace
