' Reads lookup tables and calculation-rule template tables through the SdfDB wrapper given to the
' constructor. Each Get method builds a SELECT, appends an optional caller-written filter after
' "where 1=1 and", runs it through QueryInterfacePara into a DataSet and returns that DataSet's
' first table. When no table comes back it returns an empty DataTable instead. Each List method
' calls its matching Get method and maps every row into a typed object through a DataRowTo
' converter. The rule-template methods take the table name from the caller, so one mapping serves
' any table that has the expected columns.
Imports System.Data.SqlServerCe
Imports RaldaZa.NetExtension

Public Class AzSysDataDBOperationClass

    ''' <summary>
    ''' Set once by the constructor and used by every query in this class.
    ''' </summary>
    Private mDb As SdfDB = Nothing

    ''' <summary>
    ''' The argument is stored in an SdfDB field, so the instance passed must actually be an SdfDB.
    ''' No query runs until a method is called.
    ''' </summary>
    Public Sub New(sysDb As RaldaZa.NetExtension.[Interface].ISqlDB)
        mDb = sysDb
    End Sub

#Region "阶段"
    ''' <summary>
    ''' The untyped where text is inserted as written, so it must be valid SQL. For example, "ID=3"
    ''' gives "select * from Bill_Year  where 1=1 and  ID=3", and an empty where selects every row.
    ''' </summary>
    Function GetBillYear(Optional where = "") As DataTable

        Dim ds As New DataSet, dt As New DataTable
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim sql As String = String.Format("select * from Bill_Year {0}", where)
        ' If the query fails or yields no table, the empty DataTable created above is returned, so
        ' callers get zero rows rather than Nothing.
        If mDb.QueryInterfacePara(sql, ds, "查询计算规则调整失败") Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
            End If
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Follows the same filter and fallback pattern as GetBillYear, against Quota_Year.
    ''' </summary>
    Function GetQuotaYear(Optional where = "") As DataTable

        Dim ds As New DataSet, dt As New DataTable
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim sql As String = String.Format("select * from Quota_Year {0}", where)
        If mDb.QueryInterfacePara(sql, ds, "查询计算规则调整失败") Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
            End If
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Follows the same pattern against Province_List. GetProvinceAbbreviation relies on this
    ''' method.
    ''' </summary>
    Function GetProvinceList(Optional where = "") As DataTable

        Dim ds As New DataSet, dt As New DataTable
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim sql As String = String.Format("select * from Province_List {0}", where)
        If mDb.QueryInterfacePara(sql, ds, "查询计算规则调整失败") Then
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
            End If
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Doubles single quotes so the name stays one SQL literal, turning O'Brien into
    ''' Name='O''Brien'. A Nothing name interpolates as empty and produces Name=''. The method
    ''' returns String.Empty when no row matches.
    ''' </summary>
    Function GetProvinceAbbreviation(ByVal name As String) As String

        Dim provinceList = GetProvinceList($"Name='{name?.Replace("'", "''")}'")
        Dim Abbreviation As String = String.Empty
        If provinceList IsNot Nothing AndAlso provinceList.Rows.Count > 0 Then
            ' Only the first matching row is used. A DBNull in the Abbreviation column cannot
            ' convert to String and throws.
            Abbreviation = provinceList.Rows(0)("Abbreviation")

        End If
        Return Abbreviation
    End Function
#End Region

#Region "计算规则调整"
    ''' <summary>
    ''' The table name is spliced in without brackets and the rows are sorted by Id. The success
    ''' flag of QueryInterfacePara is not checked; only the presence of a result table decides the
    ''' return value.
    ''' </summary>
    Function GetAllProj_Calc_Template(ByVal tabName As String, Optional where As String = "") As DataTable
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim sql As String = String.Format("select ID ,PID ,SpecialtyName,Name,RuleValue,orderId from  {0} {1}  order by Id", tabName, where)
        ' Clears SQLParameters on the shared wrapper so that parameters left by an earlier call
        ' are not sent with this literal query.
        mDb.SQLParameters.Clear()

        Dim ds As New DataSet, dt As New DataTable
        mDb.QueryInterfacePara(sql, ds, "获取规则表")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        Return dt

    End Function
    ''' <summary>
    ''' Maps every row of the table query, so an empty table yields an empty list.
    ''' </summary>
    Function GetAllProj_Calc_TemplateList(ByVal tabName As String, Optional where As String = "") As List(Of Proj_Calc_Template)
        Dim list As New List(Of Proj_Calc_Template)
        Dim dt As DataTable = GetAllProj_Calc_Template(tabName, where)
        For Each dr As DataRow In dt.Rows
            list.Add(DataRowToProj_Calc_Template(dr))
        Next
        Return list
    End Function
    ''' <summary>
    ''' No return type is declared, so this returns Object and the List.Add call converts it at run
    ''' time. Every listed column must exist in the row.
    ''' </summary>
    Function DataRowToProj_Calc_Template(ByVal dr As DataRow)
        Dim kt As New Proj_Calc_Template
        kt.ID = dr("ID")
        kt.PID = dr("PID")
        kt.SpecialtyName = dr("SpecialtyName")
        kt.Name = dr("Name")
        kt.RuleValue = dr("RuleValue")
        kt.orderId = dr("orderId")
        Return kt
    End Function




    ''' <summary>
    ''' The table name is bracketed here, so names containing spaces work. There is no ORDER BY, so
    ''' the query itself does not fix row order.
    ''' </summary>
    Function GetAllProj_Template_Detail(ByVal tabName As String, Optional where As String = "") As DataTable

        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim sql As String = String.Format("select [calc_template_Id],[Classid],[ID],[PID],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[fbName]   from  [{0}]  {1}", tabName, where)
        mDb.SQLParameters.Clear()

        Dim ds As New DataSet, dt As New DataTable
        mDb.QueryInterfacePara(sql, ds, "获取规则清单表")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        Return dt

    End Function


    Function GetAllProj_Template_DetailList(ByVal tabName As String, Optional where As String = "") As List(Of Proj_Template_Detail)
        Dim list As New List(Of Proj_Template_Detail)
        Dim dt As DataTable = GetAllProj_Template_Detail(tabName, where)
        For Each dr As DataRow In dt.Rows
            list.Add(DataRowToProj_Template_Detail(dr))
        Next
        Return list

    End Function
    ''' <summary>
    ''' Copies all thirteen selected columns by name into a new Proj_Template_Detail.
    ''' </summary>
    Function DataRowToProj_Template_Detail(ByVal dr As DataRow)
        Dim kt As New Proj_Template_Detail
        kt.calc_template_Id = dr("calc_template_Id")
        kt.Classid = dr("Classid")
        kt.ID = dr("ID")
        kt.PID = dr("PID")
        kt.qd_no = dr("qd_no")
        kt.qd_name = dr("qd_name")
        kt.qd_dw = dr("qd_dw")
        kt.countitem = dr("countitem")
        kt.property = dr("property")
        kt.addstr = dr("addstr")
        kt.calcrule = dr("calcrule")
        kt.express = dr("express")
        kt.fbName = dr("fbName")

        Return kt
    End Function


    ''' <summary>
    ''' Reads the filtered table's cross-reference rows, including the islook column, which
    ''' DataRowToProj_Calc_QD_XMT copies into the object.
    ''' </summary>
    Function GetAllProj_Calc_QD_XMT(ByVal tabName As String, Optional where As String = "") As DataTable

        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim sql As String = $"select [ID],[PID],[fx_No],[tz_Na],[tz_Nr],[orderId],[islook] from  [{tabName}] {where}"
        mDb.SQLParameters.Clear()
        Dim ds As New DataSet, dt As New DataTable
        mDb.QueryInterfacePara(sql, ds, "获取规则表")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        Return dt

    End Function


    Function GetAllProj_Calc_QD_XMTList(ByVal tabName As String, Optional where As String = "") As List(Of Proj_Calc_QD_XMT)
        Dim list As New List(Of Proj_Calc_QD_XMT)
        Dim dt As DataTable = GetAllProj_Calc_QD_XMT(tabName, where)
        For Each dr As DataRow In dt.Rows
            list.Add(DataRowToProj_Calc_QD_XMT(dr))
        Next
        Return list

    End Function
    Function DataRowToProj_Calc_QD_XMT(ByVal dr As DataRow)
        Dim kt As New Proj_Calc_QD_XMT
        ' Reading "id" still finds the ID column, because DataRow lookup by name ignores case when
        ' only one column matches.
        kt.ID = dr("id")
        kt.PID = dr("PID")
        kt.fx_No = dr("fx_No")
        kt.tz_Na = dr("tz_Na")
        kt.tz_Nr = dr("tz_Nr")
        kt.orderId = dr("orderId")
        kt.islook = dr("islook")

        Return kt
    End Function

    ''' <summary>
    ''' Follows the same pattern as the other rule queries, selecting the description text column
    ''' Nr.
    ''' </summary>
    Function GetAllProj_Calc_QD_CalcDescription(ByVal tabName As String, Optional where As String = "") As DataTable
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim sql As String = $"select [ID],[PID],[fx_No],[Nr],[orderId] from  [{tabName}] {where}"
        mDb.SQLParameters.Clear()
        Dim ds As New DataSet, dt As New DataTable
        mDb.QueryInterfacePara(sql, ds, "获取规则清单计算规则描述表")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Builds one Proj_Calc_QD_CalcDescription per row of the description query.
    ''' </summary>
    Function GetAllProj_Calc_QD_CalcDescriptionList(ByVal tabName As String, Optional where As String = "") As List(Of Proj_Calc_QD_CalcDescription)
        Dim list As New List(Of Proj_Calc_QD_CalcDescription)
        Dim dt As DataTable = GetAllProj_Calc_QD_CalcDescription(tabName, where)
        For Each dr As DataRow In dt.Rows
            list.Add(DataRowToProj_Calc_QD_CalcDescription(dr))
        Next
        Return list
    End Function
    Function DataRowToProj_Calc_QD_CalcDescription(ByVal dr As DataRow)
        Dim kt As New Proj_Calc_QD_CalcDescription
        kt.ID = dr("id")
        kt.PID = dr("PID")
        kt.fx_No = dr("fx_No")
        kt.Nr = dr("Nr")
        kt.orderId = dr("orderId")
        Return kt
    End Function

#End Region

    ''' <summary>
    ''' Doubles quotes in the name before matching it against INFORMATION_SCHEMA.TABLES. The method
    ''' returns False when the query fails and True when at least one row matches.
    ''' </summary>
    Function IsTableName(ByVal tableName As String) As Boolean
        Dim ds As New DataSet
        Dim str = $"SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '{tableName?.Replace("'", "''")}'"
        mDb.SQLParameters.Clear()
        If Not mDb.QueryInterfacePara(str, ds, "查询数据库表名失败") Then Return False
        Return ds.Tables(0).Rows.Count > 0
    End Function

End Class
