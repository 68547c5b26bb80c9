Imports SqlDB

''' <summary>
''' The custom rule templates (自定义特征规则) of a component type: the program's default templates, kept in
''' sys_calc_template (sys_calc_template_Az for installation), are copied into the project's pub_calc_template of
''' destDb. Called by CommonLib.ZdytemplateFrm's 恢复默认 with one database as source and target.
''' </summary>
Partial Public Class CPTInduct
    Public Sub New()
    End Sub

    Public Sub New(ByVal db As DbClass)
        srcDb = db
        destDb = db
    End Sub

    ''' <summary>
    ''' Copies the default templates of the component type pid (name, rule, order) under new ids (max(id)+1 onwards).
    ''' Templates without a default table in srcDb copy nothing.
    ''' </summary>
    Public Sub Inductzdy_template_detail(ByVal pid As Integer, ByVal isAz As Boolean)
        Dim suffix As String = If(isAz, "_Az", "")
        Dim ds As DataSet = Nothing
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(pid)
        If Not srcDb.QueryInterfacePara("select name,ruleValue,orderid from sys_calc_template" & suffix & " where pid=? order by orderid", ds, "") Then Return
        Dim maxDs As DataSet = Nothing
        destDb.SqlParameters.Clear()
        If Not destDb.QueryInterfacePara("select max(id) from pub_calc_template" & suffix, maxDs, "获取下一个id出错") Then Return
        Dim id As Integer = If(Convert.IsDBNull(maxDs.Tables(0).Rows(0)(0)), 0, CInt(maxDs.Tables(0).Rows(0)(0)))
        For Each row As DataRow In ds.Tables(0).Rows
            id += 1
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(id)
            destDb.SqlParameters.Add(pid)
            destDb.SqlParameters.Add(row("name").ToString())
            destDb.SqlParameters.Add(row("ruleValue").ToString())
            destDb.SqlParameters.Add(If(Convert.IsDBNull(row("orderid")), id, CInt(row("orderid"))))
            destDb.ExecSQLPara("insert into pub_calc_template" & suffix & " (id,pid,name,ruleValue,orderid) values(?,?,?,?,?)", True, "恢复默认规则出错！")
        Next
    End Sub
End Class
