' Handles the delete buttons and in-grid edits of the list editing form: deleting a custom
' category, a bill item, a quota under a bill, or a project-feature row, and renaming categories
' or renumbering and renaming bill items. Each handler reads keys from the current grid row and
' runs a chain of parameterized statements through the shared g_db object. SqlParameters is
' cleared before every statement because the positional ? markers are bound in the order values
' are added. Deletes cascade by key: a category takes its bill items, and each bill item takes its
' quotas, features and component-instance rows by bill number. Afterwards the affected grids
' reload and the selection returns near its old position, while grdQD edits use Preqdno as the
' bill number as it was before the edit.
Imports ComponentProper.PubModule
Imports System.Windows.Forms
Imports Func

Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form

#Region "清单编辑区菜单"
    ''' <summary>
    ''' Copies a quota line under every component-instance detail row that has the given bill
    ''' number. Each found row becomes the parent of a new row: its pid is kept, its id goes into
    ''' the third value, and the quota number, name, unit and the type 定额 follow. Two found rows
    ''' give two inserts, each with its own id from DBOperationClass.GetNextDetailid. The insert has
    ''' no column list, so the eleven values must follow the table's column order.
    ''' </summary>
    Private Sub AddRepub_cpt_item_detail(ByVal qdno As String, ByVal deno As String, ByVal dename As String, ByVal dw As String)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select id ,pid from pub_cpt_item_detail where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        ' A failed query or an empty result returns with nothing inserted.
        If g_db.QueryInterfacePara(sql, ds, "") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        Dim i As Int32 = 0
        Dim id As Int32
        Do While i <= ds.Tables(0).Rows.Count - 1
            id = DBOperationClass.GetNextDetailid()
            sql = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("pid"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            g_db.SqlParameters.Add(deno)
            g_db.SqlParameters.Add(dename)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("定额")
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("")
            ' The return value is not examined, so every found row gets an insert attempt.
            g_db.ExecSQLPara(sql, True, "插入实例清单项目表不成功！")
            i = i + 1
        Loop
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as the detail copy above, for the manual-formula table. Every formula row with
    ''' the bill number gets a child quota row that keeps its pid and is_cs, takes the row's id as
    ''' its parent, and gets a new id from DBOperationClass.GetNextFormalid. The nine values are
    ''' inserted without a column list, so their order must match the table.
    ''' </summary>
    Private Sub Addpub_cpt_qdde_formula(ByVal qdno As String, ByVal deno As String, ByVal dename As String, ByVal dw As String)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select id,pid ,is_cs from pub_cpt_qdde_formula where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sql, ds, "") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        Dim i As Int32 = 0
        Dim id As Int32
        Do While i <= ds.Tables(0).Rows.Count - 1
            id = DBOperationClass.GetNextFormalid()
            sql = "insert into pub_cpt_qdde_formula values(?,?,?,?,?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("pid"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("is_cs"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            g_db.SqlParameters.Add(deno)
            g_db.SqlParameters.Add(dename)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("")
            g_db.ExecSQLPara(sql, True, "插入手工计算表不成功！")
            i = i + 1
        Loop
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the selected custom category, whose pub_fb id is in column 0, together with
    ''' everything filed under it, then reloads all four grids.
    ''' </summary>
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        '自定义清单项目类型菜单中删除某项的操作
        If grdZDY.CurrentRow Is Nothing Then Return
        ' The row index is saved before the delete so the cursor can go back to the same position
        ' after the reload.
        Dim index As Int32 = grdZDY.CurrentRow.Index
        Dim fbid As Int32
        fbid = grdZDY.CurrentRow.Cells(0).Value
        '将pub_fb中的指定记录删除
        DelPub_fb(fbid)
        '将公共清单库中指定fb_id的记录删除
        DelRePub_qdk(fbid)
        ' Rows of pub_cpt_qdde_formula are removed by pid equal to the category id, separately
        ' from the per-bill deletes inside DelRePub_qdk.
        Delpub_cpt_qdde_formula_byFb(fbid)
        ' All four grids reload because category, bill, quota and feature rows may all have
        ' changed.
        Loadpub_fb()
        LoadPub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
        If grdZDY.Rows.Count = 0 Then Return
        ' The old index is kept when it still exists. Deleting the last of 5 rows (index 4) leaves
        ' 4 rows, so the cursor moves to the new last row, index 3. Column 2 gets focus in either
        ' case.
        If index <= grdZDY.Rows.Count - 1 Then
            grdZDY.CurrentCell = grdZDY.Rows(index).Cells(2)
        Else
            grdZDY.CurrentCell = grdZDY.Rows(grdZDY.Rows.Count - 1).Cells(2)
        End If
    End Sub

    Private Sub DelPub_fb(ByVal id As Int32)
        Dim sql As String = "Delete from pub_fb where id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！")
        ' Runs after the delete statement, whatever that statement returned.
        UpdatePub_fbOrderid()
    End Sub

    ''' <summary>
    ''' Deletes every bill item whose pid is the given category id. For each item it first removes
    ''' the quotas, features and component-instance rows keyed by its qd_no, and only then the
    ''' pub_qdk rows themselves. The dependents must go first because their keys are read from
    ''' pub_qdk; once the bill rows are gone, those qd_no values can no longer be found.
    ''' </summary>
    Private Sub DelRePub_qdk(ByVal pid As Int32)
        'pid为自定义清单类型表的ID
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select qd_no,is_cs from pub_qdk where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(sql, ds, "查询公共请单库不成功！") = False Then Return
        If ds Is Nothing Then Return
        ' An empty category returns before the final delete, which would find nothing to remove
        ' anyway.
        If ds.Tables(0).Rows.Count = 0 Then Return
        Dim i As Int32 = 0
        Do While i <= ds.Tables(0).Rows.Count - 1
            '删除公共定额库、公共项目特征表、公共构件实例库相关的记录
            DelRePub_dek(ds.Tables(0).Rows(i)("qd_no"))
            DelResys_qd_xmtz2(ds.Tables(0).Rows(i)("qd_no"))
            '注意：将公共构件实例库指定fb_id的所有记录形成删除！
            DelRepub_cpt_item_detail(ds.Tables(0).Rows(i)("qd_no"), ds.Tables(0).Rows(i)("is_cs"))
            i = i + 1
        Loop
        sql = "Delete from pub_qdk where pid =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.ExecSQLPara(sql, True, "删除公共清单库记录不成功！")
        ds.Dispose()
        ds = Nothing
    End Sub

    Private Sub Delpub_cpt_qdde_formula_byFb(ByVal pid As Int32)
        Dim sql As String = "delete from pub_cpt_qdde_formula where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.ExecSQLPara(sql, True, "删除手工计算式不成功！")
    End Sub

    ''' <summary>
    ''' The bill number is matched against fx_no, the column that DelPub_dek also uses for the bill,
    ''' so all quotas under the bill go in one statement.
    ''' </summary>
    Private Sub DelRePub_dek(ByVal fxno As String)
        '将公共定额库中的记录删除
        Dim sql As String
        sql = "Delete from pub_dek where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sql, True, "删除公共定额库记录不成功！")
    End Sub

    ''' <summary>
    ''' Removes all feature rows of the bill through the same fx_no key.
    ''' </summary>
    Private Sub DelResys_qd_xmtz2(ByVal fxno As String)
        Dim sql As String
        sql = "Delete from sys_qd_xmtz2 where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sql, True, "删除公共定项目特征记录不成功！")
    End Sub

    ''' <summary>
    ''' Regular bills (is_cs = 0) are handled on two levels. Every detail row carrying the bill
    ''' number is looked up and deleted by id, and then its quota rows, whose parent_id is that id
    ''' as text, are deleted. For any other is_cs the quota rows hang directly under the bill
    ''' number, so a single delete on parent_id = qdno is enough.
    ''' </summary>
    Private Sub DelRepub_cpt_item_detail(ByVal qdno As String, ByVal is_cs As Int32)
        Dim ds As DataSet
        Dim sql As String
        Dim id, i As Int32
        Dim deleteDeSql As String
        If is_cs = 0 Then
            ds = Nothing
            sql = "select id from pub_cpt_item_detail where qd_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            ' A failed lookup returns before anything is deleted.
            If g_db.QueryInterfacePara(sql, ds, "删除相关构件实例清单项目出错") = False Then Return
            '第一步：查询公共构件实例清单项目中相关的子清单的id
            If ds.Tables(0).Rows.Count <> 0 Then
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    id = ds.Tables(0).Rows(i)("id")
                    '第二步：删除id相关的子清单
                    sql = "delete from pub_cpt_item_detail where id=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(id)
                    ' If deleting a parent row fails, its children stay in place and the loop
                    ' moves on to the next id.
                    If g_db.ExecSQLPara(sql, True, "删除构件实例计算项目失败！") = False Then Continue For
                    '第三步：删除构件实例项目中的子清单的定额
                    sql = "delete from pub_cpt_item_detail where parent_id=?"
                    g_db.SqlParameters.Clear()
                    ' parent_id is bound as text, the same column the measure branch matches
                    ' against a bill number; for example, id 57 is bound as "57".
                    g_db.SqlParameters.Add(CStr(id))
                    g_db.ExecSQLPara(sql, True, "删除构件实例计算项目失败")
                Next
            End If
            ds.Dispose()
            ds = Nothing
        Else
            '适应措施项目
            deleteDeSql = "delete from pub_cpt_item_detail where parent_id=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            g_db.ExecSQLPara(deleteDeSql, True, "删除构件实例计算项目失败！")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected bill item once the user confirms with OK. Its pub_qdk row, quotas,
    ''' features, component-instance rows and manual-formula rows are all removed, keyed by the bill
    ''' number in column 2.
    ''' </summary>
    Private Sub BtnDelqd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelqd.Click
        If grdQD.CurrentRow Is Nothing Then Return
        If MsgBox("构件库调用的清单定额与手工调用的清单定额也删除，请确定是否删除！", MsgBoxStyle.OkCancel, "清单删除") <> MsgBoxResult.Ok Then Return
        Dim index, cindex As Int32
        Dim ls As String
        index = grdQD.CurrentRow.Index
        ' Both the row and the column are saved so the same cell is selected again after the grids
        ' reload.
        cindex = grdQD.CurrentCell.ColumnIndex
        ls = grdQD.CurrentRow.Cells(2).Value
        '删除公共清单库中的清单
        DelPub_qdk(ls)
        '删除公共定额库符合条件的定额
        DelRePub_dek(ls)
        '删除公共项目特征中符合条件的项目特征记录
        DelResys_qd_xmtz2(ls)
        '标记删除公共实例库与小号定额相关的清单项目、定额项目
        DelRepub_cpt_item_detail(ls, GetIscs())
        ' This single-argument overload clears the formula rows of this bill and their children.
        Delpub_cpt_qdde_formula(ls)
        ' pub_fb is not reloaded because the categories are unchanged.
        LoadPub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
        If grdQD.Rows.Count = 0 Then Return
        ' Same fallback as in the category grid, but keeping the saved column.
        If index <= grdQD.Rows.Count - 1 Then
            grdQD.CurrentCell = grdQD.Rows(index).Cells(cindex)
        Else
            grdQD.CurrentCell = grdQD.Rows(grdQD.Rows.Count - 1).Cells(cindex)
        End If
    End Sub


    ''' <summary>
    ''' Reads the bill's pid and is_cs before deleting it, because UpdatePub_qdkOrderid needs them
    ''' afterwards and they cannot be read once the row is gone. Only the first matching row is
    ''' read; with no match the method returns without deleting.
    ''' </summary>
    Private Sub DelPub_qdk(ByVal qdno As String)
        Dim sql As String
        Dim ds As DataSet = Nothing
        Dim pid, is_cs As Int32
        sql = "select pid ,is_cs from pub_qdk where qd_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sql, ds, "查询公共清单库出错！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then
            Return
        Else
            pid = ds.Tables(0).Rows(0)("pid")
            is_cs = ds.Tables(0).Rows(0)("is_cs")
        End If
        sql = "delete from pub_qdk where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(sql, True, "删除公共清单库记录出错！")
        UpdatePub_qdkOrderid(pid, is_cs)
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' For each formula row with the bill number, deletes the rows whose qd_no is the bill or whose
    ''' parent_id is that row's id as text. The first pass already removes every row carrying the
    ''' bill number, so later passes only add their parent_id match. With ids 3 and 8, the bill rows
    ''' go together with the children whose parent_id is "3" or "8".
    ''' </summary>
    Private Sub Delpub_cpt_qdde_formula(ByVal qdno As String)
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select id from pub_cpt_formula where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sql, ds, "查询手工计算式表失败！") = False Then Return
        If ds.Tables(0).Rows.Count <> 0 Then
            '删除pub_cpt_formula表
            Dim i As Int32 = 0
            Do While i <= ds.Tables(0).Rows.Count - 1
                Dim id As Int32
                id = ds.Tables(0).Rows(i)("id")
                sql = "Delete from pub_cpt_formula where qd_no =? or parent_id=? "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(qdno)
                g_db.SqlParameters.Add(CStr(id))
                g_db.ExecSQLPara(sql, True, "手工计算式不成功！")
                i = i + 1
            Loop
        End If
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the selected quota under the selected bill; column 2 of grdDE holds the quota number
    ''' and column 2 of grdQD holds the bill number. The tab sets the source passed to the
    ''' component-instance delete: tab 0 passes 清单, any other tab passes 措施.
    ''' </summary>
    Private Sub BtnDelde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelde.Click
        Dim index As Int32
        Dim cindex As Int32
        ' Only grdDE is checked; the handler relies on grdQD also having a current row.
        If grdDE.CurrentRow Is Nothing Then Return

        If TabCtr.SelectedIndex = 0 Then
            DelRepub_cpt_item_detail(grdQD.CurrentRow.Cells(2).Value, grdDE.CurrentRow.Cells(2).Value, "清单")
        Else
            DelRepub_cpt_item_detail(grdQD.CurrentRow.Cells(2).Value, grdDE.CurrentRow.Cells(2).Value, "措施")
        End If
        ' Index and column are read after the instance delete but before the grid reload.
        index = grdDE.CurrentRow.Index
        cindex = grdDE.CurrentCell.ColumnIndex
        ' DelPub_dek matches both numbers, so the same quota used under other bills is kept.
        DelPub_dek(grdDE.CurrentRow.Cells(2).Value, grdQD.CurrentRow.Cells(2).Value)
        '删除定额相关的手工计算式表
        Delpub_cpt_qdde_formula(grdQD.CurrentRow.Cells(2).Value, grdDE.CurrentRow.Cells(2).Value)
        ' Only the quota grid reloads, since bills and features are unchanged.
        LoadPub_dek()

        If grdDE.Rows.Count = 0 Then Return
        If index <= grdDE.Rows.Count - 1 Then
            grdDE.CurrentCell = grdDE.Rows(index).Cells(cindex)
        Else
            grdDE.CurrentCell = grdDE.Rows(grdDE.Rows.Count - 1).Cells(cindex)
        End If
    End Sub

    ''' <summary>
    ''' Deletes only the pairing of this quota with this bill, then calls UpdatePub_dekOrderid with
    ''' the bill number.
    ''' </summary>
    Private Sub DelPub_dek(ByVal deno As String, ByVal qdfxno As String)
        Dim sql As String
        sql = "delete from pub_dek where de_no=? and fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(deno)
        g_db.SqlParameters.Add(qdfxno)
        g_db.ExecSQLPara(sql, True, "删除公共定额库记录不成功！")
        UpdatePub_dekOrderid(qdfxno)
    End Sub

    ''' <summary>
    '''   依据参数删除构件实例库中相关的定额记录
    ''' </summary>
    ''' <param name="qdno">清单编号</param>
    ''' <param name="deno">定额编号</param>
    ''' <param name="desString">调用的源头：清单、措施</param>
    ''' <remarks></remarks>
    Private Sub DelRepub_cpt_item_detail(ByVal qdno As String, ByVal deno As String, ByVal desString As String)
        Dim ds As DataSet = Nothing
        Dim sql As String = Nothing
        Dim id As Int32
        ' With source 清单 and CalcModeFlag = 0, the quota rows sit under each detail row of the
        ' bill, so they are deleted per parent id. For detail ids 12 and 15, the rows with qd_no
        ' equal to the quota number are deleted under parent_id 12 and then under 15. Otherwise,
        ' including every 措施 call, the quota rows hang directly under the bill number and one
        ' delete covers them.
        If desString = "清单" And CalcModeFlag = 0 Then
            sql = "select id from pub_cpt_item_detail where qd_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            If g_db.QueryInterfacePara(sql, ds, "查询构件实例清单项目表库失败！") = False Then Return
            ' A bill with no detail rows has no quota rows to delete on this path.
            If ds.Tables(0).Rows.Count = 0 Then Return
            Dim i As Int32 = 0
            Do While i <= ds.Tables(0).Rows.Count - 1
                id = ds.Tables(0).Rows(i)("id")
                sql = "Delete from pub_cpt_item_detail where qd_no =? and parent_id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(deno)
                g_db.SqlParameters.Add(id)
                g_db.ExecSQLPara(sql, True, "删除构件实例清单项目不成功！")
                i = i + 1
            Loop
            ds.Dispose()
            ds = Nothing
        Else
            sql = "Delete from pub_cpt_item_detail where qd_no =? and parent_id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(deno)
            g_db.SqlParameters.Add(qdno)
            g_db.ExecSQLPara(sql, True, "删除构件实例清单项目不成功！")
        End If
    End Sub

    ''' <summary>
    ''' Manual-formula counterpart of the quota delete. For every formula row with the bill number,
    ''' it deletes the child rows whose qd_no is the quota number and whose parent_id is that row's
    ''' id, leaving the bill's other quotas in place.
    ''' </summary>
    Private Sub Delpub_cpt_qdde_formula(ByVal qdno As String, ByVal deno As String)
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select id ,qd_no from pub_cpt_formula where qd_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sql, ds, "查询手工计算式失败！") = False Then Return
        If ds.Tables(0).Rows.Count <> 0 Then
            Dim i As Int32 = 0
            Dim id As Int32 'parent_id
            Do While i <= ds.Tables(0).Rows.Count - 1
                id = ds.Tables(0).Rows(i)("id")
                sql = "Delete from pub_cpt_formula where qd_no =? and parent_id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(deno)
                g_db.SqlParameters.Add(id)
                g_db.ExecSQLPara(sql, True, "删除手工计算式定额不成功！")
                i = i + 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Deletes one feature row, identified by its orderid in column 1 and its bill number in column
    ''' 0, then runs UpdatePub_xmtzOrderid for that bill and reloads the grid.
    ''' </summary>
    Private Sub ButDelEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelEdit.Click
        If grdxmtz.CurrentRow Is Nothing Then Return

        Dim index As Int32
        Dim fxno As String
        ' index holds the deleted row's orderid, not its grid position. The selection below still
        ' uses it as a position and picks row index - 1, so orderid 3 selects grid row 2.
        index = grdxmtz.CurrentRow.Cells(1).Value
        fxno = grdxmtz.CurrentRow.Cells(0).Value
        Dim sql As String = Nothing
        sql = "Delete from sys_qd_xmtz2 where orderid =? and fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(index)
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sql, True, "删除项目特征记录不成功！")
        ' The bill number is read from the current row again after the delete but before the
        ' reload, while the grid still shows the old row.
        UpdatePub_xmtzOrderid(grdxmtz.CurrentRow.Cells(0).Value)
        LoadSys_qd_xmtz2()

        If grdxmtz.Rows.Count = 0 Then Return
        ' When the orderid is larger than the remaining row count, the last row is selected
        ' instead.
        If index <= grdxmtz.Rows.Count - 1 Then
            grdxmtz.CurrentCell = grdxmtz.Rows(index - 1).Cells(2)
        Else
            grdxmtz.CurrentCell = grdxmtz.Rows(grdxmtz.Rows.Count - 1).Cells(2)
        End If

    End Sub

    Private Sub grdZDY_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdZDY.CellBeginEdit
        ' Saves the category name before editing so that a cleared cell can be restored.
        prefbNa = grdZDY.CurrentCell.Value
    End Sub

    Private Sub grdZDY_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdZDY.CellEndEdit
        ' A cleared cell (Nothing) gets the saved name back and the database is left untouched.
        ' Any other value is written to pub_fb for the id in column 0.
        If grdZDY.CurrentCell.Value Is Nothing Then
            grdZDY.CurrentCell.Value = prefbNa
        Else
            Updatepub_fb(grdZDY.CurrentRow.Cells(0).Value, grdZDY.CurrentCell.Value)
        End If
    End Sub

    Private Sub Updatepub_fb(ByVal id As Int32, ByVal name As String)
        Dim sql As String = "update pub_fb set name=? where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "更新自定义清单类型表出错！")
    End Sub

    Private Sub grdQD_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdQD.CellBeginEdit
        ' Preqdno is captured both when editing starts and when a cell is entered, so CellEndEdit
        ' always has the bill number as it was before the change.
        Preqdno = grdQD.CurrentRow.Cells(2).Value
    End Sub

    Private Sub grdQD_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdQD.CellEnter
        Preqdno = grdQD.CurrentRow.Cells(2).Value
    End Sub

    Private Sub grdQD_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdQD.CellEndEdit
        Dim currentqdno As String = grdQD.CurrentRow.Cells(2).Value
        ' An empty bill number is rejected and the old number is put back in the cell.
        If currentqdno Is Nothing OrElse currentqdno = "" Then
            MsgBox("清单编码不能为空")
            grdQD.CurrentRow.Cells(2).Value = Preqdno
            Return
        End If
        ' Empty name and unit cells become empty strings, so the later assignments and parameters
        ' never receive Nothing.
        If grdQD.CurrentRow.Cells(3).Value Is Nothing Then
            grdQD.CurrentRow.Cells(3).Value = ""
        End If
        If grdQD.CurrentRow.Cells(4).Value Is Nothing Then
            grdQD.CurrentRow.Cells(4).Value = ""
        End If
        Dim cindex As New Int32
        cindex = grdQD.CurrentCell.ColumnIndex
        Dim parentqdno As String '父清单编号
        Dim newparentqdno As String
        Dim qdna As String = ""
        Dim dw As String = ""
        Dim qdid As Int32 = 10000
        Dim qdtzno As String
        ' Column 2 renumbers the bill; columns 3 and 4 change name and unit while the number stays
        ' the same.
        Select Case cindex
            Case 2
                ' An unchanged number needs no update.
                If Preqdno = currentqdno Then Return
                Dim pid As Int32
                ' The row's own qd_id, read by the old code, gives its system record.
                pid = GetSys_qdkid(Preqdno)
                ' The length of the typed number decides how the new number is formed.
                Select Case currentqdno.Length
                    ' For lengths 7 and 12 the last three characters are dropped to form the
                    ' prefix, so a 12-character entry gives a 9-character prefix.
                    Case 7, 12
                        qdtzno = currentqdno.Substring(0, currentqdno.Length - 3)
                        Dim ds As DataSet = Nothing
                        Call GetSys_qdkReCord(pid, ds)
                        ' With no system record for the old number, the next free number under the
                        ' prefix replaces the entry. The row keeps its own name and unit, and
                        ' qd_id stays 10000.
                        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                            qdid = 10000
                            parentqdno = qdtzno
                            newparentqdno = GetPub_qdkNextqdno(parentqdno)
                            qdna = grdQD.CurrentRow.Cells(3).Value
                            dw = grdQD.CurrentRow.Cells(4).Value
                            grdQD.CurrentRow.Cells(2).Value = newparentqdno
                        Else '判断输入的清单编号与手工录入相同的时候，提示编号已经存在
                            ' With a system record, the typed number is kept when IsRepeatQdno
                            ' finds no duplicate, and name, unit and qd_id come from that record.
                            ' A duplicate restores the old number and stops before any update.
                            If Not IsRepeatQdno(currentqdno) Then
                                newparentqdno = currentqdno
                                qdid = ds.Tables(0).Rows(0)("qd_id")
                                qdna = ds.Tables(0).Rows(0)("qd_na")
                                dw = ds.Tables(0).Rows(0)("dw")
                                grdQD.CurrentRow.Cells(2).Value = newparentqdno
                                grdQD.CurrentRow.Cells(3).Value = qdna
                                grdQD.CurrentRow.Cells(4).Value = dw
                            Else
                                grdQD.CurrentRow.Cells(2).Value = Preqdno
                                MsgBox("清单编码重复！")
                                Return
                            End If
                        End If


                    ' Lengths 4 and 9 are used as the prefix as they are, and a next number is
                    ' always generated. A system record, when present, only supplies qd_id, name
                    ' and unit.
                    Case 4, 9
                        qdtzno = currentqdno
                        Dim ds As DataSet = Nothing
                        Call GetSys_qdkReCord(pid, ds)
                        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                            parentqdno = qdtzno
                            newparentqdno = GetPub_qdkNextqdno(parentqdno)
                            grdQD.CurrentRow.Cells(2).Value = newparentqdno
                            qdid = 10000
                            qdna = grdQD.CurrentRow.Cells(3).Value
                            dw = grdQD.CurrentRow.Cells(4).Value
                        Else
                            parentqdno = qdtzno
                            newparentqdno = GetPub_qdkNextqdno(parentqdno)
                            grdQD.CurrentRow.Cells(2).Value = newparentqdno
                            qdid = ds.Tables(0).Rows(0)("qd_id")
                            qdna = ds.Tables(0).Rows(0)("qd_na")
                            dw = ds.Tables(0).Rows(0)("dw")
                            grdQD.CurrentRow.Cells(3).Value = qdna
                            grdQD.CurrentRow.Cells(4).Value = dw
                        End If
                    ' Any other length also generates the next number from the whole entry, using
                    ' qd_id 10000 with the row's name and unit.
                    Case Else
                        qdtzno = currentqdno
                        parentqdno = qdtzno
                        newparentqdno = GetPub_qdkNextqdno(parentqdno)
                        grdQD.CurrentRow.Cells(2).Value = newparentqdno
                        qdid = 10000
                        qdna = grdQD.CurrentRow.Cells(3).Value
                        dw = grdQD.CurrentRow.Cells(4).Value
                End Select
                ' Each table keyed by the old number is moved to the new one before Preqdno takes
                ' the new number. If Preqdno changed first, every update would match the new
                ' number and change nothing.
                UpdatePub_qdk(newparentqdno, qdna, dw, qdid, Preqdno)
                Updatepub_cpt_item_detail(newparentqdno, qdna, dw, Preqdno)
                Updatepub_cpt_qdde_formula(newparentqdno, qdna, dw, Preqdno)
                UpdateRePub_dek(newparentqdno, Preqdno)
                UpdateReSys_qd_xmtz2(newparentqdno, Preqdno)
                Preqdno = newparentqdno
            ' Name and unit edits leave the number alone and update the three tables that store
            ' them, keyed by Preqdno.
            Case 3, 4

                '更新公共清单库
                UpdatePub_qdk(grdQD.CurrentRow.Cells(3).Value, grdQD.CurrentRow.Cells(4).Value, Preqdno)
                Updatepub_cpt_item_detail(grdQD.CurrentRow.Cells(3).Value, grdQD.CurrentRow.Cells(4).Value, Preqdno)
                Updatepub_cpt_qdde_formula(grdQD.CurrentRow.Cells(3).Value, grdQD.CurrentRow.Cells(4).Value, Preqdno)
        End Select
    End Sub

    ''' <summary>
    ''' Moves the pub_qdk row from the old number qdno to Newqdno and sets name, unit and qd_id in
    ''' the same statement. A name or unit of Nothing is stored as an empty string.
    ''' </summary>
    Private Sub UpdatePub_qdk(ByVal Newqdno As String, ByVal qdna As String, ByVal dw As String, ByVal qdid As Int32, ByVal qdno As String)
        Dim sql As String = "update pub_qdk set qd_no=? ,qd_na=? ,dw=? ,qd_id=? where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newqdno)
        If qdna Is Nothing Then qdna = ""
        g_db.SqlParameters.Add(qdna)
        If dw Is Nothing Then dw = ""
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qdid)
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(sql, True, "更新自定义清单类型表出错！")
    End Sub

#End Region

End Class
