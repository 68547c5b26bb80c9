' Wraps one SQLite connection and one reusable command that always holds an open transaction after
' a successful login. DbLogin opens or reopens the connection, binds the command to it and starts
' the first transaction. CommitTransaction and RollbackTransaction end the current transaction and
' start the next one immediately, so statements never run outside a transaction. The query and
' execute methods bind the values queued in the shared SqlParameters collection to the "?"
' placeholders in order. They then clear that queue and roll back if the statement failed.
Imports System.Data.SQLite

Public Class SQLiteDbClass

    Public SqlParameters As New Collection

    Public bLogin As Boolean
    Public m_cn As SQLiteConnection

    Private oSqlCmd As SQLiteCommand
    ''' <summary>
    ''' bLogin becomes True only after the connection opens and the first transaction starts. Any
    ''' failure leaves it False and shows a message box instead of throwing. An already open
    ''' connection is closed first, so a repeated login reuses the same connection and command
    ''' objects with the new connection string.
    ''' </summary>
    Public Sub DbLogin(ByVal DataSource As String, ByVal password As String)
        Try
            bLogin = False

            If Not m_cn Is Nothing Then
                If m_cn.State = ConnectionState.Open Then
                    m_cn.Close()
                End If
            Else
                m_cn = New SQLiteConnection
            End If

            m_cn.ConnectionString = "password=" & password & ";Data Source=" & DataSource & ";Version=3"

            m_cn.Open()

            If oSqlCmd Is Nothing Then
                oSqlCmd = New SQLiteCommand
            End If

            oSqlCmd.Connection = m_cn
            oSqlCmd.CommandType = CommandType.Text

            ' The transaction started here is required, because CommitTransaction,
            ' RollbackTransaction and the query methods all use oSqlCmd.Transaction without
            ' checking it.
            BeginTransaction()

            bLogin = True
        Catch ex As Exception
            bLogin = False
            MsgBox("打开图形数据库文件" + DataSource + "失败!" + ex.Message, MsgBoxStyle.Critical)
            Err.Clear()
        End Try
    End Sub


    Public Sub Dispose()
        If Not oSqlCmd Is Nothing Then
            oSqlCmd.Dispose()
            oSqlCmd = Nothing
        End If

        If Not m_cn Is Nothing Then
            m_cn.Close()
            m_cn.Dispose()
            m_cn = Nothing
        End If

    End Sub

    Sub BeginTransaction()
        oSqlCmd.Transaction = m_cn.BeginTransaction()
    End Sub
    ''' <summary>
    ''' Commit closes the current transaction and opens a new one right away, so later statements
    ''' still run inside a transaction until Dispose.
    ''' </summary>
    Sub CommitTransaction()
        oSqlCmd.Transaction.Commit()
        BeginTransaction()
    End Sub

    Sub RollbackTransaction()
        oSqlCmd.Transaction.Rollback()
        BeginTransaction()
    End Sub

    Public Sub Connection()

    End Sub

    Public Function QueryInterfacePara(ByVal sSql As String, ByRef pRowSet As DataSet, ByVal sErrInfo As String) As Boolean
        Connection()
        Dim bResult As Boolean = False
        Dim item As Object
        Dim i As Integer = 1
        Try
            oSqlCmd.Parameters.Clear()
            For Each item In SqlParameters
                ' If there are more queued values than "?" marks, IndexOf returns -1 and Substring
                ' throws, and the call is reported as a failure.
                sSql = sSql.Substring(0, sSql.IndexOf("?")) + "@" + CStr(i) + sSql.Substring(sSql.IndexOf("?") + 1)
                oSqlCmd.Parameters.AddWithValue("@" + CStr(i), item)
                i = i + 1
            Next
            oSqlCmd.CommandText = sSql

            Dim oAdapter As SQLiteDataAdapter = New SQLiteDataAdapter(oSqlCmd)
            pRowSet = New DataSet()
            oAdapter.Fill(pRowSet)
            bResult = True
        Catch ex As Exception
            If sErrInfo <> "" Then
                sErrInfo += Err.Description
            Else
                sErrInfo = Err.Description
            End If
            If sErrInfo <> "" Then
                MsgBox(sErrInfo, MsgBoxStyle.Critical)
            End If
            Err.Clear()
        End Try

        ' The queue is cleared on success and on failure alike, so the next call starts with no
        ' parameters.
        SqlParameters.Clear()
        If bResult = False Then
            RollbackTransaction()
        End If

        QueryInterfacePara = bResult
    End Function

    ''' <summary>
    ''' Uses the same placeholder binding as QueryInterfacePara, then runs ExecuteNonQuery. When
    ''' bCommit is False, the change stays pending in the open transaction. A later failure in
    ''' either method rolls it back.
    ''' </summary>
    Public Function ExecSQLPara(ByVal sSql As String, ByVal bCommit As Boolean, ByVal sErrInfo As String, Optional ByVal CmdType As CommandType = CommandType.Text) As Boolean
        Connection()
        Dim bResult As Boolean = False
        Dim item As Object
        Dim i As Integer = 1
        Try
            oSqlCmd.Parameters.Clear()
            For Each item In SqlParameters
                sSql = sSql.Substring(0, sSql.IndexOf("?")) + "@" + CStr(i) + sSql.Substring(sSql.IndexOf("?") + 1)
                oSqlCmd.Parameters.AddWithValue("@" + CStr(i), item)
                i = i + 1
            Next
            oSqlCmd.CommandText = sSql
            oSqlCmd.ExecuteNonQuery()
            If bCommit Then
                CommitTransaction()
            End If
            bResult = True
        Catch ex As Exception
            If sErrInfo <> "" Then
                If sErrInfo <> "" Then
                    sErrInfo += Err.Description
                End If
            Else
                sErrInfo = Err.Description
            End If
            If sErrInfo <> "" Then
                MsgBox(sErrInfo, MsgBoxStyle.Critical)
            End If
            Err.Clear()
        End Try
        SqlParameters.Clear()
        If bResult = False Then
            RollbackTransaction()
        End If

        ExecSQLPara = bResult
    End Function
End Class
