' Wraps a SQL Server Compact (.sdf) database behind ISqlDB. Open builds a connection string, opens
' one connection and one reusable command, and at once starts a transaction that the command
' carries. Every query or statement then runs through that single command and transaction, and
' CommitTransaction and RollbackTransaction each start the next transaction right after ending the
' current one. Parameters reach the command in one of two ways: from the shared SQLParameters
' queue, which QueryInterfacePara and ExecuteSQLCommand consume, or from the ExecuteQuerySQL and
' ExecuteNonQuerySQL overloads, which rewrite each "?" into @p1, @p2 and so on. Result tables come
' from the shared dtQuery data set, which each query refills.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports RaldaZa.NetExtension.Interface
Imports System.Data.SqlServerCe

Public Class SdfDB
    Implements ISqlDB

    ''' <summary>
    ''' Single command reused by every method. It holds the current transaction, and it holds the
    ''' parameters an overload binds before the call it delegates to.
    ''' </summary>
    Private dbCommand As SqlCeCommand
    ''' <summary>
    ''' Shared result set. GetTable, GetTableBySql and ExecuteQuerySQL clear its tables and refill
    ''' it, so a returned DataTable is detached by the next query, and Dispose empties the rows of
    ''' whatever table it still holds.
    ''' </summary>
    Private ReadOnly dtQuery As New DataSet
    Private ReadOnly _sqlParameters As New ArrayList()

    Private _connection As SqlCeConnection
    Public ReadOnly Property Connection() As SqlCeConnection
        Get
            Return _connection
        End Get
    End Property

    Private _dataSourcePath As String = ""
    Public ReadOnly Property DataSourcePath() As String Implements ISqlDB.DataSourcePath
        Get
            Return _dataSourcePath
        End Get
    End Property

    ''' <summary>
    ''' True until Open creates a connection, and true again after Dispose releases it.
    ''' </summary>
    Public ReadOnly Property IsNullConnection() As Boolean
        Get
            Return _connection Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Closes any earlier connection first, so a second Open replaces it. Any exception while
    ''' connecting yields False, and the path is still recorded.
    ''' </summary>
    Public Function Open(ByVal dbPath As String, password As String) As Boolean Implements ISqlDB.Open
        Try
            _dataSourcePath = dbPath

            Dispose()

            _connection = New SqlCeConnection()

            _connection.ConnectionString = GetConnectionString(dbPath, password)

            _connection.Open()

            ' Every query method dereferences dbCommand and its transaction, so Open must have
            ' succeeded before any of them is called.
            dbCommand = New SqlCeCommand()
            dbCommand.Connection = _connection
            dbCommand.CommandType = CommandType.Text

            '开启事务
            BeginTransaction()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function GetConnectionString(databaseFile As String, password As String) As String
        Dim connectionString As String = "Data Source=" & databaseFile

        If Not String.IsNullOrEmpty(password) Then
            connectionString &= "; Password=" & password
        End If

        Dim maxSize As Long = 0
        Try
            ' File length in bytes divided by 1,000,000 and rounded, so roughly megabytes. If the
            ' file cannot be read, the size stays 0.
            maxSize = CLng(New FileInfo(databaseFile).Length / 1000000)
        Catch
        End Try
        ' Example: a 2,500,000,000-byte file gives 2500, which is over 1024, so both limits become
        ' 2600. A file over 3072 gets 4096, and anything up to 1024, including an unreadable file,
        ' gets 1024.
        If maxSize > 3 * 1024 Then
            maxSize = 4 * 1024
            connectionString &= String.Format(";Temp File Max Size ={0}; Max Database Size={1}", maxSize, maxSize)
        ElseIf maxSize > 1 * 1024 Then
            maxSize += 100
            connectionString &= String.Format(";Temp File Max Size ={0}; Max Database Size={1}", maxSize, maxSize)
        Else
            connectionString &= ";Temp File Max Size =1024; Max Database Size=1024"
        End If

        Return connectionString
    End Function

    ''' <summary>
    ''' Open also calls this to reset state. It clears result rows and queued parameters before
    ''' releasing the command and connection.
    ''' </summary>
    Public Sub Dispose()
        dtQuery.Clear()
        _sqlParameters.Clear()

        If dbCommand IsNot Nothing Then
            dbCommand.Dispose()
            dbCommand = Nothing
        End If

        If _connection IsNot Nothing Then
            _connection.Close()
            _connection.Dispose()
            _connection = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Replaces the command's transaction. This needs an open connection and an existing dbCommand.
    ''' </summary>
    Public Sub BeginTransaction() Implements ISqlDB.BeginTransaction
        dbCommand.Transaction = _connection.BeginTransaction()
    End Sub

    ''' <summary>
    ''' A new transaction begins immediately, so later statements on dbCommand still run inside one.
    ''' </summary>
    Public Sub CommitTransaction() Implements ISqlDB.CommitTransaction
        dbCommand.Transaction.Commit()
        ' 解决链接失效的问题
        BeginTransaction()
    End Sub

    ''' <summary>
    ''' Example: fields "A" and "B" build ",A,B", and Mid from position 2 drops the leading comma,
    ''' giving "Select A,B From T". Any values waiting in SQLParameters are bound to "?" marks in
    ''' this text and consumed.
    ''' </summary>
    Public Function GetTable(tableName As String, ParamArray fieldNams As String()) As DataTable Implements ISqlDB.GetTable
        Dim sql As String = Nothing
        If fieldNams.Length = 0 Then
            sql = "Select * From " & tableName
        Else
            For Each fieldNam As String In fieldNams
                sql &= "," & fieldNam
            Next
            sql = "Select " & Mid(sql, 2) & " From " & tableName
        End If

        ' Returns Nothing when the query fails (after the error box has been shown) or when it
        ' yields no table.
        If QueryInterfacePara(sql, dtQuery, "加载表""" & tableName & """数据失败。") Then
            If dtQuery.Tables.Count > 0 Then
                Return dtQuery.Tables(0)
            End If
        End If
        Return Nothing
    End Function

    Public Function GetTableBySql(sqlCmd As String) As DataTable Implements ISqlDB.GetTableBySql
        If QueryInterfacePara(sqlCmd, dtQuery, "执行数据库查询失败。") Then
            If dtQuery.Tables.Count > 0 Then
                Return dtQuery.Tables(0)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Also begins a new transaction, so the rollback discards every uncommitted change made since
    ''' the last commit by any method.
    ''' </summary>
    Public Sub RollbackTransaction() Implements ISqlDB.RollbackTransaction
        dbCommand.Transaction.Rollback()
        ' 解决链接失效的问题
        BeginTransaction()
    End Sub

    Public Function QueryInterfacePara(sSql As String, ByRef pRowSet As DataSet, sErrInfo As String) As Boolean Implements ISqlDB.QueryInterfacePara
        Dim reopen = False '是否链接已被关闭？
        ' The copy is needed because Finally clears SQLParameters even when the Catch jumps back
        ' to retry. The copy lets the second attempt rebind the same values.
        Dim queuedValues As New ArrayList(SQLParameters)
        Dim originalSql As String = sSql
Label1:
        ' Each attempt restarts from the unrewritten text, because the loop below replaces
        ' placeholders in sSql.
        sSql = originalSql
        Dim bResult As Boolean = False
        Try
            Dim nParaPos As Integer = 1
            dbCommand.Parameters.Clear()
            For Each objTemp In queuedValues
                ' Each value replaces the first remaining "?", so "A=? AND B=?" with two values
                ' becomes "A=@p1 AND B=@p2". The search is plain text, so a "?" inside a quoted
                ' literal also counts. If there are more values than marks, IndexOf returns -1,
                ' Substring throws, and control lands in the Catch.
                sSql = sSql.Substring(0, sSql.IndexOf("?")) & "@p" & nParaPos & sSql.Substring(sSql.IndexOf("?") + 1)
                dbCommand.Parameters.AddWithValue("@p" & nParaPos, objTemp)
                nParaPos += 1
            Next
            dbCommand.CommandText = sSql
            Dim oDaObject = New SqlCeDataAdapter(dbCommand)
            ' 解决dataset 重复添加表问题
            If pRowSet Is Nothing Then
                pRowSet = New DataSet()
            Else
                ' Dropping the old tables keeps Fill from adding a second table, so Tables(0)
                ' holds this query's result.
                pRowSet.Tables.Clear()
            End If

            oDaObject.Fill(pRowSet)

            bResult = True

        Catch ex As Exception
            ' 解决当数据库定时关闭时，无法恢复连接的问题
            If _connection.State = ConnectionState.Closed Then
                _connection.Open()
                '开启事务
                BeginTransaction()
                If Not reopen Then
                    reopen = True
                    GoTo Label1
                End If
            End If
            RollbackTransaction()

            MessageBox.Show(sErrInfo & ex.Message, "数据操作", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            SQLParameters.Clear()
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Uses the same parameter rewriting and one-time reconnect retry as QueryInterfacePara, but
    ''' runs a non-query. With commit False, the change stays in the pending transaction until a
    ''' later commit keeps it or a later rollback discards it.
    ''' </summary>
    Public Function ExecuteSQLCommand(sql As String, commit As Boolean, errMsg As String) As Boolean Implements ISqlDB.ExecuteSQLCommand
        Dim reopen = False '是否链接已被关闭？
        Dim queuedValues As New ArrayList(SQLParameters)
        Dim originalSql As String = sql
Label1:
        sql = originalSql
        Dim bResult As Boolean = False
        Try
            Dim nParaPos As Integer = 1
            dbCommand.Parameters.Clear()
            For Each objTemp In queuedValues
                sql = sql.Substring(0, sql.IndexOf("?")) & "@p" & nParaPos & sql.Substring(sql.IndexOf("?") + 1)
                dbCommand.Parameters.AddWithValue("@p" & nParaPos, objTemp)
                nParaPos += 1
            Next
            dbCommand.CommandText = sql

            dbCommand.ExecuteNonQuery()
            If commit Then CommitTransaction()

            bResult = True
        Catch ex As Exception
            ' 解决当数据库定时关闭时，无法恢复连接的问题
            If _connection.State = ConnectionState.Closed Then
                _connection.Open()
                '开启事务
                BeginTransaction()
                If Not reopen Then
                    reopen = True
                    GoTo Label1
                End If
            End If
            RollbackTransaction()
            MessageBox.Show(errMsg + ex.Message, "数据操作", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Finally
            SQLParameters.Clear()
        End Try
        Return bResult
    End Function

    Public Function ExecuteQuerySQL(sqlQuery As String) As DataTable Implements ISqlDB.ExecuteQuerySQL
        ' Accepts only text starting with "SELECT " (any case, no leading spaces); text shorter
        ' than seven characters makes Substring throw. Fill errors reach the caller without a
        ' rollback, and the parameters the overloads put on dbCommand are cleared either way.
        If sqlQuery.Substring(0, 7).ToUpper() <> "SELECT " Then
            Throw New Exception(String.Format("""{0}""不是查询性SQL语句，该函数仅支持""Select * From XXX""类型的SQL语句！", sqlQuery))
        End If
        dbCommand.CommandText = sqlQuery
        Dim adapter = New SqlCeDataAdapter(dbCommand)
        dtQuery.Tables.Clear()
        Try
            adapter.Fill(dtQuery)
        Finally
            dbCommand.Parameters.Clear()
        End Try
        If dtQuery.Tables.Count > 0 Then
            Return dtQuery.Tables(0)
        End If
        Return Nothing
    End Function

    Public Function ExecuteQuerySQL(sqlQuery As String, parameters As IEnumerable(Of Object)) As DataTable Implements ISqlDB.ExecuteQuerySQL
        Dim nParaPos As Integer = 1
        Dim idx = 0
        For Each p In parameters
            idx = sqlQuery.IndexOf("?"c)
            sqlQuery = sqlQuery.Substring(0, idx) & "@p" & nParaPos & sqlQuery.Substring(idx + 1)
            dbCommand.Parameters.AddWithValue("@p" & nParaPos.ToString(), p)
            nParaPos += 1
        Next
        Return ExecuteQuerySQL(sqlQuery)
    End Function

    ''' <summary>
    ''' Copies the array into a list to reach the IEnumerable overload.
    ''' </summary>
    Public Function ExecuteQuerySQL(sqlQuery As String, ParamArray parameters As Object()) As DataTable Implements ISqlDB.ExecuteQuerySQL
        Dim _par_list = New List(Of Object)(parameters.Length)
        _par_list.AddRange(parameters)
        Return ExecuteQuerySQL(sqlQuery, _par_list)
    End Function

    ''' <summary>
    ''' Rejects text starting with "SELECT ", and text shorter than seven characters throws. Returns
    ''' the affected-row count. On an execution error it rolls back and returns 0 without a message,
    ''' so 0 means either no rows changed or failure.
    ''' </summary>
    Public Function ExecuteNonQuerySQL(sqlNonQuery As String, commit As Boolean) As Integer Implements ISqlDB.ExecuteNonQuerySQL
        If sqlNonQuery.Substring(0, 7).ToUpper() = "SELECT " Then
            Throw New Exception(String.Format("""{0}""是查询性SQL语句，该函数仅支持执行非查询性SQL语句，要执行查询性SQL语句使用""ExecuteQuerySQL()""函数！", sqlNonQuery))
        End If

        Try
            dbCommand.CommandText = sqlNonQuery
            Dim i = dbCommand.ExecuteNonQuery()
            If commit Then CommitTransaction()
            Return i
        Catch ex As Exception
            RollbackTransaction()
            Return 0
        Finally
            dbCommand.Parameters.Clear()
        End Try
    End Function

    Public Function ExecuteNonQuerySQL(sqlNonQuery As String, commit As Boolean, parameters As IEnumerable(Of Object)) As Integer Implements ISqlDB.ExecuteNonQuerySQL
        Dim nParaPos As Integer = 1
        Dim idx = 0
        For Each p In parameters
            idx = sqlNonQuery.IndexOf("?"c)
            sqlNonQuery = sqlNonQuery.Substring(0, idx) & "@p" & nParaPos & sqlNonQuery.Substring(idx + 1)
            dbCommand.Parameters.AddWithValue("@p" & nParaPos.ToString(), p)
            nParaPos += 1
        Next
        Return ExecuteNonQuerySQL(sqlNonQuery, commit)
    End Function

    Public Function ExecuteNonQuerySQL(sqlNonQuery As String, commit As Boolean, ParamArray parameters As Object()) As Integer Implements ISqlDB.ExecuteNonQuerySQL
        Dim _par_list = New List(Of Object)(parameters.Length)
        _par_list.AddRange(parameters)
        Return ExecuteNonQuerySQL(sqlNonQuery, commit, _par_list)
    End Function

    ''' <summary>
    ''' Clears SQLParameters first, discarding any values the caller queued, then queues the name
    ''' (Nothing becomes an empty string) for the single "?".
    ''' </summary>
    Public Function IsTableName(tableName As String) As Boolean Implements ISqlDB.IsTableName
        Dim ds = New DataSet()
        Dim sql As String = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = ?"
        SQLParameters.Clear()
        SQLParameters.Add(If(tableName, String.Empty))

        If Not QueryInterfacePara(sql, ds, "查询数据库表名失败") Then
            Return False
        Else
            Return ds.Tables(0).Rows.Count > 0
        End If
    End Function

    ''' <summary>
    ''' Returns an empty list when the query fails, and skips empty names.
    ''' </summary>
    Public Function GetAllTableName() As List(Of String) Implements ISqlDB.GetAllTableName
        Dim ds = New DataSet()
        Dim sql As String = String.Format("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES ")
        SQLParameters.Clear()
        Dim nameList As New List(Of String)
        If Not QueryInterfacePara(sql, ds, "查询数据库表名失败") Then
            Return nameList
        Else
            If ds.Tables(0).Rows.Count > 0 Then
                For Each row As DataRow In ds.Tables(0).Rows
                    If Not String.IsNullOrEmpty(CStr(row.Item(0))) Then
                        nameList.Add(CStr(row.Item(0)))
                    End If
                Next
            End If
            Return nameList
        End If
    End Function

    ''' <summary>
    ''' Queue of values for QueryInterfacePara and ExecuteSQLCommand. Add the values in "?" order
    ''' before the call; both methods clear the queue when they finish, whether they succeed or not.
    ''' </summary>
    Public ReadOnly Property SQLParameters As ArrayList Implements ISqlDB.SQLParameters
        Get
            Return Me._sqlParameters
        End Get
    End Property

End Class
