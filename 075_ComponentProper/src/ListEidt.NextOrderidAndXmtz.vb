' Works out the next order numbers and codes for the custom list types (pub_fb), list library
' (pub_qdk), norm library (pub_dek) and item features (sys_qd_xmtz2), checks codes for duplicates,
' and handles the form's import, clear, sort, move and insert buttons. Every database call first
' clears the shared g_db.SqlParameters list and then adds values in the same order as the ?
' placeholders, because the parameters are positional and leftovers from an earlier call would
' shift them. Most next-number helpers read the current max and add one. Reordering swaps or
' shifts orderid values within one fx_no. After each change the affected grids are reloaded
' through the Load* methods so that the grids match the tables.
Imports System.ComponentModel
Imports System.Data.OleDb

Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes max(orderid) over the whole pub_fb table and adds one. An empty table gives a NULL
    ''' max, so the first order number is 1. For example, a max of 7 gives 8. The query's return
    ''' value is not checked before Tables(0) is read.
    ''' </summary>
    Private Function GetPub_fbNextOrderid() As Integer
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select max(orderid) from pub_fb "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sSql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        Else
            Return CInt((ds.Tables(0).Rows(0)(0))) + 1
        End If
    End Function
    ''' <summary>
    ''' Works like GetPub_fbNextOrderid but counts only the rows with the given pid and is_cs. pid
    ''' is added before iscs to match the placeholder order.
    ''' </summary>
    Private Function GetPub_qdkNextOrderid(ByVal pid As Integer, ByVal iscs As Integer) As Integer
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select max(orderid) from pub_qdk  where pid=? and is_cs=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        g_db.QueryInterfacePara(sSql, ds, "查询公共清单库不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        Else
            Return CInt((ds.Tables(0).Rows(0)(0))) + 1
        End If
    End Function
    ''' <summary>
    ''' Numbering is scoped to one fx_no, so each list's norms count from 1 on their own.
    ''' </summary>
    Private Function GetPub_dekNextOrderid(ByVal fxno As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select max(orderid) from pub_dek where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.QueryInterfacePara(sSql, ds, "查询公共清单库不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        Else
            Return CInt((ds.Tables(0).Rows(0)(0))) + 1
        End If
    End Function
    ''' <summary>
    ''' The result is used as the is_cs filter for pub_qdk rows. It is 1 only when the selected tab
    ''' is named "Tabcsxmqd".
    ''' </summary>
    Private Function GetIscs() As Integer
        If TabCtr.SelectedTab.Name = "Tabcsxmqd" Then
            Return 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Collects every qd_no starting with pre and lets GetsSuffix pick the next three-digit suffix.
    ''' It returns "" when the query fails and pre &amp; "001" when nothing matches. For example,
    ''' pre "0101" with "0101001" and "0101003" present gives "0101004".
    ''' </summary>
    Private Function GetPub_qdkNextqdno(ByVal pre As String) As String
        Dim ds As DataSet = Nothing
        Dim ssql As String = "select qd_no from pub_qdk where qd_no like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre & "%")
        If g_db.QueryInterfacePara(ssql, ds, "查询公共清单库失败！") = False Then Return ""
        Dim Str As String() = Nothing
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return pre & "001"
        ReDim Str(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Str(i) = Convert.ToString(ds.Tables(0).Rows(i)(0))
        Next
        Dim a As String = GetsSuffix(pre, Str)
        Return pre + a
    End Function
    ''' <summary>
    ''' Same approach as GetPub_qdkNextqdno but over pub_dek.de_no. When no code matches, the result
    ''' is pre followed by "T001"; otherwise the suffix comes from GetsSuffix.
    ''' </summary>
    Private Function GetPub_deNextdeno(ByVal pre As String) As String
        Dim ds As DataSet = Nothing
        Dim ssql As String = "select de_no from pub_dek where de_no like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre & "%")
        If g_db.QueryInterfacePara(ssql, ds, "查询公共定额库失败！") = False Then Return ""
        Dim Str As String() = Nothing
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return pre & "T001"
        ReDim Str(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Str(i) = Convert.ToString(ds.Tables(0).Rows(i)(0))
        Next
        Dim a As String = GetsSuffix(pre, Str)
        Return pre + a
    End Function
    '获得后缀，数字大小001等等
    Private Function GetsSuffix(ByVal pre As String, ByVal Str As String()) As String
        ' Counts a code only if it is longer than pre, starts with pre, and its remainder is
        ' numeric and exactly three characters long. It then takes the largest such remainder and
        ' adds one. For example, pre "A" with "A009", "A012" and "A1234" skips "A1234" (four-digit
        ' remainder), so the max is 12 and the result is "013".
        Dim i As Integer = 0
        Dim j As Integer = 0
        If Str Is Nothing Then Return "001"
        For k As Integer = 0 To Str.Length - 1
            If Str(k).Length > pre.Length AndAlso Str(k).Substring(0, pre.Length) = pre AndAlso IsNumeric(Str(k).Substring(pre.Length)) = True AndAlso Str(k).Substring(pre.Length).Length = 3 Then
                i = CInt(Str(k).Substring(pre.Length))
                j = Math.Max(i, j)
            End If
        Next
        ' j starts at 0, so when no code qualifies the result is "001".
        j = j + 1
        ' Pads to three digits. From 1000 upward the number is returned unpadded, which makes it
        ' four or more digits long.
        If j < 10 Then
            Return "00" + Convert.ToString(j)
        ElseIf j < 100 Then
            Return "0" + Convert.ToString(j)
        Else
            Return Convert.ToString(j)
        End If
    End Function
    '该清单编号是否重复
    Private Function IsRepeatQdno(ByVal qdno As String) As Boolean
        ' A blank or all-space code counts as a repeat, and so does a failed query. Either way the
        ' caller treats the code as unusable. The check runs against every qd_no in pub_qdk,
        ' whatever its pid.
        If Trim(qdno).Length = 0 Then Return True
        Dim ds As DataSet = Nothing
        Dim ssql As String = "select qd_no from pub_qdk"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(ssql, ds, "查询公共清单库出错！") = False Then Return True
        If ds.Tables(0).Rows.Count = 0 Then Return False
        ' Only the first row is tested for DBNull. A null there ends the check with False.
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return False
        End If
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If Convert.ToString(ds.Tables(0).Rows(i)("qd_no")) = qdno Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Unlike IsRepeatQdno, a code only counts as a repeat inside the given fx_no, and blank codes
    ''' are not rejected up front.
    ''' </summary>
    Private Function IsRepeatDeno(ByVal deno As String, ByVal fxno As String) As Boolean
        Dim ds As DataSet = Nothing
        Dim ssql As String = "select de_no from pub_dek where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(ssql, ds, "查询公共定额库出错！") = False Then Return True
        If ds.Tables(0).Rows.Count = 0 Then Return False

        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return False
        End If
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If Convert.ToString(ds.Tables(0).Rows(i)("de_no")) = deno Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Lets the user pick a .sdf file and hands QdDeCopy the file path and the open connection's
    ''' DataSource before calling Copy. It then reloads every dependent view. Cancelling the dialog
    ''' returns before anything is copied.
    ''' </summary>
    Private Sub BtnLoadQDMB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoadQDMB.Click
        Dim OpenF As New OpenFileDialog
        OpenF.Filter = "导入文件(*.sdf)|*.sdf"
        OpenF.DefaultExt = "sdf"
        OpenF.Title = "导入清单定额"
        If (OpenF.ShowDialog() = DialogResult.Cancel) Then Return
        Dim path As String = OpenF.FileName
        Dim a As String = g_db.m_cn.DataSource
        Dim b As New QdDeCopy
        b.Init(path, a)
        b.Copy()
        LoadZyk()
        LoadChapter()
        Loadpub_fb()
        LoadPub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
    End Sub

    ''' <summary>
    ''' After a Yes answer it deletes every row from nine tables in turn, including the component
    ''' formula and result tables named in the prompt. No delete's result is checked, so the later
    ''' deletes still run if an earlier one fails.
    ''' </summary>
    Private Sub BtnOutQDMB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOutQDMB.Click
        If MsgBox("清空清单定额，将会把构件和手工计算式所调用的清单定额也全部清空，是否继续运行清空？", vbYesNo, "清空清单定额模板") = vbNo Then Return
        Dim ssql As String
        ssql = "delete from pub_fb "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)
        ssql = "delete from pub_dek "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)
        ssql = "delete from pub_qdk "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)
        ssql = "delete from sys_qd_xmtz2 "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)

        ssql = "delete from pub_cpt_item_detail "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)

        ssql = "delete from ins_cpt_item_detail_add "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)
        ssql = "delete from pub_cpt_formula"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)
        ssql = "delete from pub_cpt_formula_results"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)
        ssql = "delete from pub_cpt_countitem_results"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(ssql, True, "", CommandType.Text)

        ' Only these four views are reloaded. The LoadZyk and LoadChapter calls made after an
        ' import are not repeated here.
        Loadpub_fb()
        LoadPub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
    End Sub

    ''' <summary>
    ''' Returns the dw field of the first row in the DataSet that GetSys_qdkReCord fills for qdid.
    ''' </summary>
    Private Function GetqdDW(ByVal qdid As Integer) As String
        Dim ds As DataSet = Nothing
        GetSys_qdkReCord(qdid, ds)
        Return CStr(ds.Tables(0).Rows(0)("dw"))
    End Function

    ''' <summary>
    ''' Next orderid for features within one fx_no. It returns 0 when the query fails, 1 when there
    ''' are no rows or the max is NULL, and max+1 otherwise.
    ''' </summary>
    Private Function Getcmtz_NextOrderid(ByVal fxno As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select max(orderid) from sys_qd_xmtz2 where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(sSql, ds, "查询公共项目特征不成功！") = False Then Return 0
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        Else
            Return CInt((ds.Tables(0).Rows(0)(0))) + 1
        End If
    End Function

    ''' <summary>
    ''' Swaps the current feature with the one above it. Column 0 of grdxmtz holds fx_no and column
    ''' 1 holds orderid. The upper row's tz_id is looked up first. After the first update both rows
    ''' share orderid curOrid-1, and only tz_id can then pick out the original upper row. For
    ''' example, current orderid 3 and upper tz_id 5: rows with orderid 3 become 2, then the row
    ''' with orderid 2 and tz_id 5 becomes 3.
    ''' </summary>
    Private Sub ButMoveUPEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButMoveUPEdit.Click
        If (grdxmtz.CurrentCell Is Nothing) Then Return

        Dim curOrid As Integer = CInt(grdxmtz.CurrentRow.Cells(1).Value)
        Dim idxCur As Integer = grdxmtz.CurrentRow.Index

        ' There is nothing to swap with at orderid 1 or in the first grid row.
        If curOrid = 1 Or grdxmtz.CurrentRow.Index = 0 Then Return
        Dim curTzid As Integer = GetCurxmtzid(CStr(grdxmtz.Rows(grdxmtz.CurrentRow.Index - 1).Cells(0).Value), curOrid - 1)
        If curTzid = -1 Then Return
        Dim sSql As String
        ' This update matches on orderid and fx_no only. It therefore moves every row of that
        ' fx_no carrying curOrid.
        sSql = "update sys_qd_xmtz2 set orderid=? where orderid=? and fx_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(curOrid - 1)
        g_db.SqlParameters.Add(curOrid)
        g_db.SqlParameters.Add(CStr(grdxmtz.CurrentRow.Cells(0).Value))
        If g_db.ExecSQLPara(sSql, True, "更新公共定额出错！", CommandType.Text) = False Then
            Return
        End If
        sSql = "update sys_qd_xmtz2 set orderid=? where orderid=? and fx_no=? and tz_id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(curOrid)
        g_db.SqlParameters.Add(curOrid - 1)
        g_db.SqlParameters.Add(CStr(grdxmtz.Rows(grdxmtz.CurrentRow.Index - 1).Cells(0).Value))
        g_db.SqlParameters.Add(curTzid)
        If g_db.ExecSQLPara(sSql, True, "更新公共定额出错！", CommandType.Text) = False Then
            Return
        End If
        ' The grid is reloaded, then the selection follows the moved row to idxCur-1. This relies
        ' on the reloaded grid being ordered by orderid.
        LoadSys_qd_xmtz2()
        grdxmtz.CurrentCell = grdxmtz.Rows(idxCur - 1).Cells(2)
    End Sub

    ''' <summary>
    ''' Returns the tz_id of the first feature with this orderid in fx_no, or -1 if the query fails
    ''' or finds no row. The move handlers stop on -1 before changing anything.
    ''' </summary>
    Private Function GetCurxmtzid(ByVal fx_no As String, ByVal orderid As Integer) As Integer
        Dim sSql As String = "select tz_id from sys_qd_xmtz2 where orderid=? and fx_no=? "
        Dim curds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(fx_no)
        If g_db.QueryInterfacePara(sSql, curds, "公共项目特征查询出错！") = False Then Return -1
        If curds.Tables(0).Rows.Count = 0 Then Return -1
        Return CInt(curds.Tables(0).Rows(0)("tz_id"))
    End Function


    ''' <summary>
    ''' Mirror of ButMoveUPEdit_Click. It fetches the lower row's tz_id first so that the second
    ''' update can tell the two rows apart once both carry curOrid+1.
    ''' </summary>
    Private Sub ButMoveDownEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButMoveDownEdit.Click
        If (grdxmtz.CurrentCell Is Nothing) Then Return
        Dim curOrid As Integer = CInt(grdxmtz.CurrentRow.Cells(1).Value)
        Dim idxCur As Integer = grdxmtz.CurrentRow.Index
        ' Stops on the last grid row.
        If idxCur + 1 = grdxmtz.Rows.Count Then Return
        ' Also stops when the orderid already equals the number of grid rows, meaning the row is
        ' last by number.
        If curOrid = grdxmtz.Rows.Count Then Return
        Dim CurTzid As Integer = GetCurxmtzid(CStr(grdxmtz.Rows(grdxmtz.CurrentRow.Index + 1).Cells(0).Value), curOrid + 1)
        If CurTzid = -1 Then Return
        Dim sSql As String
        sSql = "update sys_qd_xmtz2 set orderid=? where orderid=? and fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(curOrid + 1)
        g_db.SqlParameters.Add(curOrid)
        g_db.SqlParameters.Add(CStr(grdxmtz.CurrentRow.Cells(0).Value))
        If g_db.ExecSQLPara(sSql, True, "更新公共定额出错！", CommandType.Text) = False Then
            Return
        End If
        sSql = "update sys_qd_xmtz2 set orderid=? where orderid=? and fx_no=? and tz_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(curOrid)
        g_db.SqlParameters.Add(curOrid + 1)
        g_db.SqlParameters.Add(CStr(grdxmtz.Rows(grdxmtz.CurrentRow.Index + 1).Cells(0).Value))
        g_db.SqlParameters.Add(CurTzid)
        If g_db.ExecSQLPara(sSql, True, "更新公共定额出错！", CommandType.Text) = False Then
            Return
        End If
        LoadSys_qd_xmtz2()
        grdxmtz.CurrentCell = grdxmtz.Rows(idxCur + 1).Cells(2)

    End Sub

    ''' <summary>
    ''' Renumbers the features of fxno to 1..n in ascending orderid order. For example, 2, 5 and 9
    ''' become 1, 2 and 3. With distinct positive orderids, each new value is at most the old one
    ''' and smaller than every later old value, so no update lands on a row still waiting to be
    ''' renumbered.
    ''' </summary>
    Private Sub UpdatePub_xmtzOrderid(ByVal fxno As String)
        Dim ds As DataSet = Nothing
        Dim ssql As String = "select orderid from sys_qd_xmtz2 where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(ssql, ds, "查询公共定额库出错！") = False Then Return
        If ds Is Nothing Then Return
        ssql = "update sys_qd_xmtz2 set orderid=? where fx_no=? and orderid=?"
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(fxno)
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i)(0)))
            g_db.ExecSQLPara(ssql, True, "更新公共定额库Orderid出错！", CommandType.Text)
        Next
    End Sub
    ''' <summary>
    ''' The insert names no columns, so the values must follow the table's column order: fx_no,
    ''' tz_id, the fixed feature name, a single space, orderid and islook. The tz_id is the next
    ''' free one within fxno.
    ''' </summary>
    Private Sub InsertPub_xmtz(ByVal fxno As String, ByVal nextOrid As Integer)
        Dim ssql As String = "insert into sys_qd_xmtz2 values(?,?,?,?,?,?)"
        Dim nextTz_id As Integer = Getcmtz_NextTzid(fxno)
        Dim norderid As Integer = nextOrid
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(nextTz_id)
        g_db.SqlParameters.Add("自定义特征")
        g_db.SqlParameters.Add(" ")
        g_db.SqlParameters.Add(norderid)
        g_db.SqlParameters.Add(islook)
        If g_db.ExecSQLPara(ssql, True, "插入公共项目特征出错！", CommandType.Text) = False Then
            Return
        End If

    End Sub
    ''' <summary>
    ''' Same max+1 pattern as Getcmtz_NextOrderid, applied to tz_id. It returns 0 when the query
    ''' fails.
    ''' </summary>
    Private Function Getcmtz_NextTzid(ByVal fxno As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select max(tz_id) from sys_qd_xmtz2 where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(sSql, ds, "查询公共项目特征不成功！") = False Then Return 0
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        Else
            Return CInt((ds.Tables(0).Rows(0)(0))) + 1
        End If
    End Function
    ''' <summary>
    ''' With no features yet, it inserts the first one with orderid 1 for the list selected in
    ''' grdQD, whose column 2 holds the fx_no. Otherwise it opens a gap just below the current
    ''' feature and inserts there. For example, at orderid 2 with rows 1..4, rows 3 and 4 become 4
    ''' and 5 and the new row gets 3.
    ''' </summary>
    Private Sub ButAddEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAddEdit.Click
        If grdxmtz.Rows.Count = 0 Then
            InsertPub_xmtz(CStr(grdQD.CurrentRow.Cells(2).Value), 1)
            LoadSys_qd_xmtz2()
            grdxmtz.CurrentCell = grdxmtz.Rows(0).Cells(2)
        Else
            Dim curindex As Integer = grdxmtz.CurrentRow.Index
            ' The current row's values are read before any reload, so the shift and the insert use
            ' the same fx_no and orderid.
            Updata_xmtz_orderid(CStr(grdxmtz.CurrentRow.Cells(0).Value), CInt(grdxmtz.CurrentRow.Cells(1).Value))
            InsertPub_xmtz(CStr(grdxmtz.CurrentRow.Cells(0).Value), CInt(grdxmtz.CurrentRow.Cells(1).Value) + 1)
            LoadSys_qd_xmtz2()
            grdxmtz.CurrentCell = grdxmtz.Rows(curindex + 1).Cells(2)
        End If
    End Sub

    ''' <summary>
    ''' Adds one to every orderid above curOrid within fxno. The loop runs from the highest down, so
    ''' each target number is already vacated. Going upward, moving 3 to 4 would create two rows at
    ''' 4, and the next update by orderid 4 would move both.
    ''' </summary>
    Private Sub Updata_xmtz_orderid(ByVal fxno As String, ByVal curOrid As Integer)
        Dim ds As DataSet = Nothing
        Dim ssql As String = "select orderid from sys_qd_xmtz2 where fx_no=? and orderid > ? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(curOrid)
        If g_db.QueryInterfacePara(ssql, ds, "查询公共定额库出错！") = False Then Return
        If ds Is Nothing Then Return
        ssql = "update sys_qd_xmtz2 set orderid=? where fx_no=? and orderid=?"
        For i As Integer = ds.Tables(0).Rows.Count - 1 To 0 Step -1
            Dim oldorderid As Integer = CInt(ds.Tables(0).Rows(i)("orderid"))
            Dim neworderid As Integer = CInt(ds.Tables(0).Rows(i)("orderid")) + 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(neworderid)
            g_db.SqlParameters.Add(fxno)
            g_db.SqlParameters.Add(oldorderid)
            g_db.ExecSQLPara(ssql, True, "更新公共定额库Orderid出错！", CommandType.Text)
        Next
    End Sub

    ''' <summary>
    ''' Sorts grdDE by column 2, flipping the direction if it is already sorted on that column. It
    ''' then writes each row's grid position (1, 2, ...) back as orderid for the norms of the list
    ''' selected in grdQD. Pressing the button twice therefore stores the reverse order.
    ''' </summary>
    Private Sub ButQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButQuit.Click
        If (grdDE.CurrentRow Is Nothing) Then Return
        Dim newColumn As DataGridViewColumn = grdDE.Columns(2)
        Dim newDirection As ListSortDirection = ListSortDirection.Ascending
        If (Not (grdDE.SortedColumn) Is Nothing) AndAlso (grdDE.SortedColumn.Equals(newColumn)) Then
            newDirection = CType(IIf((grdDE.SortOrder = SortOrder.Ascending), ListSortDirection.Descending, ListSortDirection.Ascending), ListSortDirection)
        End If
        grdDE.Sort(newColumn, newDirection)
        For i As Integer = 0 To grdDE.Rows.Count - 1
            UpdateDEOrderid(CStr(grdQD.CurrentRow.Cells(2).Value), CStr(grdDE.Rows(i).Cells(2).Value), i + 1)
        Next
        LoadPub_dek()
    End Sub

    ''' <summary>
    ''' Each norm is located by fx_no together with de_no.
    ''' </summary>
    Private Sub UpdateDEOrderid(ByVal fxno As String, ByVal deno As String, ByVal Orderid As Integer)
        Dim ssql As String = "update pub_dek set orderid=? where fx_no=? and de_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Orderid)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(deno)
        g_db.ExecSQLPara(ssql, True, "更新定额序号出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Same sort-and-store approach for lists. It sorts on grdQD column 2 and writes positions as
    ''' orderid for rows with the current grdZDY type id and the is_cs chosen by the open tab.
    ''' </summary>
    Private Sub Butquent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butquent.Click
        If (grdQD.CurrentRow Is Nothing) Then Return
        Dim newColumn As DataGridViewColumn = grdQD.Columns(2)
        Dim newDirection As ListSortDirection = ListSortDirection.Ascending
        If (Not (grdQD.SortedColumn) Is Nothing) AndAlso (grdQD.SortedColumn.Equals(newColumn)) Then
            newDirection = CType(IIf((grdQD.SortOrder = SortOrder.Ascending), ListSortDirection.Descending, ListSortDirection.Ascending), ListSortDirection)
        End If
        grdQD.Sort(newColumn, newDirection)
        For i As Integer = 0 To grdQD.Rows.Count - 1
            UpdateQDOrderid(CInt(grdZDY.CurrentRow.Cells(0).Value), GetIscs(), CStr(grdQD.Rows(i).Cells(2).Value), i + 1)
        Next
        LoadPub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
    End Sub
    ''' <summary>
    ''' Each list row is located by pid, is_cs and qd_no together, so renumbering stays within one
    ''' type and tab.
    ''' </summary>
    Private Sub UpdateQDOrderid(ByVal pid As Integer, ByVal iscs As Integer, ByVal qdno As String, ByVal Orderid As Integer)
        Dim ssql As String = "update pub_qdk set orderid=? where pid=? and is_cs=? and qd_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Orderid)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(ssql, True, "更新清单序号出错！", CommandType.Text)
    End Sub


    ''' <summary>
    ''' The toggle is skipped when the sys_dek query fails or the table holds no norms.
    ''' </summary>
    Private Sub CBSelect_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CBSelect.CheckedChanged
        If PubdekDataIsNull() = False Then
            Exit Sub
        End If
        ' When checked, it hides the tree and its labels and moves the checkbox to the tree's left
        ' edge with the key combo beside it. The search list box is placed at the tree's position
        ' and size, and both search controls start empty. When unchecked, it restores the tree and
        ' moves the checkbox back against the tree's right side.
        If CBSelect.Checked = True Then
            LdekName1.Visible = False
            LdekName2.Visible = False
            TreeViewDE.Visible = False
            CBSelect.Location = New System.Drawing.Point(TreeViewDE.Location.X, CBSelect.Location.Y)
            ComboSelKey.Location = New System.Drawing.Point(TreeViewDE.Location.X + CBSelect.Size.Width, CBSelect.Location.Y)
            ComboSelKey.Size = New System.Drawing.Size(100, 16)
            SplitContainer3.Panel2.Controls.Add(ComboSelKey)
            ComboSelKey.Visible = True
            ListBoxSelDEK.Size = TreeViewDE.Size
            ListBoxSelDEK.Location = TreeViewDE.Location
            SplitContainer3.Panel2.Controls.Add(ListBoxSelDEK)
            ListBoxSelDEK.Visible = True
            ComboSelKey.Text = ""
            ListBoxSelDEK.Items.Clear()
        Else
            LdekName1.Visible = True
            LdekName2.Visible = True
            TreeViewDE.Visible = True
            ComboSelKey.Visible = False
            ListBoxSelDEK.Visible = False
            CBSelect.Location = New System.Drawing.Point(TreeViewDE.Size.Width - CBSelect.Size.Width, CBSelect.Location.Y)
        End If
    End Sub


    ''' <summary>
    ''' Returns True only when the query succeeds and sys_dek holds at least one row. Any failure or
    ''' a zero count gives False.
    ''' </summary>
    Private Function PubdekDataIsNull() As Boolean
        Dim sSql As String = "select count(*) from sys_dek "
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()

        ' count(*) always returns one row, so the count itself tells whether sys_dek holds norms.
        If g_db.QueryInterfacePara(sSql, ds, "") = False Then Return False
        ' The row-count and DBNull tests stop Rows(0) or CLng from being reached with nothing to
        ' read.
        If ds.Tables(0).Rows.Count = 0 OrElse Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) OrElse CLng(ds.Tables(0).Rows(0)(0)) = 0 Then
            Return False
        End If
        Return True
    End Function
End Class
