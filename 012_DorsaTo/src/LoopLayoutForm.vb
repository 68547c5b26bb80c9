' Loads the electrical system manager's records that are not marked deleted into a checkable tree
' and fills HashLoopIds with the IDs of every checked node as strings. The load handler builds the
' list bound as the tree's data source. The OK handler reads each checked node back through that
' binding, so callers should read HashLoopIds only after the dialog returns OK.
Imports ComponentFunctionLib

Public Class LoopLayoutForm
    Private _loopData As New List(Of TreeNodeItem)
    Public HashLoopIds As New HashSet(Of String)
    Private Sub LoopLayoutForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadTreeData()
    End Sub

    Private Sub LoadTreeData()
        ' Clearing first lets a repeat load rebind fresh records instead of appending duplicates.
        _loopData.Clear()
        Dim mngr = AZCommInit.CommInit.ProjectDocment3DManager.ElecSystemManager
        ' When no manager exists, the null-conditional call leaves dataArr as Nothing and the tree
        ' is bound to an empty list.
        Dim dataArr = mngr?.GetAllDatas
        If dataArr IsNot Nothing Then
            For Each nodeData In dataArr
                If nodeData.IsDelete = False Then
                    Dim liteNodeData = New TreeNodeItem(nodeData.ID, nodeData.ParentID, nodeData.Name)
                    _loopData.Add(liteNodeData)
                End If
            Next
        End If
        treeLoop.DataSource = _loopData
        treeLoop.ExpandAll()
    End Sub

    Private Sub treeLoop_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles treeLoop.AfterCheckNode
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If treeLoop.GetAllCheckedNodes.Count > 0 Then
            DialogResult = DialogResult.OK
            ' Clearing drops IDs from an earlier confirmation, and the HashSet ignores duplicate
            ' IDs; when nothing is checked, a message is shown and the dialog stays open.
            HashLoopIds.Clear()
            For Each node In treeLoop.GetAllCheckedNodes
                Dim data = CType(treeLoop.GetDataRecordByNode(node), TreeNodeItem)
                HashLoopIds.Add(CStr(data.ID))
            Next
        Else
            MessageBox.Show("请先勾选系统回路")
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
