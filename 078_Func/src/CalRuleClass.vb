''' <summary>
''' Copies calculation-rule tables and quantity and norm library tables from an external Jet
''' database file into the project database reached through g_db, skipping a file whose name
''' prj_project already records. LoadCalRule and LoadQDKDEK are the entry points: each opens an
''' OleDb connection to the source file and binds the shared Olecmd to it. The private readers then
''' pull source rows through Olecmd, while every delete, insert and update goes through g_db with
''' positional "?" parameters. So Olecmd must be set before any reader runs. After copying count
''' definitions, LoadCalRule clears countitem on existing detail rows whose graphytype has no count
''' definitions.
''' </summary>
Public Class CalRuleClass
    ''' <summary>
    ''' Nothing until an entry point creates it; each entry point replaces it with a command bound
    ''' to its own new connection, and every private reader depends on it.
    ''' </summary>
    Dim Olecmd As OleDb.OleDbCommand
    Public Sub New()

    End Sub
#Region "导入算量规则"
    ''' <summary>
    ''' Keeps only the text after the last backslash, e.g. "C:\rules\a.mdb" gives "a.mdb"; with no
    ''' backslash LastIndexOf returns -1, so the whole string is kept. Returns False when any
    ''' prj_project row already holds that rulename, which stops LoadCalRule from copying the same
    ''' file twice.
    ''' </summary>
    Private Function IsNeedLoadRule(ByVal ruleName As String) As Boolean
        Dim ds As DataSet
        Dim dbname As String
        Dim sql As String
        dbname = ruleName.Substring(ruleName.LastIndexOf("\"c) + 1)
        sql = "select * from prj_project where rulename=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dbname)
        ds = Nothing
        g_db.QueryInterfacePara(sql, ds, "")
        If ds.Tables(0).Rows.Count > 0 Then
            IsNeedLoadRule = False
        Else
            IsNeedLoadRule = True
        End If
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so rulename is written on every prj_project row, which is
    ''' what IsNeedLoadRule compares on the next call; a failure only shows a message and the caller
    ''' carries on.
    ''' </summary>
    Private Sub upDatePrj_Project(ByVal ruleName As String)
        Dim sql As String
        Dim Dbname As String
        sql = "update prj_project set rulename=? "
        g_db.SqlParameters.Clear()
        Dbname = ruleName.Substring(ruleName.LastIndexOf("\"c) + 1)
        g_db.SqlParameters.Add(Dbname)
        If g_db.ExecSQLPara(sql) = False Then
            MsgBox("更新计算规则名称出错")
        End If
    End Sub
    ''' <summary>
    ''' Reads from the source file through Olecmd, not through g_db; no parameters are bound here,
    ''' so sql must need none, and ds is replaced by a new DataSet.
    ''' </summary>
    Private Sub QueryInterfacePara(ByVal sql As String, ByRef ds As DataSet)
        Dim da As OleDb.OleDbDataAdapter
        Olecmd.CommandText = sql
        da = New OleDb.OleDbDataAdapter(Olecmd)
        ds = New DataSet
        da.Fill(ds)
    End Sub
    ''' <summary>
    ''' Runs sql on the source connection through Olecmd and returns nothing.
    ''' </summary>
    Private Sub ExecSQLPara(ByVal sql As String)
        Olecmd.CommandText = sql
        Olecmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' An empty path returns at once. The step order matters: conditions, then counts (which fill
    ''' countconditionCol), then count rules, then the rule name is recorded, and only then are
    ''' detail rows compared with the new count pids.
    ''' </summary>
    Public Sub LoadCalRule(ByVal sroucedbName As String)
        If sroucedbName = "" Then Exit Sub
        If IsNeedLoadRule(sroucedbName) = False Then
            Exit Sub
        End If
        Dim MyConnection As OleDb.OleDbConnection
        MyConnection = New OleDb.OleDbConnection          '定义连接 
        ' The path is concatenated straight into the connection string, so it must name a file the
        ' Jet 4.0 provider can open.
        MyConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & sroucedbName
        MyConnection.Open()
        Olecmd = New OleDb.OleDbCommand
        Olecmd.Parameters.Clear()
        Olecmd.CommandType = CommandType.Text
        Olecmd.Connection = MyConnection
        Loadpub_cpt_condition()
        Dim countconditionCol As Collection
        ' countconditionCol arrives Nothing and is filled ByRef, keyed by count pid.
        Loadpub_cpt_count(countconditionCol)
        Loadpub_cpt_countrule()
        upDatePrj_Project(sroucedbName)

        Dim oldcol As Collection
        Dim keycol As Collection
        Dim namekeycol As Collection
        ' Built from the project database's current item and detail rows, not from the source
        ' file.
        Getpub_cpt_item_detailItemCount(oldcol, keycol, namekeycol)
        Updatepub_cpt_item_detailItemCount(oldcol, keycol, namekeycol, countconditionCol)

        ' Olecmd keeps pointing at this disposed connection until the next entry point replaces
        ' it.
        MyConnection.Dispose()
        MyConnection = Nothing
    End Sub
    ''' <summary>
    ''' Full replace: every pub_cpt_countrule row is deleted, then each source row is inserted in id
    ''' order with pid, id, flid and value in that position order. A DBNull makes CInt or CStr
    ''' throw, which leaves the table partly filled after the delete.
    ''' </summary>
    Private Sub Loadpub_cpt_countrule()
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select pid,id,flid,Value from sys_cpt_Default_countrule  order by id"
        QueryInterfacePara(sql, ds)
        sql = "delete from pub_cpt_countrule"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_countrule values(?,?,?,?)"
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("pid")))
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("flid")))
            g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item("value")))
            g_db.ExecSQLPara(sql)
        Next
    End Sub
    ''' <summary>
    ''' Same full-replace copy as the count rules, with conditionId as a fifth positional value.
    ''' </summary>
    Private Sub Loadpub_cpt_condition()

        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select pid,id,flid,value,conditionId from sys_cpt_Default_condition order by id"
        QueryInterfacePara(sql, ds)
        sql = "delete from pub_cpt_condition "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_condition values(?,?,?,?,?)"
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("pid")))
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("flid")))
            g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item("value")))
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("conditionid")))
            g_db.ExecSQLPara(sql)
        Next
    End Sub
    ''' <summary>
    ''' Besides replacing pub_cpt_count, groups count names by pid. Source rows (pid 1,"A"), (pid
    ''' 1,"B"), (pid 2,"C") give col("1")={"A","B"} and col("2")={"C"}; these pid keys are later
    ''' matched against graphytype values.
    ''' </summary>
    Private Sub Loadpub_cpt_count(ByRef col As Collection)
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select pid,id,name,condition from sys_cpt_count  order by id"
        QueryInterfacePara(sql, ds)
        sql = "delete from pub_cpt_count "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql)
        ' Created even when the source has no rows, so the caller gets an empty collection rather
        ' than Nothing.
        col = New Collection
        sql = "insert into pub_cpt_count values(?,?,?,?)"
        Dim i As Integer
        Dim disCol As Collection
        For i = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("pid")))
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
            g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item("name")))
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("condition")))
            g_db.ExecSQLPara(sql)
            disCol = Nothing
            If col.Contains(CStr(ds.Tables(0).Rows(i).Item("pid"))) Then
                disCol = col.Item(CStr(ds.Tables(0).Rows(i).Item("pid")))
            Else
                disCol = New Collection
                col.Add(disCol, CStr(ds.Tables(0).Rows(i).Item("pid")))
            End If
            disCol.Add(CStr(ds.Tables(0).Rows(i).Item("name")))
        Next
    End Sub

    ''' <summary>
    ''' Joins items to their detail rows for graphytype below 1000 and builds three views. Rows
    ''' (5,10,"A"), (5,11,"A"), (5,12,"B") give col("5")("A")={10,11} and col("5")("B")={12},
    ''' graphykeycol={5} in first-seen order, and namekeycol("5")={"A","B"}.
    ''' </summary>
    Private Sub Getpub_cpt_item_detailItemCount(ByRef col As Collection, ByRef graphykeycol As Collection, ByRef namekeycol As Collection)
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim countitem As String
        Dim graphytype As Integer
        Dim id As Integer
        sql = "select a.graphytype,b.id,b.countitem from pub_cpt_item a,pub_cpt_item_detail b where a.id=b.pid and a.graphytype<1000"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")
        col = New Collection
        graphykeycol = New Collection
        namekeycol = New Collection

        Dim i As Integer
        Dim disCol As Collection
        Dim namecol As Collection
        '构建树模型
        For i = 0 To ds.Tables(0).Rows.Count - 1
            graphytype = CInt(ds.Tables(0).Rows(i).Item("graphytype"))
            id = CInt(ds.Tables(0).Rows(i).Item("id"))
            countitem = CStr(ds.Tables(0).Rows(i).Item("countitem"))
            disCol = Nothing
            namecol = Nothing
            ' Collection keys are strings, so graphytype is converted with CStr for every lookup
            ' and add.
            If col.Contains(CStr(graphytype)) Then
                disCol = col.Item(CStr(graphytype))
                namecol = namekeycol(CStr(graphytype))
            Else
                graphykeycol.Add(graphytype)
                disCol = New Collection
                col.Add(disCol, CStr(graphytype))
                namecol = New Collection
                namekeycol.Add(namecol, CStr(graphytype))
            End If
            Dim idcol As Collection
            idcol = Nothing
            If disCol.Contains(countitem) Then
                idcol = disCol(countitem)
            Else
                ' VB Collection keys ignore case, so countitem values that differ only in case
                ' share one entry and one id list.
                namecol.Add(countitem, countitem)
                idcol = New Collection
                disCol.Add(idcol, countitem)
            End If

            idcol.Add(id)
        Next
    End Sub
    ''' <summary>
    ''' Walks each graphytype found on detail rows and clears countitem on detail ids, using oldcol
    ''' for the id lists and newcol (count names keyed by pid) for the comparison.
    ''' </summary>
    Private Sub Updatepub_cpt_item_detailItemCount(ByVal oldcol As Collection, ByVal keycol As Collection, ByVal namekeycol As Collection, ByVal newcol As Collection)
        ' Nothing to compare when the project has no qualifying detail rows.
        If oldcol Is Nothing Then Exit Sub
        If oldcol.Count = 0 Then Exit Sub
        Dim i As Integer, j As Integer, k As Integer
        Dim linecol As Collection
        Dim rowcol As Collection
        For i = 1 To keycol.Count
            If newcol.Contains(CStr(keycol.Item(i))) Then
                linecol = namekeycol.Item(CStr(keycol.Item(i)))
                Dim oldlinecol As Collection
                oldlinecol = oldcol.Item(CStr(keycol.Item(i)))
                rowcol = oldcol.Item(CStr(keycol.Item(i)))
                For j = 1 To linecol.Count
                    If rowcol.Contains(CStr(linecol.Item(j))) = False Then
                        Dim itemcol As Collection
                        itemcol = oldlinecol.Item(CStr(linecol.Item(j)))
                        For k = 1 To itemcol.Count
                            Updatepub_cpt_item_detailItemCount(CInt(itemcol.Item(k)))
                        Next
                    End If
                Next
            Else
                ' The graphytype has no count definition among the newly loaded pids. For example,
                ' with keycol={5,7} and newcol keys {"5"}, every detail id under "7" has its
                ' countitem cleared.
                Dim itemparent As Collection
                itemparent = oldcol.Item(CStr(keycol.Item(i)))
                For j = 1 To itemparent.Count
                    Dim itemcol As Collection
                    itemcol = itemparent.Item(j)
                    For k = 1 To itemcol.Count
                        Updatepub_cpt_item_detailItemCount(CInt(itemcol.Item(k)))
                    Next
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Sets countitem to an empty string on the single detail row with this id.
    ''' </summary>
    Private Sub Updatepub_cpt_item_detailItemCount(ByVal id As Integer)
        Dim sql As String
        sql = "update pub_cpt_item_detail set countitem='' where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql)
    End Sub
#End Region
#Region "quantities  de/ec"

    ''' <summary>
    ''' Same check as IsNeedLoadRule, against the qdkname column.
    ''' </summary>
    Private Function IsNeedLoadqdk(ByVal qdkName As String) As Boolean
        Dim ds As DataSet
        Dim dbname As String
        Dim sql As String
        dbname = qdkName.Substring(qdkName.LastIndexOf("\"c) + 1)
        sql = "select * from prj_project where qdkname=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dbname)
        ds = Nothing
        g_db.QueryInterfacePara(sql, ds, "")
        If ds.Tables(0).Rows.Count > 0 Then
            IsNeedLoadqdk = False
        Else
            IsNeedLoadqdk = True
        End If
    End Function
    ''' <summary>
    ''' No WHERE clause, so qdkname is set on every prj_project row; the failure message is the same
    ''' text as the rule-name update.
    ''' </summary>
    Private Sub upDatePrj_Projectqdk(ByVal qdkName As String)
        Dim sql As String
        Dim Dbname As String
        sql = "update prj_project set qdkname=? "
        g_db.SqlParameters.Clear()
        Dbname = qdkName.Substring(qdkName.LastIndexOf("\"c) + 1)
        g_db.SqlParameters.Add(Dbname)
        If g_db.ExecSQLPara(sql) = False Then
            MsgBox("更新计算规则名称出错")
        End If
    End Sub
    ''' <summary>
    ''' Writes dekname on every prj_project row, with the same failure handling.
    ''' </summary>
    Private Sub upDatePrj_Projectdek(ByVal dekName As String)
        Dim sql As String
        Dim Dbname As String
        sql = "update prj_project set dekname=? "
        g_db.SqlParameters.Clear()
        Dbname = dekName.Substring(dekName.LastIndexOf("\"c) + 1)
        g_db.SqlParameters.Add(Dbname)
        If g_db.ExecSQLPara(sql) = False Then
            MsgBox("更新计算规则名称出错")
        End If
    End Sub
    ''' <summary>
    ''' Same check as IsNeedLoadRule, against the dekname column.
    ''' </summary>
    Private Function IsNeedLoaddek(ByVal dekName As String) As Boolean
        Dim ds As DataSet
        Dim dbname As String
        Dim sql As String
        dbname = dekName.Substring(dekName.LastIndexOf("\"c) + 1)
        sql = "select * from prj_project where dekname=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dbname)
        ds = Nothing
        g_db.QueryInterfacePara(sql, ds, "")
        If ds.Tables(0).Rows.Count > 0 Then
            IsNeedLoaddek = False
        Else
            IsNeedLoaddek = True
        End If
    End Function
    ''' <summary>
    ''' The two halves are independent, and each is skipped when its path is empty or already
    ''' recorded. VB's And does not short-circuit, so IsNeedLoadqdk still runs for an empty qddbName
    ''' before the result is discarded.
    ''' </summary>
    Public Sub LoadQDKDEK(ByVal qddbName As String, ByVal dedbName As String)
        If qddbName <> "" And IsNeedLoadqdk(qddbName) Then
            Dim MyConnection As OleDb.OleDbConnection
            MyConnection = New OleDb.OleDbConnection          '定义连接 
            MyConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & qddbName
            MyConnection.Open()
            Olecmd = New OleDb.OleDbCommand
            Olecmd.Parameters.Clear()
            Olecmd.CommandType = CommandType.Text
            Olecmd.Connection = MyConnection
            ' The library tables are copied before the name is recorded, so a throw during the
            ' copy leaves qdkname unchanged and the file is tried again next time.
            LoadQDK()
            upDatePrj_Projectqdk(qddbName)
            MyConnection.Dispose()
            MyConnection = Nothing
        End If
        If dedbName <> "" Then
            If IsNeedLoaddek(dedbName) Then
                Dim MyConnection1 As OleDb.OleDbConnection
                MyConnection1 = New OleDb.OleDbConnection          '定义连接 
                MyConnection1 = New OleDb.OleDbConnection          '定义连接 
                MyConnection1.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & dedbName
                MyConnection1.Open()
                ' Rebinding Olecmd here makes LoadDEK read only from the norm file, not the
                ' earlier list file.
                Olecmd = New OleDb.OleDbCommand
                Olecmd.Parameters.Clear()
                Olecmd.CommandType = CommandType.Text
                Olecmd.Connection = MyConnection1
                LoadDEK()
                upDatePrj_Projectdek(dedbName)
                MyConnection1.Dispose()
                MyConnection1 = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies each listed source table into the project table with a "sys_" prefix, e.g. qd_fbk
    ''' into sys_qd_fbk, in array order, each as a full replace.
    ''' </summary>
    Private Sub LoadQDK()
        Dim tablenames(3) As String
        tablenames(0) = "qd_fbk"
        tablenames(1) = "qd_xmtz"
        tablenames(2) = "qd_zyk"
        tablenames(3) = "qdk"
        Dim i As Integer
        Dim ds As DataSet
        Dim tablename As String
        For i = 0 To tablenames.Length - 1
            ds = Nothing
            tablename = tablenames(i)
            LoadData(tablename, ds)
            InsertData(ds, tablename)
        Next

    End Sub
    ''' <summary>
    ''' The first three tables copy by column position; dek goes through InsertDatadek, which maps
    ''' columns by name.
    ''' </summary>
    Private Sub LoadDEK()
        Dim tablenames(2) As String
        tablenames(0) = "de_chapter"
        tablenames(1) = "de_sector"
        tablenames(2) = "de_item"
        Dim i As Integer
        Dim ds As DataSet
        Dim tablename As String
        For i = 0 To tablenames.Length - 1
            ds = Nothing
            tablename = tablenames(i)
            LoadData(tablename, ds)
            InsertData(ds, tablename)
        Next
        ds = Nothing
        LoadData("dek", ds)
        InsertDatadek(ds)
    End Sub
    ''' <summary>
    ''' The table name is concatenated into the SQL; only the constant names in LoadQDK and LoadDEK
    ''' reach it.
    ''' </summary>
    Private Sub LoadData(ByVal tablename As String, ByRef ds As DataSet)
        Dim da As OleDb.OleDbDataAdapter
        Dim Sql As String = ""
        Sql = "select * from " & tablename
        Olecmd.CommandText = Sql
        da = New OleDb.OleDbDataAdapter(Olecmd)
        ds = New DataSet
        da.Fill(ds)
    End Sub
    ''' <summary>
    ''' Deletes all rows of the sys_ table, then inserts each source row with one "?" per source
    ''' column. The values are positional, so the source table's column count and order must match
    ''' the target's.
    ''' </summary>
    Private Sub InsertData(ByVal ds As DataSet, ByVal tablename As String)
        Dim colCount As Integer
        Dim tablerow As DataRow
        Dim sql As String
        sql = "delete from sys_" & tablename
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, , "删除出错")
        colCount = ds.Tables(0).Columns.Count
        Dim paralist As String = ""
        Dim i As Integer, j As Integer
        For i = 0 To colCount - 1
            paralist = paralist & "?,"
        Next
        ' Drops the trailing comma, e.g. three columns give "?,?,?"; with zero columns the string
        ' is empty and Substring(0,-1) throws.
        paralist = paralist.Substring(0, paralist.Length - 1)
        sql = "insert into sys_" & tablename & " values(" & paralist & ")"
        g_db.SqlParameters.Clear()

        For Each tablerow In ds.Tables(0).Rows
            g_db.SqlParameters.Clear()
            For j = 0 To colCount - 1
                g_db.SqlParameters.Add(tablerow.Item(j))
            Next
            ' A failed row shows an empty message box and the loop goes on to the next row.
            If g_db.ExecSQLPara(sql) = False Then
                MsgBox("")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces sys_dek with twelve values per source row taken by column name, so the source must
    ''' have every named column or Item throws.
    ''' </summary>
    Private Sub InsertDatadek(ByVal ds As DataSet)
        Dim colCount As Integer
        Dim tablerow As DataRow
        Dim sql As String
        sql = "delete from sys_dek"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, , "删除出错")
        colCount = ds.Tables(0).Columns.Count
        sql = "insert into sys_dek values( ?,?,?,?,?,?,?,?,?,?,?,? )"
        For Each tablerow In ds.Tables(0).Rows
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(tablerow.Item("Chapter_NO"))
            g_db.SqlParameters.Add(tablerow.Item("Chapter"))
            g_db.SqlParameters.Add(tablerow.Item("Sector_NO"))
            g_db.SqlParameters.Add(tablerow.Item("Sector"))
            g_db.SqlParameters.Add(tablerow.Item("Item_NO"))
            g_db.SqlParameters.Add(tablerow.Item("Item"))
            ' The seventh position is always 0 rather than a source value.
            g_db.SqlParameters.Add(0)
            g_db.SqlParameters.Add(tablerow.Item("DE_ID"))
            g_db.SqlParameters.Add(tablerow.Item("DE_no"))
            g_db.SqlParameters.Add(tablerow.Item("DE_na"))
            g_db.SqlParameters.Add(tablerow.Item("DE_dw"))
            g_db.SqlParameters.Add(tablerow.Item("DE_SX"))
            g_db.ExecSQLPara(sql)

        Next
    End Sub
#End Region
End Class
