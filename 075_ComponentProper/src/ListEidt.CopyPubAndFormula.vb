' Copies and creates rows in the pub_qdk, pub_dek, sys_qd_xmtz2, pub_cpt_formula and
' pub_cpt_item_detail tables through PubModule.g_db. Every statement follows one pattern: clear
' the shared SqlParameters list, add values in table-column order, then query or execute. Because
' the list is shared, nothing may run another query between adding parameters and executing. The
' button handler inserts a blank pub_dek row after the selected grdDE row and reloads the grid. On
' the first tab it then adds matching child rows to pub_cpt_item_detail and pub_cpt_formula under
' the selected grdQD entry. New ids and order numbers come from max+1 queries, and new codes come
' from CustomNextde_no's prefix numbering.
Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

#End Region

#Region "Copy清单库"
    ''' <summary>
    ''' Duplicates the bill entry CurqdNo under the code NextqdNo and order NextqdOrderId. It then
    ''' copies the entry's pub_dek rows and sys_qd_xmtz2 rows, re-keyed to NextqdNo. If the source
    ''' pub_qdk query fails or finds nothing, the method exits before any insert, so no child rows
    ''' are copied.
    ''' </summary>
    Private Sub Copypubqd(ByVal CurqdNo As String, ByVal NextqdNo As String, ByVal NextqdOrderId As Integer)
        Dim ds As New DataSet
        Dim sql As String = "select * from pub_qdk where qd_no=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(CurqdNo, Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara(sql, ds, "查询清单出错！") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ' The insert has no column list, so the values are bound by position. They must stay in
        ' the table's exact column order, and adding or removing a column in pub_qdk breaks this
        ' statement.
        sql = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        PubModule.g_db.SqlParameters.Clear()
        ' Only the first matching row is copied. If qd_no has duplicates, the extra rows are
        ' ignored.
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("pid"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("qd_id"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("is_cs"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("zy_no"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("zy_na"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("fb_no"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("fb_na"), Nothing, Nothing, Nothing)
        ' Position 8 takes the new code in place of the source qd_no. The final position takes the
        ' caller's order number in place of the copied one; all other columns are carried over
        ' unchanged.
        PubModule.g_db.SqlParameters.Add(NextqdNo, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("qd_na"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("dw"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("qd_sx"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(NextqdOrderId, Nothing, Nothing, Nothing)
        PubModule.g_db.ExecSQLPara(sql, True, "保存公共清单库出错", CommandType.Text)

        ' The same DataSet is refilled for each of the three lookups, so each loop reads the
        ' result of the query just above it.
        sql = "select * from pub_dek where fx_no=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(CurqdNo, Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara(sql, ds, "复制清单出错！") Then
            Exit Sub
        End If
        Dim i, j As Integer
        If ds.Tables(0).Rows.Count <> 0 Then
            For i = 0 To ds.Tables(0).Rows.Count - 1
                sql = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                PubModule.g_db.SqlParameters.Clear()
                ' Each copied pub_dek row keeps its own orderid and other columns; only fx_no
                ' changes to the new bill code.
                PubModule.g_db.SqlParameters.Add(NextqdNo, Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("chapter_no"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("chapter"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("sector_no"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("sector"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("item_no"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("item"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("item_id"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_id"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_no"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_na"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_dw"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_sx"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("orderid"), Nothing, Nothing, Nothing)
                PubModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If

        sql = "select * from sys_qd_xmtz2 where fx_no=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(CurqdNo, Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara(sql, ds, "复制清单出错！") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count <> 0 Then
            For j = 0 To ds.Tables(0).Rows.Count - 1
                sql = "insert into sys_qd_xmtz2 values(?,?,?,?,?,?)"
                PubModule.g_db.SqlParameters.Clear()
                ' Each sys_qd_xmtz2 row keeps its tz_id, content and orderid; only fx_no is
                ' switched to NextqdNo.
                PubModule.g_db.SqlParameters.Add(NextqdNo, Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(j)("tz_id"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(j)("tz_na"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(j)("tz_nr"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(j)("orderid"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(j)("islook"), Nothing, Nothing, Nothing)
                PubModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If
    End Sub
#End Region

#Region "Copy定额"
    ''' <summary>
    ''' Copies the pub_dek rows whose fx_no is pub_qd and whose de_no is olddeno into the same bill.
    ''' Each copy gets the code CurdeNo and the order NextdeOrderId. If several rows match, every
    ''' copy gets the same code and the same order number.
    ''' </summary>
    Private Sub Copypubde(ByVal olddeno As String, ByVal CurdeNo As String, ByVal pub_qd As String, ByVal NextdeOrderId As Integer)
        Dim ds As New DataSet
        Dim sql As String = "select * from pub_dek where fx_no=? and de_no=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(pub_qd, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(olddeno, Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara(sql, ds, "复制清单出错！") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count <> 0 Then
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                sql = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                PubModule.g_db.SqlParameters.Clear()
                ' fx_no is copied from the source row, which equals pub_qd, so the copy stays
                ' under the same bill entry.
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("fx_no"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("chapter_no"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("chapter"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("sector_no"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("sector"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("item_no"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("item"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("item_id"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_id"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(CurdeNo, Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_na"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_dw"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("de_sx"), Nothing, Nothing, Nothing)
                PubModule.g_db.SqlParameters.Add(NextdeOrderId, Nothing, Nothing, Nothing)
                PubModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If
    End Sub
#End Region

#Region "公共清单库新增查询修改删除"
#End Region

#Region "公共定额库新增查询修改删除"

    ''' <summary>
    ''' Inserts one pub_dek row under bill fxno, copied from the record that GetSys_dekReCord
    ''' returns for deid. UpdatePub_dekOrderid runs first, before any check, so it runs even when no
    ''' source record is found. The new row takes order orderid + 1; for example, a selected orderid
    ''' of 3 gives 4.
    ''' </summary>
    Private Sub InsertPub_dek(ByVal fxno As String, ByVal deid As Integer, ByVal pre As String, ByVal orderid As Integer)
        UpdatePub_dekOrderid(fxno, orderid)
        Dim ds As DataSet = Nothing
        GetSys_dekReCord(deid, ds)
        ' GetSys_dekReCord fills ds by reference; a Nothing or empty result means there is nothing
        ' to copy.
        If ds Is Nothing Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim deNo As String = CStr(ds.Tables(0).Rows(0)("de_no"))
        Dim sql As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(fxno, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("chapter_no"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("chapter"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("sector_no"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("sector"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("item_no"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("item"), Nothing, Nothing, Nothing)
        ' The item_id column is written as 0 rather than copied from the source.
        PubModule.g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("de_id"), Nothing, Nothing, Nothing)
        ' pre is appended after the source code, not put in front. For example, a de_no of "A1"
        ' with pre "X" is stored as "A1X".
        PubModule.g_db.SqlParameters.Add(deNo & pre, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("de_na"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("de_dw"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("de_sx"), Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(orderid + 1, Nothing, Nothing, Nothing)
        PubModule.g_db.ExecSQLPara(sql, True, "保存公共定额库出错", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Adds a new pub_dek entry after the selected row in grdDE. When CalcModeFlag is 1, a grdZDY
    ''' row is required, and InsertDEModeQD is called if no grdQD row is selected. In other modes
    ''' the handler does nothing without a grdQD row.
    ''' </summary>
    Private Sub BtnInserkbde_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnInserkbde.Click
        If CalcModeFlag = 1 Then
            If grdZDY.CurrentRow Is Nothing Then
                MsgBox("分部名称不能为空", MsgBoxStyle.Information, "提示信息")
                Exit Sub
            End If
            If grdQD.CurrentRow Is Nothing Then
                InsertDEModeQD()
            End If
        ElseIf grdQD.CurrentRow Is Nothing Then
            Exit Sub
        End If
        Dim colIndex As Integer
        Dim orderid As Integer = 0
        Dim rowIndex As Integer
        ' With an empty grdDE, the new row is given order 1 (0 + 1) and the cursor goes to row 0,
        ' column 1. Otherwise the order is taken from the current row's first cell.
        If grdDE.CurrentRow Is Nothing Then
            rowIndex = 0
            colIndex = 1
            orderid = 0
        Else
            ' After LoadPub_dek reloads the grid, the row one below the previous selection is
            ' selected, in the column the user was on.
            rowIndex = grdDE.CurrentRow.Index + 1
            colIndex = grdDE.CurrentCell.ColumnIndex
            orderid = CInt(grdDE.CurrentRow.Cells(0).Value)
        End If
        ' The bill code is read from column 2 of the selected grdQD row. This call uses the
        ' two-argument overload, which creates a blank entry with a generated code.
        InsertPub_dek(CStr(grdQD.CurrentRow.Cells(2).Value), orderid)
        LoadPub_dek()
        grdDE.CurrentCell = grdDE.Rows(rowIndex).Cells(colIndex)
        If TabCtr.SelectedIndex = 0 Then
            UpdateProCptItemDE(CStr(grdQD.CurrentRow.Cells(2).Value), CStr(grdDE.CurrentRow.Cells(2).Value), CStr(grdDE.CurrentRow.Cells(3).Value), CStr(grdDE.CurrentRow.Cells(4).Value))
            Updatepub_cpt_formula(CStr(grdQD.CurrentRow.Cells(2).Value), CStr(grdDE.CurrentRow.Cells(2).Value), CStr(grdDE.CurrentRow.Cells(3).Value), CStr(grdDE.CurrentRow.Cells(4).Value))
        End If
    End Sub

    ''' <summary>
    ''' For each pub_cpt_formula row of bill qdno whose property is '清单', adds a '定额' child row. The
    ''' child carries the new quota code, name and unit, the same pid, and parent_id set to that
    ''' row's id. If there are no such rows, nothing is inserted.
    ''' </summary>
    Private Sub Updatepub_cpt_formula(ByVal qdno As String, ByVal deno As String, ByVal dename As String, ByVal dedw As String)
        Dim ds As DataSet = Nothing
        Dim newId, orderId As Integer
        Dim sql As String = "select id,pid from pub_cpt_formula where qd_no =? and property='清单' "
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(qdno, Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara(sql, ds, "查询手工计算式出错") Then
            Exit Sub
        End If
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                ' A fresh id is computed for each row in turn. Each insert finishes before the
                ' next max(id) query, so ids run on one by one, for example 42, 43, 44.
                newId = GetNextFormalid()
                ' The order is counted within one parent. If parent 12 already has '定额' children
                ' with orderid 1 and 2, the new child gets 3.
                orderId = GetNextFormaleQdDe_orderid(CInt(ds.Tables(0).Rows(i)("id")))
                Insertpub_cpt_formula(newId, CInt(ds.Tables(0).Rows(i)("pid")), qdno, deno, dename, dedw, "定额", CStr(ds.Tables(0).Rows(i)("id")), orderId, 0)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The statement's column order is not the parameter order. The values go in as id, pid, no,
    ''' na, dw, two empty strings, proname, is_cs, parentid, parentqdno, orderid. Callers pass the
    ''' bill code as parentqdno, and it lands in the 11th column.
    ''' </summary>
    Private Sub Insertpub_cpt_formula(ByVal id As Integer, ByVal pid As Integer, ByVal parentqdno As String, ByVal no As String, ByVal na As String, ByVal dw As String, ByVal proname As String, ByVal parentid As String, ByVal orderid As Integer, ByVal is_cs As Integer)
        Dim sql As String = "insert into pub_cpt_formula values(?,?,?,?,?,?,?,?,?,?,?,?)"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(no, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(na, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(dw, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(proname, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(is_cs, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(parentid, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(parentqdno, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(orderid, Nothing, Nothing, Nothing)
        PubModule.g_db.ExecSQLPara(sql, True, "插入手工计算式表不成功！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Returns max(id) + 1 from pub_cpt_formula. It returns 1 when the table is empty (max is NULL)
    ''' or when no DataSet comes back. The query's own success flag is not checked; only the DataSet
    ''' is inspected.
    ''' </summary>
    Private Function GetNextFormalid() As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = "select max(id) from pub_cpt_formula "
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.QueryInterfacePara(sql, ds, "查询构件实例计算项目失败！")
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' Returns the next orderid among the '定额' children of parent_id. It returns 1 when the parent
    ''' has no such children yet.
    ''' </summary>
    Private Function GetNextFormaleQdDe_orderid(ByVal parent_id As Integer) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = "select max(orderid) from pub_cpt_formula where parent_id=? and property='定额'"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(parent_id, Nothing, Nothing, Nothing)
        PubModule.g_db.QueryInterfacePara(sql, ds, "查询构件实例计算项目失败！")
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' For each pub_cpt_item_detail row of bill qdno, inserts a '定额' detail row. The new row has
    ''' that row's pid as its pid and that row's id as its parent id. Its count item and count size
    ''' are left as empty strings.
    ''' </summary>
    Private Sub UpdateProCptItemDE(ByVal qdno As String, ByVal deno As String, ByVal dename As String, ByVal dedw As String)
        Dim sx As String = "定额"
        Dim insIds As New ArrayList
        Dim countIds As New ArrayList
        GetInsidToQDid(qdno, insIds, countIds)
        Dim detailId, i As Integer
        For i = 0 To insIds.Count - 1
            ' A new id is drawn for each inserted row, so each insert completes before the next id
            ' is requested.
            detailId = Func.DBOperationClass.GetNextDetailid()
            Insertpub_cpt_item_detail(detailId, CInt(insIds(i)), CStr(countIds(i)), deno, dename, dedw, sx, "", "")
        Next
    End Sub

    ''' <summary>
    ''' Returns max(id) + 1 from ins_cpt_item_detail_add, or 1 when the table is empty. It returns 0
    ''' when the query reports failure, so callers must treat 0 as "no id".
    ''' </summary>
    Private Function GetNextIns_cpt_item_detail_add() As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "select max(id)  from ins_cpt_item_detail_add"
        PubModule.g_db.SqlParameters.Clear()
        If Not PubModule.g_db.QueryInterfacePara(sql, ds, "查询构件实例附加尺寸不成功！") Then
            Return 0
        End If
        If IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' The value order differs from the parameter order: CountItem goes before sx, and CountSize
    ''' after it. The tenth column is always the literal '计算规则' and the eleventh an empty string.
    ''' </summary>
    Private Sub Insertpub_cpt_item_detail(ByVal id As Integer, ByVal pid As Integer, ByVal parentid As String, ByVal no As String, ByVal na As String, ByVal dw As String, ByVal sx As String, ByVal CountItem As String, ByVal CountSize As String)
        Dim sql As String = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(parentid, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(no, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(na, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(dw, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(CountItem, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(sx, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(CountSize, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("计算规则", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.ExecSQLPara(sql, True, "插入实例清单项目表不成功！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Fills two parallel lists from the pub_cpt_item_detail rows of qdno. The pid at index i of
    ''' InsId and the id at index i of CountId come from the same row, so callers must read both
    ''' lists by the same index.
    ''' </summary>
    Private Sub GetInsidToQDid(ByVal qdno As String, ByRef InsId As ArrayList, ByRef CountId As ArrayList)
        InsId.Clear()
        Dim ds As DataSet
        Dim sql As String = "select pid,id from pub_cpt_item_detail where qd_no=?"
        ds = New DataSet
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(qdno, Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara(sql, ds, "查询公共计算项目出错！") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            InsId.Add(ds.Tables(0).Rows(i)("pid"))
            CountId.Add(ds.Tables(0).Rows(i)("id"))
        Next
    End Sub

    ''' <summary>
    ''' Inserts a blank pub_dek row under bill fxno. The numeric columns are set to 10000, the text
    ''' columns are empty, and the order is orderid + 1. UpdatePub_dekOrderid runs before the
    ''' insert.
    ''' </summary>
    Private Sub InsertPub_dek(ByVal fxno As String, ByVal orderid As Integer)
        UpdatePub_dekOrderid(fxno, orderid)
        Dim deNo As String
        Dim deId As Integer
        Dim sql As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        deId = 10000
        ' The code prefix is the first character of CumDeNo, so CumDeNo must not be empty or
        ' Substring throws.
        deNo = CustomNextde_no(CumDeNo.Substring(0, 1))
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(fxno, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(10000, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(10000, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(10000, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(10000, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(deId, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(deNo, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(orderid + 1, Nothing, Nothing, Nothing)
        PubModule.g_db.ExecSQLPara(sql, True, "保存公共定额库出错", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Builds the next code for prefix pre from the pub_dek codes that start with it. The result is
    ''' pre plus the highest numeric suffix plus one, padded to three digits. For example, B001 and
    ''' B007 give B008. It returns pre &amp; "001" on query failure, when there are no matches, or
    ''' when no suffix qualifies.
    ''' </summary>
    Private Function CustomNextde_no(ByVal pre As String) As String
        Dim row As DataRow
        Dim ds As DataSet
        Dim maxNo As Integer
        Dim nums As ArrayList
        ' Matching uses LIKE with pre followed by %. If pre itself contains % or _, those
        ' characters act as wildcards.
        Dim sql As String = "select de_no from pub_dek where de_no like ?"
        ds = New DataSet
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(pre & "%", Nothing, Nothing, Nothing)
        If Not PubModule.g_db.QueryInterfacePara(sql, ds, "查询公共定额出错！") Then
            Return pre & "001"
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return pre & "001"
        End If
        ' Only the first row is checked for NULL. A NULL in a later row would fail in CStr inside
        ' the loop.
        If IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return pre & "001"
        End If
        nums = New ArrayList
        Dim num As Integer
        Dim suffix As String
        Dim i As Integer
        For Each row In ds.Tables(0).Rows
            num = 0
            ' Replace removes every occurrence of the prefix, not just the leading one. Only
            ' numeric suffixes of three or more characters count, so a code like B12A or B05 is
            ' ignored when finding the maximum.
            suffix = CStr(row("de_no")).Replace(pre, "")
            If IsNumeric(suffix) AndAlso suffix.Length >= 3 Then
                num = CInt(suffix)
                nums.Add(num)
            End If
        Next
        If nums.Count = 0 Then
            Return pre & "001"
        End If
        maxNo = 0
        For i = 0 To nums.Count - 1
            If CInt(nums(i)) > maxNo Then
                maxNo = CInt(nums(i))
            End If
        Next
        maxNo = maxNo + 1
        ' Padding fills only to three digits. For example, 9 gives "009" and 99 gives "099", while
        ' 1000 gives "1000" unpadded, which is still read back as numeric on the next call.
        If maxNo < 10 Then
            Return pre & "00" & CStr(maxNo)
        End If
        If maxNo < 100 Then
            Return pre & "0" & CStr(maxNo)
        End If
        Return pre & CStr(maxNo)
    End Function

#End Region

End Class
