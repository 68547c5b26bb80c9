Imports System.Data.SQLite
Imports RaldaZa.NetExtension.Interface

' The members of ISqlDB that SQLiteDB.vb does not hold: it was written against an earlier ISqlDB (its query and
' command overloads only), while its sibling SdfDB and the callers use these too. They work as SdfDB's do, over this
' class's one connection and command: values queued in SQLParameters are bound to the "?" marks in order.
Partial Public Class SQLiteDB

    Public ReadOnly Property DataSourcePath As String Implements ISqlDB.DataSourcePath
        Get
            Return FileName
        End Get
    End Property

    ''' <summary>
    ''' Opened through the interface the database is writable: its callers run commands on it.
    ''' </summary>
    Private Function OpenWritable(dbPath As String, password As String) As Boolean Implements ISqlDB.Open
        Return Open(dbPath, password, False)
    End Function

    Public Function GetTable(tableName As String, ParamArray fieldNames As String()) As DataTable Implements ISqlDB.GetTable
        Dim sql As String = "Select " & If(fieldNames.Length = 0, "*", String.Join(",", fieldNames)) & " From " & tableName
        Return GetTableBySql(sql)
    End Function

    Public Function GetTableBySql(sqlCmd As String) As DataTable Implements ISqlDB.GetTableBySql
        If QueryInterfacePara(sqlCmd, dtQuery, "执行数据库查询失败。") AndAlso dtQuery.Tables.Count > 0 Then
            Return dtQuery.Tables(0)
        End If
        Return Nothing
    End Function

    Public Function QueryInterfacePara(sSql As String, ByRef pRowSet As DataSet, sErrInfo As String) As Boolean Implements ISqlDB.QueryInterfacePara
        Try
            dbCommand.CommandText = BindParameters(sSql)
            If pRowSet Is Nothing Then pRowSet = New DataSet() Else pRowSet.Tables.Clear()
            Dim adapter As New SQLiteDataAdapter(dbCommand)
            adapter.Fill(pRowSet)
            Return True
        Catch ex As Exception
            MessageBox.Show(sErrInfo & ex.Message, "数据操作", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Finally
            dbCommand.Parameters.Clear()
        End Try
    End Function

    Public Function ExecuteSQLCommand(sql As String, commit As Boolean, errMsg As String) As Boolean Implements ISqlDB.ExecuteSQLCommand
        Try
            If _readOnly Then Throw New Exception("当前数据库以只读方式连接，无法执行非查询性SQL语句！")
            dbCommand.CommandText = BindParameters(sql)
            dbCommand.ExecuteNonQuery()
            If commit Then CommitTransaction()
            Return True
        Catch ex As Exception
            RollbackTransaction()
            MessageBox.Show(errMsg & ex.Message, "数据操作", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Finally
            dbCommand.Parameters.Clear()
        End Try
    End Function

    Public Function IsTableName(tableName As String) As Boolean Implements ISqlDB.IsTableName
        Return ExecuteQueryCount("Select count(*) From sqlite_master Where type='table' And name=?", If(tableName, String.Empty)) > 0
    End Function

    Public Function GetAllTableName() As List(Of String) Implements ISqlDB.GetAllTableName
        Dim names As New List(Of String)
        For Each row As DataRow In ExecuteQuerySQL("Select name From sqlite_master Where type='table'").Rows
            names.Add(CStr(row(0)))
        Next
        Return names
    End Function

    Public ReadOnly Property SQLParameters As ArrayList Implements ISqlDB.SQLParameters
        Get
            Return _sqlParameters
        End Get
    End Property

    ''' <summary>
    ''' Moves the queued values onto the command as @p1, @p2 … in place of the "?" marks, and empties the queue.
    ''' </summary>
    Private Function BindParameters(sql As String) As String
        Dim paramIndex As Integer = 1
        For Each paramValue In _sqlParameters
            Dim beginIndex = sql.IndexOf("?"c)
            sql = sql.Substring(0, beginIndex) & "@p" & paramIndex & sql.Substring(beginIndex + 1)
            dbCommand.Parameters.AddWithValue("@p" & paramIndex, paramValue)
            paramIndex += 1
        Next
        _sqlParameters.Clear()
        Return sql
    End Function

    Private ReadOnly _sqlParameters As New ArrayList
End Class
