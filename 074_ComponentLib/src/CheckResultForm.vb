' Builds the result tree shown on this form. A caller first adds a root node with
' TreeView1_AddNode and gets it back through the ByRef argument. It then passes that node to the
' first TreeAddNode overload, or uses the second overload to add a heading straight under the tree
' root. Each child node is one CheckText message.
Imports System.Windows.Forms.TreeNode
Public Class CheckResultForm
    ''' <summary>
    ''' node must not be Nothing, because the heading is added to it before checkText is examined; a
    ''' null or empty collection still leaves an empty heading in the tree.
    ''' </summary>
    Public Sub TreeAddNode(ByVal str As String, ByVal node As TreeNode, ByVal checkText As Collection)
        Dim n As Integer
        Dim tree As TreeNode = Nothing
        Dim cht As CheckText
        tree = New TreeNode(str)
        tree.Name = "检查项目"
        node.Nodes.Add(tree)
        If checkText Is Nothing Then Exit Sub
        If checkText.Count <= 0 Then Exit Sub
        ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
        For n = 1 To checkText.Count
            Dim newnode As TreeNode = Nothing
            cht = checkText(n)
            newnode = New TreeNode(cht.str)
            ' The node key is fid and fno joined as text with no separator, so fid 12 and fno 3
            ' give the key "123".
            newnode.Name = cht.fid & cht.fno
            tree.Nodes.Add(newnode)
        Next
    End Sub
    ''' <summary>
    ''' Adds the heading as a top-level node of TreeView1 rather than under a given node; otherwise
    ''' it works the same as the overload above.
    ''' </summary>
    Public Sub TreeAddNode(ByVal str As String, ByVal checkText As Collection)
        Dim n As Integer
        Dim tree As TreeNode = Nothing
        Dim cht As CheckText
        tree = New TreeNode(str)
        tree.Name = "层检查项目"
        TreeView1.Nodes.Add(tree)
        If checkText Is Nothing Then Exit Sub
        If checkText.Count <= 0 Then Exit Sub
        For n = 1 To checkText.Count
            Dim newnode As TreeNode = Nothing
            cht = checkText(n)
            newnode = New TreeNode(cht.str)
            newnode.Name = cht.fid & cht.fno
            tree.Nodes.Add(newnode)
        Next
    End Sub
    Public Sub TreeView1_AddNode(ByVal str As String, ByRef node As TreeNode)
        Dim treenode As TreeNode = Nothing
        treenode = New TreeNode(str)
        treenode.Name = "层数"
        Me.TreeView1.Nodes.Add(treenode)
        ' Hands the new root back to the caller so it can be passed to the first TreeAddNode
        ' overload.
        node = treenode
    End Sub
    Private Sub RoomResultForm_Load_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        If e.Node.Name = "TreeNodeRm" Then
            Exit Sub
        End If
    End Sub
End Class
