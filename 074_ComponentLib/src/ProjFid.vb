' Allocates the next component ID. It reads the counter stored in prj_project, adds one, writes
' the new value back and returns it, or returns -1 when the query or the update fails.
Imports SqlDB
Imports System.Data
Public Class ProjFid

    Public Shared Function NextVal() As Integer
        Dim pds As DataSet
        pds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select cpt_fid from prj_project", pds, "查询构件ID出错") Then Return -1
        Dim fid As Integer
        ' Only the first row is read, so a stored 41 becomes 42.
        fid = CInt(pds.Tables(0).Rows(0)(0)) + 1
        g_db.SqlParameters.Add(fid)
        If g_db.ExecSQLPara("update prj_project set cpt_fid=?", True, "更新构件ID出错", CommandType.Text) Then
            Return fid
        End If
        Return -1
    End Function
End Class
