' Wraps a Jet OLE DB connection to an Access file with one reusable command and one transaction
' that is always open. DbLogin must run first: it opens the connection, binds the command and
' starts the transaction that every later call runs inside. Callers add values to SqlParameters in
' the order of the statement's ? marks, then call QueryInterfacePara to fill a DataSet or
' ExecSQLPara to run a statement. Both methods empty SqlParameters afterwards and roll back on
' failure. Commit and rollback each start a fresh transaction at once, so work stays pending until
' the next commit.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Public Class AccessDBClass
    ''' <summary>
    ''' Values are taken in insertion order, one per ? mark, and the collection is emptied after
    ''' every query or execution, so it must be refilled before each call.
    ''' </summary>
    Public SqlParameters As New Collection()
    ''' <summary>
    ''' True only after DbLogin has opened the connection and started its transaction.
    ''' </summary>
    Public bLogin As Boolean
	Public m_cn As OleDbConnection
    ''' <summary>
    ''' Every call shares this command, so its parameters, text and type are reset or replaced each
    ''' time.
    ''' </summary>
    Private oleCmd As OleDbCommand

	'******************************************************************
	'函数名称：DbLogin
	'函数作用：打开数据库
	'入口：DataSource-库名或连接字符串;
	'出口：bLogin - True/False
	'******************************************************************
    Public Sub DbLogin(DataSource As String)
        Try
            bLogin = False
            ' An existing connection object is reused, and it is closed first so its connection
            ' string can be changed.
            If m_cn Is Nothing Then
                m_cn = New OleDbConnection()
            Else
                If m_cn.State = ConnectionState.Open Then
                    m_cn.Close()
                End If
            End If

            ' Only the Jet 4.0 provider is used, and DataSource becomes the Data Source value.
            m_cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DataSource
            m_cn.Open()

            If oleCmd Is Nothing Then
                oleCmd = New OleDbCommand()
            End If
            oleCmd.Connection = m_cn
            oleCmd.CommandType = CommandType.Text
            ' Started here so that QueryInterfacePara and ExecSQLPara always find a transaction to
            ' run in and roll back.
            BeginTransaction()
            bLogin = True
        Catch ex As Exception
            bLogin = False
            ' Failure is shown to the user instead of thrown, so callers must check bLogin.
            MsgBox("打开文件" + DataSource + "不成功：" + ex.Message, vbCritical)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the command before the connection and clears both fields, so a later DbLogin builds
    ''' new ones.
    ''' </summary>
    Public Sub Dispose()
        If oleCmd IsNot Nothing Then
            oleCmd.Dispose()
            oleCmd = Nothing
        End If

        If m_cn IsNot Nothing Then
            m_cn.Close()
            m_cn.Dispose()
            m_cn = Nothing
        End If
    End Sub

    Public Sub BeginTransaction()
        ' Every statement run through the shared command belongs to this transaction.
        oleCmd.Transaction = m_cn.BeginTransaction
    End Sub
    Public Sub CommitTransaction()
        oleCmd.Transaction.Commit()
        ' A new transaction starts at once so that later statements still have one.
        Me.BeginTransaction()
    End Sub
    Public Sub RollbackTransaction()
        oleCmd.Transaction.Rollback()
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
    Public Function QueryInterfacePara(sSql As String, ByRef pRowSet As DataSet, sErrInfo As String) As Boolean
        Dim bSuc As Boolean
        Dim nIndex As Integer
        Dim item As [Object]

        bSuc = False
        nIndex = 1

        Try
            oleCmd.Parameters.Clear()
            For Each item In SqlParameters
                ' Replaces the first remaining ? with a numbered name: with two items, name=? and
                ' age=? becomes name=@p1 and age=@p2. If there are more items than ? marks,
                ' IndexOf returns -1 and Substring throws, which leads to the failure path.
                sSql = sSql.Substring(0, sSql.IndexOf("?")) & "@p" & nIndex & sSql.Substring(sSql.IndexOf("?") + 1)
                oleCmd.Parameters.AddWithValue("@p" & nIndex, item)
                nIndex = nIndex + 1
            Next

            oleCmd.CommandText = sSql

            Dim pAdapter As New OleDbDataAdapter(oleCmd)
            ' If the loop above fails, pRowSet keeps what the caller passed; if Fill fails,
            ' pRowSet holds this new DataSet.
            pRowSet = New DataSet()
            pAdapter.Fill(pRowSet)

            bSuc = True
        Catch ex As Exception
            ' sErrInfo chooses the message: "-1" shows only the error text, "" shows nothing, and
            ' any other text is shown with the error text after it. It is passed by value, so the
            ' caller never sees the composed text.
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

        ' Cleared on success and on failure alike.
        SqlParameters.Clear()
        If Not bSuc Then
            ' Undoes everything since the last commit, including earlier ExecSQLPara calls made
            ' with bCommit False, then opens a new transaction.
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
    Public Function ExecSQLPara(sSql As String, bCommit As Boolean, sErrInfo As String, Optional CmdType As CommandType = CommandType.Text) As Boolean
        Dim bSuc As Boolean
        Dim nIndex As Integer
        Dim item As [Object]

        bSuc = False
        nIndex = 1

        Try
            oleCmd.Parameters.Clear()
            For Each item In SqlParameters
                sSql = sSql.Substring(0, sSql.IndexOf("?")) & "@p" & nIndex & sSql.Substring(sSql.IndexOf("?") + 1)
                oleCmd.Parameters.AddWithValue("@p" & nIndex, item)
                nIndex = nIndex + 1
            Next

            oleCmd.CommandText = sSql
            ' Set on each call so that a stored procedure can run. It is reset to Text below
            ' because QueryInterfacePara never sets it.
            oleCmd.CommandType = CmdType
            oleCmd.ExecuteNonQuery()

            If bCommit Then
                ' With bCommit False the change stays pending until a later commit, or is undone
                ' by any later failed call.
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

        SqlParameters.Clear()
        oleCmd.CommandType = CommandType.Text
        If Not bSuc Then
            RollbackTransaction()
        End If
        ExecSQLPara = bSuc
    End Function

End Class
