' Writes edits from the template form's grids to the database and handles the add and delete
' buttons for bill rows and their project features. Every query goes through g_db by clearing its
' shared SqlParameters list and then adding values in the exact order of the ? placeholders, so
' each method clears first and keeps that order. Most table names get tableKey1 and tableKey
' appended, which picks the table set for the current mode. The button handlers call the Db
' methods and then reload the grids (Loadsys_zdy_template_detail, LoadSys_qd_xmtz2) so the view
' shows what was stored. InsertPub_dek depends on UpdatePub_dekOrderid running first to free an
' orderid slot.
Partial Public Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the next free "Tnn" suffix for quota numbers that start with pre under bill item qdno.
    ''' Each matching de_no has pre removed. An empty remainder counts as 0, a remainder of "T" plus
    ''' two digits counts as that number, and anything else is ignored. The result is the highest
    ''' value plus one, padded to two digits below 10. Example: pre "X" with rows "X", "XT03" and
    ''' "XT07" gives 0, 3 and 7, so the result is "T08". Returns "" when the query fails, finds no
    ''' rows, or no row yields a number.
    ''' </summary>
    Private Function CustomNextde_no(ByVal pre As String, qdno As String) As String
        Dim sql As String = "select de_no from pub_dek" + tableKey1 + tableKey + " where fx_no=? And de_no Like ?"
        Dim ds As New System.Data.DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(pre + "%")
        If g_db.QueryInterfacePara(sql, ds, "查询公共定额出错！") = False Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return ""
        End If
        ' Only the first row is tested for DBNull, and that test decides whether any numbering is
        ' tried.
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return ""
        Else
            Dim i As Integer
            i = 0
            Dim alInt As New ArrayList
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim tp As Integer = 0
                ' Replace takes out every occurrence of pre, not only the leading one, so the
                ' remainder is what is left after all copies are removed.
                Dim s As String = CType(dr.Item("de_no"), String).Replace(pre, "")
                If s = "" Then
                    alInt.Add(tp)
                ElseIf s.Length = 3 Then
                    If s.Substring(0, 1) = "T" Then
                        If IsNumeric(s.Substring(1, 2)) = True Then
                            tp = CType(s.Substring(1, 2), Integer)
                        Else
                            Continue For
                        End If
                    Else
                        Continue For
                    End If
                    alInt.Add(tp)
                End If
            Next
            If alInt.Count = 0 Then
                Return ""
            End If
            ' Starts at 0, so if the only value found is 0 the result is "T01".
            Dim resultT As Integer = 0
            For k As Integer = 0 To alInt.Count - 1
                If CInt(alInt(k)) > resultT Then
                    resultT = alInt(k)
                Else
                    Continue For
                End If
            Next

            resultT += 1
            If resultT < 10 Then
                Return "T0" + CType(resultT, String)
            Else
                ' From 10 upward the number is written as is, so 100 becomes "T100". That value is
                ' four characters long, so the length-3 test above skips it on later calls.
                Return "T" + CType(resultT, String)
            End If
        End If
    End Function
    ''' <summary>
    ''' Copies one sys_dek record into pub_dek under bill item fxno at position orderid + 1. Rows
    ''' after orderid are shifted up first so that slot is free. The stored de_no is the source
    ''' de_no with pre appended, and the source de_id is kept.
    ''' </summary>
    Private Sub InsertPub_dek(fxno As String, deid As Integer,
                            pre As String, orderid As Integer)
        ' Must run before the insert so that orderid + 1 is already vacated when the new row is
        ' written.
        UpdatePub_dekOrderid(fxno, orderid)
        Dim dataSetSys_dek As DataSet = Nothing


        GetSys_dekReCord(deid, dataSetSys_dek)
        If dataSetSys_dek Is Nothing Then
            Exit Sub
        End If
        If dataSetSys_dek.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim orgde_no As String = CType(dataSetSys_dek.Tables(0).Rows(0).Item("de_no"), String)
        ' The 14 values are positional and follow the pub_dek column order; the eighth value is
        ' fixed at 0.
        Dim sql As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("chapter_no"))
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("chapter"))
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("sector_no"))
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("sector"))
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("item_no"))
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("item"))
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("de_id"))
        ' Builds the new quota number by appending pre, e.g. source "5-12" with pre "T02" stores
        ' "5-12T02".
        g_db.SqlParameters.Add(orgde_no + pre)
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("de_na"))
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("de_dw"))
        g_db.SqlParameters.Add(dataSetSys_dek.Tables(0).Rows(0).Item("de_sx"))
        g_db.SqlParameters.Add(orderid + 1)
        g_db.ExecSQLPara(sql, True, "保存公共定额库出错", CommandType.Text)


    End Sub
    ''' <summary>
    ''' Frees a slot after orderid by adding one to every orderid greater than it within bill item
    ''' fxno. Example: orderids 1, 2 and 3 with orderid 1 become 1, 3 and 4, which leaves 2 free.
    ''' Each row is updated on its own, keyed by fx_no and de_no, so the result does not depend on
    ''' update order.
    ''' </summary>
    Private Sub UpdatePub_dekOrderid(ByVal fxno As String, orderid As Integer)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select orderid ,de_no from pub_dek where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(sql, ds, "查询公共定额库出错！") = False Then
            Exit Sub

        End If
        If ds Is Nothing Then
            Exit Sub
        End If
        sql = "update pub_dek set orderid=? where fx_no=? and de_no=?"
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' Column 0 is orderid, as the select list shows.
            If CInt(ds.Tables(0).Rows(i).Item(0)) > orderid Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("orderid")) + 1)
                g_db.SqlParameters.Add(fxno)
                g_db.SqlParameters.Add(CType(ds.Tables(0).Rows(i).Item("de_no"), String))
                g_db.ExecSQLPara(sql, True, "更新公共定额库Orderid出错！", CommandType.Text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when no pub_dek row matches the pair; otherwise it returns c unchanged. c is
    ''' passed by value, so the caller sees the result only through the return value. The return
    ''' type is Object because none is declared.
    ''' </summary>
    Private Function SelectPub_dek(fx_no As String, de_no As String, c As Boolean)
        Dim sql As String = "select * from pub_dek" + tableKey1 + tableKey + " where fx_no=? and de_no=?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fx_no)
        g_db.SqlParameters.Add(de_no)
        g_db.QueryInterfacePara(sql, ds, "")
        If ds.Tables(0).Rows.Count = 0 Then
            c = True
        End If
        Return c
    End Function
    ''' <summary>
    ''' Saves an edited template detail row. The new qd_no is written to the detail table first,
    ''' whatever happens next. The row is then compared with its original in _dtTemplateDefault,
    ''' matched by id. A changed code renames the pub_qdk entry. An unchanged code makes sure a
    ''' pub_qdk entry exists, creating it and copying its project features when it is missing.
    ''' </summary>
    Private Sub UpdateDbTemplateDetail(row As DataRow)
        Dim sql As String
        Dim defaultRow As DataRow = _dtTemplateDefault.AsEnumerable.FirstOrDefault(Function(r) r("id").Equals(row("id")))
        sql = "update sys_zdy_template_detail" + tableKey + " set qd_no =? where ID=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(row("qd_no"))
        g_db.SqlParameters.Add(row("id"))
        g_db.ExecSQLPara(sql, True, "更新清单编码出错！", CommandType.Text)


        Dim qdnofx As Integer
        ' Rename path: pub_qdk rows with the old code get the new code and the is_cs key mapped
        ' from is_csText. Nothing is renamed when is_csText is DBNull.
        If row("qd_no").Equals(defaultRow("qd_no")) = False Then
            If row("is_csText") Is DBNull.Value = False Then
                If _dicQdFx.ContainsValue(row("is_csText")) Then
                    ' Reverse lookup that returns the key whose value equals the displayed text;
                    ' qdnofx stays 0 when no entry matches.
                    qdnofx = _dicQdFx.FirstOrDefault(Function(t) t.Value = row("is_csText")).Key

                End If
                sql = "update pub_qdk" + tableKey1 + tableKey + " set qd_no = ?,is_cs =? where qd_no = ?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(row("qd_no"))
                g_db.SqlParameters.Add(qdnofx)
                g_db.SqlParameters.Add(defaultRow("qd_no"))
                g_db.ExecSQLPara(sql, True, "更新清单库出错！", CommandType.Text)
            End If
        Else
            ' Unchanged code: if pub_qdk already holds the code, the grid is reloaded and nothing
            ' more is written.
            sql = "select * from pub_qdk" + tableKey1 + tableKey + " where qd_no =?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(row("qd_no"))
            Dim dsConvert As New DataSet
            g_db.QueryInterfacePara(sql, dsConvert, "")
            If dsConvert IsNot Nothing AndAlso dsConvert.Tables.Count > 0 AndAlso dsConvert.Tables(0).Rows.Count > 0 Then
                Loadsys_zdy_template_detail(-1)
                Exit Sub
            End If

            If _dicQdFx.ContainsValue(row("is_csText").ToString()) Then
                qdnofx = _dicQdFx.FirstOrDefault(Function(t) t.Value = row("is_csText")).Key

            End If

            ' The new pub_qdk row takes its fields from the original row, except qd_no and dw,
            ' which come from the edited row.
            Dim pid As String = defaultRow("pid")
            Dim qd_id As String = defaultRow("qd_id")
            Dim zy_no As String = defaultRow("zy_no")
            Dim zy_na As String = defaultRow("zy_na")
            Dim fb_no As String = defaultRow("fb_no")
            Dim fb_na As String = defaultRow("fb_na")
            Dim qd_no As String = row("qd_no")
            Dim qd_na As String = defaultRow("qd_na")
            Dim dw As String = row("dw")
            Dim qd_sx As String = defaultRow("qd_sx")
            Dim orderid As String = defaultRow("orderid")
            ' Twelve positional values in pub_qdk column order; the third slot holds the mapped
            ' is_cs key.
            sql = "insert into pub_qdk" + tableKey1 + tableKey + " values(?,?,?,?,?,?,?,?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(qd_id)
            g_db.SqlParameters.Add(qdnofx)
            g_db.SqlParameters.Add(zy_no)
            '专业名称
            g_db.SqlParameters.Add(zy_na)
            g_db.SqlParameters.Add(fb_no)
            g_db.SqlParameters.Add(fb_na)
            g_db.SqlParameters.Add(qd_no)
            g_db.SqlParameters.Add(qd_na)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add(qd_sx)
            g_db.SqlParameters.Add(orderid)
            g_db.ExecSQLPara(sql, True, "更新清单库出错！", CommandType.Text)
            g_db.SqlParameters.Clear()

            ' Copies each project feature stored under the original row's code to the edited row's
            ' code, keeping tz_id and orderid.
            sql = "select * from Sys_qd_xmtz2" + tableKey1 + tableKey + " where fx_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(defaultRow("qd_no"))
            Dim dsOrg As New DataSet
            g_db.QueryInterfacePara(sql, dsOrg, "")
            If dsOrg IsNot Nothing AndAlso dsOrg.Tables.Count > 0 Then
                Dim newfx_no As String = CType(row("qd_no"), String)
                For Each rowXmtz As DataRow In dsOrg.Tables(0).Rows
                    Dim tz_id As String = rowXmtz("tz_id").ToString
                    Dim tz_na As String = rowXmtz("tz_na").ToString
                    Dim tz_nr As String = rowXmtz("tz_nr").ToString
                    orderid = rowXmtz("orderid").ToString
                    Dim islook = rowXmtz("islook").ToString
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(newfx_no)
                    g_db.SqlParameters.Add(tz_id)
                    g_db.SqlParameters.Add(tz_na)
                    g_db.SqlParameters.Add(tz_nr)
                    g_db.SqlParameters.Add(orderid)
                    g_db.SqlParameters.Add(islook)
                    Dim isChk = "0"
                    ' If the source table has no isCheck column, reading it throws and isChk stays
                    ' "0". An empty value, which includes DBNull, is also turned into "0".
                    Try
                        isChk = rowXmtz("isCheck").ToString
                    Catch ex As Exception

                    End Try
                    If isChk = "" Then
                        isChk = "0"
                    End If
                    g_db.SqlParameters.Add(isChk)
                    sql = "insert into Sys_qd_xmtz2" + tableKey1 + tableKey + " values(?,?,?,?,?,?,?)"
                    g_db.ExecSQLPara(sql, True, "更新项目特征出错！", CommandType.Text)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes a template detail row and what depends on it, based on its property. A "清单" row also
    ''' loses its child rows. A "定额" row also loses matching quota rows under its parent's code,
    ''' plus its pub_dek entry. Rows in sys_zdy_template_detail_add whose pid is this id are removed
    ''' in every case.
    ''' </summary>
    Private Sub DeleteDbTemplateDetail(row As DataRow)
        Dim sql As String
        sql = "delete from sys_zdy_template_detail" + tableKey + " where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(row("id"))
        g_db.ExecSQLPara(sql, True, "删除构件计算项目出错！", CommandType.Text)

        If row("property") = "清单" Then
            sql = "delete from sys_zdy_template_detail" + tableKey + " where parent_id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(row("id"))
            g_db.ExecSQLPara(sql, True, "删除构件计算项目出错！", CommandType.Text)
        End If

        ' For a "定额" row, qd_no holds the quota number and the parent's qd_no holds the bill code;
        ' these are used as pub_dek's de_no and fx_no.
        If row("property") = "定额" Then
            Dim dstem As New DataSet
            sql = "select * from sys_zdy_template_detail" + tableKey + "  where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(row("parent_id"))
            g_db.QueryInterfacePara(sql, dstem, "查询公共计算项目出错!")
            ' If the parent row is not found, only the row itself and its add rows are deleted.
            If dstem IsNot Nothing AndAlso dstem.Tables.Count > 0 AndAlso dstem.Tables(0).Rows.Count > 0 Then
                ' Removes every "定额" row with the same quota number whose parent carries the
                ' parent's bill code, so copies under other rows with that code are removed as
                ' well.
                sql = "delete from sys_zdy_template_detail" + tableKey + " where property='定额' and qd_no=? and parent_id in (select parent_id from sys_zdy_template_detail where qd_no=?)"
                g_db.SqlParameters.Clear()

                g_db.SqlParameters.Add(row("qd_no"))
                g_db.SqlParameters.Add(dstem.Tables(0).Rows(0).Item("qd_no"))
                g_db.ExecSQLPara(sql, True, "删除构件计算项目出错！", CommandType.Text)

                sql = "delete from pub_dek" + tableKey + " where de_no=? and fx_no=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(row("qd_no"))
                g_db.SqlParameters.Add(dstem.Tables(0).Rows(0).Item("qd_no"))
                g_db.ExecSQLPara(sql, True, "删除构件计算项目出错！", CommandType.Text)
            End If
        End If

        sql = "delete from sys_zdy_template_detail_add" + tableKey + " where pid =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(row("id"))
        g_db.ExecSQLPara(sql, True, "删除构件计算项目出错！", CommandType.Text)

    End Sub
    ''' <summary>
    ''' Links bill item pubQdno to the division named fbName in pub_fb, and creates the division
    ''' when no row has that name. A new division's id is also used as its orderid. Returns the
    ''' division id, or -1 when the name lookup fails. In that case nothing is written and the
    ''' division list is not reloaded.
    ''' </summary>
    Private Function UpdateDbFenbu(ByVal fbName As String, pubQdno As String) As Integer
        Dim newID As Integer = -1
        Dim sql As String
        sql = "select id from pub_fb" + tableKey1 + tableKey + " where name =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbName)
        Dim ds As DataSet = Nothing

        If g_db.QueryInterfacePara(sql, ds, "查询分部信息出错！") = True Then
            If ds IsNot Nothing AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                newID = ds.Tables(0).Rows(0)("id")
                sql = "update pub_qdk" + tableKey1 + tableKey + " set pid =? where qd_no =?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("id"))
                g_db.SqlParameters.Add(pubQdno)
                g_db.ExecSQLPara(sql, True, "更新分部信息出错！", CommandType.Text)
            Else
                If IsJz Then
                    ' How the id is chosen depends on the mode. IsJz uses GetMinTableNextID.
                    ' Otherwise GetTableNextID is used and raised to at least 1, so a result of 0
                    ' or less becomes 1.
                    newID = GetMinTableNextID("pub_fb" + tableKey1 + tableKey + "")
                Else
                    newID = GetTableNextID("pub_fb" + tableKey1 + tableKey + "")
                    If newID < 1 Then newID = 1
                End If
                sql = "insert into pub_fb" + tableKey1 + tableKey + " (id,name,orderid) values(?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(newID)
                g_db.SqlParameters.Add(fbName)
                g_db.SqlParameters.Add(newID)
                g_db.ExecSQLPara(sql, True, "新增分部信息出错！", CommandType.Text)

                sql = "update pub_qdk" + tableKey1 + tableKey + " set pid = ? where qd_no = ?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(newID)
                g_db.SqlParameters.Add(pubQdno)
                g_db.ExecSQLPara(sql, True, "更新清单分部信息出错！", CommandType.Text)
            End If
            ' Runs after either branch so that a new or reused division shows in the list.
            LoadFenBuData()

        End If
        Return newID

    End Function
    ''' <summary>
    ''' Overload for a grid row. The returned id is discarded, and fbName and qd_no are converted
    ''' from Object implicitly.
    ''' </summary>
    Private Sub UpdateDbFenbu(row As DataRow)
        UpdateDbFenbu(row.Item("fbName"), row("qd_no"))
    End Sub
    ''' <summary>
    ''' Writes an edited feature back, found by fx_no and tz_id. Only the name, content and isCheck
    ''' change, and isCheck is stored as 1 or 0.
    ''' </summary>
    Private Sub UpdateDbXmtz(row As XmtzClass)

        Dim sql As String = ""

        sql = "update Sys_qd_xmtz2" + tableKey1 + tableKey + " set tz_na =?, tz_nr =?,isCheck=? where fx_no =? and tz_id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(row.Tz_na)
        g_db.SqlParameters.Add(row.Tz_nr)
        If row.isCheck = True Then
            g_db.SqlParameters.Add(1)
        Else
            g_db.SqlParameters.Add(0)
        End If

        g_db.SqlParameters.Add(row.Fx_no)
        g_db.SqlParameters.Add(row.Tz_id)
        g_db.ExecSQLPara(sql, True, "更新项目特征出错！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Gives the next feature id for bill item fxno: the current max tz_id plus one, e.g. max 4
    ''' gives 5. Returns 1 when the item has no features, because max is then DBNull or no row comes
    ''' back. Returns 0 when the query fails.
    ''' </summary>
    Private Function Getcmtz_NextTzid(ByVal fxno As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = "Select max(tz_id) from Sys_qd_xmtz2" + tableKey1 + tableKey + " where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(sql, ds, "查询公共项目特征不成功！") = True Then

            If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                Return 1
            End If
            If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
                Return 1
            Else
                Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1

            End If
        Else
            Return 0
        End If


    End Function
    ''' <summary>
    ''' Removes one feature by its tz_id and fx_no pair.
    ''' </summary>
    Private Sub DeleteDbXmtz(row As DataRow)
        Dim sql As String
        sql = "delete from Sys_qd_xmtz2" + tableKey1 + tableKey + " where tz_id=? and fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(row.Item("tz_id"))
        g_db.SqlParameters.Add(row.Item("fx_no"))
        g_db.ExecSQLPara(sql, True, "删除项目特征出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Deletes the focused template row with its dependents, then reloads the whole detail list
    ''' with -1 and refreshes the grid.
    ''' </summary>
    Private Sub btnDeleteQd_Click(sender As Object, e As EventArgs) Handles btnDeleteQd.Click
        Dim tempRow As DataRow = gvAccount.GetFocusedDataRow()
        If tempRow IsNot Nothing Then
            DeleteDbTemplateDetail(tempRow)
            Loadsys_zdy_template_detail(-1)
            gvAccount.RefreshData()
        End If

    End Sub
    ''' <summary>
    ''' Opens the bill navigation form without blocking, with this form as owner.
    ''' BillNavigateFrm.IsOpen stops a second copy from opening. The form receives the shared g_db,
    ''' the focused row's property as SX, and the table suffix that matches IsAz or IsJz.
    ''' </summary>
    Private Sub btnAddQd_Click(sender As Object, e As EventArgs) Handles btnAddQd.Click
        If BillNavigateFrm.IsOpen Then
            Exit Sub
        End If

        Dim frm As New BillNavigateFrm
        frm.g_db = g_db
        Dim tmpRow As DataRow = gvAccount.GetFocusedDataRow()
        If tmpRow IsNot Nothing Then
            frm.SX = tmpRow("property")
        End If
        ' currentType is read from the tree focus before the form opens, so it holds the category
        ' selected at that moment.
        currentType = treeCxTypes.GetFocusedDisplayText()
        If IsAz Then
            frm.tableKey = "_AZ"
        End If
        If IsJz Then
            frm.key = "_jz"
        End If
        frm.Owner = Me
        frm.Show(Me)
    End Sub

    ''' <summary>
    ''' Adds a "自定义特征" feature to the focused bill row, reloads that row's features, and moves focus
    ''' to the last row of the feature grid.
    ''' </summary>
    Private Sub btnAddXmtz_Click(sender As Object, e As EventArgs) Handles btnAddXmtz.Click
        Dim selRow = gvAccount.GetFocusedDataRow()
        If selRow IsNot Nothing Then
            Table_Xmtz.AddXmtzData(selRow, tableKey1 + tableKey, "自定义特征")
            LoadSys_qd_xmtz2(selRow("qd_no"))
            gvXmtz.FocusedRowHandle = gvXmtz.DataRowCount - 1

        End If

    End Sub

    ''' <summary>
    ''' Deletes the focused feature from the database and the grid, reloads the list, and puts focus
    ''' back at the index of the first selected row so the following row takes its place. Nothing
    ''' happens unless at least one row is selected.
    ''' </summary>
    Private Sub btnDeleteXmtz_Click(sender As Object, e As EventArgs) Handles btnDeleteXmtz.Click
        Dim selRow As XmtzClass = gvXmtz.GetFocusedRow()
        Dim rowIndex As Integer = 0

        If gvXmtz.GetSelectedRows().Length > 0 Then
            rowIndex = gvXmtz.GetSelectedRows().ToList()(0)
            Dim dwTemp = gvXmtz.GetFocusedDataRow
            If selRow IsNot Nothing Then
                Table_Xmtz.DeleteXmtzData(selRow, tableKey1 + tableKey)
                ' The grid row is removed before the reload, and the reload then rebuilds the list
                ' from the database for the same fx_no.
                gvXmtz.DeleteRow(gvXmtz.FocusedRowHandle)
                LoadSys_qd_xmtz2(selRow.Fx_no)
                gvXmtz.FocusedRowHandle = rowIndex
            End If

        End If

    End Sub
End Class
