''' <summary>
''' Stores five project settings (paper type, paper id, view x/y and scale) as name/value rows in a
''' prj_project_param table and copies them to and from the shared Prjparam object through
''' g_Projectdb. InitParam creates the table if it is missing, then reads each row into the matching
''' Prjparam field. SaveParam deletes every row and writes the current values back with fixed ids 1
''' to 5. Parameters are cleared before each statement because g_Projectdb keeps one shared
''' SqlParameters list.
''' </summary>
Public Class PrjParamClass
    Public Sub InitParam()
        Dim t_ds As DataSet = Nothing
        Dim t_sql As String
        Dim t_type As String = ""

        t_sql = "select table_name from information_schema.tables where table_name='prj_project_param'"
        g_Projectdb.SqlParameters.Clear()

        ' If the query fails, the method returns early and Prjparam keeps the values it already
        ' had.
        If g_Projectdb.QueryInterfacePara(t_sql, t_ds, "验证表是否存在出错！") = False Then
            Exit Sub
        End If

        If t_ds.Tables(0).Rows.Count = 0 Then
            ' The result of the create is not checked, and the select below runs either way.
            t_sql = "create table prj_project_param (id int not null ,name nvarchar(100) ,value nvarchar(100))"
            g_Projectdb.SqlParameters.Clear()

            g_Projectdb.ExecSQLPara(t_sql, True, "创建表出错！", CommandType.Text)
        End If

        ' Rows come back in id order, so if a name appears more than once, the later row's value
        ' overwrites the earlier one.
        t_sql = "select value ,name from prj_project_param order by id"
        g_Projectdb.SqlParameters.Clear()

        If g_Projectdb.QueryInterfacePara(t_sql, t_ds, "查询工程参数信息出错！") = False Then
            Exit Sub
        End If

        If t_ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        For i As Integer = 0 To t_ds.Tables(0).Rows.Count - 1
            t_type = CType(t_ds.Tables(0).Rows(i).Item("name"), String)

            ' Names outside these five cases are ignored, and a value string that cannot be
            ' converted makes CType raise an exception.
            Select Case t_type
                Case "papertype"
                    Prjparam.papertype = CType(t_ds.Tables(0).Rows(i).Item("value"), Integer)
                Case "paperid"
                    Prjparam.paperid = CType(t_ds.Tables(0).Rows(i).Item("value"), Integer)
                Case "curViewx"
                    Prjparam.curViewx = CType(t_ds.Tables(0).Rows(i).Item("value"), Integer)
                Case "curViewy"
                    Prjparam.curViewy = CType(t_ds.Tables(0).Rows(i).Item("value"), Integer)
                Case "scale"
                    Prjparam.scale = CType(t_ds.Tables(0).Rows(i).Item("value"), Double)
            End Select

        Next
    End Sub

    Public Sub SaveParam()
        Dim t_sql As String

        'delete all data
        t_sql = "delete from prj_project_param"
        g_Projectdb.SqlParameters.Clear()

        ' If the delete fails, nothing is inserted and the old rows stay as they were.
        If g_Projectdb.ExecSQLPara(t_sql, True, "", CommandType.Text) = False Then
            Exit Sub
        End If

        'insert new data
        t_sql = " insert into prj_project_param values (?,?,?)"
        'papertype
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(1)
        g_Projectdb.SqlParameters.Add("papertype")
        g_Projectdb.SqlParameters.Add(Prjparam.papertype)
        g_Projectdb.ExecSQLPara(t_sql, True, "", CommandType.Text)
        'paperid
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(2)
        g_Projectdb.SqlParameters.Add("paperid")
        g_Projectdb.SqlParameters.Add(Prjparam.paperid)
        g_Projectdb.ExecSQLPara(t_sql, True, "", CommandType.Text)
        'curViewx
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(3)
        g_Projectdb.SqlParameters.Add("curViewx")
        g_Projectdb.SqlParameters.Add(Prjparam.curViewx)
        g_Projectdb.ExecSQLPara(t_sql, True, "", CommandType.Text)
        'curViewy
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(4)
        g_Projectdb.SqlParameters.Add("curViewy")
        g_Projectdb.SqlParameters.Add(Prjparam.curViewy)
        g_Projectdb.ExecSQLPara(t_sql, True, "", CommandType.Text)
        'scale
        g_Projectdb.SqlParameters.Clear()
        ' The scale Double is stored in the nvarchar value column, and InitParam converts it back
        ' with CType.
        g_Projectdb.SqlParameters.Add(5)
        g_Projectdb.SqlParameters.Add("scale")
        g_Projectdb.SqlParameters.Add(Prjparam.scale)
        g_Projectdb.ExecSQLPara(t_sql, True, "", CommandType.Text)
    End Sub
End Class
