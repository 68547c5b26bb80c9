' A TreeView that paints the selection itself. Before each selection every node is reset to white,
' and after it the newly selected node gets the system highlight color.
Imports System.Windows.Forms
Imports System.Drawing

Public Class TreeViewExtension
    Inherits System.Windows.Forms.TreeView

    Protected Overrides Sub OnBeforeSelect(e As TreeViewCancelEventArgs)

        ' Only the root nodes are listed here; setParentNodeColor then recurses into every
        ' descendant.
        For Each node In Nodes
            setParentNodeColor(node, Color.White)
        Next
        MyBase.OnBeforeSelect(e)
    End Sub
    Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
        SelectedNode.BackColor = SystemColors.Highlight
        MyBase.OnAfterSelect(e)

    End Sub
    Private Sub setParentNodeColor(currNode As TreeNode, color As Color)
        currNode.BackColor = color
        If currNode.Nodes.Count > 0 Then
            For Each node In currNode.Nodes
                setParentNodeColor(node, color)
            Next
        End If

    End Sub
End Class
