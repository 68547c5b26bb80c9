''' <summary>
''' NextVal reads cpt_fid from the first row of prj_project, adds one, writes the result back
''' through a parameter and returns it. It returns -1 if the query or the update fails, and dbData
''' must be set first.
''' </summary>
Public Class ProjFidClass
    Public dbData As SqlDB.DbClass
    Public Function NextVal() As Integer
        Dim db As DataSet = Nothing
        dbData.SqlParameters.Clear()
        If dbData.QueryInterfacePara("select cpt_fid from prj_project", db, "查询构件ID出错") = False Then
            Return -1
        End If

        Dim Id As Integer = CInt(db.Tables(0).Rows(0).Item(0)) + 1
        dbData.SqlParameters.Add(Id, Nothing, Nothing, Nothing)
        If Not dbData.ExecSQLPara("update prj_project set cpt_fid=?", True, "更新构件ID出错", CommandType.Text) Then
            Return -1
        End If
        Return Id
    End Function


End Class
