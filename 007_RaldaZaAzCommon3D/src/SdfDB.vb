' Wraps one SQL Server Compact connection and a single shared command behind ISqlDB. Open discards
' any earlier connection, opens the file and starts a transaction; every later command runs inside
' it until a commit or rollback, each of which immediately begins the next transaction. Parameters
' are positional: each ? in the SQL is rewritten in order to @p1, @p2 and so on, with values taken
' from the queued SQLParameters list (QueryInterfacePara, ExecuteSQLCommand, GetTable,
' GetTableBySql) or from arguments (ExecuteQuerySQL, ExecuteNonQuerySQL). GetTable, GetTableBySql
' and ExecuteQuerySQL all reuse one DataSet, whose tables are removed before each fill.
Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports RaldaZa.NetExtension.[Interface]

Public Class SdfDB
    Implements ISqlDB

    Private dbCommand As SqlCeCommand
    Private ReadOnly dtQuery As New DataSet
    ''' <summary>
    ''' Values queued for the next QueryInterfacePara or ExecuteSQLCommand, matched to ? markers
    ''' left to right; those methods clear it in Finally whether they succeed or fail.
    ''' </summary>
    Private ReadOnly _sqlParameters As New ArrayList

    Private _connection As SqlCeConnection

    Public ReadOnly Property Connection As SqlCeConnection
        Get
            Return _connection
        End Get
    End Property

    Public ReadOnly Property SQLParameters As ArrayList
        Get
            Return _sqlParameters
        End Get
    End Property

    ''' <summary>
    ''' Returns False on any exception, with no message; the reason is lost.
    ''' </summary>
    Public Function Open(ByVal dbPath As String, ByVal password As String) As Boolean

        Try
            ' Releases any earlier command and connection and empties the queued parameters and
            ' cached results, so one instance can be reopened on another file.
            Dispose()

            _connection = New SqlCeConnection()
            _connection.ConnectionString = String.Format("password={0};Data Source={1}",
                                                         password,
                                                         dbPath)
            _connection.Open()

            dbCommand = New SqlCeCommand
            dbCommand.Connection = _connection
            dbCommand.CommandType = CommandType.Text
            BeginTransaction()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each resource is checked for Nothing before release and then set to Nothing, so a repeat
    ''' call, or one before Open, only clears the two collections.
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
    ''' Needs an open connection and an existing command, i.e. a successful Open; the transaction is
    ''' attached to the shared command only.
    ''' </summary>
    Public Sub BeginTransaction()
        dbCommand.Transaction = _connection.BeginTransaction()
    End Sub
    ''' <summary>
    ''' Commits, then starts a new transaction at once so later commands are never left outside one.
    ''' </summary>
    Public Sub CommitTransaction()
        dbCommand.Transaction.Commit()
        BeginTransaction()
    End Sub

    ''' <summary>
    ''' Builds the field list by prefixing each name with a comma and dropping the first character:
    ''' fields A and B give ",A,B", then "Select A,B From T"; no fields give "Select * From T".
    ''' Returns Nothing when the query fails (after a message box) or yields no table.
    ''' </summary>
    Public Function GetTable(tableName As String, ParamArray fieldNams() As String) As DataTable _
        Implements ISqlDB.GetTable
        Dim sqlCommand As String = Nothing

        If fieldNams.Length = 0 Then
            sqlCommand = "Select * From " & tableName
        Else
            For Each field As String In fieldNams
                sqlCommand &= "," & field
            Next
            sqlCommand = "Select " & Mid(sqlCommand, 2) & " From " & tableName
        End If

        If QueryInterfacePara(sqlCommand, dtQuery, "加载表""" & tableName & """数据失败。") AndAlso dtQuery.Tables.Count > 0 Then
            Return dtQuery.Tables(0)
        End If
        Return Nothing
    End Function

    Public Function GetTableBySql(sqlCmd As String) As DataTable Implements ISqlDB.GetTableBySql
        If QueryInterfacePara(sqlCmd, dtQuery, "执行数据库查询失败。") AndAlso dtQuery.Tables.Count > 0 Then
            Return dtQuery.Tables(0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Discards all uncommitted work of the current transaction, not just the last statement, then
    ''' starts a fresh one.
    ''' </summary>
    Public Sub RollbackTransaction()
        dbCommand.Transaction.Rollback()
        BeginTransaction()
    End Sub

    Public Function QueryInterfacePara(ByVal sSql As String, ByRef pRowSet As DataSet, ByVal sErrInfo As String) As Boolean
        Dim ReConnected As Boolean = False
        Dim i As Integer
        Dim queuedValues As New ArrayList(SQLParameters)
        Dim originalSql As String = sSql
Re:     QueryInterfacePara = False
        i = 1
        sSql = originalSql
        Try
            dbCommand.Parameters.Clear()
            For Each item In queuedValues
                sSql = sSql.Substring(0, sSql.IndexOf("?")) & "@p" & i & sSql.Substring(sSql.IndexOf("?") + 1)
                dbCommand.Parameters.AddWithValue("@p" & i, item)
                i += 1
            Next
            dbCommand.CommandText = sSql

            Dim adapter As SqlCeDataAdapter = New SqlCeDataAdapter(dbCommand)
            If pRowSet Is Nothing Then
                pRowSet = New DataSet
            Else
                pRowSet.Tables.Clear()
            End If

            adapter.Fill(pRowSet)
            Return True
        Catch ex As Exception
            ' Only a closed connection leads to a retry; ReConnected allows one extra attempt, and
            ' the reopen and new transaction happen even when no retry remains.
            If _connection.State = ConnectionState.Closed Then
                _connection.Open()
                BeginTransaction()
                If ReConnected = False Then
                    ReConnected = True
                    GoTo Re
                End If
            End If

            RollbackTransaction()

            MessageBox.Show(sErrInfo & ex.Message, "数据操作", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Finally also runs when GoTo leaves the Catch for the retry, which is why the values
            ' were copied into queuedValues before the first pass.
            SQLParameters.Clear()
        End Try
    End Function
    ''' <summary>
    ''' Same bind-and-retry flow, but fills a fresh DataSet each pass and returns its first table;
    ''' pRowSet is assigned only after Fill succeeds, and a result with no table takes the error
    ''' path.
    ''' </summary>
    Public Function QueryInterfacePara(ByVal sSql As String, ByRef pRowSet As DataTable, ByVal sErrInfo As String) As Boolean Implements ISqlDB.QueryInterfacePara
        Dim ReConnected As Boolean = False
        Dim i As Integer
        Dim tableSet As DataSet
        Dim queuedValues As New ArrayList(SQLParameters)
        Dim originalSql As String = sSql
Re:     QueryInterfacePara = False
        i = 1
        sSql = originalSql
        tableSet = New DataSet
        Try
            dbCommand.Parameters.Clear()
            For Each item In queuedValues
                sSql = sSql.Substring(0, sSql.IndexOf("?")) & "@p" & i & sSql.Substring(sSql.IndexOf("?") + 1)
                dbCommand.Parameters.AddWithValue("@p" & i, item)
                i += 1
            Next
            dbCommand.CommandText = sSql

            Dim adapter As SqlCeDataAdapter = New SqlCeDataAdapter(dbCommand)
            adapter.Fill(tableSet)
            pRowSet = tableSet.Tables(0)

            Return True
        Catch ex As Exception
            If _connection.State = ConnectionState.Closed Then
                _connection.Open()
                BeginTransaction()
                If ReConnected = False Then
                    ReConnected = True
                    GoTo Re
                End If
            End If
            RollbackTransaction()

            MessageBox.Show(sErrInfo & ex.Message, "数据操作", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            SQLParameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' 修改，插入或删除一个信息到表达
    ''' </summary>
    ''' <param name="Sql">sql语句</param>
    ''' <param name="commit">true,马上执行 false放入缓存</param>
    Public Function ExecuteSQLCommand(ByVal sql As String, ByVal commit As Boolean,
                                      ByVal errMsg As String) As Boolean Implements ISqlDB.ExecuteSQLCommand
        ' Same bind-and-retry flow as QueryInterfacePara but runs without reading rows; with
        ' commit False the change stays in the open transaction, and any later rollback on this
        ' instance discards it.
        Dim ReConnected As Boolean = False
        Dim i As Integer
        Dim queuedValues As New ArrayList(SQLParameters)
        Dim originalSql As String = sql
Re:     ExecuteSQLCommand = False
        i = 1
        sql = originalSql
        Try
            dbCommand.Parameters.Clear()
            For Each item In queuedValues
                sql = sql.Substring(0, sql.IndexOf("?")) & "@p" & i & sql.Substring(sql.IndexOf("?") + 1)
                dbCommand.Parameters.AddWithValue("@p" & i, item)
                i += 1
            Next

            dbCommand.CommandText = sql
            dbCommand.ExecuteNonQuery()
            If commit Then
                CommitTransaction()
            End If

            Return True

        Catch ex As Exception
            If _connection.State = ConnectionState.Closed Then
                _connection.Open()
                BeginTransaction()
                If ReConnected = False Then
                    ReConnected = True
                    GoTo Re
                End If
            End If
            RollbackTransaction()
            MessageBox.Show(errMsg & ex.Message, "数据操作", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            SQLParameters.Clear()
        End Try
    End Function
    ''' <summary>
    ''' Accepts only text whose first seven characters are "SELECT " in any case; shorter text
    ''' throws from Substring, and leading spaces cause a rejection.
    ''' </summary>
    Public Function ExecuteQuerySQL(sqlQuery As String) As DataTable Implements ISqlDB.ExecuteQuerySQL
        Dim selectCondition As String = sqlQuery.Substring(0, 7)
        If selectCondition.ToUpper() <> "SELECT " Then
            Throw New Exception($"""{sqlQuery}""不是查询性SQL语句，该函数仅支持""Select * From XXX""类型的SQL语句！")
        End If

        ' Uses parameters already bound on dbCommand by the overloads below; SQLParameters is not
        ' read here.
        dbCommand.CommandText = sqlQuery
        Dim sdvAdapter As New SqlCeDataAdapter(dbCommand)
        dtQuery.Tables.Clear()
        Try
            sdvAdapter.Fill(dtQuery)
        Finally
            dbCommand.Parameters.Clear()
        End Try

        If dtQuery.Tables.Count > 0 Then
            Return dtQuery.Tables(0)
        Else
            Return Nothing
        End If
    End Function
    Public Function ExecuteQuerySQL(sqlQuery As String, parameters As IEnumerable(Of Object)) As DataTable _
        Implements ISqlDB.ExecuteQuerySQL
        Dim i As Integer = 1
        Dim index As Integer = 0
        For Each item In parameters
            index = sqlQuery.IndexOf("?"c)
            sqlQuery = sqlQuery.Substring(0, index) & "@p" & i & sqlQuery.Substring(index + 1)
            dbCommand.Parameters.AddWithValue("@p" & i.ToString(), item)
            i += 1
        Next

        Return ExecuteQuerySQL(sqlQuery)
    End Function
    Public Function ExecuteQuerySQL(sqlQuery As String, ParamArray parameters() As Object) As DataTable _
        Implements ISqlDB.ExecuteQuerySQL
        Dim paras As New List(Of Object)(parameters.Length)
        paras.AddRange(parameters)
        Return ExecuteQuerySQL(sqlQuery, paras)
    End Function

    ''' <summary>
    ''' Rejects text starting with "SELECT "; an execution error rolls back the whole open
    ''' transaction and returns 0 with no message, so 0 can mean failure or no affected rows.
    ''' </summary>
    Public Function ExecuteNonQuerySQL(sqlNonQuery As String,
                                       commit As Boolean) As Integer _
        Implements ISqlDB.ExecuteNonQuerySQL
        Dim selectCondition As String = sqlNonQuery.Substring(0, 7)
        If selectCondition.ToUpper() = "SELECT " Then
            Throw New Exception($"""{sqlNonQuery}""是查询性SQL语句，该函数仅支持执行非查询性SQL语句，要执行查询性SQL语句使用""ExecuteQuerySQL()""函数！")
        End If

        Try
            dbCommand.CommandText = sqlNonQuery
            Dim count As Integer = dbCommand.ExecuteNonQuery()
            If commit Then CommitTransaction()
            Return count
        Catch ex As Exception
            RollbackTransaction()
            Return 0
        Finally
            dbCommand.Parameters.Clear()
        End Try

    End Function
    Public Function ExecuteNonQuerySQL(sqlNonQuery As String, commit As Boolean,
                                       parameters As IEnumerable(Of Object)) As Integer _
        Implements ISqlDB.ExecuteNonQuerySQL
        Dim i As Integer = 1
        Dim index As Integer = 0
        For Each item In parameters
            index = sqlNonQuery.IndexOf("?"c)
            sqlNonQuery = sqlNonQuery.Substring(0, index) & "@p" & i & sqlNonQuery.Substring(index + 1)
            dbCommand.Parameters.AddWithValue("@p" & i.ToString(), item)
            i += 1
        Next

        Return ExecuteNonQuerySQL(sqlNonQuery, commit)
    End Function
    Public Function ExecuteNonQuerySQL(sqlNonQuery As String, commit As Boolean,
                                       ParamArray parameters() As Object) As Integer _
        Implements ISqlDB.ExecuteNonQuerySQL
        Dim paras As New List(Of Object)(parameters.Length)
        paras.AddRange(parameters)
        Return ExecuteNonQuerySQL(sqlNonQuery, commit, paras)
    End Function

    ''' <summary>
    ''' Clears any caller-queued values, queues the name (Nothing becomes an empty string) and looks
    ''' it up in INFORMATION_SCHEMA.TABLES; True only when at least one row matches.
    ''' </summary>
    Public Function IsTableName(tableName As String) As Boolean Implements ISqlDB.IsTableName
        Dim rowSet As New DataSet
        Dim sqlText As String = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = ?"
        SQLParameters.Clear()
        SQLParameters.Add(If(tableName, String.Empty))
        If Not QueryInterfacePara(sqlText, rowSet, "查询数据库表名失败") Then
            Return False
        Else
            Return rowSet.Tables(0).Rows.Count > 0
        End If
    End Function
End Class
