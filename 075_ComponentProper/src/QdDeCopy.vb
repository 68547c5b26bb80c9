' Copies component data from an exported project database into the current project database. Init
' logs in to both databases, and must run before Copy. Copy first merges pub_fb rows by name,
' giving each new name a fresh id and orderid. It stops if that merge fails or if the two
' prj_project modes differ. Otherwise it hands both connections to CPTInduct, with the source as
' srcDb and the destination as destDb, to import the QDDE data.
Imports SqlDB
Imports CadLib
Imports Func

Public Class QdDeCopy
    ''' <summary>
    ''' Source connection: the exported file opened by Init.
    ''' </summary>
    Private g_dbOut As DbClass = New DbClass()
    ''' <summary>
    ''' Destination connection, taken from PubModule.g_db when the object is constructed.
    ''' </summary>
    Private g_dbCur As DbClass = PubModule.g_db
    Dim mstr As String = "<database-password>"
    Const CumQdId As String = "10000"
    Const CumDeId As String = "10000"
    Const CumQdNo As String = "AB001"
    Const CumDeNo As String = "B001"
    Public Sub New()

    End Sub
    Public Sub Init(ByVal outpath As String, ByVal temppath As String)
        g_dbOut.DbLogin(outpath, mstr)
        g_dbCur.DbLogin(temppath, mstr)
    End Sub

    ''' <summary>
    ''' The mode check runs after the pub_fb merge, so new pub_fb names are already inserted even
    ''' when the modes differ and the import is skipped.
    ''' </summary>
    Public Sub Copy()
        If Insertpub_fb() = False Then
            Return
        End If
        If GetProInfoCaleMode() <> GetOutMode() Then
            Return
        End If

        Dim cpt As New Func.CPTInduct
        cpt.srcDb = g_dbOut
        cpt.destDb = g_dbCur
        cpt.InductQDDE(GetProInfoCaleMode())
    End Sub
    ''' <summary>
    ''' Returns False only when a query or insert fails. An empty source table returns True with
    ''' nothing inserted. A source name that already exists in the destination is skipped.
    ''' </summary>
    Private Function Insertpub_fb() As Boolean
        Dim StrText As String
        Dim curTable As DataSet = Nothing
        Dim outTable As DataSet = Nothing
        Dim cpid As Integer
        Dim orderid As Integer
        StrText = "select * from pub_fb "
        g_dbOut.SqlParameters.Clear()

        If g_dbOut.QueryInterfacePara(StrText, outTable, "导出文件出错！") = False Then
            Return False
        End If
        If outTable.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        cpid = 0
        orderid = 0
        For i = 0 To outTable.Tables(0).Rows.Count - 1
            StrText = "select * from pub_fb where name =? "
            g_dbCur.SqlParameters.Clear()
            g_dbCur.SqlParameters.Add(outTable.Tables(0).Rows(i).Item("name"))
            If g_dbCur.QueryInterfacePara(StrText, curTable, "导出文件出错！") = False Then
                Return False
            End If
            If curTable Is Nothing OrElse curTable.Tables(0).Rows.Count = 0 Then
                ' Both values are the destination's current maximum plus one, so a table whose
                ' largest id is 7 gives 8, and an empty table gives 1.
                cpid = GetNextPub_fbid()
                orderid = GetNextPub_fb_orderid()
                StrText = "insert into pub_fb values(?,?,?)"
                g_dbCur.SqlParameters.Clear()
                g_dbCur.SqlParameters.Add(cpid)
                g_dbCur.SqlParameters.Add(outTable.Tables(0).Rows(i).Item("name"))
                g_dbCur.SqlParameters.Add(orderid)
                If g_dbCur.ExecSQLPara(StrText, True, "导入文件出错！") = False Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' Returns 1 both for an empty table and for a failed query.
    ''' </summary>
    Private Function GetNextPub_fb_orderid() As Integer
        Dim ds As DataSet = Nothing
        Dim strSQL As String = "select max(orderid) from pub_fb  "
        g_dbCur.SqlParameters.Clear()
        If g_dbCur.QueryInterfacePara(strSQL, ds, "查询公共构件表出错!") = False Then
            Return 1
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) = True Then Return 1
        Return CType(ds.Tables(0).Rows(0).Item(0), Integer) + 1
    End Function

    Private Function GetNextPub_fbid() As Integer
        Dim ds As DataSet = Nothing
        Dim strSQL As String = "select max(id) from pub_fb  "
        g_dbCur.SqlParameters.Clear()
        If g_dbCur.QueryInterfacePara(strSQL, ds, "查询公共构件表出错!") = False Then
            Return 1
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) = True Then Return 1
        Return CType(ds.Tables(0).Rows(0).Item(0), Integer) + 1
    End Function

    '获得工程的算量模式，0为轴网，1为层高
    Private Function GetProInfoCaleMode() As Integer
        Dim strsql As String
        Dim ds As New DataSet
        strsql = "select mode from prj_project"
        PubModule.g_db.SqlParameters.Clear()
        ' Returns -1 on a failed query or when there is no project row. Copy compares this with
        ' GetOutMode, so two -1 results count as matching.
        If g_dbCur.QueryInterfacePara(strsql, ds, "查询当前工程算量模式出错！") = False Then
            Return -1
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return -1
        Else
            ' Only the first project row is read.
            Return ds.Tables(0).Rows(0).Item(0)
        End If
    End Function
    '获得工程的算量模式，0为轴网，1为层高
    Private Function GetOutMode() As Integer
        Dim strsql As String
        Dim ds As New DataSet
        strsql = "select mode from prj_project"
        g_dbOut.SqlParameters.Clear()
        ' Same as GetProInfoCaleMode, but it reads the exported database.
        If g_dbOut.QueryInterfacePara(strsql, ds, "查询当前工程算量模式出错！") = False Then
            Return -1
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return -1
        Else
            Return ds.Tables(0).Rows(0).Item(0)
        End If
    End Function
End Class
