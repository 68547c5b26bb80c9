' Writes calculation-rule parameters from in-memory Collections into a Jet .mdb database through
' OLE DB. It can do a full rewrite into a new file or a per-pid update of an existing file. SaveAs
' copies a template database to the chosen path and, only if that copy happens, Entermbd empties
' five tables and reinserts every stored object. Save runs Updatambd instead, which deletes and
' reinserts the rows of each pid listed in the change collection, then empties that collection.
' Both paths share the ParamCol and DataChangeParam fields and bind their values through
' ExecuteInsert.
Imports System.Data.OleDb
Imports System.IO

Public Class CalRuleParamClass
    ''' <summary>
    ''' Keyed by table name, each entry is a Collection of row objects. Entermbd reads them by
    ''' position and Updatambd by the pid as a string key. For sys_cpt_count, each entry is itself a
    ''' Collection of sys_cpt_count objects.
    ''' </summary>
    Dim ParamCol As Collection
    ''' <summary>
    ''' Keyed by table name, each entry lists the pids whose rows changed, so Save rewrites only
    ''' those pids.
    ''' </summary>
    Dim DataChangeParam As Collection

    ''' <summary>
    ''' Only tables named in changParam that have at least one pid are touched. The field holds the
    ''' caller's own Collection reference, so the Clear afterwards empties the collection the caller
    ''' passed in.
    ''' </summary>
    Public Sub Save(ByVal dbname As String, ByVal param As Collection, ByVal changParam As Collection)
        ParamCol = param
        DataChangeParam = changParam
        Updatambd(dbname)
        ' This runs only after Updatambd returns, so if Updatambd throws, the change list stays
        ' filled.
        DataChangeParam.Clear()
    End Sub
    Public Sub SaveAs(ByVal dbname As String, ByVal param As Collection)
        ParamCol = param
        ' When the file already exists, nothing happens beyond the message box shown by
        ' CreateMdbData, so an existing database is not overwritten on this path.
        If CreateMdbData(dbname) = False Then

        Else
            Entermbd(dbname)
        End If


    End Sub

    ''' <summary>
    ''' Returns True after copying the template. dbname must contain a backslash, because a
    ''' LastIndexOf result of -1 would make Substring(0, -1) throw.
    ''' </summary>
    Private Function CreateMdbData(ByVal dbname As String) As Boolean
        If File.Exists(dbname) = True Then
            MsgBox("该文件名已存在！")
            Return False
        Else
            Dim strtmp As String
            strtmp = dbname
            ' Example: D:\proj\a.mdb gives base name a, ProjectPath D:\proj and copy target
            ' D:\proj\a.mdb. dbname must end in .mdb for the target to equal the file Entermbd
            ' then opens.
            strtmp = strtmp.Substring(strtmp.LastIndexOf("\") + 1).Replace(".mdb", "")

            PubProc.ProjectPath = dbname.Substring(0, dbname.LastIndexOf("\"c))
            PubProc.ProjectPath = dbname.Substring(0, dbname.LastIndexOf("\"c))
            ' CreateDirectory does nothing if the folder already exists. ProjectPath stays set to
            ' this folder for any other code that reads it.
            Directory.CreateDirectory(PubProc.ProjectPath)

            File.Copy(PubProc.SysPath & "\data\default\CalRule.mdb", PubProc.ProjectPath & "\" & strtmp & ".mdb")

            Return True
        End If
    End Function

    ''' <summary>
    ''' OLE DB binds ? placeholders by position, not by name, so the values must follow the table's
    ''' column order. A Nothing value is stored as an empty string, while boxed Integer arguments
    ''' are never Nothing.
    ''' </summary>
    Private Sub ExecuteInsert(ByVal cmd As OleDbCommand, ByVal sql As String, ByVal ParamArray values() As Object)
        cmd.CommandText = sql
        cmd.Parameters.Clear()
        For Each value As Object In values
            cmd.Parameters.AddWithValue("?", If(value, ""))
        Next
        cmd.ExecuteNonQuery()
        ' Clearing again leaves the shared command with no parameters, so the unparameterised
        ' delete statements that reuse it run as plain text.
        cmd.Parameters.Clear()
    End Sub

    ''' <summary>
    ''' Full rewrite: each of the five tables is emptied and then refilled from ParamCol in
    ''' collection order. A table key missing from ParamCol makes the Collection lookup throw. No
    ''' transaction is used, so any tables already rewritten stay rewritten.
    ''' </summary>
    Private Sub Entermbd(ByVal sroucedbname As String)
        Dim connectionStr As System.String
        connectionStr = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & sroucedbname
        Using OleDbCn As New OleDbConnection()

        OleDbCn.ConnectionString = connectionStr
        OleDbCn.Open()
        Dim Cmd1 As New OleDb.OleDbCommand
        Cmd1.CommandType = CommandType.Text
        Cmd1.Connection = OleDbCn

        Dim colparam As Collection

        Dim sql As System.String
        sql = ""
        sql = "delete from sys_cpt_Default_condition "
        Cmd1.CommandText = sql
        Cmd1.ExecuteNonQuery()
        colparam = ParamCol("sys_cpt_Default_condition")

        Dim index As Integer
        ' VB Collections are 1-based, hence 1 To Count. An empty collection leaves the table empty
        ' after the delete.
        For index = 1 To colparam.Count
            Dim sysobj As sys_cpt_Default_condition
            sysobj = colparam(index)
            ' The insert has no column list, so the two values must match the table's column
            ' order.
            sql = "insert into sys_cpt_Default_condition values(?,?)"
            ExecuteInsert(Cmd1, sql, sysobj.pid, sysobj.condition)
        Next

        sql = "delete from sys_cpt_Default_condition2 "
        Cmd1.CommandText = sql
        Cmd1.ExecuteNonQuery()
        colparam = ParamCol("sys_cpt_Default_condition2")

        For index = 1 To colparam.Count
            Dim sysobj As sys_cpt_Default_condition2
            sysobj = colparam(index)
            sql = "insert into sys_cpt_Default_condition2 values(?,?)"
            ExecuteInsert(Cmd1, sql, sysobj.pid, sysobj.condition)
        Next


        sql = "delete from sys_cpt_Default_countrule"
        Cmd1.CommandText = sql
        Cmd1.ExecuteNonQuery()
        colparam = ParamCol("sys_cpt_Default_countrule")

        For index = 1 To colparam.Count
            Dim sysobj As sys_cpt_Default_countrule
            sysobj = colparam(index)
            sql = "insert into sys_cpt_Default_countrule values(?,?)"
            ExecuteInsert(Cmd1, sql, sysobj.pid, sysobj.calcrule)
        Next

        sql = "delete from sys_cpt_count "
        Cmd1.CommandText = sql
        Cmd1.ExecuteNonQuery()
        colparam = ParamCol("sys_cpt_count")

        ' Each sys_cpt_count entry is a nested Collection of rows, so two loops flatten it. Each
        ' row supplies its own pid.
        For index = 1 To colparam.Count
            Dim col1 As Collection
            col1 = colparam(index)
            For Each sysobj As sys_cpt_count In col1

                Dim pid As Integer
                Dim id As Integer
                Dim name As System.String
                Dim condition As Integer

                pid = sysobj.pid
                id = sysobj.id
                name = sysobj.name
                condition = sysobj.condition
                sql = "insert into sys_cpt_count values(?,?,?,?)"

                ExecuteInsert(Cmd1, sql, pid, id, name, condition)
            Next
        Next

        sql = "delete from sys_cpt_count_proper "
        Cmd1.CommandText = sql
        Cmd1.ExecuteNonQuery()
        colparam = ParamCol("sys_cpt_count_proper")

        For index = 1 To colparam.Count

            Dim sysobj As sys_cpt_count_proper
            sysobj = colparam(index)
            sql = "insert into sys_cpt_count_proper values(?,?,?,?,?)"
            ' Column order here is id then pid, unlike the other tables, where pid comes first.
            ExecuteInsert(Cmd1, sql, sysobj.id, sysobj.pid, sysobj.Unit, sysobj.isAddfloor, sysobj.KeyWord)
        Next

        End Using
    End Sub

    ''' <summary>
    ''' Partial update: each table with a non-empty pid list in DataChangeParam has each listed
    ''' pid's rows deleted and rewritten from ParamCol, looked up by CStr(pid). Rows of unlisted
    ''' pids and tables are left as they are.
    ''' </summary>
    Private Sub Updatambd(ByVal sroucedbname As String)
        Dim connectionStr As System.String
        connectionStr = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & sroucedbname
        Using OleDbCn As New OleDbConnection()

        OleDbCn.ConnectionString = connectionStr
        OleDbCn.Open()
        Dim Cmd1 As New OleDb.OleDbCommand
        Cmd1.CommandType = CommandType.Text
        Cmd1.Connection = OleDbCn

        Dim colparam As Collection
        colparam = Nothing

        Dim sql As System.String
        sql = ""
        Dim colpid As Collection
        Dim index As Integer

        If DataChangeParam.Contains("sys_cpt_Default_condition") Then
            colpid = DataChangeParam("sys_cpt_Default_condition")
            If colpid.Count > 0 Then
                index = 0

                colparam = ParamCol("sys_cpt_Default_condition")
                ' The Integer loop variable converts each stored pid. For example, pid 12 builds
                ' "where pid=12" and looks up key "12".
                For Each index In colpid

                    Dim sysobj1 As sys_cpt_Default_condition
                    sysobj1 = colparam(CStr(index))

                    ' Deleting and then inserting replaces the row without an UPDATE. The pid is
                    ' an Integer, so the concatenated text is only a number.
                    sql = "delete from sys_cpt_Default_condition  where pid=" & index
                    Cmd1.CommandText = sql
                    Cmd1.ExecuteNonQuery()

                    sql = "insert into sys_cpt_Default_condition values(?,?)"
                    ' The pid written is the loop value, not sysobj1.pid.
                    ExecuteInsert(Cmd1, sql, index, sysobj1.condition)

                Next
            End If
        End If
        If DataChangeParam.Contains("sys_cpt_Default_countrule") Then
            colpid = DataChangeParam("sys_cpt_Default_countrule")
            If colpid.Count > 0 Then
                index = 0

                colparam = ParamCol("sys_cpt_Default_countrule")
                For Each index In colpid

                    Dim sysobj As sys_cpt_Default_countrule
                    sysobj = colparam(CStr(index))

                    sql = "delete from sys_cpt_Default_countrule  where pid=" & index
                    Cmd1.CommandText = sql
                    Cmd1.ExecuteNonQuery()

                    sql = "insert into sys_cpt_Default_countrule values(?,?)"
                    ExecuteInsert(Cmd1, sql, index, sysobj.calcrule)

                Next
            End If
        End If
        If DataChangeParam.Contains("sys_cpt_Default_condition2") Then
            colpid = DataChangeParam("sys_cpt_Default_condition2")
            If colpid.Count > 0 Then
                index = 0

                colparam = ParamCol("sys_cpt_Default_condition2")
                For Each index In colpid

                    Dim sysobj As sys_cpt_Default_condition2
                    sysobj = colparam(CStr(index))

                    sql = "delete from sys_cpt_Default_condition2  where pid=" & index
                    Cmd1.CommandText = sql
                    Cmd1.ExecuteNonQuery()

                    sql = "insert into sys_cpt_Default_condition2 values(?,?)"
                    ExecuteInsert(Cmd1, sql, index, sysobj.condition)

                Next
            End If
        End If
        If DataChangeParam.Contains("sys_cpt_count_proper") Then
            colpid = DataChangeParam("sys_cpt_count_proper")
            If colpid.Count > 0 Then
                index = 0

                colparam = ParamCol("sys_cpt_count_proper")
                Dim id As Integer
                Dim condition As Integer
                Dim Unit As System.String
                Dim KeyWord As System.String

                For Each index In colpid

                    sql = "delete from sys_cpt_count_proper where pid=" & index
                    Cmd1.CommandText = sql
                    Cmd1.ExecuteNonQuery()

                    colparam = ParamCol("sys_cpt_count_proper")

                    Dim sysobj As sys_cpt_count_proper
                    sysobj = colparam(CStr(index))

                    id = sysobj.id
                    Unit = sysobj.Unit
                    KeyWord = sysobj.KeyWord
                    ' isAddfloor passes through an Integer variable, so it is converted to Integer
                    ' before binding.
                    condition = sysobj.isAddfloor
                    sql = "insert into sys_cpt_count_proper values(?,?,?,?,?)"
                    ' The order id, pid, Unit, isAddfloor, KeyWord matches the full-rewrite insert
                    ' in Entermbd.
                    ExecuteInsert(Cmd1, sql, id, index, Unit, condition, KeyWord)

                Next
            End If
        End If
        If DataChangeParam.Contains("sys_cpt_count") Then
            colpid = DataChangeParam("sys_cpt_count")
            If colpid.Count > 0 Then
                index = 0

                colparam = ParamCol("sys_cpt_count")
                Dim col1 As Collection
                Dim id As Integer
                Dim condition As Integer
                Dim name As System.String

                For Each index In colpid

                    ' One delete removes every row of the pid. The nested Collection under that
                    ' pid's key then supplies all replacement rows, each written with the loop pid
                    ' rather than the object's own pid.
                    sql = "delete from sys_cpt_count where pid=" & index
                    Cmd1.CommandText = sql
                    Cmd1.ExecuteNonQuery()

                    colparam = ParamCol("sys_cpt_count")
                    col1 = colparam(CStr(index))
                    For Each sysobj As sys_cpt_count In col1
                        id = sysobj.id
                        name = sysobj.name
                        condition = sysobj.condition
                        sql = "insert into sys_cpt_count values(?,?,?,?)"
                        ExecuteInsert(Cmd1, sql, index, id, name, condition)
                    Next
                Next
            End If
        End If
        End Using
    End Sub


End Class
