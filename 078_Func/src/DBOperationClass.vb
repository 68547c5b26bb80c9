' Static data-access helpers over a component catalogue. It has four levels: type rows, class rows
' under a type, public items under a class, and instance rows that point to a public item through
' pub_id and to a parent through pid. Every query goes through the shared g_db object in the same
' way: clear its SqlParameters list, add values in the order of the ? placeholders, then run
' QueryInterfacePara or ExecSQLPara. Two calls must therefore never interleave on that shared
' list. Lookups walk the joins instance → public item → class → type and fall back to 0, -1 or an
' empty string when nothing matches. Other helpers compute next ids and order numbers as max plus
' one, build size description strings from stored parameter lists, pick unused copy names, and
' insert or delete rows for items, properties, custom sections and saved CAD layer data.
Imports System.Text.RegularExpressions
Imports CadLib

''' <summary>
''' Every member is Shared and the class keeps no fields, so all state lives in the database and in
''' the global g_db object.
''' </summary>
Public Class DBOperationClass
    ''' <summary>
    ''' Follows an instance id to its type. It goes from ins_cpt_item.pub_id to pub_cpt_item, then
    ''' that row's pid to pub_cpt_class, then the class pid to pub_cpt_type, and returns the type
    ''' id. A failed query, an empty result and a stored id of 0 all return 0, so callers cannot
    ''' tell a broken chain from a query error.
    ''' </summary>
    Public Shared Function GetClassTypeId(ByVal id As Integer) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select c.id from pub_cpt_class a ,pub_cpt_item b,pub_cpt_type c, ins_cpt_item d where d.id=? and d.pub_id= b.id and b.pid= a.id and a.pid=c.id"

        ' Clearing first is required because the parameter list is shared by every method here;
        ' leftovers from an earlier call would shift the positional ? binding.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件类型出错！") Then
            Return 0
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        If CInt(rs.Tables(0).Rows(0)(0)) = 0 Then
            Return 0
        End If
        Return rs.Tables(0).Rows(0)(0)
    End Function
    ''' <summary>
    ''' Exact match on typename. If several classes share the name, only the first row the database
    ''' returns is used, and the query does not fix that order.
    ''' </summary>
    Public Shared Function GetClassIdByClassName(ByVal className As String) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select id from pub_cpt_class where typename=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件类型出错！") Then
            Return 0
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        If CInt(rs.Tables(0).Rows(0)(0)) = 0 Then
            Return 0
        End If
        Return rs.Tables(0).Rows(0)(0)
    End Function
    ''' <summary>
    ''' Same walk as GetClassTypeId, but it starts one step later, from a public item id, so
    ''' ins_cpt_item is not joined.
    ''' </summary>
    Public Shared Function GetClassTypepubId(ByVal pubid As Integer) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select c.id from pub_cpt_class a ,pub_cpt_item b,pub_cpt_type c where  b.id=? and b.pid=a.id and a.pid=c.id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件类型出错！") Then
            Return 0
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        If CInt(rs.Tables(0).Rows(0)(0)) = 0 Then
            Return 0
        End If
        Return rs.Tables(0).Rows(0)(0)
    End Function
    ''' <summary>
    ''' Runs the same query as GetClassIdByClassName. It leaves through Exit Function on a failed
    ''' query or no match, which returns the Integer default of 0.
    ''' </summary>
    Public Shared Function Getpub_cpt_classId(ByVal classname As String) As Integer
        Dim strSql As String = Nothing
        Dim rs As DataSet = Nothing
        Dim typeid As Integer
        strSql = "select id from pub_cpt_class where typename=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(classname)
        ' Exit Function here leaves the implicit return value at 0.
        If g_db.QueryInterfacePara(strSql, rs, "查询构件类型表不成功！") = False Then Exit Function
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Exit Function
        End If
        ' The column is read by the name id, so the select list must keep that column name.
        typeid = rs.Tables(0).Rows(0).Item("id")
        Return typeid
    End Function

    ''' <summary>
    ''' Returns the cpttype text of the type reached from an instance id, using the same four-table
    ''' join as GetClassTypeId. A failed query or no row gives an empty string.
    ''' </summary>
    Public Shared Function GetClassType(ByVal type As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select c.cpttype from pub_cpt_class a ,pub_cpt_item b,pub_cpt_type c, ins_cpt_item d where d.id=? and d.pub_id= b.id and b.pid= a.id and a.pid=c.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件类型出错！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            Return ""
        End If
        ' The cell comes back as an Object and is converted to String implicitly.
        Return rs.Tables(0).Rows(0)(0)
    End Function
    ''' <summary>
    ''' Finds the class whose typename matches and whose parent type has the given cpttype. This
    ''' keeps two classes with the same name under different types apart. Returns 0 through Exit
    ''' Function when nothing matches.
    ''' </summary>
    Public Shared Function GetCptClassID(ByVal cpttype As String, ByVal typename As String) As Integer
        Dim strSql As String = Nothing
        Dim rs As DataSet = Nothing
        Dim typeid As Integer
        ' cpttype binds to the first ? and typename to the second, so the two Add calls below must
        ' stay in that order.
        strSql = "select a.id from pub_cpt_class a, pub_cpt_type b where  b.cpttype=? and  b.id=a.pid and a.typename=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cpttype)
        g_db.SqlParameters.Add(typename)
        If g_db.QueryInterfacePara(strSql, rs, "查询构件类型表不成功！") = False Then Exit Function
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Exit Function
        End If
        typeid = rs.Tables(0).Rows(0).Item("id")
        Return typeid
    End Function
    ''' <summary>
    ''' Overload that returns the pid of a public item, which the joins elsewhere in this class
    ''' treat as the id of its class. Returns 0 when the item is missing or the query fails.
    ''' </summary>
    Public Shared Function GetCptClassID(ByVal pubid As Integer) As Integer
        Dim strSql As String = Nothing
        Dim rs As DataSet = Nothing
        Dim typeid As Integer
        strSql = "select pid from pub_cpt_item where id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If g_db.QueryInterfacePara(strSql, rs, "查询构件类型表不成功！") = False Then Exit Function
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Exit Function
        End If
        typeid = rs.Tables(0).Rows(0).Item("pid")
        Return typeid
    End Function
    ''' <summary>
    ''' Maps an instance id to its public item id. An id of 0 returns 0 without a query. A failed
    ''' query or a missing row shows a message box and returns -1, so callers can tell "no instance
    ''' given" (0) from "lookup failed" (-1).
    ''' </summary>
    Public Shared Function GetPubId(ByVal type As Integer) As Integer
        If type = 0 Then Return 0
        Dim rs As DataSet = Nothing
        Dim sql As String = "select pub_id from ins_cpt_item where id=?"
        Dim pub_id As Integer
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例出错！") Then
            MsgBox("查询构件实例出错")
            Return -1
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            MsgBox("查询构件实例出错")
            rs.Dispose()
            rs = Nothing
            Return -1
        End If
        pub_id = rs.Tables(0).Rows(0)(0)
        Return pub_id
    End Function

    ''' <summary>
    ''' Reverse of GetPubId within one parent. It finds the instance row under pid that uses pub_id.
    ''' A query failure returns -1, while no matching instance returns 0, so the two outcomes stay
    ''' distinct.
    ''' </summary>
    Public Shared Function GetId(ByVal pid As Integer, ByVal pub_id As Integer) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select id from ins_cpt_item where pid=? and pub_id=?"
        Dim id As Integer
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pub_id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例出错！") Then
            Return -1
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return 0
        End If
        id = rs.Tables(0).Rows(0)(0)
        Return id
    End Function
    ''' <summary>
    ''' Reads qd_no from pub_qdk for the given id. Returns an empty string when the query fails or
    ''' no row matches.
    ''' </summary>
    Public Shared Function GetPubqdid(ByVal id As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select qd_no from pub_qdk where id=?"
        Dim qd_no As String
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共清单库失败！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        qd_no = rs.Tables(0).Rows(0)("qd_no")

        Return qd_no
    End Function
    ''' <summary>
    ''' Returns the pid column of an instance row. It passes an empty message string to the query
    ''' and returns 0 on failure or no match.
    ''' </summary>
    Public Shared Function GetPaperId(ByVal type As Integer) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select pid from ins_cpt_item where id=?"
        Dim paperid As Integer
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "") Then
            Return 0
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return 0
        End If
        paperid = rs.Tables(0).Rows(0)("pid")
        rs.Dispose()
        rs = Nothing
        Return paperid
    End Function
    ''' <summary>
    ''' Identifies a public item by name, descript and class pid together, and all three must match
    ''' exactly. Returns 0 when no row matches, and otherwise the first row's id.
    ''' </summary>
    Public Shared Function GetCPTPubId(ByVal cptname As String, ByVal descript As String, ByVal pid As Integer) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select id from pub_cpt_item  where name=? and descript=? and pid=? "
        Dim pub_id As Integer
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptname)
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(sql, rs, "得名称构件id出错！") Then
            Return 0
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return 0
        End If
        pub_id = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return pub_id
    End Function
    ''' <summary>
    ''' Next id for pub_cpt_qdde_formula, computed as max(id) + 1; stored ids 1 to 7 give 8. The
    ''' query's Boolean result is not checked. Instead a Nothing rs, an empty table list, no rows,
    ''' or a NULL max all fall back to 1.
    ''' </summary>
    Public Shared Function GetNextFormalid() As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select max(id) from pub_cpt_qdde_formula "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, rs, "查询构件实例计算项目失败！")
        ' OrElse short-circuits, so rs.Tables is touched only when rs exists, and Rows only when
        ' Tables exists.
        If rs Is Nothing OrElse rs.Tables Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        ' max over an empty table returns one row holding DBNull rather than zero rows, so this
        ' check is needed in addition to the row count.
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            rs.Dispose()
            rs = Nothing
            Return 1
        End If
        Dim nextid As Integer = CInt(rs.Tables(0).Rows(0)(0)) + 1
        rs.Dispose()
        rs = Nothing
        Return nextid
    End Function
    ''' <summary>
    ''' Same max + 1 scheme for pub_cpt_item_detail, with the same fallback to 1 for a missing
    ''' DataSet, no rows or a NULL max.
    ''' </summary>
    Public Shared Function GetNextDetailid() As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select max(id) from pub_cpt_item_detail "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, rs, "查询构件实例计算项目失败！")
        If rs Is Nothing OrElse rs.Tables Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            rs.Dispose()
            rs = Nothing
            Return 1
        End If
        Dim nextid As Integer = CInt(rs.Tables(0).Rows(0)(0)) + 1
        rs.Dispose()
        rs = Nothing
        Return nextid
    End Function
    ''' <summary>
    ''' Returns 1 when the query fails. Otherwise it reads row 0 directly, since an aggregate
    ''' without GROUP BY yields exactly one row; only the NULL max of an empty table needs handling.
    ''' </summary>
    Public Shared Function GetNextPrj_axesId() As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select max(id) from prj_axes"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rs, "得下一个id出错！") Then Return 1
        If IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            rs.Dispose()
            rs = Nothing
            Return 1
        End If
        Dim nextid As Integer = CInt(rs.Tables(0).Rows(0)(0)) + 1
        rs.Dispose()
        rs = Nothing
        Return nextid
    End Function
    ''' <summary>
    ''' Next id for ins_cpt_item as max(id) + 1, with the same fallback to 1 on a missing DataSet,
    ''' no rows or an empty table.
    ''' </summary>
    Public Shared Function GetNextins_cpt_item() As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select max(id) from ins_cpt_item"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, rs, "查询公共构件属性失败！")
        If rs Is Nothing OrElse rs.Tables Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            rs.Dispose()
            rs = Nothing
            Return 1
        End If
        Dim nextid As Integer = CInt(rs.Tables(0).Rows(0)(0)) + 1
        rs.Dispose()
        rs = Nothing
        Return nextid
    End Function
    ''' <summary>
    ''' Accepts only names made entirely of \w characters (letters, digits and underscore, including
    ''' Unicode letters under .NET rules). Names with spaces, dots, quotes or brackets are rejected,
    ''' and Nothing or an empty string returns False. The check exists because a table name cannot
    ''' be bound as a ? parameter and is instead joined into the SQL text by the callers.
    ''' </summary>
    Private Shared Function IsSafeTableName(ByVal tableName As String) As Boolean
        If String.IsNullOrEmpty(tableName) Then Return False
        Return Regex.IsMatch(tableName, "^\w+$")
    End Function
    ''' <summary>
    ''' Generic max(id) + 1 for any table name that passes IsSafeTableName. A rejected name or a
    ''' failed query returns 0, while an empty table returns 1, so 0 is the only failure signal.
    ''' Example: a table whose largest id is 41 gives 42.
    ''' </summary>
    Public Shared Function GetTableNextID(ByVal tableName As String) As Integer
        If Not IsSafeTableName(tableName) Then Return 0
        Dim rs As DataSet = Nothing
        Dim sql As String = "select max(id) from " & tableName
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rs, "获取下一个id出错") Then Return 0
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return 1
        End If

        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            rs.Dispose()
            rs = Nothing
            Return 1
        End If
        Dim nextid As Integer = CInt(rs.Tables(0).Rows(0)(0)) + 1
        rs.Dispose()
        rs = Nothing
        Return nextid
    End Function
    ''' <summary>
    ''' Next id for ins_cpt_item_property, using the same max + 1 and fallback-to-1 rules as
    ''' GetNextins_cpt_item.
    ''' </summary>
    Public Shared Function GetNextIns_cpt_item_propertyid() As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select max(id) from ins_cpt_item_property"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, rs, "查询公共构件属性失败！")
        If rs Is Nothing OrElse rs.Tables Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            rs.Dispose()
            rs = Nothing
            Return 1
        End If
        Dim nextid As Integer = CInt(rs.Tables(0).Rows(0)(0)) + 1
        rs.Dispose()
        rs = Nothing
        Return nextid
    End Function
    ''' <summary>
    ''' Delegates to GetNextOrderid, giving the next orderid among public items whose pid equals
    ''' pid.
    ''' </summary>
    Public Shared Function GetNextPub_cpt_itemOrderid(ByVal pid As Integer) As Integer
        Return GetNextOrderid(pid, "pub_cpt_item")
    End Function
    ''' <summary>
    ''' Instance order numbers are counted per parent and per class. The first query reads the class
    ''' (pid) of the public item pubid. The second takes the max orderid over instances under parent
    ''' pid whose public item belongs to that same class. Example: instances of that class under the
    ''' parent with orderid 1 and 4 give 5; none give 1.
    ''' </summary>
    Public Shared Function GetNextins_cpt_itemOrderid(ByVal pid As Integer, ByVal pubid As Integer) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select pid from pub_cpt_item where id =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        g_db.QueryInterfacePara(sql, rs, "查询实例构件表出错!")
        ' A Nothing rs or a public item that is not found yields 1 before the second query runs.
        If rs Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        Dim CrystyleId As Integer
        ' CrystyleId holds the public item's pid, which is its class id, and it filters the
        ' sibling instances below.
        CrystyleId = rs.Tables(0).Rows(0)(0)

        ' The join through pub_cpt_item limits the max to instances whose public item has the same
        ' class pid. Instances of other classes under the same parent do not affect the number.
        sql = "select max(a.orderid) from ins_cpt_item a ,pub_cpt_item b  where a.pid = ? and a.pub_id = b.id and b.pid = ? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(CrystyleId)
        If Not g_db.QueryInterfacePara(sql, rs, "查询实例构件表出错!") Then Return 1
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(rs.Tables(0).Rows(0)(0)) + 1
    End Function
    ''' <summary>
    ''' Returns max(orderid) + 1 among rows of tableName with the given pid. A name failing
    ''' IsSafeTableName, a failed query, or no rows under pid all give 1, so the first child of a
    ''' parent gets order 1.
    ''' </summary>
    Public Shared Function GetNextOrderid(ByVal pid As Integer, ByVal tableName As String) As Integer
        If Not IsSafeTableName(tableName) Then Return 1
        Dim rs As DataSet = Nothing
        Dim sql As String = "select max(orderid) from " & tableName & "  where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共构件表出错!") Then Return 1
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            rs.Dispose()
            rs = Nothing
            Return 1
        End If

        Dim nextorderid As Integer = CInt(rs.Tables(0).Rows(0)(0)) + 1
        rs.Dispose()
        rs = Nothing
        Return nextorderid
    End Function

    ''' <summary>
    ''' Order number across the whole of pub_fb with no parent filter. Returns 1 when the table is
    ''' empty or the query fails.
    ''' </summary>
    Public Shared Function GetPub_fbNextOrderid() As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select max(orderid) from pub_fb "
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rs, "查询自定义清单类型表不成功！") Then Return 1
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(rs.Tables(0).Rows(0)(0)) + 1
    End Function
    ''' <summary>
    ''' Class typename for an instance id, via ins_cpt_item.pub_id → pub_cpt_item.pid →
    ''' pub_cpt_class. Returns an empty string when not found. GetWallPlyByType and the Integer
    ''' overload of GetLayPenCode rely on this result.
    ''' </summary>
    Public Shared Function GetClassName(ByVal ins_id As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select a.typename from pub_cpt_class a ,pub_cpt_item b ,ins_cpt_item c where  c.id=? and  b.id=c.pub_id and b.pid= a.id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件类型出错！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim classname As String = rs.Tables(0).Rows(0)(0)
        Return classname
    End Function
    ''' <summary>
    ''' Same as GetClassName, but it starts from a public item id and so joins only two tables.
    ''' </summary>
    Public Shared Function GetClassNameByPubid(ByVal pub_id As Integer) As String
        Dim rs As DataSet = Nothing
        Dim strSql As String = "select a.typename from pub_cpt_class a ,pub_cpt_item b where b.id=? and b.pid= a.id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pub_id)
        If Not g_db.QueryInterfacePara(strSql, rs, "查询构件类型出错！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim classname As String = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return classname
    End Function
    ''' <summary>
    ''' Runs exactly the same query and returns exactly the same results as GetClassType: cpttype
    ''' for an instance id, or an empty string.
    ''' </summary>
    Public Shared Function GetClassTypeName(ByVal type As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select c.cpttype from pub_cpt_class a ,pub_cpt_item b,pub_cpt_type c, ins_cpt_item d where d.id=? and d.pub_id= b.id and b.pid= a.id and a.pid=c.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件类型出错！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            Return ""
        End If
        Return rs.Tables(0).Rows(0)(0)
    End Function
    ''' <summary>
    ''' cpttype of the type that owns a public item's class. The column is read by name, so the
    ''' select list must keep cpttype.
    ''' </summary>
    Public Shared Function GetClassTypeNameBypubId(ByVal pubid As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select c.cpttype from pub_cpt_class a ,pub_cpt_item b ,pub_cpt_type c where b.id=? and b.pid= a.id and a.pid=c.id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara(sql, rs, "得构件大类型出错！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim classname As String = rs.Tables(0).Rows(0)("cpttype")
        rs.Dispose()
        rs = Nothing
        Return classname
    End Function
    ''' <summary>
    ''' Public item name for an instance id. Instance 0 returns the fixed text "Q0" without touching
    ''' the database. Any other miss shows a message box and returns an empty string.
    ''' </summary>
    Public Shared Function GetNameByType(ByVal type As Integer) As String
        If type = 0 Then Return "Q0"
        Dim rs As DataSet = Nothing
        Dim sql As String = "select a.name from pub_cpt_item a ,ins_cpt_item b where b.id=? and a.id=b.pub_id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件名称出错！") Then
            MsgBox("查询构件名称出错！")
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            MsgBox("查询构件名称出错！")
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim name As String = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return name
    End Function
    ''' <summary>
    ''' descript of the public item behind an instance. An id of 0 returns an empty string silently,
    ''' while a failed or empty lookup also shows a message box.
    ''' </summary>
    Public Shared Function GetdescriptByType(ByVal type As Integer) As String
        If type = 0 Then Return ""

        Dim rs As DataSet = Nothing
        Dim sql As String = "select a.descript from pub_cpt_item a ,ins_cpt_item b where b.id=? and a.id=b.pub_id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件名称出错！") Then
            MsgBox("查询构件名称出错！")
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            MsgBox("查询构件名称出错！")
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim name As String = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return name
    End Function
    ''' <summary>
    ''' Name of the public item whose id is pubid. Unlike GetNameByType, no message box is shown
    ''' when the lookup fails.
    ''' </summary>
    Public Shared Function GetPubNameByType(ByVal pubid As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select name from pub_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara(sql, rs, "得公共构件名称出错！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim name As String = rs.Tables(0).Rows(0)("name")
        rs.Dispose()
        rs = Nothing
        Return name
    End Function
    ''' <summary>
    ''' Takes a public item id, not an instance id, and returns its descript, or an empty string
    ''' when missing.
    ''' </summary>
    Public Shared Function GetPubdescriptBytype(ByVal type As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select descript from pub_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "得公共构件名称出错！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim descript As String = rs.Tables(0).Rows(0)("descript")
        rs.Dispose()
        rs = Nothing
        Return descript
    End Function
    ''' <summary>
    ''' Name of the graphic type used by an instance's public item. The join runs from
    ''' pub_cpt_item.graphytype to pub_cpt_graphy.id.
    ''' </summary>
    Public Shared Function GetGraphyName(ByVal type As Integer) As String
        Dim sql As String
        Dim rs As DataSet = Nothing
        sql = "select b.name from pub_cpt_item a, pub_cpt_graphy b ,ins_cpt_item c where  c.id=? and c.pub_id=a.id and  a.graphytype=b.id "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件图形信息") Then
            ' After a failed query rs may still be Nothing, so Dispose is guarded.
            If rs IsNot Nothing Then rs.Dispose()
            rs = Nothing
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim Name As String = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return Name
    End Function

    ''' <summary>
    ''' Two-step lookup. It first reads the value of the named property on the instance's public
    ''' item. It then treats that text as another public item's name and returns that item's id.
    ''' Example: property value "X" and a public item named "X" with id 12 give 12. Any miss returns
    ''' 0. If several items share the name, the first row returned wins.
    ''' </summary>
    Public Shared Function GetRoomPoperty(ByVal type As Integer, ByVal name As String) As Integer
        Dim sql As String = "select b.value from ins_cpt_item a ,pub_cpt_item_property b where a.id=? and a.pub_id=b.pid and b.name=?"
        Dim rs As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(name)
        If Not (g_db.QueryInterfacePara(sql, rs, "")) Then Return 0
        If rs.Tables(0).Rows.Count = 0 Then Return 0
        ' The value is used below as an exact name match, so a trailing space would stop it
        ' matching.
        Dim value As String = rs.Tables(0).Rows(0).Item("value")
        sql = "select id from pub_cpt_item where name=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(value)
        If Not (g_db.QueryInterfacePara(sql, rs, "")) Then Return 0
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return 0
        End If
        Dim ptype As Integer = rs.Tables(0).Rows(0).Item("id")
        rs.Dispose()
        rs = Nothing
        Return ptype
    End Function
    ''' <summary>
    ''' Reads one named property of an instance from ins_cpt_item_property, where pid is the
    ''' instance id. Returns an empty string when the property is absent or the query fails.
    ''' </summary>
    Public Shared Function GetInsProperPapram(ByVal type As Integer, ByVal name As String) As String
        Dim sql As String = "select value from  ins_cpt_item_property where pid=? and name=?"
        Dim rs As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(name)
        If Not (g_db.QueryInterfacePara(sql, rs, "")) Then Return ""
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return ""
        End If
        Dim paper As String = rs.Tables(0).Rows(0).Item("value")
        rs.Dispose()
        rs = Nothing
        Return paper
    End Function
    ''' <summary>
    ''' Numeric value of a public item's named property, returned as Single. A missing property, a
    ''' failed query or non-numeric text all return 0.0, so a stored zero cannot be told apart from
    ''' absence.
    ''' </summary>
    Public Shared Function GetPubProperParam(ByVal pubtype As Integer, ByVal Name As String) As Single
        Dim rs As DataSet = Nothing
        g_db.SqlParameters.Clear()
        Dim sql As String
        sql = "select value from pub_cpt_item_property where pid=? and  name =?"
        g_db.SqlParameters.Add(pubtype)
        g_db.SqlParameters.Add(Name)
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共属性参数出错！") Then Return 0.0
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return 0.0
        End If
        If Not IsNumeric(rs.Tables(0).Rows(0).Item("value")) Then
            rs.Dispose()
            rs = Nothing
            Return 0.0
        End If
        ' The implicit conversion to Single relies on the IsNumeric test just above having passed.
        Dim Proper As Single = rs.Tables(0).Rows(0).Item("value")
        rs.Dispose()
        rs = Nothing
        Return Proper
    End Function
    ''' <summary>
    ''' Fills cpttype and offerstuff from one pub_cpt_type row. On failure or no row the ByRef
    ''' arguments keep the values the caller passed in, so callers must set defaults before calling.
    ''' </summary>
    Public Shared Sub Getpub_cpt_type(ByVal id As Integer, ByRef cpttype As String, ByRef offerstuff As Integer)
        Dim strSql As String = "select cpttype,offerstuff from pub_cpt_type where id=?"
        Dim rs As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(strSql, rs, "查询楼层信息") Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then Exit Sub
        cpttype = rs.Tables(0).Rows(0).Item("cpttype")
        offerstuff = rs.Tables(0).Rows(0).Item("offerstuff")
        rs.Dispose()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Loads the parent type id, typename and prename of one class into the ByRef arguments. They
    ''' are left unchanged when the class is not found.
    ''' </summary>
    Public Shared Sub GetPub_cpt_class(ByVal id As Integer, ByRef pid As Integer, ByRef typename As String, ByRef prename As String)
        Dim rs As DataSet = Nothing
        Dim sql As String = "select pid,id,typename,prename from pub_cpt_class where id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询楼层信息") Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then Exit Sub
        pid = rs.Tables(0).Rows(0)("pid")
        typename = rs.Tables(0).Rows(0)("typename")
        prename = rs.Tables(0).Rows(0)("prename")
        rs.Dispose()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Loads the pid and name of one pub_cpt_graphy row. Both outputs are left unchanged on a miss.
    ''' </summary>
    Public Shared Sub Getpub_cpt_graphy(ByVal id As Integer, ByRef pid As Integer, ByRef name As String)
        Dim rs As DataSet = Nothing
        Dim sql As String = "select pid,id,name from pub_cpt_graphy where id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询楼层信息") Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then Exit Sub
        pid = rs.Tables(0).Rows(0)("pid")
        name = rs.Tables(0).Rows(0)("name")
        rs.Dispose()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Loads pid, name, descript and graphytype of one public item. Every output is left unchanged
    ''' when the row is missing or the query fails.
    ''' </summary>
    Public Shared Sub Getpub_cpt_item(ByVal id As Integer, ByRef pid As Integer, ByRef name As String, ByRef descript As String, ByRef graphytype As Integer)
        Dim rs As DataSet = Nothing
        Dim sql As String = "select pid,id,name,descript,graphytype from pub_cpt_item where id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询楼层信息") Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then Exit Sub
        pid = rs.Tables(0).Rows(0)("pid")
        name = rs.Tables(0).Rows(0)("name")
        descript = rs.Tables(0).Rows(0)("descript")
        graphytype = rs.Tables(0).Rows(0)("graphytype")
        rs.Dispose()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Fills the parent pid and pub_id of one instance. Both are left unchanged when the instance
    ''' is missing.
    ''' </summary>
    Public Shared Sub GetIns_cpt_item(ByVal id As Integer, ByRef pid As Integer, ByRef pub_id As Integer)
        Dim rs As DataSet = Nothing
        Dim sql As String = "select id,pid,pub_id from ins_cpt_item where id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例出错！") Then
            Exit Sub
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Exit Sub
        End If
        pid = rs.Tables(0).Rows(0)("pid")
        pub_id = rs.Tables(0).Rows(0)("pub_id")
    End Sub

    ''' <summary>
    ''' Returns the instance's stored property for the top-elevation name in the query, with three
    ''' outcomes. A failed query (after a message box) or a missing property gives "0". A
    ''' non-numeric value gives the fixed text "取层高". Otherwise the stored text is returned. Callers
    ''' must test IsNumeric before using the result as a number.
    ''' </summary>
    Public Shared Function GetCptUpHeight(ByVal pid As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select value from ins_cpt_item_property where pid=? and name ='楼层 顶标高(mm)'"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例属性失败！") Then
            MsgBox("得楼层 顶标高失败！")
            Return "0"
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return "0"
        End If
        ' The marker text returned here is not numeric, so an IsNumeric test on the result
        ' separates it from real elevation values.
        If Not IsNumeric(rs.Tables(0).Rows(0)(0)) Then
            rs.Dispose()
            rs = Nothing
            Return "取层高"
        End If
        Dim Proper As String = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return Proper
    End Function
    ''' <summary>
    ''' Bottom-elevation counterpart of GetCptUpHeight. Unlike that method, it returns whatever text
    ''' is stored, numeric or not.
    ''' </summary>
    Public Shared Function GetCptDownHeight(ByVal pid As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select value from ins_cpt_item_property where pid=? and name ='楼层 底标高(mm)'"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例属性失败！") Then
            MsgBox("得楼层 底标高失败！")
            Return "0"
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return "0"
        End If
        Dim Proper As String = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return Proper
    End Function
    ''' <summary>
    ''' Same shape and return values as GetCptDownHeight, applied to the property name in this
    ''' query.
    ''' </summary>
    Public Shared Function GetCptZCDHeight(ByVal pid As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select value from ins_cpt_item_property where pid=? and name ='支撑点底标高(mm)'"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例属性失败！") Then
            MsgBox("得楼层 底标高失败！")
            Return "0"
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return "0"
        End If
        Dim Proper As String = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return Proper
    End Function
    ''' <summary>
    ''' Computes a mid-height for drawing record (fno, fid). It reads cholemode and two heights
    ''' through LayParamClass.GetPorperParam, and returns 0 if that call fails. When cholemode is 1,
    ''' both heights are replaced by the instance's top-elevation property. Any non-numeric height
    ''' falls back to floorHeight, and the result is the average. Example: height 3000 and setHeight
    ''' 2000 give 2500; in mode 1 a property of "2800" gives 2800.
    ''' </summary>
    Public Shared Function GetCptUpHeight(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer) As Integer
        Dim cholemode As Integer = 0
        Dim setHeight As String = ""
        Dim height As String = ""
        If Not LayParamClass.GetPorperParam(CadObj, fno, fid, cholemode, setHeight, height, Nothing, Nothing) Then
            Return 0
        End If

        If cholemode = 1 Then
            Dim rec As New GraphyRec
            ' The record's type field is the instance id used for the property lookup below.
            CadObj.GetRecByfid(fno, fid, rec)
            setHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
            height = setHeight
        End If

        ' Assigning the Integer floorHeight to a String variable stores its decimal text, which
        ' CInt converts back below.
        If Not (IsNumeric(height)) Then height = floorHeight
        If Not IsNumeric(setHeight) Then setHeight = floorHeight
        ' The / operator divides as Double, and the Integer return rounds half to even: 2999 and
        ' 3000 give 2999.5, which becomes 3000, and 3000 and 3001 give 3000.5, which also becomes
        ' 3000.
        Return (CInt(height) + CInt(setHeight)) / 2
    End Function
    ''' <summary>
    ''' graphytype of a public item. Returns -1 when the query fails or the item is absent, so 0
    ''' remains a valid stored value.
    ''' </summary>
    Public Shared Function GetGraphytype(ByVal pubid As Integer) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select graphytype from pub_cpt_item where id=?"
        Dim type As Integer

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例公共数据出错！") Then
            Return -1
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return -1
        End If
        type = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return type
    End Function
    ''' <summary>
    ''' Same value as GetGraphytype, reached from an instance id through its pub_id. Returns -1 on
    ''' any miss.
    ''' </summary>
    Public Shared Function GetGraphytypeByType(ByVal insid As Integer) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select a.graphytype from pub_cpt_item a,ins_cpt_item b where a.id=b.pub_id and b.id=?"
        Dim type As Integer

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(insid)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例公共数据出错！") Then
            Return -1
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Return -1
        End If
        type = rs.Tables(0).Rows(0)(0)
        rs.Dispose()
        rs = Nothing
        Return type
    End Function

    ''' <summary>
    ''' Loads the public item's parameter values from pub_cpt_item_param, in id order, into size.
    ''' size is set to Nothing first, so on failure or no rows the caller gets Nothing rather than
    ''' an old array.
    ''' </summary>
    Public Shared Sub GetMapInfoById(ByVal pubId As Integer, ByRef size() As Integer)
        size = Nothing
        Dim sql As String = Nothing
        Dim rs As DataSet = Nothing
        sql = "Select value from pub_cpt_item_param where pid =? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共图形参数表不成功！") Then
            Exit Sub
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Exit Sub
        End If
        ' ReDim to Count - 1 gives exactly one slot per row, since VB array bounds are inclusive.
        ReDim size(rs.Tables(0).Rows.Count - 1)
        For i = 0 To rs.Tables(0).Rows.Count - 1
            ' Each value converts to Integer implicitly, so a stored fractional value is rounded.
            size(i) = rs.Tables(0).Rows(i).Item("value")
        Next
        rs.Dispose()
        rs = Nothing

    End Sub
    ''' <summary>
    ''' Returns the same ordered list as GetMapInfoById, reached from an instance id through its
    ''' pub_id. Unlike GetMapInfoById, it does not reset size first, so on failure or no rows the
    ''' caller's existing array is left as it was.
    ''' </summary>
    Public Shared Sub GetMapInfoSize(ByVal type As Integer, ByRef size() As Integer)
        Dim rs As DataSet = Nothing
        Dim sql As String = "select value from ins_cpt_item a ,pub_cpt_item_param b where a.id=? and a.pub_id=b.pid order by b.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件实例图形尺寸失败！") Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Exit Sub
        End If
        ReDim size(rs.Tables(0).Rows.Count - 1)
        For i = 0 To rs.Tables(0).Rows.Count - 1
            size(i) = rs.Tables(0).Rows(i)("value")
        Next
        rs.Dispose()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Lists every instance that uses a public item. types receives the instance ids and paperIds
    ''' the matching pid values at the same index. types is reset to Nothing but paperIds is not, so
    ''' on a miss only types reliably signals that nothing was found.
    ''' </summary>
    Public Shared Sub GetTypebyPubId(ByVal pubid As Integer, ByRef paperIds() As Integer, ByRef types() As Integer)
        types = Nothing
        Dim sql As String
        Dim rs As DataSet = Nothing
        sql = "select id,pid from ins_cpt_item where pub_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara(sql, rs, "查询types出错！") Then
            Exit Sub
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            rs = Nothing
            Exit Sub
        End If

        ReDim paperIds(rs.Tables(0).Rows.Count - 1)
        ReDim types(rs.Tables(0).Rows.Count - 1)
        For i = 0 To rs.Tables(0).Rows.Count - 1
            types(i) = rs.Tables(0).Rows(i)("id")
            paperIds(i) = rs.Tables(0).Rows(i)("pid")
        Next
        rs.Dispose()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Wall thickness for an instance. Returns 0 for instance 0 and for the class name "栏杆".
    ''' Otherwise it delegates to GraphySizeClass.GetWallWidth.
    ''' </summary>
    Public Shared Function GetWallPlyByType(ByVal Type As Integer) As Integer
        If Type = 0 Then Return 0
        Dim classname As String = GetClassName(Type)
        If classname = "栏杆" Then
            Return 0
        End If
        Return GraphySizeClass.GetWallWidth(Type)
    End Function
    ''' <summary>
    ''' Tests whether two vertical ranges (top, bottom) overlap and returns the overlap length in
    ''' CrossHeight. The overlap is the lower top minus the higher bottom. Example: 3000/0 against
    ''' 2000/1000 takes the first branch; 2000 &gt; 0, and bottom 0 &lt; 1000, so the result is
    ''' 1000. Ranges that only touch (upheight2 = downHeight1) count as not crossing.
    ''' </summary>
    Public Shared Function IsCross(ByVal upheight1 As Integer, ByVal downHeight1 As Integer, ByVal upheight2 As Integer, ByVal downHeight2 As Integer, ByRef CrossHeight As Integer) As Boolean
        CrossHeight = 0
        If upheight1 > upheight2 Then
            If upheight2 > downHeight1 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = (upheight2 - downHeight1)
                Else
                    CrossHeight = (upheight2 - downHeight2)
                End If
                Return True
            End If
            Return False
        ElseIf upheight1 < upheight2 Then
            If upheight1 > downHeight2 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = (upheight1 - downHeight1)
                Else
                    CrossHeight = (upheight1 - downHeight2)
                End If
                Return True
            End If
            Return False
        Else
            If downHeight1 >= downHeight2 Then
                CrossHeight = (upheight1 - downHeight1)
            Else
                CrossHeight = (upheight2 - downHeight2)
            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' pencode of the prj_layer_sub row named className. A failed query shows a message box; a
    ''' failed query or no row both return 0.
    ''' </summary>
    Public Shared Function GetLayPenCode(ByVal className As String) As Integer
        Dim rs As DataSet = Nothing
        Dim sql As String = "select pencode from prj_layer_sub where name=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className)
        If Not g_db.QueryInterfacePara(sql, rs, "") Then
            MsgBox("查询pencode不对")
            Return 0
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Return rs.Tables(0).Rows(0)(0)
    End Function
    ''' <summary>
    ''' Instance 0 gets pen code 19 directly. Otherwise the instance's class name picks the layer
    ''' row, and assigning to the function name sets the return value.
    ''' </summary>
    Public Shared Function GetLayPenCode(ByVal type As Integer) As Integer
        If type = 0 Then Return 19
        Dim className = GetClassName(type)
        GetLayPenCode = GetLayPenCode(className)
    End Function

    ''' <summary>
    ''' Positional insert with no column list, so the four values must follow the column order of
    ''' ins_cpt_item exactly.
    ''' </summary>
    Public Shared Sub InsertIns_cpt_item(ByVal id As Integer, ByVal paperid As Integer, ByVal pub_id As Integer, ByVal orderid As Integer)
        Dim sql As String = "insert into ins_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(paperid)
        g_db.SqlParameters.Add(pub_id)
        g_db.SqlParameters.Add(orderid)
        ' ExecSQLPara's Boolean result is discarded, so this Sub gives its caller no success
        ' signal.
        g_db.ExecSQLPara(sql, True, "插入构件实例表出错")
    End Sub
    ''' <summary>
    ''' Six positional values. pid comes first here, unlike InsertIns_cpt_item where id leads, so
    ''' each insert follows its own table's column layout.
    ''' </summary>
    Public Shared Sub Insertpub_cpt_item(ByVal pid As Integer, ByVal id As Integer, ByVal name As String, ByVal descript As String, ByVal graphytype As Integer, ByVal orderid As Integer)
        Dim sql As String = "insert into pub_cpt_item values(?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(graphytype)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sql, True, "插入构件实例表出错")
    End Sub
    ''' <summary>
    ''' Adds one named property value for an instance, with the four values in the table's column
    ''' order. No success flag is returned.
    ''' </summary>
    Public Shared Sub Insertins_cpt_item_property(ByVal pid As Integer, ByVal id As Integer, ByVal name As String, ByVal value As String)
        Dim sql As String = "insert into ins_cpt_item_property values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(value)
        g_db.ExecSQLPara(sql, True, "插入构件实例表出错")
    End Sub
    ''' <summary>
    ''' Adds one parameter value for a public item. GetMapInfoById later reads these rows ordered by
    ''' id, so the id given here sets each value's position in that list.
    ''' </summary>
    Public Shared Sub Insertpub_cpt_item_param(ByVal pid As Integer, ByVal id As Integer, ByVal value As String)
        Dim sql As String = "insert into pub_cpt_item_param values(?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(value)
        g_db.ExecSQLPara(sql, True, "插入构件实例表出错")
    End Sub
    ''' <summary>
    ''' Inserts four values although the method takes three arguments: the fourth is the fixed text
    ''' "自定义截面", written into every row inserted here.
    ''' </summary>
    Public Shared Sub Insertpub_cpt_graphy(ByVal pid As Integer, ByVal id As Integer, ByVal name As String)
        Dim sql As String = "insert into pub_cpt_graphy values (?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add("自定义截面")
        If Not g_db.ExecSQLPara(sql, True, "保存自定义截面图形类型出错！") Then Exit Sub
    End Sub
    ''' <summary>
    ''' Stores the absolute value of value, so -250 is stored as 250, with two fixed zero columns in
    ''' the third and fourth positions.
    ''' </summary>
    Public Shared Sub Insertpub_cpt_graphy_param(ByVal pid As Integer, ByVal id As Integer, ByVal value As Single)
        Dim sql As String = "insert into pub_cpt_graphy_param values (?,?,?,?,?)"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(Math.Abs(value))
        If Not g_db.ExecSQLPara(sql, True, "保存自定义截面textValue出错！") Then Exit Sub
    End Sub
    ''' <summary>
    ''' Writes one segment of a custom section: the IsLine flag, two end points, and an optional
    ''' third point that defaults to (0, 0) when not passed.
    ''' </summary>
    Public Shared Sub Insertpub_cpt_ZDYgraphy_param(ByVal Pid As Integer, ByVal IsLine As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, Optional ByVal x3 As Integer = 0, Optional ByVal y3 As Integer = 0)
        Dim sql As String = "insert into pub_cpt_ZDYgraphy_param values (?,?,?,?,?,?,?,?)"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Pid)
        g_db.SqlParameters.Add(IsLine)
        g_db.SqlParameters.Add(x1)
        g_db.SqlParameters.Add(y1)
        g_db.SqlParameters.Add(x2)
        g_db.SqlParameters.Add(y2)
        g_db.SqlParameters.Add(x3)
        g_db.SqlParameters.Add(y3)
        If Not g_db.ExecSQLPara(sql, True, "保存自定义截面信息出错！") Then Exit Sub
    End Sub
    ''' <summary>
    ''' mode from the first prj_project row. Returns -1 when the query fails or the table is empty.
    ''' GetMode below runs the same query with the same results.
    ''' </summary>
    Public Shared Function GetProInfoCaleMode() As Integer
        Dim sql As String
        sql = "select mode from prj_project"
        Dim pro As New DataSet
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, pro, "查询当前工程算量模式出错！") Then Return -1
        If pro.Tables(0).Rows.Count = 0 Then Return -1
        Return pro.Tables(0).Rows(0)(0)
    End Function

    ''' <summary>
    ''' Three outcomes: an empty string when the query fails or no prj_layer row matches, className
    ''' itself when layername is NULL, and otherwise the stored layer name.
    ''' </summary>
    Public Shared Function GetLayerNameByClassName(ByVal className As String) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select layername from  prj_layer where name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className)
        If Not g_db.QueryInterfacePara(sql, rs, "") Then Return ""
        If rs.Tables(0).Rows.Count = 0 Then Return ""
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then
            Return className
        End If
        Return rs.Tables(0).Rows(0)(0)
    End Function
    ''' <summary>
    ''' Builds a description from a given value array and the path of the public item's graphic
    ''' type. Each known path needs a set number of values: two for "矩形" and "拱形", one for "圆形" and
    ''' "墙厚", and at least one for "板厚". A wrong count returns an empty string, and an unknown path
    ''' returns oldDecs unchanged. Example: path "矩形" with {400, 600} gives "400×600".
    ''' </summary>
    Public Shared Function SetCptDestring(ByVal pubId As Integer, ByVal oldDecs As String, ByVal Arrystr() As Integer) As String
        If Arrystr Is Nothing Then
            Return ""
        End If
        Dim rs As DataSet = Nothing
        Dim sql As String = ""
        Dim Name As String
        sql = "select a.path,b.name from pub_cpt_graphy a ,pub_cpt_item b where b.id=? and b.graphytype=a.id "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共构件参数出错！") Then Return ""
        If rs.Tables(0).Rows.Count = 0 Then Return ""
        Dim paper As String = rs.Tables(0).Rows(0)(0)
        Name = rs.Tables(0).Rows(0)(1)
        ' The path text must match a Case label exactly, including case and surrounding spaces, or
        ' it falls through to Case Else.
        Select Case paper
            Case "矩形"
                If Arrystr.Length <> 2 Then
                    Return ""
                End If
                ' The Integers are joined with &, so they appear in plain decimal form around the
                ' × sign.
                Return Arrystr(0) & "×" & Arrystr(1)
            Case "圆形"
                If Arrystr.Length <> 1 Then
                    Return ""
                End If
                Return "圆形" & Arrystr(0)
            Case "拱形"
                If Arrystr.Length <> 2 Then
                    Return ""
                End If
                Return paper & Arrystr(0) & "×" & Arrystr(1)
            Case "墙厚"
                If Arrystr.Length <> 1 Then
                    Return ""
                End If
                Return "墙厚" & Arrystr(0)
            Case "板厚"
                If Arrystr.Length < 1 Then
                    Return ""
                End If
                Return "板厚" & Arrystr(0)
            Case Else
                Return oldDecs
        End Select
    End Function

    ''' <summary>
    ''' Loads the item's parameter values and formats them as SetCptDestring does. The difference is
    ''' that an unknown path returns the path text itself, not a default supplied by the caller.
    ''' </summary>
    Public Shared Function GetCptDestring(ByVal pubId As Integer) As String
        Dim ArryStr() As Integer = Nothing
        Dim rs As New DataSet
        Dim sql As String = "select value from pub_cpt_item_param a where pid=?"
        Dim Name As String
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共构件参数出错！") Then Return ""
        ' The query has no ORDER BY, so the array follows whatever row order the database returns.
        ' Each row grows the array by one slot, with ReDim Preserve keeping earlier values.
        For i = 0 To rs.Tables(0).Rows.Count - 1
            If ArryStr Is Nothing Then
                ReDim ArryStr(0)
            Else
                ReDim Preserve ArryStr(ArryStr.Length)
            End If
            ArryStr(ArryStr.Length - 1) = rs.Tables(0).Rows(i).Item("value")
        Next
        ' An empty array, rather than Nothing, lets the Length tests below run without a null
        ' check; with zero values every fixed-count case returns an empty string.
        If ArryStr Is Nothing Then ArryStr = New Integer() {}
        sql = "select path,b.name from pub_cpt_graphy a ,pub_cpt_item b where b.id=? and b.graphytype=a.id "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        ' rs is reused here, so the parameter result set is replaced by this path lookup.
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共构件参数出错！") Then Return ""
        If rs.Tables(0).Rows.Count = 0 Then Return ""
        Dim paper As String = rs.Tables(0).Rows(0)(0)
        Name = rs.Tables(0).Rows(0)(1)
        Select Case paper
            Case "矩形"
                If ArryStr.Length <> 2 Then
                    Return ""
                End If
                Return ArryStr(0) & "×" & ArryStr(1)
            Case "圆形"
                If ArryStr.Length <> 1 Then
                    Return ""
                End If
                Return "圆形" & ArryStr(0)
            Case "拱形"
                If ArryStr.Length <> 2 Then
                    Return ""
                End If
                Return paper & ArryStr(0) & "×" & ArryStr(1)
            Case "墙厚"
                If ArryStr.Length <> 1 Then
                    Return ""
                End If
                Return "墙厚" & ArryStr(0)
            Case "板厚"
                If ArryStr.Length < 1 Then
                    Return ""
                End If
                Return "板厚" & ArryStr(0)
            Case Else
                Return paper
        End Select
    End Function

    ''' <summary>
    ''' Same formatting, but both the values and the path come from the graphic type itself
    ''' (pub_cpt_graphy_param and pub_cpt_graphy), with no public item involved.
    ''' </summary>
    Public Shared Function GetCptDestringByGraphyID(ByVal graphyId As Integer) As String
        Dim ArryStr() As Integer = Nothing
        Dim rs As New DataSet
        Dim sql As String = "select value from pub_cpt_graphy_param a where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyId)
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共构件参数出错！") Then Return ""
        For i = 0 To rs.Tables(0).Rows.Count - 1
            If ArryStr Is Nothing Then
                ReDim ArryStr(0)
            Else
                ReDim Preserve ArryStr(ArryStr.Length)
            End If
            ArryStr(ArryStr.Length - 1) = rs.Tables(0).Rows(i).Item("value")
        Next
        If ArryStr Is Nothing Then ArryStr = New Integer() {}
        sql = "select path from pub_cpt_graphy a  where a.id=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyId)
        ' The second query reads only path from the graphic row identified by graphyId, which
        ' decides the format below.
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共构件参数出错！") Then Return ""
        If rs.Tables(0).Rows.Count = 0 Then Return ""
        Dim paper As String = ""
        paper = rs.Tables(0).Rows(0)(0)
        Select Case paper
            Case "矩形"
                If ArryStr.Length <> 2 Then
                    Return ""
                End If
                Return ArryStr(0) & "×" & ArryStr(1)
            Case "圆形"
                If ArryStr.Length <> 1 Then
                    Return ""
                End If
                Return "圆形" & ArryStr(0)
            Case "拱形"
                If ArryStr.Length <> 2 Then
                    Return ""
                End If
                Return paper & ArryStr(0) & "×" & ArryStr(1)
            Case "墙厚"
                If ArryStr.Length <> 1 Then
                    Return ""
                End If
                Return "墙厚" & ArryStr(0)
            Case "板厚"
                If ArryStr.Length < 1 Then
                    Return ""
                End If
                Return "板厚" & ArryStr(0)
            Case Else
                Return paper
        End Select
    End Function
    ''' <summary>
    ''' Formats a caller-supplied array against a public item's graphic path. There is no Nothing
    ''' check here, unlike SetCptDestring, so ArryStr must be a real array before the Length tests
    ''' run.
    ''' </summary>
    Public Shared Function GetCptDestring(ByVal pubId As Integer, ByVal ArryStr() As Integer) As String
        Dim rs As New DataSet
        Dim sql As String = "select path ,b.name from pub_cpt_graphy a ,pub_cpt_item b where b.id=? and b.graphytype=a.id "
        Dim Name As String
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If Not g_db.QueryInterfacePara(sql, rs, "查询公共构件参数出错！") Then Return ""
        If rs.Tables(0).Rows.Count = 0 Then Return ""
        Dim paper As String = rs.Tables(0).Rows(0)(0)
        Name = rs.Tables(0).Rows(0)(1)

        Select Case paper
            Case "矩形"
                If ArryStr.Length <> 2 Then
                    Return ""
                End If

                Return ArryStr(0) & "×" & ArryStr(1)
            Case "圆形"
                If ArryStr.Length <> 1 Then
                    Return ""
                End If
                Return "圆形" & ArryStr(0)
            Case "拱形"
                If ArryStr.Length <> 2 Then
                    Return ""
                End If
                Return paper & ArryStr(0) & "×" & ArryStr(1)
            Case "墙厚"
                If ArryStr.Length <> 1 Then
                    Return ""
                End If
                Return "墙厚" & ArryStr(0)
            Case "板厚"
                If ArryStr.Length < 1 Then
                    Return ""
                End If
                Return "板厚" & ArryStr(0)
            Case Else
                Return paper
        End Select
    End Function
    ''' <summary>
    ''' prename of one class, or an empty string when the query fails or the class is missing.
    ''' </summary>
    Public Shared Function GetClassPreName(ByVal id As Integer) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select  prename from pub_cpt_class where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件类型表不成功！") Then Return ""
        If rs.Tables(0).Rows.Count = 0 Then Return ""
        Dim prename As String = rs.Tables(0).Rows(0)("prename")
        Return prename
    End Function
    ''' <summary>
    ''' Returns destring followed by a number not yet used among public items with this name. Each
    ''' stored descript that starts with pre has pre removed and, if numeric, pushes the counter
    ''' past it. Example: destring "A" with rows "A1" and "A3": start at 1; "A1" matches, giving 2;
    ''' "A3" is 3 ≥ 2, giving 4; the result is "A4". No rows give "A1".
    ''' </summary>
    Public Shared Function GetDestring(ByVal name As String, ByVal destring As String) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = ""
        Dim pre As String = ""
        pre = destring
        Dim end1 As String = ""
        ' pre equals destring, so both branches leave end1 empty, IsNumeric fails below, and the
        ' counter always starts at 1.
        If pre = "" Then
            end1 = destring
        Else
            end1 = destring.Replace(pre, "")
        End If
        sql = "select descript from pub_cpt_item where name=? and descript like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        ' LIKE pre% matches any descript that starts with pre; a % or _ inside pre also acts as a
        ' wildcard.
        g_db.SqlParameters.Add(pre & "%")
        If Not g_db.QueryInterfacePara(sql, rs, "") Then Return ""
        If rs.Tables(0).Rows.Count = 0 Then Return pre & "1"
        Dim endid As Integer = 0
        If Not IsNumeric(end1) Then
            endid = 1
        Else
            endid = CInt(end1) + 1
        End If
        Dim descr As String = ""
        Dim destringid As Integer = 0
        For destringid = 0 To rs.Tables(0).Rows.Count - 1
            ' With an empty pre, descr is never assigned, so no row changes the counter and the
            ' result is "1".
            If pre <> "" Then
                descr = CStr(rs.Tables(0).Rows(destringid)("descript")).Replace(pre, "")
            End If
            If IsNumeric(descr) Then
                If endid <> CInt(descr) Then
                    If endid <= CInt(descr) Then
                        endid = CInt(descr) + 1
                    End If
                Else
                    endid = endid + 1
                End If
            End If

        Next
        Return pre & endid
    End Function
    ''' <summary>
    ''' Picks an unused name for a copy within class classId. GetPre strips trailing digits: "KZ12"
    ''' gives prefix "KZ" and end1 "12", so counting starts at 13 and is pushed past every numeric
    ''' suffix among class names that start with "KZ". A wholly numeric name such as "7" comes back
    ''' whole from GetPre and takes the other branch, which probes "8", "9" and so on until no item
    ''' in the class has that exact name.
    ''' </summary>
    Public Shared Function GetCopyName(ByVal classId As Integer, ByVal srcName As String) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = ""
        Dim pre As String = ""
        Dim end1 As String = ""
        pre = GetPre(srcName)
        ' Replace removes every occurrence of pre in srcName, not only the leading one.
        end1 = If(pre = "", srcName, srcName.Replace(pre, ""))
        If Not IsNumeric(pre) Then
            sql = "select name from pub_cpt_item where pid=? and name like ?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(classId)
            g_db.SqlParameters.Add(pre & "%")
            If Not g_db.QueryInterfacePara(sql, rs, "") Then Return ""
            If rs.Tables(0).Rows.Count = 0 Then Return pre & "1"
            Dim endid As Integer = 0
            If Not IsNumeric(end1) Then
                endid = 1
            Else
                endid = CInt(end1) + 1
            End If
            Dim descr As String = ""
            Dim destringid As Integer
            For destringid = 0 To rs.Tables(0).Rows.Count - 1
                descr = CStr(rs.Tables(0).Rows(destringid)("name"))
                ' Only names whose remainder after removing pre is numeric take part; "KZA" leaves
                ' "A" and is skipped.
                If pre <> "" Then descr = descr.Replace(pre, "")
                If IsNumeric(descr) Then
                    If endid <> CInt(descr) Then
                        If endid <= CInt(descr) Then
                            endid = CInt(descr) + 1
                        End If
                    Else
                        endid = endid + 1
                    End If
                End If
            Next
            If destringid < rs.Tables(0).Rows.Count - 1 Then
                Return ""
            Else
                Return pre & endid
            End If
        Else
            ' id is inferred as Integer. It is incremented before the first probe, so the source
            ' number itself is never returned.
            Dim id = CInt(pre)
            Do
                id = id + 1
                sql = "select id from pub_cpt_item where pid=? and name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(classId)
                g_db.SqlParameters.Add(CStr(id))
                If Not g_db.QueryInterfacePara(sql, rs, "") Then Return ""
            Loop Until rs.Tables(0).Rows.Count <= 0
            ' The Integer id converts implicitly to its decimal text for the String return.
            Return id
        End If
    End Function
    ''' <summary>
    ''' Like GetCopyName, but it numbers copies in parentheses after the whole name. "Wall" with
    ''' existing "Wall(1)" and "Wall(2)" gives "Wall(3)", and with no copies gives "Wall(1)". A
    ''' purely numeric name takes the probing branch and returns the next unused plain number.
    ''' </summary>
    Public Shared Function GetCADCopyName(ByVal classId As Integer, ByVal srcName As String) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = ""
        Dim end1 As String = ""
        end1 = srcName
        If Not IsNumeric(end1) Then
            sql = "select name from pub_cpt_item where pid=? and name like ?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(classId)
            g_db.SqlParameters.Add(end1 & "(%)")
            If Not g_db.QueryInterfacePara(sql, rs, "") Then Return ""
            If rs.Tables(0).Rows.Count = 0 Then Return end1 & "(1)"
            Dim endid As Integer = 1
            Dim descr As String = ""
            Dim destringid As Integer
            For destringid = 0 To rs.Tables(0).Rows.Count - 1
                ' Removing the base name and every parenthesis leaves just the copy number; names
                ' whose remainder is not numeric are ignored.
                descr = CStr(rs.Tables(0).Rows(destringid)("name")).Replace(end1, "").Replace("(", "").Replace(")", "")
                If IsNumeric(descr) Then
                    If endid <> CInt(descr) Then
                        If endid <= CInt(descr) Then
                            endid = CInt(descr) + 1
                        End If
                    Else
                        endid = endid + 1
                    End If
                End If
            Next
            If destringid < rs.Tables(0).Rows.Count - 1 Then
                Return ""
            Else
                Return end1 & "(" & endid & ")"
            End If
        Else
            ' Numeric source names are never given parentheses; the loop probes successive
            ' integers for an exact name not yet used in the class.
            Dim id = CInt(end1)
            Do
                id = id + 1
                sql = "select id from pub_cpt_item where pid=? and name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(classId)
                g_db.SqlParameters.Add(CStr(id))
                If Not g_db.QueryInterfacePara(sql, rs, "") Then Return ""
            Loop Until rs.Tables(0).Rows.Count <= 0
            Return id
        End If
    End Function
    ''' <summary>
    ''' Strips trailing digits one at a time and returns what remains, so "B2-10" gives "B2-". A
    ''' fully numeric name is returned whole, and an empty name returns an empty string.
    ''' </summary>
    Public Shared Function GetPre(ByVal name As String) As String
        If IsNumeric(name) Then
            Return name
        End If

        Dim t As String = ""
        For j = 0 To name.Length - 1
            ' Reads the current last character. name shrinks on each pass, so j only limits the
            ' number of passes.
            t = name.Substring(name.Length - 1, 1)
            If IsNumeric(t) Then
                name = name.Substring(0, name.Length - 1)
            Else
                Return name
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Returns "有条件" when the matching count row has condition 1, and an empty string otherwise.
    ''' The source depends on ZDYAreaClass.IsZDYArea. For those graphic types the condition comes
    ''' from pub_class_DeFinedCount rows that share the graphy's pid. For all others it comes from
    ''' pub_cpt_count, keyed directly by the graphy id.
    ''' </summary>
    Public Shared Function GetIscondition(ByVal graphyid As Integer, ByVal name As String) As String
        Dim strsql As String = ""
        Dim iscondtion As String = ""
        Dim rs As DataSet = Nothing
        If ZDYAreaClass.IsZDYArea(graphyid) Then
            strsql = "select condition from pub_cpt_graphy a, pub_class_DeFinedCount b where a.id=? and a.pid=b.pid and b.name=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(name)
            If Not g_db.QueryInterfacePara(strsql, rs, "查询构件计算项目出错") Then Return iscondtion
            If rs.Tables(0).Rows.Count = 0 Then
                Return iscondtion
            End If
            ' Only the value 1 counts; any other stored number leaves the result empty.
            If CInt(rs.Tables(0).Rows(0)(0)) = 1 Then
                iscondtion = "有条件"
            End If
        Else
            strsql = "select condition from pub_cpt_count where pid=? and name =?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(name)
            If Not g_db.QueryInterfacePara(strsql, rs, "查询构件计算项目出错") Then Return iscondtion
            If rs.Tables(0).Rows.Count = 0 Then
                Return iscondtion
            End If
            If CInt(rs.Tables(0).Rows(0)(0)) = 1 Then
                iscondtion = "有条件"
            End If
        End If

        ' Reached only after a row was read, so rs is not Nothing at this point.
        rs.Dispose()
        rs = Nothing
        Return iscondtion
    End Function

    ''' <summary>
    ''' Runs the same query with the same return codes as GetProInfoCaleMode: the stored mode, or -1
    ''' on failure or no project row.
    ''' </summary>
    Public Shared Function GetMode() As Integer
        Dim strSql As String
        strSql = "select mode from prj_project"
        Dim pro As New DataSet
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, pro, "查询当前工程算量模式出错！") Then Return -1
        If pro.Tables(0).Rows.Count = 0 Then Return -1
        Return pro.Tables(0).Rows(0)(0)
    End Function


    ''' <summary>
    ''' Expands an fno to every fno that shares its name in prj_layer_fno. If fno has no row, the
    ''' result is a one-element array holding fno itself. A failed query leaves fnos as Nothing.
    ''' Example: fno 3 listed under name "G", with "G" also covering 4 and 5, gives {3, 4, 5} in the
    ''' order the database returns them.
    ''' </summary>
    Public Shared Sub Getfnosbyfno(ByVal fno As Integer, ByRef fnos() As Integer)
        fnos = Nothing
        Dim rs As DataSet = Nothing
        Dim sql As String
        sql = "select name from prj_layer_fno where fno=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        If Not g_db.QueryInterfacePara(sql, rs, "") Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then
            If fnos Is Nothing Then
                ReDim fnos(0)
                fnos(0) = fno
            Else
                ReDim Preserve fnos(fnos.Length)
                fnos(fnos.Length - 1) = fno
            End If
            Exit Sub
        End If
        ' Only the first name found for this fno is used to gather the group.
        Dim gjname As String = rs.Tables(0).Rows(0).Item("name")
        sql = "select fno from prj_layer_fno where name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(gjname)
        If Not g_db.QueryInterfacePara(sql, rs, "") Then
            Exit Sub
        End If
        If rs.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim fnos(rs.Tables(0).Rows.Count - 1)
        For i = 0 To rs.Tables(0).Rows.Count - 1
            fnos(i) = rs.Tables(0).Rows(i)("fno")
        Next

    End Sub
    ''' <summary>
    ''' Deletes every CAD_Save_fno row stored under gj_name.
    ''' </summary>
    Public Shared Sub Delete_CAD_Save_fno_bygjname(ByVal gj_name As String)
        Dim strSql As String = ""
        strSql = "delete from CAD_Save_fno where gj_name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(gj_name)
        ' CommandType.Text marks the string as plain SQL rather than a stored procedure name.
        If Not g_db.ExecSQLPara(strSql, True, "删除CAD图层保存表出错", CommandType.Text) Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Deletes every CAD_Save_bsf row stored under gj_name.
    ''' </summary>
    Public Shared Sub Delete_CAD_Save_bsf(ByVal gj_name As String)
        Dim strSql As String = ""
        strSql = "delete from CAD_Save_bsf where gj_name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(gj_name)
        If Not g_db.ExecSQLPara(strSql, True, "删除CAD图层保存表出错", CommandType.Text) Then
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Inserts one CAD_Save_fno row with six positional values in table column order.
    ''' </summary>
    Public Shared Sub Insert_CAD_Save_fno(ByVal id As Integer, ByVal gj_name As String, ByVal fno As Integer, ByVal name As String, ByVal isbz As Integer, ByVal isline As Integer)
        Dim strSql As String = ""
        strSql = "insert into CAD_Save_fno values(?,?,?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(gj_name)
        g_db.SqlParameters.Add(fno)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(isbz)
        g_db.SqlParameters.Add(isline)
        If Not g_db.ExecSQLPara(strSql, True, "插入CAD图层保存表出错", CommandType.Text) Then
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Inserts one CAD_Save_bsf row holding the text bsfStr under gj_name.
    ''' </summary>
    Public Shared Sub Insert_CAD_Save_bsf(ByVal id As Integer, ByVal gj_name As String, ByVal bsfStr As String)
        Dim strSql As String = ""
        strSql = "insert into CAD_Save_bsf values(?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(gj_name)
        g_db.SqlParameters.Add(bsfStr)
        If Not g_db.ExecSQLPara(strSql, True, "插入CAD图层保存表出错", CommandType.Text) Then
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Parameters are added as wfno, mfno and then id, matching the placeholders in the SET list
    ''' before the one in the WHERE clause.
    ''' </summary>
    Public Shared Sub Update_CAD_Save_fno_wall(ByVal id As Integer, ByVal wfno As String, ByVal mfno As String)
        Dim strSql As String = ""

        strSql = "update CAD_Save_fno_wall set wfno=?,mfno=? where id=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(wfno)
        g_db.SqlParameters.Add(mfno)
        g_db.SqlParameters.Add(id)

        If Not g_db.ExecSQLPara(strSql, True, "更新出错", CommandType.Text) Then
            Exit Sub
        End If
    End Sub
End Class
