' Wraps one SQLite connection and one reused SQLiteCommand behind the ISqlDB interface. Open must
' succeed before any other member is used, because the command and connection are created there.
' Dispose releases them, and Open calls it first, so an object can be reopened. Queries fill one
' shared DataSet, "?" placeholders are rewritten to named @p parameters, and parameters are
' cleared after every statement. Transactions are attached to the shared command, read-only mode
' blocks writes and transactions, and Merge copies condition and regex data from another database
' inside one transaction.
Imports System.Data.SQLite
Imports RaldaZa.NetExtension.Interface

Partial Public Class SQLiteDB : Implements ISqlDB, IDisposable
    Public ReadOnly Property Connection As SQLiteConnection
        Get
            Return _connection
        End Get
    End Property
    Public ReadOnly Property FileName As String
        Get
            If _connection Is Nothing Then Return ""
            Return _connection.FileName
        End Get
    End Property

    Public ReadOnly Property [ReadOnly] As Boolean
        Get
            Return _readOnly
        End Get
    End Property
    Public Function Open(dbPath As String, password As String, Optional [readOnly] As Boolean = True) As Boolean
        Try
            ' Releases any earlier connection so that reopening does not leave the previous file
            ' open.
            Dispose()
            _readOnly = [readOnly]
            _connection = New SQLiteConnection
            ' The SQLite build used here has no encryption (a password in the connection string makes it look for the
            ' encryption extension and fail), so the password is not passed on, as with the SQL Server Compact stand-in.
            _connection.ConnectionString = $"Data Source={dbPath}" +
                                           If(_readOnly, ";Read Only=True", "")
            _connection.Open()
            dbCommand = New SQLiteCommand
            dbCommand.Connection = _connection
            dbCommand.CommandType = CommandType.Text
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clears the rows of the shared query DataSet, so a table returned by an earlier query
        ' that is still in it is emptied too.
        dtQuery.Clear()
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

    Public Sub BeginTransaction() Implements ISqlDB.BeginTransaction
        If _readOnly Then Throw New Exception("当前数据库以只读方式连接，无法开启事务！")
        ' Requires Open to have run, because the transaction is attached to the shared command
        ' that every statement uses.
        dbCommand.Transaction = _connection.BeginTransaction()
    End Sub

    Public Sub CommitTransaction() Implements ISqlDB.CommitTransaction
        ' With no active transaction this is a no-op, so callers can pass commit=True outside a
        ' transaction.
        If dbCommand.Transaction Is Nothing Then Return
        If _readOnly Then Throw New Exception("当前数据库以只读方式连接，无法执行事务提交！")
        dbCommand.Transaction.Commit()
        dbCommand.Transaction = Nothing
    End Sub

    Public Sub RollbackTransaction() Implements ISqlDB.RollbackTransaction
        If dbCommand.Transaction Is Nothing Then Return
        If _readOnly Then Throw New Exception("当前数据库以只读方式连接，无法执行事务回滚！")
        dbCommand.Transaction.Rollback()
        dbCommand.Transaction = Nothing
    End Sub

    Public Function ExecuteQueryCount(sqlQuery As String, ParamArray parameters() As Object) As Integer
        ' The prefix test ignores case but is otherwise exact, so leading spaces or "count(1)" are
        ' rejected. The first cell of the first row is returned.
        If sqlQuery.ToUpper().StartsWith("SELECT COUNT(*) FROM") Then
            Dim dt As DataTable = ExecuteQuerySQL(sqlQuery, parameters)
            Dim count As Integer = dt.Rows(0)(0)
            dt.Dispose()
            Return count
        End If
        Throw New Exception("ExecuteQueryCount函数仅支持执行""Select count(*) From {tableName} Where {condition}""类型的SQL语句！")
    End Function

    Public Function ExecuteQuerySQL(sqlQuery As String) As DataTable Implements ISqlDB.ExecuteQuerySQL
        ' Only text starting with "SELECT " in any case passes, and a statement shorter than seven
        ' characters makes Substring throw.
        If sqlQuery.Substring(0, 7).ToUpper() <> "SELECT " Then
            Throw New Exception($"""{sqlQuery}""不是查询性SQL语句，该函数仅支持""Select * From XXX""类型的SQL语句！")
        End If
        dbCommand.CommandText = sqlQuery
        Dim adapter As New SQLiteDataAdapter(dbCommand)
        ' The previous result table is removed from the shared DataSet before filling. A table
        ' returned earlier keeps its rows but is no longer in the set.
        dtQuery.Tables.Clear()
        adapter.Fill(dtQuery)
        ' Parameters added by the overloads below are cleared here so they do not carry over into
        ' the next statement.
        dbCommand.Parameters.Clear()
        Return If(dtQuery.Tables.Count > 0, dtQuery.Tables(0), Nothing)
    End Function

    Public Function ExecuteQuerySQL(sqlQuery As String, parameters As IEnumerable(Of Object)) As DataTable _
        Implements ISqlDB.ExecuteQuerySQL
        Dim paramIndex As Integer = 1
        Dim beginIndex As Integer = 0
        ' Each value replaces the first remaining "?", so "A=? And B=?" with two values becomes
        ' "A=@p1 And B=@p2". Every "?" counts, including one inside a string literal, and passing
        ' more values than there are "?" makes Substring throw.
        For Each paramValue In parameters
            beginIndex = sqlQuery.IndexOf("?"c)
            sqlQuery = sqlQuery.Substring(0, beginIndex) & "@p" & paramIndex & sqlQuery.Substring(beginIndex + 1)
            dbCommand.Parameters.AddWithValue("@p" & paramIndex.ToString(), paramValue)
            paramIndex += 1
        Next
        Return ExecuteQuerySQL(sqlQuery)
    End Function

    Public Function ExecuteQuerySQL(sqlQuery As String, ParamArray parameters() As Object) As DataTable _
        Implements ISqlDB.ExecuteQuerySQL
        Dim paraList As New List(Of Object)(parameters.Length)
        paraList.AddRange(parameters)
        Return ExecuteQuerySQL(sqlQuery, paraList)
    End Function

    Public Function ExecuteNonQuerySQL(sqlNonQuery As String, commit As Boolean) As Integer _
        Implements ISqlDB.ExecuteNonQuerySQL
        If _readOnly Then Throw New Exception("当前数据库以只读方式连接，无法执行非查询性SQL语句！")
        If sqlNonQuery.Substring(0, 7).ToUpper() = "SELECT " Then
            Throw New Exception(
                $"""{sqlNonQuery}""是查询性SQL语句，该函数仅支持执行非查询性SQL语句，要执行查询性SQL语句使用""ExecuteQuerySQL()""函数！")
        End If
        Try
            dbCommand.CommandText = sqlNonQuery
            Dim i = dbCommand.ExecuteNonQuery
            ' commit=True commits whatever transaction is active, including any statements run
            ' earlier in it.
            If commit Then Me.CommitTransaction()
            Return i
        Catch ex As Exception
            ' A failure rolls back the whole active transaction, not just this statement, and then
            ' rethrows.
            Me.RollbackTransaction()
            Throw
        Finally
            dbCommand.Parameters.Clear()
        End Try
    End Function

    Public Function ExecuteNonQuerySQL(sqlNonQuery As String, commit As Boolean,
                                       parameters As IEnumerable(Of Object)) As Integer Implements ISqlDB.ExecuteNonQuerySQL
        Dim paramIndex As Integer = 1
        Dim beginIndex As Integer = 0
        For Each paramValue In parameters
            beginIndex = sqlNonQuery.IndexOf("?"c)
            sqlNonQuery = sqlNonQuery.Substring(0, beginIndex) & "@p" & paramIndex & sqlNonQuery.Substring(beginIndex + 1)
            dbCommand.Parameters.AddWithValue("@p" & paramIndex.ToString(), paramValue)
            paramIndex += 1
        Next
        Return ExecuteNonQuerySQL(sqlNonQuery, commit)
    End Function

    Public Function ExecuteNonQuerySQL(sqlNonQuery As String, commit As Boolean,
                                       ParamArray parameters() As Object) As Integer Implements ISqlDB.ExecuteNonQuerySQL
        Dim paraList As New List(Of Object)(parameters.Length)
        paraList.AddRange(parameters)
        Return ExecuteNonQuerySQL(sqlNonQuery, commit, paraList)
    End Function

    '合并数据库
    Public Sub Merge(otherDB As SQLiteDB)
        ' Skips merging a database into itself, whether as the same object or as another
        ' connection to the same file.
        If ReferenceEquals(Me, otherDB) Then Return
        If _connection.FileName = otherDB.Connection.FileName Then Return
        ' Throws in read-only mode. Every write below passes commit=False, so all three steps
        ' commit or roll back together. After a failed statement, ExecuteNonQuerySQL has already
        ' rolled back, so the rollback here is then a no-op.
        Me.BeginTransaction()
        Try
            MergeCondition(otherDB, True)
            MergeCondition(otherDB, False)
            MergeQuotaItemNameFormat(otherDB)
            Me.CommitTransaction()
        Catch
            Me.RollbackTransaction()
            Throw
        End Try
    End Sub


    Private Sub MergeCondition(otherDB As SQLiteDB, isBill As Boolean)
        Dim tblName As String = If(isBill, "Az_Bill_Condition", "Az_Quota_Condition")
        Dim sql As String = $"Insert Into {tblName}(ProvinceId,Year,Type,Keyword,Condition,ItemId,OrderId) Values(?,?,?,?,?,?,?)"
        Dim sql2 As String =
                $"Select count(*) From {tblName} Where ProvinceId=? And Year=? And Type=? And Keyword=? And Condition=?"
        Dim items As DataTable = otherDB.ExecuteQuerySQL($"Select * From {tblName} Order By ProvinceId,Year,Type,OrderId")
        Dim i As Integer
        ' All existing rows in this database's table are deleted first. Rows from the other
        ' database are then inserted in ProvinceId, Year, Type, OrderId order.
        Me.ExecuteNonQuerySQL($"Delete From {tblName}", False)
        For Each row As DataRow In items.Rows
            ' A row whose ProvinceId, Year, Type, Keyword and Condition were already inserted
            ' earlier in this loop is skipped, so the first one by OrderId wins. The count query
            ' refills this object's DataSet, which does not affect items because items came from
            ' otherDB.
            i = ExecuteQueryCount(sql2, row("ProvinceId"), row("Year"), row("Type"),
                row("Keyword"), row("Condition"))
            If i > 0 Then
                Continue For
            End If
            ExecuteNonQuerySQL(sql, False, row("ProvinceId"), row("Year"), row("Type"), row("Keyword"),
                               row("Condition"), row("ItemId"), row("OrderId"))
        Next
        items.Dispose()
    End Sub

    Private Sub MergeQuotaItemNameFormat(otherDB As SQLiteDB)
        Me.ExecuteNonQuerySQL("Delete From Regex_DE_XM", False)
        Dim maxId, iId As Integer
        Dim dic As New Dictionary(Of String, Integer)
        Dim table As DataTable = Me.ExecuteQuerySQL("Select * From Regex_DE_XM Order By ID")
        For Each row As DataRow In table.Rows
            iId = CInt(row("ID"))
            If maxId < iId Then iId = maxId
            dic.Add(row("Regex").ToString, iId)
        Next
        table.Dispose()
        Dim other As DataTable = otherDB.ExecuteQuerySQL("Select * From Regex_DE_XM Order By ID")
        For Each row As DataRow In other.Rows
            Dim strR As String = row("Regex").ToString
            If dic.ContainsKey(strR) Then
            Else
                ' Each regex not yet in dic gets the next number, so new rows are numbered
                ' consecutively in the other database's ID order, and a regex repeated there is
                ' inserted only once.
                maxId += 1
                Me.ExecuteNonQuerySQL("Insert Into Regex_DE_XM(ID,Regex) Values(?,?)", False, maxId, strR)
                dic.Add(strR, maxId)
            End If
        Next
        other.Dispose()
        ' LIKE treats _ as a single-character wildcard, so any table whose name starts with DE,
        ' ends with XM and is at least six characters long matches.
        Dim dt As DataTable = Me.ExecuteQuerySQL("Select name From sqlite_master Where type='table' and name like 'DE_%_XM'")
        For Each row As DataRow In dt.Rows
            Dim tblName As String = row("name").ToString
            Dim sql2 As String = $"Update {tblName} Set ReplaceFormat=?,RgxID=? Where BH=?"
            Dim tblOther As DataTable =
                    otherDB.ExecuteQuerySQL(
                        $"Select BH,ReplaceFormat,RgxID From {tblName} Where ReplaceFormat Not Null Or RgxID Not Null")
            For Each rowOther As DataRow In tblOther.Rows
                ' Rows are matched by BH, and a BH missing here updates nothing. The other
                ' database must have a table of the same name, or the query throws and Merge rolls
                ' back.
                Me.ExecuteNonQuerySQL(sql2, False, rowOther("ReplaceFormat"), rowOther("RgxID"), rowOther("BH"))
            Next
            tblOther.Dispose()
        Next
        dt.Dispose()
    End Sub

    Private _readOnly As Boolean
    Private dbCommand As SQLiteCommand
    ''' <summary>
    ''' Shared by every query, and each ExecuteQuerySQL call replaces its table.
    ''' </summary>
    Private ReadOnly dtQuery As New DataSet
    Private _connection As SQLiteConnection

End Class
