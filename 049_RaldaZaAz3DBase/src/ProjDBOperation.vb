' Reads and writes project calculation data through mDb, the database object the constructor
' receives. The data covers property strings and property rows keyed by a hash id,
' calculation-project output, calculation results and two enterprise report queries. Output and
' result methods pick a bill (清单) or quota (定额) table from the isQd flag. Each Get…List method
' queries a table into a DataSet and turns every DataRow into a typed object through the matching
' DataRowTo… method. Batch adds build one INSERT string per item and hand the list to
' SqlCEClass.TransactionSql. Single adds and most queries clear the shared mDb.SQLParameters first
' and then bind positional ? values.
Imports RaldaZa.NetExtension.Interface
Partial Public Class ProjDBOperation

    ''' <summary>
    ''' Returns the same object the constructor stored in mDb, which every query and command in this
    ''' class runs on.
    ''' </summary>
    Public ReadOnly Property ProjDB As SdfDB
        Get
            Return mDb
        End Get
    End Property
    ''' <summary>
    ''' Every method reads mDb, so the object passed here must be ready for queries before any other
    ''' member is called.
    ''' </summary>
    Public Sub New(ByVal db As ISqlDB)
        mDb = db
    End Sub

#Region "自定义报表-清单"


    ''' <summary>
    ''' Builds the custom report in memory rather than with SQL. It reads the calculation results
    ''' for the bill or quota side and orders them by Id. For each row it looks up the feature text
    ''' by PropertyHashId in the raw property-string dictionary. Columns are added by name only, so
    ''' each one holds strings and integer fields are stored as text. Example: a result with Id 3
    ''' and PropertyHashId 7 gives 序号 "3", and its 特征 is the stored ValueStr for 7, such as
    ''' "长∈3∑宽∈2".
    ''' </summary>
    Public Function GetReporting_Zdy(ByVal isQd As Boolean) As DataTable
        Dim cols As String() = {"计算项目", "楼层归属", "砼强度", "特征", "计算式", "计算结果", "构件id",
                                                              "专业名称", "构件类型", "序号"}
        Dim tab As New DataTable
        For Each col As String In cols
            tab.Columns.Add(col)
        Next
        ' The dictionary is loaded once before the loop so each row costs a lookup, not a query.
        Dim dicStr As Dictionary(Of Integer, String) = GetProj_PropertyStrDictionaryStr()
        Dim lst As List(Of Proj_AllCalc_Result) = GetProj_AllCalc_ResultList(isQd)

        ' Sorting by Id makes 序号 ascend no matter what order the table returned rows in.
        For Each dr As Proj_AllCalc_Result In lst.OrderBy(Function(x) x.Id)
            Dim drow = tab.NewRow
            drow("序号") = dr.Id
            drow("计算项目") = dr.CalcuItem
            drow("楼层归属") = dr.FloorFrom
            ' The concrete strength column is filled with an empty string for every row.
            drow("砼强度") = ""
            drow("计算式") = dr.Formula
            drow("计算结果") = dr.Result
            drow("构件id") = dr.Fid
            drow("专业名称") = dr.SpecialtyName
            drow("构件类型") = dr.CptClass
            ' A result whose hash has no stored string leaves 特征 as DBNull rather than an empty
            ' string.
            If dicStr.ContainsKey(dr.PropertyHashId) Then drow("特征") = dicStr.Item(dr.PropertyHashId)
            tab.Rows.Add(drow)
        Next
        Return tab
    End Function
#End Region
#Region "自定义报表-清单"
    ''' <summary>
    ''' Joins each automatic compute result to its rule item where a.pid equals b.id, ordered by
    ''' pid. The Boolean from QueryInterfacePara is not checked; the method returns the first table,
    ''' or Nothing when the DataSet holds no table.
    ''' </summary>
    Public Function GetEnterpriseReporting() As DataTable
        Dim str As String = "Select  floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,a.orderid,remark,TQD,[UniqueId],[RevitDocName],[IndividualName],[IsRevitLineDoc],b.id As pid,b.pid As ruleId," &
                            "b.parent_id," & vbCrLf &
                            "                            b.qd_no,b.qd_name,b.qd_dw,b.property,b.fbName,b.addstr,b.calcrule,b.express" & vbCrLf &
                            "                            from ins_compute_result_auto as a, pub_cpt_item_detail_auto as b " & vbCrLf &
                            "                            where a.pid= b.id" & vbCrLf &
                            "                            order by a.pid"

        Dim ds As New DataSet
        mDb.QueryInterfacePara(str, ds, "查询企业报表数据失败")
        If ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Chooses one of two report queries by first checking whether pub_dek_Az has any rows. When it
    ''' does, the inner rule-item set also admits items whose qd_no matches de_no from pub_dek_Az.
    ''' When it is empty, only items whose qd_no appears in pub_qdk_Az join. In both cases the left
    ''' join keeps compute results without a matching rule.
    ''' </summary>
    Public Function GetEnterpriseReporting1() As DataTable
        Dim str As String = "select * from pub_dek_Az"
        Dim ds As New DataSet
        mDb.QueryInterfacePara(str, ds, "查询企业报表数据失败")
        If ds.Tables(0).Rows.Count > 0 Then
            ' Clear empties the rows of the probe query so they are not mixed with the report rows
            ' loaded into the same DataSet.
            ds.Clear()
            str = "Select a.id, floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,a.orderid,remark,TQD ,b.*
                            from ins_compute_result as a left join (
select DISTINCT id as pid ,c.pid as ruleId,[parent_id],c.qd_no,[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],c.orderId from  pub_cpt_item_detail as c,
 pub_qdk_Az as d, pub_dek_Az as e where c.qd_no = d.qd_no or c.qd_no = de_no ) as b 
                             on a.pid= b.pid
                            order by a.pid,parent_id"
        Else
            ds.Clear()
            str = "Select a.id, floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,a.orderid,remark,TQD ,b.*
                            from ins_compute_result as a left join (
select DISTINCT id as pid ,c.pid as ruleId,[parent_id],c.qd_no,[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],c.orderId from  pub_cpt_item_detail as c,
 pub_qdk_Az as d where c.qd_no = d.qd_no ) as b 
                             on a.pid= b.pid
                            order by a.pid,parent_id"
        End If

        ' The same DataSet receives the report query; the first table is returned, or Nothing when
        ' none exists.
        mDb.QueryInterfacePara(str, ds, "查询企业报表数据失败")
        If ds.Tables.Count > 0 Then
            Return ds.Tables(0)
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "构件属性字符串"


    ''' <summary>
    ''' Lists the distinct hash ids that already have a property string. A failed query returns an
    ''' empty list, so callers cannot tell failure from an empty table.
    ''' </summary>
    Public Function GetProj_PropertyStrByHashCodeList() As List(Of Integer)
        Dim lst As New List(Of Integer)
        Dim ds As New DataSet
        Dim sqlStr As String = "select Distinct hasdId from Proj_PropertyStr"

        ' Clears leftover ? values from an earlier command so none are bound to this query.
        mDb.SQLParameters.Clear()

        If mDb.QueryInterfacePara(sqlStr, ds, "查询构件属性Hash集合失败") = False Then
            ''失败
            Return lst
        End If
        For Each dr As DataRow In ds.Tables(0).Rows
            lst.Add(CInt(dr("hasdId")))
        Next
        Return lst

    End Function

    ''' <summary>
    ''' 添加工程计算构件属性
    ''' </summary>
    ''' <param name="dic">要进行添加的数据 Key:属性值的HashId  Value.Key=属性名 Value:属性值</param>
    ''' <returns></returns>
    Public Function AddProj_PropertyStrList(ByVal dic As IDictionary(Of Integer, IDictionary(Of String, String))) As Boolean
        ' Serialises each hash's name/value pairs as "name∈value" joined by "∑". It builds one
        ' INSERT per hash and runs them all together through TransactionSql. Example: key 5 with
        ' {长:3, 宽:2} becomes "长∈3∑宽∈2" inserted with hasdId 5.
        Dim lst As New List(Of String)

        Dim sql As String = String.Empty
        For Each kv As KeyValuePair(Of Integer, IDictionary(Of String, String)) In dic
            ' Reset per hash so one entry's pairs do not carry over into the next entry's string.
            sql = ""
            For Each kv1 As KeyValuePair(Of String, String) In kv.Value
                sql &= String.Format("{0}∈{1}∑", kv1.Key, kv1.Value)
            Next
            ' Drops the trailing "∑". The guard stops an empty inner dictionary from calling
            ' Substring with length -1; such an entry inserts an empty ValueStr.
            If String.IsNullOrEmpty(sql) = False Then sql = sql.Substring(0, sql.Length - 1)
            ' Single quotes are doubled only after serialising, because the finished string is
            ' placed inside a SQL literal.
            lst.Add(AddProj_PropertyStrBySqlString(kv.Key, sql.Replace("'", "''")))
        Next

        Return SqlCEClass.TransactionSql(mDb, lst)
    End Function

    ''' <summary>
    ''' 添加工程计算构件属性
    ''' </summary>
    ''' <param name="hasdId">属性值的HashId</param>
    ''' <param name="dic">属性字典 Key=属性名 Value:属性值</param>
    ''' <returns></returns>
    Public Function AddProj_PropertyStr(ByVal hasdId As Integer, ByVal dic As IDictionary(Of String, String)) As String
        ' Same format as the batch method. Names and values must not contain ∈ or ∑, since
        ' GetProj_PropertyStrDictionary splits on them.
        Dim sql As String = String.Empty
        For Each kv As KeyValuePair(Of String, String) In dic
            sql &= String.Format("{0}∈{1}∑", kv.Key, kv.Value)
        Next
        If String.IsNullOrEmpty(sql) = False Then sql = sql.Substring(0, sql.Length - 1)

        ' The hash id goes in unquoted as a number; the serialised string is quoted with its
        ' quotes doubled.
        Dim strSql As String = String.Format("insert into [Proj_PropertyStr]( [hasdId],[ValueStr])values({0},'{1}')", hasdId, sql.Replace("'", "''"))

        Return mDb.ExecuteSQLCommand(strSql, True, "添加工程计算构件属性字符串失败")
    End Function
    ''' <summary>
    ''' 添加工程计算构件属性
    ''' </summary>
    ''' <param name="hasdId">属性值的HashId</param>
    ''' <param name="value">属性字典 Key=属性名 Value:属性值</param>
    ''' <returns></returns>
    Public Function AddProj_PropertyStrBySqlString(ByVal hasdId As Integer, ByVal value As String) As String

        ' Only builds the statement text and runs nothing. The caller must have doubled any single
        ' quotes in value already, as AddProj_PropertyStrList does.
        Dim strSql As String = String.Format("insert into [Proj_PropertyStr]( [hasdId],[ValueStr])values({0},'{1}')", hasdId, value)
        Return strSql
    End Function

    ''' <summary>
    ''' Maps each hash id to its raw serialised ValueStr. When several rows share a hash id, the
    ''' first row read is kept and later ones are skipped.
    ''' </summary>
    Public Function GetProj_PropertyStrDictionaryStr() As Dictionary(Of Integer, String)
        Dim res As New Dictionary(Of Integer, String)
        Dim ds As New DataSet
        Dim sqlStr As String = "select * from Proj_PropertyStr"

        mDb.SQLParameters.Clear()

        If mDb.QueryInterfacePara(sqlStr, ds, "查询构件属性Hash集合失败") = False Then
            ''失败
            Return res
        End If
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return res
        End If

        For Each dr As DataRow In ds.Tables(0).Rows
            If res.ContainsKey(CInt(dr("hasdId"))) = False Then
                res.Add(CInt(dr("hasdId")), dr("ValueStr").ToString)
            End If
        Next
        Return res

    End Function
    ''' <summary>
    ''' Rebuilds each hash's name/value dictionary by splitting ValueStr on "∑" and then each piece
    ''' on "∈". Example: "长∈3∑宽" gives {长:"3", 宽:""}. An empty ValueStr gives one entry with an
    ''' empty name and an empty value. Only the first two pieces of a split are used, so "a∈b∈c"
    ''' yields a→b.
    ''' </summary>
    Public Function GetProj_PropertyStrDictionary() As IDictionary(Of Integer, IDictionary(Of String, String))
        Dim res As New Dictionary(Of Integer, IDictionary(Of String, String))
        Dim ds As New DataSet
        Dim sqlStr As String = "select * from Proj_PropertyStr"

        mDb.SQLParameters.Clear()

        If mDb.QueryInterfacePara(sqlStr, ds, "查询构件属性Hash集合失败") = False Then
            ''失败
            Return res
        End If
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return res
        End If

        Dim dicSub As Dictionary(Of String, String)
        For Each dr As DataRow In ds.Tables(0).Rows
            ' Only the first row per hash id is parsed; duplicate hash rows are ignored.
            If res.ContainsKey(CInt(dr("hasdId"))) = False Then
                dicSub = New Dictionary(Of String, String)
                Dim lst As String() = dr("ValueStr").ToString().Split(New Char() {"∑"c})
                For Each l As String In lst
                    Dim param = l.Split(New Char() {"∈"c})
                    If param.Count = 1 Then
                        ' A piece with no "∈" is stored as a name with an empty value.
                        dicSub.Add(param(0), "")
                    Else
                        ' A name repeated inside one string makes Dictionary.Add throw, because
                        ' there is no ContainsKey guard at this level.
                        dicSub.Add(param(0), param(1))
                    End If
                Next
                res.Add(CInt(dr("hasdId")), dicSub)
            End If
        Next
        Return res

    End Function
    ''' <summary>
    ''' 删除所有工程计算构件属性
    ''' </summary>
    ''' <param name="where">条件 where 1=1 And  + where</param>
    ''' <returns></returns>
    Public Function DeleteAllProj_PropertyStr(Optional ByVal where As String = "") As Boolean
        ' The condition is raw SQL pasted after "where 1=1 And". Example: "hasdId=5" gives "delete
        ' from [Proj_PropertyStr]  where 1=1 And  hasdId=5". An empty condition deletes every row.
        If String.IsNullOrEmpty(where) = False Then
            where = " where 1=1 And  " & where
        End If

        Dim strSql As String = String.Format("delete from [Proj_PropertyStr] {0}", where)
        mDb.SQLParameters.Clear()
        Return mDb.ExecuteSQLCommand(strSql, True, "删除工程计算构件属性失败")
    End Function
#End Region

#Region "工程构件属性表"

    ''' <summary>
    ''' Works like GetProj_PropertyStrByHashCodeList but reads the row-per-property table
    ''' Proj_Property.
    ''' </summary>
    Public Function GetProj_PropertyByHashCodeList() As List(Of Integer)
        Dim lst As New List(Of Integer)
        Dim ds As New DataSet
        Dim sqlStr As String = "select Distinct hasdId from Proj_Property"

        mDb.SQLParameters.Clear()

        If mDb.QueryInterfacePara(sqlStr, ds, "查询构件属性Hash集合失败") = False Then
            ''失败
            Return lst
        End If
        For Each dr As DataRow In ds.Tables(0).Rows
            lst.Add(CInt(dr("hasdId")))
        Next
        Return lst

    End Function
    ''' <summary>
    ''' Proj_Property holds one row per property, so rows are grouped by hasdId into one dictionary
    ''' per hash. Example: rows (5,长,3), (5,宽,2), (5,长,4) give 5 → {长:3, 宽:2}. A repeated name under
    ''' the same hash keeps the first value read.
    ''' </summary>
    Public Function GetProj_PropertyDictionary() As IDictionary(Of Integer, IDictionary(Of String, String))
        Dim res As New Dictionary(Of Integer, IDictionary(Of String, String))
        Dim ds As New DataSet
        Dim sqlStr As String = "select * from Proj_Property"

        mDb.SQLParameters.Clear()

        If mDb.QueryInterfacePara(sqlStr, ds, "查询构件属性Hash集合失败") = False Then
            ''失败
            Return res
        End If
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return res
        End If

        Dim dicSub As Dictionary(Of String, String)
        For Each dr As DataRow In ds.Tables(0).Rows
            If res.ContainsKey(CInt(dr("hasdId"))) Then
                dicSub = res.Item(CInt(dr("hasdId")))
                If dicSub.ContainsKey(CStr(dr("proName"))) = False Then
                    dicSub.Add(CStr(dr("proName")), CStr(dr("proValue")))
                End If
            Else
                dicSub = New Dictionary(Of String, String)
                dicSub.Add(CStr(dr("proName")), CStr(dr("proValue")))
                res.Add(CInt(dr("hasdId")), dicSub)
            End If
        Next
        Return res

    End Function
    ''' <summary>
    ''' 获取工程计算构件属性
    ''' </summary>
    ''' <param name="where">条件 where 1=1 And  + where</param>
    ''' <returns></returns>
    Public Function GetProj_Property(Optional ByVal where As String = "") As DataTable
        ' Same raw-condition rule as the delete methods; an empty condition selects every row.
        If String.IsNullOrEmpty(where) = False Then
            where = " where 1=1 And  " & where
        End If

        Dim sqlStr As String = String.Format("select  [hasdId],[proName],[proValue] from  [Proj_Property] {0}", where)
        mDb.SQLParameters.Clear()

        Dim ds As New DataSet
        ' When the query returns no table, an empty DataTable with no columns comes back, so
        ' callers iterate zero rows instead of getting Nothing.
        Dim dr As New DataTable
        mDb.QueryInterfacePara(sqlStr, ds, "获取Proj_Property工程计算构件属性 表失败")
        If ds.Tables.Count > 0 Then
            dr = ds.Tables(0)
        End If
        Return dr
    End Function

    ''' <summary>
    ''' 获取工程计算构件属性集合
    ''' </summary>
    ''' <param name="where">条件 where 1=1 And  + where</param>
    ''' <returns></returns>
    Public Function GetProj_PropertyList(Optional ByVal where As String = "") As List(Of Proj_Property)
        Dim lst As New List(Of Proj_Property)
        ' Forwards the condition unchanged to GetProj_Property and converts each row.
        Dim tab As DataTable = GetProj_Property(where)
        For Each dr As DataRow In tab.Rows
            lst.Add(DirectCast(DataRowToProj_Property(dr), Proj_Property))
        Next
        Return lst
    End Function

    ''' <summary>
    ''' DataRow转换工程计算构件属性
    ''' </summary>
    ''' <param name="dr">数据行</param>
    ''' <returns></returns>
    Public Function DataRowToProj_Property(ByVal dr As DataRow) As Object
        ' Reads the hasdId, proName and proValue columns that GetProj_Property selects; a row from
        ' another query must carry those same names.
        Dim Proj_Property As New Proj_Property
        Proj_Property.HasdId = CInt(dr("hasdId"))
        Proj_Property.proName = CStr(dr("proName"))
        Proj_Property.proValue = CStr(dr("proValue"))

        Return Proj_Property
    End Function


    ''' <summary>
    ''' 添加工程计算构件属性
    ''' </summary>
    ''' <param name="hasdId">属性值的HashId</param>
    ''' <param name="name">属性名</param>
    ''' <param name="value">属性值</param>
    ''' <returns></returns>
    Public Function AddProj_PropertyBySqlString(ByVal hasdId As Integer, ByVal name As String, ByVal value As String) As String
        ' Only builds the statement; name and value are quoted as given, so the caller doubles
        ' single quotes first, as AddProj_PropertyList does.
        Dim strSql As String = String.Format("insert into [Proj_Property]( [hasdId],[proName],[proValue])values({0},'{1}','{2}')", hasdId, name, value)

        Return strSql

    End Function
    ''' <summary>
    ''' 添加工程计算构件属性
    ''' </summary>
    ''' <param name="dic">要进行添加的数据 Key:属性值的HashId  Value.Key=属性名 Value:属性值</param>
    ''' <returns></returns>
    Public Function AddProj_PropertyList(ByVal dic As IDictionary(Of Integer, IDictionary(Of String, String))) As String
        ' Flattens the nested dictionary to one INSERT per name/value pair. Example: {5: {长:3,
        ' 宽:2}} gives two rows with hasdId 5, and all of them run in one TransactionSql call.
        Dim lst As New List(Of String)

        For Each kv As KeyValuePair(Of Integer, IDictionary(Of String, String)) In dic
            For Each kv1 As KeyValuePair(Of String, String) In kv.Value
                lst.Add(AddProj_PropertyBySqlString(kv.Key, Replace(kv1.Key, "'", "''"), Replace(kv1.Value, "'", "''")))
            Next
        Next

        Return SqlCEClass.TransactionSql(mDb, lst)
    End Function
    ''' <summary>
    ''' 添加工程计算构件属性
    ''' </summary>
    ''' <param name="hasdId">属性值的HashId</param>
    ''' <param name="name">属性名</param>
    ''' <param name="value">属性值</param>
    ''' <returns></returns>
    Public Function AddProj_Property(ByVal hasdId As Integer, ByVal name As String, ByVal value As String) As Boolean

        ' The three ? markers are positional, so the Add calls below must keep the column order
        ' hasdId, proName, proValue.
        Dim strSql As String = "insert into [Proj_Property]( [hasdId],[proName],[proValue])values(?,?,?)"
        mDb.SQLParameters.Clear()

        mDb.SQLParameters.Add(hasdId)
        mDb.SQLParameters.Add(name)
        mDb.SQLParameters.Add(value)

        Return mDb.ExecuteSQLCommand(strSql, True, "添加工程计算构件属性失败")

    End Function

    ''' <summary>
    ''' 删除所有工程计算构件属性
    ''' </summary>
    ''' <param name="where">条件 where 1=1 And  + where</param>
    ''' <returns></returns>
    Public Function DeleteAllProj_Property(Optional ByVal where As String = "") As Boolean
        ' Same raw-condition rule as DeleteAllProj_PropertyStr, applied to Proj_Property.
        If String.IsNullOrEmpty(where) = False Then
            where = " where 1=1 And  " & where
        End If

        Dim strSql As String = String.Format("delete from [Proj_Property] {0}", where)
        mDb.SQLParameters.Clear()
        Return mDb.ExecuteSQLCommand(strSql, True, "删除工程计算构件属性失败")
    End Function

#End Region

#Region "工程计算项目输出"

    ''' <summary>
    ''' 获取工程计算项目输出
    ''' </summary>
    ''' <param name="isQd">是否清单,true清单</param>
    ''' <returns></returns>
    Public Function GetProj_CalculationProjectOutput(ByVal isQd As Boolean) As DataTable


        ' isQd true selects the bill table and false the quota table; both share the same column
        ' list.
        Dim tbName As String = String.Empty
        If isQd Then
            tbName = "Proj_CalculationProjectOutput_Bill"
        Else
            tbName = "Proj_CalculationProjectOutput_Quota"
        End If
        Dim sqlStr As String = String.Format("select " &
                                             " [SpecialtyName],[CptName],[ProjectCode],[ProjectName],[Dw],[CalcuItem],[Description],[fjcc],[ProvinceName],[Year],[Remark],[orderId]" & vbCrLf &
                                             "from  [{0}]  ", tbName)
        mDb.SQLParameters.Clear()

        Dim ds As New DataSet
        Dim dr As New DataTable
        ' The error text names the chosen table so a failure message shows which side was queried.
        mDb.QueryInterfacePara(sqlStr, ds, String.Format("获取{0}工程计算项目输出 表失败", tbName))
        If ds.Tables.Count > 0 Then
            dr = ds.Tables(0)
        End If
        Return dr

    End Function
    ''' <summary>
    ''' 获取工程计算项目输出
    ''' </summary>
    ''' <param name="isQd">是否清单,true清单</param>
    ''' <returns></returns>
    Public Function GetProj_CalculationProjectOutputList(ByVal isQd As Boolean) As List(Of Proj_CalculationProjectOutput)
        Dim lst As New List(Of Proj_CalculationProjectOutput)
        ' An empty DataTable from the query yields an empty list.
        Dim tab As DataTable = GetProj_CalculationProjectOutput(isQd)

        For Each dr As DataRow In tab.Rows
            lst.Add(DirectCast(DataRowToProj_CalculationProjectOutput(dr), Proj_CalculationProjectOutput))
        Next

        Return lst

    End Function

    ''' <summary>
    ''' DataRow转换工程计算项目输出
    ''' </summary>
    ''' <param name="dr">数据行</param>
    ''' <returns></returns>
    Public Function DataRowToProj_CalculationProjectOutput(ByVal dr As DataRow) As Object
        ' Maps the CptName column onto the CptClass property. Year and OrderId are converted with
        ' CInt. The "OrderId" lookup finds the selected orderId column because DataRow column
        ' names match case-insensitively when no exact match exists.
        Dim Proj_CalculationProjectOutput As New Proj_CalculationProjectOutput

        '清单专业名称:下水管道、楼地面工程 定额专业名称: 给水管道
        '清单构件名称: 球墨铸铁承插直管 定额构件名称: 自定义
        ''清单项目编码:020102002001  定额项目编码: 
        '清单项目名称:010102003001  定额项目名称: C4-10-31,C4-10-32,C4-10-33,C4-10-34,C4-10-35
        '计算项目:010102003001  定额:02010200200101 清单:02010200200101
        '清单工作内容:1.带发套 定额工作内容: 
        '定额附加参数:工程位置(in1)→1;公称直径(d100mm以内)(in2)→1;检查井直径(in3)→1;检查井相距(in4)→1;定额工作内容:1.拆除 、运输、回填
        Proj_CalculationProjectOutput.SpecialtyName = CStr(dr("SpecialtyName"))
        Proj_CalculationProjectOutput.CptClass = CStr(dr("CptName"))
        Proj_CalculationProjectOutput.ProjectCode = CStr(dr("ProjectCode"))
        Proj_CalculationProjectOutput.ProjectName = CStr(dr("ProjectName"))
        Proj_CalculationProjectOutput.CalcuItem = CStr(dr("CalcuItem"))
        Proj_CalculationProjectOutput.Dw = CStr(dr("Dw"))
        Proj_CalculationProjectOutput.Description = CStr(dr("Description"))
        Proj_CalculationProjectOutput.fjcc = CStr(dr("fjcc"))
        Proj_CalculationProjectOutput.ProvinceName = CStr(dr("ProvinceName"))
        Proj_CalculationProjectOutput.Year = CInt(dr("Year"))
        Proj_CalculationProjectOutput.OrderId = CInt(dr("OrderId"))
        Proj_CalculationProjectOutput.Remark = CStr(dr("Remark"))
        Return Proj_CalculationProjectOutput
    End Function


    ''' <summary>
    ''' 添加工程计算项目输出
    ''' </summary>
    ''' <param name="isQd">是否清单,true清单</param>
    ''' <param name="list">工程计算项目输出集合</param>
    ''' <returns></returns>
    Public Function AddProj_CalculationProjectOutput(ByVal isQd As Boolean, ByVal list As List(Of Proj_CalculationProjectOutput)) As Boolean
        ' The same isQd switch as the query, so rows are written to the table the getter reads.
        Dim tbName As String = String.Empty
        If isQd Then
            tbName = "Proj_CalculationProjectOutput_Bill"
        Else
            tbName = "Proj_CalculationProjectOutput_Quota"
        End If

        Dim lst As New List(Of String)
        ' Builds one literal INSERT per item. Every string field has its single quotes doubled,
        ' while Year and OrderId go in unquoted as numbers. CptClass is written to the CptName
        ' column, mirroring the reader.
        For Each m As Proj_CalculationProjectOutput In list
            '清单专业名称:下水管道、楼地面工程 定额专业名称: 给水管道
            '清单构件名称: 球墨铸铁承插直管 定额构件名称: 自定义
            ''清单项目编码:020102002001  定额项目编码: 
            '清单项目名称:010102003001  定额项目名称: C4-10-31,C4-10-32,C4-10-33,C4-10-34,C4-10-35
            '计算项目:010102003001  定额:02010200200101 清单:02010200200101
            '清单工作内容:1.带发套 定额工作内容: 
            '定额附加参数:工程位置(in1)→1;公称直径(d100mm以内)(in2)→1;检查井直径(in3)→1;检查井相距(in4)→1;定额工作内容:1.拆除 、运输、回填
            Dim strSql As String = String.Format("insert into [{0}]([SpecialtyName],[CptName],[ProjectCode],[ProjectName],[Dw],[CalcuItem],[Description],[fjcc],[ProvinceName],[Year],[Remark],[orderId])
                                            values('{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}',{10},'{11}',{12})", tbName,
           Replace(m.SpecialtyName, "'", "''"), Replace(m.CptClass, "'", "''"), Replace(m.ProjectCode, "'", "''"), Replace(m.ProjectName, "'", "''"), Replace(m.Dw, "'", "''"), Replace(m.CalcuItem, "'", "''"),
                                                 Replace(m.Description, "'", "''"), Replace(m.fjcc, "'", "''"), Replace(m.ProvinceName, "'", "''"), m.Year, Replace(m.Remark, "'", "''"), m.OrderId)
            lst.Add(strSql)
        Next


        ' All inserts run in a single TransactionSql call.
        Return SqlCEClass.TransactionSql(mDb, lst)

    End Function

    ''' <summary>
    ''' 添加工程计算项目输出
    ''' </summary>
    ''' <param name="isQd">是否清单,true清单</param>
    ''' <param name="m">工程计算项目输出</param>
    ''' <returns></returns>
    Public Function AddProj_CalculationProjectOutput(ByVal isQd As Boolean, ByVal m As Proj_CalculationProjectOutput) As Boolean
        Dim tbName As String = String.Empty
        If isQd Then
            tbName = "Proj_CalculationProjectOutput_Bill"
        Else
            tbName = "Proj_CalculationProjectOutput_Quota"
        End If
        '清单专业名称:下水管道、楼地面工程 定额专业名称: 给水管道
        '清单构件名称: 球墨铸铁承插直管 定额构件名称: 自定义
        ''清单项目编码:020102002001  定额项目编码: 
        '清单项目名称:010102003001  定额项目名称: C4-10-31,C4-10-32,C4-10-33,C4-10-34,C4-10-35
        '计算项目:010102003001  定额:02010200200101 清单:02010200200101
        '清单工作内容:1.带发套 定额工作内容: 
        '定额附加参数:工程位置(in1)→1;公称直径(d100mm以内)(in2)→1;检查井直径(in3)→1;检查井相距(in4)→1;定额工作内容:1.拆除 、运输、回填
        Dim strSql As String = String.Format("insert into [{0}]([SpecialtyName],[CptName],[ProjectCode],[ProjectName],[Dw],[CalcuItem],[Description],[fjcc],[ProvinceName],[Year],[Remark],[orderId])values(?,?,?,?,?,?,?,?,?,?,?,?)", tbName)
        mDb.SQLParameters.Clear()

        mDb.SQLParameters.Add(m.SpecialtyName)
        mDb.SQLParameters.Add(m.CptClass)
        mDb.SQLParameters.Add(m.ProjectCode)
        mDb.SQLParameters.Add(m.ProjectName)
        mDb.SQLParameters.Add(m.Dw)
        mDb.SQLParameters.Add(m.CalcuItem)
        mDb.SQLParameters.Add(m.Description)
        mDb.SQLParameters.Add(m.fjcc)
        mDb.SQLParameters.Add(m.ProvinceName)
        mDb.SQLParameters.Add(m.Year)
        mDb.SQLParameters.Add(m.Remark)
        mDb.SQLParameters.Add(m.OrderId)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加工程计算项目输出失败")
    End Function

    ''' <summary>
    ''' 删除所有工程计算项目输出
    ''' </summary>
    ''' <param name="isQd">是否清单,true清单</param>
    ''' <param name="where">条件 where 1=1 And  + where</param>
    ''' <returns></returns>
    Public Function DeleteAllProj_CalculationProjectOutput(ByVal isQd As Boolean, Optional ByVal where As String = "") As Boolean
        Dim tbName As String = String.Empty
        If isQd Then
            tbName = "Proj_CalculationProjectOutput_Bill"
        Else
            tbName = "Proj_CalculationProjectOutput_Quota"
        End If
        If String.IsNullOrEmpty(where) = False Then
            where = " where 1=1 And  " & where
        End If

        ' Placeholder {1} takes the table name and {0} the condition, which matches the argument
        ' order here. An empty condition clears the whole chosen table.
        Dim strSql As String = String.Format("delete from [{1}] {0}", where, tbName)
        mDb.SQLParameters.Clear()
        Return mDb.ExecuteSQLCommand(strSql, True, "删除工程计算项目输出失败")
    End Function

#End Region

#Region "工程计算结果"
    ''' <summary>
    ''' 获取工程清单计算结果
    ''' </summary>
    ''' <param name="isQd">是否清单,true清单</param>
    ''' <returns></returns>
    Public Function GetProj_AllCalc_Result(ByVal isQd As Boolean) As DataTable
        Dim tbName As String = String.Empty
        If isQd Then
            ' isQd true reads the bill result table and false the quota table; both are selected
            ' with the same columns.
            tbName = "Proj_AllCalc_Bill_Result"
        Else
            tbName = "Proj_AllCalc_Quota_Result"
        End If
        Dim sqlStr As String = String.Format("select " &
                                             " [Id],[Floorfrom],[Floorto],[SpecialtyName],[CptClass],[Fid],[ProjectName],[CalcuItem],[CptName],[Position],[Formula],[Result],[PropertyHashId],[OrderId],[IsHandAdd],[Remark],[UniqueId],[RevitDocName],[IsRevitLineDoc]" & vbCrLf &
                                             "from  [{0}]  ", tbName)
        mDb.SQLParameters.Clear()

        Dim ds As New DataSet
        Dim dr As New DataTable
        ' The query's success flag is not checked; only the presence of a returned table decides
        ' between it and an empty DataTable.
        mDb.QueryInterfacePara(sqlStr, ds, String.Format("获取{0}计算结果表失败", tbName))
        If ds.Tables.Count > 0 Then
            dr = ds.Tables(0)
        End If
        Return dr

    End Function
    ''' <summary>
    ''' 获取工程清单计算结果
    ''' </summary>
    ''' <param name="isQd">是否清单,true清单</param>
    ''' <returns></returns>
    Public Function GetProj_AllCalc_ResultList(ByVal isQd As Boolean) As List(Of Proj_AllCalc_Result)
        Dim lst As New List(Of Proj_AllCalc_Result)
        ' Conversion stops with an exception at the first row whose required column cannot be
        ' cast.
        Dim tab As DataTable = GetProj_AllCalc_Result(isQd)

        For Each dr As DataRow In tab.Rows
            lst.Add(DirectCast(DataRowToProj_AllCalc_Result(dr), Proj_AllCalc_Result))
        Next

        Return lst

    End Function
    ''' <summary>
    ''' DataRow转换工程清单计算结果
    ''' </summary>
    ''' <param name="dr">数据行</param>
    ''' <returns></returns>
    Public Function DataRowToProj_AllCalc_Result(ByVal dr As DataRow) As Object
        Dim m As New Proj_AllCalc_Result

        '清单专业名称:下水管道、楼地面工程 定额专业名称: 给水管道
        '清单构件名称: 球墨铸铁承插直管 定额构件名称: 自定义
        ''清单项目编码:020102002001  定额项目编码: 
        '清单项目名称:010102003001  定额项目名称: C4-10-31,C4-10-32,C4-10-33,C4-10-34,C4-10-35
        '计算项目:010102003001  定额:02010200200101 清单:02010200200101
        '清单工作内容:1.带发套 定额工作内容: 
        '定额附加参数:工程位置(in1)→1;公称直径(d100mm以内)(in2)→1;检查井直径(in3)→1;检查井相距(in4)→1;定额工作内容:1.拆除 、运输、回填
        m.Id = CInt(dr("Id"))
        m.FloorFrom = CInt(dr("FloorFrom"))
        m.FloorTo = CInt(dr("FloorTo"))
        m.SpecialtyName = CStr(dr("SpecialtyName"))
        m.CptClass = CStr(dr("CptClass"))
        m.Fid = CInt(dr("Fid"))
        m.ProjectName = CStr(dr("ProjectName"))
        m.CalcuItem = CStr(dr("CalcuItem"))
        m.CptName = CStr(dr("CptName"))
        m.Position = CStr(dr("Position"))
        m.Formula = CStr(dr("Formula"))
        m.Result = CStr(dr("Result"))
        m.PropertyHashId = CInt(dr("PropertyHashId"))
        m.OrderId = CInt(dr("OrderId"))
        m.IsHandAdd = CBool(dr("IsHandAdd"))
        m.Remark = CStr(dr("Remark"))
        ' UniqueId, RevitDocName and IsRevitLineDoc may be DBNull; in that case the property keeps
        ' its default value.
        If IsDBNull(dr("UniqueId")) = False Then
            m.UniqueId = CStr(dr("UniqueId"))
        End If
        If IsDBNull(dr("RevitDocName")) = False Then
            m.RevitDocName = CStr(dr("RevitDocName"))
        End If
        If IsDBNull(dr("IsRevitLineDoc")) = False Then
            m.IsRevitLineDoc = CBool(dr("IsRevitLineDoc"))
        End If

        Return m
    End Function
#End Region
End Class
