' DBOperationClass.GetCptClassName, which 069 CADIntoLibIxreVik calls (through SqlDbOperating.DBOperationClass, which
' inherits this class) and the tree lacks; written from its callers: the kind of component (the cpttype of
' pub_cpt_type: 梁, 柱, 基础 ...) of a 构件类型 (a pub_cpt_class typename), as the sibling queries join the tables.
Partial Public Class DBOperationClass
    ''' <summary>The component kind of the class named typeName, or "" when the query fails or nothing matches.</summary>
    Public Shared Function GetCptClassName(ByVal typeName As String) As String
        Dim rs As DataSet = Nothing
        Dim sql As String = "select c.cpttype from pub_cpt_class a ,pub_cpt_type c where a.typename=? and a.pid=c.id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(typeName)
        If Not g_db.QueryInterfacePara(sql, rs, "查询构件类型出错！") Then
            Return ""
        End If
        If rs.Tables(0).Rows.Count = 0 Then
            rs.Dispose()
            Return ""
        End If
        Dim cptType As String = CStr(rs.Tables(0).Rows(0)(0))
        rs.Dispose()
        Return cptType
    End Function
End Class
