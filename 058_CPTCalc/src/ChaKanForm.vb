' Shows two trees: a left tree of component types and their classes, read from the database on
' load, and a right tree of computation results for a double-clicked node. The result tree nests
' bill numbers, then floors, then one line per formula row. Each level runs its own query through
' the shared g_db with positional ? parameters, so every query clears SqlParameters first and adds
' values in the order of the ? marks. ClassName carries the selection from the double-click
' handler into TreeFormula_load.
Imports CadLib

Public Class ChaKanForm
    ''' <summary>
    ''' Class names whose results are listed; the double-click handler sets it to a single element.
    ''' </summary>
    Dim ClassName() As String = Nothing
    Public db As New SqlDB.DbClass

    Private Sub ChaKanForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tree_load()

    End Sub


    '树控件加载
    Private Sub tree_load()
        Dim rw As DataRow
        Dim mds As DataSet = Nothing


        TreeGouJian.Nodes.Clear()
        Dim nd As TreeNode
        Dim rootNode As TreeNode
        rootNode = TreeGouJian.Nodes.Add("所有构件")

        g_db.SqlParameters.Clear()
        ' If the query fails, the tree keeps only the root node.
        If g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", mds, "查询图层信息") = False Then Exit Sub
        For Each rw In mds.Tables(0).Rows
            nd = rootNode.Nodes.Add(rw("cpttype"))
            ' The type row's id becomes the pid filter for that type's classes.
            AddSubNode(nd, rw("id"))
        Next

        rootNode.Expand()
    End Sub

    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal pid As Integer)

        Dim rw As DataRow
        Dim mds As DataSet = Nothing
        Dim mflag As Boolean = True


        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", mds, "查询图层信息出错！") = False Then Exit Sub

        For mIdx As Integer = 0 To mds.Tables(0).Rows.Count - 1
            rw = mds.Tables(0).Rows(mIdx)

            PNode.Nodes.Add(rw("typename"))
        Next

    End Sub

    '树形结构加载
    Private Sub TreeFormula_load()
        TreeFormula.Nodes.Clear()

        If ClassName Is Nothing Then
            Exit Sub
        ElseIf ClassName.Length = 0 Then
            Exit Sub
        Else
            '循环加载清单号
            Dim qds() As String
            Dim nd As TreeNode
            Dim qdno As String
            For i As Integer = 0 To ClassName.Length - 1
                qds = Nothing
                ' GetQdno returns False when its query fails or finds no rows, so that class is
                ' skipped.
                If GetQdno(ClassName(i), qds) = False Then Continue For
                For n As Integer = 0 To qds.Length - 1
                    nd = TreeFormula.Nodes.Add(qds(n))
                    ' GetQdno joins qd_no and qd_name with a space, so the text before the first
                    ' space is the bill number; "010101 Wall" gives "010101".
                    qdno = qds(n).Substring(0, qds(n).IndexOf(" "c))
                    '根据清单号加载楼层
                    AddFloorNode(nd, qdno, ClassName(i))
                Next n

            Next i

        End If

    End Sub

    '树形结构加载子节点
    Private Sub AddFloorNode(ByRef QNode As TreeNode, ByVal qdno As String, ByVal cptclass As String)


        Dim sql As String = "select  distinct floornum  from ins_compute_result a,pub_cpt_item_detail b where a.pid=b.id and cptclass=? and qd_no=? "

        Dim rw As DataRow
        Dim mds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' Parameter order must match the ? order in the SQL: cptclass, then qd_no.
        g_db.SqlParameters.Add(cptclass, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(qdno, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, mds, "计算结果表的楼层号不成功！") = False Then Exit Sub
        If mds.Tables(0).Rows.Count = 0 Then Exit Sub


        For n As Integer = 0 To mds.Tables(0).Rows.Count - 1
            rw = mds.Tables(0).Rows(n)
            Dim nd As TreeNode = QNode.Nodes.Add(rw(0))
            ' The floor value is both the node text and the third filter for the formula query.
            AddFormalNode(nd, cptclass, qdno, rw(0))
        Next

    End Sub

    Private Sub AddFormalNode(ByRef FNode As TreeNode, ByVal cptclass As String, ByVal qdno As String, ByVal floornum As String)

        Dim sql As String = "select name,position,countitem,property,formula,result,qd_dw from ins_compute_result a,pub_cpt_item_detail b where a.pid=b.id and cptclass=? and qd_no=? and floornum =?"


        Dim rw As DataRow
        Dim mds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptclass, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(qdno, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(floornum, Nothing, Nothing, Nothing)

        If g_db.QueryInterfacePara(sql, mds, "计算结果表的计算式子不成功！") = False Then Exit Sub
        If mds.Tables(0).Rows.Count = 0 Then Exit Sub


        For n As Integer = 0 To mds.Tables(0).Rows.Count - 1
            rw = mds.Tables(0).Rows(n)

            ' Columns are joined with two spaces as name, position, countitem, property, formula,
            ' then qd_dw (index 6) before result (index 5).
            FNode.Nodes.Add(rw(0) & "  " & rw(1) & "  " & rw(2) & "  " & rw(3) & "  " & rw(4) & "  " & rw(6) & "  " & rw(5))
        Next

    End Sub


    '获取清单编号
    Private Function GetQdno(ByVal cptclass As String, ByRef qds() As String) As Boolean

        Dim sql As String = "select distinct qd_no,qd_name from ins_compute_result a,pub_cpt_item_detail b where a.pid=b.id and cptclass=?"
        Dim rw As DataRow
        Dim mds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptclass, Nothing, Nothing, Nothing)
        ' Exit Function returns the default False, which makes the caller skip this class.
        If g_db.QueryInterfacePara(sql, mds, "计算结果表得清单号不成功！") = False Then Exit Function
        If mds.Tables(0).Rows.Count = 0 Then Exit Function

        For n As Integer = 0 To mds.Tables(0).Rows.Count - 1
            rw = mds.Tables(0).Rows(n)
            If qds Is Nothing Then

                ReDim qds(0)

            Else
                ' Grows the array by one per row, so three rows give lengths 1, 2 and 3, each new
                ' slot filled below.
                ReDim Preserve qds(qds.Length)

            End If
            qds(qds.Length - 1) = rw(0) & " " & rw(1)
        Next

        ' Reached only after at least one row was appended, so qds is never Nothing here.
        Return True

    End Function

    Private Sub TreeGouJian_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeGouJian.NodeMouseDoubleClick

        ' Replaces any earlier selection with the clicked node's text, whatever its level,
        ' including the root or a type node.
        ReDim ClassName(0)
        ClassName(0) = e.Node.Text
        TreeFormula_load()
    End Sub
End Class
