' Keeps in-memory lists of rows in step with database tables whose names are a fixed prefix plus a
' tablekey suffix. TableXmtzClass loads every row of sys_qd_xmtz2<tablekey> as XmtzClass items.
' Its add, delete and move methods write through the supplied SqlDB.DbClass, and the adds and
' deletes then change the list. New tz_id and orderid values are worked out from the list, not the
' database, so the list must hold the current rows for the fx_no being edited. TableZdyRuleClass
' does the same for pub_calc_template<tablekey> rows and cascades deletes into two detail tables.
' Each database call clears g_db.SqlParameters first, because the same DbClass and its parameter
' list are reused from call to call.
Imports Az3D.Base
Public Class TableXmtzClass
    Inherits List(Of XmtzClass)
''' <summary>
''' The instance created here is replaced in the constructor by the caller's DbClass, so every query
''' runs through the object passed in.
''' </summary>
Public g_db As New SqlDB.DbClass
    Sub New(tablekey As String, ByVal g_db As SqlDB.DbClass)
        Me.g_db = g_db
        ' Rows for all fx_no values are loaded, sorted by orderid, so items sharing an fx_no sit
        ' in the list in orderid order.
        Dim sh_sql As String = "select * from sys_qd_xmtz2" & tablekey & " order by orderid asc"
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sh_sql, ds)
        ' A missing or empty result leaves the list empty rather than failing.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Dim Rows As DataRow
            For Each Rows In ds.Tables(0).Rows
                Dim Cls As New XmtzClass
                Cls.Fx_no = CType(Rows("fx_no"), String)
                Cls.Tz_id = CType(Rows("tz_id"), Integer)
                Cls.Tz_na = Rows("tz_na")
                ' A ♀ in stored text becomes a line break. ToString turns a DBNull here into an
                ' empty string, while the CType and CInt conversions on the other columns throw on
                ' DBNull.
                Cls.Tz_nr = Rows("tz_nr").ToString.Replace("♀", vbCrLf)
                Cls.Orderid = CInt(Rows("orderid"))
                Cls.Islook = CType(Rows("islook"), Integer)
                ' A null isCheck column keeps the default False; only the value "1" sets it True.
                If Not IsDBNull(Rows("isCheck")) Then Cls.isCheck = Rows("isCheck") = "1"
                Me.Add(Cls)
            Next
        End If
    End Sub
    ''' <param name="pubqdno"></param>
    Sub SelectData(pubqdno As String, tablekey As String)
        Dim rds As DataSet = Nothing
        Dim sh_sql As String = "select fx_no,tz_id, tz_na ,tz_nr,orderid,islook from sys_qd_xmtz2" & tablekey & " where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubqdno)

        Dim k As Integer = Me.Count - 1
        If k < 0 Then Return
    End Sub
    ''' <summary>
    ''' 新加项目特征
    ''' </summary>
    ''' <param name="pubqdno">分项号</param>
    ''' <param name="OrgionXmtzObj">参照项目特征</param>
    Public Sub AddXmtzData(pubqdno As String, tablekey As String, ByVal OrgionXmtzObj As XmtzClass)
        Dim rds As DataSet = Nothing
        ' Both numbers come from the in-memory list, one past the highest existing value for this
        ' fx_no, and are fixed before the insert runs.
        Dim sh_orderid As Integer = Getcmtz_NextOrderid(pubqdno)
        Dim tz_id As Integer = Getcmtz_NextTzid(pubqdno)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubqdno)
        g_db.SqlParameters.Add(tz_id)
        g_db.SqlParameters.Add(OrgionXmtzObj.Tz_na)
        g_db.SqlParameters.Add(OrgionXmtzObj.Tz_nr)
        g_db.SqlParameters.Add(sh_orderid)
        ' A new row always gets islook 0. Parameters go in the order fx_no, tz_id, tz_na, tz_nr,
        ' orderid, islook, isCheck, which has to match the table's column order because the insert
        ' names no columns.
        g_db.SqlParameters.Add(0)
        Dim strSql As String = ""

        strSql = "insert into Sys_qd_xmtz2" & tablekey & " values(?,?,?,?,?,?,?) "
        ' The seventh parameter is added after the SQL text is built, so all seven placeholders
        ' have a value when the statement runs.
        If OrgionXmtzObj.isCheck Then
            g_db.SqlParameters.Add(1)
        Else
            g_db.SqlParameters.Add(0)
        End If
        Dim b As Boolean = g_db.ExecSQLPara(strSql, True, "新增项目特征出错！")
        ' The list gains the item only when ExecSQLPara reports success, so a failed insert leaves
        ' list and table matching.
        If b Then
            Dim cls As New XmtzClass
            cls.Fx_no = pubqdno
            cls.Tz_id = tz_id
            cls.Tz_na = OrgionXmtzObj.Tz_na
            cls.Tz_nr = OrgionXmtzObj.Tz_nr
            cls.Orderid = sh_orderid
            cls.Islook = 0
            cls.isCheck = OrgionXmtzObj.isCheck = "1"
            Me.Add(cls)
        End If
    End Sub

    ''' <summary>
    ''' Adds a blank feature named by addProperty, with empty content, using the same id and order
    ''' numbering as the copy overload.
    ''' </summary>
    Public Sub AddXmtzData(pubqdno As String, tablekey As String, Optional ByVal addProperty As String = "自定义特征")
        Dim rds As DataSet = Nothing

        Dim sh_orderid As Integer = Getcmtz_NextOrderid(pubqdno)
        Dim tz_id As Integer = Getcmtz_NextTzid(pubqdno)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubqdno)
        g_db.SqlParameters.Add(tz_id)
        g_db.SqlParameters.Add(addProperty)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(sh_orderid)
        g_db.SqlParameters.Add(0)
        Dim strSql As String = "insert into Sys_qd_xmtz2" & tablekey & " values(?,?,?,?,?,?,?) "
        g_db.SqlParameters.Add(0)
        Dim b As Boolean = g_db.ExecSQLPara(strSql, True, "新增项目特征出错！")
        If b Then
            Dim cls As New XmtzClass
            cls.Fx_no = pubqdno
            cls.Tz_id = tz_id
            cls.Tz_na = addProperty
            cls.Tz_nr = ""
            cls.Orderid = sh_orderid
            cls.Islook = 0
            Me.Add(cls)
        End If
    End Sub

    Public Sub AddXmtzData(dr As DataRow, tablekey As String, Optional ByVal addProperty As String = "自定义特征")
        ' The row's qd_no value becomes the fx_no key of the new item and drives the id and order
        ' lookups.
        Dim fxno = dr("qd_no")
        Dim rds As DataSet = Nothing

        Dim sh_orderid As Integer = Getcmtz_NextOrderid(fxno)
        Dim tz_id As Integer = Getcmtz_NextTzid(fxno)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(tz_id)
        g_db.SqlParameters.Add(addProperty)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(sh_orderid)
        g_db.SqlParameters.Add(0)
        Dim strSql As String = ""
        g_db.SqlParameters.Add("0")
        strSql = "insert into Sys_qd_xmtz2" & tablekey & " values(?,?,?,?,?,?,?) "
        Dim b As Boolean = g_db.ExecSQLPara(strSql, True, "新增项目特征出错！")
        If b Then
            Dim cls As New XmtzClass
            cls.Fx_no = fxno
            cls.Tz_id = tz_id
            cls.Tz_na = addProperty
            cls.Tz_nr = ""
            cls.Orderid = sh_orderid
            cls.Islook = 0
            cls.isCheck = False
            Me.Add(cls)
        End If
    End Sub
    Public Sub DeleteXmtzData(ByVal dr As XmtzClass, tablekey As String)
        ' Rows are matched on both tz_id and fx_no because tz_id is numbered per fx_no and repeats
        ' across different fx_no values.
        Dim strSql As String = "delete from Sys_qd_xmtz2" & tablekey & " where tz_id=? and fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dr.Tz_id)
        g_db.SqlParameters.Add(dr.Fx_no)
        Dim b As Boolean = g_db.ExecSQLPara(strSql, True, "删除项目特征出错！")
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dr.Tz_id)
        g_db.SqlParameters.Add(dr.Fx_no)
        b = g_db.ExecSQLPara(strSql, True, "新增项目特征出错！")
        ' List.Remove uses default reference equality for XmtzClass, so dr must be the very
        ' instance held in this list.
        If b Then
            Me.Remove(dr)
        End If
    End Sub


    Public Sub DeleteXmtzData(ByVal Fx_no As String, tablekey As String)

        Dim strSql As String = "delete from Sys_qd_xmtz2" & tablekey & " where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Fx_no)
        Dim b As Boolean = g_db.ExecSQLPara(strSql, True, "删除项目特征出错！")
        If b Then
            ' ToList takes a snapshot first; removing items while enumerating the live Where query
            ' would throw InvalidOperationException.
            For Each xmtz In Me.Where(Function(x) x.Fx_no = Fx_no).ToList
                Me.Remove(xmtz)
            Next

        End If
    End Sub


    ''' <summary>
    ''' Example: orderids 1, 3 and 4 for this fx_no give 5; no rows for it gives 1.
    ''' </summary>
    Private Function Getcmtz_NextOrderid(fxno As String) As Integer
        Dim qryList = Me.Where(Function(x) x.Fx_no = fxno)
        If qryList Is Nothing OrElse qryList.Count = 0 Then
            Return 1
        End If

        Return qryList.Max(Function(x) x.Orderid) + 1
    End Function

    ''' <summary>
    ''' Gaps left by deletions are not reused: tz_ids 1, 2 and 5 give 6.
    ''' </summary>
    Private Function Getcmtz_NextTzid(fxno As String) As Integer
        Dim qryList = Me.Where(Function(x) x.Fx_no = fxno)
        If qryList Is Nothing OrElse qryList.Count = 0 Then
            Return 1
        End If

        Return qryList.Max(Function(x) x.Tz_id) + 1
    End Function
    ''' <summary>
    ''' Swaps the stored orderid of two rows with two updates. The XmtzClass objects keep their old
    ''' Orderid values, so the list no longer matches the table until it is updated or reloaded.
    ''' </summary>
    Public Sub MoveData(currentRow As XmtzClass, targetRow As XmtzClass, tableKey As String)
        Dim sh_sql As String = "update Sys_qd_xmtz2" & tableKey & " set orderid = ? where fx_no =? and tz_id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(targetRow.Orderid)
        g_db.SqlParameters.Add(currentRow.Fx_no)
        g_db.SqlParameters.Add(currentRow.Tz_id)
        Dim b As Boolean = g_db.ExecSQLPara(sh_sql, True, "项目特征移动出错！")

        g_db.SqlParameters.Clear()
        ' currentRow.Orderid still holds its old value here. Example: current 2 and target 5 leave
        ' current at 5 and target at 2 in the table.
        g_db.SqlParameters.Add(currentRow.Orderid)
        g_db.SqlParameters.Add(targetRow.Fx_no)
        g_db.SqlParameters.Add(targetRow.Tz_id)
        b = g_db.ExecSQLPara(sh_sql, True, "项目特征移动出错！")
    End Sub
End Class
''' <summary>
''' Plain holder for one row of the sys_qd_xmtz2 table.
''' </summary>
Public Class XmtzClass
    Public Property isCheck As Boolean = False
    Public Property Fx_no As String
    Public Property Tz_id As Integer
    Public Property Tz_na As String
    Public Property Tz_nr As String
    Public Property Orderid As Integer
    Public Property Islook As Integer
    ''' <summary>
    ''' Writes the auto-property backing fields directly; isCheck keeps its default False.
    ''' </summary>
    Public Sub New(ByVal fx_no As String, ByVal id As Integer,
                            ByVal na As String, ByVal nr As String, ByVal orderid As Integer, islook As Integer)
        _fx_no = fx_no
        _tz_id = id
        _tz_na = na
        _tz_nr = nr
        _orderid = orderid
        _islook = islook

    End Sub
    Sub New()

    End Sub
End Class

Public Class TableZdyRuleClass
    Inherits List(Of ZdyRuleClass)
    ''' <summary>
    ''' Replaced in the constructor by the caller's DbClass, as in TableXmtzClass.
    ''' </summary>
    Private g_db As New SqlDB.DbClass

    Sub New(tablekey As String, ByVal g_db As SqlDB.DbClass)
        Me.g_db = g_db
        Dim dataList As New List(Of ZdyRuleClass)
        Dim sh_sql As String = "select * from pub_calc_template" & tablekey & " order by orderid asc"
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sh_sql, ds)
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Dim Rows As DataRow
            For Each Rows In ds.Tables(0).Rows
                Dim Cls As New ZdyRuleClass
                Cls.Id = CInt(Rows("id"))
                Cls.Pid = CInt(Rows("pid"))
                Cls.Name = CType(Rows("name"), String)
                Cls.RuleValue = CType(Rows("ruleValue"), String)
                Cls.OrderId = CInt(Rows("orderid"))
                Me.Add(Cls)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The item joins the list before the insert runs and stays whatever ExecSQLPara returns. The
    ''' rule value is an empty literal in the SQL, so only four parameters are bound.
    ''' </summary>
    Public Sub AddData(id As Integer, pid As Integer, name As String, orderid As Integer, tablekey As String)
        Dim z As New ZdyRuleClass
        Dim strSql As String = "insert into pub_calc_template" & tablekey & " values(?,?,?,'',?)"
        z.Id = id
        z.Pid = pid
        z.Name = name
        z.RuleValue = ""
        z.OrderId = orderid
        Me.Add(z)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(orderid)
        Dim b As Boolean = g_db.ExecSQLPara(strSql, True, "")
    End Sub

    ''' <summary>
    ''' Deletes bottom-up: first rows of the _add table whose pid is a detail id under this
    ''' template, then the detail rows, then the template row. The first subquery needs the detail
    ''' rows to still exist.
    ''' </summary>
    Public Sub deleteData(dataobj As ZdyRuleClass, tablekey As String)
        Dim strSql As String = "delete from sys_zdy_template_detail_add" & tablekey & " where pid in (select id from sys_zdy_template_detail" & tablekey & " where pid=" & dataobj.Id & ")"
        g_db.SqlParameters.Clear()
        Dim b As Boolean = g_db.ExecSQLPara(strSql, True, "")
        strSql = "delete from sys_zdy_template_detail" & tablekey & " where pid=" & dataobj.Id & ""
        g_db.SqlParameters.Clear()
        b = g_db.ExecSQLPara(strSql, True, "")
        strSql = "delete from pub_calc_template" & tablekey & " where id=" & dataobj.Id & ""
        g_db.SqlParameters.Clear()
        b = g_db.ExecSQLPara(strSql, True, "")
        ' The item leaves the list whatever the three deletes returned.
        Me.Remove(dataobj)
    End Sub
End Class

''' <summary>
''' One template row: id, parent pid, name, rule text and sort order.
''' </summary>
Public Class ZdyRuleClass
    Private _id As Integer
    Private _pid As Integer
    Private _name As String
    Private _ruleValue As String
    Private _orederId As Integer = 0

    ''' <summary>
    ''' pid arrives as a String and is converted implicitly to Integer, so non-numeric text throws
    ''' InvalidCastException. The ∑ to " 且 " replacement happens only in these constructors, not in
    ''' the RuleValue setter that the table loader uses.
    ''' </summary>
    Public Sub New(ByVal id As Integer,
                            ByVal pid As String, ByVal name As String, ByVal ruleValue As String)
        _id = id
        _pid = pid
        _name = name
        ruleValue = ruleValue.Replace("∑", " 且 ")
        _ruleValue = ruleValue
    End Sub

    Public Sub New(ByVal id As Integer,
                            ByVal pid As String, ByVal name As String, ByVal ruleValue As String, ByVal orderId As Integer)
        ' Runs the four-argument constructor, including its ∑ replacement, then sets the order.
        Me.New(id, pid, name, ruleValue)
        _orederId = orderId

    End Sub
    Sub New()

    End Sub
    Public Property Id As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property
    Public Property Pid As Integer
        Get
            Return _pid
        End Get
        Set(ByVal value As Integer)
            _pid = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Public Property RuleValue As String
        Get
            Return _ruleValue
        End Get
        Set(ByVal value As String)
            _ruleValue = value
        End Set
    End Property
    Public Property OrderId As Integer
        Get
            Return _orederId
        End Get
        Set(ByVal value As Integer)
            _orederId = value
        End Set
    End Property


End Class
