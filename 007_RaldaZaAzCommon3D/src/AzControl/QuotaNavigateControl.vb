' Shows quota directories as a tree and the quota items of one directory, or of a text search, in
' a grid, all drawn from the assigned BillQuotaManager. Assigning the manager fills the tree and
' subscribes to QuotaTagChanged, which refills it whenever the tag changes. Selecting a tree node
' loads the grid from that node's comma-joined path. While search results are shown, moving the
' grid focus selects the matching tree node, and handleListNodeSelected is briefly cleared so that
' selection does not reload the grid. Row clicks are raised as ItemClick, and the radio buttons
' set CallType.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D.Document
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports RaldaZa.AzBase3D

Namespace AzControl
''' <summary>
''' 定额导航控件。
''' </summary>
Public Class QuotaNavigateControl

    ''' <summary>
    ''' True while the grid holds search results rather than one directory's items; only then does a
    ''' grid focus change move the tree selection.
    ''' </summary>
    Dim onDisplaySearch As Boolean = False
    ''' <summary>
    ''' While False, AfterSelect ignores tree selections, so selecting the directory of a search hit
    ''' keeps the search results in the grid.
    ''' </summary>
    Dim handleListNodeSelected As Boolean = True

#Region "Ctor"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Event Definations"

    ''' <summary>
    ''' 鼠标单击定额导航控件上的定额项时触发。
    ''' </summary>
    <Description("鼠标单击定额导航控件上的定额项时触发。")>
    Public Event ItemClick(sender As Object, e As MouseEventArgs)

#End Region

    ''' <summary>
    ''' 获取或设置与该定额导航控件相关联的清单定额库管理器
    ''' 系统默认情况下只会同时调用一个清单定额库管理器。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BillQuotaManager As BillQuotaManager
        Get
            Return _billQuotaManager
        End Get

        Set(value As BillQuotaManager)

            ' 删除相应的事件监听
            If _billQuotaManager IsNot Nothing Then
                ' Assigning the same manager again exits early, avoiding a second handler
                ' subscription and a needless reload.
                If _billQuotaManager.Equals(value) Then Exit Property

                RemoveHandler _billQuotaManager.QuotaTagChanged, AddressOf billQuotaManager_QuotaTagChanged
            End If

            _billQuotaManager = value

            ' 初始化控件中的显示信息
            Me.gcQuotaItem.DataSource = Nothing
            If _billQuotaManager Is Nothing Then
                tvwQuotaList.Nodes.Clear()
            Else
                ' Calls the handler directly so the label and tree show the new manager at once,
                ' before any tag change is raised.
                billQuotaManager_QuotaTagChanged(_billQuotaManager, New EventArgs)
                AddHandler _billQuotaManager.QuotaTagChanged, AddressOf billQuotaManager_QuotaTagChanged
            End If

        End Set
    End Property

    Dim _billQuotaManager As BillQuotaManager

    ''' <summary>
    ''' 获取定额导航控件的定额项调用方式。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property CallType As BillQuotaCallType
        Get
            Return _callType
        End Get
    End Property

    ''' <summary>
    ''' 获取定额导航控件上当前选中的定额项。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property FocusedItem As QuotaItemData
        Get
            Return gvwQuotaItem.GetFocusedRow
        End Get
    End Property

    ''' <summary>
    ''' 使用输入的清单编号在定额项中定位定额，并返回定位情况。
    ''' </summary>
    ''' <param name="billCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LocateItemByCode(billCode As String) As Boolean
        Dim billItem As QuotaItemData = Nothing
        ' Linear scan where the first item whose code matches exactly wins; an unmatched code
        ' returns False below.
        For Each q In BillQuotaManager.QuotaItem
            If q.ItemCode = billCode Then
                billItem = q
                Exit For
            End If
        Next

        If billItem Is Nothing Then Return False

        Dim matchTreeNode As TreeNode = FindListNode(billItem)
        If matchTreeNode Is Nothing Then Return False
        ' Assigning SelectedNode its current value raises no AfterSelect, so the handler is called
        ' directly to reload the grid and leave search mode.
        If tvwQuotaList.SelectedNode Is matchTreeNode Then
            tvwQuotaList_AfterSelect(tvwQuotaList, New TreeViewEventArgs(matchTreeNode))
        Else
            tvwQuotaList.SelectedNode = matchTreeNode
        End If
        ' Runs after the grid is reloaded with the directory's items, so FindRow searches the new
        ' data source.
        gvwQuotaItem.FocusedRowHandle = gvwQuotaItem.FindRow(billItem)

        Return True
    End Function

#Region "Page Data Load"

    ''' <summary>
    ''' 监听清单库加载完成事件，从库里导出所需的定额数据列表。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub billQuotaManager_QuotaTagChanged(sender As Object, e As EventArgs)
        lblQuotaType.Text = BillQuotaManager.QuotaTag
        BillQuotaManager.LoadQuotaList(tvwQuotaList)
    End Sub

#Region "Grid Data Init and Handle"

#Region "GridView Events"

    Private Sub gvwQuotaItem_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvwQuotaItem.CustomDrawRowIndicator
        ' Negative handles are not data rows; handle 0 is shown as "1", so numbering starts at
        ' one.
        If e.RowHandle >= 0 AndAlso e.Info.IsRowIndicator Then
            e.Info.DisplayText = (e.RowHandle + 1).ToString
        End If
    End Sub

    ''' <summary>
    ''' 当定额项的选择改变时，更新选中的定额列表目录。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gvwQuotaItem_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles gvwQuotaItem.FocusedRowChanged
        Dim billItem As QuotaItemData = gvwQuotaItem.GetFocusedRow
        If billItem Is Nothing Then Exit Sub

        ' In directory mode the tree already shows this item's directory, so it is only synced for
        ' search results.
        If onDisplaySearch Then
            handleListNodeSelected = False

            Dim matchTreeNode As TreeNode = FindListNode(billItem)
            If matchTreeNode IsNot Nothing Then tvwQuotaList.SelectedNode = matchTreeNode

            handleListNodeSelected = True
        End If
    End Sub

    Private Sub gvwQuotaItem_RowClick(sender As Object, e As RowClickEventArgs) Handles gvwQuotaItem.RowClick

        RaiseEvent ItemClick(Me, e)

    End Sub

#End Region

#End Region

#End Region

#Region "Navigation Tree Actions"

    ''' <summary>
    ''' 定额项调用方式。
    ''' </summary>
    ''' <remarks></remarks>
    Private _callType As BillQuotaCallType = BillQuotaCallType.Add

    ''' <summary>
    ''' 监听定额项调用方式改变事件，并更新相应变量。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub radCallType_CheckedChanged(sender As Object, e As EventArgs) Handles radAddQuota.CheckedChanged, radReplaceQuota.CheckedChanged, radInsertQuota.CheckedChanged
        ' Runs for both the radio being unchecked and the one being checked; it reads the current
        ' state, and Replace is the fallback when neither Add nor Insert is checked.
        If radAddQuota.Checked Then
            _callType = BillQuotaCallType.Add
        ElseIf radInsertQuota.Checked Then
            _callType = BillQuotaCallType.Insert
        Else
            _callType = BillQuotaCallType.Replace
        End If
    End Sub

    ''' <summary>
    ''' 单击定额列表目录时，更新下方定额项列表。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tvwQuotaList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwQuotaList.AfterSelect
        If Not handleListNodeSelected Then Exit Sub

        Dim selNode As TreeNode = e.Node
        Dim levelId As String = ""

        ' Walks up to the root, prepending each name: a node C under B under A gives "A,B,C," with
        ' a trailing comma.
        Do
            levelId = selNode.Name & "," & levelId
            If selNode.Parent Is Nothing Then Exit Do
            selNode = selNode.Parent
        Loop

        ' Choosing a directory leaves search mode, so later focus changes do not move the tree.
        onDisplaySearch = False
        Me.gcQuotaItem.DataSource = BillQuotaManager.GetQuotaItemByLevelId(levelId)
    End Sub

    ''' <summary>
    ''' 当搜索栏中的搜索文字改变时，更新搜索结果。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtQuotaSearchText_TextChanged(sender As Object, e As EventArgs) Handles txtQuotaSearchText.TextChanged
        ' Text that is only whitespace counts as no search.
        onDisplaySearch = Not String.IsNullOrWhiteSpace(txtQuotaSearchText.Text)

        If onDisplaySearch Then
            Me.gcQuotaItem.DataSource = BillQuotaManager.QueryQuotaItem(txtQuotaSearchText.Text.Trim)
            If gvwQuotaItem.RowCount > 0 Then
                ' Syncs the tree to the focused result; the handler reads the focused row, not
                ' these arguments.
                gvwQuotaItem_FocusedRowChanged(gvwQuotaItem, New FocusedRowChangedEventArgs(-1, 0))
            End If
        Else
            ' Clears whitespace-only input, then the grid goes back to the selected directory's
            ' items, or stays as is if no node is selected.
            txtQuotaSearchText.Text = Nothing
            If tvwQuotaList.SelectedNode Is Nothing Then Exit Sub

            tvwQuotaList_AfterSelect(tvwQuotaList, New TreeViewEventArgs(tvwQuotaList.SelectedNode))
        End If
    End Sub

#End Region

    ''' <summary>
    ''' 根据指定的清单项目信息返回对应的定额列表目录中的节点
    ''' </summary>
    ''' <param name="billItem">需要定位的清单项目</param>
    ''' <returns></returns>
    Private Function FindListNode(billItem As QuotaItemData) As TreeNode
        ' Drops the last character and keeps the text after the final comma: "A,B,C," becomes
        ' "A,B,C" and then "C", the name of the item's own directory node.
        Dim listLevelId As String = billItem.LevelId.Substring(0, billItem.LevelId.Length - 1)
        listLevelId = listLevelId.Substring(listLevelId.LastIndexOf(","c) + 1)

        ' Matches node names against that segment; a Nothing result makes callers skip the tree
        ' update or return False.
        Dim matchTreeNode As TreeNode = tvwQuotaList.FindNode(Function(curNode) curNode.Name = listLevelId)
        Return matchTreeNode
    End Function

End Class
End Namespace
