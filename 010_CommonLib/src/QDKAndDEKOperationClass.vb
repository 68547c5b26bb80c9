''' <summary>
''' Reads the system bill (清单) and quota (定额) libraries for the library trees. A chapter of sys_qdml / sys_deml
''' keeps in pidstr the level key that its items carry in sys_qdk.qd_sx / sys_dek.de_sx.
''' </summary>
Public Class QDKAndDEKOperationClass
    Private g_db As SqlDB.DbClass
    ''' <summary>Table suffix of the library ("_jz" for home decoration, else empty).</summary>
    Private key As String = ""

    Public Sub New(ByVal g_db As SqlDB.DbClass, Optional ByVal key As String = "")
        Me.g_db = g_db
        Me.key = key
    End Sub

    ''' <summary>
    ''' The bills of the chapter whose level key is pidstr (fbId is that chapter's id), in code order, with the
    ''' columns qd_id, qd_no, qd_na and qd_dw. An empty table when the query fails.
    ''' </summary>
    Public Function LoadQdk(ByVal pidstr As String, ByVal fbId As String) As DataTable
        Return Load("select qd_id,qd_no,qd_na,dw as qd_dw from sys_qdk" & key & " where qd_sx=? order by qd_no", pidstr)
    End Function

    ''' <summary>The quotas of a chapter of the quota library: de_id, de_no, de_na and de_dw.</summary>
    Public Function LoadDek(ByVal pidstr As String, ByVal fbId As String) As DataTable
        Return Load("select de_id,de_no,de_na,de_dw from sys_dek" & key & " where de_sx=? order by de_no", pidstr)
    End Function

    Private Function Load(ByVal sql As String, ByVal pidstr As String) As DataTable
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pidstr, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "查询清单定额库出错！") OrElse ds.Tables.Count = 0 Then Return New DataTable()
        Return ds.Tables(0)
    End Function
End Class
