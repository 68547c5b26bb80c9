''' <summary>
''' The handlers of the group list (构件列表: 删除, 复制, 复制至, 上移, 下移, renaming in the list, choosing a group), of
''' 添加父节点/添加明细 under the formula rows, and of double-clicks in the fee-table formulas and their variables,
''' written from the form's own methods.
''' </summary>
Partial Public Class FormulaForm
    Inherits System.Windows.Forms.Form

    ''' <summary>Another group chosen: its formula rows are listed.</summary>
    Private Sub GrdGjName_CurrentCellChanged(sender As Object, e As EventArgs) Handles GrdGjName.CurrentCellChanged
        If GrdGjName.CurrentRow Is Nothing Then Exit Sub
        load_pub_cpt_formula()
    End Sub

    ''' <summary>A group renamed in the list (column 1) is saved under its id (column 0).</summary>
    Private Sub GrdGjName_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles GrdGjName.CellEndEdit
        If e.RowIndex < 0 OrElse e.ColumnIndex <> 1 Then Exit Sub
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CStr(GrdGjName.Rows(e.RowIndex).Cells(1).Value))
        g_db.SqlParameters.Add(CInt(GrdGjName.Rows(e.RowIndex).Cells(0).Value))
        g_db.ExecSQLPara("update pub_cpt_gj set name=? where id=?", True, Me.Name, CommandType.Text)
    End Sub

    ''' <summary>删除: the current group and its formula rows; the groups after it close up.</summary>
    Private Sub del_Click(sender As Object, e As EventArgs) Handles del.Click
        If GrdGjName.CurrentRow Is Nothing Then Exit Sub
        Dim rowIdx As Integer = GrdGjName.CurrentRow.Index
        Dim gjid As Integer = CInt(GrdGjName.CurrentRow.Cells(0).Value)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(gjid)
        g_db.ExecSQLPara("delete from pub_cpt_formula where pid=?", True, Me.Name, CommandType.Text)
        Call delete_pub_cpt_gj(gjid)
        loadpub_cpt_gj()
        If GrdGjName.RowCount > 0 Then
            GrdGjName.CurrentCell = GrdGjName.Rows(Math.Min(rowIdx, GrdGjName.RowCount - 1)).Cells(1)
        End If
        load_pub_cpt_formula()
    End Sub

    Private Sub up_Click(sender As Object, e As EventArgs) Handles up.Click
        MoveGj(-1)
    End Sub

    Private Sub down_Click(sender As Object, e As EventArgs) Handles down.Click
        MoveGj(1)
    End Sub

    ''' <summary>上移/下移: the current group and the one above (-1) or below (1) trade their order numbers (column 2).</summary>
    Private Sub MoveGj(offset As Integer)
        If GrdGjName.CurrentRow Is Nothing Then Exit Sub
        Dim fromIdx As Integer = GrdGjName.CurrentRow.Index
        Dim toIdx As Integer = fromIdx + offset
        If toIdx < 0 OrElse toIdx > GrdGjName.RowCount - 1 Then Exit Sub
        Dim fromRow As DataGridViewRow = GrdGjName.Rows(fromIdx), toRow As DataGridViewRow = GrdGjName.Rows(toIdx)
        Dim sql As String = "update pub_cpt_gj set orderid=? where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CInt(toRow.Cells(2).Value))
        g_db.SqlParameters.Add(CInt(fromRow.Cells(0).Value))
        If Not g_db.ExecSQLPara(sql, True, Me.Name, CommandType.Text) Then Exit Sub
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CInt(fromRow.Cells(2).Value))
        g_db.SqlParameters.Add(CInt(toRow.Cells(0).Value))
        If Not g_db.ExecSQLPara(sql, True, Me.Name, CommandType.Text) Then Exit Sub
        loadpub_cpt_gj()
        GrdGjName.CurrentCell = GrdGjName.Rows(toIdx).Cells(1)
    End Sub

    ''' <summary>
    ''' 复制: a new group of the same name after the last, with a copy of every formula row of the current group (new
    ''' ids; a row under another row of the group stays under that row's copy).
    ''' </summary>
    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        If GrdGjName.CurrentRow Is Nothing Then Exit Sub
        Dim srcId As Integer = CInt(GrdGjName.CurrentRow.Cells(0).Value)
        Dim newGjId As Integer = GetTableNextID("pub_cpt_gj")
        Dim orderid As Integer = GetPub_cpt_gjNextOrderid()
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(newGjId)
        g_db.SqlParameters.Add(CStr(GrdGjName.CurrentRow.Cells(1).Value))
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(CalcModeFlag)
        If Not g_db.ExecSQLPara("insert into pub_cpt_gj (id, name, orderid, flag) values (?, ?, ?, ?)", True, Me.Name, CommandType.Text) Then Exit Sub

        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(srcId)
        If g_db.QueryInterfacePara("select * from pub_cpt_formula where pid=? order by id", ds, Me.Name) Then
            Dim newIds As New Dictionary(Of String, Integer)
            Dim nextId As Integer = GetNextFormalid()
            For Each dr As DataRow In ds.Tables(0).Rows
                newIds(CStr(dr("id"))) = nextId
                nextId += 1
            Next
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim parentid As String = CStr(dr("parent_id"))
                If newIds.ContainsKey(parentid) Then parentid = CStr(newIds(parentid))
                Insertpub_cpt_formula(newIds(CStr(dr("id"))), newGjId, CStr(dr("parent_qd_no")), CStr(dr("qd_no")), CStr(dr("qd_name")), CStr(dr("qd_dw")), CStr(dr("proname")), parentid, CInt(dr("orderid")), CInt(dr("is_cs")), CBool(dr("is_insert")))
                Updatepub_cpt_formula(newIds(CStr(dr("id"))), CStr(dr("qd_formula")), CStr(dr("qd_value")))
            Next
        End If
        loadpub_cpt_gj()
        GrdGjName.CurrentCell = GrdGjName.Rows(GrdGjName.RowCount - 1).Cells(1)
    End Sub

    ''' <summary>复制至: the copy window FormulaCopy (手工计算式导入), which brings groups in from another project.</summary>
    Private Sub BtnEntersg_Click(sender As Object, e As EventArgs) Handles BtnEntersg.Click
        FormulaIn_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 添加父节点: a bill row (放样, kind "QD") at the end of the current group, numbered after the last (Q01, Q02, …).
    ''' </summary>
    Private Sub btnAddParent_Click(sender As Object, e As EventArgs) Handles btnAddParent.Click
        If GrdGjName.CurrentRow Is Nothing Then Exit Sub
        Dim id As Integer = GetNextFormalid()
        Insertpub_cpt_formula(id, CInt(GrdGjName.CurrentRow.Cells(0).Value), "", GetNextQDNo(), "", "", "QD", "0", GetNextFormalDE_orderid(0), 0, False)
        load_pub_cpt_formula()
    End Sub

    ''' <summary>
    ''' 添加明细: a quota row (套定额, kind "de", D01, D02, …) after the last row under the bill row of the current
    ''' row (the current row itself, or the nearest bill row above it).
    ''' </summary>
    Private Sub btnAddChild_Click(sender As Object, e As EventArgs) Handles btnAddChild.Click
        If GrdGjName.CurrentRow Is Nothing OrElse grdQdDe.CurrentRow Is Nothing Then Exit Sub
        Dim r As Integer = grdQdDe.CurrentRow.Index
        Do While r >= 0 AndAlso Not CStr(grdQdDe.Rows(r).Cells(5).Value).Contains(WsPRo_Hy)
            r -= 1
        Loop
        If r < 0 Then Exit Sub
        Dim parentId As Integer = CInt(grdQdDe.Rows(r).Cells(0).Value)
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(parentId)
        If Not g_db.QueryInterfacePara(SQL_CPT_FORMULA_BY_ID, ds, Me.Name) OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim parentNo As String = CStr(ds.Tables(0).Rows(0)(0))
        Insertpub_cpt_formula(GetNextFormalid(), CInt(GrdGjName.CurrentRow.Cells(0).Value), parentNo, GetNextDENo(), "", "", "de", CStr(parentId), GetNextFormalDE_orderid(parentId), 0, False)
        load_pub_cpt_formula()
    End Sub

    ''' <summary>A fee-table formula double-clicked goes into the formula being written, at the caret (as the sign buttons do).</summary>
    Private Sub grdQD_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdQD.CellMouseDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Btn_Click(CStr(grdQD.Rows(e.RowIndex).Cells(0).Value))
    End Sub

    ''' <summary>A variable double-clicked goes into the formula being written by its number, at the caret.</summary>
    Private Sub grdde_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdde.CellMouseDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Btn_Click(CStr(grdde.Rows(e.RowIndex).Cells(0).Value))
    End Sub
End Class
