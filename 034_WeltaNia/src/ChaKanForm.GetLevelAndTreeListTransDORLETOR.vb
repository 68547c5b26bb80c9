' Copies DevExpress TreeList data into TreeListView items and measures how deep a tree's hierarchy
' goes. The two GetLevel overloads walk a tree depth-first without recursion. They keep the
' current child position of each level in the shared itemIdx array, so that array needs a slot for
' every level the tree reaches, and each call overwrites it. The conversion routines create a
' fresh TreeListView, copy each root node's columns into an item, and recurse through child nodes
' so the view mirrors the source hierarchy in source order.
Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the largest Level+1 among nodes that have children and are expanded, or 0 if there
    ''' are none. Collapsed branches are still walked but don't raise the result. Example: an
    ''' expanded root A with a collapsed child B that holds C gives 1, because only A qualifies.
    ''' </summary>
    Private Function GetLevel(data As DevExpress.XtraTreeList.TreeList) As Integer
        If data.Nodes.Count = 0 Then
            Return 0
        End If
        Dim item As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes(0)
        Dim level As Integer = 0
        ' Seeds the position of the first root; each descent below resets the child level's slot
        ' to 0.
        itemIdx(item.Level) = 0
        While True
            If item.Nodes.Count <> 0 Then
                If item.Expanded Then
                    If (level <= item.Level) Then
                        level = item.Level + 1
                    End If

                End If

            End If
            ' Descends to the first child whatever the expanded state, so the walk visits every
            ' node.
            If (item.Nodes.Count > 0) Then
                item = item.Nodes(0)
                itemIdx(item.Level) = 0
            Else
                ' Climb loop: finds the next sibling of the current node, or of the nearest
                ' ancestor that has one.
                Dim parentItem As DevExpress.XtraTreeList.Nodes.TreeListNode = item.ParentNode
                While (True)
                    If (item.Level = 0) Then
                        ' When the last root has no unvisited descendants left, the walk is
                        ' complete.
                        If (itemIdx(0) = data.Nodes.Count - 1) Then
                            Return level
                        End If
                        itemIdx(0) += 1
                        item = data.Nodes(itemIdx(0))
                        Exit While
                    End If

                    ' The current node is the last child of its parent, so move up one level and
                    ' look for the parent's next sibling.
                    If (itemIdx(item.Level) = parentItem.Nodes.Count - 1) Then
                        item = parentItem
                        parentItem = item.ParentNode
                    Else
                        itemIdx(item.Level) += 1
                        item = parentItem.Nodes(itemIdx(item.Level))
                        Exit While
                    End If
                End While
            End If

        End While
    End Function

    ''' <summary>
    ''' Same walk over a TreeListView, but with no expanded test, so the result is the Level of the
    ''' deepest item overall. Only roots gives 0, and a root with a grandchild gives 2.
    ''' </summary>
    Private Function GetLevel(data As TreeListView) As Integer
        If data.ItemsCount = 0 Then
            Return 0
        End If
        Dim item As TreeListViewItem = data.Items(0)
        Dim level As Integer = 0
        itemIdx(item.Level) = 0
        While True
            If item.Items.Count <> 0 Then
                If level <= item.Level Then
                    level = item.Level + 1
                End If
            End If
            If (item.ChildrenCount > 0) Then
                item = item.Items(0)
                itemIdx(item.Level) = 0
            Else
                Dim parentItem As TreeListViewItem = item.Parent
                While (True)
                    If (item.Level = 0) Then
                        ' Items here holds the top-level items, which itemIdx(0) indexes.
                        If (itemIdx(0) = data.Items.Count - 1) Then
                            Return level
                        End If
                        itemIdx(0) += 1
                        item = data.Items(itemIdx(0))
                        Exit While
                    End If

                    If (itemIdx(item.Level) = parentItem.Items.Count - 1) Then
                        item = parentItem
                        parentItem = item.Parent
                    Else
                        itemIdx(item.Level) += 1
                        item = parentItem.Items(itemIdx(item.Level))
                        Exit While
                    End If
                End While
            End If
        End While
    End Function


    ''' <summary>
    ''' Replaces the caller's variable with a new view, so the result is always a fresh object,
    ''' which stays empty when treelist is Nothing. Each root becomes an item whose text is column 0
    ''' and whose sub-items are columns 1 to 9, with Nothing written as an empty string. Only
    ''' Nothing is tested, not DBNull.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListViewDORLETOR(ByVal treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As TreeListView)
        tree = New TreeListView
        ' With sorting off, items keep the source node order as they are added.
        tree.Items.SortOrder = SortOrder.None
        If treelist Is Nothing Then Exit Sub
        For i As Integer = 0 To treelist.Nodes.Count - 1
            Dim dealnode As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes(i)
            Dim firstSubString As String = ""
            If dealnode(0) Is Nothing Then
                firstSubString = ""
            Else
                firstSubString = dealnode(0)
            End If
            Dim reItem As New TreeListViewItem(firstSubString)
            If dealnode(1) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(1)) : End If
            If dealnode(2) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(2)) : End If
            If dealnode(3) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(3)) : End If
            If dealnode(4) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(4)) : End If
            If dealnode(5) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(5)) : End If
            If dealnode(6) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(6)) : End If
            If dealnode(7) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(7)) : End If
            If dealnode(8) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(8)) : End If
            If dealnode(9) Is Nothing Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(9)) : End If
            ' The item is added to the view before its children are converted, and they attach
            ' below it.
            tree.Items.Add(reItem)
            For j As Integer = 0 To dealnode.Nodes.Count - 1
                NodeTransTreeListViewItemDORLETOR(dealnode.Nodes(j), reItem)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Copies one node and, recursively, its whole subtree under reitem, using the same ten-column
    ''' mapping. Recursion depth equals the subtree depth. reitem is only read, never reassigned.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItemDORLETOR(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef reitem As TreeListViewItem)
        Dim firstSubString As String = ""
        If node(0) Is Nothing Then
            firstSubString = ""
        Else
            firstSubString = node(0)
        End If
        Dim item As New TreeListViewItem(firstSubString)
        If node(1) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(1)) : End If
        If node(2) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(2)) : End If
        If node(3) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(3)) : End If
        If node(4) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(4)) : End If
        If node(5) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(5)) : End If
        If node(6) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(6)) : End If
        If node(7) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(7)) : End If
        If node(8) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(8)) : End If
        If node(9) Is Nothing Then : item.SubItems.Add("") : Else : item.SubItems.Add(node(9)) : End If
        ' Attaching before recursing means each child call adds to an item that is already in the
        ' hierarchy.
        reitem.Items.Add(item)
        If node.Nodes.Count > 0 Then
            For i As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItemDORLETOR(node.Nodes(i), item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as the DORLETOR variant except that only columns 0 to 6 are copied, seven per row.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(ByVal treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As TreeListView)
        tree = New TreeListView
        tree.Items.SortOrder = SortOrder.None
        If treelist Is Nothing Then Exit Sub
        For i As Integer = 0 To treelist.Nodes.Count - 1
            Dim dealnode As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes(i)
            Dim firstSubString As String = ""
            ' Both Nothing and DBNull map to an empty string here, unlike the DORLETOR variant.
            If dealnode(0) Is Nothing OrElse IsDBNull(dealnode(0)) Then
                firstSubString = ""
            Else
                firstSubString = dealnode(0)
            End If
            Dim reItem As New TreeListViewItem(firstSubString)
            ' Six sub-items follow the text, one for each of columns 1 to 6.
            If dealnode(1) Is Nothing OrElse IsDBNull(dealnode(1)) Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(1)) : End If
            If dealnode(2) Is Nothing OrElse IsDBNull(dealnode(2)) Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(2)) : End If
            If dealnode(3) Is Nothing OrElse IsDBNull(dealnode(3)) Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(3)) : End If
            If dealnode(4) Is Nothing OrElse IsDBNull(dealnode(4)) Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(4)) : End If
            If dealnode(5) Is Nothing OrElse IsDBNull(dealnode(5)) Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(5)) : End If
            If dealnode(6) Is Nothing OrElse IsDBNull(dealnode(6)) Then : reItem.SubItems.Add("") : Else : reItem.SubItems.Add(dealnode(6)) : End If
            tree.Items.Add(reItem)
            ' Children are converted by NodeTransTreeListViewItem rather than by the DORLETOR
            ' helper.
            For j As Integer = 0 To dealnode.Nodes.Count - 1
                NodeTransTreeListViewItem(dealnode.Nodes(j), reItem)
            Next
        Next
    End Sub
End Class
