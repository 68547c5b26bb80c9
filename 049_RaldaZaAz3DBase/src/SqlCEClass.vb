' Shared helpers run one or more SQL statements as a unit on an SdfDB. Each overload begins a
' transaction, executes the statements in order on new commands over that database's connection,
' and commits. On the first exception it rolls back and stops. The outcome text, either the
' success message or the exception message, goes into the shared ResultMsg, and GetResultMsg reads
' it back. Overloads without a db argument use the shared mDb field.
Imports System.Windows.Forms

Public Class SqlCEClass
    ''' <summary>
    ''' The overloads that take no db argument call this directly, so it must refer to an opened
    ''' SdfDB before they run.
    ''' </summary>
    Dim Shared mDb As SdfDB
    '结果消息
    Shared ResultMsg As Object = String.Empty

    ''' <summary>
    ''' Reflects only the most recent TransactionSql call from any caller, since ResultMsg is
    ''' shared.
    ''' </summary>
    Public Shared Function GetResultMsg() As String
        Return CStr(ResultMsg)
    End Function

    Public Shared Sub SetDb()

    End Sub

    ''' <summary>
    ''' 包括事务的数据库操作
    ''' </summary>
    Public Shared Function TransactionSql(ByVal sqlList As List(Of String)) As Boolean
        ' CommitTransaction and RollbackTransaction on SdfDB both begin a new transaction
        ' afterwards, so the database is left with one pending either way.
        mDb.BeginTransaction()
        Dim rst As Boolean = True
        Try
            For Each sqlStr As String In sqlList
                Using appCommand = New System.Data.SqlServerCe.SqlCeCommand(sqlStr, mDb.Connection)
                    appCommand.CommandText = sqlStr
                    appCommand.ExecuteNonQuery()
                End Using
            Next
            mDb.CommitTransaction()
            ResultMsg = "执行成功"
        Catch ex As Exception
            ResultMsg = ex.Message
            rst = False
            mDb.RollbackTransaction()
        End Try
        Return rst
    End Function

    ''' <summary>
    ''' Empties the caller's list after the call, whether it succeeded or not. Setting the parameter
    ''' to Nothing only affects the local reference.
    ''' </summary>
    Public Shared Function TransactionSql(ByVal db As SdfDB, ByVal sqlList As List(Of String)) As Boolean
        db.BeginTransaction()
        Dim rst As Boolean = True
        Try
            For Each sqlStr As String In sqlList
                Using appCommand = New System.Data.SqlServerCe.SqlCeCommand(sqlStr, db.Connection)
                    appCommand.CommandText = sqlStr
                    appCommand.ExecuteNonQuery()
                End Using
            Next
            db.CommitTransaction()
            sqlList.Clear()
            ResultMsg = "执行成功"
        Catch ex As Exception
            ResultMsg = ex.Message
            rst = False
            db.RollbackTransaction()
        End Try
        sqlList.Clear()
        sqlList = Nothing
        Return rst
    End Function

    ''' <summary>
    ''' 包括事务的数据库操作
    ''' </summary>
    Public Shared Function TransactionSql(ByVal sqlParamList As List(Of SqlParamModel)) As Boolean
        ' Each model supplies SQL text plus named parameters, which are added from ParamKey and
        ' ParamValue.
        mDb.BeginTransaction()
        Dim rst As Boolean = True
        Try
            For Each model As SqlParamModel In sqlParamList
                Using appCommand = New System.Data.SqlServerCe.SqlCeCommand(model.SqlStr, mDb.Connection)
                    For Each keyValue As SqlKeyValueModel In model.SqlParamList
                        appCommand.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter(keyValue.ParamKey, keyValue.ParamValue))
                    Next
                    appCommand.ExecuteNonQuery()
                End Using
            Next
            mDb.CommitTransaction()
            ResultMsg = "执行成功"
        Catch ex As Exception
            ResultMsg = ex.Message
            rst = False
            mDb.RollbackTransaction()
        End Try
        ' The caller's list is emptied after every call, and a full garbage collection is forced
        ' before returning.
        sqlParamList.Clear()
        sqlParamList = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Return rst
    End Function

    ''' <summary>
    ''' 包括事务的数据库操作
    ''' </summary>
    ''' <param name="db">数据库指针</param>
    Public Shared Function TransactionSql(ByVal db As SdfDB, ByVal sqlParamList As List(Of SqlParamModel)) As Boolean
        ' Unlike the mDb version, this leaves the caller's list intact.
        db.BeginTransaction()
        Dim rst As Boolean = True
        Try
            For Each model As SqlParamModel In sqlParamList
                Using appCommand = New System.Data.SqlServerCe.SqlCeCommand(model.SqlStr, db.Connection)
                    appCommand.CommandText = model.SqlStr
                    For Each keyValue As SqlKeyValueModel In model.SqlParamList
                        appCommand.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter(keyValue.ParamKey, keyValue.ParamValue))
                    Next
                    appCommand.ExecuteNonQuery()
                End Using
            Next
            db.CommitTransaction()
            ResultMsg = "执行成功"
        Catch ex As Exception
            ResultMsg = ex.Message
            rst = False
            db.RollbackTransaction()
        End Try
        Return rst
    End Function

    ''' <summary>
    ''' Runs one statement, with parameters taken by name from the dictionary. It returns nothing,
    ''' so success or the error text is available only through GetResultMsg.
    ''' </summary>
    Public Shared Sub TransactionSql(ByVal sqlTxt As String, ByVal sqlParamList As Dictionary(Of String, Object))
        mDb.BeginTransaction()
        Try
            Using appCommand As New System.Data.SqlServerCe.SqlCeCommand(sqlTxt, mDb.Connection)

                appCommand.CommandText = sqlTxt
                For Each keyValue As KeyValuePair(Of String, Object) In sqlParamList
                    appCommand.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter(keyValue.Key, keyValue.Value))
                Next

                appCommand.ExecuteNonQuery()
            End Using
            mDb.CommitTransaction()
            ResultMsg = "执行成功"
        Catch ex As Exception
            ResultMsg = ex.Message
            mDb.RollbackTransaction()
        End Try
    End Sub
End Class
