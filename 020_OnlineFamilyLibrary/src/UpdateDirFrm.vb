Imports FENLALIO.Model.FiveDAPIModel

''' <summary>
''' 选择族库分类: 把 DirectoryList 按上下级列成树(同级按 Sort), 确定后 TreeSelectDire 为选中的分类(未选为 Nothing)。
''' DirectoryList must be set before the form is shown.
''' </summary>
Public Class UpdateDirFrm
    Public Property DirectoryList As List(Of CategoryDirectoryInfo)

    Public Property TreeSelectDire As CategoryDirectoryInfo

    Private Sub UpdateDirFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        trvDirectory.Nodes.Clear()
        If DirectoryList Is Nothing Then
            Return
        End If
        ' a category whose parent is not in the list is shown at the top level
        For Each item In DirectoryList.Where(Function(x) Not x.ParentID.HasValue OrElse Not DirectoryList.Any(Function(y) y.ID = x.ParentID)).OrderBy(Function(x) x.Sort)
            AddNode(trvDirectory.Nodes, item)
        Next
        trvDirectory.ExpandAll()
    End Sub

    Private Sub AddNode(nodes As TreeNodeCollection, item As CategoryDirectoryInfo)
        Dim node = nodes.Add(item.Name)
        node.Tag = item
        For Each child In DirectoryList.Where(Function(x) x.ParentID.HasValue AndAlso x.ParentID = item.ID).OrderBy(Function(x) x.Sort)
            AddNode(node.Nodes, child)
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        TreeSelectDire = If(trvDirectory.SelectedNode Is Nothing, Nothing, CType(trvDirectory.SelectedNode.Tag, CategoryDirectoryInfo))
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
