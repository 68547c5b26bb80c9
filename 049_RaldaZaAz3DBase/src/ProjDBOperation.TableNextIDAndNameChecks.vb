' Helpers on this partial class that query the database through the shared mDb object. Two of them
' compute the next integer key as the column's MAX plus one, and two look up a table or column
' name in the INFORMATION_SCHEMA views. Each one clears mDb.SQLParameters before its query, so
' parameters left over from earlier calls are not attached to these statements, and each reads
' only the first table of the returned DataSet.
Imports RaldaZa.Az3D.Common3D
Imports System.Data.SqlClient

Partial Public Class ProjDBOperation

    ''' <summary>
    ''' 获取表名下一个序号id
    ''' </summary>
    ''' <returns>获取失败时，返回0;正常返回下一个序号</returns>
    Public Function GetTableFieldNextID(ByVal tableName As String, ByVal fieldID As String, ByVal where As String) As Integer
        Dim ds As New DataSet
        ' The caller passes the condition without the keyword, for example "type=2", which becomes
        ' " where type=2". An empty or Nothing value leaves the query unfiltered.
        If Not String.IsNullOrEmpty(where) Then   '20230316
            where = String.Format(" where {0}", where)
        End If
        Dim sql As String = String.Format("select max({0}) from {1} {2}", fieldID, tableName, where)
        mDb.SQLParameters.Clear()
        ' A failed query returns 0, which lets callers tell a failure apart from an empty table,
        ' which returns 1.
        If Not mDb.QueryInterfacePara(sql, ds, $"{tableName}获取下一个 {fieldID} 出错") Then
            Return 0
        Else
            If ds.Tables(0).Rows.Count = 0 Then '此表数量为空
                ds.Dispose()
                ds = Nothing
                Return 1
            End If
        End If
        ' MAX over no matching rows still yields one row holding NULL, so this is the usual
        ' empty-table path, and numbering starts at 1.
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then  '此表数量为空
            ds.Dispose()
            ds = Nothing
            Return 1
        End If
        ' For example, a MAX of 41 makes the method return 42.
        Dim id As Integer = CInt(ds.Tables(0).Rows(0).Item(0))
        id = id + 1
        ds.Dispose()
        ds = Nothing
        Return id
    End Function

    ''' <summary>
    ''' 获取表名下一个序号id
    ''' </summary>
    ''' <param name="tableName">表名</param>
    Public Function GetTableNextID(ByVal tableName As String) As Integer

        Dim ds As New DataSet
        ' This is the same algorithm as GetTableFieldNextID, fixed to a column named id and run
        ' without a filter.
        Dim sql As String = "select max(id) from " & tableName
        mDb.SQLParameters.Clear()
        If Not mDb.QueryInterfacePara(sql, ds, "获取下一个id出错") Then
            Return 0
        Else
            If ds.Tables(0).Rows.Count = 0 Then '此表数量为空
                ds.Dispose()
                ds = Nothing
                Return 1
            End If
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then  '此表数量为空
            ds.Dispose()
            ds = Nothing
            Return 1
        End If
        Dim id As Integer = CInt(ds.Tables(0).Rows(0).Item(0))
        id = id + 1
        ds.Dispose()
        ds = Nothing
        Return id
    End Function
    ''' <summary>
    ''' 是否为Table名词,不是Table名词返回False,是则返回True
    ''' </summary>
    ''' <param name="tableName">表名</param>
    ''' <returns></returns>
    Public Function IsTableName(ByVal tableName As String) As Boolean
        Dim ds As New DataSet
        ' Single quotes are doubled so that the name stays inside the SQL string literal.
        Dim sql As String = $"SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '{tableName?.Replace("'", "''")}'"
        mDb.SQLParameters.Clear()
        ' A query failure returns False, the same result as a name that is not found.
        If Not mDb.QueryInterfacePara(sql, ds, "查询数据库表名失败") Then Return False
        Return ds.Tables(0).Rows.Count > 0
    End Function
    ''' <summary>
    ''' 是否为列名,不是列名返回False,是则返回True
    ''' </summary>
    ''' <param name="tableName">表名</param>
    ''' <param name="columnName">列名</param>
    ''' <returns></returns>
    Public Function IsColumnName(ByVal tableName As String, ByVal columnName As String) As Boolean
        Dim ds As New DataSet
        ' The lookup matches on table name and column name only, so a same-named table in any
        ' schema counts as a match.
        Dim sql As String = $"select * from information_schema.columns where table_name='{tableName?.Replace("'", "''")}' and column_name ='{columnName?.Replace("'", "''")}'  "
        mDb.SQLParameters.Clear()
        If mDb.QueryInterfacePara(sql, ds, "查询数据库字段失败") = False Then Return False
        Return ds.Tables(0).Rows.Count > 0
    End Function


End Class
