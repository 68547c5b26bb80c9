''' <summary>
''' Lets the user pick a summed computation result and splice it into a formula cell of the linked
''' FormulaForm, while keeping a table of character-position references in step with the edited
''' text. Double-clicking a component class in TreeCptType fills TreeResult with each count item,
''' and each count item gets one child leaf holding its summed result. Double-clicking such a leaf
''' records the sum in pub_cpt_countitem_results and shifts or deletes the row's stored references
''' through Updatepub_cpt_formula. It then rewrites the cell text and stores a new reference for the
''' inserted value. All database work goes through the shared g_db object, whose parameter list is
''' cleared and refilled before each statement, so parameters must be added in placeholder order.
''' </summary>
Public Class AddResultForm
    ''' <summary>
    ''' Form whose grid grdQdDe and edit box CellEdit receive the inserted result text; the leaf
    ''' double-click handler reads its current cell and selection.
    ''' </summary>
    Public formula As New FormulaForm()

    Private Sub AddResultForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call tree_load()
    End Sub
    Private Sub tree_load()
        TreeCptType.Nodes.Clear()
        Dim PNode As TreeNode = TreeCptType.Nodes.Add("所有构件")
        Dim dRow As DataRow
        Dim dSet As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' If the type query fails, the tree is left with only the root node.
        If Not g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", dSet, "查询构件信息") Then Exit Sub
        Dim subTree As TreeNode
        For Each dRow In dSet.Tables(0).Rows
            subTree = PNode.Nodes.Add(CStr(dRow.Item("cpttype")))
            ' Each type node gets its classes as children, matched by the type's id as pid.
            AddSubNode(subTree, CInt(dRow.Item("id")))
        Next
        PNode.Expand()
    End Sub
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal pid As Integer)
        Dim dSet As DataSet = Nothing
        Dim bChildren As Boolean = True
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", dSet, "查询构件信息出错！") Then Exit Sub
        For i As Integer = 0 To dSet.Tables(0).Rows.Count - 1
            PNode.Nodes.Add(CStr(dSet.Tables(0).Rows(i).Item("typename")))
        Next
    End Sub

    Private Sub TreeCptType_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeCptType.NodeMouseDoubleClick
        Call TreeResult_load(e.Node.Text)
        ' Focus goes back to the formula form so the user can keep editing there.
        formula.Select()
    End Sub
    ''' <summary>
    ''' The class name is the double-clicked node's text, so the SQL only returns rows when that
    ''' text matches a cptclass value.
    ''' </summary>
    Private Sub TreeResult_load(ByVal cptclass As String)
        TreeResult.Nodes.Clear()
        Dim sql As String = "select distinct countitem from ins_compute_result a,pub_cpt_item_detail b where a.pid=b.id and cptclass=?"
        Dim dSet As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptclass)
        If Not g_db.QueryInterfacePara(sql, dSet, "查询计算项目") Then Exit Sub
        If dSet.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        Dim PNode As TreeNode
        For i As Integer = 0 To dSet.Tables(0).Rows.Count - 1
            PNode = TreeResult.Nodes.Add(dSet.Tables(0).Rows(i).Item(0))
            ' The count item node always receives a child from AddResultNode unless the sum query
            ' fails or returns no rows.
            AddResultNode(PNode, cptclass, dSet.Tables(0).Rows(i).Item(0))
        Next

    End Sub
    Private Sub AddResultNode(ByRef node As TreeNode, ByVal cptclass As String, ByVal countItem As String)
        Dim sql As String = "select sum(result) from ins_compute_result a,pub_cpt_item_detail b where a.pid=b.id and cptclass=? and countitem=?"
        Dim dSet As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptclass)
        g_db.SqlParameters.Add(countItem)
        If Not g_db.QueryInterfacePara(sql, dSet, "查询计算项目的工程量总和") Then Exit Sub
        If dSet.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ' The leaf text is the sum as returned by Func.ComponentMath.CTDbl, and this exact text is
        ' what a later double-click inserts into the formula.
        node.Nodes.Add(Func.ComponentMath.CTDbl(CDbl(dSet.Tables(0).Rows(0).Item(0))))
    End Sub

    Private Sub TreeResult_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeResult.NodeMouseDoubleClick
        ' Only leaf nodes, which hold sums, go on; count item nodes have a child and are ignored.
        If e.Node.Nodes.Count <> 0 Then Exit Sub
        If formula.CellEdit Is Nothing Then Exit Sub
        If formula.grdQdDe.CurrentRow Is Nothing Then Exit Sub
        ' References can only be inserted into grid column index 7.
        If formula.grdQdDe.CurrentCell.ColumnIndex <> 7 Then Exit Sub
        Dim dSet As DataSet = Nothing
        Dim sql As String = "select * from  pub_cpt_countitem_results where cptclass=? and countitem=? "
        g_db.SqlParameters.Clear()
        ' The selected component node supplies cptclass, and the leaf's parent supplies the count
        ' item.
        g_db.SqlParameters.Add(TreeCptType.SelectedNode.Text)
        g_db.SqlParameters.Add(e.Node.Parent.Text)
        If Not g_db.QueryInterfacePara(sql, dSet, "查询计算项目的工程量总和") Then Exit Sub
        Dim result_pid As Integer
        If dSet.Tables(0).Rows.Count = 0 Then
            ' With no stored total for this class and item, a new row is added under the next free
            ' id, and the leaf text becomes its result value.
            result_pid = GetNextResultsid()
            Insertpub_cpt_countitem_results(result_pid, TreeCptType.SelectedNode.Text, e.Node.Parent.Text, e.Node.Text)
        Else
            ' An existing row's first column is reused as result_pid.
            result_pid = dSet.Tables(0).Rows(0).Item(0)
        End If
        Dim selectStart, selectLength As Integer
        selectStart = formula.CellEdit.SelectionStart
        selectLength = formula.CellEdit.SelectionLength
        Dim databuff As Integer = 0
        ' Stops when the selection reaches past the end of the cell text, so the later Remove
        ' cannot go out of range.
        If formula.grdQdDe.CurrentCell.Value IsNot Nothing AndAlso CStr(formula.grdQdDe.CurrentCell.Value).Length < selectStart + selectLength Then Exit Sub
        ' databuff receives the tail length of a reference cut by the selection.
        If Not Updatepub_cpt_formula(formula.grdQdDe.CurrentRow.Cells(0).Value, selectStart, selectLength, e.Node.Text.Length + e.Node.Parent.Text.Length + 2, databuff) Then
            Exit Sub
        End If
        If CStr(formula.grdQdDe.CurrentCell.Value) Is Nothing Then
            formula.grdQdDe.CurrentCell.Value = e.Node.Text & "【" & e.Node.Parent.Text & "】"
        Else
            ' The removal covers the selection plus databuff, so the tail of a partly selected
            ' reference goes too. Example: selection 3..6 over reference 5..9 gives databuff 3, so
            ' characters 3..9 are replaced.
            formula.grdQdDe.CurrentCell.Value = CStr(formula.grdQdDe.CurrentCell.Value).Remove(selectStart, selectLength + databuff).Insert(selectStart, e.Node.Text & "【" & e.Node.Parent.Text & "】")
        End If
        ' Editing restarts so the new text appears in the editing control, with the caret placed
        ' after the inserted value and before its bracketed item name.
        formula.grdQdDe.BeginEdit(False)
        DirectCast(formula.grdQdDe.EditingControl, DataGridViewTextBoxEditingControl).Text = formula.grdQdDe.CurrentCell.Value
        DirectCast(formula.grdQdDe.EditingControl, DataGridViewTextBoxEditingControl).SelectionLength = 0
        DirectCast(formula.grdQdDe.EditingControl, DataGridViewTextBoxEditingControl).SelectionStart = selectStart + e.Node.Text.Length

        ' The new reference spans only the value text, with an inclusive end. Example: inserting
        ' "12.5" at 3 stores 3..6.
        Insertpub_cpt_formula_results(GetNextid, formula.grdQdDe.CurrentRow.Cells(0).Value, selectStart, selectStart + e.Node.Text.Length - 1, result_pid)
        formula.Select()
    End Sub
    ''' <summary>
    ''' Returns False only when start falls strictly inside a stored reference, between its second
    ''' and last character. A failed query or a row with no references returns True. bdata
    ''' accumulates the length of reference tails that the caller must also delete.
    ''' </summary>
    Public Function Updatepub_cpt_formula(ByVal pid As Integer, ByVal start As Integer, ByVal selectLength As Integer, ByVal textLength As Integer, ByRef bdata As Integer) As Boolean
        Dim start_index, end_index, end_select As Integer
        Dim dSet As DataSet = Nothing
        Dim sql As String = "select b.id ,b.start_index,b.end_index  from pub_cpt_formula_results b where b.sg_pid=? order by start_index "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(sql, dSet, "查询计算项目") Then Return True
        If dSet.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        For i As Integer = 0 To dSet.Tables(0).Rows.Count - 1
            start_index = dSet.Tables(0).Rows(i).Item(1)
            end_index = dSet.Tables(0).Rows(i).Item(2)
            ' Example: for reference 5..9, start 7 refuses the insert, while start 5 or 10 is
            ' allowed.
            If start_index < start And start <= end_index Then
                Return False
            End If
        Next
        end_select = start + selectLength
        Dim data As Integer = 0
        For i As Integer = 0 To dSet.Tables(0).Rows.Count - 1
            start_index = dSet.Tables(0).Rows(i).Item(1)
            end_index = dSet.Tables(0).Rows(i).Item(2)
            ' References starting before start already end before it, because of the check above,
            ' so they keep their positions.
            If start <= start_index Then
                If end_select <= start_index Then
                    ' A reference lying wholly after the selection moves by the net length change.
                    ' Example: reference 10..13, start 4, selection 2, inserted length 4, bdata 0
                    ' gives data 2, so it becomes 12..15.
                    data = textLength - selectLength - bdata
                    ' Because rows are ordered by start_index, any tail counted into bdata by an
                    ' earlier overlapped reference also pulls later references back.
                    Call Updatepub_cpt_formula_results(dSet.Tables(0).Rows(i).Item("id"), start_index + data, end_index + data)
                Else
                    ' If the selection runs past the reference's end, the reference is fully
                    ' covered and is deleted without adding to bdata.
                    If start_index <= end_select And end_select <= end_index Then
                        ' Example: reference 5..9 and selection start 3 with length 4 give
                        ' end_select 7, so bdata grows by 3 for the leftover characters 7..9.
                        bdata += end_index - end_select + 1
                    End If
                    Call Deletepub_cpt_formula_results(dSet.Tables(0).Rows(i).Item("id"))
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Column order follows the insert: id, class, count item, result.
    ''' </summary>
    Private Sub Insertpub_cpt_countitem_results(ByVal id As Integer, ByVal cptclass As String, ByVal countitem As String, ByVal result As Double)
        Dim sql As String = "insert into pub_cpt_countitem_results values(?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(cptclass)
        g_db.SqlParameters.Add(countitem)
        g_db.SqlParameters.Add(result)
        If Not g_db.ExecSQLPara(sql, True, "添加手工计算式添加项目总合表数据", CommandType.Text) Then Exit Sub
    End Sub
    ''' <summary>
    ''' Overwrites the stored total for one class and count item pair.
    ''' </summary>
    Public Sub Updatepub_cpt_countitem_results(ByVal cptclass As String, ByVal countitem As String, ByVal result As Double)
        Dim sql As String = "update pub_cpt_countitem_results set result=? where cptclass=? and countitem=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(result)
        g_db.SqlParameters.Add(cptclass)
        g_db.SqlParameters.Add(countitem)

        If Not g_db.ExecSQLPara(sql, True, "添加手工计算式添加项目总合表数据", CommandType.Text) Then Exit Sub
    End Sub
    Private Sub Insertpub_cpt_formula_results(ByVal id As Integer, ByVal pid As Integer, ByVal start_index As Integer, ByVal end_index As Integer, ByVal result_pid As Integer)
        Dim sql As String = "insert into pub_cpt_formula_results values(?,?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(start_index)
        g_db.SqlParameters.Add(end_index)
        g_db.SqlParameters.Add(result_pid)

        If Not g_db.ExecSQLPara(sql, True, "添加手工计算式添加项目总合表数据", CommandType.Text) Then Exit Sub
    End Sub
    ''' <summary>
    ''' Next id is the current maximum plus one. It returns 1 when the table is empty, so max is
    ''' null, or when the query yields no table or row; the query's success flag is not checked.
    ''' </summary>
    Private Function GetNextid() As Integer
        Dim dSet As DataSet = Nothing
        Dim sql As String = "select max(id) from pub_cpt_formula_results "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, dSet, "查询手工计算式中应用到的计算结果！")
        If dSet Is Nothing Then Return 1
        If dSet.Tables Is Nothing Then Return 1
        If dSet.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(dSet.Tables(0).Rows(0).Item(0)) Then Return 1
        Return CInt(dSet.Tables(0).Rows(0).Item(0)) + 1
    End Function

    ''' <summary>
    ''' Same scheme as GetNextid, applied to the totals table.
    ''' </summary>
    Private Function GetNextResultsid() As Integer
        Dim dSet As DataSet = Nothing
        Dim sql As String = "select max(id) from pub_cpt_countitem_results "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, dSet, "查询计算式添加结果项目总合！")
        If dSet Is Nothing Then Return 1
        If dSet.Tables Is Nothing Then Return 1
        If dSet.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(dSet.Tables(0).Rows(0).Item(0)) Then Return 1
        Return CInt(dSet.Tables(0).Rows(0).Item(0)) + 1
    End Function

    ''' <summary>
    ''' Moves one stored reference to new positions; the execution result is ignored.
    ''' </summary>
    Private Sub Updatepub_cpt_formula_results(ByVal id As Integer, ByVal start_index As Integer, ByVal end_index As Integer)
        Dim sql As String
        sql = "update pub_cpt_formula_results set start_index=? ,end_index=? where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(start_index)
        g_db.SqlParameters.Add(end_index)
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "更新手工计算式出错!", CommandType.Text)

    End Sub
    ''' <summary>
    ''' Removes one stored reference by id; the execution result is ignored.
    ''' </summary>
    Private Sub Deletepub_cpt_formula_results(ByVal id As Integer)
        Dim sql As String
        sql = "delete pub_cpt_formula_results where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "更新手工计算式出错!", CommandType.Text)
    End Sub
End Class
