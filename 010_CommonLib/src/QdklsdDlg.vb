''' <summary>
''' Holds bill entries for a checklist tree and copies a fixed set of rule tables between two
''' databases. Setting IsCheck on a QDDataClass finds its sibling list and tree node in
''' BillQuotaDataFrm.from by qd_sx. The node is checked only when every sibling is checked, and then
''' the tree is refreshed. The constructors write backing fields directly, so building an entry
''' never runs that setter. CustomRuleDbBLL logs into both databases on construction. ImportData
''' compares every table's column count in both databases, stops with a message on any mismatch, and
''' only then clears and refills each current-database table from the target database.
''' </summary>
Public Class QDDataClass
    Property Qd_id As Integer
    Property Qd_no As String = ""
    Property Qd_na As String = ""
    Property Qd_dw As String = ""
    Public _isCheck As Boolean = True
    Public Property IsCheck As Boolean
        Get
            Return _isCheck
        End Get
        Set(value As Boolean)
            _isCheck = value
            Dim lst As List(Of QDDataClass) = BillQuotaDataFrm.from.dicBillData(qd_sx)
            Dim tvnotedata As TreeNode = BillQuotaDataFrm.from.nodeDic_qd(qd_sx)
            ' All runs after this entry's flag is stored. For example, three siblings with one
            ' unchecked leave the node unchecked, and checking that last one checks the node.
            tvnotedata.Checked = lst.All(Function(x) x.IsCheck = True)
            BillQuotaDataFrm.from.tvwBillList_qd.Refresh()
        End Set
    End Property
    Public qd_sx As String = ""
    Public Sub New()
    End Sub
    Public Sub New(no As String, na As String, dw As String)
        _qd_no = no
        _qd_na = na
        _qd_dw = dw
    End Sub
    Public Sub New(id As Integer, no As String, na As String, dw As String)
        _qd_id = id
        _qd_no = no
        _qd_na = na
        _qd_dw = dw
    End Sub
    Public Sub New(id As Integer, no As String, na As String, dw As String, ischeck As Boolean, billIndex As String)
        _qd_id = id
        _qd_no = no
        _qd_na = na
        _qd_dw = dw
        _isCheck = ischeck
        qd_sx = billIndex
    End Sub
End Class

Public Class CustomRuleDbBLL
    Dim _targetDb As New SqlDB.DbClass
    ''' <summary>
    ''' This is the shared module-level connection object, so the login in the constructor acts on
    ''' that shared object rather than a new one.
    ''' </summary>
    Dim _currentDb As SqlDB.DbClass = SqlDbOperating.SqlPublicModule.g_db
    Dim _password As String = "YOUR_DB_PASSWORD"
    Public isAz As Boolean = True
    Dim _tables() As String = {"pub_calc_template", "sys_zdy_template_detail", "sys_zdy_template_detail_add", "pub_qdk", "pub_dek", "sys_qd_xmtz2", "pub_fb"}
    Public Sub New(targetDbPath As String, currentDbPath As String, isAz As Boolean)
        _targetDb.DbLogin(targetDbPath, _password)
        _currentDb.DbLogin(currentDbPath, _password)
        Me.isAz = isAz
    End Sub
    Public Sub ImportData()
        For Each itemTable As String In _tables
            ' With isAz set, every table gets "_Az" and the next test is skipped. Otherwise only
            ' the four listed tables get "_tj", e.g. "pub_qdk" becomes "pub_qdk_tj" while
            ' "pub_calc_template" keeps its name.
            If isAz Then '如果是安装
                itemTable = itemTable + "_Az"
            End If
            If (Not isAz) AndAlso "pub_qdk,pub_dek,sys_qd_xmtz2,pub_fb".Contains(itemTable) Then
                itemTable = itemTable + "_tj"
            End If
            '取字段数
            Dim sql As String = "select * from " + itemTable
            Dim curDs As New DataSet
            _currentDb.QueryInterfacePara(sql, curDs, "")
            Dim currentDbColumnCount As Integer = 0
            If Not curDs Is Nothing AndAlso curDs.Tables.Count > 0 Then
                currentDbColumnCount = curDs.Tables(0).Columns.Count
            End If
            Dim targetDs As New DataSet
            _targetDb.QueryInterfacePara(sql, targetDs, "")
            Dim targetDbColumnCount As Integer = 0
            If Not targetDs Is Nothing AndAlso targetDs.Tables.Count > 0 Then
                targetDbColumnCount = targetDs.Tables(0).Columns.Count
            End If
            ' Only counts are compared, not column names or order. Returning here happens before
            ' any table is cleared.
            If targetDbColumnCount <> currentDbColumnCount Then
                MsgBox("数据库版本不匹配，请联系客服进行升级", MsgBoxStyle.OkOnly, "提示")
                Return
            End If
        Next
        For Each itemTable As String In _tables
            If isAz Then '如果是安装
                itemTable = itemTable + "_Az"
            End If
            If (Not isAz) AndAlso "pub_qdk,pub_dek,sys_qd_xmtz2,pub_fb".Contains(itemTable) Then
                itemTable = itemTable + "_tj"
            End If
            CopyTableData(itemTable)
        Next
    End Sub
    Private Sub CopyTableData(tableName As String)
        '清空表数据
        Dim sql As String = "delete from " + tableName
        _currentDb.SqlParameters.Clear()
        _currentDb.ExecSQLPara(sql, False, tableName + "清理失败", CommandType.Text)
        sql = "select * from " + tableName
        Dim ds As New DataSet
        If Not _targetDb.QueryInterfacePara(sql, ds, tableName + "获取失败") Then
            _currentDb.RollbackTransaction()
            Return
        End If
        If Not ds.Tables Is Nothing AndAlso ds.Tables.Count > 0 Then
            Dim sqlInsert As New Text.StringBuilder
            sqlInsert.Append("insert into " + tableName)
            sqlInsert.Append(" values (")
            ' One placeholder is added per source column and the trailing comma is dropped, e.g.
            ' three columns give "values (?,?,?)". Values go in by position, so the two tables'
            ' column order must agree.
            For Each itemColumn As DataColumn In ds.Tables(0).Columns
                sqlInsert.Append("?")
                sqlInsert.Append(",")
            Next
            sqlInsert.Remove(sqlInsert.Length - 1, 1)
            sqlInsert.Append(")")
            For Each itemRow As DataRow In ds.Tables(0).Rows
                _currentDb.SqlParameters.Clear()
                For x As Integer = 0 To itemRow.ItemArray.Length - 1
                    ' A null in a value-type column has empty text and is sent as 0. For other
                    ' column types, a null is sent as empty text.
                    If (ds.Tables(0).Columns(x).DataType.IsValueType) Then  '如果是值类型
                        If itemRow.ItemArray(x).ToString = "" Then
                            _currentDb.SqlParameters.Add(0, Nothing, Nothing, Nothing)
                        Else
                            _currentDb.SqlParameters.Add(itemRow.ItemArray(x).ToString, Nothing, Nothing, Nothing)
                        End If
                    Else
                        _currentDb.SqlParameters.Add(itemRow.ItemArray(x).ToString, Nothing, Nothing, Nothing)
                    End If
                Next
                ' A failed insert rolls this table back to its rows before the import and stops it
                ' only. ImportData carries on with the next table.
                If Not _currentDb.ExecSQLPara(sqlInsert.ToString, False, tableName + "同步失败", CommandType.Text) Then
                    Return
                End If
            Next
        End If
        ' Commit is reached only after the delete and every row insert have gone through.
        _currentDb.CommitTransaction()
    End Sub
End Class
