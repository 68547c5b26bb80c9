Imports SqlDbOperating.SqlPublicModule
' SqlRebarData, the rebar standard (钢筋比重): the project's rows of ins_cpt_item_rebar_proportion (id, name, value,
' classify), as 068's settings page (ExportInstalFrm) writes them.

Partial Public Class SqlRebarData
    ''' <summary>The rows (id, name, value, classify); Nothing when the table can't be read.</summary>
    Public Shared Function Load_ins_cpt_item_rebar_proportion() As DataSet
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select id,name,value,classify from ins_cpt_item_rebar_proportion", ds, "") Then Return Nothing
        Return ds
    End Function

    ''' <summary>Adds a row under the table's next id and gives that id back.</summary>
    Friend Shared Function InsertProportion(ByVal name As String, ByVal value As String, ByVal classify As String) As Integer
        Dim id As Integer = SqlDbOperating.DBOperationClass.GetTableNextID("ins_cpt_item_rebar_proportion")
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(value)
        g_db.SqlParameters.Add(CInt(classify))
        g_db.ExecSQLPara("insert into ins_cpt_item_rebar_proportion(id,name,value,classify) values(?,?,?,?)", True, "", CommandType.Text)
        Return id
    End Function
End Class
