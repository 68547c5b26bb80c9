' Adds keyword lookup of quota entries, cut-and-paste reordering of list items, cleanup of
' unreferenced list and quota rows, a feature display toggle and a sign window to the ListEidt
' form. Every database step goes through g_db: its shared SqlParameters list is cleared and
' refilled in the order of the ? placeholders before each QueryInterfacePara or ExecSQLPara call.
' Paste is a two-step protocol: BtnCut_Click only remembers a qd_no and sets isCut, and
' BtnPaste_Click later moves that pub_qdk row. It renumbers orderid in the source and target
' groups with the UPdatePub_qdkOrderi* helpers before it writes the row's new pid and orderid.
' Option Strict Off lets DataRow cells be assigned to String and Integer variables without
' explicit casts.
Option Strict Off
Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every key release, so the match list is rebuilt from the database after each
    ''' keystroke.
    ''' </summary>
    Private Sub ComboSelKey_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboSelKey.KeyUp
        Dim dssele As DataSet
        Dim strS As String
        Dim strsql As String
        Dim j As Integer
        Dim dekname As String
        Dim dekno As String
        Dim dekunt As String
        Dim pid As Integer


        ' The list box is emptied before any check, so empty or whitespace-only text leaves it
        ' empty. pyczdekCol is cleared only further down, once the query returns rows, so after a
        ' failed or empty search it still holds the previous entries.
        ListBoxSelDEK.Items.Clear()

        ' In VB, comparing a string with Nothing treats Nothing as an empty string, so an empty
        ' combo text takes the Else branch and exits.
        If ComboSelKey.Text <> Nothing Then
            If Trim(ComboSelKey.Text).Length = 0 Then
                Exit Sub
            Else
                ' Wrapping the text in % on both sides makes LIKE match it anywhere in de_sx;
                ' typing "ab" searches for "%ab%".
                strS = "%" & ComboSelKey.Text & "%"
                strsql = "SELECT de_no,de_na,de_dw,de_id,islock FROM sys_dek WHERE de_sx LIKE ?"
                '将sys_dek表的记录附加到壳数据集
                dssele = New DataSet
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(strS, Nothing)
                If Not g_db.QueryInterfacePara(strsql, dssele, "") Then Exit Sub
                If Not dssele Is Nothing Then '记录集不为空
                    If dssele.Tables(0).Rows.Count = 0 Then
                        Exit Sub
                    End If
                    ListBoxSelDEK.BeginUpdate()
                    pyczdekCol.Clear()
                    For j = 0 To dssele.Tables(0).Rows.Count - 1
                        dekno = dssele.Tables(0).Rows(j).Item("de_no")
                        dekname = dssele.Tables(0).Rows(j).Item("de_na")
                        dekunt = dssele.Tables(0).Rows(j).Item("de_dw")
                        pid = dssele.Tables(0).Rows(j).Item("de_id")
                        ' For a row with islock = 1, the number and name shown come from the
                        ' record that GetSys_dekReCord returns for its de_id, while the unit still
                        ' comes from the search row. If no record comes back, the row is skipped,
                        ' so it adds neither a list item nor a pyczdekCol entry.
                        If CInt(dssele.Tables(0).Rows(j).Item("islock")) = 1 Then
                            Dim dsdek As DataSet = Nothing
                            GetSys_dekReCord(pid, dsdek)
                            If dsdek Is Nothing Then
                                Continue For
                            End If
                            dekno = dsdek.Tables(0).Rows(0).Item("de_no")
                            dekname = dsdek.Tables(0).Rows(0).Item("de_na")
                        End If

                        ListBoxSelDEK.Items.Add(dekno & " " & dekname & " " & dekunt)
                        ' Pairs the row's de_id with the index of the item just added, so
                        ' pyczdekCol stays aligned with list positions even when locked rows are
                        ' skipped.
                        pyczdekCol.Add(pid, ListBoxSelDEK.Items.Count - 1)
                    Next j
                    ListBoxSelDEK.EndUpdate()
                End If
            End If
        Else
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Only records which list item is cut. Nothing changes in the database until BtnPaste_Click
    ''' runs while isCut is True.
    ''' </summary>
    Private Sub BtnCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCut.Click
        Dim CurrentRowIndex As Integer
        If grdQD.CurrentCell Is Nothing Then
            Exit Sub
        End If
        CurrentRowIndex = grdQD.CurrentRow.Index
        ' Cell 2 of grdQD holds the qd_no; BtnPaste_Click uses it as the key of the pub_qdk row to
        ' move.
        Me.cutQdNo = grdQD.CurrentRow.Cells(2).Value
        isCut = True
    End Sub

    Private Sub BtnPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaste.Click
        Dim dssele As DataSet = Nothing
        Dim strsql As String
        Dim CurrentRowIndex As Integer

        ' If any guard below exits early, isCut stays True, so the same cut item can be pasted
        ' again later.
        If Me.isCut Then
            If Me.grdZDY.CurrentRow Is Nothing Then
                Exit Sub
            End If
            strsql = "select * from pub_qdk where qd_no=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Me.cutQdNo, Nothing)
            If Not g_db.QueryInterfacePara(strsql, dssele, "查询公共清单库出错！") Then Exit Sub
            If Not dssele Is Nothing Then '记录集不为空
                If dssele.Tables(0).Rows.Count = 0 Then
                    Exit Sub
                End If
                ' Paste goes ahead only when the cut row's is_cs equals the current GetIscs()
                ' mode; otherwise it exits without a message.
                If GetIscs() <> CInt(dssele.Tables(0).Rows(0).Item("is_cs")) Then Exit Sub
                If Me.grdQD.CurrentRow Is Nothing Then
                    ' With no current row in grdQD, the item becomes orderid 1 under the pid of
                    ' the selected grdZDY row. The source group is not renumbered on this path.
                    CurrentRowIndex = 0
                    If Not UpdatePub_qdk(Me.grdZDY.CurrentRow.Cells(0).Value, 1, Me.cutQdNo) Then Exit Sub
                    Updatepub_cpt_qdde_formula(Me.cutQdNo, Me.grdZDY.CurrentRow.Cells(0).Value)
                Else
                    ' grdZDY cell 0 is the target pid and grdQD cell 0 is the target orderid. A
                    ' different pid means a move to another group: close the gap at the old
                    ' orderid in the old group, open a gap at the target orderid in the new group,
                    ' then write the row.
                    If CInt(Me.grdZDY.CurrentRow.Cells(0).Value) <> CInt(dssele.Tables(0).Rows(0).Item("pid")) Then
                        CurrentRowIndex = Me.grdQD.CurrentRow.Index
                        UPdatePub_qdkOrderiDel(dssele.Tables(0).Rows(0).Item("pid"), dssele.Tables(0).Rows(0).Item("is_cs"), dssele.Tables(0).Rows(0).Item("orderid"))
                        UPdatePub_qdkOrderiadd(Me.grdZDY.CurrentRow.Cells(0).Value, dssele.Tables(0).Rows(0).Item("is_cs"), Me.grdQD.CurrentRow.Cells(0).Value)

                        If Not UpdatePub_qdk(Me.grdZDY.CurrentRow.Cells(0).Value, Me.grdQD.CurrentRow.Cells(0).Value, Me.cutQdNo) Then Exit Sub
                        Updatepub_cpt_qdde_formula(Me.cutQdNo, Me.grdZDY.CurrentRow.Cells(0).Value)
                    Else
                        ' Moving up within one group, e.g. A1 B2 C3 D4 E5 with D pasted onto B.
                        ' The add step shifts orderid >= 2 to give A1 B3 C4 D5 E6. The delete
                        ' step, with old orderid 4, lowers rows above 4 to give D4 E5. Writing D
                        ' as 2 yields A1 D2 B3 C4 E5. The add must run first so the delete step
                        ' finds the moved row above its old orderid.
                        If CInt(dssele.Tables(0).Rows(0).Item("orderid")) > CInt(Me.grdQD.CurrentRow.Cells(0).Value) Then
                            UPdatePub_qdkOrderiadd(Me.grdZDY.CurrentRow.Cells(0).Value, dssele.Tables(0).Rows(0).Item("is_cs"), Me.grdQD.CurrentRow.Cells(0).Value)
                            UPdatePub_qdkOrderiDel(dssele.Tables(0).Rows(0).Item("pid"), dssele.Tables(0).Rows(0).Item("is_cs"), dssele.Tables(0).Rows(0).Item("orderid"))
                            If Not UpdatePub_qdk(Me.grdZDY.CurrentRow.Cells(0).Value, Me.grdQD.CurrentRow.Cells(0).Value, Me.cutQdNo) Then Exit Sub
                        ElseIf CInt(dssele.Tables(0).Rows(0).Item("orderid")) < CInt(Me.grdQD.CurrentRow.Cells(0).Value) Then
                            UPdatePub_qdkOrderiDel(dssele.Tables(0).Rows(0).Item("pid"), dssele.Tables(0).Rows(0).Item("is_cs"), dssele.Tables(0).Rows(0).Item("orderid"))
                            UPdatePub_qdkOrderiadd1(Me.grdZDY.CurrentRow.Cells(0).Value, dssele.Tables(0).Rows(0).Item("is_cs"), Me.grdQD.CurrentRow.Cells(0).Value)
                            If Not UpdatePub_qdk(Me.grdZDY.CurrentRow.Cells(0).Value, CInt(Me.grdQD.CurrentRow.Cells(0).Value) - 1, Me.cutQdNo) Then Exit Sub
                        End If
                    End If
                End If
                ' An item pasted onto its own row in the same category matches neither branch and
                ' keeps its position.
                Me.isCut = False
                Me.LoadPub_qdk()
                ' CurrentRowIndex keeps its default 0 in the same-group branches, so the first row
                ' is selected after those pastes. LoadPub_qdk must run first so the rows exist.
                Me.grdQD.CurrentCell = Me.grdQD.Rows(CurrentRowIndex).Cells(2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the gap left by a removed item: every row in the pid/is_cs group with orderid greater
    ''' than the given one moves down by 1. Rows are read once and then updated one at a time by
    ''' qd_no.
    ''' </summary>
    Private Sub UPdatePub_qdkOrderiDel(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        Dim dssele As DataSet = Nothing
        Dim strsql As String
        Dim i As Integer
        strsql = "select orderid ,qd_no from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing)
        g_db.SqlParameters.Add(iscs, Nothing)
        If Not g_db.QueryInterfacePara(strsql, dssele, "查询公共清单库出错！") Then Exit Sub
        If Not dssele Is Nothing Then '记录集不为空
            strsql = "update pub_qdk set orderid=? where pid=? and is_cs=? and  qd_no=?"
            For i = 0 To dssele.Tables(0).Rows.Count - 1
                ' Item(0) is the orderid column, the first one selected. Equal or lower orderids
                ' are left alone.
                If CInt(dssele.Tables(0).Rows(i).Item(0)) > orderid Then
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CInt(dssele.Tables(0).Rows(i).Item("orderid")) - 1, Nothing)
                    g_db.SqlParameters.Add(pid, Nothing)
                    g_db.SqlParameters.Add(iscs, Nothing)
                    g_db.SqlParameters.Add(CStr(dssele.Tables(0).Rows(i).Item("qd_no")), Nothing)
                    g_db.ExecSQLPara(strsql, True, "更新公共清单库Orderid出错！")
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Opens a gap at orderid: every row in the group with orderid greater than or equal to it
    ''' moves up by 1, leaving that position free for the moved row.
    ''' </summary>
    Private Sub UPdatePub_qdkOrderiadd(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        Dim dssele As DataSet = Nothing
        Dim strsql As String
        Dim i As Integer
        strsql = "select orderid ,qd_no from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing)
        g_db.SqlParameters.Add(iscs, Nothing)
        If Not g_db.QueryInterfacePara(strsql, dssele, "查询公共清单库出错！") Then Exit Sub
        If Not dssele Is Nothing Then '记录集不为空
            If dssele.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            strsql = "update pub_qdk set orderid=? where pid=? and is_cs=? and  qd_no=?"
            For i = 0 To dssele.Tables(0).Rows.Count - 1
                If CInt(dssele.Tables(0).Rows(i).Item(0)) >= orderid Then
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CInt(dssele.Tables(0).Rows(i).Item("orderid")) + 1, Nothing)
                    g_db.SqlParameters.Add(pid, Nothing)
                    g_db.SqlParameters.Add(iscs, Nothing)
                    g_db.SqlParameters.Add(CStr(dssele.Tables(0).Rows(i).Item("qd_no")), Nothing)
                    g_db.ExecSQLPara(strsql, True, "更新公共清单库Orderid出错！")
                End If
            Next i
            dssele.Dispose()
            dssele = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Same gap-closing as UPdatePub_qdkOrderiDel, but for pub_dek rows grouped by fx_no and keyed
    ''' by de_no.
    ''' </summary>
    Private Sub UPdatePub_dekOrderiDel(ByVal fx_no As String, ByVal orderid As Integer)
        Dim dssele As DataSet = Nothing
        Dim strsql As String
        Dim i As Integer
        strsql = "select orderid ,de_no from pub_dek where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fx_no, Nothing)
        If Not g_db.QueryInterfacePara(strsql, dssele, "查询公共清单库出错！") Then Exit Sub
        If Not dssele Is Nothing Then '记录集不为空
            strsql = "update pub_dek set orderid=? where fx_no=? and  de_no=?"
            For i = 0 To dssele.Tables(0).Rows.Count - 1
                If CInt(dssele.Tables(0).Rows(i).Item(0)) > orderid Then
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CInt(dssele.Tables(0).Rows(i).Item("orderid")) - 1, Nothing)
                    g_db.SqlParameters.Add(fx_no, Nothing)
                    g_db.SqlParameters.Add(CStr(dssele.Tables(0).Rows(i).Item("de_no")), Nothing)
                    g_db.ExecSQLPara(strsql, True, "更新公共清单库Orderid出错！")
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Same gap-opening as UPdatePub_qdkOrderiadd, but for pub_dek rows grouped by fx_no and keyed
    ''' by de_no.
    ''' </summary>
    Private Sub UPdatePub_dekOrderiadd(ByVal fx_no As String, ByVal orderid As Integer)
        Dim dssele As DataSet = Nothing
        Dim strsql As String
        Dim i As Integer
        strsql = "select orderid ,de_no from pub_dek where fx_no=?  order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fx_no, Nothing)
        If Not g_db.QueryInterfacePara(strsql, dssele, "查询公共清单库出错！") Then Exit Sub
        If Not dssele Is Nothing Then '记录集不为空
            If dssele.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            strsql = "update pub_dek set orderid=? where fx_no=? and  de_no=?"
            For i = 0 To dssele.Tables(0).Rows.Count - 1
                If CInt(dssele.Tables(0).Rows(i).Item(0)) >= orderid Then
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CInt(dssele.Tables(0).Rows(i).Item("orderid")) + 1, Nothing)
                    g_db.SqlParameters.Add(fx_no, Nothing)
                    g_db.SqlParameters.Add(CStr(dssele.Tables(0).Rows(i).Item("de_no")), Nothing)
                    g_db.ExecSQLPara(strsql, True, "更新公共清单库Orderid出错！")
                End If
            Next i
            dssele.Dispose()
            dssele = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Like UPdatePub_qdkOrderiadd, but it shifts rows from orderid - 1 upward. It is used for
    ''' downward moves, where the earlier delete step has already lowered the target row by 1.
    ''' </summary>
    Private Sub UPdatePub_qdkOrderiadd1(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        Dim dssele As DataSet = Nothing
        Dim strsql As String
        Dim i As Integer
        strsql = "select orderid ,qd_no from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing)
        g_db.SqlParameters.Add(iscs, Nothing)
        If Not g_db.QueryInterfacePara(strsql, dssele, "查询公共清单库出错！") Then Exit Sub
        If Not dssele Is Nothing Then '记录集不为空
            If dssele.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            strsql = "update pub_qdk set orderid=? where pid=? and is_cs=? and  qd_no=?"
            For i = 0 To dssele.Tables(0).Rows.Count - 1
                If CInt(dssele.Tables(0).Rows(i).Item(0)) >= orderid - 1 Then
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CInt(dssele.Tables(0).Rows(i).Item("orderid")) + 1, Nothing)
                    g_db.SqlParameters.Add(pid, Nothing)
                    g_db.SqlParameters.Add(iscs, Nothing)
                    g_db.SqlParameters.Add(CStr(dssele.Tables(0).Rows(i).Item("qd_no")), Nothing)
                    g_db.ExecSQLPara(strsql, True, "更新公共清单库Orderid出错！")
                End If
            Next i
            dssele.Dispose()
            dssele = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sets the parent pid and orderid of the row with this qd_no. It returns False when
    ''' ExecSQLPara reports failure, which stops the paste before isCut is reset.
    ''' </summary>
    Private Function UpdatePub_qdk(ByVal pid As Integer, ByVal orderid As Integer, ByVal qd_no As String) As Boolean
        Dim strsql As String

        strsql = "update pub_qdk set pid=? , orderid=?  where qd_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing)
        g_db.SqlParameters.Add(orderid, Nothing)
        g_db.SqlParameters.Add(qd_no, Nothing)
        If Not g_db.ExecSQLPara(strsql, True, "更新公共清单库Orderid出错！") Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Moves one pub_dek row, found by de_no and its old fx_no in oldqd, under a new fx_no with a
    ''' new orderid. The new fx_no is passed in the parameter named pid.
    ''' </summary>
    Private Function UpdatePub_dek(ByVal pid As String, ByVal de_no As String, ByVal orderid As Integer, ByVal oldqd As String) As Boolean
        Dim strsql As String

        strsql = "update pub_dek set fx_no=?,orderid=? where de_no=? and fx_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing)
        g_db.SqlParameters.Add(orderid, Nothing)
        g_db.SqlParameters.Add(de_no, Nothing)
        g_db.SqlParameters.Add(oldqd, Nothing)
        If Not g_db.ExecSQLPara(strsql, True, "更新公共定额库出错！") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Brings the pid in pub_cpt_qdde_formula in line with a moved list item, for rows whose qd_no
    ''' matches or whose parent_id points at the item.
    ''' </summary>
    Private Sub Updatepub_cpt_qdde_formula(ByVal qd_no As String, ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim strsql As String
        ' When GetIscs() is 0, parent_id is matched against the id of the item's own formula row.
        ' If no such row exists, nothing is updated. In the other mode, parent_id is matched
        ' against the qd_no itself.
        If GetIscs() = 0 Then
            strsql = "select id from pub_cpt_qdde_formula where qd_no=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qd_no, Nothing)
            If Not g_db.QueryInterfacePara(strsql, ds, "查询公共清单库出错！") Then Exit Sub
            If Not ds Is Nothing Then '记录集不为空
                If ds.Tables(0).Rows.Count = 0 Then
                    Exit Sub
                End If
                strsql = "update pub_cpt_qdde_formula  set pid=? where qd_no=? or parent_id=? "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(pid, Nothing)
                g_db.SqlParameters.Add(qd_no, Nothing)
                g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("id"), Nothing)
                g_db.ExecSQLPara(strsql, True, "手工计算式表出错")
                ds.Dispose()
                ds = Nothing
            End If
        Else
            strsql = "update pub_cpt_qdde_formula  set pid=? where qd_no=? or parent_id=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid, Nothing)
            g_db.SqlParameters.Add(qd_no, Nothing)
            g_db.SqlParameters.Add(qd_no, Nothing)
            g_db.ExecSQLPara(strsql, True, "手工计算式表出错")

        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckTz.CheckedChanged
        Dim strsql As String

        ' Does nothing while grdxmtz has fewer than three columns.
        If Me.grdxmtz.ColumnCount < 3 Then
            Exit Sub
        End If

        If Me.CheckTz.Checked Then
            ' islock is set through the class name, so it is a shared value seen by every ListEidt
            ' instance.
            ListEidt.islook = 1
        Else
            ListEidt.islook = 0
        End If

        ' The statement has no filter, so the chosen islook value is written to every row of
        ' sys_qd_xmtz2.
        strsql = "update sys_qd_xmtz2 set islook=?  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ListEidt.islook, Nothing)
        If Not g_db.ExecSQLPara(strsql, True, "更新特征出错") Then Exit Sub


    End Sub

    Private Sub BtnSign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSign.Click
        ' The new SignFrom is kept in the sign field and given this form both as Owner and through
        ' its list member. Show opens it without blocking this form.
        sign = New SignFrom
        sign.Owner = Me
        sign.list = Me
        sign.Show()
    End Sub

    ''' <summary>
    ''' Fills the WGridTzrn combo with the tz_nr values stored for the current grdxmtz row, looked
    ''' up by its cells 0 and 3.
    ''' </summary>
    Private Sub SetItemsVal(ByVal row As Integer, ByVal col As Integer)
        If Me.grdxmtz.CurrentRow Is Nothing Then Exit Sub
        Dim ds As DataSet
        Dim strqdname As String
        strqdname = Me.grdxmtz.CurrentRow.Cells(0).Value
        ds = Nothing
        GetSys_qd_xmtzReCord(strqdname, Me.grdxmtz.CurrentRow.Cells(3).Value, ds)
        If Not ds Is Nothing Then
            If ds.Tables Is Nothing Then
                Exit Sub
            End If
            If ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            ' A single row whose tz_nr is null adds nothing to the combo, not even the blank
            ' entry.
            If ds.Tables(0).Rows.Count = 1 And Convert.IsDBNull(ds.Tables(0).Rows(0).Item("tz_nr")) Then
                Exit Sub
            End If
            ' A blank entry goes first, followed by each non-null tz_nr value.
            CType(WGridTzrn, ComboBox).Items.Add("")
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If Not Convert.IsDBNull(ds.Tables(0).Rows(i).Item("tz_nr")) Then
                    CType(WGridTzrn, ComboBox).Items.Add(CStr(ds.Tables(0).Rows(i).Item("tz_nr")))
                End If
            Next

        End If
    End Sub

    Private Sub CheckVal(ByVal row As Integer, ByVal col As Integer, ByVal strVal As String, ByRef cancel As Boolean)
        ' Writes the edited value together with cells 3, 0 and 1 of the current grdxmtz row
        ' through Updatesys_qd_xmtz2.
        Updatesys_qd_xmtz2(strVal, Me.grdxmtz.CurrentRow.Cells(3).Value, Me.grdxmtz.CurrentRow.Cells(0).Value, Me.grdxmtz.CurrentRow.Cells(1).Value)
    End Sub

    Private Sub grdDE_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles grdDE.EditingControlShowing
        ' CellEdit always holds the editor of whichever of the three grids last entered edit mode.
        ' The cast expects a text-box editor.
        CellEdit = CType(e.Control, DataGridViewTextBoxEditingControl)
    End Sub
    Private Sub grdxmtz_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles grdxmtz.EditingControlShowing
        CellEdit = CType(e.Control, DataGridViewTextBoxEditingControl)
    End Sub

    Private Sub grdQD_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles grdQD.EditingControlShowing
        CellEdit = CType(e.Control, DataGridViewTextBoxEditingControl)
    End Sub
    ''' <summary>
    ''' Removes list items and quota rows that neither pub_cpt_item_detail nor pub_cpt_formula
    ''' references. CalcModeFlag decides which rows qualify.
    ''' </summary>
    Private Sub BtnDelQdDe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnDelQdDe.Click
        Dim dsqd As DataSet
        Dim dsdek As DataSet
        Dim row As DataRow
        Dim strsql As String
        If Me.CalcModeFlag = 0 Then
            ' In mode 0, an is_cs = 0 list item qualifies when neither detail table has a row with
            ' its qd_no and the list property value.
            strsql = "select * from pub_qdk a where a.is_cs=0 and  not exists" _
            & " (select* from pub_cpt_item_detail b where a.qd_no=b.qd_no and b.property='清单')" _
            & " and not exists(select * from pub_cpt_formula c where a.qd_no=c.qd_no and c.property='清单') order by a.pid,a.orderid "
            dsqd = Nothing
            g_db.SqlParameters.Clear()
            If Not g_db.QueryInterfacePara(strsql, dsqd, "查询清单定额出错") Then Exit Sub
            If Not dsqd Is Nothing Then
                If dsqd.Tables(0).Rows.Count <> 0 Then

                    For Each row In dsqd.Tables(0).Rows
                        ' For each such item, its quota rows, its own pub_qdk row and its feature
                        ' rows are deleted in that order. Each delete goes through ExecSQLPara
                        ' separately.
                        strsql = "delete from pub_dek where fx_no=? "
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(row.Item("qd_no"))
                        g_db.ExecSQLPara(strsql, True, "删除定额表出错")

                        strsql = "delete from pub_qdk where qd_no=?"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(row.Item("qd_no"))
                        g_db.ExecSQLPara(strsql, True, "删除清单表出错")

                        strsql = "delete from sys_qd_xmtz2 where fx_no=?"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(row.Item("qd_no"))
                        g_db.ExecSQLPara(strsql, True, "删除特征表出错")
                    Next
                End If
            End If
            ' Second pass in mode 0: quota rows under is_cs = 1 items qualify when neither detail
            ' table references that de_no and fx_no pair with the measure property value. Only
            ' those quota rows are deleted; the list items stay.
            strsql = "select * from pub_dek a ,pub_qdk c where a.fx_no = c.qd_no And c.is_cs = 1 And Not exists" _
          & " (select * from pub_cpt_item_detail b where b.property='措施' and b.qd_no=a.de_no and b.parent_id=a.fx_no)" _
          & " and not exists (select * from pub_cpt_formula c where c.property='措施' and c.qd_no=a.de_no and c.parent_qd_no=a.fx_no) "
            g_db.SqlParameters.Clear()
            If Not g_db.QueryInterfacePara(strsql, dsqd, "查询清单定额出错") Then Exit Sub
            If Not dsqd Is Nothing Then
                If dsqd.Tables(0).Rows.Count <> 0 Then

                    For Each row In dsqd.Tables(0).Rows
                        strsql = "delete from pub_dek where fx_no=? and de_no=? "
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(row.Item("fx_no"))
                        g_db.SqlParameters.Add(row.Item("de_no"))
                        g_db.ExecSQLPara(strsql, True, "删除定额表出错")

                    Next
                End If
            End If

        Else
            dsdek = Nothing
            ' In other modes, every quota row under any list item qualifies when neither detail
            ' table references its de_no and fx_no pair, whatever the property. No list items are
            ' deleted.
            strsql = "select * from pub_dek a ,pub_qdk c where(a.fx_no = c.qd_no ) And Not exists" _
          & " (select * from pub_cpt_item_detail b where b.qd_no=a.de_no and b.parent_id=a.fx_no)" _
          & " and not exists (select * from pub_cpt_formula c where c.qd_no=a.de_no and c.parent_qd_no=a.fx_no) "
            g_db.SqlParameters.Clear()
            If Not g_db.QueryInterfacePara(strsql, dsdek, "查询清单定额出错") Then Exit Sub
            If Not dsdek Is Nothing Then
                If dsdek.Tables(0).Rows.Count <> 0 Then

                    For Each row In dsdek.Tables(0).Rows
                        strsql = "delete from pub_dek where fx_no=? and de_no=? "
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(row.Item("fx_no"))
                        g_db.SqlParameters.Add(row.Item("de_no"))
                        g_db.ExecSQLPara(strsql, True, "删除定额表出错")

                    Next
                End If
            End If
        End If
        ' Runs only when no query failed earlier in the method, so both the grid reload and the
        ' confirmation message are skipped after a failed query.
        Me.LoadPub_qdk()

        MsgBox("完成清除不用清单与定额", MsgBoxStyle.Information)
    End Sub


End Class
