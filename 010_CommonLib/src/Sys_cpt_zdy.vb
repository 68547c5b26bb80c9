' Loads the rows of the database tables Sys_cpt_zdy_detail and Sys_qd_xmtz2 into typed in-memory
' lists and writes detail changes back through the shared g_db object. Each table class is a List
' whose constructor runs a select * query and wraps every returned DataRow in a row object. Its
' Delete and Inser methods run the row's SQL first and then change the list, so the list follows
' the database only when the statement does not throw. The detail row class adds positional "?"
' parameters to g_db.SqlParameters before each ExecSQLPara call, so the parameters must be added
' in placeholder order. The _add and xmtz2 row classes only carry data, since their Insert, Delete
' and update bodies are empty.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports PeltaTia
Imports Az3D.Base
Imports DevExpress.Utils.Serialization.Xml
Imports SqlDbOperating
Imports SqlDbOperating.SqlPublicModule

#Region "用于管理表Sys_cpt_zdy_detail"

''' <summary>
''' List of the Sys_cpt_zdy_detail rows, filled once at construction. Later database changes show up
''' here only when they go through Delete or Inser on this instance.
''' </summary>
Public Class TablebSys_cpt_zdy_detail
    Inherits List(Of Sys_cpt_zdy_detail)
    ''' <summary>
    ''' Link to the xmtz2 table. The constructor leaves it Nothing, and Init sets it only on a new
    ''' instance, not on Me.
    ''' </summary>
    Public Table_Sys_qd_xmtz2 As TableSys_qd_xmtz2
    ''' <summary>
    ''' Reads the whole table through g_db into a DataSet and adds one row object per DataRow, in
    ''' the order the query returns them. It reads Tables(0) directly, so it needs the query to have
    ''' filled at least one table.
    ''' </summary>
    Public Sub New()
        Dim strDB = "select * from Sys_cpt_zdy_detail"
        Dim g_ds As New DataSet()
        g_db.QueryInterfacePara(strDB, g_ds, "")
        For i As Integer = 0 To g_ds.Tables(0).Rows.Count - 1
            Dim dr As DataRow = g_ds.Tables(0).Rows(i)
            Dim obj = New Sys_cpt_zdy_detail(dr)
            Add(obj)
        Next
    End Sub
    ''' <summary>
    ''' The SQL runs first; if it throws, Remove is skipped and the list still holds the row.
    ''' </summary>
    Public Sub Delete(obj As Sys_cpt_zdy_detail)
        obj.Delete()
        Remove(obj)
    End Sub
    ''' <summary>
    ''' Same order as Delete: Add runs only after the insert statement has returned.
    ''' </summary>
    Public Sub Inser(obj As Sys_cpt_zdy_detail)
        obj.Insert()
        Add(obj)
    End Sub
    ''' <summary>
    ''' Loads fresh copies of both tables and links them both ways, so each can reach the other. The
    ''' LINQ results and the maximum Id are kept only in locals.
    ''' </summary>
    Public Sub Init()
        Dim table1 As New TableSys_qd_xmtz2
        Dim table As New TablebSys_cpt_zdy_detail
        table.Table_Sys_qd_xmtz2 = table1
        table1.TablebSys_cpt_zdy_detail = table
        Dim aa As New Sys_cpt_zdy_detail
        Dim lsts = (From x In table.Table_Sys_qd_xmtz2 Where x.fx_no = aa.qd_no).ToList
        Dim lst = (From x In table Where x.qd_no = "001").ToList
        Dim lsts1 = (From x In table Order By x.Id).ToList()
        Dim max = table.Max(Function(x) x.Id)
    End Sub
End Class

''' <summary>
''' One row of Sys_cpt_zdy_detail. The DataRow constructor maps the columns to fields, and Insert,
''' Delete and update write the row back through g_db.
''' </summary>
Public Class Sys_cpt_zdy_detail
    Private _Sys_qd_xmtz2 As List(Of Sys_qd_xmtz2)
    Private _id As Integer
    Private _parent_id As String
    Private _pid As Integer
    Private _qd_no As String
    Private _qd_name As String
    Private _qd_dw As String
    Private _countitem As String
    Private _addstr As String
    Private _orderId As Integer
    Private _formula As String
    Private _typename As String
    Private _property As String
    ''' <summary>
    ''' Column values are assigned by implicit conversion, so a DBNull in a column read without
    ''' ToString fails the cast. The formula column is read through ToString, so a DBNull there
    ''' becomes an empty string instead.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        ' Order falls back to id unless yl1 holds a nonzero number. With id 7, a yl1 of "" or 0
        ' gives 7, while a yl1 of 3 gives 3. OrElse short-circuits, so the comparison with 0 runs
        ' only once yl1 is known to be numeric.
        If Not (Not dr("yl1") Is Nothing AndAlso dr("yl1").ToString <> "" AndAlso IsNumeric(dr("yl1"))) OrElse dr("yl1") = 0 Then
            _orderId = dr("id")
        Else
            _orderId = dr("yl1")
        End If
        _id = dr("id")
        ' The pid text is converted back to Integer by this assignment.
        _pid = dr("pid").ToString
        _parent_id = dr("parent_id")
        _qd_no = dr("qd_no")
        _qd_name = dr("qd_name")
        _qd_dw = dr("qd_dw")
        _countitem = dr("countitem")
        _property = dr("property")
        _addstr = dr("addstr")
        _express = dr("express")
        _orderId = Me.OrderId
        _typename = dr("typename")
        _formula = dr("formula").ToString
    End Sub
    ''' <summary>
    ''' Browsable(False) hides the list from property grids and designers. The DataRow constructor
    ''' does not fill it.
    ''' </summary>
    <Browsable(False)>
    Public Property Sys_qd_xmtz2 As List(Of Sys_qd_xmtz2)
        Get
            Return _Sys_qd_xmtz2
        End Get
        Set(value As List(Of Sys_qd_xmtz2))
            _Sys_qd_xmtz2 = value
        End Set
    End Property
    ''' <summary>
    ''' Writes only id, pid, qd_no and qd_name and leaves the other columns to the database. The
    ''' parameters are positional, so the four Add calls must stay in the same order as the
    ''' placeholders.
    ''' </summary>
    Public Sub Insert()

        Dim strDB = "insert into Sys_cpt_zdy_detail(id,pid,qd_no,qd_name) values(?,?,?,?)"
        g_db.SqlParameters.Add(Id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(Pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(qd_no, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(qd_name, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(strDB, True, "", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Id is concatenated into the statement text; as an Integer it needs no quotes.
    ''' </summary>
    Public Sub Delete()

        Dim strDB = "delete from Sys_cpt_zdy_detail where id=" & Id
        g_db.ExecSQLPara(strDB, True, "", CommandType.Text)

    End Sub
    ''' <summary>
    ''' Saves only qd_no and qd_name. Id is added last because the where clause's placeholder comes
    ''' last.
    ''' </summary>
    Public Sub update()
        Dim strDB = "update Sys_cpt_zdy_detail set qd_no=?,qd_name=? where id=?"
        g_db.SqlParameters.Add(qd_no, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(qd_name, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(Id, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(strDB, True, "", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Works on the plain list returned by Init, not on a table object, so Remove here changes only
    ''' that local list. The new object has Id 0 and Nothing strings, so its statements target id 0.
    ''' </summary>
    Public Sub ThenTest()
        Dim statements = Me.Init()
        Dim obj = statements.Where(Function(x) x.Id = 1)
        Dim lst As New Sys_cpt_zdy_detail
        lst.Delete()
        lst.update()
        lst.Insert()

        statements.Remove(lst)
    End Sub
    ''' <summary>
    ''' Runs the same query and mapping as the table constructor, but returns a new plain List and
    ''' leaves Me unchanged.
    ''' </summary>
    Public Function Init() As List(Of Sys_cpt_zdy_detail)
        Dim lists As New List(Of Sys_cpt_zdy_detail)

        Dim strDB = "select * from Sys_cpt_zdy_detail"
        Dim g_ds As New DataSet()
        g_db.QueryInterfacePara(strDB, g_ds, "")
        For i As Integer = 0 To g_ds.Tables(0).Rows.Count - 1
            Dim dr As DataRow = g_ds.Tables(0).Rows(i)
            Dim obj = New Sys_cpt_zdy_detail(dr)
            lists.Add(obj)
        Next
        Return lists
    End Function
    Sub New()

    End Sub
    Public Property Id As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property
    Public Property Parent_id As String
        Get
            Return _parent_id
        End Get
        Set(value As String)
            _parent_id = value
        End Set
    End Property
    Public Property Pid As Integer
        Get
            Return _pid
        End Get
        Set(value As Integer)
            _pid = value
        End Set
    End Property
    Public Property qd_no As String
        Get
            Return _qd_no
        End Get
        Set(value As String)
            _qd_no = value
        End Set
    End Property
    Public Property qd_name As String
        Get
            Return _qd_name
        End Get
        Set(value As String)
            _qd_name = value
        End Set
    End Property
    Public Property qd_dw As String
        Get
            Return _qd_dw
        End Get
        Set(value As String)
            _qd_dw = value
        End Set
    End Property
    Public Property countitem As String
        Get
            Return _countitem
        End Get
        Set(value As String)
            _countitem = value
        End Set
    End Property
    Public Property addstr As String
        Get
            Return _addstr
        End Get
        Set(value As String)
            _addstr = value
        End Set
    End Property
    Public Property OrderId As Integer
        Get
            Return _orderId
        End Get
        Set(value As Integer)
            _orderId = value
        End Set
    End Property
    Public Property Formula As String
        Get
            Return _formula
        End Get
        Set(value As String)
            _formula = value
        End Set
    End Property

    Public Property Typename As String
        Get
            Return _typename
        End Get
        Set(value As String)
            _typename = value
        End Set
    End Property

    Public Property propertyValue As String
        Get
            Return _property
        End Get
        Set(value As String)
            _property = value
        End Set
    End Property

    Public Property Express As String
        Get
            Return _express
        End Get
        Set(value As String)
            _express = value
        End Set
    End Property


    Private _express As String
    Private _sys_cpt_zdy_detail_add As List(Of Sys_cpt_zdy_detail_add)
    ''' <summary>
    ''' Hidden from property grids; the DataRow constructor does not fill it.
    ''' </summary>
    <Browsable(False)>
    Public Property sys_cpt_zdy_detail_add As List(Of Sys_cpt_zdy_detail_add)
        Get
            Return _sys_cpt_zdy_detail_add
        End Get
        Set(value As List(Of Sys_cpt_zdy_detail_add))
            _sys_cpt_zdy_detail_add = value
        End Set
    End Property
End Class
#End Region
''' <summary>
''' Holds Sys_cpt_zdy_detail_add items. Its constructor loads nothing, so it starts empty.
''' </summary>
Public Class TbSys_cpt_zdy_detail_add
    Inherits List(Of Sys_cpt_zdy_detail_add)
    Public Sub New()
    End Sub
End Class

''' <summary>
''' Name and value pair tied to a parent through Pid. Its Insert, Delete and update do nothing, so
''' any change stays in memory.
''' </summary>
Public Class Sys_cpt_zdy_detail_add
    Private _pid As Integer
    Private _Id As Integer
    Private _name As String
    Private _value As String

    Public Sub New()
    End Sub
    Public Property Pid As Integer
        Get
            Return _pid
        End Get
        Set(value As Integer)
            _pid = value
        End Set
    End Property
    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property
    Public Property Value As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property
    Public Sub Insert()
    End Sub
    Public Sub Delete()
    End Sub
    Public Sub update()
    End Sub
End Class
#Region "用于管理Sys_qd_xmtz2"

''' <summary>
''' Loads Sys_qd_xmtz2 the same way as the detail table. When the DataSet is Nothing or has no
''' tables, it skips loading and stays an empty list.
''' </summary>
Public Class TableSys_qd_xmtz2
    Inherits List(Of Sys_qd_xmtz2)
    ''' <summary>
    ''' Back-link to the detail table, set by TablebSys_cpt_zdy_detail.Init.
    ''' </summary>
    Public TablebSys_cpt_zdy_detail As TablebSys_cpt_zdy_detail
    Public Sub New()
        Dim strDB = "select * from Sys_qd_xmtz2"
        Dim ds As New DataSet
        g_db.QueryInterfacePara(strDB, ds, "")
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim obj = New Sys_qd_xmtz2(dr)
                Add(obj)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The row's Delete has an empty body, so only the list changes.
    ''' </summary>
    Public Sub Delete(obj As Sys_qd_xmtz2)
        obj.Delete()
        Remove(obj)
    End Sub
    Public Sub Inser(obj As Sys_qd_xmtz2)
        obj.Insert()
        Add(obj)
    End Sub
End Class
Public Class Sys_qd_xmtz2
    Private _fx_no As String
    Private _tz_id As Integer
    Private _tz_na As String
    Private _tz_nr As String
    Private _orderid As Integer
    Private _islook As Integer
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Columns convert implicitly into the typed fields, so tz_id, orderid and islook must hold
    ''' values convertible to Integer.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        _fx_no = dr("fx_no")
        _tz_id = dr("tz_id")
        _tz_na = dr("tz_na")
        _tz_nr = dr("tz_nr")
        _orderid = dr("orderid")
        _islook = dr("islook")
    End Sub
    Public Sub Insert()
    End Sub
    Public Sub Delete()
    End Sub
    Public Sub update()
    End Sub
    Public Property fx_no As String
        Get
            Return _fx_no
        End Get
        Set(value As String)
            _fx_no = value
        End Set
    End Property
    Public Property tz_id As Integer
        Get
            Return _tz_id
        End Get
        Set(value As Integer)
            _tz_id = value
        End Set
    End Property
    Public Property tz_na As String
        Get
            Return _tz_na
        End Get
        Set(value As String)
            _tz_na = value
        End Set
    End Property
    Public Property tz_nr As String
        Get
            Return _tz_nr
        End Get
        Set(value As String)
            _tz_nr = value
        End Set
    End Property
    Public Property orderid As Integer
        Get
            Return _orderid
        End Get
        Set(value As Integer)
            _orderid = value
        End Set
    End Property
    Public Property islook As Integer
        Get
            Return _islook
        End Get
        Set(value As Integer)
            _islook = value
        End Set
    End Property
End Class
#End Region








''' <summary>
''' Two-value enum; with default numbering, QDMode is 0 and DEMode is 1.
''' </summary>
Public Enum ModeFlag
    QDMode
    DEMode
End Enum
