' Shows a checkbox tree that lets the user pick component entries, then passes the picked entries
' to the owning form. InitTree must store the model list before the form loads, because the Load
' handler builds the tree from it. The tree has four levels: a root, then each speciality, then
' each type within that speciality, then one node per entry. When Confirm is clicked, the code
' reads the HashIDs of the checked entry nodes and matches them back to the entry models. The
' window caption decides whether the owner exports or imports those entries.
Imports RaldaZa.Az3D.Base.Model

Public Class ExpoerSelectClassFrm
    Private _nodeHaddList As List(Of NodeHandCalculaModel)

    Private Sub ExpoerSelectClassFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' With no list or an empty list, the tree stays empty, so Confirm then collects no IDs.
        If _nodeHaddList Is Nothing OrElse _nodeHaddList.Count = 0 Then Exit Sub
        '初始化树形结构
        tvwClass.CheckBoxes = True
        '添加根节点
        Dim nodeRoot = tvwClass.Nodes.Add("所有专业")
        nodeRoot.Checked = True
        For Each specialName In (From f In _nodeHaddList Select f.Speciality).Distinct
            '添加专业
            Dim nodeTemp = New TreeNode(specialName)
            nodeTemp.Checked = True
            tvwClass.Nodes(0).Nodes.Add(nodeTemp)
            For Each typeName In (From f In _nodeHaddList Where f.Speciality = specialName Select f.TypeName).Distinct
                '添加类型
                Dim nodeTempType = nodeTemp.Nodes.Add(typeName)
                nodeTempType.Checked = True
                ' Filtering on both type and speciality keeps a type name that appears under two
                ' specialities as two separate groups.
                For Each nodeModel In From f In _nodeHaddList Where f.TypeName = typeName And f.Speciality = specialName Select f
                    ' Entries marked IsDele are left out, so they can never be selected.
                    For Each cptModel In nodeModel.SingleCPT.Where(Function(f) Not f.IsDele)
                        '添加实体
                        Dim nodeCpt = nodeTempType.Nodes.Add(cptModel.CptName)
                        ' Only entry nodes get a Tag. GetCheckAllTreeNode uses the Tag to tell
                        ' entries apart from grouping nodes.
                        nodeCpt.Tag = cptModel.HashID
                        nodeCpt.Checked = True
                    Next
                Next
            Next
        Next
        tvwClass.Nodes(0).Expand()
    End Sub

    Public Sub InitTree(ByVal list As List(Of NodeHandCalculaModel))
        _nodeHaddList = list
    End Sub

    ''' <summary>
    ''' 设置父节点的选择状态
    ''' </summary>
    ''' <param name="currNode"></param>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Private Sub setParentNodeCheckedState(ByVal currNode As TreeNode, ByVal state As Boolean)
        ' Walks upward and sets each ancestor in turn, stopping once it has set the root, whose
        ' Parent is Nothing. The caller must pass a node that has a parent.
        Dim currParentNode As TreeNode
        currParentNode = currNode.Parent
        currParentNode.Checked = state
        If currNode.Parent.Parent IsNot Nothing Then
            setParentNodeCheckedState(currNode.Parent, state)
        End If
    End Sub

    ''' <summary>
    ''' 设置子节点的选择状态
    ''' </summary>
    ''' <param name="currNode"></param>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Private Sub setChildNodeCheckedState(ByVal currNode As TreeNode, ByVal state As Boolean)
        Dim nodes As TreeNodeCollection = currNode.Nodes
        If nodes.Count > 0 Then
            For Each tn As TreeNode In nodes
                tn.Checked = state
                setChildNodeCheckedState(tn, state)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 树节点选中后事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tvwClass_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvwClass.AfterCheck
        ' Setting Checked in code raises AfterCheck with an Action other than ByMouse, so this
        ' test keeps the helper methods from triggering the handler again. Checking a node checks
        ' its whole subtree but leaves its ancestors as they are. Unchecking a node clears its
        ' subtree and every ancestor up to the root.
        If e.Action = TreeViewAction.ByMouse Then
            If e.Node.Checked Then
                '设置子节点是否被选中
                setChildNodeCheckedState(e.Node, True)
            ElseIf Not e.Node.Checked Then
                '取消选中节点的子节点
                setChildNodeCheckedState(e.Node, False)
                If e.Node.Parent IsNot Nothing Then
                    '设置所有父节点都处于未选中状态
                    setParentNodeCheckedState(e.Node, False)
                End If
            End If
        End If
    End Sub

    Private Sub btnTreeExpand_Click(sender As Object, e As EventArgs) Handles btnTreeExpand.Click
        tvwClass.ExpandAll()
    End Sub

    Private Sub btnTreeUnExpand_Click(sender As Object, e As EventArgs) Handles btnTreeUnExpand.Click
        tvwClass.CollapseAll()
    End Sub

    Private Sub btnConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Dim resultList As New List(Of Integer)
        '选中的所有实体
        If tvwClass.Nodes.Count > 0 Then Me.GetCheckAllTreeNode(tvwClass.Nodes(0), True, resultList)
        Dim resultCptList As New List(Of HandComputation_Single)
        ' A HashID that appears in several models is added once for each model. The result follows
        ' the order of the model list first, then the order of the tree.
        For Each nodeTemp In _nodeHaddList
            For Each cptHashId In resultList
                Dim cptModel = nodeTemp.SingleCPT.FirstOrDefault(Function(f) f.HashID = cptHashId)
                If cptModel Is Nothing Then Continue For
                resultCptList.Add(cptModel)
            Next
        Next
        ' The Owner must be a HandCalculationFrm. A caption of "选择实体信息" selects export, and any
        ' other caption selects import.
        Dim mainFrm As HandCalculationFrm = Me.Owner
        If Me.Text = "选择实体信息" Then
            mainFrm.ExperProjectDb(resultCptList)
        Else
            mainFrm.ImportProjectDb(resultCptList)
        End If
        '关闭当前窗口
        Me.Close()
    End Sub

    Private Sub GetCheckAllTreeNode(ByVal currNode As TreeNode, ByVal state As Boolean, ByRef list As List(Of Integer))
        Dim nodes As TreeNodeCollection = currNode.Nodes
        ' Grouping nodes have no Tag, so they are skipped. Passing True collects only the checked
        ' entries.
        If currNode.Checked = state AndAlso Not String.IsNullOrEmpty(currNode.Tag) Then
            list.Add(currNode.Tag)
        End If
        If nodes.Count > 0 Then
            For Each tn As TreeNode In nodes
                GetCheckAllTreeNode(tn, state, list)
            Next
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
