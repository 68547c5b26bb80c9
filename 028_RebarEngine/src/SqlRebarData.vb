Imports SqlDbOperating.SqlPublicModule
' RebarEngine.SqlRebarData: the rebar settings as the project database holds them; absent from the tree, written
' from its callers (028 PubModule, 026's settings pages, 031), with only the members they call. Each settings table
' keeps one row per changed value (ID, name, caption, value, as the pages write them); a value that has no row
' takes the settings file's default.

Partial Public Class SqlRebarData
    ''' <summary>
    ''' The changed values of a settings table, keyed name & "_" & caption (the pages write caption ""), so a page
    ''' looks up its key & "_".
    ''' </summary>
    Private Shared Function GetValueCol(ByVal table As String) As Collection
        Dim col As New Collection
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara("select name,caption,value from " & table, ds, "")
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return col
        For Each row As DataRow In ds.Tables(0).Rows
            Dim key As String = row("name").ToString & "_" & row("caption").ToString
            If Not col.Contains(key) Then col.Add(row("value").ToString, key)
        Next
        Return col
    End Function

    ''' <summary>保护层厚度: the changed cover thicknesses (ins_cpt_item_rebar_bhchd).</summary>
    Public Shared Function GetBHCPLyCol() As Collection
        Return GetValueCol("ins_cpt_item_rebar_bhchd")
    End Function

    ''' <summary>弯钩增加值表一: the changed hook lengths by bar grade (ins_cpt_item_rebar_wghd1; name is the grade).</summary>
    Public Shared Function GetWGCDLyCol1() As Collection
        Return GetValueCol("ins_cpt_item_rebar_wghd1")
    End Function

    ''' <summary>弯钩增加值表二: the changed hook lengths by stirrup angle (ins_cpt_item_rebar_wghd).</summary>
    Public Shared Function GetWGCDLyCol() As Collection
        Return GetValueCol("ins_cpt_item_rebar_wghd")
    End Function

    ''' <summary>
    ''' 梁支座设置: from pub_cpt_GridSetting (className, defaultName, canName), for each member type the member types
    ''' that may support it (supportCol) and those it may be named as (canNameCol), each a comma-separated list.
    ''' </summary>
    Public Shared Sub GirderSupportCol(ByRef supportCol As Collection, ByRef canNameCol As Collection)
        supportCol = New Collection
        canNameCol = New Collection
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara("select className,defaultName,canName from pub_cpt_GridSetting", ds, "")
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            Dim className As String = row("className").ToString
            If supportCol.Contains(className) Then Continue For
            supportCol.Add(row("defaultName").ToString, className)
            canNameCol.Add(row("canName").ToString, className)
        Next
    End Sub

    ''' <summary>构件归类规则: the rows of tbl_category_sort_rules (Id: the category, 名称, Key: its key words).</summary>
    Public Shared Function Load_tbl_category_sort_rules() As DataSet
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara("select * from tbl_category_sort_rules", ds, "")
        Return ds
    End Function

    ''' <summary>Adds a row (next id, name, caption, value and, where the table has one, classify) to a settings table.</summary>
    Private Shared Sub InsertValue(ByVal table As String, ByVal name As String, ByVal caption As String, ByVal value As String, ByVal classify As String)
        Dim id As Integer = SqlDbOperating.DBOperationClass.GetTableNextID(table)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(caption)
        g_db.SqlParameters.Add(value)
        If classify Is Nothing Then
            g_db.ExecSQLPara("insert into " & table & "(id,name,caption,value) values(?,?,?,?)", True, "", CommandType.Text)
        Else
            g_db.SqlParameters.Add(classify)
            g_db.ExecSQLPara("insert into " & table & "(id,name,caption,value,classify) values(?,?,?,?,?)", True, "", CommandType.Text)
        End If
    End Sub

    ''' <summary>基本锚固长度 lab: a bar kind's (name: its Classify) value for a concrete grade (caption).</summary>
    Public Shared Sub insertStelabSql(ByVal name As String, ByVal caption As String, ByVal value As String)
        InsertValue("ins_cpt_item_rebar_lab", name, caption, value, Nothing)
    End Sub

    ''' <summary>抗震基本锚固长度 labE.</summary>
    Public Shared Sub insertStellLabeSql(ByVal name As String, ByVal caption As String, ByVal value As String, ByVal classify As String)
        InsertValue("ins_cpt_item_rebar_labe", name, caption, value, classify)
    End Sub

    ''' <summary>锚固长度 la.</summary>
    Public Shared Sub insertStellLaSql(ByVal name As String, ByVal caption As String, ByVal value As String, ByVal classify As String)
        InsertValue("ins_cpt_item_rebar_la", name, caption, value, classify)
    End Sub

    ''' <summary>抗震锚固长度 laE.</summary>
    Public Shared Sub insertStellLaeSql(ByVal name As String, ByVal caption As String, ByVal value As String, ByVal classify As String)
        InsertValue("ins_cpt_item_rebar_lae", name, caption, value, classify)
    End Sub

    ''' <summary>搭接长度 Ll.</summary>
    Public Shared Sub insertStellSql(ByVal name As String, ByVal caption As String, ByVal value As String, ByVal classify As String)
        InsertValue("ins_cpt_item_rebar_ll", name, caption, value, classify)
    End Sub

    ''' <summary>抗震搭接长度 LlE (ins_cpt_item_rebar_jbmgsz).</summary>
    Public Shared Sub insertStellJbmgszSql(ByVal name As String, ByVal caption As String, ByVal value As String, ByVal classify As String)
        InsertValue("ins_cpt_item_rebar_jbmgsz", name, caption, value, classify)
    End Sub

    ''' <summary>The LlE rows (id, name, caption, value, classify); Nothing when the table can't be read.</summary>
    Public Shared Function Load_ins_cpt_item_rebar_jbmgsz() As DataSet
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select id,name,caption,value,classify from ins_cpt_item_rebar_jbmgsz", ds, "") Then Return Nothing
        Return ds
    End Function
End Class
