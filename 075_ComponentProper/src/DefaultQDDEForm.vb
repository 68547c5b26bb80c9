' Builds a tree of component types and their classes when the form loads, using the shared g_db
' connection. InitNode clears the tree, adds one root, and adds a child for each pub_cpt_type row
' in id order. For each of those, AddSubNode adds the pub_cpt_class rows whose pid matches that
' type's id.
Imports SqlDB
Imports CadLib
Public Class DefaultQDDEForm
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCom.AfterSelect

    End Sub

    Private Sub grdQD_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub

    Private Sub DefaultQDDEForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitNode()
    End Sub

    Private Sub InitNode()
        Dim Node_Yjjs As Windows.Forms.TreeNode
        Dim Node_Namecode As Windows.Forms.TreeNode
        TreeViewCom.Nodes.Clear()
        Node_Yjjs = TreeViewCom.Nodes.Add("所有构件")
        Dim dsName As DataSet = Nothing
        ' g_db's parameter list is shared between queries, so it is emptied first; this query uses
        ' no placeholders.
        g_db.SqlParameters.Clear()
        ' If this query fails, the tree keeps only the bare root node, unexpanded.
        If g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", dsName, "查询图层信息") = False Then
            Exit Sub
        End If
        For Each row As DataRow In dsName.Tables(0).Rows
            Node_Namecode = Node_Yjjs.Nodes.Add(row("cpttype"))
            AddSubNode(Node_Namecode, row("id"))
        Next
        Node_Yjjs.Expand()

    End Sub

    Private Sub AddSubNode(ByRef PNode As Windows.Forms.TreeNode, ByVal pid As Integer)
        Dim dsName As DataSet = Nothing
        Dim blInsert As Boolean = True
        g_db.SqlParameters.Clear()
        ' Binds pid by position to the single ? placeholder; the other three arguments are passed
        ' as Nothing.
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara("select typename,id from pub_cpt_class where pid=?", dsName, "查询图层信息出错！") = False Then
            Exit Sub
        End If
        For i = 0 To dsName.Tables(0).Rows.Count - 1
            Dim node_F As Windows.Forms.TreeNode
            node_F = PNode.Nodes.Add(dsName.Tables(0).Rows(i).Item("typename"))
            ' Only class nodes get a Tag (their id); the root and type nodes leave Tag unset.
            node_F.Tag = dsName.Tables(0).Rows(i).Item("id")
        Next

    End Sub

End Class
