' Reads and writes five tables through the shared mDb helper: calculation templates
' (Proj_Calc_Template), their detail items (Proj_Template_Detail), each item's feature rows
' (Proj_Calc_QD_XMT) and calculation descriptions (Proj_Calc_QD_CalcDescription), plus read access
' to pub_cpt_item_detail_auto. Each method that runs one statement itself follows one pattern:
' clear mDb.SQLParameters, add values in the exact order of the ? placeholders, then call
' ExecuteSQLCommand or QueryInterfacePara. Cascading deletes and reordering instead build a list
' of SQL strings and hand it to SqlCEClass.TransactionSql. Read methods return a DataTable, and
' each List variant turns that table's rows into objects through a DataRowTo converter. Rows link
' by id: a detail row's calc_template_Id holds a template id, and a feature row's PID holds a
' detail id.
Imports System.Data.SQLite
Imports System.Data.SqlServerCe
Partial Public Class ProjDBOperation

#Region "计算规则"

    ''' <summary>
    ''' 添加规则模板
    ''' </summary>
    Public Function AddProj_Calc_Template(id As Integer, pid As Integer, specialtyName As String, Name As String, RuleValue As String, Optional orderId As Integer = 1) As Boolean
        ' The caller supplies id, so no GetTableNextID call happens here; the result is the
        ' Boolean from ExecuteSQLCommand.
        Dim sqlStr As String = "insert into Proj_Calc_Template(id,PID ,SpecialtyName,Name,RuleValue,orderId)values(?,?,?,?,?,?)"

        ' mDb.SQLParameters is shared by every method in this class, so it must be cleared first;
        ' leftover values from an earlier call would shift every ? placeholder.
        mDb.SQLParameters.Clear()
        ' The Add order must match the column list above: id, PID, SpecialtyName, Name, RuleValue,
        ' orderId.
        mDb.SQLParameters.Add(id)
        mDb.SQLParameters.Add(pid)
        mDb.SQLParameters.Add(specialtyName)
        mDb.SQLParameters.Add(Name)
        mDb.SQLParameters.Add(RuleValue)
        mDb.SQLParameters.Add(orderId)

        Return mDb.ExecuteSQLCommand(sqlStr, True, "添加规则失败")
    End Function


    ''' <summary>
    ''' 添加规则模板
    ''' </summary>
    Public Function AddProj_Calc_Template(m As Proj_Calc_Template) As Proj_Calc_Template
        Dim sqlStr As String = "insert into Proj_Calc_Template(id,PID ,SpecialtyName,Name,RuleValue,orderId)values(?,?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        ' An ID of 0 is treated as unassigned, so the next id from GetTableNextID is taken and
        ' written back into m, letting the caller read the new ID from the returned object.
        If m.ID = 0 Then m.ID = GetTableNextID("Proj_Calc_Template")
        mDb.SQLParameters.Add(m.ID)
        mDb.SQLParameters.Add(m.PID)
        mDb.SQLParameters.Add(m.SpecialtyName)
        mDb.SQLParameters.Add(m.Name)
        mDb.SQLParameters.Add(m.RuleValue)
        mDb.SQLParameters.Add(m.orderId)
        ' On success the same m is returned and on failure Nothing, so callers must check for
        ' Nothing before using the result.
        If mDb.ExecuteSQLCommand(sqlStr, True, "添加规则失败") Then
            Return m
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 添加规则模板
    ''' </summary>
    Public Function AddProj_Calc_Template(pid As Integer, specialtyName As String, Name As String, RuleValue As String, Optional orderId As Integer = 1) As Integer
        Dim sqlStr As String = "insert into Proj_Calc_Template(id,PID ,SpecialtyName,Name,RuleValue,orderId)values(?,?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        ' The id is fetched before the insert so it can be handed back once the row exists.
        Dim id As Integer = GetTableNextID("Proj_Calc_Template")
        mDb.SQLParameters.Add(id)
        mDb.SQLParameters.Add(pid)
        mDb.SQLParameters.Add(specialtyName)
        mDb.SQLParameters.Add(Name)
        mDb.SQLParameters.Add(RuleValue)
        mDb.SQLParameters.Add(orderId)
        If mDb.ExecuteSQLCommand(sqlStr, True, "添加规则失败") Then
            Return id
        End If
        ' The function returns Integer, so Nothing becomes 0 here; a result of 0 therefore signals
        ' a failed insert.
        Return Nothing
    End Function
    ''' <summary>
    ''' 删除全部规则模板
    ''' </summary>
    Public Function DeleteAllProj_Calc_Template(Optional ByVal where As String = "") As Boolean

        ' where is raw SQL condition text. For example, "PID=3" gives "delete from
        ' Proj_Calc_Template  where 1=1 and  PID=3". An empty or Nothing argument leaves no where
        ' clause, so every template row is deleted.
        If String.IsNullOrEmpty(where) = False Then where = " where 1=1 and  " & where
        Dim sSQL As String = String.Format("delete from Proj_Calc_Template {0}", where)

        ' Cleared even though this statement has no placeholders, so stale values from an earlier
        ' call are not sent with it.
        mDb.SQLParameters.Clear()

        Return mDb.ExecuteSQLCommand(sSQL, True, "删除规则失败")

    End Function

    ''' <summary>
    ''' 删除规则模板
    ''' </summary>
    Public Function DeleteProj_Calc_TemplateById(id As Integer) As Boolean
        ' Deletes the template together with its dependants, children first: the feature rows of
        ' its detail items, then the detail items, then the template row itself.
        Dim lstSql As New List(Of String)
        ' The result is placed inside in(...) as the ids of detail rows whose calc_template_Id
        ' equals id. When it is empty, only the template delete is queued.
        Dim ids As String = GetProj_Template_DetailToIdsString(id)
        If String.IsNullOrEmpty(ids) = False Then
            lstSql.Add(String.Format("delete from Proj_Calc_QD_XMT where PID in({0})", ids))
            lstSql.Add(String.Format("delete from Proj_Template_Detail where id in({0})", ids))
        End If
        lstSql.Add(String.Format("delete from Proj_Calc_Template where id={0} ", id))
        ' The statements go to SqlCEClass.TransactionSql as one list in the order added, and its
        ' Boolean becomes the method's result.
        Return SqlCEClass.TransactionSql(mDb, lstSql)
    End Function


#End Region

#Region "计算套项"

    ''' <summary>
    ''' 获取模板清单表
    ''' </summary>
    Public Function GetProj_Template_Detail(calcTemplateId As Integer) As DataTable
        ' The placeholder receives calcTemplateId. There is no order by, so the row order is not
        ' fixed.
        Dim sqlStr As String = "select [calc_template_Id],[Classid],[ID],[PID],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[fbName]   from  [Proj_Template_Detail] where calc_template_Id=? "

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(calcTemplateId)
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则清单表")
        ' When the query yields no table, the freshly created empty DataTable is returned rather
        ' than Nothing, so the List wrappers simply produce an empty list.
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    ''' <summary>
    ''' 获取全部模板清单表
    ''' </summary>
    Public Function GetAllProj_Template_Detail() As DataTable
        ' Same columns as GetProj_Template_Detail, but across all templates with no filter.
        Dim sqlStr As String = "select [calc_template_Id],[Classid],[ID],[PID],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[fbName]   from  [Proj_Template_Detail] "
        mDb.SQLParameters.Clear()
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则清单表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    ''' <summary>
    ''' 获取全部模板清单表
    ''' </summary>
    Public Function GetAllProj_Template_DetailList() As List(Of Proj_Template_Detail)
        Dim result As New List(Of Proj_Template_Detail)
        Dim dt As DataTable = GetAllProj_Template_Detail()
        ' Each row becomes one Proj_Template_Detail, and the list keeps the DataTable's row order.
        For Each dr As DataRow In dt.Rows
            result.Add(DataRowToProj_Template_Detail(dr))
        Next
        Return result
    End Function

    ''' <summary>
    ''' 获取模板清单表
    ''' </summary>
    Public Function GetProj_Template_DetailList(calcTemplateId As Integer) As List(Of Proj_Template_Detail)
        Dim result As New List(Of Proj_Template_Detail)
        Dim dt As DataTable = GetProj_Template_Detail(calcTemplateId)
        For Each dr As DataRow In dt.Rows
            result.Add(DataRowToProj_Template_Detail(dr))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Declared without an As clause, so it returns Object, which the typed List callers convert
    ''' when adding. It reads all thirteen columns selected by the detail queries, so any row passed
    ''' in must contain each of them.
    ''' </summary>
    Public Function DataRowToProj_Template_Detail(dr As DataRow)
        Dim m = New Proj_Template_Detail
        m.calc_template_Id = dr("calc_template_Id")
        m.Classid = dr("Classid")
        m.ID = dr("ID")
        m.PID = dr("PID")
        m.qd_no = dr("qd_no")
        m.qd_name = dr("qd_name")
        m.qd_dw = dr("qd_dw")
        m.countitem = dr("countitem")
        m.property = dr("property")
        m.addstr = dr("addstr")
        m.calcrule = dr("calcrule")
        m.express = dr("express")
        m.fbName = dr("fbName")
        Return m
    End Function
    Public Function GetProj_Template_DetailToIdsString(calcTemplateId As Integer) As String
        ' Builds a condition such as "calc_template_Id=5" for template 5 and lets
        ' GetTableToIdsString collect the matching Proj_Template_Detail ids.
        ' DeleteProj_Calc_TemplateById places that result inside an in(...) list.
        Return GetTableToIdsString("Proj_Template_Detail", String.Format("calc_template_Id={0}", calcTemplateId))
    End Function
    ''' <summary>
    ''' 修改名称
    ''' </summary>
    Public Function EditProj_Template_Detail(m As Proj_Template_Detail) As Boolean
        ' Only fbName is written, and the row is located by ID; the other fields of m are ignored.
        Dim sqlStr As String = "update Proj_Template_Detail set fbName=? where id=?"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.fbName)
        mDb.SQLParameters.Add(m.ID)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "添加规则清单失败")
    End Function

    ''' <summary>
    ''' 添加规则模板清单
    ''' </summary>
    Public Function AddProj_Template_Detail(m As Proj_Template_Detail) As Integer
        ' Every column, ID included, is supplied, so m.ID must already be set by the caller. The
        ' Boolean from ExecuteSQLCommand is converted to this Integer return, so True arrives as
        ' -1 and False as 0.
        Dim sqlStr As String = "insert into Proj_Template_Detail([calc_template_Id],[Classid],[ID],[PID],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[fbName])values(?,?,?,?,?,?,?,?,?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        ' The parameter order mirrors the column list exactly; adding a column means adding its
        ' Add call at the same position.
        mDb.SQLParameters.Add(m.calc_template_Id)
        mDb.SQLParameters.Add(m.Classid)
        mDb.SQLParameters.Add(m.ID)
        mDb.SQLParameters.Add(m.PID)
        mDb.SQLParameters.Add(m.qd_no)
        mDb.SQLParameters.Add(m.qd_name)
        mDb.SQLParameters.Add(m.qd_dw)
        mDb.SQLParameters.Add(m.countitem)
        mDb.SQLParameters.Add(m.property)
        mDb.SQLParameters.Add(m.addstr)
        mDb.SQLParameters.Add(m.calcrule)
        mDb.SQLParameters.Add(m.express)
        mDb.SQLParameters.Add(m.fbName)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "添加规则清单失败")
    End Function


    ''' <summary>
    ''' 删除全部规则模板清单
    ''' </summary>
    Public Function DeleteAllProj_Template_Detail(Optional ByVal where As String = "") As Boolean

        ' Uses the same raw-condition rule as the template delete, and an empty where removes
        ' every detail row. This statement touches only Proj_Template_Detail.
        If String.IsNullOrEmpty(where) = False Then where = " where 1=1 and  " & where
        Dim sSQL As String = String.Format("delete from Proj_Template_Detail {0}", where)

        mDb.SQLParameters.Clear()

        Return mDb.ExecuteSQLCommand(sSQL, True, "删除规则清单失败")

    End Function

    ''' <summary>
    ''' 删除规则模板清单
    ''' </summary>
    Public Function DeleteProj_Template_DetailById(id As Integer)
        ' Removes one detail item and its feature rows in a single TransactionSql call. The
        ' in(...) holds just this id; for example, 8 gives "delete from Proj_Calc_QD_XMT where PID
        ' in(8)". With no As clause, the method returns TransactionSql's result as Object.
        Dim lstSql As New List(Of String)
        lstSql.Add(String.Format("delete from Proj_Calc_QD_XMT where PID in({0})", id))
        lstSql.Add(String.Format("delete from Proj_Template_Detail where id ={0}", id))

        Return SqlCEClass.TransactionSql(mDb, lstSql)
    End Function

#End Region

#Region "清单特征"

    ''' <summary>
    ''' 获取规则表
    ''' </summary>
    Public Function GetProj_Calc_QD_XMT(qdId As Integer) As DataTable
        ' Returns the feature rows of one detail item, sorted by orderId, so the order written by
        ' EditProj_Calc_QD_XMTSort is the order returned.
        Dim sqlStr As String = "select [ID],[PID],[fx_No],[tz_Na],[tz_Nr],[orderId],[islook] from  [Proj_Calc_QD_XMT] where PID=? order by orderId"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(qdId)
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    Public Function GetAllProj_Calc_QD_XMT() As DataTable
        ' Returns every feature row, with no filter and no sort.
        Dim sqlStr As String = "select [ID],[PID],[fx_No],[tz_Na],[tz_Nr],[orderId],[islook] from  [Proj_Calc_QD_XMT]"

        mDb.SQLParameters.Clear()
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    ''' <summary>
    ''' 获取规则表
    ''' </summary>
    Public Function GetAllProj_Calc_QD_XMTList() As List(Of Proj_Calc_QD_XMT)
        Dim result As New List(Of Proj_Calc_QD_XMT)
        Dim table As DataTable = GetAllProj_Calc_QD_XMT()
        For Each dr As DataRow In table.Rows
            result.Add(DataRowToProj_Calc_QD_XMT(dr))
        Next
        Return result
    End Function
    ''' <summary>
    ''' 获取规则表
    ''' </summary>
    Public Function GetProj_Calc_QD_XMTList(qdId As Integer) As List(Of Proj_Calc_QD_XMT)
        Dim result As New List(Of Proj_Calc_QD_XMT)
        Dim table As DataTable = GetProj_Calc_QD_XMT(qdId)
        For Each dr As DataRow In table.Rows
            result.Add(DataRowToProj_Calc_QD_XMT(dr))
        Next
        Return result
    End Function
    Public Function DataRowToProj_Calc_QD_XMT(dr As DataRow)
        Dim m = New Proj_Calc_QD_XMT
        ' DataRow lookup by name ignores case when column names are otherwise unique, so "id"
        ' reads the selected [ID] column.
        m.ID = dr("id")
        m.PID = dr("PID")
        m.fx_No = dr("fx_No")
        m.tz_Na = dr("tz_Na")
        m.tz_Nr = dr("tz_Nr")
        m.orderId = dr("orderId")
        m.islook = dr("islook")
        Return m
    End Function

    ''' <summary>
    ''' This overload is keyed by fx_No text instead of PID; the String parameter type alone selects
    ''' it over the Integer overload. It has no order by.
    ''' </summary>
    Public Function GetProj_Calc_QD_XMT(qd_No As String) As DataTable
        Dim sqlStr As String = "select [ID],[PID],[fx_No],[tz_Na],[tz_Nr],[orderId],[islook] from  [Proj_Calc_QD_XMT] where fx_No=? "

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(qd_No)
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则清单特征表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    ''' <summary>
    ''' 获取规则清单特征表 --List
    ''' </summary>
    Public Function GetProj_Calc_QD_XMTList(qd_No As String) As List(Of Proj_Calc_QD_XMT)
        Dim result As New List(Of Proj_Calc_QD_XMT)
        Dim table As DataTable = GetProj_Calc_QD_XMT(qd_No)
        For Each dr As DataRow In table.Rows
            result.Add(DataRowToProj_Calc_QD_XMT(dr))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Only tz_Na, tz_Nr and orderId are updated; PID and fx_No of an existing row cannot be
    ''' changed through either overload.
    ''' </summary>
    Public Function EditProj_Calc_QD_XMT(id As Integer, tz_Na As String, tz_Nr As String, orderId As Integer) As Boolean
        Dim sqlStr As String = "update [Proj_Calc_QD_XMT] set [tz_Na]=? ,[tz_Nr]=? , [orderId]=? where id=?"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(tz_Na)
        mDb.SQLParameters.Add(tz_Nr)
        mDb.SQLParameters.Add(orderId)
        mDb.SQLParameters.Add(id)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "修改规则清单特征失败")
    End Function
    ''' <summary>
    ''' Runs the same statement as the overload above, with the values taken from m.
    ''' </summary>
    Public Function EditProj_Calc_QD_XMT(m As Proj_Calc_QD_XMT) As Boolean
        Dim sqlStr As String = "update [Proj_Calc_QD_XMT] set [tz_Na]=? ,[tz_Nr]=? , [orderId]=? where id=?"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.tz_Na)
        mDb.SQLParameters.Add(m.tz_Nr)
        mDb.SQLParameters.Add(m.orderId)
        mDb.SQLParameters.Add(m.ID)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "修改规则清单特征失败")
    End Function

    ''' <summary>
    ''' 添加规则清单特征
    ''' </summary>
    Public Function AddProj_Calc_QD_XMT(pid As Integer, qd_No As String, tz_Na As String, tz_Nr As String, orderId As Integer) As Boolean
        ' The ID column is left out of this insert, unlike the description inserts, so no id is
        ' produced or returned here; islook is not written either.
        Dim sqlStr As String = "insert into [Proj_Calc_QD_XMT]([PID],[fx_No],[tz_Na],[tz_Nr],[orderId])values(?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(pid)
        mDb.SQLParameters.Add(qd_No)
        mDb.SQLParameters.Add(tz_Na)
        mDb.SQLParameters.Add(tz_Nr)
        mDb.SQLParameters.Add(orderId)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "添加规则清单特征失败")
    End Function
    ''' <summary>
    ''' 添加规则清单特征
    ''' </summary>
    Public Function AddProj_Calc_QD_XMT(m As Proj_Calc_QD_XMT) As Boolean
        Dim sqlStr As String = "insert into [Proj_Calc_QD_XMT]([PID],[fx_No],[tz_Na],[tz_Nr],[orderId])values(?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.PID)
        mDb.SQLParameters.Add(m.fx_No)
        mDb.SQLParameters.Add(m.tz_Na)
        mDb.SQLParameters.Add(m.tz_Nr)
        mDb.SQLParameters.Add(m.orderId)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "添加规则清单特征失败")
    End Function

    ''' <summary>
    ''' 删除规则清单特征
    ''' </summary>
    Public Function DeleteAllProj_Calc_QD_XMTById(id As Integer) As Boolean
        ' id is an Integer formatted into the text, so a single id value is targeted; no condition
        ' string is accepted despite the name.
        Dim sSQL As String = String.Format("delete from [Proj_Calc_QD_XMT] where id= {0}", id)

        mDb.SQLParameters.Clear()

        Return mDb.ExecuteSQLCommand(sSQL, True, "删除规则清单特征失败")
    End Function
    ''' <summary>
    ''' 删除全部规则清单特征
    ''' </summary>
    Public Function DeleteAllProj_Calc_QD_XMT(Optional ByVal where As String = "") As Boolean

        ' Takes a raw condition as in the other DeleteAll methods; an empty where clears the whole
        ' feature table.
        If String.IsNullOrEmpty(where) = False Then where = " where 1=1 and  " & where
        Dim sSQL As String = String.Format("delete from [Proj_Calc_QD_XMT] {0}", where)

        mDb.SQLParameters.Clear()

        Return mDb.ExecuteSQLCommand(sSQL, True, "删除规则清单特征失败")
    End Function
    ''' <summary>
    ''' 更新规则清单特征排序
    ''' </summary>
    Public Function EditProj_Calc_QD_XMTSort(iddic As Dictionary(Of Integer, Integer)) As Boolean
        ' Nothing or an empty dictionary returns False without touching the database.
        If iddic Is Nothing OrElse iddic.Count = 0 Then Return False
        Dim lstSql As New List(Of String)
        For Each kv As KeyValuePair(Of Integer, Integer) In iddic
            ' The key is the row id and the value is the new orderId. For example, {12:1, 15:2}
            ' yields "update Proj_Calc_QD_XMT set orderId=1 where id=12" and the same with
            ' orderId=2 for id 15, sent together through TransactionSql.
            lstSql.Add(String.Format("update Proj_Calc_QD_XMT set orderId={0} where id={1}", kv.Value, kv.Key))
        Next
        Return SqlCEClass.TransactionSql(mDb, lstSql)
    End Function

#End Region

#Region "计算规则描述"

    ''' <summary>
    ''' 获取规则表
    ''' </summary>
    Public Function GetProj_Calc_QD_CalcDescription(qdId As Integer) As DataTable
        ' Returns the descriptions of one detail item ordered by orderId, matching the order
        ' maintained by EditProj_Calc_QD_CalcDescriptionSort.
        Dim sqlStr As String = "select [ID],[PID],[fx_No],[Nr],[orderId] from  [Proj_Calc_QD_CalcDescription] where PID=? order by orderId "

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(qdId)
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    ''' <summary>
    ''' 获取规则表
    ''' </summary>
    Public Function GetProj_Calc_QD_CalcDescriptionList(qdId As Integer) As List(Of Proj_Calc_QD_CalcDescription)
        Dim result As New List(Of Proj_Calc_QD_CalcDescription)
        Dim table As DataTable = GetProj_Calc_QD_CalcDescription(qdId)
        For Each dr As DataRow In table.Rows
            result.Add(DataRowToProj_Calc_QD_CalcDescription(dr))
        Next
        Return result
    End Function
    ''' <summary>
    ''' Returns Object, like the other converters, and reads five columns, with "id" matched to [ID]
    ''' regardless of case.
    ''' </summary>
    Public Function DataRowToProj_Calc_QD_CalcDescription(dr As DataRow)
        Dim m = New Proj_Calc_QD_CalcDescription
        m.ID = dr("id")
        m.PID = dr("PID")
        m.fx_No = dr("fx_No")
        m.Nr = dr("Nr")
        m.orderId = dr("orderId")
        Return m
    End Function

    ''' <summary>
    ''' Looks up by fx_No text rather than PID, and the rows come back unordered.
    ''' </summary>
    Public Function GetProj_Calc_QD_CalcDescription(qd_No As String) As DataTable
        Dim sqlStr As String = "select [ID],[PID],[fx_No],[Nr],[orderId] from  [Proj_Calc_QD_CalcDescription] where fx_No=? "

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(qd_No)
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则清单计算规则描述表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    Public Function GetAllProj_Calc_QD_CalcDescription() As DataTable
        Dim sqlStr As String = "select [ID],[PID],[fx_No],[Nr],[orderId] from  [Proj_Calc_QD_CalcDescription] "

        mDb.SQLParameters.Clear()
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则清单计算规则描述表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    ''' <summary>
    ''' 获取规则清单计算规则描述表
    ''' </summary>
    Public Function GetAllProj_Calc_QD_CalcDescriptionList() As List(Of Proj_Calc_QD_CalcDescription)
        Dim result As New List(Of Proj_Calc_QD_CalcDescription)
        Dim table As DataTable = GetAllProj_Calc_QD_CalcDescription()
        For Each dr As DataRow In table.Rows
            result.Add(DataRowToProj_Calc_QD_CalcDescription(dr))
        Next
        Return result
    End Function

    ''' <summary>
    ''' 获取规则清单计算规则描述表 --List
    ''' </summary>
    Public Function GetProj_Calc_QD_CalcDescriptionList(qd_No As String) As List(Of Proj_Calc_QD_CalcDescription)
        Dim result As New List(Of Proj_Calc_QD_CalcDescription)
        Dim table As DataTable = GetProj_Calc_QD_CalcDescription(qd_No)
        For Each dr As DataRow In table.Rows
            result.Add(DataRowToProj_Calc_QD_CalcDescription(dr))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Only Nr and orderId change, and the row is found by id.
    ''' </summary>
    Public Function EditProj_Calc_QD_CalcDescription(id As Integer, Nr As String, orderId As Integer) As Boolean
        Dim sqlStr As String = "update [Proj_Calc_QD_CalcDescription] set [Nr]=? , [orderId]=? where id=?"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(Nr)
        mDb.SQLParameters.Add(orderId)
        mDb.SQLParameters.Add(id)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "修改规则清单计算规则描述失败")
    End Function
    Public Function EditProj_Calc_QD_CalcDescription(m As Proj_Calc_QD_CalcDescription) As Boolean
        Dim sqlStr As String = "update [Proj_Calc_QD_CalcDescription] set [Nr]=? , [orderId]=? where id=?"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.Nr)
        mDb.SQLParameters.Add(m.orderId)
        mDb.SQLParameters.Add(m.ID)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "修改规则清单计算规则描述失败")
    End Function
    ''' <summary>
    ''' 添加规则清单计算规则描述
    ''' </summary>
    Public Function AddProj_Calc_QD_CalcDescription(pid As Integer, qd_No As String, Nr As String, orderId As Integer) As Boolean
        ' Unlike the feature inserts, the ID column is filled explicitly, with the value from
        ' GetTableNextID.
        Dim sqlStr As String = "insert into [Proj_Calc_QD_CalcDescription]([ID],[PID],[fx_No],[Nr],[orderId])values(?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        ' The generated id is not returned; the caller learns only success or failure.
        Dim id As Integer = GetTableNextID("Proj_Calc_QD_CalcDescription")
        mDb.SQLParameters.Add(id)
        mDb.SQLParameters.Add(pid)
        mDb.SQLParameters.Add(qd_No)
        mDb.SQLParameters.Add(Nr)
        mDb.SQLParameters.Add(orderId)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "添加规则清单计算规则描述失败")
    End Function
    ''' <summary>
    ''' 添加规则清单计算规则描述
    ''' </summary>
    Public Function AddProj_Calc_QD_CalcDescription(m As Proj_Calc_QD_CalcDescription) As Boolean
        Dim sqlStr As String = "insert into [Proj_Calc_QD_CalcDescription]([ID],[PID],[fx_No],[Nr],[orderId])values(?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        ' An ID of 0 is replaced with the next id and written back into m, so the caller can read
        ' it after a True result.
        If m.ID = 0 Then m.ID = GetTableNextID("Proj_Calc_QD_CalcDescription")
        mDb.SQLParameters.Add(m.ID)
        mDb.SQLParameters.Add(m.PID)
        mDb.SQLParameters.Add(m.fx_No)
        mDb.SQLParameters.Add(m.Nr)
        mDb.SQLParameters.Add(m.orderId)
        Return mDb.ExecuteSQLCommand(sqlStr, True, "添加规则清单计算规则描述失败")
    End Function

    ''' <summary>
    ''' 删除全部规则清单计算规则描述
    ''' </summary>
    Public Function DeleteAllProj_Calc_QD_CalcDescription(Optional ByVal where As String = "") As Boolean

        ' Takes a raw condition as above; an empty where deletes every description row.
        If String.IsNullOrEmpty(where) = False Then where = " where 1=1 and  " & where
        Dim sSQL As String = String.Format("delete from [Proj_Calc_QD_CalcDescription] {0}", where)

        mDb.SQLParameters.Clear()

        Return mDb.ExecuteSQLCommand(sSQL, True, "删除规则清单计算规则描述失败")
    End Function

    ''' <summary>
    ''' 更新规则清单计算规则描述排序
    ''' </summary>
    Public Function EditProj_Calc_QD_CalcDescriptionSort(iddic As Dictionary(Of Integer, Integer)) As Boolean
        ' Follows the same contract as the feature sort: Nothing or empty returns False, otherwise
        ' one update per entry is run through TransactionSql.
        If iddic Is Nothing OrElse iddic.Count = 0 Then Return False
        Dim lstSql As New List(Of String)
        For Each kv As KeyValuePair(Of Integer, Integer) In iddic
            lstSql.Add(String.Format("update Proj_Calc_QD_CalcDescription set orderId={0} where id={1}", kv.Value, kv.Key))
        Next
        Return SqlCEClass.TransactionSql(mDb, lstSql)
    End Function
#End Region
#Region ""

    ''' <summary>
    ''' 获取模板清单表
    ''' </summary>
    Public Function Getpub_cpt_item_detail_auto(calcTemplateId As Integer) As DataTable
        ' Rows are filtered by parent_id, which receives calcTemplateId. The columns match the
        ' Proj_Template_Detail queries, with parent_id in place of calc_template_Id.
        Dim sqlStr As String = "select [parent_id],[Classid],[ID],[PID],[countitem],[qd_no],[qd_name],[qd_dw],[property],[addstr],[calcrule],[express],[fbName]   from  [pub_cpt_item_detail_auto] where parent_id=? "

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(calcTemplateId)
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则清单表自动套表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    ''' <summary>
    ''' 获取全部模板清单表自动套表
    ''' </summary>
    Public Function GetAllpub_cpt_item_detail_auto() As DataTable
        ' Returns all rows of pub_cpt_item_detail_auto, with no filter and no order.
        Dim sqlStr As String = "select [parent_id],[Classid],[ID],[PID],[countitem],[qd_no],[qd_name],[qd_dw],[property],[addstr],[calcrule],[express],[fbName]   from  [pub_cpt_item_detail_auto] "

        mDb.SQLParameters.Clear()
        Dim bcdDs As New DataSet
        Dim bcbTable As New DataTable
        mDb.QueryInterfacePara(sqlStr, bcdDs, "获取规则清单表自动套表")
        If bcdDs.Tables.Count > 0 Then bcbTable = bcdDs.Tables(0)
        Return bcbTable
    End Function

    ''' <summary>
    ''' 获取全部模板清单表
    ''' </summary>
    Public Function GetAllpub_cpt_item_detail_autoList() As List(Of pub_cpt_item_detail_auto)
        Dim result As New List(Of pub_cpt_item_detail_auto)
        Dim dt As DataTable = GetAllpub_cpt_item_detail_auto()
        For Each dr As DataRow In dt.Rows
            result.Add(DataRowTopub_cpt_item_detail_auto(dr))
        Next
        Return result
    End Function

    ''' <summary>
    ''' 获取模板清单表
    ''' </summary>
    Public Function Getpub_cpt_item_detail_autoList(calcTemplateId As Integer) As List(Of pub_cpt_item_detail_auto)
        ' Does the same conversion as the list above, but limited to rows of one parent_id.
        Dim result As New List(Of pub_cpt_item_detail_auto)
        Dim dt As DataTable = Getpub_cpt_item_detail_auto(calcTemplateId)
        For Each dr As DataRow In dt.Rows
            result.Add(DataRowTopub_cpt_item_detail_auto(dr))
        Next
        Return result
    End Function

#End Region

End Class
