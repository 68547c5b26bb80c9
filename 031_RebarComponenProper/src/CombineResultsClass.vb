' Copies rebar connection components from another database, picked through an .ini connection
' file, into the current database g_db. init reads the source's sys_rebar_connect rows. It also
' loads the source's sys_rebar_graphy rows grouped by graphic id and its sys_rebar_graphy_name
' rows keyed by that id. It then rewrites each connection row into g_db, and CopyRebarBitmap
' remaps its graphic reference by copying the graphic under a fresh id. The shared map
' rebar_graphyIdDic lets each source graphic be copied at most once per import.
Imports SqlDB
Imports SqlDbOperating
Imports Autodesk.Revit.DB
Imports RebarChange
Imports System.Windows.Forms
Public Class CombineResultsClass
    ''' <summary>
    ''' Returns early when the dialog is cancelled or the source has no connection rows, and shows
    ''' the completion message only after every row is written.
    ''' </summary>
    Sub init()
        Dim odlg As New OpenFileDialog
        odlg.Filter = "连接文件(*.ini)|*.ini"
        If odlg.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        ' temp_db is the source database read below, while every delete and insert goes to g_db.
        Dim temp_db = New SqlDB.DbClass()
        temp_db.DbLogin(odlg.FileName)

        Dim sql As String = "SELECT * FROM sys_rebar_connect;"
        Dim tempSource_db_Ds As New DataSet
        temp_db.QueryInterfacePara(sql, tempSource_db_Ds, Nothing)
        If tempSource_db_Ds Is Nothing OrElse tempSource_db_Ds.Tables.Count = 0 OrElse tempSource_db_Ds.Tables(0).Rows.Count = 0 Then
            MsgBox("当前文件无配筋组件", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

        Dim sys_rebar_graphyDic = Load_sys_rebar_graphy(temp_db)
        Dim sys_rebar_graphy_nameDic = Load_sys_rebar_graphy_name(temp_db)


        Dim rebar_graphyIdDic As New Dictionary(Of String, String)
        Dim sysConnectIDList As New List(Of String)
        For Each dr As DataRow In tempSource_db_Ds.Tables(0).Rows
            Dim tempID = dr("sys_rebar_connect_id").ToString
            ' The delete runs only on the first occurrence of a connection id. Several source rows
            ' that share one id therefore replace the target's rows with that id, and all of them
            ' get inserted.
            If sysConnectIDList.Contains(tempID) = False Then
                Dim tempSql2 As String = "DELETE FROM sys_rebar_connect WHERE sys_rebar_connect_id=" & WARP_CHARACTER & tempID.Replace("'", "''") & WARP_CHARACTER
                g_db.ExecSQLPara(tempSql2, True)
                sysConnectIDList.Add(tempID)
            End If
            ' Values follow the source table's column order, each wrapped in WARP_CHARACTER with
            ' single quotes doubled and joined by SPLIT_CHARACTER; the trailing separator is
            ' trimmed before the closing parenthesis.
            Dim addSql As String = "insert into sys_rebar_connect("
            For i As Integer = 0 To dr.ItemArray.Length - 1
                If dr.Table.Columns(i).ColumnName.ToLower = "rebar_graphyid" Then
                    Dim newDr As DataRow = Nothing
                    Dim realValue As String = VALUE_NEED_ADD
                    Dim tempValue As String = dr(i).ToString
                    '名称重复的话，也要继续拷贝库图属性
                    If rebar_graphyIdDic.ContainsKey(tempValue) Then
                        realValue = rebar_graphyIdDic.Item(tempValue)
                    Else
                        '复制修改后的图块
                        '注意找一下是否有原图块
                        sys_rebar_graphy_nameDic.TryGetValue(tempValue, newDr)
                        ' With no name row for the id, newDr stays Nothing and VALUE_NEED_ADD is
                        ' written in place of the reference.
                        realValue = CopyRebarBitmap(newDr, sys_rebar_graphyDic, rebar_graphyIdDic)
                    End If
                    addSql += WARP_CHARACTER & realValue & WARP_CHARACTER & SPLIT_CHARACTER
                Else
                    addSql += WARP_CHARACTER & dr(i).ToString.Replace("'", "''") & WARP_CHARACTER & SPLIT_CHARACTER
                End If
            Next
            addSql = addSql.TrimEnd(SPLIT_CHARACTER) + ")"
            g_db.ExecSQLPara(addSql, True)
        Next
        MsgBox("导入完成", MsgBoxStyle.OkOnly, "提示")
    End Sub

    ''' <summary>
    ''' One graphic owns several rows, so they are grouped per rebar_graphy_id; a missing result
    ''' gives an empty dictionary.
    ''' </summary>
    Private Function Load_sys_rebar_graphy(temp_db As DbClass) As Dictionary(Of String, List(Of DataRow))
        Dim sql As String = "SELECT * FROM sys_rebar_graphy"
        Dim result As DataSet = Nothing
        temp_db.QueryInterfacePara(sql, result, Nothing)
        Dim sys_rebar_graphyDic As New Dictionary(Of String, List(Of DataRow))
        If result IsNot Nothing AndAlso result.Tables.Count > 0 Then
            For Each dr As DataRow In result.Tables(0).Rows
                Dim key = dr("rebar_graphy_id").ToString
                If sys_rebar_graphyDic.ContainsKey(key) = False Then
                    sys_rebar_graphyDic.Add(key, New List(Of DataRow))
                End If

                sys_rebar_graphyDic(key).Add(dr)
            Next
        End If
        Return sys_rebar_graphyDic
    End Function

    ''' <summary>
    ''' Holds one row per rebar_graphy_id; a repeated id makes Dictionary.Add throw.
    ''' </summary>
    Private Function Load_sys_rebar_graphy_name(temp_db As DbClass) As Dictionary(Of String, DataRow)
        Dim sql As String = "SELECT * FROM sys_rebar_graphy_name"
        Dim result As DataSet = Nothing
        temp_db.QueryInterfacePara(sql, result, Nothing)
        Dim sys_rebar_graphy_nameDic As New Dictionary(Of String, DataRow)
        If result IsNot Nothing AndAlso result.Tables.Count > 0 AndAlso result.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In result.Tables(0).Rows
                Dim key = dr("rebar_graphy_id").ToString
                sys_rebar_graphy_nameDic.Add(key, dr)
            Next
        End If
        Return sys_rebar_graphy_nameDic
    End Function

    ''' <summary>
    ''' Copies one graphic into g_db under a new id and returns it, recording old to new in
    ''' rebar_graphyIdDic for reuse by init.
    ''' </summary>
    Private Function CopyRebarBitmap(nameDr As DataRow, sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)), ByRef rebar_graphyIdDic As Dictionary(Of String, String)) As String
        If nameDr Is Nothing Then
            Return VALUE_NEED_ADD
        End If
        '插入新记录到表1
        Dim newID As Integer = DBOperationClass.GetMinTableNextID("sys_rebar_graphy_name")
        Dim oldID As String = nameDr("rebar_graphy_id")
        '数据新增图块ID方便连接组件的图块ID修改
        If rebar_graphyIdDic.ContainsKey(oldID) = False Then
            rebar_graphyIdDic.Add(oldID, newID)
        End If

        Dim tempAddSql As String = "insert into sys_rebar_graphy_name("
        For i As Integer = 0 To nameDr.ItemArray.Length - 1
            If nameDr.Table.Columns(i).ColumnName.ToLower = "rebar_graphy_id" Then
                tempAddSql += WARP_CHARACTER & newID & WARP_CHARACTER & SPLIT_CHARACTER
            Else
                tempAddSql += WARP_CHARACTER & nameDr(i).ToString.Replace("'", "''") & WARP_CHARACTER & SPLIT_CHARACTER
            End If
        Next
        tempAddSql = tempAddSql.TrimEnd(SPLIT_CHARACTER) + ")"
        g_db.ExecSQLPara(tempAddSql, True)

        '保存sys_rebar_graphy相关数据
        If sys_rebar_graphyDic.ContainsKey(oldID) Then
            Dim tempList As List(Of DataRow) = sys_rebar_graphyDic.Item(oldID)
            For Each dr As DataRow In tempList
                tempAddSql = "insert into sys_rebar_graphy("
                For j As Integer = 0 To dr.ItemArray.Length - 1
                    If dr.Table.Columns(j).ColumnName.ToLower = "rebar_graphy_id" Then
                        tempAddSql += WARP_CHARACTER & newID & WARP_CHARACTER & SPLIT_CHARACTER
                    Else
                        tempAddSql += WARP_CHARACTER & dr(j).ToString.Replace("'", "''") & WARP_CHARACTER & SPLIT_CHARACTER
                    End If
                Next
                tempAddSql = tempAddSql.TrimEnd(SPLIT_CHARACTER) + ")"
                g_db.ExecSQLPara(tempAddSql, True)
            Next
        End If

        Return newID
    End Function

End Class
