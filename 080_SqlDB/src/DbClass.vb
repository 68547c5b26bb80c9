' Gives password-protected access to a SQL Server Compact database through one open connection,
' one reusable command and one transaction. DbLogin must succeed before any other call. It starts
' the transaction that QueryInterfacePara and ExecSQLPara run inside, and each commit or rollback
' begins the next one at once. Values in SqlParameters are matched to ? marks, which are rewritten
' as @p1, @p2 and so on, or, when the statement has no ?, to the statement's own @names. Both
' methods clear SqlParameters after running and roll back all uncommitted work when they fail.
Option Strict Off
Option Explicit On
Imports System.Data.SqlServerCe
Public Class DbClass
    Public SqlParameters As New Collection()
    Public bLogin As Boolean
	Public m_cn As SqlCeConnection
    Private oSqlCmd As SqlCeCommand

	'******************************************************************
	'函数名称：DbLogin
	'函数作用：打开数据库
	'入口：DataSource-库名或连接字符串;
	'出口：bLogin - True/False
	'******************************************************************
    Public Sub DbLogin(DataSource As String, password As String)
        Try
            bLogin = False

            ' The connection object is reused and closed first so that its connection string can
            ' be replaced.
            If m_cn Is Nothing Then
                m_cn = New SqlCeConnection()
            Else
                If m_cn.State = ConnectionState.Open Then
                    m_cn.Close()
                End If
            End If

            ' The password and path are joined into the connection string as they are given.
            m_cn.ConnectionString = "password=" + password + ";Data Source=" + DataSource
            m_cn.Open()

            If oSqlCmd Is Nothing Then
                oSqlCmd = New SqlCeCommand()
            End If
            oSqlCmd.Connection = m_cn
            oSqlCmd.CommandType = CommandType.Text
            ' From here on, every statement on this connection runs in an open transaction until
            ' it is committed or rolled back.
            BeginTransaction()
            bLogin = True
        Catch ex As Exception
            bLogin = False
            ' Errors are shown rather than thrown, so callers must test bLogin.
            MsgBox("打开文件" + DataSource + "不成功：" + ex.Message, vbCritical)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the command before the connection and clears both, so a later DbLogin creates new
    ''' ones.
    ''' </summary>
    Public Sub Dispose()
        If oSqlCmd IsNot Nothing Then
            oSqlCmd.Dispose()
            oSqlCmd = Nothing
        End If

        If m_cn IsNot Nothing Then
            m_cn.Close()
            m_cn.Dispose()
            m_cn = Nothing
        End If
    End Sub

    Public Sub BeginTransaction()
        oSqlCmd.Transaction = m_cn.BeginTransaction
    End Sub
    Public Sub CommitTransaction()
        oSqlCmd.Transaction.Commit()
        ' Starts the next transaction at once so the shared command never runs without one.
        Me.BeginTransaction()
    End Sub
    Public Sub RollbackTransaction()
        ' Undoes all work since the last commit, then opens a new transaction.
        oSqlCmd.Transaction.Rollback()
        BeginTransaction()
    End Sub

    '******************************************************************
    '函数名称：QueryInterfacePara
    '函数作用：根据一个SQL语句，将结果取出存入数据集中
    '入 口：
    '	Sql - sql语句，多个参数以?代替，如：Select * from temp where name=? and age=?
    '出 口：
    '	pRowSet - 数据集
    ' 	ErrInfo - 出错信息
    '返回操作是否成功
    '******************************************************************
    Public Function QueryInterfacePara(sSql As String, ByRef pRowSet As DataSet, Optional sErrInfo As String = "") As Boolean
        Dim bSuc As Boolean
        Dim nIndex As Integer
        Dim item As [Object]

        bSuc = False
        nIndex = 1

        Try
            oSqlCmd.Parameters.Clear()
            ' A statement without "?" that names its parameters ("flag=@flag and fb_id=@fb_id") takes the items in
            ' the order of its names, a name used twice taking one item.
            Dim names As String() = System.Text.RegularExpressions.Regex.Matches(sSql, "@\w+").Cast(Of System.Text.RegularExpressions.Match)().Select(Function(m) m.Value).Distinct().ToArray()
            For Each item In SqlParameters
                ' The ? test runs on the current text, so a statement with any ? sends every item
                ' down the placeholder path. Once the items outnumber the names, the next item
                ' falls through and throws, because there is no ? to find.
                If sSql.IndexOf("?") < 0 AndAlso nIndex <= names.Length Then
                    oSqlCmd.Parameters.AddWithValue(names(nIndex - 1), item)
                    nIndex = nIndex + 1
                    Continue For
                End If
                ' Each item replaces the first remaining ? with @p and its position, as in
                ' AccessDBClass.
                sSql = sSql.Substring(0, sSql.IndexOf("?")) & "@p" & nIndex & sSql.Substring(sSql.IndexOf("?") + 1)
                oSqlCmd.Parameters.AddWithValue("@p" & nIndex, item)
                nIndex = nIndex + 1
            Next

            oSqlCmd.CommandText = sSql

            Dim pAdapter As New SqlCeDataAdapter(oSqlCmd)
            ' If binding fails, pRowSet keeps the caller's value; if Fill fails, it holds this new
            ' DataSet.
            pRowSet = New DataSet()
            pAdapter.Fill(pRowSet)

            bSuc = True
        Catch ex As Exception
            ' sErrInfo defaults to "", so a call that omits it fails without a message and only
            ' returns False. "-1" shows the bare error text, and any other text is shown with the
            ' error text after it.
            If sErrInfo <> "-1" Then
                If sErrInfo <> "" Then
                    sErrInfo = sErrInfo & Err.Description
                End If
            Else
                sErrInfo = Err.Description
            End If
            If sErrInfo <> "" Then
                MsgBox(sErrInfo, vbCritical)
            End If
            Err.Clear()
        End Try

        ' Emptied whatever the outcome, so a retry must add its values again.
        SqlParameters.Clear()
        If Not bSuc Then
            ' A failed query also undoes pending work from earlier uncommitted statements.
            RollbackTransaction()
        End If
        QueryInterfacePara = bSuc
    End Function

    '******************************************************************
    '函数名称：ExecSQLPara
    '函数作用：执行sql语句
    '入 口：
    '	Sql - sql语句，多个参数以?代替，如：Select * from temp where name=? and age=?
    '   b - 是否立刻提交事务
    '   errInfo - 出错信息
    '   CmdType - 命令的类型
    '出 口：
    '   True/False
    '返回操作是否成功
    '******************************************************************
    Public Function ExecSQLPara(sSql As String, Optional bCommit As Boolean = True, Optional sErrInfo As String = "", Optional CmdType As CommandType = CommandType.Text) As Boolean
        Dim bSuc As Boolean
        Dim nIndex As Integer
        Dim item As [Object]

        bSuc = False
        nIndex = 1

        Try
            oSqlCmd.Parameters.Clear()
            ' Names are read from the statement before it is rewritten, so the @p names added for
            ' ? marks are never among them.
            Dim names As String() = System.Text.RegularExpressions.Regex.Matches(sSql, "@\w+").Cast(Of System.Text.RegularExpressions.Match)().Select(Function(m) m.Value).Distinct().ToArray()
            For Each item In SqlParameters
                If sSql.IndexOf("?") < 0 AndAlso nIndex <= names.Length Then
                    oSqlCmd.Parameters.AddWithValue(names(nIndex - 1), item)
                    nIndex = nIndex + 1
                    Continue For
                End If
                sSql = sSql.Substring(0, sSql.IndexOf("?")) & "@p" & nIndex & sSql.Substring(sSql.IndexOf("?") + 1)
                oSqlCmd.Parameters.AddWithValue("@p" & nIndex, item)
                nIndex = nIndex + 1
            Next

            oSqlCmd.CommandText = sSql
            ' The type is set per call, so a stored procedure can be run here.
            oSqlCmd.CommandType = CmdType
            oSqlCmd.ExecuteNonQuery()

            If bCommit Then
                ' bCommit defaults to True, so a call without it commits this statement together
                ' with everything pending before it.
                CommitTransaction()
            End If
            bSuc = True
        Catch ex As Exception
            If sErrInfo <> "-1" Then
                If sErrInfo <> "" Then
                    sErrInfo = sErrInfo & Err.Description
                End If
            Else
                sErrInfo = Err.Description
            End If
            If sErrInfo <> "" Then
                MsgBox(sErrInfo, vbCritical)
            End If
            Err.Clear()
        End Try

        ' Reset before the rollback so the next QueryInterfacePara, which never sets the type,
        ' runs as Text.
        oSqlCmd.CommandType = CommandType.Text
        SqlParameters.Clear()
        If Not bSuc Then
            ' On failure every uncommitted statement is undone, not only this one.
            RollbackTransaction()
        End If
        ExecSQLPara = bSuc
    End Function

End Class
