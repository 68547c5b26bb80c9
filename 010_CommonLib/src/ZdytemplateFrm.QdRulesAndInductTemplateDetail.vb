' Holds the button, tree and grid handlers of the ZdytemplateFrm form that maintain custom
' template detail data through the shared g_db connection. Button1 runs a single-pass repair over
' several tables. It first caches rule and unit rows by code, then rewrites detail rows, feature
' order ids, library units and '♀' markers from those caches. Button2 asks for a scope in
' ZDDYFSDlg, deletes the existing templates under each chosen category and rebuilds them through
' CPTInduct. Each statement first clears g_db.SqlParameters and then adds values in the order of
' the '?' placeholders, because the parameters are matched by position.
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraTreeList
Imports DevExpress.Utils.Menu
Imports SqlDbOperating
Imports BaseControlLib

Partial Public Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim sql = "select * from pub_qd_rule" + tableKey
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")
        Dim Dicrules = New Dictionary(Of String, String)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim qd_no = dr("qd_no").ToString()
                Dim ruleValue = dr("ruleValue").ToString()
                ' Only the first row for a qd_no is kept, because ContainsKey guards the Add, so
                ' later duplicates are ignored.
                If Not Dicrules.ContainsKey(qd_no) Then
                    Dicrules.Add(qd_no, ruleValue)
                End If
            Next
        End If

        Dim Dicqdks = New Dictionary(Of String, DataRow)
        ' Unit rows come from the table named with TableNameKey, not tableKey. They are keyed by
        ' qd_no for the unit updates on detail and pub_qdk rows below.
        sql = "select * from sys_qdk" + TableNameKey
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim qd_no = dr("qd_no").ToString()
                If Not Dicqdks.ContainsKey(qd_no) Then
                    Dicqdks.Add(qd_no, dr)
                End If
            Next
        End If

        sql = "select * from sys_zdy_template_detail" + tableKey + ""
        ds = New DataSet()
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim qd_no = dr("qd_no").ToString()
                Dim id = dr("id").ToString()
                ' Detail codes carry three trailing characters that the rule and unit tables lack,
                ' so those are cut before lookup: "123456789012" becomes "123456789". A code
                ' shorter than three characters makes Substring throw ArgumentOutOfRangeException,
                ' which ends the loop.
                qd_no = qd_no.Substring(0, qd_no.Length - 3)
                If Dicrules.ContainsKey(qd_no) Then
                    ' The rule is written by row id, so only this detail row changes.
                    sql = "update sys_zdy_template_detail" + tableKey + " set calcrule=? where id=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(Dicrules(qd_no), Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
                    g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                End If

                If Dicqdks.ContainsKey(qd_no) Then
                    Dim drqdk = Dicqdks(qd_no)
                    Dim dw = drqdk("dw").ToString()
                    ' Only the text before the first '|' is kept, so "m3|m2" gives "m3", and a
                    ' value without '|' is used whole.
                    dw = dw.Split("|"c)(0)
                    ' This update matches on the full, unshortened qd_no, so every detail row with
                    ' that code gets the unit, and a repeated code simply reissues the same write.
                    sql = "update sys_zdy_template_detail" + tableKey + " set qd_dw=? where qd_no=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(dw, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(dr("qd_no").ToString(), Nothing, Nothing, Nothing)
                    g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                End If

            Next
        End If
        Dim LstDics = New Dictionary(Of String, List(Of DataRow))
        ' Feature rows are grouped by fx_no with its last three characters removed, so each key
        ' matches fx_no in the base sys_qd_xmtz table, and each group keeps its rows in query
        ' order.
        sql = "select * from Sys_qd_xmtz2" + tableKey1 + tableKey + ""
        ds = New DataSet()
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim qd_no = dr("fx_no").ToString()

                qd_no = qd_no.Substring(0, qd_no.Length - 3)
                If Not LstDics.ContainsKey(qd_no) Then
                    LstDics.Add(qd_no, New List(Of DataRow))
                End If
                LstDics(qd_no).Add(dr)
            Next
        End If
        ' For each group the base features are read by the shortened code. Every customised
        ' feature whose tz_na equals a base tz_na gets that base tz_bm as its orderid, and
        ' features with no base match keep theirs.
        For Each kv In LstDics
            sql = "select * from sys_qd_xmtz where fx_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(kv.Key, Nothing, Nothing, Nothing)
            ds = New DataSet()
            g_db.QueryInterfacePara(sql, ds, "")
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                For Each dr1 As DataRow In ds.Tables(0).Rows
                    Dim tz_na = dr1("tz_na").ToString()
                    Dim tz_bm = dr1("tz_bm").ToString()
                    For Each dr2 In kv.Value
                        If dr2("tz_na").ToString() = tz_na Then
                            ' The update uses the full fx_no of the customised row plus tz_na, so
                            ' two rows with the same name under one fx_no both receive the value.
                            sql = "update Sys_qd_xmtz2" + tableKey1 + tableKey + " set orderid=? where fx_no=? and tz_na=?"
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(tz_bm, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(dr2("fx_no").ToString(), Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(tz_na, Nothing, Nothing, Nothing)
                            g_db.ExecSQLPara(sql, True, "", CommandType.Text)

                        End If

                    Next
                Next

            End If
        Next

        ' Library units are synced the same way as detail units: qd_no is shortened for the
        ' lookup, but the update matches on the full code.
        sql = "select * from pub_qdk" + tableKey1 + tableKey + ""
        ds = New DataSet()
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim qd_no = dr("qd_no").ToString()


                qd_no = qd_no.Substring(0, qd_no.Length - 3)
                If Dicqdks.ContainsKey(qd_no) Then
                    Dim drqdk = Dicqdks(qd_no)
                    Dim dw = drqdk("dw").ToString()
                    dw = dw.Split("|"c)(0)
                    sql = "update pub_qdk" + tableKey1 + tableKey + " set dw=? where qd_no=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(dw, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(dr("qd_no").ToString(), Nothing, Nothing, Nothing)
                    g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                End If

            Next
        End If

        ''替换回车换行
        sql = "select * from sys_qd_xmtz where tz_nr like '%♀%'"
        ' Each matching base feature row is identified by tz_id together with fx_no when its
        ' converted text is written back.
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim fx_no = dr("fx_no").ToString()
                Dim tz_id = dr("tz_id").ToString()
                Dim tz_nr = dr("tz_nr").ToString()

                tz_nr = tz_nr.Replace("♀", vbCrLf)
                sql = "update sys_qd_xmtz set tz_nr=? where tz_id=? and fx_no=?"

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(tz_nr, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(tz_id, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(fx_no, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If

        ' The same marker conversion runs on the customised feature table chosen by tableKey1 and
        ' tableKey.
        sql = "select * from Sys_qd_xmtz2" + tableKey1 + tableKey + " where tz_nr like '%♀%'"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim fx_no = dr("fx_no").ToString()
                Dim tz_id = dr("tz_id").ToString()
                Dim tz_nr = dr("tz_nr").ToString()

                tz_nr = tz_nr.Replace("♀", vbCrLf)
                sql = "update Sys_qd_xmtz2" + tableKey1 + tableKey + " set tz_nr=? where tz_id=? and fx_no=?"

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(tz_nr, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(tz_id, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(fx_no, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If

    End Sub

    Private Sub gvXmtz_CustomRowCellEdit(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvXmtz.CustomRowCellEdit

    End Sub

    ''' <summary>
    ''' Appends the first column of the focused node to the memo on a new line; with no focused node
    ''' nothing happens.
    ''' </summary>
    Private Sub TreeList1_DoubleClick(sender As Object, e As EventArgs) Handles TreeList1.DoubleClick
        Dim currentNode As TreeListNode = TreeList1.FocusedNode
        If currentNode Is Nothing Then
            Return
        End If
        Dim tzvalue As String = MemoEdit1.Text.ToString()
        tzvalue = tzvalue + vbCrLf & currentNode.GetValue(0)
        ' TrimStart drops the leading line break when the memo was empty, so "" plus "A" yields
        ' "A" rather than a blank first line. It also strips any blank lines the memo already
        ' started with.
        tzvalue = tzvalue.TrimStart(vbCrLf.ToCharArray())
        MemoEdit1.Text = tzvalue
    End Sub

    ''' <summary>
    ''' Copies the memo text into tz_nr of the focused feature row; with no focused row nothing
    ''' changes.
    ''' </summary>
    Private Sub BtnxmtzOk_Click(sender As Object, e As EventArgs) Handles BtnxmtzOk.Click
        Dim dr = Me.gvXmtz.GetFocusedDataRow
        If dr Is Nothing Then
            Exit Sub
        End If
        Me.gvXmtz.SetRowCellValue(Me.gvXmtz.FocusedRowHandle, "tz_nr", Me.MemoEdit1.Text.ToString())
        Me.gvXmtz.RefreshData()

    End Sub

    ''' <summary>
    ''' Reuses ZDDYFSDlg as a two-choice dialog. The single option is hidden, the window is shrunk
    ''' and the remaining radio buttons move up 26 pixels to close the gap, with class scope
    ''' preselected.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim frm1 As New ZDDYFSDlg
        frm1.RadioBtnSngleCPT.Visible = False
        frm1.Size = New System.Drawing.Size(240, 173)
        frm1.RadioBtnClass.Checked = True
        frm1.RadioBtnClass.Location = New System.Drawing.Point(frm1.RadioBtnClass.Location.X, frm1.RadioBtnClass.Location.Y - 26)
        frm1.RadioBtnProj.Location = New System.Drawing.Point(frm1.RadioBtnProj.Location.X, frm1.RadioBtnProj.Location.Y - 26)
        If frm1.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If
        ' Style 2 rebuilds only the focused category, which must sit below the root level, while
        ' style 3 rebuilds every child of every root node, taking the id from column 1. Deeper
        ' nodes are not visited, and any other style imports nothing but still refreshes.
        Select Case frm1.style
            Case 2
                If treeCxTypes.FocusedNode Is Nothing Then
                    Exit Sub
                End If
                If treeCxTypes.FocusedNode.Level = 0 Then
                    Exit Sub
                End If

                Dim pid As String = treeCxTypes.FocusedNode.GetValue(1)
                Inductzdy_template_detail(pid, tableKey)

            Case 3
                For i = 0 To treeCxTypes.Nodes.Count - 1
                    For j = 0 To treeCxTypes.Nodes(i).Nodes.Count - 1
                        Dim pid As String = treeCxTypes.Nodes(i).Nodes(j).GetValue(1)
                        Inductzdy_template_detail(pid, tableKey)
                    Next
                Next


        End Select

        ' Called directly with Nothing arguments to reload the view after any choice that was not
        ' cancelled.
        TreeList1_AfterFocusNode(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Deletes the existing templates under category pid, then regenerates them with CPTInduct
    ''' using g_db as both source and destination. Deletes go child first: add rows whose pid is a
    ''' detail id, then detail rows whose pid is a template id, then the templates. Deleting parents
    ''' first would empty the nested subqueries and leave those child rows behind. tableSuffix picks
    ''' the table set, and the CInt conversion of pid happens only after the deletes have run.
    ''' </summary>
    Private Sub Inductzdy_template_detail(pid As String, tableSuffix As String)
        Dim sql = "delete from sys_zdy_template_detail_add" + tableSuffix + " where pid in( select id from sys_zdy_template_detail" + tableSuffix + " where pid in( select id from pub_calc_template" + tableSuffix + " where pid=?))"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)

        sql = "delete from sys_zdy_template_detail" + tableSuffix + " where pid in( select id from pub_calc_template" + tableSuffix + " where pid=?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)

        sql = "delete from pub_calc_template" + tableSuffix + " where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)

        Dim cpt As New CPTInduct(g_db)
        cpt.srcDb = g_db
        cpt.destDb = g_db
        cpt.Inductzdy_template_detail(CInt(pid), Me.IsAz)

    End Sub

    ''' <summary>
    ''' Returns the focused gvAccount row, or Nothing when no row is focused; the result is typed
    ''' Object because no return type is declared.
    ''' </summary>
    Public Function GetQdRowData()
        Dim dr = Me.gvAccount.GetFocusedDataRow
        Return dr
    End Function

    ''' <summary>
    ''' Clears the IsOpen flag once the form has closed.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        IsOpen = False

    End Sub

    ''' <summary>
    ''' When the feature grid loads, fills Table_Xmtz for the focused account row from the feature
    ''' table with suffix tableKey1 plus tableKey, then loads the customised features for its qd_no.
    ''' With no focused row nothing is loaded.
    ''' </summary>
    Private Sub gcXmtz_Load(sender As Object, e As EventArgs) Handles gcXmtz.Load
        Dim dr = Me.gvAccount.GetFocusedDataRow()
        If dr Is Nothing Then
            Exit Sub
        End If
        Me.Table_Xmtz.AddXmtzData(dr, tableKey1 + tableKey, "自定义特征")
        LoadSys_qd_xmtz2(dr("qd_no").ToString())

    End Sub
#Region "定额库操作"


    ''' <summary>
    ''' Acts only on clicks in the addstr column, and only when that cell is non-empty. It opens
    ''' Adddlg modally for the row's id with IsSys set to 2, then reloads the template detail list
    ''' with -1 after the dialog closes.
    ''' </summary>
    Private Sub gvAccount_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles gvAccount.RowCellClick
        If e.Column.FieldName.Equals("addstr") Then
            Dim dr = Me.gvAccount.GetFocusedDataRow
            Dim addstr = dr("addstr")
            If addstr = "" Then
                Exit Sub
            End If
            Dim pid As Integer = Me.treeCxTypes.FocusedNode.GetValue(1)
            Dim countitem As String = dr("countitem")
            Dim qddeid = dr("id")
            Dim frm1 As New Adddlg
            frm1.IsSys = 2
            frm1.qddeid = CInt(qddeid)
            frm1.Owner = Me
            frm1.ShowDialog(Me)
            Loadsys_zdy_template_detail(-1)

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Returns gvAccount.RowCount, the number of rows the view currently shows.
    ''' </summary>
    Public Function GetgvAccountRowsCount()
        Dim count = Me.gvAccount.RowCount
        Dim result = count
        Return result
    End Function

    ''' <summary>
    ''' Moves focus to the given row handle in gvAccount.
    ''' </summary>
    Public Sub FocusedRow(index As Integer)

        Me.gvAccount.FocusedRowHandle = index
    End Sub
End Class
