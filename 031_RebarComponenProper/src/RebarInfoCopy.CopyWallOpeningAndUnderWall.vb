Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Data.SqlClient

Partial Public Class RebarInfoCopy
    Inherits System.Windows.Forms.Form

#Region "拷贝墙开洞、地下室墙"

    Private Sub CopyWallOpening()
        Dim Sql As String = "update tbl_wallhole  set glb=0 where diaphragmwallid='e31b373c-f14f-499a-9ade-b1f8b42260d9'"

        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(Sql, True, "", CommandType.Text)

        Sql = "SELECT * from tbl_wallhole"

        Dim ds As New DataSet
        temp_db.QueryInterfacePara(Sql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then


            Dim clearedWallIds As New List(Of String)
            For Each row As DataRow In ds.Tables(0).Rows

                Dim wallId As String = row.Item("diaphragmwallid").ToString
                If Not clearedWallIds.Contains(wallId) Then
                    ExecSQLWithParameters("DELETE from tbl_wallhole WHERE diaphragmwallid = ?", wallId)
                    clearedWallIds.Add(wallId)
                End If
                Dim wallName As String = row.Item("name").ToString
                Dim belevation As String = row.Item("belevation").ToString
                Dim wallHeight As String = row.Item("height").ToString
                Dim wallLocation As String = row.Item("location").ToString
                Dim QK As String = row.Item("QK").ToString
                Dim GD As String = row.Item("GD").ToString
                Dim DX As String = row.Item("DX").ToString
                Dim locationangle As String = row.Item("locationangle").ToString
                Dim sx As String = row.Item("sx").ToString
                Dim sy As String = row.Item("sy").ToString
                Dim ex As String = row.Item("ex").ToString
                Dim ey As String = row.Item("ey").ToString
                Dim plan As String = row.Item("plan").ToString


                Sql = "INSERT INTO tbl_wallhole(diaphragmwallid,name,belevation,height,location,QK,GD,DX,locationangle,sx,sy,ex,ey,plan) VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(wallId, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(wallName, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(belevation, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(wallHeight, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(wallLocation, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(QK, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(GD, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(DX, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(locationangle, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(sx, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(sy, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(ex, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(ey, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(plan, Nothing, Nothing, Nothing)
                SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(Sql, True, "", CommandType.Text)
            Next
        End If

    End Sub

    ''' <summary>
    ''' 地下室墙基坑信息复制
    ''' </summary>
    Private Sub CopyUnderWall(UnderWallIdList As List(Of String))
        If UnderWallIdList Is Nothing OrElse UnderWallIdList.Count = 0 Then Exit Sub
        For Each id As String In UnderWallIdList

            CopyUnderWall_SPFBJ(id)
            CopyUnderWall_CZFBJ(id)
            CopyUnderWall_LJ(id)
            CopyUnderWall_TrussRebar(id)
            CopyUnderWallHeight(id)
            CopyUnderWall_OtherTrussRebar(id)
            Copytbl_diaphragmwall_report_result(id)
        Next


    End Sub

    Private Sub CopyUnderWall_SPFBJ(UnderWallId As String)

        Dim Sql As String = "DELETE from tbl_Diaphragmwall_specialSPF WHERE diaphragmwallid = ?"
        ExecSQLWithParameters(Sql, UnderWallId)


        '查询之前地下室墙的数据
        Sql = "SELECT * from tbl_Diaphragmwall_specialSPF WHERE diaphragmwallid='" & UnderWallId & "'"
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(Sql, ds, "")
        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows Is Nothing Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            Dim row As DataRow = ds.Tables(0).Rows(i)
            Dim spftype As String = row.Item("spftype").ToString
            Dim spfheight As String = row.Item("spfheight").ToString
            Dim spfwidth As String = row.Item("spfwidth").ToString
            Dim fbjheight As String = row.Item("fbjheight").ToString
            Dim fbjwidth As String = row.Item("fbjwidth").ToString

            '插入新的数据
            Sql = "INSERT INTO tbl_Diaphragmwall_specialSPF (diaphragmwallid,spftype,spfheight,spfwidth,fbjheight,fbjwidth)" &
                        "values(?,?,?,?,?,?)"
            ExecSQLWithParameters(Sql, UnderWallId, spftype, spfheight, spfwidth, fbjheight, fbjwidth)
        Next

    End Sub


    Private Sub CopyUnderWall_CZFBJ(UnderWallId As String)

        Dim Sql As String = "DELETE from tbl_Diaphragmwall_axisOffset WHERE diaphragmwallid = ?"
        ExecSQLWithParameters(Sql, UnderWallId)


        '查询之前地下室墙的数据
        Sql = "SELECT * from tbl_Diaphragmwall_axisOffset WHERE diaphragmwallid='" & UnderWallId & "'"
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(Sql, ds, "")
        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows Is Nothing Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            Dim row As DataRow = ds.Tables(0).Rows(i)
            Dim czfbjtype As String = row.Item("czfbjtype").ToString
            Dim czfbjwidth As String = row.Item("czfbjwidth").ToString
            Dim czfbjheight As String = row.Item("czfbjheight").ToString
            Dim fbjwidth As String = row.Item("fbjwidth").ToString
            Dim istop As String = row.Item("istop").ToString

            '插入新的数据
            Sql = "INSERT INTO tbl_Diaphragmwall_axisOffset (diaphragmwallid,czfbjtype,czfbjwidth,czfbjheight,fbjwidth,istop)" &
                        "values(?,?,?,?,?,?)"
            ExecSQLWithParameters(Sql, UnderWallId, czfbjtype, czfbjwidth, czfbjheight, fbjwidth, istop)
        Next

    End Sub

    Private Sub CopyUnderWall_LJ(UnderWallId As String)

        Dim Sql As String = "DELETE from tbl_Diaphragmwall_Tunnel WHERE diaphragmwallid = ?"
        ExecSQLWithParameters(Sql, UnderWallId)


        '查询之前地下室墙的数据
        Sql = "SELECT * from tbl_Diaphragmwall_Tunnel WHERE diaphragmwallid='" & UnderWallId & "'"
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(Sql, ds, "")
        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows Is Nothing Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            Dim row As DataRow = ds.Tables(0).Rows(i)
            Dim lmsname As String = row.Item("lmsname").ToString
            Dim lmswidth As String = row.Item("lmswidth").ToString
            Dim fbjwidth As String = row.Item("fbjwidth").ToString
            Dim lmsheight As String = row.Item("lmsheight").ToString

            '插入新的数据
            Sql = "INSERT INTO tbl_Diaphragmwall_Tunnel (diaphragmwallid,lmsname,lmswidth,fbjwidth,lmsheight)" &
                        "values(?,?,?,?,?)"
            ExecSQLWithParameters(Sql, UnderWallId, lmsname, lmswidth, fbjwidth, lmsheight)
        Next

    End Sub

    Private Sub CopyUnderWall_TrussRebar(UnderWallId As String)

        Dim Sql As String = "DELETE from tbl_Diaphragmwall_TrussRebar WHERE diaphragmwallid = ?"
        ExecSQLWithParameters(Sql, UnderWallId)


        '查询之前地下室墙的数据
        Sql = "SELECT * from tbl_Diaphragmwall_TrussRebar WHERE diaphragmwallid='" & UnderWallId & "'"
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(Sql, ds, "")
        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows Is Nothing Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            Dim row As DataRow = ds.Tables(0).Rows(i)
            Dim trusstype As String = row.Item("trusstype").ToString
            Dim layertype As String = row.Item("layertype").ToString
            Dim rebartype As String = row.Item("rebartype").ToString
            Dim diameter As String = row.Item("diameter").ToString
            Dim nwidth As String = row.Item("nwidth").ToString
            Dim sspacing As String = row.Item("sspacing").ToString
            Dim fspacing As String = row.Item("fspacing").ToString
            Dim tspacing As String = row.Item("tspacing").ToString
            Dim alapny As String = row.Item("alapny").ToString

            '插入新的数据
            Sql = "INSERT INTO tbl_Diaphragmwall_TrussRebar (diaphragmwallid,trusstype,layertype,rebartype,diameter,nwidth,sspacing,fspacing,tspacing,alapny)" &
                        "values(?,?,?,?,?,?,?,?,?,?)"
            ExecSQLWithParameters(Sql, UnderWallId, trusstype, layertype, rebartype, diameter, nwidth,
                                  sspacing, fspacing, tspacing, alapny)
        Next

    End Sub

    Private Sub CopyUnderWallHeight(UnderWallId As String)

        Dim Sql As String = "DELETE from tbl_Diaphragmwall_Depth WHERE diaphragmwallid = ?"
        ExecSQLWithParameters(Sql, UnderWallId)

        '查询之前地下室墙的数据
        Sql = "SELECT * from tbl_Diaphragmwall_Depth WHERE diaphragmwallid='" & UnderWallId & "'"
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(Sql, ds, "")
        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows Is Nothing Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            Dim row As DataRow = ds.Tables(0).Rows(i)
            Dim belevation As String = row.Item("belevation").ToString
            Dim beheight As String = row.Item("beheight").ToString


            '插入新的数据
            Sql = "INSERT INTO tbl_Diaphragmwall_Depth (diaphragmwallid,belevation,beheight)" &
                        "values(?,?,?)"
            ExecSQLWithParameters(Sql, UnderWallId, belevation, beheight)
        Next

    End Sub

    Private Sub CopyUnderWall_OtherTrussRebar(UnderWallId As String)

        Dim Sql As String = "DELETE from tbl_Diaphragmwall_othertrussrebar WHERE diaphragmwallid = ?"
        ExecSQLWithParameters(Sql, UnderWallId)


        '查询之前地下室墙的数据
        Sql = "SELECT * from tbl_Diaphragmwall_othertrussrebar WHERE diaphragmwallid='" & UnderWallId & "'"
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(Sql, ds, "")
        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows Is Nothing Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            Dim row As DataRow = ds.Tables(0).Rows(i)
            Dim layertype As String = row.Item("layertype").ToString
            Dim rebarposition As String = row.Item("rebarposition").ToString
            Dim rebartype As String = row.Item("rebartype").ToString
            Dim diameter As String = row.Item("diameter").ToString

            '插入新的数据
            Sql = "INSERT INTO tbl_Diaphragmwall_othertrussrebar (diaphragmwallid,layertype,rebarposition,rebartype,diameter)" &
                        "values(?,?,?,?,?)"

            ExecSQLWithParameters(Sql, UnderWallId, layertype, rebarposition, rebartype, diameter)
        Next

    End Sub

    ''' <summary>
    ''' 配筋范围
    ''' </summary>
    Private Sub Copytbl_diaphragmwall_report_result(UnderWallId As String)

        Dim Sql As String = "DELETE from tbl_diaphragmwall_report_result WHERE diaphragmwallid = ?"
        ExecSQLWithParameters(Sql, UnderWallId)


        '查询之前地下室墙的数据
        Sql = "SELECT * from tbl_diaphragmwall_report_result WHERE diaphragmwallid='" & UnderWallId & "'"
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(Sql, ds, "")
        Dim id As String = CStr(SqlDbOperating.DBOperationClass.GetTableNextID("tbl_diaphragmwall_report_result"))

        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows Is Nothing Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            Dim row As DataRow = ds.Tables(0).Rows(i)
            Dim layertype As String = row.Item("layertype").ToString
            Dim rebartype As String = row.Item("rebarType").ToString
            Dim maintype As String = row.Item("maintype").ToString
            Dim diameter As String = row.Item("diameter").ToString
            Dim linespacingmax As String = row.Item("linespacingmax").ToString
            Dim linespacingmin As String = row.Item("linespacingmin").ToString
            Dim clearspacing As String = row.Item("clearspacing").ToString
            Dim reinfsum As String = row.Item("reinfsum").ToString

            '插入新的数据
            Sql = "INSERT INTO tbl_diaphragmwall_report_result (Id,diaphragmwallid,layertype,rebarType,maintype,diameter,linespacingmax,linespacingmin,clearspacing,reinfsum)" &
                        " values(?,?,?,?,?,?,?,?,?,?)"
            ExecSQLWithParameters(Sql, id, UnderWallId, layertype, rebartype, maintype, diameter, linespacingmax, linespacingmin, clearspacing, reinfsum)
            id = CStr(CDbl(id) + 1)
        Next

    End Sub

    Private Sub ExecSQLWithParameters(Sql As String, ParamArray values() As String)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        For Each value As String In values
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
        Next
        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(Sql, True, "", CommandType.Text)
    End Sub
#End Region

End Class
