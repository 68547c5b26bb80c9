' Copies a DevExpress TreeList into a new Windows Forms TreeListView, keeping the node hierarchy
' and the first fourteen cell values of each node. TreeListTransTreeListView builds the top-level
' items and hands each child node to NodeTransTreeListViewItem, which calls itself down every
' deeper level. Both methods are Shared and touch no form state, so they work on whatever TreeList
' they are given.
Partial Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Whatever the caller passed in tree is replaced by a fresh, unsorted TreeListView, so a
    ''' Nothing treelist still hands back an empty view rather than Nothing.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(ByVal treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As System.Windows.Forms.TreeListView)
        tree = New System.Windows.Forms.TreeListView
        ' Sorting is switched off so items keep the TreeList's node order instead of being
        ' reordered by text.
        tree.Items.SortOrder = System.Windows.Forms.SortOrder.None
        If treelist Is Nothing Then Exit Sub
        For ix As Integer = 0 To treelist.Nodes.Count - 1
            Dim tlnode As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes(ix)
            Dim str0 As String = ""
            ' Cell 0 becomes the item's own text, and a missing value becomes an empty string;
            ' other values are converted to String implicitly on assignment.
            If tlnode(0) Is Nothing Then str0 = "" Else str0 = tlnode(0)
            Dim tvliitem As New System.Windows.Forms.TreeListViewItem(str0)
            ' Cells 1 through 13 are added in order as subitems, with Nothing written as an empty
            ' string, so every item gets exactly thirteen subitems and the columns stay aligned.
            If tlnode(1) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(1))
            If tlnode(2) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(2))
            If tlnode(3) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(3))
            If tlnode(4) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(4))
            If tlnode(5) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(5))
            If tlnode(6) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(6))
            If tlnode(7) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(7))
            If tlnode(8) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(8))
            If tlnode(9) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(9))
            If tlnode(10) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(10))
            If tlnode(11) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(11))
            If tlnode(12) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(12))
            If tlnode(13) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(tlnode(13))
            tree.Items.Add(tvliitem)
            ' Only root nodes are handled in this loop; each child and every deeper level is added
            ' under its parent item by the recursive helper.
            For ix2 As Integer = 0 To tlnode.Nodes.Count - 1
                NodeTransTreeListViewItem(tlnode.Nodes(ix2), tvliitem)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds one item from node, appends it under reitem, then recurses with the new item as
    ''' parent, so depth in the view matches depth in the TreeList. For example, a node with two
    ''' children, one of which has a child of its own, leads to four calls in total.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef reitem As System.Windows.Forms.TreeListViewItem)
        Dim str0 As String = ""
        If node(0) Is Nothing Then str0 = "" Else str0 = node(0)
        Dim tvliitem As New System.Windows.Forms.TreeListViewItem(str0)
        If node(1) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(1))
        If node(2) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(2))
        If node(3) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(3))
        If node(4) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(4))
        If node(5) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(5))
        If node(6) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(6))
        If node(7) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(7))
        If node(8) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(8))
        If node(9) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(9))
        If node(10) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(10))
        If node(11) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(11))
        If node(12) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(12))
        If node(13) Is Nothing Then tvliitem.SubItems.Add("") Else tvliitem.SubItems.Add(node(13))
        reitem.Items.Add(tvliitem)
        ' Leaf nodes have no children, so the recursion ends here.
        If node.Nodes.Count > 0 Then
            For ix2 As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(ix2), tvliitem)
            Next
        End If
    End Sub

End Class
