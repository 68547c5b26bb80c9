' Reads quantity-calculation output from the project database through g_db and turns it into VB
' Collections of DataResluts rows for reports: bill (清单) and quota (定额) items, their measure (措施)
' counterparts, manual quantities, merged union quantities, user-defined results and furniture or
' rail groups chosen by an is_cs flag. The bill/quota entry points first load the library tables
' into qdkcol and dekcol, then bind the project's item-detail rows into the item collections, then
' walk result rows and attach each to the item its pid names, so these loaders must run in that
' order. Auto-mode entry points record matched number prefixes and names in m_dicMatchedQdNo and
' then append zero-quantity placeholder rows for template items that were left unmatched. The mode
' field chooses which result table the readers query, and ClearCol empties most shared collections
' when an entry point finishes.
Imports SqlDbOperating.SqlPublicModule
Imports RevitLib.Module1

''' <summary>
''' An instance holds the library and item collections between the loader calls of one entry point.
''' m_dicMatchedQdNo and the collections ClearCol does not touch keep their contents into later
''' calls on the same instance, so results from one run can affect the matching of the next.
''' </summary>
Public Class GetDataClass
    ''' <summary>
    ''' Chooses the result table the readers query: Some, Room and Stage have their own tables, and
    ''' Case Else covers Qdde, which is the default here. This is separate from the Integer mode
    ''' parameter of the entry points, which only picks between the summary branch (0) and the other
    ''' branch.
    ''' </summary>
    Public mode As CalculationMode = CalculationMode.Qdde
    ''' <summary>
    ''' Maps cptclass joined to countitem onto the CptType row read from Prj_TQD_CPTType. For
    ''' example class "Beam" with countitem "Form" is stored under "BeamForm". DeGetResult and
    ''' GetzdyResult use the presence of a key to decide whether a row goes through the
    ''' concrete-strength path.
    ''' </summary>
    Private countitemcol As New Dictionary(Of String, CptType)
    Private floorValueCol As New Collection '层数取值

    ''' <summary>
    ''' Bill library rows keyed by qd_no, filled by GetPub_qdk. Every bill item loader, the manual
    ''' and union readers' 措施 branches and the unmatched-item builders look numbers up here, so it
    ''' must be loaded before any of them and is cleared by ClearCol.
    ''' </summary>
    Private qdkcol As New Collection
    ''' <summary>
    ''' Quota library rows keyed by the parent bill number and the quota number joined with a comma,
    ''' e.g. "010101001,A1-1". Filled by Getpub_dek and read by the quota item loaders and the
    ''' manual-quantity readers, which build keys in the same format.
    ''' </summary>
    Private dekcol As New Collection
    ''' <summary>
    ''' Non-measure bill items bound from the project's item detail table, keyed by item id.
    ''' GetResult attaches result rows to them by pid, GetDEItem and GetUnmatchedDEItem find a
    ''' quota's parent bill here, and GetUnmatchedQdItem numbers new items after its largest id.
    ''' </summary>
    Private qdkItemcol As New Collection
    ''' <summary>
    ''' Quota items keyed by item id, filled by GetDEItem in the summary branch or by DeGetDeItem in
    ''' the other branch; GetUnmatchedDEItem continues numbering after the largest id held here.
    ''' </summary>
    Private dekItemcol As New Collection
    ''' <summary>
    ''' Measure bill items (is_cs = 1) keyed by item id. GetCSDEItem and GetUnmatchedCSDEItem find a
    ''' measure quota's parent here. ClearCol does not clear it; GetCSQdItem clears it at the start
    ''' of each load instead.
    ''' </summary>
    Private CsqdkItemcol As New Collection
    ''' <summary>
    ''' Measure quota items keyed by item id, filled by GetCSDEItem. GetUnmatchedCSDEItem takes its
    ''' largest id as the starting point for placeholder ids. Like CsqdkItemcol it is cleared only
    ''' by its own loader.
    ''' </summary>
    Private CSdekItemcol As New Collection
    ''' <summary>
    ''' Items whose detail property is 措施, filled by DeGetCsItem for the non-summary branch and read
    ''' by DeGetResult to route rows into the measure quota output.
    ''' </summary>
    Private CsItemcol As New Collection
    ''' <summary>
    ''' Maps "parent item id,fid" to the 增加层数 fragment found in a result remark, e.g. "40,7" to
    ''' "增加层数：2层". Result readers append it to remarks of rows that do not carry the marker
    ''' themselves, so a bill row shows the added floors recorded on its quota's result.
    ''' </summary>
    Private addfloorcol As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps "item id,fid" to a marker-free remark taken from the same bill or quota group. Measure
    ''' result rows whose own remark carries 增加层数 get this text put in front of it.
    ''' </summary>
    Private colRemark As New Dictionary(Of String, String)
    ''' <summary>
    ''' Records bill or quota numbers with their last three characters removed and joined to a name,
    ''' for items already bound in auto mode. IsContainQdNo checks template rows against it so those
    ''' rows do not get placeholders. Nothing in this class clears it.
    ''' </summary>
    Private m_dicMatchedQdNo As New Dictionary(Of String, String)
    ''' <summary>
    ''' Rebuilds countitemcol and floorValueCol. countitemcol gets one CptType per distinct (type,
    ''' class, countitem) row, keyed by class followed by countitem; because Dictionary.Add throws
    ''' on a repeated key, two types sharing one class and countitem pair would stop the load.
    ''' </summary>
    Private Sub SetShCol()
        countitemcol.Clear()
        floorValueCol.Clear()
        Dim sonds As DataSet = Nothing
        Dim sql As String = "select  distinct type,class,countitem from Prj_TQD_CPTType "
        g_db.SqlParameters.Clear()
        ' When the first query fails or returns no DataSet the method returns with both
        ' collections empty, since they were cleared above; the floor-value table is then not read
        ' either.
        If Not g_db.QueryInterfacePara(sql, sonds, "查询计算结果表的清单号不成功！") Then Exit Sub
        If sonds Is Nothing Then Exit Sub
        For m As Integer = 0 To sonds.Tables(0).Rows.Count - 1
            Dim it As New CptType
            it.countitem = sonds.Tables(0).Rows(m).Item("countitem")
            it.cptclass = sonds.Tables(0).Rows(m).Item("class")
            it.type = sonds.Tables(0).Rows(m).Item("type")
            ' Key example: class "Beam" and countitem "Form" give "BeamForm". The key has no
            ' separator, so the same text split differently between the two columns maps to the
            ' same entry.
            countitemcol.Add(sonds.Tables(0).Rows(m).Item("class") & sonds.Tables(0).Rows(m).Item("countitem"), it)
        Next
        ' Rows come sorted by type and then layerfrom, so each type's nested Collection below
        ' holds its floor ranges in ascending order of their starting floor.
        sql = "select * from prj_cpt_TQD order by type,layerfrom"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, sonds, "查询计算结果表的清单号不成功！") Then Exit Sub
        If sonds Is Nothing Then Exit Sub
        For m As Integer = 0 To sonds.Tables(0).Rows.Count - 1
            Dim fv As New FloorValue
            fv.type = sonds.Tables(0).Rows(m).Item("type")
            fv.layerfrom = sonds.Tables(0).Rows(m).Item("layerfrom")
            fv.layerto = sonds.Tables(0).Rows(m).Item("layerto")
            fv.value = sonds.Tables(0).Rows(m).Item("value")
            ' Collection keys are compared as text without regard to case. The first row of a type
            ' creates its nested Collection of FloorValue items; later rows of that type append to
            ' it.
            If floorValueCol.Contains(sonds.Tables(0).Rows(m).Item("type")) Then
                CType(floorValueCol.Item(sonds.Tables(0).Rows(m).Item("type")), Collection).Add(fv)
            Else
                Dim tmp As New Collection
                tmp.Add(fv)
                floorValueCol.Add(tmp, sonds.Tables(0).Rows(m).Item("type"))
            End If

        Next
        If Not sonds Is Nothing Then
            sonds.Dispose()
            sonds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills colDJ with quota unit prices (DJ) keyed by item number (XMBH) from a fixed quota
    ''' library file under SysPath; nothing is added when the file is missing. CDEK_jz is read
    ''' before CDEK_zs, and because GetDJ skips numbers already present, a number found in both
    ''' tables keeps its CDEK_jz price.
    ''' </summary>
    Public Sub GetQDDEDJ(ByRef colDJ As Collection)
        Dim sqlitePath As String = SysPath & "Data\定额库\江西省建筑和装饰工程预算定额(2017).dek"
        If System.IO.File.Exists(sqlitePath) Then
            Call GetDJ(sqlitePath, "CDEK_jz", colDJ)
            Call GetDJ(sqlitePath, "CDEK_zs", colDJ)
        End If
    End Sub
    ''' <summary>
    ''' Loads one table of the SQLite quota library into colDJ. Before opening the file it checks
    ''' the project's dekname, and returns without loading when that name is missing or does not
    ''' contain 江西, so other projects get no prices from this file.
    ''' </summary>
    Private Sub GetDJ(ByVal sqlitePath As String, ByVal tableName As String, ByRef colDJ As Collection)
        Dim sql As String = "select dekname from prj_project"
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' If the dekname query fails or returns no table the check is passed over and loading goes
        ' ahead; only a successfully read name without the expected text stops it.
        If g_db.QueryInterfacePara(sql, rdset, "") Then
            If rdset IsNot Nothing AndAlso rdset.Tables.Count > 0 Then
                If rdset.Tables(0).Rows(0).Item("dekname") Is Nothing OrElse Not rdset.Tables(0).Rows(0).Item("dekname").ToString.Contains("江西") Then
                    Exit Sub
                End If
            End If
        End If
        ' The connection string is built from the file path; the connection is opened here and
        ' closed only after the table has been read into dt.
        Dim Strcon As String = "Data Source=" & sqlitePath & ";Password=YOUR_DEK_PASSWORD"
        Dim con As SQLite.SQLiteConnection = New SQLite.SQLiteConnection(Strcon)
        con.Open()

        Dim strsql As String = ""
        ' The whole table is read through a SQLiteDataAdapter into one DataTable; from each row
        ' XMBH becomes the key and DJ the stored value.
        strsql = "select *from " & tableName
        Dim dt As DataTable = New DataTable
        Dim adpter As SQLite.SQLiteDataAdapter = New SQLite.SQLiteDataAdapter(strsql, con)
        adpter.Fill(dt)
        If dt.Rows.Count > 0 Then
            For Each row As DataRow In dt.Rows
                ' Blank item numbers are skipped, and a number already in colDJ keeps its first
                ' price, because Collection.Add throws on a duplicate key.
                If String.IsNullOrWhiteSpace(row.Item("XMBH")) Then
                    Continue For
                End If
                If colDJ.Contains(row.Item("XMBH").ToString()) Then
                    Continue For

                End If
                colDJ.Add(row.Item("DJ"), row.Item("XMBH").ToString())

            Next
        End If
        con.Close()
    End Sub
    ''' <summary>
    ''' Main entry for project results. Its Integer mode parameter hides the mode field: 0 takes the
    ''' summary path that fills the bill, quota, measure, manual and union collections; any other
    ''' value fills only quota and measure-quota results through the De* readers. The mode field
    ''' still picks the result table inside the readers. Output collections must be supplied by the
    ''' caller because rows are added to them.
    ''' </summary>
    Sub GetDataResluts(ByVal mode As Integer, ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByRef qdkResultcol As Collection, ByRef DekResultCol As Collection, ByRef csqdResultcol As Collection, ByRef csdeResultcol As Collection,
           ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, ByRef sgCsqdResultcol As Collection, ByRef sgCsdeResultcol As Collection, ByRef unionQdkResultcol As Collection, ByRef unionDekResultCol As Collection, ByRef unionCsqdResultcol As Collection, ByRef unionCsdeResultcol As Collection)
        ' Extra formula parts from ins_compute_result2, keyed "fid-detailid"; every reader below
        ' merges a matching entry into its row's formula and result.
        Dim dicResult2 As Dictionary(Of String, ins_compute_result2) = New Dictionary(Of String, ins_compute_result2)()
        GetResult2(True, False, dicResult2)
        Call SetShCol()
        ' Both remark maps are built before any result row is read, since the readers consult them
        ' for every row they attach.
        Call GetAddFloor(False, addfloorcol)
        Call GetAddFloorOtherRemark(False, colRemark)
        If mode = 0 Then
            ' Library tables first: the item loaders look numbers up in qdkcol and dekcol.
            ' GetQdItem must come before GetDEItem, and GetCSQdItem before GetCSDEItem, because a
            ' quota finds its parent bill in the bill item collection filled by the earlier call.
            Call GetPub_qdk(False)
            Call Getpub_dek(False)

            Call GetQdItem(False)
            Call GetDEItem(False)
            Call GetCSQdItem(False)
            Call GetCSDEItem(False)

            '实物量汇总
            Call GetResult(dicResult2, dicNotShowResultClassname, False, qdkResultcol, DekResultCol, csqdResultcol, csdeResultcol)

            ' Manual and union quantities follow GetResult; their 措施 branches read qdkcol, so they
            ' must run before ClearCol empties it.
            Call GetSgResult(sgQdkResultcol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultcol)
            GetQddeUnionResult(unionQdkResultcol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultcol)

        Else
            Call GetPub_qdk(False)
            Call Getpub_dek(False)

            Call DeGetDeItem(False)
            Call DeGetCsItem(False)
            Call DeGetResult(dicResult2, False, DekResultCol, csdeResultcol)
            Call DeGetSgResult(sgDekResultCol, sgCsdeResultcol)

        End If

        ' Empties the library and most item collections so the next entry point starts from fresh
        ' loads; measure item collections, countitemcol and the remark maps are left for their own
        ' loaders to reset.
        Call ClearCol()
    End Sub
    ''' <summary>
    ''' Builds addfloorcol-style maps from "parent_id,fid" to the 增加层数 fragment of each result
    ''' remark that contains it. parent_id comes from the item detail row the result belongs to, so
    ''' a quota's marker is filed under its bill's item id. The first remark seen for a key is kept,
    ''' and rows with parent_id empty or "0" are skipped.
    ''' </summary>
    Private Sub GetAddFloor(ByVal isAutoQDDE As Boolean, ByRef addCol As Dictionary(Of String, String))
        addCol = New Dictionary(Of String, String)()
        Dim strCheck As String = "增加层数："
        Dim sql As String = ""
        ' In auto mode only Case Else (Qdde) assigns a query; Some, Room and Stage leave sql as an
        ' empty string before it is passed to QueryInterfacePara.
        If isAutoQDDE Then
            Select Case mode
                Case CalculationMode.Some
                Case CalculationMode.Room
                Case CalculationMode.Stage
                Case Else
                    sql = "select b.parent_id ,a.fid,a.remark from ins_compute_result_auto a,pub_cpt_item_detail_auto b where a.remark like  '%增加层数%' and a.pid=b.id"
            End Select
        Else

            Select Case mode
                Case CalculationMode.Some
                    sql = "select b.parent_id ,a.fid,a.remark from ins_compute_some_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
                Case CalculationMode.Room
                    sql = "select b.parent_id ,a.fid,a.remark from ins_compute_room_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
                Case CalculationMode.Stage
                    sql = "select b.parent_id ,a.fid,a.remark from ins_compute_stage_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
                Case Else
                    sql = "select b.parent_id ,a.fid,a.remark from ins_compute_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
            End Select
        End If

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For i As Integer = 0 To rdset.Tables(0).Rows.Count - 1
            Dim remark As String = rdset.Tables(0).Rows(i).Item("remark")
            Dim fid As Integer = rdset.Tables(0).Rows(i).Item("fid")
            Dim parent_id As String = rdset.Tables(0).Rows(i).Item("parent_id")
            ' Rows without a parent are skipped because the map is looked up by a result's
            ' parent_id, and top-level items have no parent to file the marker under.
            If parent_id = "" OrElse parent_id = "0" Then
                Continue For
            End If

            ' Example key: parent_id "40" with fid 7 gives "40,7", the same form GetResult builds
            ' from result.parent_id and result.fid.
            Dim uniqueKey As String = parent_id.ToString & "," & fid.ToString
            If addCol.ContainsKey(uniqueKey) Then Continue For


            If remark Is Nothing OrElse remark.Length = 0 Then
                Continue For
            End If
            ' Half-width colons become full-width first, so a remark written as 增加层数:2层 still
            ' contains the full-width marker searched for below.
            remark = remark.Replace(":", "：")

            ' Takes the marker plus the next two characters: strCheck has 5 characters, so the
            ' length is 7. From "墙面增加层数：3层" the marker starts at index 2 and the result is
            ' "增加层数：3层".
            Dim addfloor As String = remark.Substring(remark.IndexOf("增加层数："), strCheck.Length + 2)
            addCol.Add(uniqueKey, addfloor)
        Next
    End Sub
    ''' <summary>
    ''' Builds colRemark, giving each result row a marker-free remark from its bill/quota group that
    ''' measure rows can put before a remark carrying 增加层数. It works in two passes over the joined
    ''' result and item detail rows: the first gathers remarks by item id and by parent id, the
    ''' second chooses one for each row according to whether its item is a bill or a quota.
    ''' </summary>
    Private Sub GetAddFloorOtherRemark(ByVal isAutoQDDE As Boolean, ByRef addColRemark As Dictionary(Of String, String))
        addColRemark = New Dictionary(Of String, String)()
        Dim strCheck As String = "增加层数："
        Dim sql As String = ""
        If isAutoQDDE Then
            Select Case mode
                Case CalculationMode.Some
                Case CalculationMode.Room
                Case CalculationMode.Stage
                Case Else
                    sql = "select  b.id,b.parent_id,b.property ,a.fid,a.remark from ins_compute_result_auto a,pub_cpt_item_detail_auto b where a.pid=b.id"
            End Select
        Else

            Select Case mode
                Case CalculationMode.Some
                    sql = "select  b.id,b.parent_id,b.property,a.fid,a.remark from ins_compute_some_result a,pub_cpt_item_detail b where a.pid=b.id"
                Case CalculationMode.Room
                    sql = "select  b.id,b.parent_id,b.property ,a.fid,a.remark from ins_compute_room_result a,pub_cpt_item_detail b where a.pid=b.id"
                Case CalculationMode.Stage
                    sql = "select  b.id,b.parent_id,b.property ,a.fid,a.remark from ins_compute_stage_result a,pub_cpt_item_detail b where  a.pid=b.id"
                Case Else
                    sql = "select b.id,b.parent_id,b.property ,a.fid,a.remark from ins_compute_result a,pub_cpt_item_detail b where a.pid=b.id"
            End Select
        End If

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        ' dicRemark keeps the first non-blank remark per item id; dicProperty gathers every
        ' non-blank remark under the item's parent id, so a bill's id lists its quotas' remarks in
        ' row order.
        Dim dicRemark As New Dictionary(Of String, String)
        Dim dicProperty As New Dictionary(Of String, List(Of String))
        Dim listRemark As List(Of String) = Nothing
        For i As Integer = 0 To rdset.Tables(0).Rows.Count - 1
            Dim remark As String = rdset.Tables(0).Rows(i).Item("remark")
            If String.IsNullOrWhiteSpace(remark) Then
                Continue For
            End If

            Dim id As String = rdset.Tables(0).Rows(i).Item("id")
            ' Rows with id empty or "0" are dropped before either map is touched; rows without a
            ' parent still reach dicRemark but are not listed in dicProperty.
            If id = "" OrElse id = "0" Then
                Continue For
            End If
            If Not dicRemark.ContainsKey(id) Then
                dicRemark.Add(id, remark)

            End If
            Dim parent_id As String = rdset.Tables(0).Rows(i).Item("parent_id")
            If parent_id = "" OrElse parent_id = "0" Then
                Continue For
            End If
            If dicProperty.ContainsKey(parent_id) Then
                listRemark = dicProperty(parent_id)
            Else
                listRemark = New List(Of String)
                dicProperty.Add(parent_id, listRemark)
            End If
            listRemark.Add(remark)

        Next


        ' The rows are fetched again for the second pass, which walks them with the two maps built
        ' above.
        rdset = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        If isAutoQDDE Then
            Select Case mode
                Case CalculationMode.Some
                Case CalculationMode.Room
                Case CalculationMode.Stage
                Case Else
                    sql = "select b.id,b.parent_id,b.property  ,a.fid,a.remark from ins_compute_result_auto a,pub_cpt_item_detail_auto b where a.remark like  '%增加层数%' and a.pid=b.id"
            End Select
        Else

            Select Case mode
                Case CalculationMode.Some
                    sql = "select b.id,b.parent_id,b.property  ,a.fid,a.remark from ins_compute_some_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
                Case CalculationMode.Room
                    sql = "select b.id,b.parent_id,b.property ,a.fid,a.remark from ins_compute_room_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
                Case CalculationMode.Stage
                    sql = "select b.id,b.parent_id,b.property ,a.fid,a.remark from ins_compute_stage_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
                Case Else
                    sql = "select b.id,b.parent_id,b.property ,a.fid,a.remark from ins_compute_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
            End Select
        End If
        Dim remark2 As String
        For i As Integer = 0 To rdset.Tables(0).Rows.Count - 1
            Dim fid As Integer = rdset.Tables(0).Rows(i).Item("fid")
            Dim id As String = rdset.Tables(0).Rows(i).Item("id")
            If id = "" OrElse id = "0" Then
                Continue For
            End If
            Dim [property] As String = rdset.Tables(0).Rows(i).Item("property")
            ' Key of the form "id,fid", e.g. "55,7"; the first remark chosen for a key is kept and
            ' later rows with the same key are skipped.
            Dim uniqueKey As String = id & "," & fid.ToString()
            If addColRemark.ContainsKey(uniqueKey) Then
                Continue For
            End If

            Dim addRemark As String = String.Empty
            ' For a bill row the candidates are the remarks its child items recorded under its id;
            ' the first one that is non-blank and lacks 增加层数 is taken.
            If [property].Contains("清单") Then
                If Not dicProperty.ContainsKey(id) Then
                    Continue For
                End If
                listRemark = dicProperty(id)
                If listRemark Is Nothing OrElse listRemark.Count = 0 Then
                    Continue For
                End If
                For Each remark As String In listRemark
                    If String.IsNullOrWhiteSpace(remark) Then
                        Continue For
                    End If
                    If remark.Contains("增加层数") Then
                        Continue For
                    End If
                    addRemark = remark
                    Exit For
                Next

            ElseIf [property].Contains("定额") Then
                ' For a quota row the parent bill's own remark is preferred when it lacks the
                ' marker. Siblings under the same parent are searched only when the parent has no
                ' entry in dicRemark, so a parent whose own remark carries the marker yields no
                ' text.
                Dim parent_id As String = rdset.Tables(0).Rows(i).Item("parent_id")
                If dicRemark.ContainsKey(parent_id) Then
                    remark2 = dicRemark(parent_id)
                    If Not String.IsNullOrWhiteSpace(remark2) AndAlso Not remark2.Contains("增加层数") Then
                        addRemark = remark2
                    End If

                ElseIf dicProperty.ContainsKey(parent_id) Then

                    listRemark = dicProperty(parent_id)
                    If listRemark Is Nothing OrElse listRemark.Count = 0 Then
                        Continue For
                    End If
                    For Each remark As String In listRemark
                        If String.IsNullOrWhiteSpace(remark) Then
                            Continue For
                        End If
                        If remark.Contains("增加层数") Then
                            Continue For
                        End If
                        addRemark = remark
                        Exit For
                    Next

                End If
            End If

            ' Rows without a usable remark get no entry. Example: a measure quota with id 55, fid
            ' 7, whose parent bill remark is "外墙", gets colRemark("55,7") = "外墙", which GetResult
            ' later puts before its "增加层数：2层" remark.
            If addRemark Is Nothing OrElse String.IsNullOrWhiteSpace(addRemark) Then
                Continue For
            End If
            addRemark = addRemark.Replace(":", "：")
            addColRemark.Add(uniqueKey, addRemark)
        Next
    End Sub
    ''' <summary>
    ''' Loads the bill library joined to its sections into qdkcol keyed by qd_no; the auto flag
    ''' switches to the _tj copies of both tables. Columns are read by position in select order:
    ''' section id, section name, section order, is_cs, number, name, unit, bill order. qdde_orderid
    ''' 1 marks bill rows (quota rows get 2), and the first row for a number is kept.
    ''' </summary>
    Private Sub GetPub_qdk(ByVal isAutoQDDE As Boolean)
        qdkcol.Clear()
        Dim sql As String
        If isAutoQDDE Then
            sql = "select b.id,b.name,b.orderid,a.is_cs,a.qd_no,a.qd_na,a.dw,a.orderid from pub_qdk_tj a,pub_fb_tj b where a.pid=b.id "
        Else
            sql = "select b.id,b.name,b.orderid,a.is_cs,a.qd_no,a.qd_na,a.dw,a.orderid from pub_qdk a,pub_fb b where a.pid=b.id "
        End If

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' On a failed query qdkcol stays empty, so every later loader finds no library match and
        ' binds nothing.
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub

        For Each drpro As DataRow In rdset.Tables(0).Rows
            Dim result As New DataResluts
            result.fbid = drpro(0)
            result.fb_name = drpro(1)
            result.fb_orderid = drpro(2)
            result.is_cs = drpro(3)
            result.qd_no = drpro(4)
            result.qd_na = drpro(5)
            result.dw = drpro(6)
            result.qd_orderid = drpro(7)
            result.qdde_orderid = 1
            result.parent_no = result.qd_no
            result.Parent_name = result.Parent_name
            result.countitem = ""
            If qdkcol.Contains(result.qd_no) Then
            Else
                qdkcol.Add(result, result.qd_no)
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub
    ''' <summary>
    ''' Loads each quota with its parent bill and section into dekcol. The key joins the bill number
    ''' (parent_no) and quota number with a comma, so one quota listed under two bills gives two
    ''' entries; Parent_name holds the bill's name and is_cs is taken from the bill.
    ''' </summary>
    Private Sub Getpub_dek(ByVal isAutoQDDE As Boolean)
        dekcol.Clear()
        Dim sql As String
        If isAutoQDDE Then
            sql = " select c.id,c.name,c.orderid,b.qd_no ,b.orderid, a.de_no,a.de_na,a.de_dw,a.orderid ,b.is_cs ,b.qd_na from pub_dek_tj a ,pub_qdk_tj b ,pub_fb_tj c where a.fx_no=b.qd_no and b.pid=c.id "
        Else
            sql = " select c.id,c.name,c.orderid,b.qd_no ,b.orderid, a.de_no,a.de_na,a.de_dw,a.orderid ,b.is_cs ,b.qd_na from pub_dek a ,pub_qdk b ,pub_fb c where a.fx_no=b.qd_no and b.pid=c.id "
        End If
     
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub

        For Each rowpro As DataRow In rdset.Tables(0).Rows
            Dim result As New DataResluts
            result.fbid = rowpro(0)
            result.fb_name = rowpro(1)
            result.fb_orderid = rowpro(2)
            result.parent_no = rowpro(3)
            result.qd_orderid = rowpro(4)
            result.qd_no = rowpro(5)
            result.qd_na = rowpro(6)
            result.dw = rowpro(7)
            result.de_orderid = rowpro(8)
            result.is_cs = rowpro(9)
            result.Parent_name = rowpro(10)
            result.qdde_orderid = 2
            result.countitem = ""
            ' Example key: bill "010101001" with quota "A1-1" gives "010101001,A1-1"; the first
            ' row for a pair is kept.
            Dim addstr As String = result.parent_no & "," & result.qd_no
            If dekcol.Contains(addstr) Then
            Else
                dekcol.Add(result, addstr)
            End If
        Next
        rdset.Dispose()
        rdset = Nothing

    End Sub
    ''' <summary>
    ''' Binds the project's non-measure bill items (is_cs &lt;&gt; 1, property 清单) to library
    ''' entries. Each detail row is matched to qdkcol by qd_no; the entry gets the item id (reused
    ''' as parent_id), the component id from pid, unit, calc rule and count item, and is stored in
    ''' qdkItemcol by item id. Rows whose number is not in the library are skipped.
    ''' </summary>
    Sub GetQdItem(ByVal isAutoQDDE As Boolean)
        qdkItemcol.Clear()
        Dim sql As String = ""
        If isAutoQDDE Then
            sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail_auto a, pub_qdk_tj b " &
                " where b.is_cs<>1 and a.property='清单' and a.qd_no=b.qd_no  "
        Else
            sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail a, pub_qdk b " &
                  " where b.is_cs<>1 and a.property='清单' and a.qd_no=b.qd_no  "
        End If
        
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If qdkcol.Contains(drpro.Item("qd_no")) Then
                Dim result As DataResluts = qdkcol.Item(drpro.Item("qd_no"))
                ' Item(0) is id and Item(1) is a.pid, by position in the select list.
                result.itemid = drpro.Item(0)
                result.Gj_id = drpro.Item(1)
                result.parent_id = result.itemid
                result.parent_no = result.qd_no
                result.pro = "清单"
                result.dw = drpro.Item("qd_dw")
                result.calcRule = drpro.Item("calcrule")
                result.countitem = drpro.Item("countitem")

                If qdkItemcol.Contains(result.itemid) Then
                Else
                    qdkItemcol.Add(result, result.itemid)
                End If

                ' In auto mode the number minus its last three characters plus the bill name is
                ' recorded: "010101001" with name "Excavation" gives "010101Excavation".
                ' GetUnmatchedQdItem later skips template rows that produce the same text.
                If isAutoQDDE Then
                    Dim arrQD As String = drpro.Item("qd_no").ToString.Substring(0, drpro.Item("qd_no").ToString.Length - 3)
                    Dim arrQDName As String = result.qd_na
                    Dim tmpQdNO As String = arrQD & arrQDName
                    If Not m_dicMatchedQdNo.ContainsKey(tmpQdNO) Then
                        m_dicMatchedQdNo.Add(tmpQdNO, tmpQdNO)
                    End If
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub
    ''' <summary>
    ''' Binds non-measure quota items. A row is kept only when its parent_id names a bill item
    ''' already in qdkItemcol and dekcol holds the pair "parent bill number,quota number"; the entry
    ''' then takes the row's id, parent_id, count item and calc rule and goes into dekItemcol by
    ''' item id.
    ''' </summary>
    Sub GetDEItem(ByVal isAutoQDDE As Boolean)
        dekItemcol.Clear()
        Dim sql As String = ""
        If isAutoQDDE Then
            sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail_auto a,pub_qdk_tj b,pub_dek_tj c" &
                  " where b.is_cs<>1 and  a.property='定额' and a.qd_no=c.de_no and c.fx_no=b.qd_no"
        Else
            sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail a,pub_qdk b,pub_dek c" &
                  " where b.is_cs<>1 and  a.property='定额' and a.qd_no=c.de_no and c.fx_no=b.qd_no"

        End If
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If qdkItemcol.Contains(drpro.Item("parent_id")) Then
                ' CStr makes Collection.Item treat the value as a key; a numeric argument would be
                ' taken as a 1-based position instead.
                Dim QDitem As DataResluts = qdkItemcol.Item(CStr(drpro.Item("parent_id")))
                Dim result As DataResluts

                '当原有的项目被删除或者改了定额,该项目将在任务中隐藏,结果中不去显示
                If dekcol.Contains(QDitem.qd_no & "," & drpro.Item("qd_no")) Then
                    result = dekcol.Item(QDitem.qd_no & "," & drpro.Item("qd_no"))
                    result.itemid = drpro.Item("id")
                    result.parent_id = drpro.Item("parent_id")
                    result.countitem = drpro.Item("countitem")
                    result.pro = "定额"
                    result.calcRule = drpro.Item("calcrule")
                    If dekItemcol.Contains(result.itemid) Then
                    Else
                        dekItemcol.Add(result, result.itemid)
                    End If

                    ' The text recorded here joins the quota number minus three characters to the
                    ' parent bill's name, not the quota's own name.
                    If isAutoQDDE Then
                        Dim arrQD As String = drpro.Item("qd_no").ToString.Substring(0, drpro.Item("qd_no").ToString.Length - 3)
                        Dim arrQDName As String = QDitem.qd_na
                        Dim tmpQdNO As String = arrQD & arrQDName
                        If Not m_dicMatchedQdNo.ContainsKey(tmpQdNO) Then
                            m_dicMatchedQdNo.Add(tmpQdNO, tmpQdNO)
                        End If
                    End If
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub

    '获取措施清单.
    Sub GetCSQdItem(ByVal isAutoQDDE As Boolean)
        ' Same binding as GetQdItem for measure bills (is_cs = 1), stored in CsqdkItemcol with pro
        ' 措施清单; unlike GetQdItem it keeps the library unit instead of taking qd_dw from the detail
        ' row.
        CsqdkItemcol.Clear()
        Dim sql As String = ""
        If isAutoQDDE Then
            sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail_auto a, pub_qdk_tj b " &
                " where b.is_cs=1 and a.property='清单' and a.qd_no=b.qd_no  "
        Else

            sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail a, pub_qdk b " &
                  " where b.is_cs=1 and a.property='清单' and a.qd_no=b.qd_no  "
        End If

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If qdkcol.Contains(drpro.Item("qd_no")) Then
                Dim result As DataResluts = qdkcol.Item(drpro.Item("qd_no"))
                result.itemid = drpro.Item(0)
                result.Gj_id = drpro.Item(1)
                result.parent_id = result.itemid
                result.parent_no = result.qd_no
                result.pro = "措施清单"
                result.calcRule = drpro.Item("calcrule")
                result.countitem = drpro.Item("countitem")
                If CsqdkItemcol.Contains(result.itemid) Then
                Else
                    CsqdkItemcol.Add(result, result.itemid)
                End If

                If isAutoQDDE Then

                    Dim arrQD As String = drpro.Item("qd_no").ToString.Substring(0, drpro.Item("qd_no").ToString.Length - 3)
                    Dim arrQDName As String = result.qd_na
                    Dim tmpQdNO As String = arrQD & arrQDName
                    If Not m_dicMatchedQdNo.ContainsKey(tmpQdNO) Then
                        m_dicMatchedQdNo.Add(tmpQdNO, tmpQdNO)
                    End If
                End If

            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub
    '获取措施定额.
    Sub GetCSDEItem(ByVal isAutoQDDE As Boolean)
        ' Measure quotas whose parent is in CsqdkItemcol and whose pair is in dekcol go into
        ' CSdekItemcol with pro 措施定额. The auto-mode record below sits outside the dekcol check, so
        ' the prefix and parent name are recorded even when the library lacks the pair.
        CSdekItemcol.Clear()

        Dim sql As String = ""
        If isAutoQDDE Then
            sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail_auto a,pub_qdk_tj b,pub_dek_tj c" &
                  " where b.is_cs=1 and  a.property='定额' and a.qd_no=c.de_no and c.fx_no=b.qd_no"
        Else
            sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail a,pub_qdk b,pub_dek c" &
                  " where b.is_cs=1 and  a.property='定额' and a.qd_no=c.de_no and c.fx_no=b.qd_no"
        End If
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If CsqdkItemcol.Contains(drpro.Item("parent_id")) Then
                Dim QDitem As DataResluts = CsqdkItemcol.Item(CStr(drpro.Item("parent_id")))
                Dim result As DataResluts

                If dekcol.Contains(QDitem.qd_no & "," & drpro.Item("qd_no")) Then
                    result = dekcol.Item(QDitem.qd_no & "," & drpro.Item("qd_no"))
                    result.itemid = drpro.Item("id")
                    result.parent_id = drpro.Item("parent_id")
                    result.countitem = drpro.Item("countitem")
                    result.pro = "措施定额"
                    result.calcRule = drpro.Item("calcrule")
                    If CSdekItemcol.Contains(result.itemid) Then
                    Else
                        CSdekItemcol.Add(result, result.itemid)
                    End If
                End If

                If isAutoQDDE Then
                    Dim arrQD As String = drpro.Item("qd_no").ToString.Substring(0, drpro.Item("qd_no").ToString.Length - 3)
                    Dim arrQDName As String = QDitem.qd_na
                    Dim tmpQdNO As String = arrQD & arrQDName
                    If Not m_dicMatchedQdNo.ContainsKey(tmpQdNO) Then
                        m_dicMatchedQdNo.Add(tmpQdNO, tmpQdNO)
                    End If
                End If

            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub
    Sub GetCsItem()

    End Sub
    ''' <summary>
    ''' Reads an extra formula table into a dictionary keyed "fid-detailid", e.g. fid 12 and
    ''' detailid 40 give "12-40". IsQDDE picks ins_compute_result2; otherwise isQDRule chooses
    ''' between the two user-defined tables. Each pair must be unique in the table, since
    ''' Dictionary.Add throws on a repeated key; result is kept as text via CStr.
    ''' </summary>
    Private Sub GetResult2(ByVal IsQDDE As Boolean, ByVal IsQDRule As Boolean, ByRef resultCol As Dictionary(Of String, ins_compute_result2))
        Dim sql2 As String = String.Empty
        If IsQDDE Then
            sql2 = "ins_compute_result2"
        Else
            If IsQDRule Then
                sql2 = "ins_compute_zdy_qd_result2"
            Else
                sql2 = "ins_compute_zdy_result2"
            End If
        End If
        Dim rdset As DataSet = Nothing
        Dim sql As String = "select fid,detailid,formula,result from " & sql2
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, rdset, "")

        resultCol = New Dictionary(Of String, ins_compute_result2)()

        If rdset.Tables(0).Rows.Count > 0 Then
            For k As Integer = 0 To rdset.Tables(0).Rows.Count - 1
                Dim r As New ins_compute_result2
                r.fid = rdset.Tables(0).Rows(k).Item("fid")
                r.detailid = rdset.Tables(0).Rows(k).Item("detailid")
                r.formula = rdset.Tables(0).Rows(k).Item("formula")
                r.result = CStr(rdset.Tables(0).Rows(k).Item("result"))
                resultCol.Add(r.fid & "-" & r.detailid, r)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Attaches each result row to a bill, quota, measure bill or measure quota item, in that order
    ''' of precedence by pid, fills its floor, drawing, component and formula data and adds it to
    ''' the matching output. Rows whose cptclass is listed in dicNotShowResultClassname are skipped.
    ''' Bill outputs are keyed parent_id&amp;floorfrom&amp;fno&amp;fid and quota outputs
    ''' itemid&amp;floorfrom&amp;fno&amp;fid, so a repeated key is ignored.
    ''' </summary>
    Public Sub GetResult(ByVal resultCol2 As Dictionary(Of String, ins_compute_result2), ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByVal isAutoQDDE As Boolean, ByRef qdkResultcol As Collection, ByRef DekResultCol As Collection, ByRef csqdkResultcol As Collection, ByRef csdekResultcol As Collection)
        Dim type As String
        Dim qudanquantityorderid As String = ""

        Dim sql As String = ""
        ' In auto mode only Case Else (Qdde) assigns a query; for Some, Room and Stage sql stays
        ' empty.
        If isAutoQDDE Then
            Select Case mode
                Case CalculationMode.Some
                Case CalculationMode.Room
                Case CalculationMode.Stage
                Case Else
                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD,guid,individualName from ins_compute_result_auto order by pid"
            End Select
        Else

            Select Case mode
                Case CalculationMode.Some
                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD,guid,individualName from ins_compute_some_result order by pid"
                Case CalculationMode.Room
                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD,guid,individualName from ins_compute_room_result order by pid"
                Case CalculationMode.Stage
                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD,guid,individualName from ins_compute_stage_result order by pid"
                Case Else
                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD,guid,individualName from ins_compute_result order by pid"
            End Select
        End If

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        Dim remark As String
        For Each drresult As DataRow In rdset.Tables(0).Rows

            '计算结果中不需要显示强制转类别的构件结果
            If Not IsDBNull(drresult.Item("cptclass")) AndAlso Not String.IsNullOrWhiteSpace(drresult.Item("cptclass")) Then
                If dicNotShowResultClassname IsNot Nothing AndAlso dicNotShowResultClassname.ContainsKey(drresult.Item("cptclass")) Then
                    Continue For
                End If
            End If
            Dim result As DataResluts
            ' Rows are ordered by pid so one item's results come together; the first of the four
            ' item collections holding the pid decides the branch.
            If qdkItemcol.Contains(drresult.Item("pid")) Then
                result = qdkItemcol.Item(CStr(drresult.Item("pid")))
                result.floorfrom = drresult.Item("floorfrom")
                result.floorto = drresult.Item("floorto")
                result.papername = drresult.Item("papername")
                result.cptclass = drresult.Item("cptclass")
                result.fno = drresult.Item("fno")
                result.fid = drresult.Item("fid")
                result.Gj_name = drresult.Item("name")
                result.position = drresult.Item("position")
                ' When result2 has an entry for "fid-itemid" its formula is appended and its
                ' result added: base "2*3" with result 6 and extra "-1.5" gives "2*3-1.5" and 4.5,
                ' while an extra "1.5" gives "2*3+1.5" and 7.5. IsStartWithMinus keeps a "+" from
                ' being put before a minus sign.
                If resultCol2.ContainsKey(result.fid & "-" & result.itemid) Then
                    Dim r As ins_compute_result2 = resultCol2(result.fid & "-" & result.itemid)
                    If IsStartWithMinus(r.formula) Then
                        result.formula = drresult.Item("formula") + r.formula
                    Else
                        result.formula = drresult.Item("formula") + "+" + r.formula
                    End If
                    result.result = CDbl(drresult.Item("result")) + r.result
                Else
                    result.formula = drresult.Item("formula")
                    result.result = drresult.Item("result")
                End If
                result.pfid = drresult.Item("pfid")
                result.ps_orderid = drresult.Item("orderid")
                result.value = ""
                result.value_orderid = ""
                If Not IsDBNull(drresult.Item("guid")) Then
                    result.gj_guid = drresult.Item("guid")
                End If

                If Not IsDBNull(drresult.Item("individualName")) Then
                    result.individualName = drresult.Item("individualName")
                End If

                ' A remark without 增加层数 picks up the fragment filed under its parent and fid: a
                ' bill row (parent_id = its own id 40, fid 7) with remark "墙" becomes "墙 增加层数：2层"
                ' when a quota under it recorded that marker.
                remark = drresult.Item("remark")
                If Not remark.Contains("增加层数") Then
                    Dim uniqueKey As String = result.parent_id.ToString() & "," & result.fid.ToString
                    If addfloorcol.ContainsKey(uniqueKey) Then
                        remark &= " " & addfloorcol(uniqueKey)
                    End If
                End If

                result.remark = remark
                result.TQD = drresult.Item("TQD")
                ' Key example: parent_id 40, floorfrom 3, fno 12, fid 7 give "40&3&12&7"; a row
                ' already stored under that key is not added again.
                If qdkResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    Continue For
                End If
                ' QdTQD strips 砼强度 from TQD and adds the row under the same key with that text as
                ' value and value_orderid ("砼强度C30" gives "C30"); the guard after it stops a
                ' second Add under that key from throwing.
                Call QdTQD(result, "", qdkResultcol)
                If Not qdkResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    qdkResultcol.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                End If
            ElseIf dekItemcol.Contains(drresult.Item("pid")) Then
                result = dekItemcol.Item(CStr(drresult.Item("pid")))
                result.floorfrom = drresult.Item("floorfrom")
                result.floorto = drresult.Item("floorto")
                result.papername = drresult.Item("papername")
                result.cptclass = drresult.Item("cptclass")
                result.fno = drresult.Item("fno")
                result.fid = drresult.Item("fid")
                result.Gj_name = drresult.Item("name")
                result.position = drresult.Item("position")
                If resultCol2.ContainsKey(result.fid & "-" & result.itemid) Then
                    Dim r As ins_compute_result2 = resultCol2(result.fid & "-" & result.itemid)

                    If IsStartWithMinus(r.formula) Then
                        result.formula = drresult.Item("formula") + r.formula
                    Else
                        result.formula = drresult.Item("formula") + "+" + r.formula
                    End If
                    result.result = CDbl(drresult.Item("result")) + r.result
                Else
                    result.formula = drresult.Item("formula")
                    result.result = drresult.Item("result")
                End If
                result.pfid = drresult.Item("pfid")
                result.ps_orderid = drresult.Item("orderid")
                result.value = ""
                result.value_orderid = ""

                If Not IsDBNull(drresult.Item("guid")) Then
                    result.gj_guid = drresult.Item("guid")
                End If

                If Not IsDBNull(drresult.Item("individualName")) Then
                    result.individualName = drresult.Item("individualName")
                End If


                remark = drresult.Item("remark")
                If Not remark.Contains("增加层数") Then
                    Dim uniqueKey As String = result.parent_id.ToString() & "," & result.fid.ToString
                    If addfloorcol.ContainsKey(uniqueKey) Then
                        remark &= " " & addfloorcol(uniqueKey)
                    End If
                End If

                result.remark = remark
                result.TQD = drresult.Item("TQD")
                If DekResultCol.Contains(result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    Continue For
                End If
                ' A quota takes value_orderid from the bill result of its parent for the same
                ' floor, fno and fid, so it sorts with that bill's concrete grade; with no such
                ' bill result it gets an empty string.
                If Not qdkResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    qudanquantityorderid = ""
                Else
                    Dim tmpresult As DataResluts = qdkResultcol(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                    qudanquantityorderid = tmpresult.value_orderid
                End If
                ' DETQD sets value to the quota's own grade and value_orderid to the bill's, then
                ' adds the row under the quota key; it does not read the type argument.
                Call DETQD(result, type, qudanquantityorderid, DekResultCol)
                result.value_orderid = qudanquantityorderid

                If Not DekResultCol.Contains(result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    DekResultCol.Add(result, result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                End If

            ElseIf CsqdkItemcol.Contains(drresult.Item("pid")) Then
                result = CsqdkItemcol.Item(CStr(drresult.Item("pid")))
                result.floorfrom = drresult.Item("floorfrom")
                result.floorto = drresult.Item("floorto")
                result.papername = drresult.Item("papername")
                result.cptclass = drresult.Item("cptclass")
                result.fno = drresult.Item("fno")
                result.fid = drresult.Item("fid")
                result.Gj_name = drresult.Item("name")
                result.position = drresult.Item("position")
                If resultCol2.ContainsKey(result.fid & "-" & result.itemid) Then
                    Dim r As ins_compute_result2 = resultCol2(result.fid & "-" & result.itemid)

                    If IsStartWithMinus(r.formula) Then
                        result.formula = drresult.Item("formula") + r.formula
                    Else
                        result.formula = drresult.Item("formula") + "+" + r.formula
                    End If
                    result.result = CDbl(drresult.Item("result")) + r.result
                Else
                    result.formula = drresult.Item("formula")
                    result.result = drresult.Item("result")
                End If
                result.pfid = drresult.Item("pfid")
                result.ps_orderid = drresult.Item("orderid")
                result.value = ""
                result.value_orderid = ""

                remark = drresult.Item("remark")
                ' Measure rows get both remark treatments: without the marker the group's 增加层数
                ' fragment is appended; with it, the marker-free remark from colRemark, keyed by
                ' this item's id and fid, is put in front.
                If Not remark.Contains("增加层数") Then
                    Dim uniqueKey As String = result.parent_id.ToString() & "," & result.fid.ToString
                    If addfloorcol.ContainsKey(uniqueKey) Then
                        remark &= " " & addfloorcol(uniqueKey)
                    End If
                Else
                    Dim uniqueKey As String = result.itemid.ToString() & "," & result.fid.ToString()
                    If colRemark.ContainsKey(uniqueKey) Then
                        remark = colRemark.Item(uniqueKey) & remark
                    End If
                End If
                If Not IsDBNull(drresult.Item("guid")) Then
                    result.gj_guid = drresult.Item("guid")
                End If


                If Not IsDBNull(drresult.Item("individualName")) Then
                    result.individualName = drresult.Item("individualName")
                End If

                result.remark = remark
                result.TQD = drresult.Item("TQD")
                ' Measure bill results use the same parent_id&floorfrom&fno&fid key as ordinary
                ' bills, but in their own collection, so the two kinds never collide.
                If csqdkResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    Continue For
                End If
                Call QdTQD(result, type, csqdkResultcol)
                If Not csqdkResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    csqdkResultcol.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                End If

            ElseIf CSdekItemcol.Contains(drresult.Item("pid")) Then
                result = CSdekItemcol.Item(CStr(drresult.Item("pid")))
                result.floorfrom = drresult.Item("floorfrom")
                result.floorto = drresult.Item("floorto")
                result.papername = drresult.Item("papername")
                result.cptclass = drresult.Item("cptclass")
                result.fno = drresult.Item("fno")
                result.fid = drresult.Item("fid")
                result.Gj_name = drresult.Item("name")
                result.position = drresult.Item("position")
                If resultCol2.ContainsKey(result.fid & "-" & result.itemid) Then
                    Dim r As ins_compute_result2 = resultCol2(result.fid & "-" & result.itemid)

                    If IsStartWithMinus(r.formula) Then
                        result.formula = drresult.Item("formula") + r.formula
                    Else
                        result.formula = drresult.Item("formula") + "+" + r.formula
                    End If
                    result.result = CDbl(drresult.Item("result")) + r.result
                Else
                    result.formula = drresult.Item("formula")
                    result.result = drresult.Item("result")
                End If
                result.pfid = drresult.Item("pfid")
                result.ps_orderid = drresult.Item("orderid")
                result.value = ""
                result.value_orderid = ""

                remark = drresult.Item("remark")
                If Not remark.Contains("增加层数") Then
                    Dim uniqueKey As String = result.parent_id.ToString() & "," & result.fid.ToString
                    If addfloorcol.ContainsKey(uniqueKey) Then
                        remark &= " " & addfloorcol(uniqueKey)
                    End If
                Else
                    Dim uniqueKey As String = result.itemid.ToString() & "," & result.fid.ToString()
                    If colRemark.ContainsKey(uniqueKey) Then
                        remark = colRemark.Item(uniqueKey) & remark
                    End If
                End If

                result.remark = remark
                If Not IsDBNull(drresult.Item("guid")) Then
                    result.gj_guid = drresult.Item("guid")
                End If

                If Not IsDBNull(drresult.Item("individualName")) Then
                    result.individualName = drresult.Item("individualName")
                End If

                result.TQD = drresult.Item("TQD")
                If csdekResultcol.Contains(result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    Continue For
                End If

                ' A measure quota takes its sort key from its parent's row in csqdkResultcol, the
                ' measure bill output, rather than the ordinary bill output.
                If Not csqdkResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    qudanquantityorderid = ""
                Else
                    Dim tmpresult As DataResluts = csqdkResultcol(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                    qudanquantityorderid = tmpresult.value_orderid
                End If


                Call DETQD(result, type, qudanquantityorderid, csdekResultcol)
                result.value_orderid = qudanquantityorderid

                If Not csdekResultcol.Contains(result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    csdekResultcol.Add(result, result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub
    ''' <summary>
    ''' Strips the text 砼强度 from TQD and passes the remainder as both the displayed value and its
    ''' sort key; type is not read. Callers set TQD before calling, since Replace needs a string.
    ''' </summary>
    Private Sub QdTQD(ByVal result As DataResluts, ByVal type As String, ByRef ComResultCol As Collection)
        Dim tqd As String = result.TQD.Replace("砼强度", "")
        Call AddQDGj(result, result.floorfrom, result.floorto, tqd, tqd, ComResultCol)
    End Sub

    ''' <summary>
    ''' Stores the row under parent_id&amp;floorfrom&amp;fno&amp;fid; Collection.Add throws when
    ''' that key exists, which is why callers test Contains first. floorfrom and floorto are passed
    ''' in from the row itself.
    ''' </summary>
    Private Sub AddQDGj(ByVal result As DataResluts, ByVal floorfrom As Integer, ByVal floorto As Integer, ByVal value As String, ByVal value_orderid As String, ByRef comResultsCol As Collection)
        result.floorfrom = floorfrom
        result.floorto = floorto
        result.value = value
        result.value_orderid = value_orderid
        comResultsCol.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
    End Sub

    Private Sub DETQD(ByVal result As DataResluts, ByVal type As String, ByVal value_orderid As String, ByRef comResultsCol As Collection)
        Dim tqd As String = result.TQD.Replace("砼强度", "")
        Call AdddeGj(result, result.floorfrom, result.floorto, tqd, value_orderid, comResultsCol)
    End Sub

    ''' <summary>
    ''' Same as AddQDGj but keyed by itemid, so several quotas under one bill on the same floor, fno
    ''' and fid stay separate entries.
    ''' </summary>
    Private Sub AdddeGj(ByVal result As DataResluts, ByVal floorfrom As Integer, ByVal floorto As Integer, ByVal value As String, ByVal value_orderid As String, ByRef comResultsCol As Collection)
        result.floorfrom = floorfrom
        result.floorto = floorto
        result.value = value
        result.value_orderid = value_orderid
        comResultsCol.Add(result, result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
    End Sub

    ''' <summary>
    ''' Turns manual quantity formulas (pub_cpt_formula joined to their component in pub_cpt_gj)
    ''' into rows under section 2000 named 手工量汇总, with both floors set to PubJssClass.SgFloornum.
    ''' The calc rule comes from the first template detail row for the same qd_no. 清单 and 定额 rows
    ''' are routed by is_cs; 措施 rows go to the measure quota list and also add their parent bill
    ''' from qdkcol to the measure bill list.
    ''' </summary>
    Private Sub GetSgResult(ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, ByRef sgCsqdResultcol As Collection, ByRef sgCsdeResultcol As Collection)
        Dim sql As String = "select a.name,b.*from pub_cpt_gj a ,pub_cpt_formula b where b.pid=a.id"
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        
        Dim tempDs As DataSet = Nothing
        sql = "select*from sys_zdy_template_detail"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, tempDs, "查询计算项目表不成功！") Then Exit Sub

        ' dicCalcRule keeps the first calc rule per qd_no from the template table, ignoring rows
        ' where either column is null.
        Dim dicCalcRule As New Dictionary(Of String, String)
        If Not tempDs Is Nothing AndAlso tempDs.Tables.Count > 0 AndAlso tempDs.Tables(0).Rows.Count > 0 Then
            For Each rowTemp As DataRow In tempDs.Tables(0).Rows
                If IsDBNull(rowTemp.Item("qd_no")) OrElse IsDBNull(rowTemp.Item("calcrule")) Then
                    Continue For
                End If

                If dicCalcRule.ContainsKey(rowTemp.Item("qd_no")) Then
                    Continue For
                End If

                dicCalcRule.Add(rowTemp.Item("qd_no"), rowTemp.Item("calcrule"))
            Next
        End If

        ' One result variable serves all rows; each branch reassigns the fields it needs before
        ' the row is added.
        Dim result As New DataResluts
        Dim resultdukuang As New DataResluts
        For Each rdproperty As DataRow In rdset.Tables(0).Rows
            If Not IsDBNull(rdproperty.Item("qd_no")) Then
                If dicCalcRule.ContainsKey(rdproperty.Item("qd_no")) Then
                    result.calcRule = dicCalcRule(rdproperty.Item("qd_no"))
                Else
                    result.calcRule = ""
                End If
            End If
            If rdproperty.Item("property") = "清单" Then
                If qdkcol.Contains(rdproperty.Item("qd_no")) Then

                Else

                End If
                result.fbid = 2000
                result.fb_name = "手工量汇总"
                result.fb_orderid = 2000
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("parent_id")
                result.Parent_name = ""
                result.countitem = PubJssClass.sgCptClass
                result.Gj_id = 0
                result.position = ""
                result.de_orderid = rdproperty.Item("parent_id")

                result.ps_orderid = 2
                result.papername = ""
                result.fno = 0
                result.fid = 0
                result.pfid = 0
                result.TQD = ""

                result.qd_no = rdproperty.Item("qd_no")
                result.qdde_orderid = 1
                result.Gj_name = rdproperty.Item("name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.SgFloornum
                result.floorto = PubJssClass.SgFloornum
                ' An empty result text counts as 0; other text is converted when assigned to the
                ' result field.
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = rdproperty.Item("parent_id")
                result.parent_no = rdproperty.Item("parent_qd_no")

                result.value = ""
                result.value_orderid = ""
                result.pro = "清单"
                result.cptclass = PubJssClass.sgCptClass
                result.remark = ""
                result.countitem = PubJssClass.sgCptClass
                ' is_cs 0 goes to the normal list and 1 to the measure list; any other value adds
                ' the row to neither.
                If result.is_cs = 0 Then
                    sgQdkResultcol.Add(result)
                ElseIf result.is_cs = 1 Then
                    sgCsqdResultcol.Add(result)
                End If
            ElseIf rdproperty.Item("property") = "定额" Then
                If dekcol.Contains(rdproperty.Item("parent_qd_no") & "," & rdproperty.Item("qd_no")) Then
                Else

                End If
                result.fbid = 2000
                result.fb_name = "手工量汇总"
                result.fb_orderid = 2000
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("parent_id")
                result.Parent_name = ""
                result.countitem = PubJssClass.sgCptClass

                result.Gj_id = 0
                result.position = ""
                result.de_orderid = rdproperty.Item("parent_id")
                result.ps_orderid = 2
                result.papername = ""
                result.fno = 0
                result.fid = 0
                result.pfid = 0
                result.TQD = ""
                result.qd_no = rdproperty.Item("qd_no")

                result.Gj_name = rdproperty.Item("name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.SgFloornum
                result.floorto = PubJssClass.SgFloornum
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = rdproperty.Item("parent_id")
                result.parent_no = rdproperty.Item("parent_qd_no")

                result.value = ""
                result.value_orderid = ""
                result.qdde_orderid = 2
                result.pro = "定额"
                result.cptclass = PubJssClass.sgCptClass
                result.remark = ""
                result.countitem = PubJssClass.sgCptClass
                If result.is_cs = 0 Then
                    sgDekResultCol.Add(result)
                ElseIf result.is_cs = 1 Then
                    sgCsdeResultcol.Add(result)
                End If
            ElseIf rdproperty.Item("property") = "措施" Then
                If dekcol.Contains(rdproperty.Item("parent_qd_no") & "," & rdproperty.Item("qd_no")) Then
                Else

                End If
                result.fbid = 2000
                result.fb_name = "手工量汇总"
                result.fb_orderid = 2000
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("parent_id")
                result.Parent_name = ""
                result.countitem = PubJssClass.sgCptClass
                result.Gj_id = 0
                result.position = ""
                result.de_orderid = rdproperty.Item("parent_id")
                result.ps_orderid = 2
                result.papername = ""
                result.fno = 0
                result.fid = 0
                result.pfid = 0
                result.TQD = ""
                result.qd_no = rdproperty.Item("qd_no")
                result.Gj_name = rdproperty.Item("name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.SgFloornum
                result.floorto = PubJssClass.SgFloornum
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = rdproperty.Item("parent_id")
                result.parent_no = rdproperty.Item("parent_qd_no")

                result.value = ""
                result.value_orderid = ""
                result.qdde_orderid = 2
                result.pro = "措施定额"
                result.remark = ""
                result.cptclass = PubJssClass.sgCptClass
                ' 措施 rows go to the measure quota list whatever their is_cs value.
                sgCsdeResultcol.Add(result)

                ' The parent bill is fetched from qdkcol by parent_qd_no; Collection.Item throws
                ' on a missing key, so each 措施 formula must name a bill loaded by GetPub_qdk.
                Dim resutl_qdk As DataResluts = qdkcol.Item(result.parent_no)
                resutl_qdk.pro = "措施清单"
                resutl_qdk.cptclass = PubJssClass.sgCptClass
                resutl_qdk.remark = ""
                result.countitem = PubJssClass.sgCptClass
                sgCsqdResultcol.Add(resutl_qdk)
            End If
        Next
    End Sub


#Region "结果量：清单定额汇总"

    ''' <summary>
    ''' 结果量：清单定额汇总（合并量）
    ''' </summary>
    ''' <param name="unionQdkResultcol"></param>
    ''' <param name="unionDekResultCol"></param>
    ''' <param name="unionCsqdResultcol"></param>
    ''' <param name="unionCsdeResultcol"></param>
    Private Sub GetQddeUnionResult(ByRef unionQdkResultcol As Collection, ByRef unionDekResultCol As Collection, ByRef unionCsqdResultcol As Collection, ByRef unionCsdeResultcol As Collection)
        ' Nothing to fill when the caller passes no output collection at all; a caller may pass
        ' only some of them.
        If unionQdkResultcol Is Nothing AndAlso unionDekResultCol Is Nothing AndAlso unionCsqdResultcol Is Nothing AndAlso unionCsdeResultcol Is Nothing Then
            Exit Sub
        End If

        Dim sql As String = "select * from pub_cpt_qdde_union"
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub

        Dim result As New DataResluts
        Dim resultTemp As New DataResluts
        For Each rdproperty As DataRow In rdset.Tables(0).Rows
            If rdproperty.Item("property") = "清单" Then
                If qdkcol.Contains(rdproperty.Item("qd_no")) Then

                Else

                End If
                ' Union rows sit under section 6 named 自定义量汇总; fid and itemid both take the row
                ' id, both floors are PubJssClass.unionFloorNum, and a bill row is its own parent.
                result.fbid = 6
                result.fb_name = "自定义量汇总"
                result.fb_orderid = 6
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("orderid")
                result.Parent_name = ""
                result.countitem = PubJssClass.unionCptClass
                result.Gj_id = 0
                result.position = ""
                result.de_orderid = 2

                result.ps_orderid = 2
                result.calcRule = ""
                result.papername = ""
                result.fno = 0
                result.fid = rdproperty.Item("id")
                result.pfid = 0
                result.TQD = ""

                result.qd_no = rdproperty.Item("qd_no")
                result.qdde_orderid = 1
                result.Gj_name = rdproperty.Item("gj_name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.unionFloorNum
                result.floorto = PubJssClass.unionFloorNum
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = result.itemid
                result.parent_no = result.qd_no

                result.value = ""
                result.value_orderid = ""
                result.pro = "清单"
                result.cptclass = PubJssClass.unionCptClass
                result.remark = ""
                result.countitem = PubJssClass.unionCptClass
                ' Bill and quota rows are added only to target collections the caller supplied.
                If unionQdkResultcol IsNot Nothing Then
                    unionQdkResultcol.Add(result)
                End If
            ElseIf rdproperty.Item("property") = "定额" Then
                If dekcol.Contains(rdproperty.Item("parent_qd_no") & "," & rdproperty.Item("qd_no")) Then
                Else

                End If
                result.fbid = 6
                result.fb_name = "自定义量汇总"
                result.fb_orderid = 6
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("orderid")
                result.Parent_name = ""
                result.countitem = PubJssClass.unionCptClass

                result.Gj_id = 0
                result.position = ""
                result.de_orderid = 2
                result.ps_orderid = 2
                result.calcRule = ""
                result.papername = ""
                result.fno = 0
                result.fid = rdproperty.Item("id")
                result.pfid = 0
                result.TQD = ""
                result.qd_no = rdproperty.Item("qd_no")

                result.Gj_name = rdproperty.Item("gj_name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.unionFloorNum
                result.floorto = PubJssClass.unionFloorNum
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = rdproperty.Item("parent_id")
                result.parent_no = rdproperty.Item("parent_qd_no")
                result.value = ""
                result.value_orderid = ""
                result.qdde_orderid = 2
                result.pro = "定额"
                result.cptclass = PubJssClass.unionCptClass
                result.remark = ""
                result.countitem = PubJssClass.unionCptClass
                If unionDekResultCol IsNot Nothing Then
                    unionDekResultCol.Add(result)
                End If
            ElseIf rdproperty.Item("property") = "措施" Then
                If dekcol.Contains(rdproperty.Item("parent_qd_no") & "," & rdproperty.Item("qd_no")) Then
                Else

                End If
                result.fbid = 6
                result.fb_name = "自定义量汇总"
                result.fb_orderid = 6
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("orderid")
                result.Parent_name = ""
                result.countitem = PubJssClass.unionCptClass
                result.Gj_id = 0
                result.position = ""
                result.de_orderid = 2
                result.ps_orderid = 2
                result.calcRule = ""
                result.papername = ""
                result.fno = 0
                result.fid = rdproperty.Item("id")
                result.pfid = 0
                result.TQD = ""
                result.qd_no = rdproperty.Item("qd_no")
                result.Gj_name = rdproperty.Item("gj_name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.unionFloorNum
                result.floorto = PubJssClass.unionFloorNum
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = rdproperty.Item("parent_id")
                result.parent_no = rdproperty.Item("parent_qd_no")
                result.value = ""
                result.value_orderid = ""
                result.qdde_orderid = 2
                result.pro = "措施定额"
                result.remark = ""
                result.cptclass = PubJssClass.unionCptClass
                unionCsdeResultcol.Add(result)

                ' The parent bill comes from qdkcol by parent_qd_no and is listed as a measure
                ' bill; as in GetSgResult the number must be in the library or Collection.Item
                ' throws.
                resultTemp = Me.qdkcol(result.parent_no)
                resultTemp.pro = "措施清单"
                resultTemp.cptclass = PubJssClass.unionCptClass
                resultTemp.remark = ""
                result.countitem = PubJssClass.unionCptClass
                If unionCsqdResultcol IsNot Nothing Then
                    unionCsqdResultcol.Add(resultTemp)
                End If
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Same conversion as GetQddeUnionResult for user-defined union quantities, read from
    ''' pub_cpt_zdy_union_qd when isQDRule is set and from pub_cpt_zdy_union otherwise, under
    ''' section 6 自定义量汇总.
    ''' </summary>
    Private Sub GetZdyUnionResult(ByVal isQDRule As Boolean, ByRef zdyUnionQdkResultcol As Collection, ByRef zdyUnionDekResultCol As Collection, ByRef zdyUnionCsqdResultcol As Collection, ByRef zdyUnionCsdeResultcol As Collection)
        If zdyUnionQdkResultcol Is Nothing AndAlso zdyUnionDekResultCol Is Nothing AndAlso zdyUnionCsqdResultcol Is Nothing AndAlso zdyUnionCsdeResultcol Is Nothing Then
            Exit Sub
        End If

        Dim sql As String = ""
        If isQDRule Then
            sql = "select * from pub_cpt_zdy_union_qd"
        Else
            sql = "select * from pub_cpt_zdy_union"
        End If


        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        Dim result As New DataResluts

        Dim resultTemp As New DataResluts
        For Each rdproperty As DataRow In rdset.Tables(0).Rows
            If rdproperty.Item("property") = "清单" Then
                If qdkcol.Contains(rdproperty.Item("qd_no")) Then

                Else

                End If
                result.fbid = 6
                result.fb_name = "自定义量汇总"
                result.fb_orderid = 6
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("orderid")
                result.Parent_name = ""
                result.countitem = PubJssClass.unionCptClass
                result.Gj_id = 0
                result.position = ""
                result.de_orderid = 2

                result.ps_orderid = 2
                result.calcRule = ""
                result.papername = ""
                result.fno = 0
                result.fid = rdproperty.Item("id")
                result.pfid = 0
                result.TQD = ""

                result.qd_no = rdproperty.Item("qd_no")
                result.qdde_orderid = 1
                result.Gj_name = rdproperty.Item("gj_name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.unionFloorNum
                result.floorto = PubJssClass.unionFloorNum
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = result.itemid
                result.parent_no = result.qd_no

                result.value = ""
                result.value_orderid = ""
                result.pro = "清单"
                result.cptclass = PubJssClass.unionCptClass
                result.remark = ""
                result.countitem = PubJssClass.unionCptClass
                If zdyUnionQdkResultcol IsNot Nothing Then
                    zdyUnionQdkResultcol.Add(result)
                End If
            ElseIf rdproperty.Item("property") = "定额" Then
                If dekcol.Contains(rdproperty.Item("parent_qd_no") & "," & rdproperty.Item("qd_no")) Then
                Else

                End If
                result.fbid = 6
                result.fb_name = "自定义量汇总"
                result.fb_orderid = 6
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("orderid")
                result.Parent_name = ""
                result.countitem = PubJssClass.unionCptClass

                result.Gj_id = 0
                result.position = ""
                result.de_orderid = 2
                result.ps_orderid = 2
                result.calcRule = ""
                result.papername = ""
                result.fno = 0
                result.fid = rdproperty.Item("id")
                result.pfid = 0
                result.TQD = ""
                result.qd_no = rdproperty.Item("qd_no")

                result.Gj_name = rdproperty.Item("gj_name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.unionFloorNum
                result.floorto = PubJssClass.unionFloorNum
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = rdproperty.Item("parent_id")
                result.parent_no = rdproperty.Item("parent_qd_no")
                result.value = ""
                result.value_orderid = ""
                result.qdde_orderid = 2
                result.pro = "定额"
                result.cptclass = PubJssClass.unionCptClass
                result.remark = ""
                result.countitem = PubJssClass.unionCptClass
                If zdyUnionDekResultCol IsNot Nothing Then
                    zdyUnionDekResultCol.Add(result)
                End If
            ElseIf rdproperty.Item("property") = "措施" Then
                If dekcol.Contains(rdproperty.Item("parent_qd_no") & "," & rdproperty.Item("qd_no")) Then
                Else

                End If
                result.fbid = 6
                result.fb_name = "自定义量汇总"
                result.fb_orderid = 6
                result.is_cs = rdproperty.Item("is_cs")
                result.qd_na = rdproperty.Item("qd_name")
                result.dw = rdproperty.Item("qd_dw")
                result.qd_orderid = rdproperty.Item("orderid")
                result.Parent_name = ""
                result.countitem = PubJssClass.unionCptClass
                result.Gj_id = 0
                result.position = ""
                result.de_orderid = 2
                result.ps_orderid = 2
                result.calcRule = ""
                result.papername = ""
                result.fno = 0
                result.fid = rdproperty.Item("id")
                result.pfid = 0
                result.TQD = ""
                result.qd_no = rdproperty.Item("qd_no")

                result.Gj_name = rdproperty.Item("gj_name")
                result.itemid = rdproperty.Item("id")
                result.floorfrom = PubJssClass.unionFloorNum
                result.floorto = PubJssClass.unionFloorNum
                If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                    result.result = 0
                Else
                    result.result = rdproperty.Item("result")
                End If
                result.formula = rdproperty.Item("formula")
                result.parent_id = rdproperty.Item("parent_id")
                result.parent_no = rdproperty.Item("parent_qd_no")
                result.value = ""
                result.value_orderid = ""
                result.qdde_orderid = 2
                result.pro = "措施定额"
                result.remark = ""
                result.cptclass = PubJssClass.unionCptClass
                zdyUnionCsdeResultcol.Add(result)

                resultTemp = Me.qdkcol(result.parent_no)
                resultTemp.pro = "措施清单"
                resultTemp.cptclass = PubJssClass.unionCptClass
                resultTemp.remark = ""
                result.countitem = PubJssClass.unionCptClass
                If zdyUnionCsqdResultcol IsNot Nothing Then
                    zdyUnionCsqdResultcol.Add(resultTemp)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds one bill row per manual formula number under section 2 named 实物量汇总, keyed by qd_no so
    ''' only the first formula for each number is kept; blank numbers are skipped.
    ''' </summary>
    Private Sub GetSgResult(ByVal zdyqddeCol As Collection, ByRef sgQdkResultcol As Collection)
        Dim sql As String = "select a.name,b.*  from pub_cpt_gj a ,pub_cpt_formula b where b.pid=a.id"
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        Dim result As New DataResluts


        For Each rdproperty As DataRow In rdset.Tables(0).Rows
            If rdproperty.Item("qd_no") Is Nothing OrElse rdproperty.Item("qd_no").ToString.Trim = "" Then
                Continue For
            End If
            If sgQdkResultcol.Contains(rdproperty.Item("qd_no")) Then
                Continue For
            End If

            result.fbid = 2
            result.fb_name = "实物量汇总"
            result.fb_orderid = 2
            result.is_cs = rdproperty.Item("is_cs")
            result.qd_na = rdproperty.Item("qd_name")
            result.dw = rdproperty.Item("qd_dw")
            result.qd_orderid = rdproperty.Item("orderid")

            result.qdde_orderid = 2

            result.Parent_name = ""
            result.countitem = ""

            result.Gj_id = 0
            result.position = ""
            result.de_orderid = 2
            result.ps_orderid = 2

            result.qd_no = rdproperty.Item("qd_no")

            result.Gj_name = rdproperty.Item("name")
            result.itemid = rdproperty.Item("id")
            result.floorfrom = PubJssClass.SgFloornum
            result.floorto = PubJssClass.SgFloornum
            If rdproperty.Item("result") Is Nothing OrElse rdproperty.Item("result") = "" Then
                result.result = 0
            Else
                result.result = rdproperty.Item("result")
            End If
            result.formula = rdproperty.Item("formula")
            result.parent_id = result.itemid
            result.parent_no = result.qd_no

            result.value = ""
            result.value_orderid = ""
            result.pro = "清单"
            result.cptclass = PubJssClass.sgCptClass
            result.remark = ""

            ' Keyed by qd_no, so sgQdkResultcol.Contains above finds numbers added earlier in this
            ' same loop.
            sgQdkResultcol.Add(result, rdproperty.Item("qd_no"))


        Next
    End Sub
    ''' <summary>
    ''' Non-summary counterpart of GetDEItem: every 定额 detail row is looked up in dekcol by its
    ''' parent_id and qd_no joined with a comma, without any bill-type filter. Matches get the row
    ''' id as both itemid and parent_id and go into dekItemcol by id.
    ''' </summary>
    Private Sub DeGetDeItem(ByVal isAutoQDDE As Boolean)
        dekItemcol.Clear()
        Dim sql As String = ""
        If isAutoQDDE Then
            sql = "select id,pid,parent_id,qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail_auto where property='定额' "
        Else
            sql = "select id,pid,parent_id,qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail where property='定额' "
        End If

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If dekcol.Contains(drpro.Item("parent_id") + "," + drpro.Item("qd_no")) Then
                Dim result As DataResluts = dekcol.Item(drpro.Item("parent_id") + "," + drpro.Item("qd_no"))
                result.itemid = drpro.Item("id")
                result.parent_id = result.itemid
                result.countitem = drpro.Item("countitem")
                result.pro = "定额"
                result.calcRule = drpro.Item("calcrule")
                If dekItemcol.Contains(drpro.Item("id")) Then
                Else
                    dekItemcol.Add(result, drpro.Item("id"))
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub

    ''' <summary>
    ''' Same as DeGetDeItem for 措施 detail rows, stored in CsItemcol with pro 措施定额.
    ''' </summary>
    Private Sub DeGetCsItem(ByVal isAutoQDDE As Boolean)
        CsItemcol.Clear()
        Dim sql As String = ""
        If isAutoQDDE Then
            sql = "select id,pid,parent_id,qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail_auto where property='措施' "
        Else
            sql = "select id,pid,parent_id,qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail where property='措施' "
        End If

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If dekcol.Contains(drpro.Item("parent_id") + "," + drpro.Item("qd_no")) Then
                Dim result As DataResluts = dekcol.Item(drpro.Item("parent_id") + "," + drpro.Item("qd_no"))
                result.itemid = drpro.Item("id")
                result.parent_id = result.itemid
                result.countitem = drpro.Item("countitem")
                result.pro = "措施定额"
                result.calcRule = drpro.Item("calcrule")
                If CsItemcol.Contains(result.itemid) Then
                Else
                    CsItemcol.Add(result, result.itemid)
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub

    ''' <summary>
    ''' Non-summary result reader for quota and 措施 items. It applies no class filter and no
    ''' duplicate check, and merges result2 as GetResult does. When countitemcol knows cptclass
    ''' &amp; countitem, DETQD adds the row under itemid&amp;floorfrom&amp;fno&amp;fid, which throws
    ''' on a repeated key; otherwise the row is appended without a key.
    ''' </summary>
    Private Sub DeGetResult(ByVal resultCol2 As Dictionary(Of String, ins_compute_result2), ByVal isAutoQDDE As Boolean, ByRef DekResultCol As Collection, ByRef csdeResultcol As Collection)
        Dim type As String
        Dim sql As String = ""
        If isAutoQDDE Then
            Select Case mode
                Case CalculationMode.Some
                Case CalculationMode.Room
                Case CalculationMode.Stage
                Case Else

                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid ,remark,TQD from ins_compute_result_auto order by pid"
            End Select
        Else

            Select Case mode
                Case CalculationMode.Some

                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid ,remark,TQD from ins_compute_some_result order by pid"
                Case CalculationMode.Room

                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid ,remark,TQD from ins_compute_room_result order by pid"
                Case CalculationMode.Stage
                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid ,remark,TQD from ins_compute_stage_result order by pid"
                Case Else
                    sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid ,remark,TQD from ins_compute_result order by pid"
            End Select
        End If

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drresult As DataRow In rdset.Tables(0).Rows
            Dim result As DataResluts
            If dekItemcol.Contains(drresult.Item("pid")) Then
                result = dekItemcol.Item(CStr(drresult.Item("pid")))
                result.floorfrom = drresult.Item("floorfrom")
                result.floorto = drresult.Item("floorto")
                result.papername = drresult.Item("papername")
                result.cptclass = drresult.Item("cptclass")
                result.fno = drresult.Item("fno")
                result.fid = drresult.Item("fid")
                result.Gj_name = drresult.Item("name")
                result.position = drresult.Item("position")
                If resultCol2.ContainsKey(result.fid & "-" & result.itemid) Then
                    Dim r As ins_compute_result2 = resultCol2(result.fid & "-" & result.itemid)

                    If IsStartWithMinus(r.formula) Then
                        result.formula = drresult.Item("formula") + r.formula
                    Else
                        result.formula = drresult.Item("formula") + "+" + r.formula
                    End If
                    result.result = CDbl(drresult.Item("result")) + r.result
                Else
                    result.formula = drresult.Item("formula")
                    result.result = drresult.Item("result")
                End If

                result.pfid = drresult.Item("pfid")
                result.ps_orderid = drresult.Item("orderid")
                result.value = ""
                result.value_orderid = ""
                result.remark = drresult.Item("remark")
                result.TQD = drresult.Item("TQD")

                ' type is looked up from countitemcol, but DETQD does not read it; only the
                ' presence of the key changes the path.
                If countitemcol.ContainsKey(result.cptclass & result.countitem) Then
                    type = countitemcol.Item(result.cptclass & result.countitem).type
                    Call DETQD(result, type, "", DekResultCol)
                Else
                    DekResultCol.Add(result)
                End If

            ElseIf CsItemcol.Contains(drresult.Item("pid")) Then
                result = CsItemcol.Item(CStr(drresult.Item("pid")))
                result.floorfrom = drresult.Item("floorfrom")
                result.floorto = drresult.Item("floorto")
                result.papername = drresult.Item("papername")
                result.cptclass = drresult.Item("cptclass")
                result.fno = drresult.Item("fno")
                result.fid = drresult.Item("fid")
                result.Gj_name = drresult.Item("name")
                result.position = drresult.Item("position")

                If resultCol2.ContainsKey(result.fid & "-" & result.itemid) Then
                    Dim r As ins_compute_result2 = resultCol2(result.fid & "-" & result.itemid)

                    If IsStartWithMinus(r.formula) Then
                        result.formula = drresult.Item("formula") + r.formula
                    Else
                        result.formula = drresult.Item("formula") + "+" + r.formula
                    End If
                    result.result = CDbl(drresult.Item("result")) + r.result
                Else
                    result.formula = drresult.Item("formula")
                    result.result = drresult.Item("result")
                End If

                result.pfid = drresult.Item("pfid")
                result.ps_orderid = drresult.Item("orderid")
                result.value = ""
                result.value_orderid = ""
                result.remark = drresult.Item("remark")
                result.TQD = drresult.Item("TQD")

                If countitemcol.ContainsKey(result.cptclass & result.countitem) Then
                    type = countitemcol.Item(result.cptclass & result.countitem).type
                    Call DETQD(result, type, "", csdeResultcol)
                Else
                    csdeResultcol.Add(result)
                End If

            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub
    ''' <summary>
    ''' Manual quantity formulas for 定额 and 措施 rows that are present in dekcol, placed on floor
    ''' PubJssClass.SgFloornum; rows with no library pair are skipped.
    ''' </summary>
    Private Sub DeGetSgResult(ByRef sgDekResultCol As Collection, ByRef sgCsdeResultcol As Collection)
        Dim sql As String = "select a.name,b.id,b.qd_no,b.result,b.formula,b.property,b.parent_id, b.parent_qd_no  from pub_cpt_gj a ,pub_cpt_formula b where b.pid=a.id"
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        Dim result As DataResluts
        For Each rdproperty As DataRow In rdset.Tables(0).Rows
            If rdproperty.Item("property") = "定额" Then
                ' By select position, rdproperty(7) is parent_qd_no and rdproperty(2) is qd_no,
                ' giving the same "bill,quota" key format dekcol uses.
                If dekcol.Contains(rdproperty(7) & "," & rdproperty(2)) Then
                    result = dekcol.Item(rdproperty(7) & "," & rdproperty(2))
                    result.Gj_name = rdproperty(0)
                    result.itemid = rdproperty(1)
                    result.floorfrom = PubJssClass.SgFloornum
                    result.floorto = PubJssClass.SgFloornum
                    If rdproperty.Item(3) Is Nothing OrElse rdproperty.Item(3) = "" Then
                        result.result = 0
                    Else
                        result.result = rdproperty(3)
                    End If
                    result.formula = rdproperty(4)
                    result.parent_id = rdproperty(6)
                    result.parent_no = rdproperty(7)
                    result.value = ""
                    result.value_orderid = ""
                    result.pro = "定额"
                    result.cptclass = PubJssClass.sgCptClass
                    result.remark = ""
                    sgDekResultCol.Add(result)

                Else
                    Continue For
                End If
            ElseIf rdproperty.Item("property") = "措施" Then
                If dekcol.Contains(rdproperty(7) & "," & rdproperty(2)) Then
                    result = dekcol.Item(rdproperty(7) & "," & rdproperty(2))
                    result.Gj_name = rdproperty(0)
                    result.itemid = rdproperty(1)
                    result.floorfrom = PubJssClass.SgFloornum
                    result.floorto = PubJssClass.SgFloornum
                    If rdproperty.Item(3) Is Nothing OrElse rdproperty.Item(3) = "" Then
                        result.result = 0
                    Else
                        result.result = rdproperty(3)
                    End If
                    result.formula = rdproperty(4)
                    result.parent_id = rdproperty(6)
                    result.parent_no = rdproperty(7)
                    result.value = ""
                    result.value_orderid = ""
                    result.pro = "措施定额"
                    result.remark = ""
                    result.cptclass = PubJssClass.sgCptClass
                    sgCsdeResultcol.Add(result)

                Else
                    Continue For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears the library collections and the bill, quota and 措施 item collections; CsqdkItemcol,
    ''' CSdekItemcol, countitemcol and the remark maps are not cleared here.
    ''' </summary>
    Private Sub ClearCol()
        qdkcol.Clear()
        dekcol.Clear()
        qdkItemcol.Clear()
        dekItemcol.Clear()
        CsItemcol.Clear()
    End Sub
    ''' <summary>
    ''' 获取自定义构件结果.
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <param name="dicNotShowResultClassname"></param>
    ''' <param name="isQDRule">是否为清单规则</param>
    ''' <param name="swlResultcol"></param>
    ''' <remarks></remarks>
    Sub GetZDYDataResluts(ByVal mode As Integer, ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByVal isQDRule As Boolean, ByRef swlResultcol As Collection, ByRef zdyUnionQdkResultcol As Collection, ByRef zdyUnionDekResultCol As Collection, ByRef zdyUnionCsqdResultcol As Collection, ByRef zdyUnionCsdeResultcol As Collection)
        ' Extra formulas come from a user-defined result2 table chosen by isQDRule. Only mode 0
        ' reads results; other values just rebuild countitemcol before ClearCol.
        Dim dicResult2 As Dictionary(Of String, ins_compute_result2) = New Dictionary(Of String, ins_compute_result2)()
        GetResult2(False, isQDRule, dicResult2)
        Call SetShCol()
        If mode = 0 Then
            Dim zdyqddeCol As New Collection
            Call GetzdyQddeItem(isQDRule, zdyqddeCol)
            ' swlResultcol is replaced with a new Collection, so rows from an earlier call are not
            ' kept; the union collections are added to as passed in.
            swlResultcol = New Collection
            Call GetzdyResult(dicResult2, dicNotShowResultClassname, zdyqddeCol, isQDRule, swlResultcol)
            Call GetZdyUnionResult(isQDRule, zdyUnionQdkResultcol, zdyUnionDekResultCol, zdyUnionCsqdResultcol, zdyUnionCsdeResultcol)
        Else
        End If
        Call ClearCol()
    End Sub

    ''' <summary>
    ''' Loads user-defined detail items from sys_cpt_zdy_detail or its _qd copy as bill rows under
    ''' section 0 named 実物量汇总 with is_cs 0, keyed by id. No library lookup is made, so number, name
    ''' and unit come straight from the detail row. zdyqdItem must not be Nothing because it is
    ''' cleared first.
    ''' </summary>
    Public Sub GetzdyQddeItem(ByVal isQDRule As Boolean, ByRef zdyqdItem As Collection)
        zdyqdItem.Clear()
        Dim sql As String = ""
        If isQDRule Then
            sql = "select id,pid,parent_id,qd_no,qd_name,qd_dw,countitem,property,calcrule from sys_cpt_zdy_detail_qd "
        Else
            sql = "select id,pid,parent_id,qd_no,qd_name,qd_dw,countitem,property,calcrule from sys_cpt_zdy_detail "

        End If
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            Dim result As New DataResluts
            result.fbid = 0
            result.fb_name = "实物量汇总"
            result.fb_orderid = 1
            result.is_cs = 0
            result.qd_no = drpro.Item("qd_no")
            result.qd_na = drpro.Item("qd_name")
            result.dw = drpro.Item("qd_dw")
            result.qd_orderid = drpro.Item("id")
            result.qdde_orderid = 0
            result.parent_no = ""
            result.Parent_name = ""
            result.countitem = ""
            result.itemid = drpro.Item("id")
            result.Gj_id = drpro.Item("pid")
            result.parent_id = result.itemid
            result.parent_no = result.qd_no
            result.pro = "清单"
            result.calcRule = drpro.Item("calcrule")
            result.countitem = drpro.Item("countitem")
            If zdyqdItem.Contains(result.itemid) Then
            Else
                zdyqdItem.Add(result, result.itemid)
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub

    ''' <summary>
    ''' Attaches user-defined result rows to the items in zdyqddeCol by pid. isQDRule picks the _qd
    ''' tables and the mode field picks the Some, Room, Stage or base table. Hidden classes are
    ''' skipped, result2 is merged as in GetResult, and each row is stored under
    ''' parent_id&amp;floorfrom&amp;fno&amp;fid, with a repeated key ignored.
    ''' </summary>
    Public Sub GetzdyResult(ByVal resultCol2 As Dictionary(Of String, ins_compute_result2), ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByVal zdyqddeCol As Collection, ByVal isQDRule As Boolean, ByRef swlResultcol As Collection)
        Dim type As String
        Dim qudanquantityorderid As String = ""
        Dim sql As String = ""
        If isQDRule Then
            Select Case mode
                Case CalculationMode.Some
                    sql = "Select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from  ins_compute_some_zdy_qd_result  order by pid"
                Case CalculationMode.Room
                    sql = "Select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from  ins_compute_room_zdy_qd_result  order by pid"
                Case CalculationMode.Stage
                    sql = "Select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from  ins_compute_stage_zdy_qd_result  order by pid"
                Case Else
                    sql = "Select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from  ins_compute_zdy_qd_result  order by pid"
            End Select
        Else
            Select Case mode
                Case CalculationMode.Some
                    sql = "Select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from  ins_compute_some_zdy_result  order by pid"
                Case CalculationMode.Room
                    sql = "Select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from  ins_compute_room_zdy_result  order by pid"
                Case CalculationMode.Stage
                    sql = "Select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from  ins_compute_stage_zdy_result  order by pid"
                Case Else
                    sql = "Select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from  ins_compute_zdy_result  order by pid"
            End Select
        End If


        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub

        For Each drresult As DataRow In rdset.Tables(0).Rows
            If Not IsDBNull(drresult.Item("cptclass")) AndAlso Not String.IsNullOrWhiteSpace(drresult.Item("cptclass")) Then
                If dicNotShowResultClassname IsNot Nothing AndAlso dicNotShowResultClassname.ContainsKey(drresult.Item("cptclass")) Then
                    Continue For
                End If
            End If

            Dim result As DataResluts
            If zdyqddeCol.Contains(drresult.Item("pid")) Then
                result = zdyqddeCol.Item(CStr(drresult.Item("pid")))
                result.floorfrom = drresult.Item("floorfrom")
                result.floorto = drresult.Item("floorto")
                result.papername = drresult.Item("papername")
                result.cptclass = drresult.Item("cptclass")
                result.fno = drresult.Item("fno")
                result.fid = drresult.Item("fid")
                result.Gj_name = drresult.Item("name")
                result.position = drresult.Item("position")
                If resultCol2.ContainsKey(result.fid & "-" & result.itemid) Then
                    Dim r As ins_compute_result2 = resultCol2(result.fid & "-" & result.itemid)
                    If IsStartWithMinus(r.formula) Then
                        result.formula = drresult.Item("formula") + r.formula
                    Else
                        result.formula = drresult.Item("formula") + "+" + r.formula
                    End If
                    result.result = CDbl(drresult.Item("result")) + r.result
                Else
                    result.formula = drresult.Item("formula")
                    result.result = drresult.Item("result")
                End If
                result.pfid = drresult.Item("pfid")
                result.ps_orderid = drresult.Item("orderid")
                result.value = ""
                result.value_orderid = ""
                result.remark = drresult.Item("remark")
                result.TQD = drresult.Item("TQD")

                If swlResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    Continue For
                End If

                ' countitemcol only decides whether the row goes through QdTQD, which fills value
                ' from TQD; both paths store it under the same bill key.
                If countitemcol.ContainsKey(result.cptclass & result.countitem) Then
                    type = countitemcol.Item(result.cptclass & result.countitem).type
                    Call QdTQD(result, type, swlResultcol)
                Else
                    swlResultcol.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub


    ''' <summary>
    ''' 获取自动清单定额的结果
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <param name="dicNotShowResultClassname"></param>
    ''' <param name="qdkResultcol"></param>
    ''' <param name="DekResultCol"></param>
    ''' <param name="csqdResultcol"></param>
    ''' <param name="csdeResultcol"></param>
    ''' <param name="sgQdkResultcol"></param>
    ''' <param name="sgDekResultCol"></param>
    ''' <param name="sgCsqdResultcol"></param>
    ''' <param name="sgCsdeResultcol"></param>
    Public Sub GetDataResluts_AutoQDDE(ByVal mode As Integer, ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByRef qdkResultcol As Collection, ByRef DekResultCol As Collection, ByRef csqdResultcol As Collection, ByRef csdeResultcol As Collection,
           ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, ByRef sgCsqdResultcol As Collection, ByRef sgCsdeResultcol As Collection, ByRef unionQdkResultcol As Collection, ByRef unionDekResultCol As Collection, ByRef unionCsqdResultcol As Collection, ByRef unionCsdeResultcol As Collection)
        ' dicResult2 stays empty because GetResult2 is not called here, so no extra formula is
        ' merged into auto results.
        Dim dicResult2 As Dictionary(Of String, ins_compute_result2) = New Dictionary(Of String, ins_compute_result2)()
        Call SetShCol()
        If mode = 0 Then
            Call GetPub_qdk(True)
            Call Getpub_dek(True)

            Call GetQdItem(True) '获取项目的清单项.
            Dim unmatchedQdItem As Collection = Nothing
            ' Must follow GetQdItem: new placeholder ids continue after the largest id in
            ' qdkItemcol, and template rows whose pair GetQdItem recorded in m_dicMatchedQdNo are
            ' skipped.
            Call Me.GetUnmatchedQdItem(unmatchedQdItem) '获取自动清单定额添加的清单项.

            Call GetDEItem(True) '获取项目中绑定的定额项.
            Dim unmatcheddeItem As Collection = Nothing
            ' Needs qdkItemcol for each template quota's parent and dekItemcol for the starting
            ' id, so it comes after GetDEItem.
            Call GetUnmatchedDEItem(unmatcheddeItem) '获取自动清单定额添加的定额项.

            Call GetCSQdItem(True) '获取项目中绑定的措施清单项.
            Dim unmatchedCSQdkItem As Collection = Nothing
            Call GetUnmatchedCSQdItem(unmatchedCSQdkItem) '获取自动清单定额添加的措施清单项.

            Call GetCSDEItem(True) '获取项目中绑定的措施定额项.
            Dim unmatchedCSDEItem As Collection = Nothing
            Call GetUnmatchedCSDEItem(unmatchedCSDEItem) '获取自动清单定额添加的措施定额项.

            '获取项目中的绑定过的构件结果.
            Call GetResult(dicResult2, dicNotShowResultClassname, True, qdkResultcol, DekResultCol, csqdResultcol, csdeResultcol)
            '获取手工量结果.
            Call GetSgResult(sgQdkResultcol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultcol)

            '获取自动清单定额添加的结果.
            Call GetUnmatchedResult(unmatchedQdItem, qdkResultcol)
            ' Placeholder rows for unmatched items are appended after the real results without
            ' keys, so they never trip the duplicate checks the result readers use.
            Call GetUnmatchedResult(unmatcheddeItem, DekResultCol)
            Call GetUnmatchedResult(unmatchedCSQdkItem, csqdResultcol)
            Call GetUnmatchedResult(unmatchedCSDEItem, csdeResultcol)
        Else
            Call GetPub_qdk(True)
            Call Getpub_dek(True)

            Call DeGetDeItem(True)
            Call DeGetCsItem(True)
            Call DeGetResult(dicResult2, True, DekResultCol, csdeResultcol)
            Call DeGetSgResult(sgDekResultCol, sgCsdeResultcol)
        End If
        Call ClearCol()
    End Sub

    ''' <summary>
    ''' 获取自动清单定额家具的结果
    ''' </summary>
    ''' <param name="mode">0:汇总模式 1:分开模式 </param>
    ''' <param name="dicNotShowResultClassname">不显示的构件类型 </param>
    ''' <param name="colDQResult"></param>
    ''' <param name="colDQFCResult"></param>
    ''' <param name="colZNMSResult"></param>
    ''' <param name="colMPResult"></param>
    ''' <param name="colMTResult"></param>
    ''' <param name="colWQResult"></param>
    ''' <param name="colZNSDBResult"></param>
    ''' <param name="colZTWYResult"></param>
    ''' <remarks></remarks>
    Public Sub GetDataResluts_AutoQDDE_Furniture(ByVal mode As Integer, ByVal dicNotShowResultClassname As Dictionary(Of String, String),
                                                 ByRef colDQResult As Collection, ByRef colDQFCResult As Collection,
                                                 ByRef colJJResult As Collection, ByRef colZNMSResult As Collection, ByRef colMPResult As Collection,
                                                 ByRef colMTResult As Collection, ByRef colWQResult As Collection, ByRef colZNSDBResult As Collection, ByRef colZTWYResult As Collection, ByRef colFireExtResult As Collection)
        ' Loads the auto result table once and reuses it for every furniture group. dicResult2 is
        ' an empty Collection, so no extra formula is merged; when the DataSet is missing the
        ' method returns before ClearCol.
        Dim dicResult2 As Collection = New Collection()
        Call SetShCol()
        Dim ds As DataSet = GetResultDataSet(True)
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then
            Exit Sub
        End If
        If mode = 0 Then
            Call GetPub_qdk(True)
            Call Getpub_dek(True)


            Dim colDeQdkItem As New Collection()
            ' Each group is chosen by passing its number as the is_cs value of pub_qdk rows: 2, 3,
            ' 4, 6, 7, 8, 9, 10 and 12 here, while the rail entry uses 11.
            Call GetFurnitureItem(2, colDeQdkItem) '获取得器件的清单项
            Dim colUnmatchedDeQdkItem As New Collection()
            ' Needs the group's bound items for the starting id and the pairs GetFurnitureItem
            ' recorded, so it runs right after it.
            Call GetUnmatchedFurnitureItem(2, colDeQdkItem, colUnmatchedDeQdkItem) '获取自动清单定额添加的清单项.

            Dim colDeQdkFcItem As New Collection()
            Call GetFurnitureItem(3, colDeQdkFcItem) '获取得器件的清单项
            Dim colUnmatchedDeQdkFcItem As New Collection()
            Call GetUnmatchedFurnitureItem(3, colDeQdkFcItem, colUnmatchedDeQdkFcItem) '获取自动清单定额添加的清单项.

            Dim collnQdkItem As New Collection()
            Call GetFurnitureItem(4, collnQdkItem) '获取净距的清单项
            Dim colUnmatchedlnQdkItem As New Collection()
            Call GetUnmatchedFurnitureItem(4, collnQdkItem, colUnmatchedlnQdkItem) '获取自动清单定额添加的清单项.

            Dim collnQdkItemSZ As New Collection()
            Call GetFurnitureItem(6, collnQdkItemSZ) '获取综合布线盒的清单项
            Dim colUnmatchedSZQdkItem As New Collection()
            Call GetUnmatchedFurnitureItem(6, collnQdkItemSZ, colUnmatchedSZQdkItem) '获取自动清单定额添加的清单项.

            Dim collnQdkItemMP As New Collection()
            Call GetFurnitureItem(7, collnQdkItemMP) '获取母排的清单项
            Dim colUnmatchedMPQdkItem As New Collection()
            Call GetUnmatchedFurnitureItem(7, collnQdkItemMP, colUnmatchedMPQdkItem) '获取自动清单定额添加的清单项.

            Dim collnQdkItemMT As New Collection()
            Call GetFurnitureItem(8, collnQdkItemMT) '获取母线槽
            Dim colUnmatchedMTQdkItem As New Collection()
            Call GetUnmatchedFurnitureItem(8, collnQdkItemMT, colUnmatchedMTQdkItem) '获取自动清单定额添加的清单项.


            Dim collnQdkItemWQ As New Collection()
            Call GetFurnitureItem(9, collnQdkItemWQ) '获取墙壁插座的清单项
            Dim colUnmatchedWQQdkItem As New Collection()
            Call GetUnmatchedFurnitureItem(9, collnQdkItemWQ, colUnmatchedWQQdkItem) '获取自动清单定额添加的清单项.

            Dim collnQdkItemZNSDB As New Collection()
            Call GetFurnitureItem(10, collnQdkItemZNSDB) '获取智能数字配电箱的清单项
            Dim colUnmatchedZNSDBQdkItem As New Collection()
            Call GetUnmatchedFurnitureItem(10, collnQdkItemZNSDB, colUnmatchedZNSDBQdkItem) '获取自动清单定额添加的清单项.

            Dim collnQdkItemZTWY As New Collection()
            Call GetFurnitureItem(12, collnQdkItemZTWY) '获取智能公共广播设备的清单项
            Dim colUnmatchedZTWYQdkItem As New Collection()
            Call GetUnmatchedFurnitureItem(12, collnQdkItemZTWY, colUnmatchedZTWYQdkItem) '获取自动清单定额添加的清单项.

            '获取项目中的绑定过的构件结果.
            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, colDeQdkItem, colDQResult)
            ' Placeholder rows for this group's unmatched template items go after its bound
            ' results.
            Call GetUnmatchedResult(colUnmatchedDeQdkItem, colDQResult)

            ' The same ds is passed to every group; each call keeps only rows whose pid is in its
            ' own item collection.
            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, colDeQdkFcItem, colDQFCResult)
            Call GetUnmatchedResult(colUnmatchedDeQdkFcItem, colDQFCResult)

            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, collnQdkItem, colJJResult)
            Call GetUnmatchedResult(colUnmatchedlnQdkItem, colJJResult)

            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, collnQdkItemSZ, colZNMSResult)
            Call GetUnmatchedResult(colUnmatchedSZQdkItem, colZNMSResult)

            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, collnQdkItemMP, colMPResult)
            Call GetUnmatchedResult(colUnmatchedMPQdkItem, colMPResult)

            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, collnQdkItemMT, colMTResult)
            Call GetUnmatchedResult(colUnmatchedMTQdkItem, colMTResult)

            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, collnQdkItemWQ, colWQResult)
            Call GetUnmatchedResult(colUnmatchedWQQdkItem, colWQResult)

            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, collnQdkItemZNSDB, colZNSDBResult)
            Call GetUnmatchedResult(colUnmatchedZNSDBQdkItem, colZNSDBResult)

            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, collnQdkItemZTWY, colZTWYResult)
            Call GetUnmatchedResult(colUnmatchedZTWYQdkItem, colZTWYResult)
        Else
            Call GetPub_qdk(True)
            Call Getpub_dek(True)
            Call DeGetDeItem(True)
            Call DeGetCsItem(True)
        End If
        Call ClearCol()
    End Sub
    ''' <summary>
    ''' Returns whatever QueryInterfacePara left in ds, which callers check for Nothing or zero
    ''' tables. Unlike GetResult it ignores the mode field and uses only the base or _auto result
    ''' table.
    ''' </summary>
    Private Function GetResultDataSet(ByVal isAutoQDDE As Boolean) As DataSet
        Dim sql1 As String = ""
        If isAutoQDDE Then
            sql1 = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from ins_compute_result_auto order by pid"
        Else
            sql1 = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from ins_compute_result order by pid"
        End If

        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql1, ds, "查询计算项目表不成功！")
        Return ds
    End Function
    ''' <summary>
    ''' Binds auto item-detail rows whose library bill has is_cs equal to flagIndex, read from
    ''' pub_qdk rather than the _tj copy. Each match gets its item fields, a user sort value from
    ''' GetUserSort (one query per item) and is stored by item id, and its number prefix and bill
    ''' name are recorded whether or not the auto flag was set elsewhere.
    ''' </summary>
    Public Sub GetFurnitureItem(ByVal flagIndex As Integer, ByRef colQdkItem As Collection)
        '获取得器件的清单项
        colQdkItem.Clear()
        Dim sql As String = ""
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from pub_cpt_item_detail_auto a, pub_qdk b " &
                " where b.is_cs=" & flagIndex & " and a.property='清单' and a.qd_no=b.qd_no  "
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If qdkcol.Contains(drpro.Item("qd_no")) Then
                Dim result As DataResluts = qdkcol.Item(drpro.Item("qd_no"))
                result.itemid = drpro.Item(0)
                result.Gj_id = drpro.Item(1)
                result.parent_id = result.itemid
                result.parent_no = result.qd_no
                result.pro = "清单"
                result.calcRule = drpro.Item("calcrule")
                result.countitem = drpro.Item("countitem")
                ' userSort stays "0" when the bill has no 序号 feature row.
                Dim itemUserSort As String = "0"
                Call GetUserSort(result, itemUserSort)
                result.userSort = itemUserSort

                If colQdkItem.Contains(result.itemid) Then
                Else
                    colQdkItem.Add(result, result.itemid)
                End If

                Dim arrQD As String = drpro.Item("qd_no").ToString.Substring(0, drpro.Item("qd_no").ToString.Length - 3)
                Dim arrQDName As String = result.qd_na
                Dim tmpQdNO As String = arrQD & arrQDName
                If Not m_dicMatchedQdNo.ContainsKey(tmpQdNO) Then
                    m_dicMatchedQdNo.Add(tmpQdNO, tmpQdNO)
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub

    ''' <summary>
    ''' Placeholder items for template rows of one is_cs group whose pair was not recorded during
    ''' binding. Ids continue after the largest in colItem, so they do not clash with bound items;
    ''' rows whose number is not in qdkcol are skipped without using an id.
    ''' </summary>
    Public Sub GetUnmatchedFurnitureItem(ByVal flagIndex As Integer, ByVal colItem As Collection, ByRef colUnmatchedItem As Collection)
        colUnmatchedItem = New Collection()
        Dim sql As String = ""
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from sys_zdy_template_detail a, pub_qdk b " &
                 " where b.is_cs=" & flagIndex & " and a.property='清单' and a.qd_no=b.qd_no  "
        Dim maxItemId As Integer = GetMaxItemId(colItem)
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If IsContainQdNo(m_dicMatchedQdNo, drpro.Item("qd_no"), drpro.Item("qd_name")) Then
                Continue For
            End If

            If qdkcol.Contains(drpro.Item("qd_no")) Then
                maxItemId = maxItemId + 1
                Dim result As DataResluts = qdkcol.Item(drpro.Item("qd_no"))
                result.itemid = maxItemId
                result.Gj_id = drpro.Item(1)
                result.parent_id = result.itemid
                result.parent_no = result.qd_no
                result.pro = "清单"
                result.calcRule = drpro.Item("calcrule")
                result.countitem = drpro.Item("countitem")
                Dim itemUserSort As String = "0"
                Call GetUserSort(result, itemUserSort)
                result.userSort = itemUserSort
                If colUnmatchedItem.Contains(result.itemid) Then
                Else
                    colUnmatchedItem.Add(result, result.itemid)
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub

    ''' <summary>
    ''' Looks up the 序号 feature of the item's bill number in sys_qd_xmtz2 and writes tz_nr to
    ''' userSort. With several rows the last one wins; with none, or a failed query, userSort keeps
    ''' the value passed in. A Nothing qd_no is treated as empty and single quotes are doubled
    ''' before the number goes into the SQL text.
    ''' </summary>
    Public Sub GetUserSort(ByVal qditem As DataResluts, ByRef userSort As String)
        Dim sql As String = ""
        sql = String.Format("select tz_nr from sys_qd_xmtz2  where fx_no = '{0}  ' and tz_na ='序号' ", If(qditem.qd_no, "").Replace("'", "''"))
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            userSort = drpro.Item("tz_nr")
        Next

        rdset.Dispose()
        rdset = Nothing
    End Sub


    ''' <summary>
    ''' Runs AddResult for every row of ds whose cptclass is not hidden; rows whose pid is not in
    ''' colDqQdkItem add nothing. ds.Dispose is called after the loop.
    ''' </summary>
    Public Sub GetFurnitureResult(ByVal resultCol2 As Collection, ByVal isAutoQDDE As Boolean, ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByVal ds As DataSet,
           ByVal colDqQdkItem As Collection, ByRef colDQResult As Collection)

        '获取得器件的结果
        Dim sql1 As String = ""
        For Each drresult As DataRow In ds.Tables(0).Rows
            If Not IsDBNull(drresult.Item("cptclass")) AndAlso Not String.IsNullOrWhiteSpace(drresult.Item("cptclass")) Then
                If dicNotShowResultClassname IsNot Nothing AndAlso dicNotShowResultClassname.ContainsKey(drresult.Item("cptclass")) Then
                    Continue For
                End If
            End If
            AddResult(resultCol2, New DataResluts, drresult, colDqQdkItem, colDQResult)
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' Same attach-and-add steps as the bill branch of GetResult, except that resultCol2 is a
    ''' Collection keyed "fid-itemid" and the result argument is replaced by the item found for the
    ''' row's pid. When the output already holds the bill key for that floor, fno and fid, the row
    ''' is dropped.
    ''' </summary>
    Private Sub AddResult(ByVal resultCol2 As Collection, ByVal result As DataResluts, ByVal row As DataRow, ByVal colQdkItem As Collection, ByRef colResult As Collection)
        If colQdkItem.Contains(row.Item("pid")) Then
            result = colQdkItem.Item(row.Item("pid"))
            result.floorfrom = row.Item("floorfrom")
            result.floorto = row.Item("floorto")
            result.papername = row.Item("papername")
            result.cptclass = row.Item("cptclass")
            result.fno = row.Item("fno")
            result.fid = row.Item("fid")
            result.Gj_name = row.Item("name")
            result.position = row.Item("position")
            If resultCol2.Contains(result.fid & "-" & result.itemid) Then
                Dim r As ins_compute_result2 = resultCol2(result.fid & "-" & result.itemid)
                If IsStartWithMinus(r.formula) Then
                    result.formula = row.Item("formula") + r.formula
                Else
                    result.formula = row.Item("formula") + "+" + r.formula
                End If
                result.result = CDbl(row.Item("result")) + r.result
            Else
                result.formula = row.Item("formula")
                result.result = row.Item("result")
            End If
            result.pfid = row.Item("pfid")
            result.ps_orderid = row.Item("orderid")
            result.value = ""
            result.value_orderid = ""
            Dim remark As String = row.Item("remark")
            If Not remark.Contains("增加层数") Then
                Dim uniqueKey As String = result.parent_id.ToString() & "," & result.fid.ToString
                If addfloorcol.ContainsKey(uniqueKey) Then
                    remark &= " " & addfloorcol(uniqueKey)
                End If
            End If
            result.remark = remark
            result.TQD = row.Item("TQD")
            If colResult.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                Exit Sub
            End If
            Call QdTQD(result, "", colResult)
            If Not colResult.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                colResult.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取自动清单定额的轨道结果
    ''' </summary>
    ''' <param name="mode">0:汇总模式 1:分开模式 </param>
    ''' <param name="dicNotShowResultClassname">不显示的构件类型 </param>
    ''' <param name="colRailResult"></param>
    ''' <remarks></remarks>
    Public Sub GetDataResluts_AutoQDDE_Rail(ByVal mode As Integer, ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByRef colRailResult As Collection)
        Dim dicResult2 As Collection = New Collection
        Call SetShCol()
        Dim ds As DataSet = GetResultDataSet(True)
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then
            Exit Sub
        End If
        If mode = 0 Then
            Call GetPub_qdk(True)
            Call Getpub_dek(True)

            Dim colRailQdkItem As New Collection()
            Call GetFurnitureItem(11, colRailQdkItem) '获取轨道的清单项
            Dim colUnmatchedRailQdkItem As New Collection()
            Call GetUnmatchedFurnitureItem(11, colRailQdkItem, colUnmatchedRailQdkItem) '轨道母线的工程量.

            '获取项目中的绑定过的构件结果.
            Call GetFurnitureResult(dicResult2, True, dicNotShowResultClassname, ds, colRailQdkItem, colRailResult)
            Call GetUnmatchedResult(colUnmatchedRailQdkItem, colRailResult)
        Else
            Call GetPub_qdk(True)
            Call Getpub_dek(True)

            Call DeGetDeItem(True)
            Call DeGetCsItem(True)
        End If
        Call ClearCol()
    End Sub

#Region "工程反馈序号维护"
    ''获取序号维护的自定义工程量.
    Public Sub GetStageRationData(ByVal isZdy As Boolean, ByVal isQDRule As Boolean, ByRef dicStageRationData As Dictionary(Of String, Dictionary(Of String, Collection)))
        ' Groups stage ration rows as classname & itemName, then materialNo, then a Collection of
        ' StageRationData; classname "Beam", itemName "Form" and materialNo "M01" land in
        ' dic("BeamForm")("M01"). The table is ins_stage_ration, or for user-defined data one of
        ' its two zdy copies chosen by isQDRule.
        dicStageRationData = New Dictionary(Of String, Dictionary(Of String, Collection))
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        If isZdy Then
            If isQDRule Then
                strSql = "select * from ins_stage_ration_zdy_qd"
            Else
                strSql = "select * from ins_stage_ration_zdy"
            End If
           
        Else
            strSql = "select * from ins_stage_ration"
        End If
        
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, ds, "查询计算项目表不成功！") Then
            Exit Sub
        End If

        Dim dic1 As Dictionary(Of String, Collection) = Nothing
        Dim col1 As Collection = Nothing
        ' Each column is cast straight to its type, so a DBNull in any of them makes the
        ' assignment throw; rows keep query order inside each Collection.
        For Each row As DataRow In ds.Tables(0).Rows
            Dim rationId As Integer = row.Item("id")
            Dim classname As String = row.Item("classname")
            Dim itemName As String = row.Item("itemName")
            Dim materialId As Integer = row.Item("materialID")
            Dim materialCatalogID As Integer = row.Item("materialCatalogID")
            Dim materialNo As String = row.Item("materialNo")
            Dim materialName As String = row.Item("materialName")
            Dim rationId1 As Integer = row.Item("rationID")
            Dim rationNo As String = row.Item("rationNo")
            Dim rationName As String = row.Item("rationName")
            Dim rationStander As String = row.Item("rationStander")
            Dim rationUnit As String = row.Item("rationUnit")
            Dim rationTransformValue As Double = row.Item("rationValue")
            Dim rationLoss As String = row.Item("rationLoss")
            Dim rationSum As Double = row.Item("rationSum")
            Dim rationFormula As String = row.Item("rationFormula")
            Dim rationParentId As Integer = row.Item("rationParentId")
            Dim stageRationData As New StageRationData()
            stageRationData.id = rationId
            stageRationData.classname = classname
            stageRationData.itemName = itemName
            stageRationData.materialID = materialId
            stageRationData.materialCatalogID = materialCatalogID
            stageRationData.materialNo = materialNo
            stageRationData.materialName = materialName
            stageRationData.rationID = rationId1
            stageRationData.rationNo = rationNo
            stageRationData.rationName = rationName
            stageRationData.rationStander = rationStander
            stageRationData.rationUnit = rationUnit
            stageRationData.rationTransformValue = rationTransformValue
            stageRationData.rationLoss = rationLoss
            stageRationData.rationSum = rationSum
            stageRationData.rationFormula = rationFormula
            stageRationData.rationParentId = rationParentId
            If dicStageRationData.ContainsKey(classname & itemName) Then
                dic1 = dicStageRationData(classname & itemName)
            Else
                dic1 = New Dictionary(Of String, Collection)
                dicStageRationData.Add(classname & itemName, dic1)
            End If
            If dic1.ContainsKey(materialNo) Then
                col1 = dic1(materialNo)
            Else
                col1 = New Collection
                dic1.Add(materialNo, col1)
            End If
            col1.Add(stageRationData)

        Next
        ds.Dispose()
        ds = Nothing
    End Sub
#End Region
#Region "获取匹配后清单定额添加的结果"
    ''获取未匹配的清单数据.
    Public Sub GetUnmatchedQdItem(ByRef colUnmatchedQdkItem As Collection)
        ' Builds placeholder bill items for non-measure template rows (sys_zdy_template_detail)
        ' whose number prefix and name were not matched by GetQdItem. New ids continue after the
        ' largest in qdkItemcol: ids 3 and 9 there give 10, 11 and so on. Template rows whose
        ' number is not in qdkcol are skipped without using an id.
        colUnmatchedQdkItem = New Collection()
        '获取未匹配的清单数据.
        Dim sql As String = ""
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from sys_zdy_template_detail a, pub_qdk_tj b " &
               " where b.is_cs<>1 and a.property='清单' and a.qd_no=b.qd_no  "
        Dim maxItemId As Integer = GetMaxItemId(qdkItemcol)

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If IsContainQdNo(m_dicMatchedQdNo, drpro.Item("qd_no"), drpro.Item("qd_name")) Then
                Continue For
            End If

            If qdkcol.Contains(drpro.Item("qd_no")) Then
                maxItemId = maxItemId + 1
                Dim result As DataResluts = qdkcol.Item(drpro.Item("qd_no"))
                result.itemid = maxItemId
                result.Gj_id = drpro.Item(1)
                result.parent_id = result.itemid
                result.parent_no = result.qd_no
                result.pro = "清单"
                result.calcRule = drpro.Item("calcrule")
                result.countitem = drpro.Item("countitem")
                If colUnmatchedQdkItem.Contains(result.itemid) Then
                Else
                    colUnmatchedQdkItem.Add(result, result.itemid)
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing

    End Sub
    ''获取自动清单定额添加的定额数据.
    Sub GetUnmatchedDEItem(ByRef colUnmatcheddekItem As Collection)
        ' Placeholder quotas from the template: a row counts only when its parent_id is a bound
        ' bill item in qdkItemcol and the "bill number,quota number" pair is in dekcol; ids
        ' continue after the largest in dekItemcol. The skip test uses the quota row's own number
        ' and name.
        colUnmatcheddekItem = New Collection
        Dim sql As String = ""
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from sys_zdy_template_detail a,pub_qdk_tj b,pub_dek_tj c" &
              " where b.is_cs<>1 and  a.property='定额' and a.qd_no=c.de_no and c.fx_no=b.qd_no"
        Dim maxItemId As Integer = GetMaxItemId(dekItemcol)

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If IsContainQdNo(m_dicMatchedQdNo, drpro.Item("qd_no"), drpro.Item("qd_name")) Then
                Continue For
            End If

            If qdkItemcol.Contains(drpro.Item("parent_id")) Then
                Dim QDitem As DataResluts = qdkItemcol.Item(CStr(drpro.Item("parent_id")))
                Dim result As DataResluts
                If dekcol.Contains(QDitem.qd_no & "," & drpro.Item("qd_no")) Then
                    maxItemId = maxItemId + 1
                    result = dekcol.Item(QDitem.qd_no & "," & drpro.Item("qd_no"))
                    result.itemid = maxItemId
                    result.parent_id = drpro.Item("parent_id")
                    result.countitem = drpro.Item("countitem")
                    result.pro = "定额"
                    result.calcRule = drpro.Item("calcrule")
                    If colUnmatcheddekItem.Contains(result.itemid) Then
                    Else
                        colUnmatcheddekItem.Add(result, result.itemid)
                    End If
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub
    ''' <summary>
    ''' Measure bill counterpart of GetUnmatchedQdItem: template rows with is_cs = 1, ids continuing
    ''' after the largest in CsqdkItemcol, pro set to 措施清单.
    ''' </summary>
    Public Sub GetUnmatchedCSQdItem(ByRef colUnmatchedCSQdItem As Collection)
        colUnmatchedCSQdItem = New Collection()
        Dim sql As String = ""
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from sys_zdy_template_detail a, pub_qdk_tj b  " &
                  "where b.is_cs=1 and a.property='清单' and a.qd_no=b.qd_no  "
        Dim maxItemId As Integer = GetMaxItemId(CsqdkItemcol)

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If IsContainQdNo(m_dicMatchedQdNo, drpro.Item("qd_no"), drpro.Item("qd_name")) Then
                Continue For
            End If

            If qdkcol.Contains(drpro.Item("qd_no")) Then
                maxItemId = maxItemId + 1
                Dim result As DataResluts = qdkcol.Item(drpro.Item("qd_no"))
                result.itemid = maxItemId
                result.Gj_id = drpro.Item(1)
                result.parent_id = result.itemid
                result.parent_no = result.qd_no
                result.pro = "措施清单"
                result.calcRule = drpro.Item("calcrule")
                result.countitem = drpro.Item("countitem")
                If colUnmatchedCSQdItem.Contains(result.itemid) Then
                Else
                    colUnmatchedCSQdItem.Add(result, result.itemid)
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub
    '获取自动清单定额添加的措施定额数据.
    Public Sub GetUnmatchedCSDEItem(ByRef colUnmatchedCSDEItem As Collection)
        ' Measure quota counterpart of GetUnmatchedDEItem: the parent must be a bound measure bill
        ' in CsqdkItemcol, ids continue after the largest in CSdekItemcol, and pro is 措施定额.
        colUnmatchedCSDEItem = New Collection()
        Dim sql As String = ""
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property,calcrule from sys_zdy_template_detail a,pub_qdk_tj b,pub_dek_tj c" &
              " where b.is_cs=1 and  a.property='定额' and a.qd_no=c.de_no and c.fx_no=b.qd_no"
        Dim maxItemId As Integer = GetMaxItemId(CSdekItemcol)

        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then Exit Sub
        For Each drpro As DataRow In rdset.Tables(0).Rows
            If IsContainQdNo(m_dicMatchedQdNo, drpro.Item("qd_no"), drpro.Item("qd_name")) Then
                Continue For
            End If
            
            If CsqdkItemcol.Contains(drpro.Item("parent_id")) Then
                Dim QDitem As DataResluts = CsqdkItemcol.Item(CStr(drpro.Item("parent_id")))
                Dim result As DataResluts
                If dekcol.Contains(QDitem.qd_no & "," & drpro.Item("qd_no")) Then
                    maxItemId = maxItemId + 1
                    result = dekcol.Item(QDitem.qd_no & "," & drpro.Item("qd_no"))
                    result.itemid = maxItemId
                    result.parent_id = drpro.Item("parent_id")
                    result.countitem = drpro.Item("countitem")
                    result.pro = "措施定额"
                    result.calcRule = drpro.Item("calcrule")
                    If colUnmatchedCSDEItem.Contains(result.itemid) Then
                    Else
                        colUnmatchedCSDEItem.Add(result, result.itemid)
                    End If
                End If
            End If
        Next
        rdset.Dispose()
        rdset = Nothing
    End Sub

    ''' <summary>
    ''' Returns True, meaning skip the row, for a blank number; otherwise drops the last three
    ''' characters and appends the name, so "010101001" with "Excavation" gives "010101Excavation",
    ''' and reports whether that text was recorded during binding.
    ''' </summary>
    Private Function IsContainQdNo(ByVal dicMatchedQdNO As Dictionary(Of String, String), ByVal qdNo As String, ByVal qdName As String) As Boolean
        If String.IsNullOrWhiteSpace(qdNo) Then
            Return True
        End If

        If dicMatchedQdNO.ContainsKey(qdNo.Substring(0, qdNo.Length - 3) & qdName) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Largest itemid in the collection, or 1 when it is Nothing or empty, so the first new id is
    ''' then 2; callers add 1 before each use. Ids 4, 11 and 7 return 11, and the next new item gets
    ''' 12.
    ''' </summary>
    Private Function GetMaxItemId(ByVal colItem As Collection) As Integer
        If colItem Is Nothing OrElse colItem.Count = 0 Then
            Return 1
        End If
        Dim itemMaxId As Integer = Integer.MinValue
        For Each item As DataResluts In colItem
            itemMaxId = Math.Max(item.itemid, itemMaxId)
        Next
        Return itemMaxId
    End Function
    ''' <summary>
    ''' Turns each unmatched item into a zero-quantity placeholder row and appends it to colResult
    ''' without a key, so repeated items are all kept.
    ''' </summary>
    Public Sub GetUnmatchedResult(ByVal colUnmatchedItem As Collection, ByRef colResult As Collection)
        For Each item As DataResluts In colUnmatchedItem
            Dim result As DataResluts = item
            ' Every placeholder gets floor "100", ps_orderid 100, cptclass 点构件 and result 0, with
            ' drawing, formula, remark and TQD left empty.
            result.floorfrom = "100"
            result.floorto = "100"
            result.papername = ""
            result.cptclass = "点构件"
            result.fno = 0
            result.fid = 0
            result.Gj_name = ""
            result.position = ""
            result.formula = ""
            result.result = 0
            result.pfid = 0
            result.ps_orderid = 100
            result.value = ""
            result.value_orderid = ""
            result.remark = ""
            result.TQD = ""
            result.Parent_name = ""
            colResult.Add(result)
        Next
    End Sub
#End Region
    ''' <summary>
    ''' True only when the first character is "-"; Nothing or empty returns False, so a merge with
    ''' an empty extra formula still adds "+".
    ''' </summary>
    Public Function IsStartWithMinus(ByVal content As String) As Boolean

        If content Is Nothing OrElse content.Length = 0 Then
            Return False
        End If
        Dim minus As String = content.Substring(0, 1)
        If minus.CompareTo("-") = 0 Then
            Return True
        End If

        Return False
    End Function


    ''获取构件对应的分类信息
    Public Function GetClassnameMapInformation() As Dictionary(Of String, List(Of MapInformation))
        ' Groups class-map captions by type name into lists of MapInformation(typename, caption),
        ' skipping rows where either value is blank. A failed query returns Nothing, while a query
        ' with no rows returns an empty dictionary.
        Dim sql As String = "select a.typename,b.caption from pub_cpt_class as a ,pub_cpt_class_map as b where a.id=b.pid"
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then
            Return Nothing
        End If
        Dim dicMapInformations As New Dictionary(Of String, List(Of MapInformation))
        Dim listMapInformations As List(Of MapInformation) = Nothing
        Dim mapInformation As MapInformation = Nothing
        For Each row As DataRow In rdset.Tables(0).Rows
            If row.Item("typename") Is Nothing OrElse String.IsNullOrWhiteSpace(row.Item("typename")) _
            OrElse row.Item("caption") Is Nothing OrElse String.IsNullOrWhiteSpace(row.Item("caption")) Then
                Continue For
            End If
            If Not dicMapInformations.ContainsKey(row.Item("typename")) Then
                listMapInformations = New List(Of MapInformation)
                dicMapInformations.Add(row.Item("typename"), listMapInformations)
            Else
                listMapInformations = dicMapInformations.Item(row.Item("typename"))
            End If
            mapInformation = New MapInformation(row.Item("typename"), row.Item("caption"))
            listMapInformations.Add(mapInformation)
        Next
        Return dicMapInformations
    End Function
    Public Function GetMapTypeClassnameInformation() As Dictionary(Of MapInformation, MapInformation)
        ' Same rows as GetClassnameMapInformation, but each (typename, caption) pair is stored as
        ' its own key and value; whether two pairs with the same text count as one depends on how
        ' the dictionary compares MapInformation instances.
        Dim sql As String = "select a.typename,b.caption from pub_cpt_class as a ,pub_cpt_class_map as b where a.id=b.pid"
        Dim rdset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, rdset, "查询计算项目表不成功！") Then
            Return Nothing
        End If
        Dim dicMapInformation As New Dictionary(Of MapInformation, MapInformation)
        Dim mapInformation As MapInformation = Nothing
        For Each row As DataRow In rdset.Tables(0).Rows
            If row.Item("typename") Is Nothing OrElse String.IsNullOrWhiteSpace(row.Item("typename")) _
            OrElse row.Item("caption") Is Nothing OrElse String.IsNullOrWhiteSpace(row.Item("caption")) Then
                Continue For
            End If
            mapInformation = New MapInformation(row.Item("typename"), row.Item("caption"))
            If Not dicMapInformation.ContainsKey(mapInformation) Then
                dicMapInformation.Add(mapInformation, mapInformation)
            End If

        Next
        Return dicMapInformation
    End Function
    ''' <summary>
    ''' Values start at 1, so Qdde, the default of the mode field, falls to the Case Else branch of
    ''' each mode switch in this class.
    ''' </summary>
    Public Enum CalculationMode
        Qdde = 1
        Some = 2
        Room = 3
        Stage = 4
    End Enum
End Class
