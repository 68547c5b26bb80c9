' Reorders rows in three grids and supplies lookup helpers for them: grdZDY shows pub_fb, grdQD
' shows pub_qdk and grdDE shows pub_dek. Each move button swaps the orderid of the selected row
' and its neighbour with two parameterised updates, reloads the grid and then reselects the moved
' row. Other helpers renumber or shift orderid runs, work out the next de_no suffix and the next
' pub_fb id, and fetch sys_qdk and sys_dek records, caching them in jmqdkCol and jmdekCol when
' islock is 1. Every statement goes through the shared g_db, whose SqlParameters list is cleared
' and refilled in the same positional order as the ? placeholders. Cell-change handlers cascade
' reloads from grdZDY to grdQD to grdDE.
Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the next suffix of the form "T" plus two digits for pub_dek rows under fx_no qdno
    ''' whose de_no starts with pre. For example, with pre "A1" and rows "A1", "A1T03" and "A1T12",
    ''' the suffixes are "", "T03" and "T12", giving 0, 3 and 12; the max 12 becomes 13 and the
    ''' result is "T13". If only "A1" exists, the result is "T01". An empty string means the query
    ''' failed, nothing matched, or no row had a usable suffix.
    ''' </summary>
    Private Function CustomNextde_no(ByVal pre As String, ByVal qdno As String) As String
        Dim sql As String = "select de_no from pub_dek where fx_no=? and de_no like ?"
        Dim ds As New DataSet

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(pre & "%")

        If g_db.QueryInterfacePara(sql, ds, "查询公共定额出错！") = False Then Return ""

        If ds.Tables(0).Rows.Count = 0 Then Return ""

        ' Only the first row is tested for DBNull; later rows are cast to String directly in the
        ' loop.
        If Convert.IsDBNull((ds.Tables(0).Rows(0).Item(0))) = True Then Return ""

        Dim dr As DataRow
        Dim max As Integer = 0
        Dim nextid As Integer = 0
        Dim Prede_no As String
        Dim arlist As New ArrayList
        For Each dr In ds.Tables(0).Rows
            nextid = 0
            ' Replace removes pre wherever it occurs in de_no, and what remains is treated as the
            ' suffix.
            Prede_no = CType(dr.Item("de_no"), String).Replace(pre, "")
            If Prede_no = "" Then
                ' A row equal to the bare prefix counts as number 0, so the first generated suffix
                ' is T01.
                arlist.Add(0)
            Else
                ' Only suffixes of exactly three characters, "T" followed by two numeric
                ' characters, take part; anything else, such as "T5" or "X01", is ignored.
                If Prede_no.Length <> 3 Then Continue For
                If Not Prede_no.Substring(0, 1) = "T" Then Continue For
                If Not IsNumeric(Prede_no.Substring(1, 2)) Then Continue For
                nextid = CInt(Prede_no.Substring(1, 2))
            End If
            arlist.Add(nextid)
        Next
        If arlist.Count = 0 Then Return ""
        Dim i As Integer
        For i = 0 To arlist.Count - 1
            If CInt(arlist(i)) > max Then
                max = CInt(arlist(i))
            End If
        Next

        max += 1
        ' Single digits are padded with a zero so the suffix stays three characters; from 100
        ' upward, the number is written unpadded.
        If max < 10 Then
            Return "T0" & max
        Else
            Return "T" & max
        End If
    End Function

    ''' <summary>
    ''' Moves the selected grdZDY row up one place by swapping orderid with the row above it.
    ''' Cells(0) holds id and Cells(1) holds orderid.
    ''' </summary>
    Private Sub BtnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMoveUp.Click
        If Me.grdZDY.CurrentRow Is Nothing Then Exit Sub
        If Me.grdZDY.CurrentRow.Index = 0 Then Exit Sub

        Dim orderid As Integer = Me.grdZDY.CurrentRow.Cells(1).Value

        Dim Update_Str As String = "update pub_fb set orderid=? where orderid=? and id=?"

        g_db.SqlParameters.Clear()

        ' The current row takes orderid-1 first. The id filter keeps this update on one row, even
        ' though the row above also has orderid-1 until the second update runs.
        g_db.SqlParameters.Add(orderid - 1)
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(CInt(Me.grdZDY.CurrentRow.Cells(0).Value))

        If g_db.ExecSQLPara(Update_Str, True, "更新分部名称出错！", CommandType.Text) = False Then Return

        ' The row above, found by its id and its old orderid-1, takes the vacated orderid. Each
        ' update is a separate call, and a failure returns before the reload.
        Update_Str = "update pub_fb set orderid=? where orderid=? and id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(orderid - 1)
        g_db.SqlParameters.Add(CType(Me.grdZDY.Rows(Me.grdZDY.CurrentRow.Index - 1).Cells(0).Value, Integer))
        If g_db.ExecSQLPara(Update_Str, True, "更新分部名称出错！", CommandType.Text) = False Then Return


        Loadpub_fb()

        ' Row index is taken as orderid-1, which holds when orderids run 1, 2, 3 in grid order.
        ' With orderid 4, the moved row now has 3 and is reselected at index 2, column 2. Setting
        ' CurrentCell also raises grdZDY_CurrentCellChanged.
        Me.grdZDY.CurrentCell = Me.grdZDY.Rows(orderid - 2).Cells(2)
    End Sub
    ''' <summary>
    ''' Same swap for grdQD. The value in Cells(0) serves as the orderid, and qd_no from Cells(2)
    ''' picks the row.
    ''' </summary>
    Private Sub BtnMoveUpqd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMoveUpqd.Click
        If Me.grdQD.CurrentRow Is Nothing Then Exit Sub
        If Me.grdQD.CurrentRow.Index = 0 Then Exit Sub
        Dim index As Integer = Me.grdQD.CurrentRow.Index
        Dim pid As Integer = CInt(Me.grdQD.CurrentRow.Cells(0).Value)
        Dim cellIndex As Integer = Me.grdQD.CurrentCell.ColumnIndex

        Dim update_str As String = "update pub_qdk set orderid=? where orderid=? and qd_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid - 1)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(CStr(Me.grdQD.CurrentRow.Cells(2).Value))

        If g_db.ExecSQLPara(update_str, True, "更新公共清单出错！", CommandType.Text) = False Then Return

        update_str = "update pub_qdk set orderid=? where orderid=? and qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pid - 1)
        g_db.SqlParameters.Add(CStr(Me.grdQD.Rows(Me.grdQD.CurrentRow.Index - 1).Cells(2).Value))

        If g_db.ExecSQLPara(update_str, True, "更新公共清单出错！", CommandType.Text) = False Then Return
        LoadPub_qdk()
        ' The selection is restored by grid index and the previously focused column, not by
        ' orderid.
        Me.grdQD.CurrentCell = Me.grdQD.Rows(index - 1).Cells(cellIndex)
    End Sub
    ''' <summary>
    ''' Moves the selected grdDE row up. A grdQD row must also be selected, because its Cells(2)
    ''' value supplies fx_no for both updates.
    ''' </summary>
    Private Sub BtnMoveUpde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMoveUpde.Click

        If Me.grdDE.CurrentRow Is Nothing Then Exit Sub
        If Me.grdQD.CurrentRow Is Nothing Then Exit Sub
        Dim fxno As String = CStr(Me.grdQD.CurrentRow.Cells(2).Value)
        If Me.grdDE.CurrentRow.Index = 0 Then Exit Sub
        Dim dekid As Integer = CInt(Me.grdDE.CurrentRow.Cells(0).Value)

        Dim cellindex As Integer = Me.grdDE.CurrentCell.ColumnIndex


        ' These updates match only on fx_no and de_no, with no orderid condition. The value from
        ' Cells(0) becomes the new orderid.
        Dim update_str As String = "update pub_dek set orderid=? where fx_no=?  and de_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dekid - 1)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(CStr(Me.grdDE.CurrentRow.Cells(2).Value))
        If g_db.ExecSQLPara(update_str, True, "更新公共定额出错！", CommandType.Text) = False Then Return

        update_str = "update pub_dek set orderid=? where fx_no=? and  de_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dekid)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(CStr(Me.grdDE.Rows(Me.grdDE.CurrentRow.Index - 1).Cells(2).Value))
        If g_db.ExecSQLPara(update_str, True, "更新公共定额出错！", CommandType.Text) = False Then Return
        LoadPub_dek()
        ' As with grdZDY, row index is taken as that value minus 1, so the moved row is reselected
        ' at dekid-2.
        Me.grdDE.CurrentCell = Me.grdDE.Rows(dekid - 2).Cells(cellindex)
    End Sub

    ''' <summary>
    ''' Mirror of BtnMoveUp_Click: the selected grdZDY row swaps orderid with the row below, and the
    ''' last row cannot move.
    ''' </summary>
    Private Sub BtnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMoveDown.Click
        If Me.grdZDY.CurrentRow Is Nothing Then Exit Sub
        If Me.grdZDY.Rows.Count - 1 = Me.grdZDY.CurrentRow.Index Then Exit Sub

        Dim orderid As Integer = Me.grdZDY.CurrentRow.Cells(1).Value

        Dim Update_Str As String = "update pub_fb set orderid=? where orderid=? and id=?"

        g_db.SqlParameters.Clear()

        ' The current row takes orderid+1, then the row below, found by its id, is set back from
        ' orderid+1 to orderid.
        g_db.SqlParameters.Add(orderid + 1)
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(CInt(Me.grdZDY.CurrentRow.Cells(0).Value))
        If g_db.ExecSQLPara(Update_Str, True, "更新分部名称出错！", CommandType.Text) = False Then Return

        Update_Str = "update pub_fb set orderid=? where orderid=? and id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(orderid + 1)
        g_db.SqlParameters.Add(CType(Me.grdZDY.Rows(Me.grdZDY.CurrentRow.Index + 1).Cells(0).Value, Integer))
        If g_db.ExecSQLPara(Update_Str, True, "更新分部名称出错！", CommandType.Text) = False Then Return

        Loadpub_fb()

        ' After the move, the row's orderid is orderid+1, so its index is orderid. With orderid 3,
        ' row index 3 is selected.
        Me.grdZDY.CurrentCell = Me.grdZDY.Rows(orderid).Cells(2)
    End Sub

    ''' <summary>
    ''' Mirror of BtnMoveUpqd_Click for grdQD, swapping with the next row and reselecting index+1 in
    ''' the same column.
    ''' </summary>
    Private Sub BtnMoveDownqd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMoveDownqd.Click
        If Me.grdQD.CurrentRow Is Nothing Then Exit Sub
        If Me.grdQD.Rows.Count - 1 = Me.grdQD.CurrentRow.Index Then Exit Sub
        Dim index As Integer = Me.grdQD.CurrentRow.Index
        Dim pid As Integer = CInt(Me.grdQD.CurrentRow.Cells(0).Value)
        Dim cellIndex As Integer = Me.grdQD.CurrentCell.ColumnIndex

        Dim update_str As String = "update pub_qdk set orderid=? where orderid=? and qd_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid + 1)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(CStr(Me.grdQD.CurrentRow.Cells(2).Value))

        If g_db.ExecSQLPara(update_str, True, "更新公共清单出错！", CommandType.Text) = False Then Return

        update_str = "update pub_qdk set orderid=? where orderid=? and qd_no=?"


        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pid + 1)
        g_db.SqlParameters.Add(CStr(Me.grdQD.Rows(Me.grdQD.CurrentRow.Index + 1).Cells(2).Value))
        If g_db.ExecSQLPara(update_str, True, "更新公共清单出错！", CommandType.Text) = False Then Return
        LoadPub_qdk()
        Me.grdQD.CurrentCell = Me.grdQD.Rows(index + 1).Cells(cellIndex)
    End Sub

    ''' <summary>
    ''' Mirror of BtnMoveUpde_Click for grdDE. fx_no is read from the grdQD current row inside each
    ''' parameter list.
    ''' </summary>
    Private Sub BtnMoveDownde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMoveDownde.Click

        If Me.grdDE.CurrentRow Is Nothing Then Exit Sub
        If Me.grdDE.Rows.Count - 1 = Me.grdDE.CurrentRow.Index Then Exit Sub
        Dim dekid As Integer = CInt(Me.grdDE.CurrentRow.Cells(0).Value)

        Dim cellindex As Integer = Me.grdDE.CurrentCell.ColumnIndex
        ' In this statement de_no comes before fx_no, so the parameters below are added in that
        ' order.
        Dim update_str As String = "update pub_dek set orderid=? where   de_no=? and fx_no=? "


        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dekid + 1)
        g_db.SqlParameters.Add(CStr(Me.grdDE.CurrentRow.Cells(2).Value))
        g_db.SqlParameters.Add(CStr(Me.grdQD.CurrentRow.Cells(2).Value))


        If g_db.ExecSQLPara(update_str, True, "更新公共定额出错！", CommandType.Text) = False Then Return


        update_str = "update pub_dek set orderid=? where de_no=? and fx_no=? "

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dekid)
        g_db.SqlParameters.Add(CStr(Me.grdDE.Rows(Me.grdDE.CurrentRow.Index + 1).Cells(2).Value))
        g_db.SqlParameters.Add(CStr(Me.grdQD.CurrentRow.Cells(2).Value))

        If g_db.ExecSQLPara(update_str, True, "更新公共定额出错！", CommandType.Text) = False Then Return

        LoadPub_dek()
        ' The moved row now has orderid dekid+1 and is reselected at index dekid.
        Me.grdDE.CurrentCell = Me.grdDE.Rows(dekid).Cells(cellindex)
    End Sub
    ''' <summary>
    ''' Renumbers every pub_fb row to 1..n in its current orderid order, closing gaps and
    ''' duplicates. Update results are not checked, so the loop continues past a row that fails.
    ''' </summary>
    Private Sub UpdatePub_fbOrderid()
        Dim ds As DataSet = Nothing

        Dim sqlstr As String = "select id from pub_fb  order by orderid"

        g_db.SqlParameters.Clear()

        If g_db.QueryInterfacePara(sqlstr, ds, "查询分部名称出错！") = False Then Exit Sub

        If ds Is Nothing Then Exit Sub

        sqlstr = "update pub_fb set orderid=? where id=? "

        Dim i As Integer

        For i = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("id"))
            g_db.ExecSQLPara(sqlstr, True, "更新分部名称Orderid出错！", CommandType.Text)
        Next

    End Sub
    ''' <summary>
    ''' Same 1..n renumbering as UpdatePub_fbOrderid, limited to the pub_qdk rows with the given pid
    ''' and is_cs, each row picked by qd_no.
    ''' </summary>
    Private Sub UpdatePub_qdkOrderid(ByVal pid As Integer, ByVal iscs As Integer)

        Dim ds As DataSet = Nothing

        Dim sqlstr As String = "select qd_no from pub_qdk where pid=? and is_cs=? order by orderid"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)

        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单库出错！") = False Then Exit Sub

        If ds Is Nothing Then Exit Sub

        sqlstr = "update pub_qdk set orderid=? where pid=? and is_cs=? and qd_no=?"

        Dim i As Integer

        For i = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(iscs)
            g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item("qd_no")))
            g_db.ExecSQLPara(sqlstr, True, "更新公共清单库Orderid出错！", CommandType.Text)
        Next


    End Sub
    ''' <summary>
    ''' Shifts every pub_qdk row in the pid/is_cs group whose orderid is above the given one up by
    ''' one, which frees orderid+1. For example, with orderid 3 and rows 1..5, rows 4 and 5 become 5
    ''' and 6, leaving 4 free.
    ''' </summary>
    Private Sub UpdatePub_qdkOrderid(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        Dim ds As DataSet = Nothing

        Dim sqlstr As String = "select orderid ,qd_no from pub_qdk where pid=? and is_cs=? order by orderid"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单库出错！") = False Then Exit Sub

        If ds Is Nothing Then Exit Sub

        sqlstr = "update pub_qdk set orderid=? where pid=? and is_cs=? and  qd_no=?"

        Dim i As Integer

        For i = 0 To ds.Tables(0).Rows.Count - 1
            ' Item(0) is orderid because of the column order in the select above.
            If CInt(ds.Tables(0).Rows(i).Item(0)) > orderid Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("orderid")) + 1)
                g_db.SqlParameters.Add(pid)
                g_db.SqlParameters.Add(iscs)
                g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item("qd_no")))

                g_db.ExecSQLPara(sqlstr, True, "更新公共清单库Orderid出错！", CommandType.Text)
            End If

        Next

    End Sub
    ''' <summary>
    ''' Renumbers the pub_dek rows under one fx_no to 1..n in their current orderid order.
    ''' </summary>
    Private Sub UpdatePub_dekOrderid(ByVal fxno As String)
        Dim ds As DataSet = Nothing

        Dim sqlstr As String = "select de_no from pub_dek where fx_no=? order by orderid"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)

        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共定额库出错！") = False Then Exit Sub

        If ds Is Nothing Then Exit Sub

        sqlstr = "update pub_dek set orderid=? where fx_no=? and de_no=?"

        Dim i As Integer

        For i = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(fxno)
            g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item("de_no")))

            g_db.ExecSQLPara(sqlstr, True, "更新公共定额库Orderid出错！", CommandType.Text)
        Next


    End Sub
    ''' <summary>
    ''' Shifts pub_dek rows under fx_no with orderid above the given value up by one, freeing
    ''' orderid+1, as the pub_qdk overload does.
    ''' </summary>
    Private Sub UpdatePub_dekOrderid(ByVal fxno As String, ByVal orderid As Integer)
        Dim ds As DataSet = Nothing

        Dim sqlstr As String = "select orderid ,de_no from pub_dek where fx_no=? order by orderid"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)

        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共定额库出错！") = False Then Exit Sub

        If ds Is Nothing Then Exit Sub

        sqlstr = "update pub_dek set orderid=? where fx_no=? and de_no=?"

        Dim i As Integer

        For i = 0 To ds.Tables(0).Rows.Count - 1
            If CInt(ds.Tables(0).Rows(i).Item(0)) > orderid Then

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("orderid")) + 1)
                g_db.SqlParameters.Add(fxno)
                g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item("de_no")))

                g_db.ExecSQLPara(sqlstr, True, "更新公共定额库Orderid出错！", CommandType.Text)
            End If

        Next

    End Sub
    ''' <summary>
    ''' Whenever the grdZDY selection changes, both dependent grids are reloaded. This includes
    ''' changes made by the move buttons setting CurrentCell.
    ''' </summary>
    Private Sub grdZDY_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdZDY.CurrentCellChanged
        If Me.grdZDY.CurrentRow Is Nothing Then Exit Sub
        LoadPub_qdk()
        LoadPub_dek()
    End Sub

    ''' <summary>
    ''' Reloads grdDE and the xmtz data for the newly selected row, then calls ButQuit_Click
    ''' directly with no sender or arguments.
    ''' </summary>
    Private Sub grdQD_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdQD.CurrentCellChanged
        If Me.grdQD.CurrentRow Is Nothing Then Exit Sub

        LoadPub_dek()
        LoadSys_qd_xmtz2()

        ButQuit_Click(Nothing, Nothing)

    End Sub


    Private Sub TabCtr_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCtr.SelectedIndexChanged

        ' Only when CalcModeFlag is 0 is the second page of TabCtrde hidden while tab 1 is
        ' selected and shown otherwise. Both branches reload the same two grids.
        If Me.CalcModeFlag = 0 Then
            If TabCtr.SelectedIndex = 1 Then
                Me.TabCtrde.TabPages(1).Hide()
            Else
                Me.TabCtrde.TabPages(1).Show()
            End If
            LoadPub_qdk()
            LoadPub_dek()
        Else
            LoadPub_qdk()
            LoadPub_dek()
        End If
    End Sub
    ''' <summary>
    ''' Returns the sys_qdk row for qdid, checking the jmqdkCol cache first under the key
    ''' CStr(qdid). Only a single-row result with islock 1 is changed and cached, and only when
    ''' WELSAVIOLockClass.MyCheck is True. It then replaces qd_no and qd_na with the outputs of
    ''' WELSAVIOLockClass.DeCode. Any other result is returned as read and queried again on the next
    ''' call.
    ''' </summary>
    Private Sub GetSys_qdkReCord(ByVal qdid As Integer, ByRef ds As DataSet)

        If jmqdkCol.Contains(CStr(qdid)) Then
            ds = CType(jmqdkCol(CStr(qdid)), DataSet)
            Exit Sub
        End If

        ' Reset before the query, so the Nothing check below ends the method when no DataSet comes
        ' back.
        ds = Nothing

        Dim sqlstr As String = Nothing
        sqlstr = "select * from sys_qdk where qd_id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdid)

        g_db.QueryInterfacePara(sqlstr, ds, "")
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 1 Then

            Dim islock As Integer
            islock = CType(ds.Tables(0).Rows(0).Item("islock"), Integer)
            If islock = 1 Then

                If WELSAVIOLockClass.MyCheck = False Then Exit Sub

                ' Exceptions are discarded, so ds is returned in whatever state it reached and is
                ' not added to the cache.
                Try
                    Dim qdno As String = CType(ds.Tables(0).Rows(0).Item("qd_no"), String)
                    Dim qdna As String = CType(ds.Tables(0).Rows(0).Item("qd_na"), String)
                    Dim dqdno As String = ""
                    Dim dqdna As String = ""
                    WELSAVIOLockClass.DeCode(qdno, dqdno)
                    WELSAVIOLockClass.DeCode(qdna, dqdna)

                    ds.Tables(0).Rows(0).Item("qd_no") = dqdno
                    ds.Tables(0).Rows(0).Item("qd_na") = dqdna
                    jmqdkCol.Add(ds, CStr(qdid))
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the distinct non-null tz_na values for fx_no qdno into na. The array grows one slot
    ''' per value: ReDim Preserve na(na.Length) turns a length of 2 into 3. na stays Nothing when
    ''' nothing qualifies.
    ''' </summary>
    Private Sub GetXmtzna(ByVal qdno As String, ByRef na() As String)
        na = Nothing
        Dim ds As DataSet = Nothing

        Dim sqlstr As String = Nothing
        sqlstr = "select  distinct tz_na from sys_qd_xmtz where fx_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)

        g_db.QueryInterfacePara(sqlstr, ds, "")
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1

            If Convert.IsDBNull(ds.Tables(0).Rows(i)("tz_na")) Then Continue For
            If na Is Nothing Then
                ReDim na(0)
            Else
                ReDim Preserve na(na.Length)
            End If
            na(na.Length - 1) = CStr(ds.Tables(0).Rows(i).Item("tz_na"))
        Next
    End Sub
    ''' <summary>
    ''' Looks up qd_id in pub_qdk from the qd_no, gets the matching sys_qdk row through
    ''' GetSys_qdkReCord, and then reads sys_qd_xmtz using that record's qd_no and tzna. As a
    ''' result, a cached islock row contributes the qd_no that DeCode produced.
    ''' </summary>
    Private Sub GetSys_qd_xmtzReCord(ByVal qdno As String, ByVal tzna As String, ByRef ds As DataSet)
        ds = Nothing
        Dim id As Integer
        Dim ds1 As DataSet = Nothing
        Dim sql As String = "select qd_id from pub_qdk where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sql, ds1, "查询公共清单库出错！") = False Then Exit Sub
        If ds1.Tables(0).Rows.Count = 0 Then Exit Sub

        id = CInt(ds1.Tables(0).Rows(0).Item(0))
        ' Cleared so the helper below fills ds1 afresh instead of reusing the pub_qdk result.
        ds1 = Nothing
        Call GetSys_qdkReCord(id, ds1)
        Dim qddmval As String
        If ds1 IsNot Nothing Then
            If ds1.Tables(0).Rows.Count = 0 Then Exit Sub
            qddmval = CStr(ds1.Tables(0).Rows(0).Item("qd_no"))

            Dim sqlstr As String = Nothing
            sqlstr = "select * from sys_qd_xmtz where fx_no=? and tz_na=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qddmval)
            g_db.SqlParameters.Add(tzna)
            g_db.QueryInterfacePara(sqlstr, ds, "")

        End If

    End Sub

    ''' <summary>
    ''' Same cached lookup as GetSys_qdkReCord, applied to sys_dek by de_id. For islock rows, it
    ''' rewrites de_no and de_na and caches the result in jmdekCol.
    ''' </summary>
    Private Sub GetSys_dekReCord(ByVal deid As Integer, ByRef ds As DataSet)

        If jmdekCol.Contains(CStr(deid)) Then
            ds = CType(jmdekCol(CStr(deid)), DataSet)
            Exit Sub
        End If
        ds = Nothing

        Dim sqlstr As String = Nothing
        sqlstr = "select * from sys_dek where de_id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(deid)

        g_db.QueryInterfacePara(sqlstr, ds, "")
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 1 Then

            Dim islock As Integer
            islock = CType(ds.Tables(0).Rows(0).Item("islock"), Integer)
            If islock = 1 Then

                If WELSAVIOLockClass.MyCheck = False Then Exit Sub

                Try
                    Dim deno As String = CType(ds.Tables(0).Rows(0).Item("de_no"), String)
                    Dim dena As String = CType(ds.Tables(0).Rows(0).Item("de_na"), String)
                    Dim ddeno As String = ""
                    Dim ddena As String = ""
                    WELSAVIOLockClass.DeCode(deno, ddeno)
                    WELSAVIOLockClass.DeCode(dena, ddena)

                    ds.Tables(0).Rows(0).Item("de_no") = ddeno
                    ds.Tables(0).Rows(0).Item("de_na") = ddena
                    jmdekCol.Add(ds, CStr(deid))
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the qd_id of the first pub_qdk row with this qd_no, or 0 when the query fails or
    ''' finds no row.
    ''' </summary>
    Private Function GetSys_qdkid(ByVal pubqdno As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select qd_id from pub_qdk where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubqdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单库出错！") = False Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then Return 0

        Return CInt(ds.Tables(0).Rows(0).Item(0))

    End Function
    ''' <summary>
    ''' Next id for pub_fb is max(id)+1: ids 1, 2 and 7 give 8. An empty table makes max return
    ''' NULL, so the result is 1. The query result itself is not checked before the row is read.
    ''' </summary>
    Private Function GetPub_fbNextid() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select max(id) from pub_fb "

        g_db.SqlParameters.Clear()

        g_db.QueryInterfacePara(sqlstr, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then Return 1

        Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1

    End Function

End Class
