' Loads bill and quota library entries, calculation item details and computed results from the
' database, and sorts them into the result collections a calculation report's catalogue is built
' from. GetDataResluts is the entry point. It loads the lookup tables, then the library
' collectors, then the item collectors keyed by item id. Finally it walks the ins_compute_result
' rows and attaches each one to the item whose id equals its pid. Mode 0 builds bill, quota,
' measure-bill and measure-quota results; any other mode builds only quota and measure-quota
' results. The loaders share private collections that later steps read, so they must run in the
' order GetDataResluts uses.
Imports Func

Public Class GetDataClass
    ''' <summary>
    ''' Keyed by class followed directly by countitem, with no separator. For example, class "C1"
    ''' and countitem "7" give "C17". Each value is a CptType whose type selects an entry in
    ''' floorValueCol.
    ''' </summary>
    Private countitemcol As New Collection '计算项目分类的收集器
    ''' <summary>
    ''' Keyed by type. Each value is a Collection of FloorValue ranges in ascending layerfrom order,
    ''' and the split loops in QdTQD and DETQD depend on that order.
    ''' </summary>
    Private floorValueCol As New Collection '分类的楼层数值收集器
    ''' <summary>
    ''' Keyed by bill number (qd_no) and holds the first library row seen for each number.
    ''' </summary>
    Private qdkcol As New Collection '清单库收集器，主要收集清单库的清单项
    ''' <summary>
    ''' Keyed by bill number and quota number joined by a comma, in the form built in Getpub_dek.
    ''' </summary>
    Private dekcol As New Collection '定额库收集器，主要收集定额库的定额项
    ''' <summary>
    ''' Non-measure bill items keyed by item id. GetQdItem fills it; GetDEItem and GetResult read
    ''' it.
    ''' </summary>
    Private qdkItemcol As New Collection '清单项目收集器
    ''' <summary>
    ''' Quota items keyed by item id, filled by GetDEItem in mode 0 or by DeGetDeItem otherwise.
    ''' </summary>
    Private dekItemcol As New Collection '定额项目收集器
    ''' <summary>
    ''' Measure bill items keyed by item id, filled by GetCSQdItem. GetCsItem needs it filled first,
    ''' because it finds quota parents here.
    ''' </summary>
    Private CsqdkItemcol As New Collection
    ''' <summary>
    ''' Measure quota items keyed by item id, filled by GetCsItem in mode 0 or by DeGetCsItem
    ''' otherwise.
    ''' </summary>
    Private CsItemcol As New Collection
    ''' <summary>
    ''' Added-floor remark text keyed by "parent_id,fid". GetDataResluts sets it, and GetResult
    ''' appends its text to remarks.
    ''' </summary>
    Private addfloorcol As New Collection
    ''' <summary>
    ''' Refills countitemcol and floorValueCol from two queries. If the first query fails or returns
    ''' nothing, the floor ranges are not loaded either. No countitem key then matches, so QdTQD and
    ''' DETQD are not reached.
    ''' </summary>
    Private Sub SetShCol()
        countitemcol.Clear()
        floorValueCol.Clear()
        Dim countitemSql As String
        Dim cptItem As CptType
        Dim ds As DataSet = Nothing
        ' The key built below ignores type, so each class and countitem pair must belong to a
        ' single type. A second type for the same pair would make Collection.Add raise an error.
        countitemSql = "select  distinct type,class,countitem from Prj_TQD_CPTType "
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(countitemSql, ds, "查询计算结果表的清单号不成功！") Then
            Exit Sub
        End If
        If ds Is Nothing Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            cptItem = New CptType
            cptItem.countitem = ds.Tables(0).Rows(i)("countitem")
            cptItem.cptclass = ds.Tables(0).Rows(i)("class")
            cptItem.type = ds.Tables(0).Rows(i)("type")

            countitemcol.Add(cptItem, CStr(ds.Tables(0).Rows(i)("class")) & CStr(ds.Tables(0).Rows(i)("countitem")))
        Next

        ' Sorting by type and then layerfrom makes each per-type list come out in ascending floor
        ' order, so no later sort is needed.
        countitemSql = "select * from prj_cpt_TQD order by type,layerfrom"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(countitemSql, ds, "查询计算结果表的清单号不成功！") Then
            Exit Sub
        End If
        If ds Is Nothing Then Exit Sub
        Dim floorItem As FloorValue
        Dim col As Collection
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            floorItem = New FloorValue
            floorItem.type = ds.Tables(0).Rows(i)("type")
            floorItem.layerfrom = ds.Tables(0).Rows(i)("layerfrom")
            floorItem.layerto = ds.Tables(0).Rows(i)("layerto")
            floorItem.value = ds.Tables(0).Rows(i)("value")
            ' The first row of a type creates its list under the type key; later rows of that type
            ' are appended to it.
            If floorValueCol.Contains(ds.Tables(0).Rows(i)("type")) Then
                CType(floorValueCol(CStr(ds.Tables(0).Rows(i)("type"))), Collection).Add(floorItem)
            Else
                col = New Collection
                col.Add(floorItem)
                floorValueCol.Add(col, ds.Tables(0).Rows(i)("type"))
            End If
        Next
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 获取计算书目录需要的数据，将数据分类存放
    ''' </summary>
    ''' <param name="mode">计算书模式，0为正常计算书，其他为措施定额计算书</param>
    ''' <param name="qdkResultcol">清单结果集</param>
    ''' <param name="DekResultCol">定额、补充定额结果集</param>
    ''' <param name="csqdResultcol">措施清单结果集</param>
    ''' <remarks></remarks>
    Public Sub GetDataResluts(ByVal mode As Integer, ByRef qdkResultcol As Collection, ByRef DekResultCol As Collection, ByRef csqdResultcol As Collection, ByRef csdeResultcol As Collection, ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, ByRef sgCsqdResultcol As Collection, ByRef sgCsdeResultcol As Collection, ByRef addfloorcol As Collection)
        ' SetShCol runs first because the result passes below look up countitemcol and
        ' floorValueCol to decide whether a result is split by floor.
        SetShCol()

        ' GetAddFloor hands the caller a new collection through ByRef. The field keeps the same
        ' reference so GetResult can read it. Me. is needed because the parameter has the field's
        ' name.
        GetAddFloor(addfloorcol)
        Me.addfloorcol = addfloorcol

        ' In mode 0 the order matters. GetQdItem must precede GetDEItem, and GetCSQdItem must
        ' precede GetCsItem, because a quota item is accepted only when its parent_id is already a
        ' bill item. Both library loaders must run before all of these.
        If mode = 0 Then
            GetPub_qdk()
            Getpub_dek()
            GetQdItem()
            GetDEItem()
            GetCSQdItem()
            GetCsItem()
            ' GetResult fills the computed-result collections. GetSgResult then adds a fixed-floor
            ' entry for each matching formula row to the sg collections.
            GetResult(qdkResultcol, DekResultCol, csqdResultcol, csdeResultcol)
            GetSgResult(sgQdkResultcol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultcol)
        Else
            ' In any other mode there is no bill item stage: quota details are matched straight
            ' against dekcol. The bill and measure-bill result collections passed in are left
            ' untouched.
            GetPub_qdk()
            Getpub_dek()
            DeGetDeItem()
            DeGetCsItem()
            DeGetResult(DekResultCol, csdeResultcol)
            DeGetSgResult(sgDekResultCol, sgCsdeResultcol)
        End If
        ' ClearCol empties five of the collectors. CsqdkItemcol, countitemcol, floorValueCol and
        ' the addfloorcol reference keep their contents until the next run, when their own loaders
        ' reset them.
        ClearCol()
    End Sub
    ''' <summary>
    ''' 获取清单库项目
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetPub_qdk()
        ' Fills qdkcol with one entry per bill number, from the bill library joined to its section
        ' in pub_fb. A failed query returns early and leaves qdkcol empty, because it was cleared
        ' first.
        qdkcol.Clear()
        Dim dataresult As DataResluts
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        sql = "select b.id,b.name,b.orderid,a.is_cs,a.qd_no,a.qd_na,a.dw," & _
        "a.orderid from pub_qdk a,pub_fb b where a.pid=b.id "

        ds = Nothing

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            dataresult = New DataResluts
            dataresult.fbid = row(0)
            dataresult.fb_name = row(1)
            dataresult.fb_orderid = row(2)
            dataresult.is_cs = row(3)
            dataresult.qd_no = row(4)
            dataresult.qd_na = row(5)
            dataresult.dw = row(6)
            dataresult.qd_orderid = row(7)
            ' qdde_orderid 1 marks a bill entry; Getpub_dek uses 2 for quotas. A bill is its own
            ' parent, so parent_no and Parent_name repeat its own number and name.
            dataresult.qdde_orderid = 1
            dataresult.parent_no = dataresult.qd_no
            dataresult.Parent_name = dataresult.qd_na
            dataresult.countitem = ""
            ' When a bill number appears in more than one row, only the first row is kept.
            If qdkcol.Contains(dataresult.qd_no) Then
            Else
                qdkcol.Add(dataresult, dataresult.qd_no)
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' 获取定额库
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Getpub_dek()

        ' Fills dekcol with quota library rows. Each row is joined to the bill it belongs to
        ' (fx_no = qd_no) and to that bill's section.
        dekcol.Clear()
        Dim dataresult As DataResluts
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        sql = " select c.id,c.name,c.orderid,b.qd_no ,b.orderid, a.de_no,a.de_na,a.de_dw,a.orderid ,b.is_cs ,b.qd_na " & _
         "from pub_dek a ,pub_qdk b ,pub_fb c where a.fx_no=b.qd_no and b.pid=c.id "
        ds = Nothing

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows

            dataresult = New DataResluts
            dataresult.fbid = row(0)
            dataresult.fb_name = row(1)
            dataresult.fb_orderid = row(2)
            ' In these entries parent_no holds the bill number and qd_no holds the quota number.
            ' is_cs and Parent_name come from the owning bill, not from the quota.
            dataresult.parent_no = row(3)
            dataresult.qd_orderid = row(4)
            dataresult.qd_no = row(5)
            dataresult.qd_na = row(6)
            dataresult.dw = row(7)
            dataresult.de_orderid = row(8)
            dataresult.is_cs = row(9)
            dataresult.Parent_name = row(10)
            dataresult.qdde_orderid = 2
            dataresult.countitem = ""
            ' The key is the parent bill number and the quota number joined by a comma, e.g. bill
            ' "Q1" with quota "D1" gives "Q1,D1". For a repeated pair the first row is kept.
            If Not dekcol.Contains(dataresult.parent_no & "," & dataresult.qd_no) Then
                dekcol.Add(dataresult, dataresult.parent_no & "," & dataresult.qd_no)
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' 获取清单项目
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetQdItem()
        ' Builds qdkItemcol from item details marked as bills whose library bill is not a measure
        ' bill (is_cs <> 1). Each entry starts from the qdkcol entry with the same number.
        qdkItemcol.Clear()
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim dataresult As DataResluts
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property from pub_cpt_item_detail a, pub_qdk b  where b.is_cs<>1 and a.property='清单' and a.qd_no=b.qd_no  "

        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            ' Rows whose bill number is absent from qdkcol are dropped, so GetPub_qdk must have
            ' run before this.
            If qdkcol.Contains(row("qd_no")) Then
                dataresult = qdkcol(row("qd_no"))
                dataresult.itemid = row(0)
                dataresult.Gj_id = row(1)
                ' parent_id is set to the item's own id. GetResult keys the bill result by it, and
                ' quota results reach their bill's result through the same value.
                dataresult.parent_id = dataresult.itemid
                dataresult.parent_no = dataresult.qd_no
                dataresult.pro = "清单"
                dataresult.countitem = row("countitem")
                ' Keyed by item id; if an id repeats, the first entry is kept.
                If Not qdkItemcol.Contains(dataresult.itemid) Then
                    qdkItemcol.Add(dataresult, dataresult.itemid)
                End If
            End If

        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' 获取措施清单项目
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetCSQdItem()
        ' Works like GetQdItem but keeps only bills flagged as measure bills (is_cs = 1). Its
        ' entries are marked as measure bills and go to CsqdkItemcol.
        CsqdkItemcol.Clear()
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim dataresult As DataResluts
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property from pub_cpt_item_detail a, pub_qdk b  where b.is_cs=1 and a.property='清单' and a.qd_no=b.qd_no  "

        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            If qdkcol.Contains(row("qd_no")) Then
                dataresult = qdkcol(row("qd_no"))
                dataresult.itemid = row(0)
                dataresult.Gj_id = row(1)
                dataresult.parent_id = dataresult.itemid
                dataresult.parent_no = dataresult.qd_no
                dataresult.pro = "措施清单"
                dataresult.countitem = row("countitem")
                If Not CsqdkItemcol.Contains(dataresult.itemid) Then
                    CsqdkItemcol.Add(dataresult, dataresult.itemid)
                End If
            End If

        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' 获取定额项目
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetDEItem()
        ' Builds dekItemcol from quota item details whose quota belongs, through the quota
        ' library, to a non-measure bill.
        dekItemcol.Clear()
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim dataresult As DataResluts, qddataresult As DataResluts
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property from pub_cpt_item_detail a,pub_qdk b,pub_dek c where b.is_cs<>1 and  a.property='定额' and a.qd_no=c.de_no and c.fx_no=b.qd_no"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            ' A quota row is kept only if two checks pass. Its parent_id must be a bill item
            ' already in qdkItemcol, and the pair of that bill's number and this quota number must
            ' be in dekcol. For example, a parent bill with qd_no "Q1" and a quota "D1" looks up
            ' "Q1,D1".
            If qdkItemcol.Contains(row("parent_id")) Then
                qddataresult = qdkItemcol(CStr(row("parent_id")))
                If dekcol.Contains(qddataresult.qd_no + "," + row("qd_no")) Then
                    dataresult = dekcol(qddataresult.qd_no + "," + row("qd_no"))
                    ' itemid becomes the quota item's own id, while parent_id stays the bill
                    ' item's id. GetResult uses that parent_id to find the bill result this quota
                    ' inherits from.
                    dataresult.itemid = row("id")
                    dataresult.parent_id = row("parent_id")
                    dataresult.countitem = row("countitem")

                    dataresult.pro = "定额"

                    If Not dekItemcol.Contains(dataresult.itemid) Then
                        dekItemcol.Add(dataresult, dataresult.itemid)
                    End If
                End If
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' 获取措施定额项目
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetCsItem()
        ' Measure counterpart of GetDEItem. Parents are looked up in CsqdkItemcol, which
        ' GetCSQdItem must already have filled, and entries go to CsItemcol.
        CsItemcol.Clear()
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim dataresult As DataResluts, qddataresult As DataResluts
        sql = "select id,a.pid,parent_id,a.qd_no,qd_name,qd_dw,countitem,property from pub_cpt_item_detail a,pub_qdk b,pub_dek c where b.is_cs=1 and  a.property='定额' and a.qd_no=c.de_no and c.fx_no=b.qd_no"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            If CsqdkItemcol.Contains(row("parent_id")) Then
                qddataresult = CsqdkItemcol(CStr(row("parent_id")))
                If dekcol.Contains(qddataresult.qd_no + "," + row("qd_no")) Then
                    dataresult = dekcol(qddataresult.qd_no + "," + row("qd_no"))
                    dataresult.itemid = row("id")
                    dataresult.parent_id = row("parent_id")
                    dataresult.countitem = row("countitem")

                    dataresult.pro = "措施定额"

                    If Not CsItemcol.Contains(dataresult.itemid) Then
                        CsItemcol.Add(dataresult, dataresult.itemid)
                    End If
                End If
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' 获取增加层数的备注信息
    ''' </summary>
    ''' <param name="addCol"></param>
    ''' <remarks></remarks>
    Private Sub GetAddFloor(ByRef addCol As Collection)
        ' Always hands the caller a new collection, even when the query fails. Each entry maps
        ' "parent_id,fid" to the added-floor marker cut out of a result remark.
        addCol = New Collection

        Dim ds As DataSet
        Dim str, sql, str1, str2, str3, str4 As String
        Dim fid, i As Integer
        str = "增加层数："
        sql = "select remark,fid from ins_compute_result where remark like  '%增加层数%'"
        ' Joins each result to its item detail, so the key uses the detail's parent_id and the
        ' result's fid.
        sql = "select b.parent_id ,a.fid,a.remark from ins_compute_result a,pub_cpt_item_detail b where a.remark like  '%增加层数%' and a.pid=b.id"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For i = 0 To ds.Tables(0).Rows.Count - 1
            str3 = ds.Tables(0).Rows(i)("remark")
            fid = ds.Tables(0).Rows(i)("fid")
            str2 = ds.Tables(0).Rows(i)("parent_id")
            ' Rows with an empty parent_id or a parent_id of "0" are skipped. For other rows, only
            ' the first remark per key is kept.
            If str2 <> "" Then
                If str2 = "0" Then Continue For '处理0 0这种情况 前面是清单后面是定额
                ' Key example: parent_id "12" and fid 3 give "12,3". GetResult builds the same
                ' form from a result's parent_id and fid.
                str1 = str2.ToString & "," & fid.ToString
                If addCol.Contains(str1) Then Continue For
                ' Keeps the marker "增加层数：" (5 characters) plus the one character after it, if any.
                If str3.IndexOf(str) < 0 Then Continue For
                ' For example, the remark "ab增加层数：3层" yields "增加层数：3". If a remark ends right
                ' after the colon, only the five-character marker is stored.
                str4 = str3.Substring(str3.IndexOf(str), Math.Min(str.Length + 1, str3.Length - str3.IndexOf(str)))
                addCol.Add(str4, str1)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取结果
    ''' </summary>
    ''' <param name="qdkResultcol">清单结果集</param>
    ''' <param name="DekResultCol">定额结果集</param>
    ''' <param name="csqdResultcol">措施清单结果集</param>
    ''' <param name="csdeResultcol">措施定额结果集</param>
    ''' <remarks></remarks>
    Public Sub GetResult(ByRef qdkResultcol As Collection, ByRef DekResultCol As Collection, ByRef csqdResultcol As Collection, ByRef csdeResultcol As Collection)
        ' Walks every computed result in pid order and sends it to one of four collections,
        ' depending on which item collector holds its pid.
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim result As DataResluts
        Dim str As String = ""
        sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark,TQD from ins_compute_result order by pid"

        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub

        For Each row In ds.Tables(0).Rows

            ' The checks run in the order bill, quota, measure bill, measure quota, and the first
            ' match wins. A pid found in none of the four is ignored.
            If qdkItemcol.Contains(row("pid")) Then
                result = qdkItemcol(CStr(row("pid")))

                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                ' value and value_orderid are cleared here. They are set again only when QdTQD
                ' splits the result by floor.
                result.value = ""
                result.value_orderid = ""
                Dim remark As String = row("remark")
                ' A remark that already carries the added-floor marker is kept as it is.
                ' Otherwise, the text stored for this parent item and fid, if there is any, is
                ' appended.
                If Not remark.Contains("增加层数") Then
                    Dim str2 As String = result.parent_id.ToString & "," & result.fid.ToString
                    If addfloorcol.Contains(str2) Then
                        remark += addfloorcol(str2)
                    End If
                End If
                result.remark = remark
                result.TQD = row("TQD")

                ' A bill result already stored under the same parent item, floor, fno and fid is
                ' skipped. This also keeps Add from raising an error on a duplicate key.
                If qdkResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then

                ElseIf countitemcol.Contains(result.cptclass & result.countitem) Then
                    Dim cptItem = CType(countitemcol(result.cptclass & result.countitem), CptType)
                    Dim type = cptItem.type
                    QdTQD(result, type, qdkResultcol)
                Else

                    ' Stored once under parent_id&floorfrom&fno&fid. For example, parent 12, floor
                    ' 1, fno 2 and fid 3 give "12&1&2&3".
                    qdkResultcol.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                End If

            ElseIf dekItemcol.Contains(row("pid")) Then
                result = dekItemcol(CStr(row("pid")))
                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                result.value = ""
                result.value_orderid = ""
                Dim remark As String = row("remark")
                If Not remark.Contains("增加层数") Then
                    Dim str2 As String = result.parent_id.ToString & "," & result.fid.ToString
                    If addfloorcol.Contains(str2) Then
                        remark += addfloorcol(str2)
                    End If
                End If
                result.remark = remark
                result.TQD = row("TQD")
                ' Quota results are keyed by their own itemid instead of parent_id. A row whose
                ' key is already present is skipped.
                If DekResultCol.Contains(result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    Continue For
                End If

                ' The quota inherits value_orderid from the bill result that has its parent item,
                ' floor, fno and fid. That bill result is found only if its row came earlier in
                ' this loop; otherwise an empty string is used.
                If Not qdkResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then
                    str = ""
                Else
                    str = CType(qdkResultcol(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid), DataResluts).value_orderid
                End If
                ' Split quotas pass the inherited value to DETQD, which puts it on every segment.
                ' Unsplit quotas store it directly.
                If countitemcol.Contains(result.cptclass & result.countitem) Then
                    Dim cptItem = CType(countitemcol(result.cptclass & result.countitem), CptType)
                    Dim type = cptItem.type
                    DETQD(result, type, str, DekResultCol)
                Else
                    result.value_orderid = str
                    DekResultCol.Add(result, result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                End If

            ElseIf CsqdkItemcol.Contains(row("pid")) Then
                result = CsqdkItemcol(CStr(row("pid")))
                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                result.value = ""
                result.value_orderid = ""
                Dim remark As String = row("remark")
                If Not remark.Contains("增加层数") Then
                    Dim str2 As String = result.parent_id.ToString & "," & result.fid.ToString
                    If addfloorcol.Contains(str2) Then
                        remark += addfloorcol(str2)
                    End If
                End If
                result.remark = remark
                result.TQD = row("TQD")

                If csqdResultcol.Contains(result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid) Then

                ElseIf countitemcol.Contains(result.cptclass & result.countitem) Then
                    Dim cptItem = CType(countitemcol(result.cptclass & result.countitem), CptType)
                    Dim type = cptItem.type
                    QdTQD(result, type, csqdResultcol)
                Else
                    csqdResultcol.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
                End If
            ElseIf CsItemcol.Contains(row("pid")) Then
                result = CsItemcol(CStr(row("pid")))
                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                result.value = ""
                result.value_orderid = ""
                Dim remark As String = row("remark")
                If Not remark.Contains("增加层数") Then
                    Dim str2 As String = result.parent_id.ToString & "," & result.fid.ToString
                    If addfloorcol.Contains(str2) Then
                        remark += addfloorcol(str2)
                    End If
                End If
                result.remark = remark
                result.TQD = row("TQD")

                ' Measure quota results inherit no value_orderid. When not split, they are added
                ' without a key, so they cannot be looked up by key later.
                If countitemcol.Contains(result.cptclass & result.countitem) Then
                    Dim cptItem = CType(countitemcol(result.cptclass & result.countitem), CptType)
                    Dim type = cptItem.type
                    DETQD(result, type, "", csdeResultcol)
                Else
                    csdeResultcol.Add(result)
                End If
            End If
        Next

        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' Groups results by fid within each collection: each collection maps a fid to an ArrayList of
    ''' the matching results. There is no remark merging and no floor splitting, and results of
    ''' measure bill items are not collected.
    ''' </summary>
    Public Sub GetResult1(ByRef qdkResultcol As Collection, ByRef DekResultCol As Collection, ByRef csqdResultcol As Collection, ByRef csdeResultcol As Collection)
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim result As DataResluts
        Dim str As String = ""
        sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid,remark from ins_compute_result "

        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub

        For Each row In ds.Tables(0).Rows

            If qdkItemcol.Contains(row("pid")) Then
                result = qdkItemcol(CStr(row("pid")))

                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                result.value = ""
                result.value_orderid = ""
                result.remark = row("remark")

                Dim arr As ArrayList = Nothing


                ' The first result for a fid creates its list under the fid key; later results
                ' with that fid are appended to the same list.
                If qdkResultcol.Contains(result.fid) Then
                    arr = qdkResultcol(CStr(result.fid))
                Else
                    arr = New ArrayList()
                    qdkResultcol.Add(arr, result.fid)
                End If
                arr.Add(result)


            ElseIf dekItemcol.Contains(row("pid")) Then
                result = dekItemcol(CStr(row("pid")))
                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                result.value = ""
                result.value_orderid = ""
                result.remark = row("remark")

                Dim arr As ArrayList = Nothing


                If DekResultCol.Contains(result.fid) Then
                    arr = DekResultCol(CStr(result.fid))
                Else
                    arr = New ArrayList()
                    DekResultCol.Add(arr, result.fid)
                End If
                arr.Add(result)

            ElseIf CsItemcol.Contains(row("pid")) Then
                result = CsItemcol(CStr(row("pid")))
                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                result.value = ""
                result.value_orderid = ""
                result.remark = row("remark")

                Dim arr As ArrayList = Nothing


                If csdeResultcol.Contains(result.fid) Then
                    arr = csdeResultcol(CStr(result.fid))
                Else
                    arr = New ArrayList()
                    csdeResultcol.Add(arr, result.fid)
                End If
                arr.Add(result)

            End If
        Next

        ds.Dispose()
        ds = Nothing

    End Sub

    ''' <summary>
    ''' 清单通筒柱处理
    ''' </summary>
    ''' <param name="ComResultCol">清单结果集</param>
    ''' <remarks></remarks>
    Private Sub QdTQD(ByVal result As DataResluts, ByVal type As String, ByRef ComResultCol As Collection)

        ' Splits a bill result's floor range [floorfrom, floorto] against the ordered floor ranges
        ' of its type. Floors inside a range are stored with the TQD text; floors outside are
        ' stored with an empty value. A type with no ranges stores the result once, unchanged.
        If Not floorValueCol.Contains(type) Then
            ComResultCol.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
            Exit Sub
        End If
        ' minLay decides how the part below a range is cut, and where the scan resumes after a
        ' range ends.
        Dim minLay As Integer = PaperClass.GetMinLay()

        Dim floorfrom, floorto As Integer
        floorfrom = result.floorfrom
        floorto = result.floorto
        Dim layindex As Integer = -1 '排序索引
        Dim comp As Boolean = True

        ' Worked example with minLay 1, result floors 1 to 10, and ranges 3-5 and 8-12. Range 3-5
        ' stores 1-2 plain and 3-5 marked, then resumes at 6. Range 8-12 stores 6-7 plain and 8-10
        ' marked, then returns.
        For i As Integer = 1 To CType(floorValueCol(type), Collection).Count

            Dim ru As FloorValue = CType(floorValueCol(type), Collection)(i)
            Dim rufrom As Integer = ru.layerfrom

            Dim ruto As Integer = CType(CType(floorValueCol(type), Collection)(i), FloorValue).layerto
            ' TQDStr is the TQD text with "砼强度" removed. Segments inside a range store it as both
            ' value and value_orderid.
            Dim TQDStr As String = result.TQD.Replace("砼强度", "")


            ' This case covers remaining floors that start below the current range.
            If floorfrom < rufrom Then


                ' If the remaining floors lie entirely below the range, the rest is stored plain
                ' and the method returns.
                If floorto < rufrom Then
                    AddQDGj(result, floorfrom, floorto, "", "", ComResultCol)
                    Exit Sub
                ElseIf floorto >= rufrom And floorto <= ruto Then
                    ' When rufrom is not above minLay, only the single floor floorfrom is stored
                    ' plain, instead of floorfrom to rufrom - 1. For example, floors -2 to 4,
                    ' range 1-5 and minLay 1 store -2 to -2 plain, then 1 to 4 marked.
                    If rufrom > minLay Then
                        AddQDGj(result, floorfrom, rufrom - 1, "", "", ComResultCol)

                    Else
                        AddQDGj(result, floorfrom, floorfrom, "", "", ComResultCol)
                    End If

                    AddQDGj(result, rufrom, floorto, TQDStr, TQDStr, ComResultCol)
                    Exit Sub
                Else
                    If rufrom > minLay Then
                        AddQDGj(result, floorfrom, rufrom - 1, "", "", ComResultCol)
                    Else
                        AddQDGj(result, floorfrom, floorfrom, "", "", ComResultCol)
                    End If
                    AddQDGj(result, rufrom, ruto, TQDStr, TQDStr, ComResultCol)
                    ' Scanning resumes at ruto + 1, or at minLay when the range ends below minLay.
                    If ruto >= minLay Then
                        floorfrom = ruto + 1
                    Else
                        floorfrom = minLay

                    End If
                End If

            Else
                ' Here the remaining floors start inside or above the range. If they start above
                ' it (floorfrom > ruto), nothing is stored and the next range is tried.
                If floorfrom <= ruto Then
                    If floorto <= ruto Then
                        AddQDGj(result, floorfrom, floorto, TQDStr, TQDStr, ComResultCol)
                        Exit Sub
                    Else
                        AddQDGj(result, floorfrom, ruto, TQDStr, TQDStr, ComResultCol)
                        If ruto >= minLay Then
                            floorfrom = ruto + 1
                        Else
                            floorfrom = minLay

                        End If
                    End If
                End If
            End If


        Next
        ' Floors left above the last range are stored plain. When every range lies below the
        ' result, this is the whole result.
        AddQDGj(result, floorfrom, floorto, "", "", ComResultCol)
    End Sub
    ''' <summary>
    ''' Writes one floor segment and its values onto the result and stores it under
    ''' parent_id&amp;floorfrom&amp;fno&amp;fid. Because the key includes floorfrom, segments of one
    ''' result get distinct keys. A key already in the collection makes Add raise an error.
    ''' </summary>
    Private Sub AddQDGj(ByVal result As DataResluts, ByVal floorfrom As Integer, ByVal floorto As Integer, ByVal value As String, ByVal value_orderid As String, ByRef comResultsCol As Collection)
        result.floorfrom = floorfrom
        result.floorto = floorto
        result.value = value
        result.value_orderid = value_orderid
        comResultsCol.Add(result, result.parent_id & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)
    End Sub
    ''' <summary>
    ''' 定额通筒柱处理
    ''' </summary>
    ''' <param name="result"></param>
    ''' <param name="type"></param>
    ''' <param name="comResultsCol"></param>
    ''' <remarks></remarks>
    Private Sub DETQD(ByVal result As DataResluts, ByVal type As String, ByVal value_orderid As String, ByRef comResultsCol As Collection)

        ' Quota counterpart of QdTQD, with the same floor-cutting rules. Segments inside a range
        ' get the TQD text as value. Every segment keeps the value_orderid passed in, which comes
        ' from the parent bill result or is an empty string.
        If Not floorValueCol.Contains(type) Then
            AdddeGj(result, result.floorfrom, result.floorto, "", value_orderid, comResultsCol)
            Exit Sub
        End If
        Dim minLay As Integer = PaperClass.GetMinLay()
        Dim floorfrom, floorto As Integer
        floorfrom = result.floorfrom
        floorto = result.floorto
        Dim layindex As Integer = -1 '排序索引
        Dim comp As Boolean = True

        For i As Integer = 1 To CType(floorValueCol(type), Collection).Count

            Dim ru As FloorValue = CType(floorValueCol(type), Collection)(i)
            Dim rufrom As Integer = ru.layerfrom

            Dim ruto As Integer = CType(CType(floorValueCol(type), Collection)(i), FloorValue).layerto
            Dim TQDStr As String = result.TQD.Replace("砼强度", "")


            ' The case analysis matches QdTQD, including the single-floor cut when rufrom is not
            ' above minLay.
            If floorfrom < rufrom Then
                If floorto < rufrom Then
                    AdddeGj(result, floorfrom, floorto, "", value_orderid, comResultsCol)
                    Exit Sub
                ElseIf floorto >= rufrom And floorto <= ruto Then
                    If rufrom > minLay Then
                        AdddeGj(result, floorfrom, rufrom - 1, "", value_orderid, comResultsCol)
                    Else
                        AdddeGj(result, floorfrom, floorfrom, "", value_orderid, comResultsCol)
                    End If
                    AdddeGj(result, rufrom, floorto, TQDStr, value_orderid, comResultsCol)
                    Exit Sub
                Else
                    If rufrom > minLay Then
                        AdddeGj(result, floorfrom, rufrom - 1, "", value_orderid, comResultsCol)
                    Else
                        AdddeGj(result, floorfrom, floorfrom, "", value_orderid, comResultsCol)
                    End If
                    AdddeGj(result, rufrom, ruto, TQDStr, value_orderid, comResultsCol)
                    If ruto >= minLay Then
                        floorfrom = ruto + 1
                    Else
                        floorfrom = minLay

                    End If
                End If
            Else
                If floorfrom <= ruto Then
                    If floorto <= ruto Then


                        AdddeGj(result, floorfrom, floorto, TQDStr, value_orderid, comResultsCol)
                        Exit Sub
                    Else

                        AdddeGj(result, floorfrom, ruto, TQDStr, value_orderid, comResultsCol)
                        If ruto >= minLay Then
                            floorfrom = ruto + 1
                        Else
                            floorfrom = minLay

                        End If
                    End If
                End If
            End If
        Next
        ' Floors left above the last range are stored plain, still carrying the inherited
        ' value_orderid.
        AdddeGj(result, floorfrom, floorto, "", value_orderid, comResultsCol)

    End Sub

    ''' <summary>
    ''' Like AddQDGj but keyed by the quota's own itemid. For example, itemid 40, floor 6, fno 2 and
    ''' fid 3 give "40&amp;6&amp;2&amp;3".
    ''' </summary>
    Private Sub AdddeGj(ByVal result As DataResluts, ByVal floorfrom As Integer, ByVal floorto As Integer, ByVal value As String, ByVal value_orderid As String, ByRef comResultsCol As Collection)
        result.floorfrom = floorfrom
        result.floorto = floorto
        result.value = value
        result.value_orderid = value_orderid

        comResultsCol.Add(result, result.itemid & "&" & result.floorfrom & "&" & result.fno & "&" & result.fid)

    End Sub
    ''' <summary>
    ''' 获取管井结果数据（all的结果数据）
    ''' </summary>
    ''' <param name="sgQdkResultcol">清单结果集收集器</param>
    ''' <param name="sgDekResultCol">定额结果集收集器</param>
    ''' <param name="sgCsqdResultcol">措施清单结果集收集器</param>
    ''' <param name="sgCsdeResultcol">措施定额结果集收集器</param>
    ''' <remarks></remarks>
    Private Sub GetSgResult(ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, ByRef sgCsqdResultcol As Collection, ByRef sgCsdeResultcol As Collection)

        ' Turns each formula row of pub_cpt_formula, joined to its pub_cpt_gj entry, into a result
        ' placed on the single floor PubJssClass.SgFloornum with class PubJssClass.sgCptClass.
        ' Rows are sorted by their property into bill, quota and measure collections and are added
        ' without keys.
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim result As DataResluts, qddataresult As DataResluts
        sql = "select a.name,b.id,b.qd_no,b.result,b.formula,b.property,b.parent_id, b.parent_qd_no  from pub_cpt_gj a ,pub_cpt_formula b where b.pid=a.id"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows

            ' Bill rows are matched on their own number in qdkcol. As in GetQdItem, the entry
            ' becomes its own parent.
            If row("property") = "清单" Then
                If qdkcol.Contains(row(2)) Then
                    result = qdkcol(row(2))
                    result.qdde_orderid = 1
                    result.Gj_name = row(0)
                    result.itemid = row(1)
                    result.floorfrom = PubJssClass.SgFloornum
                    result.floorto = PubJssClass.SgFloornum
                    ' A missing, null or empty result is stored as 0; any other value is stored as
                    ' read.
                    If row(3) Is Nothing OrElse IsDBNull(row(3)) OrElse row(3) = "" Then
                        result.result = 0
                    Else
                        result.result = row(3)
                    End If
                    result.formula = row(4)
                    result.parent_id = result.itemid
                    result.parent_no = result.qd_no
                    result.value = ""
                    result.value_orderid = ""
                    result.pro = "清单"
                    result.cptclass = PubJssClass.sgCptClass
                    result.remark = ""
                    sgQdkResultcol.Add(result)
                End If

            ElseIf row("property") = "定额" Then

                ' Quota rows are matched on parent_qd_no (column 7) and qd_no (column 2) joined by
                ' a comma, which is the dekcol key form.
                If dekcol.Contains(CStr(row(7)) & "," & CStr(row(2))) Then
                    result = dekcol(CStr(row(7)) & "," & CStr(row(2)))
                    result.Gj_name = row(0)
                    result.itemid = row(1)
                    result.floorfrom = PubJssClass.SgFloornum
                    result.floorto = PubJssClass.SgFloornum
                    If row(3) Is Nothing OrElse IsDBNull(row(3)) OrElse row(3) = "" Then
                        result.result = 0
                    Else
                        result.result = row(3)
                    End If
                    result.formula = row(4)
                    result.parent_id = row(6)
                    result.parent_no = row(7)
                    result.value = ""
                    result.value_orderid = ""
                    result.pro = "定额"
                    result.cptclass = PubJssClass.sgCptClass
                    result.remark = ""
                    sgDekResultCol.Add(result)
                End If
            ElseIf row("property") = "措施" Then
                ' Measure rows use the same dekcol key as quota rows but are marked as measure
                ' quotas.
                If dekcol.Contains(CStr(row(7)) & "," & CStr(row(2))) Then
                    result = dekcol(CStr(row(7)) & "," & CStr(row(2)))
                    result.Gj_name = row(0)
                    result.itemid = row(1)
                    result.floorfrom = PubJssClass.SgFloornum
                    result.floorto = PubJssClass.SgFloornum
                    If row(3) Is Nothing OrElse IsDBNull(row(3)) OrElse row(3) = "" Then
                        result.result = 0
                    Else
                        result.result = row(3)
                    End If
                    result.formula = row(4)
                    result.parent_id = row(6)
                    result.parent_no = row(7)
                    result.value = ""
                    result.value_orderid = ""
                    result.pro = "措施定额"
                    result.remark = ""
                    result.cptclass = PubJssClass.sgCptClass
                    sgCsdeResultcol.Add(result)


                    ' A measure row also adds its parent bill, looked up by parent_no, to
                    ' sgCsqdResultcol. That bill must be in qdkcol, because the indexer raises an
                    ' error for a missing key. A bill with several measure rows is added once per
                    ' row.
                    qddataresult = qdkcol((result.parent_no))
                    qddataresult.pro = "措施清单"
                    qddataresult.cptclass = PubJssClass.sgCptClass
                    qddataresult.remark = ""
                    sgCsqdResultcol.Add(qddataresult)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取定额项目
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeGetDeItem()
        ' Used when mode is not 0. Quota details are matched straight against dekcol, with the
        ' row's parent_id used as the bill-number half of the key; bill items are not involved.
        dekItemcol.Clear()
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim dataresult As DataResluts
        sql = "select id,pid,parent_id,qd_no,qd_name,qd_dw,countitem,property from pub_cpt_item_detail where property='定额' "

        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            If dekcol.Contains(row("parent_id") + "," + row("qd_no")) Then
                dataresult = dekcol(row("parent_id") + "," + row("qd_no"))
                dataresult.itemid = row("id")
                ' parent_id becomes the item's own id here, whereas GetDEItem leaves it as the
                ' bill item's id.
                dataresult.parent_id = dataresult.itemid
                dataresult.countitem = row("countitem")
                dataresult.pro = "定额"
                If Not dekItemcol.Contains(row("id")) Then
                    dekItemcol.Add(dataresult, row("id"))
                End If
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' Same as DeGetDeItem, but for details whose property is "措施", and it fills CsItemcol.
    ''' </summary>
    Private Sub DeGetCsItem()
        CsItemcol.Clear()
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim dataresult As DataResluts
        sql = "select id,pid,parent_id,qd_no,qd_name,qd_dw,countitem,property from pub_cpt_item_detail where property='措施' "

        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            If dekcol.Contains(row("parent_id") + "," + row("qd_no")) Then
                dataresult = dekcol(row("parent_id") + "," + row("qd_no"))
                dataresult.itemid = row("id")
                dataresult.parent_id = dataresult.itemid
                dataresult.countitem = row("countitem")
                dataresult.pro = "措施定额"
                If Not CsItemcol.Contains(dataresult.itemid) Then
                    CsItemcol.Add(dataresult, dataresult.itemid)
                End If
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' Counterpart of GetResult used when mode is not 0, covering quota and measure-quota items
    ''' only. Remarks are taken as read, with no added-floor text, and nothing is inherited from a
    ''' bill.
    ''' </summary>
    Private Sub DeGetResult(ByRef DekResultCol As Collection, ByRef csdeResultcol As Collection)
        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim result As DataResluts
        sql = "select pid,floorfrom,floorto,papername,cptclass,fno,fid,name,position,formula,result,pfid,orderid ,remark,TQD from ins_compute_result order by pid"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            If dekItemcol.Contains(row("pid")) Then
                result = dekItemcol(CStr(row("pid")))
                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                result.value = ""
                result.value_orderid = ""
                result.remark = row("remark")
                result.TQD = row("TQD")

                ' Split results get an empty value_orderid on every segment. Unsplit results are
                ' added without a key.
                If countitemcol.Contains(result.cptclass & result.countitem) Then
                    Dim cptItem = CType(countitemcol(result.cptclass & result.countitem), CptType)
                    Dim type = cptItem.type
                    DETQD(result, type, "", DekResultCol)
                Else
                    DekResultCol.Add(result)
                End If
            ElseIf CsItemcol.Contains(row("pid")) Then

                result = CsItemcol(CStr(row("pid")))
                result.floorfrom = row("floorfrom")
                result.floorto = row("floorto")
                result.papername = row("papername")
                result.cptclass = row("cptclass")
                result.fno = row("fno")
                result.fid = row("fid")
                result.Gj_name = row("name")
                result.position = row("position")
                result.formula = row("formula")
                result.result = row("result")
                result.pfid = row("pfid")
                result.ps_orderid = row("orderid")
                result.value = ""
                result.value_orderid = ""
                result.remark = row("remark")
                result.TQD = row("TQD")

                If countitemcol.Contains(result.cptclass & result.countitem) Then
                    Dim cptItem = CType(countitemcol(result.cptclass & result.countitem), CptType)
                    Dim type = cptItem.type
                    DETQD(result, type, "", csdeResultcol)
                Else
                    csdeResultcol.Add(result)
                End If
            End If

        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' Same as the quota and measure branches of GetSgResult. Bill rows are ignored, and no parent
    ''' bill is added for measure rows.
    ''' </summary>
    Private Sub DeGetSgResult(ByRef sgDekResultCol As Collection, ByRef sgCsdeResultcol As Collection)

        Dim sql As String
        Dim ds As DataSet
        Dim row As DataRow
        Dim result As DataResluts
        sql = "select a.name,b.id,b.qd_no,b.result,b.formula,b.property,b.parent_id, b.parent_qd_no  from pub_cpt_gj a ,pub_cpt_formula b where b.pid=a.id"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Exit Sub
        For Each row In ds.Tables(0).Rows
            If row("property") = "定额" Then
                If dekcol.Contains(CStr(row(7)) & "," & CStr(row(2))) Then
                    result = dekcol(CStr(row(7)) & "," & CStr(row(2)))
                    result.Gj_name = row(0)
                    result.itemid = row(1)
                    result.floorfrom = PubJssClass.SgFloornum
                    result.floorto = PubJssClass.SgFloornum
                    If row(3) Is Nothing OrElse IsDBNull(row(3)) OrElse row(3) = "" Then
                        result.result = 0
                    Else
                        result.result = row(3)
                    End If
                    result.formula = row(4)
                    result.parent_id = row(6)
                    result.parent_no = row(7)
                    result.value = ""
                    result.value_orderid = ""
                    result.pro = "定额"
                    result.cptclass = PubJssClass.sgCptClass
                    result.remark = ""
                    sgDekResultCol.Add(result)
                End If
            ElseIf row("property") = "措施" Then
                If dekcol.Contains(CStr(row(7)) & "," & CStr(row(2))) Then
                    result = dekcol(CStr(row(7)) & "," & CStr(row(2)))
                    result.Gj_name = row(0)
                    result.itemid = row(1)
                    result.floorfrom = PubJssClass.SgFloornum
                    result.floorto = PubJssClass.SgFloornum
                    If row(3) Is Nothing OrElse IsDBNull(row(3)) OrElse row(3) = "" Then
                        result.result = 0
                    Else
                        result.result = row(3)
                    End If
                    result.formula = row(4)
                    result.parent_id = row(6)
                    result.parent_no = row(7)
                    result.value = ""
                    result.value_orderid = ""
                    result.pro = "措施定额"
                    result.remark = ""
                    result.cptclass = PubJssClass.sgCptClass
                    sgCsdeResultcol.Add(result)

                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Empties the library and item collectors that were filled during this run.
    ''' </summary>
    Private Sub ClearCol()
        qdkcol.Clear()
        dekcol.Clear()
        qdkItemcol.Clear()
        dekItemcol.Clear()
        CsItemcol.Clear()
    End Sub

End Class
