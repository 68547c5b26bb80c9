' A dialog that lists matching items in a tree, with leaves grouped under parent nodes, and shows
' a grid of project outputs for the selected leaf. Rows are kept when their specialty name equals
' the leaf's parent text and their CptName equals the leaf text. BeforeSelect resets the outgoing
' node to white, and AfterSelect paints the new one light blue and refilters the grid. OK returns
' DialogResult.OK only when a grid row is selected and the user confirms.
Imports RaldaZa.Az3D.Base

Public Class frmReplaceItem


#Region "字段"
    Private dataSource As New List(Of CalculationProjectOutputModel)
#End Region

    Public Sub New(liSameItem As List(Of TreeNode), projectOutputDataSource As List(Of CalculationProjectOutputModel))
        InitializeComponent()
        For Each item In liSameItem
            tvSameItem.Nodes.Add(item)
        Next
        tvSameItem.ExpandAll()
        dataSource = projectOutputDataSource
        If tvSameItem.Nodes.Count > 0 Then
            ' Setting SelectedNode raises AfterSelect, so the grid is filled for the first leaf as
            ' soon as the form opens.
            tvSameItem.SelectedNode = tvSameItem.Nodes(0).Nodes(0)
        End If

    End Sub


    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        If tvSameItem.SelectedNode IsNot Nothing Then
            ' The highlight is cleared because collapsing and reselecting the first leaf paints a
            ' new highlight.
            tvSameItem.SelectedNode.BackColor = Color.White
        End If
        tvSameItem.CollapseAll()
        If tvSameItem.Nodes.Count > 0 Then
            If tvSameItem.Nodes(0).Nodes.Count > 0 Then
                tvSameItem.SelectedNode = tvSameItem.Nodes(0).Nodes(0)
            End If
        End If
    End Sub

    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        tvSameItem.ExpandAll()
    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        If gvwProjectOutput.RowCount = 0 OrElse gvwProjectOutput.SelectedRowsCount = 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            If MsgBox("确认替换选中构件特殊内容？", MsgBoxStyle.YesNo, "") <> MsgBoxResult.Yes Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SelectTreeNode(node As TreeNode)
        If node.Nodes.Count > 0 Then
            ' A parent node is swapped for its first child, so clicking a group shows the rows of
            ' its first leaf.
            node = node.Nodes(0)
        End If
        gcProjectOutput.DataSource = dataSource.Where(Function(x) x.SpecialtyData.Name = node.Parent.Text AndAlso x.CptName = node.Text).ToList

    End Sub

    Private Sub tvSameItem_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvSameItem.AfterSelect
        tvSameItem.SelectedNode.BackColor = Color.LightSkyBlue
        If tvSameItem.SelectedNode IsNot Nothing Then
            SelectTreeNode(tvSameItem.SelectedNode)
        End If
    End Sub

    ''' <summary>
    ''' Clears the old highlight before AfterSelect paints the new node.
    ''' </summary>
    Private Sub tvSameItem_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles tvSameItem.BeforeSelect
        If tvSameItem.SelectedNode Is Nothing Then
            Return
        Else
            tvSameItem.SelectedNode.BackColor = Color.White
        End If
    End Sub
End Class
