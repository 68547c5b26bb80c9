' Keeps custom bill entries in pub_qdk, their quota rows in pub_dek and their feature rows in
' sys_qd_xmtz2 in step with the component-detail and formula tables, which repeat their numbers,
' names and units. Grid event handlers read the edited cell, look up defaults and call the update
' helpers. Each helper clears the shared g_db.SqlParameters list and then adds values in the exact
' order of the "?" placeholders. Begin-edit and cell-enter save the old quota and list numbers in
' Predeno and Preqdno, and end-edit uses them as WHERE keys, so they must run first. Insert and
' copy write the new row at the current orderid plus one, reload the grids and select the row
' below the old current one.
Imports CadLib.PublicClass
Imports System.Data.Common
Imports SqlDB.DbHelperSQL
Imports ComponentLib

Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Renames a list entry and changes its unit, matched by its number. A Nothing name or unit is
    ''' stored as an empty string, so the query never gets a null parameter.
    ''' </summary>
    Private Sub UpdatePub_qdk(ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim sSQL As String = "update pub_qdk set qd_na=? ,dw=? where qd_no=?"
        g_db.SqlParameters.Clear()
        If qdna Is Nothing Then
            qdna = ""
        End If
        g_db.SqlParameters.Add(qdna)
        If dw Is Nothing Then
            dw = ""
        End If
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Renumbers a list in the component-detail table. Rows whose property is "定额" are quota rows,
    ''' so they keep their own number. Every other row stored under the old number gets the new
    ''' number, name and unit, one row at a time by id. Children then move by rewriting parent_id
    ''' from the old list number to the new one. If no row carries the old qd_no, the sub exits
    ''' before that step, so the parent_id update runs only when at least one row matched.
    ''' </summary>
    Private Sub Updatepub_cpt_item_detail(ByVal Newqdno As String, ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim DS As DataSet = Nothing
        Dim i As Integer
        Dim sSQL As String = "select id,property from pub_cpt_item_detail where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If Not g_db.QueryInterfacePara(sSQL, DS, "查询构件实例项目表不成功！") Then
            Exit Sub
        End If

        If DS.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For i = 0 To DS.Tables(0).Rows.Count - 1
            If CStr(DS.Tables(0).Rows(i)("property")) = "定额" Then
                Continue For
            End If
            sSQL = "update pub_cpt_item_detail set qd_no=? ,qd_name=? ,qd_dw=? where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Newqdno)
            g_db.SqlParameters.Add(qdna)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add(DS.Tables(0).Rows(i)("id"))
            g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text)
        Next
        sSQL = "update pub_cpt_item_detail set parent_id =? where parent_id=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newqdno)
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text)
        DS.Dispose()
        DS = Nothing
    End Sub

    ''' <summary>
    ''' Same selection as the four-argument overload, but only the name and unit change: qd_no
    ''' stays, and parent_id links are not touched because the number does not change.
    ''' </summary>
    Private Sub Updatepub_cpt_item_detail(ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim DS As DataSet = Nothing
        Dim i As Integer
        Dim sSQL As String = "select id,property from pub_cpt_item_detail where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If Not g_db.QueryInterfacePara(sSQL, DS, "查询构件实例项目表不成功！") Then
            Exit Sub
        End If

        If DS.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For i = 0 To DS.Tables(0).Rows.Count - 1
            If CStr(DS.Tables(0).Rows(i)("property")) = "定额" Then
                Continue For
            End If
            sSQL = "update pub_cpt_item_detail set qd_name=? ,qd_dw=? where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdna)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add(DS.Tables(0).Rows(i)("id"))
            g_db.ExecSQLPara(sSQL, True, "更新清单项目表随清单出错！", CommandType.Text)
        Next
        DS.Dispose()
        DS = Nothing
    End Sub
    ''' <summary>
    ''' Renumbers a list in the formula table in two phases. In the first, non-quota rows whose
    ''' qd_no is the old number get the new number, name and unit. In the second, rows whose
    ''' parent_qd_no is the old number get the new one. Unlike the detail-table version, an empty
    ''' first result does not skip the second phase. Only a failed query, or no child rows, ends the
    ''' sub early.
    ''' </summary>
    Private Sub Updatepub_cpt_qdde_formula(ByVal Newqdno As String, ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim DS, DS2 As DataSet
        Dim i As Integer
        DS = Nothing
        Dim sSQL As String = "select id,property from pub_cpt_formula where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If Not g_db.QueryInterfacePara(sSQL, DS, "查询手工计算式表不成功！") Then
            Exit Sub
        End If
        If DS.Tables(0).Rows.Count = 0 Then
        Else
            For i = 0 To DS.Tables(0).Rows.Count - 1
                If CStr(DS.Tables(0).Rows(i)("property")) = "定额" Then
                    Continue For
                End If
                sSQL = "update pub_cpt_formula set qd_no=? ,qd_name=? ,qd_dw=? where id=?"

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Newqdno)
                g_db.SqlParameters.Add(qdna)
                g_db.SqlParameters.Add(dw)
                g_db.SqlParameters.Add(DS.Tables(0).Rows(i)("id"))
                g_db.ExecSQLPara(sSQL, True, "更新手工计算式表出错！", CommandType.Text)
            Next
        End If

        DS2 = Nothing
        sSQL = "select id from pub_cpt_formula where parent_qd_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If Not g_db.QueryInterfacePara(sSQL, DS2, "查询手工计算式表不成功！") Then
            Exit Sub
        End If
        If DS2.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For i = 0 To DS2.Tables(0).Rows.Count - 1
            sSQL = "update pub_cpt_formula set  parent_qd_no=? where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Newqdno)
            g_db.SqlParameters.Add(DS2.Tables(0).Rows(i)("id"))
            g_db.ExecSQLPara(sSQL, True, "更新手计算式表出错！", CommandType.Text)
        Next
        DS2.Dispose()
        DS2 = Nothing
        DS.Dispose()
        DS = Nothing
    End Sub
    ''' <summary>
    ''' Name-and-unit-only form of the formula update. The number and the parent_qd_no links are
    ''' left as they are.
    ''' </summary>
    Private Sub Updatepub_cpt_qdde_formula(ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim DS As DataSet
        Dim i As Integer
        DS = Nothing
        Dim sSQL As String = "select id,property from pub_cpt_formula where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If Not g_db.QueryInterfacePara(sSQL, DS, "查询手工计算式表不成功！") Then
            Exit Sub
        End If
        If DS.Tables(0).Rows.Count <> 0 Then
            For i = 0 To DS.Tables(0).Rows.Count - 1
                If CStr(DS.Tables(0).Rows(i)("property")) = "定额" Then
                    Continue For
                End If
                sSQL = "update pub_cpt_formula set qd_name=? ,qd_dw=? where id=?"

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(qdna)
                g_db.SqlParameters.Add(dw)
                g_db.SqlParameters.Add(DS.Tables(0).Rows(i)("id"))
                g_db.ExecSQLPara(sSQL, True, "更新手工计算式表出错！", CommandType.Text)
            Next
        End If
        DS.Dispose()
        DS = Nothing
    End Sub
    ''' <summary>
    ''' Moves every quota row from the old list number to the new one. It sets no other column.
    ''' </summary>
    Private Sub UpdateRePub_dek(ByVal Newfxno As String, ByVal fxno As String)
        Dim sSQL As String = "update pub_dek set fx_no=? where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newfxno)
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Moves every feature row from the old list number to the new one, so features follow a
    ''' renumbered list.
    ''' </summary>
    Private Sub UpdateReSys_qd_xmtz2(ByVal Newfxno As String, ByVal fxno As String)
        Dim sSQL As String = "update sys_qd_xmtz2 set fx_no=? where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newfxno)
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Saves the quota number (column 2 of grdDE) and the owning list number (column 2 of grdQD)
    ''' before the edit starts. CellEndEdit needs these old values to find the stored rows after the
    ''' cell has changed.
    ''' </summary>
    Private Sub grdDE_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdDE.CellBeginEdit
        Predeno = grdDE.CurrentRow.Cells(2).Value
        Preqdno = grdQD.CurrentRow.Cells(2).Value
    End Sub

    ''' <summary>
    ''' Refreshes the same snapshot on every cell entry, so Predeno and Preqdno match the row being
    ''' edited even when begin-edit does not fire first.
    ''' </summary>
    Private Sub grdDE_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDE.CellEnter
        Predeno = grdDE.CurrentRow.Cells(2).Value
        Preqdno = grdQD.CurrentRow.Cells(2).Value
    End Sub

    ''' <summary>
    ''' An empty quota number is refused, and the cell goes back to the value saved in Predeno.
    ''' Empty name and unit cells become "", so the assignments below never read Nothing.
    ''' </summary>
    Private Sub grdDE_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDE.CellEndEdit
        '定额编号变化了
        If grdDE.CurrentRow.Cells(2).Value Is Nothing OrElse CStr(grdDE.CurrentRow.Cells(2).Value) = "" Then
            MsgBox("定额编码不能为空")
            grdDE.CurrentRow.Cells(2).Value = Predeno
            Exit Sub
        End If
        If grdDE.CurrentRow.Cells(3).Value Is Nothing Then grdDE.CurrentRow.Cells(3).Value = ""
        If grdDE.CurrentRow.Cells(4).Value Is Nothing Then grdDE.CurrentRow.Cells(4).Value = ""
        Dim ColIndex As Integer
        Dim Prede_no As String
        Dim dedw As String
        Dim deid As String
        Dim de_no As String
        Dim dena As String

        ColIndex = grdDE.CurrentCell.ColumnIndex
        de_no = grdDE.CurrentRow.Cells(2).Value
        Prede_no = ""
        dedw = ""
        deid = ""
        dena = ""
        ' Column 2 renumbers the quota row, and columns 3 and 4 change only its name or unit. Any
        ' other column ends the handler with no database change.
        Select Case ColIndex
            Case 2 '定额编号的修改

                '定额编号的修改
                If de_no = Predeno Then Exit Sub
                ' If sys_dek has the number, its name, unit and id are used. If not, the values
                ' typed in the grid are kept, and the id is the fixed value 10000 (stored as the
                ' string "10000").
                If Not Getsys_dek(de_no, dena, dedw, deid) Then
                    dena = grdDE.CurrentRow.Cells(3).Value
                    deid = 10000
                    dedw = grdDE.CurrentRow.Cells(4).Value
                End If
                Dim strdeno As String
                ' CustomNextde_no returns a suffix for this number under the current list. The
                ' stored number is the typed number with that suffix added, and the grid shows the
                ' same value.
                strdeno = CustomNextde_no(de_no, grdQD.CurrentRow.Cells(2).Value)
                grdDE.CurrentRow.Cells(2).Value = de_no & strdeno
                grdDE.CurrentRow.Cells(3).Value = dena
                grdDE.CurrentRow.Cells(4).Value = dedw
                UpdatePub_dek(de_no & strdeno, dena, dedw, deid, Preqdno, Predeno) '更新pub_dek 表
                Updatepub_cpt_item_detail_de(de_no & strdeno, dena, dedw, Predeno, Preqdno)
                Updatepub_cpt_qdde_formula_de(de_no & strdeno, dena, dedw, Predeno, grdQD.CurrentRow.Cells(2).Value)
                ' The saved number becomes the new one, so a later name or unit edit on this row
                ' finds the renamed rows.
                Predeno = de_no & strdeno
            Case 3, 4 '定额名称
                dena = grdDE.CurrentRow.Cells(3).Value
                dedw = grdDE.CurrentRow.Cells(4).Value

                ' The number is unchanged, so Predeno is both the new and the old de_no, and the
                ' five-argument overload leaves de_id alone.
                UpdatePub_dek(Predeno, dena, dedw, Preqdno, Predeno)
                Updatepub_cpt_item_detail_de(Predeno, dena, dedw, Predeno, Preqdno)
                Updatepub_cpt_qdde_formula_de(Predeno, dena, dedw, Predeno, grdQD.CurrentRow.Cells(2).Value)
                '定额名称的修改

        End Select

    End Sub
    ''' <summary>
    ''' Looks up a quota number in sys_dek and copies the first row's name, unit and id into the
    ''' ByRef arguments. It returns False when the query fails or finds nothing, and then the
    ''' arguments keep the values the caller passed.
    ''' </summary>
    Private Function Getsys_dek(ByVal deno As String, ByRef dena As String, ByRef dedw As String, ByRef deid As String) As Boolean
        Dim SQl As String
        Dim DS As DataSet
        SQl = "select de_na,de_dw ,de_id from sys_dek where de_no=? "
        DS = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(deno)
        If Not g_db.QueryInterfacePara(SQl, DS, "查询构件实例项目表不成功！") Then
            Return False
        End If
        If DS.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            dena = DS.Tables(0).Rows(0)("de_na")
            dedw = DS.Tables(0).Rows(0)("de_dw")
            deid = DS.Tables(0).Rows(0)("de_id")
        End If
        Return True
    End Function
    ''' <summary>
    ''' Updates one quota row, found by the list number plus the old quota number. It sets the new
    ''' number, name, unit and id. A Nothing name or unit is written as "".
    ''' </summary>
    Private Sub UpdatePub_dek(ByVal newdeno As String, ByVal dena As String, ByVal dedw As String, ByVal deid As String, ByVal fxno As String, ByVal Predeno As String)
        Dim sSQL As String = "update pub_dek set de_no=? ,de_na=?,de_dw=? ,de_id=? where fx_no=?  and de_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(newdeno)
        If dena Is Nothing Then
            dena = ""
        End If
        g_db.SqlParameters.Add(dena)
        If dedw Is Nothing Then
            dedw = ""
        End If
        g_db.SqlParameters.Add(dedw)
        g_db.SqlParameters.Add(deid)

        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(Predeno)
        If Not g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text) Then
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same as the six-argument version, but de_id is not in the SET list, so a name or unit edit
    ''' keeps the stored id.
    ''' </summary>
    Private Sub UpdatePub_dek(ByVal newdeno As String, ByVal dena As String, ByVal dedw As String, ByVal fxno As String, ByVal Predeno As String)
        Dim sSQL As String = "update pub_dek set de_no=? ,de_na=?,de_dw=?  where fx_no=?  and de_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(newdeno)
        If dena Is Nothing Then
            dena = ""
        End If
        g_db.SqlParameters.Add(dena)
        If dedw Is Nothing Then
            dedw = ""
        End If
        g_db.SqlParameters.Add(dedw)


        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(Predeno)
        If Not g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text) Then
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Renames quota rows in the component-detail table in two ways. First it finds each row of
    ''' type "清单" under the list number, and updates its children whose parent_id is that row's id
    ''' and whose qd_no is the old quota number. A last update catches children whose parent_id
    ''' holds the list number itself. Both updates use the same new number, name and unit.
    ''' </summary>
    Private Sub Updatepub_cpt_item_detail_de(ByVal Newdeno As String, ByVal dena As String, ByVal dw As String, ByVal deno As String, ByVal fxno As String)
        Dim DS As DataSet = Nothing
        Dim i As Integer
        Dim sSQL As String = "select id from pub_cpt_item_detail where qd_no=? and property='清单' "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If Not g_db.QueryInterfacePara(sSQL, DS, "查询构件实例项目表不成功！") Then
            Exit Sub
        End If

        If DS.Tables(0).Rows.Count = 0 Then
        Else
            For i = 0 To DS.Tables(0).Rows.Count - 1
                sSQL = "update pub_cpt_item_detail set qd_no=? ,qd_name=? ,qd_dw=? where parent_id=? and qd_no=? "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Newdeno)
                g_db.SqlParameters.Add(dena)
                g_db.SqlParameters.Add(dw)
                g_db.SqlParameters.Add(DS.Tables(0).Rows(i)("id"))
                g_db.SqlParameters.Add(deno)
                g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text)
            Next
        End If
        sSQL = "update pub_cpt_item_detail set qd_no=? ,qd_name=? ,qd_dw=? where parent_id=? and qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newdeno)
        g_db.SqlParameters.Add(dena)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(deno)
        g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' In the formula table, a quota row is found by the list number in parent_qd_no and the old
    ''' quota number in qd_no. One statement updates all matching rows.
    ''' </summary>
    Private Sub Updatepub_cpt_qdde_formula_de(ByVal Newdeno As String, ByVal dena As String, ByVal dw As String, ByVal deno As String, ByVal qdno As String)
        Dim sSQL As String = "update pub_cpt_formula set qd_no=? ,qd_name=? ,qd_dw=? where parent_qd_no=? and qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newdeno)
        g_db.SqlParameters.Add(dena)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(deno)
        g_db.ExecSQLPara(sSQL, True, "更新手工计算式表出错！", CommandType.Text)
    End Sub

    '工程特征的修改
    Private Sub grdxmtz_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdxmtz.CellEndEdit
        ' A Nothing value is replaced by a single space, not "", before it is saved.
        If grdxmtz.CurrentCell.Value Is Nothing Then
            grdxmtz.CurrentCell.Value = " "
        End If
        ' Column 4 is the feature content, column 3 its name, column 0 the list number and column
        ' 1 the orderid. The orderid cell is converted to Integer on the call.
        Updatesys_qd_xmtz2(grdxmtz.CurrentRow.Cells(4).Value, grdxmtz.CurrentRow.Cells(3).Value, grdxmtz.CurrentRow.Cells(0).Value, grdxmtz.CurrentRow.Cells(1).Value)
    End Sub
    ''' <summary>
    ''' Updates one feature row, found by list number and orderid. Four parameters fill the four
    ''' placeholders in order.
    ''' </summary>
    Private Sub Updatesys_qd_xmtz2(ByVal tznr As String, ByVal tzna As String, ByVal fxno As String, ByVal orderid As Integer)
        Dim sSQL As String = "update sys_qd_xmtz2 set tz_nr=? ,tz_na=? where fx_no=? and orderid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(tznr)
        g_db.SqlParameters.Add(tzna)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sSQL, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub
#Region "插入清单"
    ''' <summary>
    ''' Needs a selected leaf node in TreeViewQD, whose Tag holds the sys_qdk id, and a current row
    ''' in grdZDY. It stops when the lookup returns no record.
    ''' </summary>
    Private Sub BtnInsertqd_Click(ByVal sender As Object, ByVal e As System.EventArgs)


        If TreeViewQD.SelectedNode Is Nothing Then Return
        If TreeViewQD.SelectedNode.Nodes.Count > 0 Then Return
        If grdZDY.CurrentRow Is Nothing Then Return

        Dim Iscs As Integer '是否常用
        Dim qd_no As String
        Dim orderid As Integer
        Dim currow As Integer
        Dim qdid As Integer
        Dim drsys_qdk As DataSet
        ' -1 when no list row is selected, so the new selection below lands on row 0.
        currow = If(grdQD.CurrentRow Is Nothing, -1, grdQD.CurrentRow.Index)

        qdid = TreeViewQD.SelectedNode.Tag

        drsys_qdk = Nothing
        GetSys_qdkReCord(qdid, drsys_qdk)
        If drsys_qdk Is Nothing OrElse drsys_qdk.Tables Is Nothing OrElse drsys_qdk.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        qd_no = GetPub_qdkNextqdno(drsys_qdk.Tables(0).Rows(0)("qd_no"))

        Iscs = GetIscs()
        If grdQD.CurrentRow Is Nothing Then
            orderid = 0
        Else
            orderid = grdQD.CurrentRow.Cells(0).Value
        End If

        ' The new entry is built from the sys_qdk row's qd_id, inserted in the grdZDY group and
        ' placed from the current orderid (0 when no row is selected).
        InsertPub_qdk(grdZDY.CurrentRow.Cells(0).Value, drsys_qdk.Tables(0).Rows(0)("qd_id"), Iscs, orderid)
        '刷新 
        LoadPub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
        ' After the reload the new entry is expected at the row after the old current one. For
        ' example, current index 3 selects index 4.
        grdQD.CurrentCell = grdQD.Rows(currow + 1).Cells(1)
    End Sub
    '列表插入一个清单
    Private Sub BtnInsertkbqd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnInsertkbqd.Click
        ' With no current row, orderid 0 puts the new entry at orderid 1, and rowindex -1 with
        ' column 1 selects the first row after the reload.
        Dim colindex As Integer
        Dim rowindex As Integer
        Dim orderid As Integer
        If grdQD.CurrentRow Is Nothing Then
            orderid = 0
            rowindex = -1
            colindex = 1
        Else
            rowindex = grdQD.CurrentRow.Index
            colindex = grdQD.CurrentCell.ColumnIndex
            orderid = grdQD.CurrentRow.Cells(0).Value
        End If
        ' Called with the same group, flag and current orderid before the insert, which then
        ' writes orderid + 1. For example, a current orderid of 5 gives the new row orderid 6.
        UpdatePub_qdkOrderid(grdZDY.CurrentRow.Cells(0).Value, GetIscs(), orderid)
        InsertPub_qdk(grdZDY.CurrentRow.Cells(0).Value, GetIscs(), orderid)
        LoadPub_qdk()
        LoadPub_dek()
        grdQD.CurrentCell = grdQD.Rows(rowindex + 1).Cells(colindex)
    End Sub

    ''' <summary>
    ''' Adds a blank list row with the fixed id 10000 and a new number. The number comes from
    ''' GetPub_qdkNextqdno, using the first two characters of CumQdNo, so CumQdNo needs at least two
    ''' characters or Substring throws. The twelve values are positional, so their order must match
    ''' the column order of pub_qdk: group id, id, the flag, four blanks, number, three blanks,
    ''' orderid + 1.
    ''' </summary>
    Private Sub InsertPub_qdk(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        Dim qdid As Integer = 10000
        Dim qd_no As String = GetPub_qdkNextqdno(CumQdNo.Substring(0, 2))
        Dim SQl As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(qdid)
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(qd_no)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid + 1)
        g_db.ExecSQLPara(SQl, True, "保存公共清单库出错", CommandType.Text)
    End Sub
#End Region

#Region "复制清单"
    Private Sub ButCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButCopy.Click
        Dim currow As Integer
        Dim colindex As Integer
        Dim Orderid As Integer
        Dim Iscs As Integer
        ' Copying needs a selected list row. grdZDY.CurrentRow is read without a check, so it must
        ' also exist.
        If grdQD.CurrentRow Is Nothing Then Exit Sub
        currow = grdQD.CurrentRow.Index
        colindex = grdQD.CurrentCell.ColumnIndex
        Orderid = grdQD.CurrentRow.Cells(0).Value
        Iscs = GetIscs()
        UpdatePub_qdkOrderid(grdZDY.CurrentRow.Cells(0).Value, Iscs, Orderid)
        ' The prefix is the number without its last three characters. For example, "010101001"
        ' gives "010101", and the copy gets the next free number under that prefix. A number
        ' shorter than three characters makes Substring throw.
        Dim qSort As String = CType(grdQD.CurrentRow.Cells(2).Value, String).Substring(0, CType(grdQD.CurrentRow.Cells(2).Value, String).Length - 3)
        ' The copy goes to orderid + 1, next to the source. The reload then selects the row below
        ' the source in the same column.
        Copypubqd(grdQD.CurrentRow.Cells(2).Value, GetPub_qdkNextqdno(qSort), Orderid + 1)
        LoadPub_qdk()
        grdQD.CurrentCell = grdQD.Rows(currow + 1).Cells(colindex)
        LoadPub_dek()
        LoadSys_qd_xmtz2()
    End Sub
#End Region

End Class
