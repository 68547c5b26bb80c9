' Handles bracket typing, tab syncing and the component tree on the match-condition form. Picking
' a tree node sets billQuotaManagerView.ConditionActiveType from the node's text, then regroups
' and refreshes the bill and quota banded grids. The expand button re-runs that selection handler
' for the current node so the grids follow it after expanding. The collapse button keeps the
' selection across the collapse, and the two tab controls mirror each other's selected index.
Imports RaldaZa.AzBase3D
Imports DevExpress.XtraEditors.Repository
Imports RaldaZa.AzBase3D.Document
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraEditors

Partial Public Class MatchConditionEditForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 在TXT中输入括号
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub riTxtOperand_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles riTxtQuotaOperand.KeyPress, riTxtBillOperand.KeyPress
        ' Typing an opening bracket, full-width or ASCII, replaces the selection with an ASCII
        ' pair and puts the caret between them. Marking the key handled stops the typed character
        ' from also being inserted; for example, typing （ into "a|b" gives "a(|)b".
        Dim currentControl As TextEdit = sender
        Select Case e.KeyChar
            Case "(", "（"
                currentControl.SelectedText = "()"
                currentControl.SelectionStart -= 1
                e.Handled = True
            Case "[", "【"
                currentControl.SelectedText = "[]"
                currentControl.SelectionStart -= 1
                e.Handled = True
            Case "{"
                currentControl.SelectedText = "{}"
                currentControl.SelectionStart -= 1
                e.Handled = True
        End Select
    End Sub


    ''' <summary>
    ''' 获取非隐藏行的项目编码
    ''' </summary>
    ''' <param name="viewData">当前数据行</param>
    ''' <remarks></remarks>
    Private Function RowCellClick_ItemCode(viewData As BillQuotaMatchView) As BillQuotaMatchView
        ' Rows with an empty ItemCode belong to the nearest earlier row that has one, so the
        ' method walks back one row per recursive call. With rows A (code set), B and C (both
        ' empty), passing C returns A. The first row, or a row not in the list (IndexOf gives -1),
        ' is returned unchanged.
        If String.IsNullOrEmpty(viewData.ItemCode) Then
            Dim index As Integer = billQuotaManagerView.QuotaConditionItem.IndexOf(viewData)
            If index <= 0 Then Return viewData
            viewData = TryCast(billQuotaManagerView.QuotaConditionItem(index - 1), BillQuotaMatchView)
            Return RowCellClick_ItemCode(viewData)
        End If
        Return viewData
    End Function

    Private Sub tacBillQuotaCondition_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles tacBillQuotaCondition.SelectedIndexChanged
        ' Keeps the navigation tabs and the condition tabs on the same page index.
        tacBillQuotaNavigate.SelectedIndex = tacBillQuotaCondition.SelectedIndex
    End Sub

    Private Sub tacBillQuotaNavigate_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles tacBillQuotaNavigate.SelectedIndexChanged
        tacBillQuotaCondition.SelectedIndex = tacBillQuotaNavigate.SelectedIndex
    End Sub

    ''' <summary>
    ''' 展开树形
    ''' </summary>
    Private Sub tspBtnOpen_Click(sender As Object, e As EventArgs) Handles tspBtnOpen.Click
        tvwComponentList.ExpandAll()
        If tvwComponentList.SelectedNode Is Nothing Then Return
        ' No new selection happens here, so the BeforeSelect handler is replayed for the
        ' already-selected node to reapply the active type and grid grouping after expanding.
        tvwComponentList_BeforeSelect(
            tvwComponentList,
            New TreeViewCancelEventArgs(
                tvwComponentList.SelectedNode,
                False,
                TreeViewAction.ByMouse))
        tvwComponentList.SelectedNode.EnsureVisible()
    End Sub

    Private Sub tspBtnClose_Click(sender As Object, e As EventArgs) Handles tspBtnClose.Click
        ' The selection is saved before collapsing and assigned back afterwards so the same node
        ' stays selected.
        Dim selectedNode = tvwComponentList.SelectedNode
        tvwComponentList.CollapseAll()
        tvwComponentList.SelectedNode = selectedNode
    End Sub


    ''' <summary>
    ''' 选择新层后确定活动构件类型集合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tvwComponentList_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) _
        Handles tvwComponentList.BeforeSelect
        Try
            ' Level 0 nodes name a component group, so the grids are grouped by component type and
            ' all groups are expanded. Level 1 nodes name a single component type, so grouping is
            ' removed, and deeper nodes clear the active type. If the text doesn't parse as the
            ' enum, the active type keeps its previous value while the grouping still changes.
            If e.Node.Level = 0 Then
                Dim groupName As AzComponentGroup
                If [Enum].TryParse(e.Node.Text, groupName) Then
                    billQuotaManagerView.ConditionActiveType = groupName
                End If
                gdcBillComponentType.GroupIndex = 0
                gdcQuotaComponentType.GroupIndex = 0
                bvwBillCondition.ExpandAllGroups()
                bvwQuotaCondition.ExpandAllGroups()
            ElseIf e.Node.Level = 1 Then
                Dim typeName As AzComponentType
                If [Enum].TryParse(e.Node.Text, typeName) Then
                    billQuotaManagerView.ConditionActiveType = typeName
                End If
                gdcBillComponentType.GroupIndex = -1
                gdcQuotaComponentType.GroupIndex = -1
            Else
                billQuotaManagerView.ConditionActiveType = Nothing
            End If
            ' Both views are refreshed so they re-read their rows under the new active type.
            bvwBillCondition.RefreshData()
            bvwQuotaCondition.RefreshData()
        Catch ex As Exception
            ' Any failure cancels the selection so the tree stays on the previous node, and the
            ' message is shown as a warning.
            e.Cancel = True
            MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

End Class
