' Copies components and their bill data from the project in srcDb into the project in destDb.
' Where the destination already holds an equal row it is reused; otherwise a renamed or renumbered
' copy is inserted. InductProject and InductInsCPT move instances from one paper to another.
' InductPubCPT maps each public component, copying its shape, params and properties, and calls
' InductQDDEByPubId to carry over its pub_cpt_item_detail rows and the pub_qdk, pub_dek and
' sys_qd_xmtz2 rows those rows point to. The mode in destDb's prj_project picks the merge rules: 1
' files items by pub_fb name, anything else matches pub_qdk rows by number, name, is_cs, dw,
' features and child rows. srcDb and destDb must be set first, each statement clears and refills
' that connection's shared SqlParameters, and qdCol keeps source-to-destination number mappings
' across calls.
Imports CadLib
Imports SqlDB
Imports System.Windows.Forms
Public Class CPTInduct
    ''' <summary>
    ''' Shared by every CPTInduct instance. Keys are a source qd_no for 清单 rows, or qd_no &amp; "+"
    ''' &amp; parentid for 措施 rows. Each value is the destination number chosen for that key.
    ''' Nothing in this class removes entries, so a mapping made by one import is reused by later
    ''' imports in the same process, and a later Add with an existing key raises.
    ''' </summary>
    Public Shared qdCol As New Collection
    ''' <summary>
    ''' Source connection. In this class it is only queried; every insert goes through destDb.
    ''' </summary>
    Public srcDb As DbClass
    ''' <summary>
    ''' Destination connection. It receives all inserts and answers the "does an equal row already
    ''' exist" checks.
    ''' </summary>
    Public destDb As DbClass
    ''' <summary>
    ''' Written as the qd_id column of every pub_qdk row that InsertPub_qdk_DE creates, so all those
    ''' placeholder rows share this one qd_id value.
    ''' </summary>
    Const CumQdId As Integer = 10000
#Region "构件归纳--清单定额"

#Region "构件归纳"

    ''' <summary>
    ''' Reads the mode column of the first prj_project row in destDb and returns 0 when the query
    ''' fails. Callers treat 1 as the pub_fb-based path and any other value as the qd-matching path,
    ''' so a failed read silently selects the second path.
    ''' </summary>
    Private Function GetQDDEMode() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = ""
        sqlStr = "select mode from prj_project"
        destDb.SqlParameters.Clear()
        If Not destDb.QueryInterfacePara(sqlStr, ds, "判断清单定额模式出错！") Then
            Return 0

        End If
        Return ds.Tables(0).Rows(0)("mode")

    End Function
    '构件归纳
    Public Sub InductProject(ByVal yPaperId As Integer, _
                           ByVal mPaperId As Integer, ByVal ClassName As String)

        ' Moves one class of components from source paper yPaperId onto destination paper
        ' mPaperId. It collects the source instance ids whose pub item belongs to ClassName and
        ' hands each one to InductInsCPT. The mode is read once before the loop, so every instance
        ' in this call is merged under the same rules.
        Dim ins_ids() As Integer
        '根据实例图纸id得到此图纸上所有类型为classname的实例
        GetSrcIns_cpt_itemIds(yPaperId, ClassName, ins_ids)
        '每个实例和目标图纸上同一类型的实例进行归纳
        If ins_ids Is Nothing Then Exit Sub
        ' Read from destDb, so the destination project's setting, not the source's, decides how
        ' the qd/de rows are merged.
        Dim qddemode As Integer = GetQDDEMode()
        Dim i As Integer
        For i = 0 To ins_ids.Length - 1
            InductInsCPT(ins_ids(i), mPaperId, qddemode)
        Next
    End Sub
    '查当前图纸上的所有该类型的实例
    Private Sub GetSrcIns_cpt_itemIds(ByVal yPaperId As Integer, ByVal className As String, ByRef fids() As Integer)

        ' fids is reset to Nothing up front and stays Nothing when the query fails or matches no
        ' rows, which InductProject reads as "nothing to import". The join goes from
        ' ins_cpt_item.pub_id to pub_cpt_item, then from pub_cpt_item.pid to pub_cpt_class,
        ' filtered by typename.
        fids = Nothing
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = ""
        sqlStr = "select a.id  from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where a.pid=? and a.pub_id=b.id and b.pid=c.id and c.typename=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(yPaperId)
        srcDb.SqlParameters.Add(className)
        If srcDb.QueryInterfacePara(sqlStr, ds, "复制楼层构件出错！") = False Then
            ds.Dispose()
            ds = Nothing
            Exit Sub
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Exit Sub
        End If

        ' Sized to the row count, so three matching instances give fids(0) to fids(2), in the
        ' order the query returned them.
        ReDim fids(0 To ds.Tables(0).Rows.Count - 1)
        Dim i As Integer
        For i = 0 To fids.Length - 1
            fids(i) = ds.Tables(0).Rows(i)("id")
        Next
    End Sub
    '查找该类型所在的图纸
    Private Function GetSrcPaperId(ByVal papertype As Integer, ByVal floornum As Integer) As Integer
        ' Returns the id of the first prj_paper in srcDb whose pid is papertype and whose
        ' layerfrom..layerto range contains floornum. For example, floornum 3 matches a paper with
        ' layerfrom 1 and layerto 5. Returns 0 when the query fails or nothing matches.
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = "select id from prj_paper where pid=? and layerfrom<=? and layerto>=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(papertype)
        srcDb.SqlParameters.Add(floornum)
        srcDb.SqlParameters.Add(floornum)
        If Not srcDb.QueryInterfacePara(sqlStr, ds, "得柱图纸id出错！") Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        Return ds.Tables(0).Rows(0)("id")
    End Function

    ''' <summary>
    ''' srctype is the id of a source ins_cpt_item. It resolves that instance's pub item, maps it to
    ''' a destination pub item through InductPubCPT, and then looks for an instance of that pub item
    ''' on mPaperid. Returns the existing instance id, or the id of a newly inserted instance whose
    ''' properties are copied from the source. Returns 0 when the first source query fails.
    ''' </summary>
    Public Function InductInsCPT(ByVal srctype As Integer, _
                                      ByVal mPaperid As Integer, ByVal qddemode As Integer) As Integer
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = ""
        sqlStr = "select b.id,b.name,b.descript,b.graphytype,b.pid from ins_cpt_item a ,pub_cpt_item b where a.id=? and a.pub_id=b.id"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srctype)
        If Not srcDb.QueryInterfacePara(sqlStr, ds, "") Then Return 0
        Dim pubid As Integer = ds.Tables(0).Rows(0)("id")
        Dim puborderid As Integer
        ' Runs before the instance lookup. Any pub item, shape, param, property and detail rows
        ' that InductPubCPT writes are therefore already in destDb even when an instance for the
        ' resulting pub id is found below.
        Dim desPubId As Integer = InductPubCPT(pubid, qddemode)

        '===============================================
        Dim orderid As Integer = 0
        Dim my_ds As DataSet = Nothing
        sqlStr = "select id from ins_cpt_item where pid=? and pub_id=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(mPaperid)
        destDb.SqlParameters.Add(desPubId)
        destDb.QueryInterfacePara(sqlStr, my_ds, "")
        ' At most one instance per paper and destination pub id is created here. A second source
        ' instance that maps to the same destination pub item returns the first one's id, and its
        ' own ins_cpt_item_property rows are not copied.
        If my_ds.Tables(0).Rows.Count = 0 Then
            ' The new instance id comes from DBOperationClass.GetNextins_cpt_item and is used both
            ' for the insert and as the pid of the copied property rows.
            orderid = DBOperationClass.GetNextins_cpt_item
            InsertIns_cpt_item(orderid, mPaperid, desPubId)
            CopyIns_cpt_item_property(srctype, orderid)
            Return orderid

        Else
            orderid = my_ds.Tables(0).Rows(0)("id")
            Return orderid
        End If
    End Function

#End Region


    ''' <summary>
    ''' Maps source pub item srcId to a destination pub item. If destDb has the same name and
    ''' descript under the same pid and IsCompletelySame agrees, the existing id is returned and
    ''' nothing is written. If the name and descript exist but the item differs, a copy is inserted
    ''' under the name from DBOperationClass.GetCopyName. If the name and descript do not exist, a
    ''' copy keeps the source name. Copies also get their shape, params, properties and detail rows.
    ''' Returns 0 when the source row cannot be read.
    ''' </summary>
    Public Function InductPubCPT(ByVal srcId As Integer, ByVal qddemode As Integer) As Integer

        Dim ds As DataSet = Nothing
        Dim sqlStr As String = ""

        sqlStr = " select id,name,descript,graphytype,pid from pub_cpt_item where id=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcId)

        If Not srcDb.QueryInterfacePara(sqlStr, ds, "") Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        '源构件的属性
        Dim srcName As String = ds.Tables(0).Rows(0)("name")
        Dim srcDes As String = ds.Tables(0).Rows(0)("descript")
        Dim srcGraphy As Integer = ds.Tables(0).Rows(0)("graphytype")
        Dim srcpid As Integer = ds.Tables(0).Rows(0)("pid")

        '1.名称描述都相同
        '1.1如果obid也相同且构件属性相同
        '1.2(pid,name,des)无graphy也相同或ob不同，graphy相
        '1.3ob不同且graphy不同
        '2.名称描述不都相同
        '===========================================
        Dim FinalCptID As Integer = 0
        Dim destName As String = ""
        Dim destDes As String = ""
        Dim destgraphytype As Integer = 0
        Dim NewPid As Integer
        NewPid = srcpid
        ' IsSameNameDes ignores pid, while IsCompletelySame requires the same pid. So an item with
        ' equal name and descript under another pid still counts as a clash and takes the
        ' renamed-copy branch below.
        If IsSameNameDes(srcName, srcDes) Then
            If IsCompletelySame(srcpid, srcName, srcDes, srcGraphy, srcId) Then
                Dim my_ds As DataSet = Nothing
                sqlStr = "select id  from pub_cpt_item where name=? and descript=? and pid=?"
                destDb.SqlParameters.Clear()
                destDb.SqlParameters.Add(srcName)
                destDb.SqlParameters.Add(srcDes)
                destDb.SqlParameters.Add(srcpid)
                destDb.QueryInterfacePara(sqlStr, my_ds, "")
                ' Repeats the lookup that IsCompletelySame used and returns the id from the first
                ' row of that result.
                Return my_ds.Tables(0).Rows(0)("id")
            Else
                FinalCptID = DBOperationClass.GetTableNextID("pub_cpt_item")
                ' NewPid still equals srcpid here, so the copy name is worked out for the source
                ' item's own pid.
                srcName = DBOperationClass.GetCopyName(NewPid, srcName)
                ' As in the branch below, a custom shape is passed through CopyPub_cpt_graphy.
                destgraphytype = CopyPub_cpt_graphy(srcGraphy)
                ' The pub_cpt_item row is written first. The param, property and detail copies
                ' that follow all use FinalCptID as their pid.
                InsertPub_cpt_item(srcpid, FinalCptID, srcName, srcDes, destgraphytype)
                CopyPub_cpt_item_param(srcId, FinalCptID)
                CopyPub_cpt_item_property(srcId, FinalCptID)
                ' Copies the detail rows under the new id. The source id is passed so the detail
                ' rows are read from the source pub item.
                InductQDDEByPubId(FinalCptID, srcId, qddemode)
                Return FinalCptID

            End If
        Else
            NewPid = srcpid
            FinalCptID = DBOperationClass.GetTableNextID("pub_cpt_item")
            destName = srcName
            destDes = srcDes
            destgraphytype = CopyPub_cpt_graphy(srcGraphy)
            InsertPub_cpt_item(NewPid, FinalCptID, destName, destDes, destgraphytype)
            CopyPub_cpt_item_param(srcId, FinalCptID)
            CopyPub_cpt_item_property(srcId, FinalCptID)
            InductQDDEByPubId(FinalCptID, srcId, qddemode)

            Return FinalCptID
        End If

    End Function
    '生成构件名称和描述都相同的构件实例
    Private Function IsSameNameDes(ByVal srcName As String, ByVal srcDes As String) As Boolean
        ' True when destDb has at least one pub_cpt_item with exactly this name and descript,
        ' whatever its pid. A failed query counts as false, which sends InductPubCPT to the branch
        ' that inserts a copy keeping the original name.
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = "select id, graphytype from pub_cpt_item where name=? and descript=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(srcName)
        destDb.SqlParameters.Add(srcDes)
        If Not destDb.QueryInterfacePara(sqlStr, ds, "") Then Return False

        If ds.Tables(0).Rows.Count = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' True only when all of these hold: destDb has a row with the same name, descript and pid; the
    ''' source shape is not a custom one; that row's graphytype equals srcGraphy; and each source
    ''' param value, in id order, equals the destination value at the same position. For example,
    ''' source 200,300 against destination 200,300,50 gives true because extra destination rows are
    ''' not compared, and destination 200 alone gives false.
    ''' </summary>
    Private Function IsCompletelySame(ByVal srcpid As Integer, _
                                      ByVal srcName As String, _
                                      ByVal srcDes As String, _
                                      ByVal srcGraphy As Integer, ByVal srcId As Integer) As Boolean
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = "select id, graphytype from pub_cpt_item where name=? and descript=? and pid=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(srcName)
        destDb.SqlParameters.Add(srcDes)
        destDb.SqlParameters.Add(srcpid)
        If Not destDb.QueryInterfacePara(sqlStr, ds, "") Then
            MsgBox("IsCompletelySame")
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then Return False
        ' A custom shape always gives false. CopyPub_cpt_graphy gives such a shape a new
        ' graphytype in destDb, so no existing destination item is treated as identical.
        If IsZDYGraphy(srcGraphy) = True Then Return False
        Dim destCptId As Integer = ds.Tables(0).Rows(0)("id")
        Dim destCptGraphy As Integer = ds.Tables(0).Rows(0)("graphytype")
        If destCptGraphy = srcGraphy Then
            Dim my_ds As DataSet = Nothing
            ' The same statement runs on srcDb for srcId and then on destDb for destCptId. The
            ' destination result is read into ds, replacing the pub_cpt_item rows whose id and
            ' graphytype were already taken out above.
            sqlStr = "select value from pub_cpt_item_param where pid=? order by id"
            srcDb.SqlParameters.Clear()
            srcDb.SqlParameters.Add(srcId)

            srcDb.QueryInterfacePara(sqlStr, my_ds, "")
            ' A source item with no params counts as identical once the shapes match, whatever
            ' params the destination item has.
            If my_ds.Tables(0).Rows.Count = 0 Then Return True
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(destCptId)
            destDb.QueryInterfacePara(sqlStr, ds, "")
            If ds.Tables(0).Rows.Count < my_ds.Tables(0).Rows.Count Then Return False
            Dim i As Integer
            For i = 0 To my_ds.Tables(0).Rows.Count - 1
                ' Values are compared after CInt, so stored values that round to the same integer
                ' count as equal. For example, 200 and 200.4 both give 200.
                If CInt(my_ds.Tables(0).Rows(i)("value")) <> CInt(ds.Tables(0).Rows(i)("value")) Then Return False
            Next
        Else
            Return False
        End If
        Return True


    End Function

    ''' <summary>
    ''' Returns the graphytype to store on the copied item. A shape with no pub_cpt_ZDYgraphy_param
    ''' rows in srcDb is returned unchanged and shared by id. A custom shape gets a new
    ''' pub_cpt_graphy row in destDb with the source shape's pid and name, and its ZDY rows and
    ''' pub_cpt_graphy_param rows are copied under the new id. Query failures show a MsgBox and
    ''' return 0.
    ''' </summary>
    Private Function CopyPub_cpt_graphy(ByVal srcgraphytype As Integer) As Integer
        Dim destGraphyType As Integer
        Dim destGraphyName As String
        Dim destGraphyPid As Integer
        Dim destGraphyDes As String
        Dim ds As DataSet = Nothing
        Dim srcSQLstr As String = "select pid ,isline,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcgraphytype)

        If Not srcDb.QueryInterfacePara(srcSQLstr, ds, "") Then
            MsgBox("构件导入自定义图片出错!")
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then Return srcgraphytype

        ' The query filtered pid to srcgraphytype, so srcPId equals srcgraphytype. It is used as
        ' the pub_cpt_graphy id whose name and pid are copied.
        Dim srcPId As Integer = ds.Tables(0).Rows(0)(0)
        Dim my_ds As DataSet = Nothing
        srcSQLstr = "select pid,name from pub_cpt_graphy where id=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcPId)
        If Not srcDb.QueryInterfacePara(srcSQLstr, my_ds, "") Then
            MsgBox("构件导入自定义图片出错!")
            Return 0
        End If
        destGraphyName = my_ds.Tables(0).Rows(0)("name")
        destGraphyPid = my_ds.Tables(0).Rows(0)("pid")
        ' The new shape id is taken from DBOperationClass.GetTableNextID for pub_cpt_graphy and is
        ' also the value returned at the end.
        destGraphyType = DBOperationClass.GetTableNextID("pub_cpt_graphy")
        ' Values are positional: pid, new id, name, then an empty string for the fourth column.
        ' This relies on the column order of pub_cpt_graphy in destDb.
        Dim destSqlstr As String = "insert into pub_cpt_graphy values(?,?,?,?)"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(destGraphyPid)
        destDb.SqlParameters.Add(destGraphyType)
        destDb.SqlParameters.Add(destGraphyName)
        destDb.SqlParameters.Add("")
        destDb.ExecSQLPara(destSqlstr, True, "", CommandType.Text)

        destSqlstr = "insert into pub_cpt_ZDYgraphy_param values(?,?,?,?,?,?,?,?)"
        Dim i As Integer
        ' Each custom-shape row is copied as is, except that pid becomes the new shape id.
        For i = 0 To ds.Tables(0).Rows.Count - 1

            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(destGraphyType)
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("isline"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("x1"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("y1"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("x2"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("y2"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("x3"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("y3"))
            destDb.ExecSQLPara(destSqlstr, True, "", CommandType.Text)
        Next
        srcSQLstr = "select pid,id,x,y,value from pub_cpt_graphy_param where pid=?"

        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcgraphytype)
        ' ds is reused here because the ZDY rows have already been inserted.
        If Not srcDb.QueryInterfacePara(srcSQLstr, ds, "") Then
            MsgBox("构件导入自定义图片出错!")
            Return 0

        End If
        ' Reached after the new pub_cpt_graphy and ZDY rows are written. A 0 returned here leaves
        ' those rows in destDb, and the caller stores 0 as the item's graphytype.
        If ds.Tables(0).Rows.Count = 0 Then
            MsgBox("构件导入自定义图片出错!")
            Return 0
        End If
        destSqlstr = "insert into pub_cpt_graphy_param values(?,?,?,?,?)"
        Dim j As Integer
        For j = 0 To ds.Tables(0).Rows.Count - 1
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(destGraphyType)
            ' Keeps the source row's id and only replaces pid, so the copied rows carry the same
            ' ids as the source shape's rows.
            destDb.SqlParameters.Add(ds.Tables(0).Rows(j)("id"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(j)("x"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(j)("y"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(j)("value"))
            destDb.ExecSQLPara(destSqlstr, True, "", CommandType.Text)
        Next
        Return destGraphyType
    End Function

    ''' <summary>
    ''' Inserts a pub_cpt_item row positionally as pid, id, name, descript, graphytype, orderid. The
    ''' orderid puts the new item after all existing items under the same pid.
    ''' </summary>
    Private Sub InsertPub_cpt_item(ByVal pid As Integer, _
                                      ByVal id As Integer, _
                                      ByVal name As String, _
                                      ByVal descript As String, _
                                      ByVal graphytype As Integer)
        Dim orderid As Integer = GetNextPub_cpt_itemOrderid(pid)
        Dim sqlStr As String = ""
        sqlStr = "insert into pub_cpt_item values(?,?,?,?,?,?)"

        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(pid)
        destDb.SqlParameters.Add(id)
        destDb.SqlParameters.Add(name)
        destDb.SqlParameters.Add(descript)
        destDb.SqlParameters.Add(graphytype)
        destDb.SqlParameters.Add(orderid)
        destDb.ExecSQLPara(sqlStr, True, "新增出错")

    End Sub

    ''' <summary>
    ''' Builds "name(descript)" from destDb for one pub item. For example, name KZ1 with descript
    ''' 400x400 gives "KZ1(400x400)". Returns "" when the query fails or the id is absent.
    ''' </summary>
    Private Function GetNameDesByPubId(ByVal pubid As Integer) As String
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = "select name,descript from pub_cpt_item where id=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(pubid)
        If Not destDb.QueryInterfacePara(sqlStr, ds, "") Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then Return ""
        Dim name As String = ds.Tables(0).Rows(0)("name")
        Dim des As String = ds.Tables(0).Rows(0)("descript")
        Return name & "(" & des & ")"
    End Function

    '构件实例名称和pubid和表图id都相同的公共实例
    Private Sub CopyPub_cpt_item_property(ByVal srcPid As Integer, ByVal pid As Integer)
        ' Copies the property rows of source pub item srcPid to destination pub item pid, giving
        ' each row a new id. For class 房间, each row's reid column holds a comma list of source pub
        ' ids; every numeric, non-zero entry is itself induced through InductPubCPT and the list
        ' is rebuilt from the returned ids. Other classes copy name and value and store 0 in the
        ' last column.
        Dim sqlstr As String = Nothing
        Dim ds As DataSet = Nothing

        sqlstr = "select * from pub_cpt_item_property where  pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcPid)
        If srcDb.QueryInterfacePara(sqlstr, ds, "查询构件实例公共数据表不成功！") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim insid As Integer


        Dim i As Integer
        ' The class name is looked up in srcDb from the source pub id, so the branch depends on
        ' the source item's class.
        Dim cptname As String = GetClassNameByPubid(srcPid)
        If cptname = "房间" Then
            For i = 0 To ds.Tables(0).Rows.Count - 1
                Dim newinsId As Integer = 0
                Dim rename As String = ""
                ' reid is split on commas. For example, "12,0,x,15" induces 12 and 15 only,
                ' because 0 and x fail the test below. If they map to 40 and 41, the stored list
                ' is "40,41," with a trailing comma.
                Dim cptpropertys As String() = CStr(ds.Tables(0).Rows(i)("reid")).Split(","c)
                If Not cptpropertys Is Nothing AndAlso cptpropertys.Length > 0 Then
                    ' The mode is re-read from destDb for every property row, and it governs how
                    ' the referenced items' detail rows are merged.
                    Dim qddemode As Integer = GetQDDEMode()
                    Dim j As Integer
                    For j = 0 To cptpropertys.Length - 1
                        If IsNumeric(cptpropertys(j)) AndAlso CInt(cptpropertys(j)) <> 0 Then
                            ' Recursive. The referenced item goes through the full match-or-copy
                            ' path, so it may come back as an existing destination id or as a new
                            ' copy whose own properties and details are copied in turn.
                            newinsId = InductPubCPT(CInt(cptpropertys(j)), qddemode)
                            rename = rename & newinsId & ","
                        End If
                    Next
                End If


                ' For 房间 rows the value column is written as "" and the rebuilt id list goes in
                ' the last column.
                sqlstr = "insert into pub_cpt_item_property values(?,?,?,?,?)"
                insid = DBOperationClass.GetTableNextID("pub_cpt_item_property")
                destDb.SqlParameters.Clear()
                destDb.SqlParameters.Add(pid)
                destDb.SqlParameters.Add(insid)
                destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("name"))
                destDb.SqlParameters.Add("")
                destDb.SqlParameters.Add(rename)
                destDb.ExecSQLPara(sqlstr, True, "公共出错")
            Next
        Else

            For i = 0 To ds.Tables(0).Rows.Count - 1
                sqlstr = "insert into pub_cpt_item_property values(?,?,?,?,?)"
                insid = DBOperationClass.GetTableNextID("pub_cpt_item_property")
                destDb.SqlParameters.Clear()
                destDb.SqlParameters.Add(pid)
                destDb.SqlParameters.Add(insid)
                destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("name"))
                destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("value"))
                destDb.SqlParameters.Add(0)
                destDb.ExecSQLPara(sqlstr, True, "公共出错")
            Next
        End If


    End Sub

    ''' <summary>
    ''' Copies every param row of source pub item srcpid to destination pub item pid, keeping each
    ''' row's id and value. Keeping the ids keeps the order that IsCompletelySame relies on when it
    ''' compares values by position after ordering by id.
    ''' </summary>
    Private Sub CopyPub_cpt_item_param(ByVal srcpid As Integer, ByVal pid As Integer)
        Dim sqlStr As String = Nothing
        Dim ds2 As DataSet = Nothing
        sqlStr = "select * from pub_cpt_item_param where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcpid)
        If Not srcDb.QueryInterfacePara(sqlStr, ds2, "") Then Exit Sub
        If ds2.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To ds2.Tables(0).Rows.Count - 1
            sqlStr = "insert into pub_cpt_item_param values(?,?,?) "
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(pid)
            destDb.SqlParameters.Add(ds2.Tables(0).Rows(i)("id"))
            destDb.SqlParameters.Add(ds2.Tables(0).Rows(i)("value"))
            destDb.ExecSQLPara(sqlStr, True, "")
        Next
    End Sub

    ''' <summary>
    ''' Uses the same test as CopyPub_cpt_graphy: a graphytype counts as custom when srcDb has at
    ''' least one pub_cpt_ZDYgraphy_param row with that pid. A failed query shows a MsgBox and
    ''' counts as not custom.
    ''' </summary>
    Private Function IsZDYGraphy(ByVal srcgraphytype As Integer) As Boolean

        Dim ds As DataSet = Nothing
        Dim srcSQLstr As String = "select pid ,isline,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcgraphytype)

        If Not srcDb.QueryInterfacePara(srcSQLstr, ds, "") Then
            MsgBox("构件导入自定义图片出错!")
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns 1 whatever the arguments are, so every ins_cpt_item inserted by InsertIns_cpt_item
    ''' gets orderid 1.
    ''' </summary>
    Private Function GetNextins_cpt_itemOrderid(ByVal pid As Integer, ByVal pubid As Integer) As Integer

        Return 1

    End Function

    ''' <summary>
    ''' One past the largest orderid among destDb's pub_cpt_item rows under pid. For example,
    ''' existing 1, 2 and 5 give 6. With no rows, max returns DBNull and the result is 1.
    ''' </summary>
    Private Function GetNextPub_cpt_itemOrderid(ByVal pid As Integer) As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select max(orderid) from pub_cpt_item  where pid=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(pid)
        destDb.QueryInterfacePara(sqlstr, ds, "查询公共构件表出错!")

        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        Else
            Return ds.Tables(0).Rows(0)(0) + 1
        End If
    End Function

    ''' <summary>
    ''' InductInsCPT passes the destination paper id as pubid and the destination pub item id as
    ''' pub_id. The row is written as id, paper, pub item, orderid.
    ''' </summary>
    Private Sub InsertIns_cpt_item(ByVal id As Integer, ByVal pubid As Integer, ByVal pub_id As Integer)
        Dim sqlStr As String
        sqlStr = "insert into ins_cpt_item values(?,?,?,?)"
        Dim orderid As Integer = GetNextins_cpt_itemOrderid(pubid, pub_id)
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(id)
        destDb.SqlParameters.Add(pubid)
        destDb.SqlParameters.Add(pub_id)
        destDb.SqlParameters.Add(orderid)
        destDb.ExecSQLPara(sqlStr, True, "插入构件实例失败！")
    End Sub

    ''' <summary>
    ''' Copies the name and value of every ins_cpt_item_property row of source instance srcpid to
    ''' new instance pid. Each copied row gets a new id from DBOperationClass.GetTableNextID.
    ''' </summary>
    Private Sub CopyIns_cpt_item_property(ByVal srcpid As Integer, ByVal pid As Integer)
        Dim sqlstr As String = Nothing

        Dim ds As DataSet = Nothing
        sqlstr = "select * from ins_cpt_item_property where  pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcpid)

        If Not srcDb.QueryInterfacePara(sqlstr, ds, "查询构件实例公共数据表不成功！") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim insid As Integer = 0


        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into ins_cpt_item_property values(?,?,?,?)"
            insid = DBOperationClass.GetTableNextID("ins_cpt_item_property")
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(pid)
            destDb.SqlParameters.Add(insid)
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("name"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("value"))
            destDb.ExecSQLPara(sqlstr, True, "CopyIns_cpt_item_property出错")
        Next
    End Sub

    ''' <summary>
    ''' Resolves the typename of a source pub item through pub_cpt_class. Returns "" when the query
    ''' fails or no row matches.
    ''' </summary>
    Private Function GetClassNameByPubid(ByVal pub_id As Integer) As String

        Dim ds As DataSet = Nothing
        Dim classname As String
        Dim sqlStr As String = "select a.typename from pub_cpt_class a ,pub_cpt_item b where b.id=? and b.pid= a.id"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(pub_id)
        If Not srcDb.QueryInterfacePara(sqlStr, ds, "查询构件类型出错！") Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return ""
        End If
        classname = ds.Tables(0).Rows(0)(0)
        ds.Dispose()
        ds = Nothing
        Return classname
    End Function
    ''' <summary>
    ''' Same lookup as GetClassNameByPubid, but it starts from an ins_cpt_item id and goes through
    ''' that instance's pub_id.
    ''' </summary>
    Private Function GetClassName(ByVal ins_id As Integer) As String

        Dim ds As DataSet = Nothing
        Dim classname As String
        Dim sqlStr As String = "select a.typename from pub_cpt_class a ,pub_cpt_item b ,ins_cpt_item c where  c.id=? and  b.id=c.pub_id and b.pid= a.id"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(ins_id)
        If Not srcDb.QueryInterfacePara(sqlStr, ds, "查询构件类型出错！") Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then


            ds.Dispose()
            ds = Nothing
            Return ""
        End If
        classname = ds.Tables(0).Rows(0)(0)
        Return classname
    End Function
#End Region

#Region "清单定额"
    '所有的源图纸
    Public Sub InductQDDE(ByVal qddeMode As Integer)
        ' Copies srcDb's whole pub_qdk library into destDb, one source row at a time. Mode 1
        ' groups by pub_fb name: a missing fb gets a new fb, a placeholder qd with an "AB" number
        ' and all the source qd's de rows; an existing fb gets only the de rows it lacks, added to
        ' the qd GetDeQd picks. Other modes copy is_cs 0 rows unless an identical qd exists, and
        ' for is_cs 1 rows either add missing de rows to the matching qd or copy the qd.
        Dim qdid As Integer = 0
        Dim qdno As String = ""

        '源项目定额库get



        Dim ds As DataSet = Nothing
        Dim sqlStr As String = "select pid,qd_id,is_cs,zy_no,zy_na,fb_no,fb_na,qd_no,qd_na,dw,qd_sx,orderid  from pub_qdk"
        srcDb.SqlParameters.Clear()
        ' No error text is passed on this query, so a failure ends the import without a message
        ' from this call.
        If srcDb.QueryInterfacePara(sqlStr, ds) = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub


        Dim is_cs As Integer = 0
        Dim zy_no As String = ""
        Dim zy_na As String = ""
        Dim fb_no As String = ""
        Dim fb_na As String = ""
        Dim qd_no As String = ""
        Dim qd_na As String = ""
        Dim dw As String = ""
        Dim qd_sx As String = ""

        Dim pid As Integer = 0
        If qddeMode = 1 Then

            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                qdid = ds.Tables(0).Rows(i)("pid")
                qdno = ds.Tables(0).Rows(i)("qd_id")
                is_cs = ds.Tables(0).Rows(i)("is_cs")

                zy_no = ds.Tables(0).Rows(i)("zy_no")
                zy_na = ds.Tables(0).Rows(i)("zy_na")
                fb_no = ds.Tables(0).Rows(i)("fb_no")
                fb_na = ""
                If Not Convert.IsDBNull(ds.Tables(0).Rows(i)("fb_na")) Then
                    fb_na = ds.Tables(0).Rows(i)("fb_na")
                End If
                qd_no = ds.Tables(0).Rows(i)("qd_no")
                qd_na = ds.Tables(0).Rows(i)("qd_na")
                dw = ds.Tables(0).Rows(i)("dw")
                qd_sx = ""
                If Not Convert.IsDBNull(ds.Tables(0).Rows(i)("qd_sx")) Then
                    qd_sx = ds.Tables(0).Rows(i)("qd_sx")
                End If
                pid = ds.Tables(0).Rows(i)("orderid")
                '结构
                If IsExistSameFB(qd_no) = False Then

                    ' IsExistSameFB just returned false, so a pub_fb with the source fb's name is
                    ' created. Its id becomes the pid of the placeholder qd.
                    Dim fbid As Integer = InsertPub_fb(qd_no)
                    ' String overload: the next free number with prefix "AB". For example, with
                    ' AB001 and AB002 already in destDb it returns AB003.
                    Dim maqnewqdno As String = GetPub_qdkNextqdno("AB")
                    InsertPub_qdk_DE(maqnewqdno, fbid, is_cs)
                    Dim ds_de As DataSet = Nothing
                    sqlStr = "select * from pub_dek where fx_no=?"
                    srcDb.SqlParameters.Clear()
                    srcDb.SqlParameters.Add(qd_no)
                    ' On a failed or empty de query only this row's de copy is skipped. The fb and
                    ' placeholder qd inserted just above stay in destDb.
                    If Not srcDb.QueryInterfacePara(sqlStr, ds_de) Then Continue For
                    If ds_de.Tables(0).Rows.Count = 0 Then Continue For
                    Dim j As Integer
                    For j = 0 To ds_de.Tables(0).Rows.Count - 1
                        ' Every source de of this qd is filed under the new placeholder number,
                        ' and each gets the next orderid under it.
                        InsertPub_dek_DE(qd_no, ds_de.Tables(0).Rows(j)("de_no"), maqnewqdno)
                    Next

                Else

                    ' destfbid is not used afterwards in this branch. GetDeQd is what picks the qd
                    ' that receives the de rows, creating a placeholder if the fb has none with
                    ' this is_cs.
                    Dim destfbid As Integer = GetPub_fbId(qd_no)
                    Dim destqdno As String = GetDeQd(qd_no, is_cs)

                    Dim ds_de As DataSet = Nothing
                    sqlStr = "select * from pub_dek  where fx_no=?"

                    srcDb.SqlParameters.Clear()
                    srcDb.SqlParameters.Add(qd_no)
                    ' A failed query here ends the whole import, unlike the Continue For used in
                    ' the other branch.
                    If Not srcDb.QueryInterfacePara(sqlStr, ds_de) Then Exit Sub

                    Dim j As Integer
                    Dim de_no As String
                    Dim de_fxno As String
                    For j = 0 To ds_de.Tables(0).Rows.Count - 1
                        de_no = ds_de.Tables(0).Rows(j)("de_no")
                        de_fxno = ds_de.Tables(0).Rows(j)("fx_no")
                        ' The check looks in destDb for this de_no under any qd whose fb has the
                        ' source qd's fb name, after the feature lists match. A de already filed
                        ' anywhere under that fb name is therefore not added again.
                        If IsExistSameDE_DE(de_fxno, de_no) = False Then
                            InsertPub_dek_DE(de_fxno, de_no, destqdno)
                            '定额
                        End If

                    Next
                End If
            Next
        Else


            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                qdid = ds.Tables(0).Rows(i)("pid")
                qdno = ds.Tables(0).Rows(i)("qd_id")
                is_cs = ds.Tables(0).Rows(i)("is_cs")
                zy_no = ds.Tables(0).Rows(i)("zy_no")
                zy_na = ds.Tables(0).Rows(i)("zy_na")
                fb_no = ds.Tables(0).Rows(i)("fb_no")
                fb_na = ""
                If Not Convert.IsDBNull(ds.Tables(0).Rows(i)("fb_na")) Then
                    fb_na = ds.Tables(0).Rows(i)("fb_na")
                End If

                qd_no = ds.Tables(0).Rows(i)("qd_no")
                qd_na = ds.Tables(0).Rows(i)("qd_na")
                dw = ds.Tables(0).Rows(i)("dw")
                qd_sx = ""
                If Not Convert.IsDBNull(ds.Tables(0).Rows(i)("qd_sx")) Then
                    qd_sx = ds.Tables(0).Rows(i)("qd_sx")
                End If

                pid = ds.Tables(0).Rows(i)("orderid")

                '取格式相同的不重复的清单

                '1.格式也相同
                '1.0取可用且格式相同，没有的话往下
                '1.1保存目标项目下定额库里没有的可用的清单
                '1.1.2更新该清单下的定额，还要加上清单特征，
                '1.2保存目标项目下定额库里没有的不可用的清单
                '1.3格式不同
                '1.3.1另存一个不同的清单

                '清单
                If is_cs = 0 Then

                    ' is_cs is 0 here, so this looks for a destination qd with the same number,
                    ' name and dw that is not a 措施 row.
                    If IsExisSameQD_QD(qd_no, qd_na, is_cs, dw) Then
                        '1.1保存目标项目下定额库里没有的可用的清单
                        If IsExistSameQDDE_QD(qd_no) = False Then
                            ' Returns qd_no itself when destDb has no pub_qdk with that number,
                            ' otherwise the next free number derived from it. The qd, its de rows
                            ' and its features are then copied under that number.
                            Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                            Insertpub_qdk_QD(qd_no, maxnewqdno)
                            InsertPub_dek_QD(qd_no, maxnewqdno)
                            InsertSys_qd_xmtz2(qd_no, maxnewqdno)

                        End If


                    Else
                        '1.3另存一个不同的清单
                        Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                        Insertpub_qdk_QD(qd_no, maxnewqdno)
                        InsertPub_dek_QD(qd_no, maxnewqdno)
                        InsertSys_qd_xmtz2(qd_no, maxnewqdno)
                    End If

                    '清单特征

                ElseIf is_cs = 1 Then
                    Dim ds_de As DataSet = Nothing
                    ' IsExisSameCS_CS reads the name and dw of qd_no from srcDb and looks for a
                    ' destination row with the same number, name, dw and is_cs 1.
                    If IsExisSameCS_CS(qd_no) Then

                        sqlStr = "select * from pub_dek where fx_no=?"
                        srcDb.SqlParameters.Clear()
                        srcDb.SqlParameters.Add(qd_no)

                        If Not srcDb.QueryInterfacePara(sqlStr, ds_de) Then Exit Sub
                        If ds_de.Tables(0).Rows.Count = 0 Then
                            Continue For
                        End If
                        Dim j As Integer
                        For j = 0 To ds_de.Tables(0).Rows.Count - 1
                            ' This Continue For belongs to the inner j loop, so only this de is
                            ' skipped and the remaining de rows are still checked.
                            If IsExistSameDE_CS(qd_no, ds_de.Tables(0).Rows(j)("de_no")) Then
                                Continue For
                            End If

                            ' The destination already has a qd with this number, so the de is
                            ' filed under qd_no unchanged and keeps its source orderid.
                            InsertPub_dek_CS(qd_no, ds_de.Tables(0).Rows(j)("de_no"), qd_no)

                        Next
                    Else
                        '另存一个不同的清单
                        Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                        Insertpub_qdk_QD(qd_no, maxnewqdno)
                        InsertPub_dek_QD(qd_no, maxnewqdno)
                        InsertSys_qd_xmtz2(qd_no, maxnewqdno)
                    End If
                End If

            Next
        End If


    End Sub

    ''' <summary>
    ''' One past the largest pub_dek orderid in destDb under fx_no. For example, 3 and 4 give 5.
    ''' With no rows, max is DBNull and the result is 1.
    ''' </summary>
    Private Function Getpub_dekNextOrderid(ByVal fx_no As String) As Integer
        Dim sqlStr As String
        Dim ds As DataSet = Nothing

        sqlStr = "select max(orderid) from pub_dek where fx_no=? "
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(fx_no)
        destDb.QueryInterfacePara(sqlStr, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1

        End If
        Return ds.Tables(0).Rows(0)(0) + 1
    End Function

    ''' <summary>
    ''' True when countitem is empty, or when the destination component's shape has a count item
    ''' matching it. Custom-area shapes compare names exactly against pub_class_DeFinedCount. Other
    ''' shapes use ComponentMath.IsSameCountItem against pub_cpt_count. Both return the matched
    ''' destination name in recountItem.
    ''' </summary>
    Private Function IsTheSameCountitem(ByVal countitem As String, ByVal pub_id As Integer, ByRef recountItem As String) As Boolean
        ' An empty or Nothing countitem returns True without touching recountItem. Callers preset
        ' recountItem to "" and copy it back, so an empty count item stays empty.
        If (countitem Is Nothing) OrElse countitem = "" Then
            Return True
        End If
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select graphytype from pub_cpt_item where id =?  "
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(pub_id)

        If PubModule.g_db.QueryInterfacePara(sqlstr, ds, "查询公共构件出错") = False Then Return False
        If ((ds Is Nothing) OrElse ds.Tables(0).Rows.Count = 0) Then Return False

        ' The graphytype from the first row is passed to IsZDYArea and then used as the pid
        ' parameter of the next query, which replaces ds.
        If ZDYAreaClass.IsZDYArea(ds.Tables(0).Rows(0)(0)) = True Then
            sqlstr = "select b.name from pub_cpt_graphy a,pub_class_DeFinedCount b where a.pid=b.pid  and a.id =?  "

            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(ds.Tables(0).Rows(0)(0))

            If destDb.QueryInterfacePara(sqlstr, ds, "查询公共构件出错") = False Then Return False
            If ds.Tables(0).Rows.Count = 0 Then Return False
            Dim k As Integer

            ' The first count name equal to countitem wins, and that same name is returned through
            ' recountItem.
            For k = 0 To ds.Tables(0).Rows.Count - 1
                If CStr(ds.Tables(0).Rows(k)("name")) = countitem Then
                    recountItem = CStr(ds.Tables(0).Rows(k)("name"))
                    Return True
                End If

            Next
            Return False

        Else
            sqlstr = "select * from pub_cpt_count where pid =?  "
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(ds.Tables(0).Rows(0)(0))

            If destDb.QueryInterfacePara(sqlstr, ds, "查询公共构件出错") = False Then Return False
            If ds.Tables(0).Rows.Count = 0 Then Return False

            Dim k As Integer

            For k = 0 To ds.Tables(0).Rows.Count - 1
                If ComponentMath.IsSameCountItem(ds.Tables(0).Rows(k)("name"), countitem) Then
                    recountItem = ds.Tables(0).Rows(k)("name")
                    Return True
                End If

            Next
            Return False
        End If

    End Function
    ''' <summary>
    ''' Bulk form of InductQDDEByPubId. Source detail rows are grouped by the source class, taken as
    ''' pub_cpt_item.pid. Destination pub items that have no detail rows yet, and whose class also
    ''' exists in srcDb, are grouped the same way. Each destination item of a class then receives
    ''' every detail row of the source class, merged under the mode-1 or qd-matching rules.
    ''' </summary>
    Public Sub InductQDDEByPubIdCountItem1(ByVal qddeMode As Integer)
        '查询出这个公共名应下的所有
        '为每个公共ID创建一个集合
        '将公共ID下的所有清单定义放入集合
        Dim mark As Integer = 0
        Dim de_fxno As String = ""
        Dim name As String = ""
        Dim iscs As Integer = 0

        Dim parentid As String = ""
        Dim qd_no As String = ""
        Dim qd_name As String = ""
        Dim qd_dw As String = ""
        Dim countitem As String = ""
        Dim pro As String = ""
        Dim AddStr As String = ""
        Dim calcrule As String = ""
        Dim express As String = ""
        Dim qd_set As New Collection
        Dim ds As DataSet = Nothing
        '建立与清单定义表的关系
        Dim sqlstr As String = ""

        ' Ordered by class id, so each class's rows are added to its collection in one run.
        sqlstr = "select b.pid as classid, a.id,a.pid, a.parent_id, a.qd_no ,a.qd_name,a.qd_dw,a.countitem,a.property,a.AddStr,a.calcrule,a.express from pub_cpt_item_detail a, pub_cpt_item b where a.pid=b.id order by b.pid"
        srcDb.SqlParameters.Clear()
        If srcDb.QueryInterfacePara(sqlstr, ds, "查询构件实例清单项目表出错") = False Then Exit Sub


        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim sdrd As DataRow = Nothing
        For Each sdrd In ds.Tables(0).Rows
            Dim classid As Integer = sdrd("classid")
            Dim kcpt As New pub_cpt_detail
            kcpt.pid = sdrd("pid")
            kcpt.id = sdrd("id")
            kcpt.parentid = sdrd("parent_id")
            kcpt.qdno = sdrd("qd_no")
            kcpt.qdna = sdrd("qd_name")
            kcpt.dw = sdrd("qd_dw")
            kcpt.countitem = sdrd("countitem")
            kcpt.pro = sdrd("property")
            kcpt.addstr = sdrd("addstr")
            kcpt.calcrule = sdrd("calcrule")
            kcpt.express = sdrd("express")
            Dim ms_cpt As Collection

            ' Collection keys are strings, so classid.ToString is used both to add and to look up.
            ' One collection of pub_cpt_detail is built per class.
            If qd_set.Contains(classid.ToString) Then
                ms_cpt = qd_set(classid.ToString)

            Else
                ms_cpt = New Collection
                qd_set.Add(ms_cpt, classid.ToString)
            End If
            ms_cpt.Add(kcpt)


        Next
        Dim insset As New Collection
        sqlstr = "select id,pid from pub_cpt_item"
        srcDb.SqlParameters.Clear()
        srcDb.QueryInterfacePara(sqlstr, ds, "")
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim d As Integer
        For d = 0 To ds.Tables(0).Rows.Count - 1
            ' Only whether a class key exists is used later. The first source pub id seen for each
            ' class is the value stored.
            If insset.Contains(CStr(ds.Tables(0).Rows(d)("pid"))) = True Then
                Continue For
            End If

            insset.Add(CInt(ds.Tables(0).Rows(d)("id")), CStr(ds.Tables(0).Rows(d)("pid")))
        Next

        If insset.Count = 0 Then Exit Sub


        Dim destset As New Collection
        sqlstr = "select distinct(pid) from pub_cpt_item_detail"

        destDb.SqlParameters.Clear()
        destDb.QueryInterfacePara(sqlstr, ds, "")
        If ds.Tables(0).Rows.Count > 0 Then
            Dim j As Integer

            For j = 0 To ds.Tables(0).Rows.Count - 1
                ' Destination pub ids that already have detail rows. distinct keeps the Add from
                ' meeting a duplicate key, and these items are skipped below so their existing
                ' detail lists are not added to.
                destset.Add(CInt(ds.Tables(0).Rows(j)("pid")), CStr(ds.Tables(0).Rows(j)("pid")))

            Next
        End If

        Dim destsetInsPub As New Collection
        Dim pubIds() As Integer = Nothing
        sqlstr = "select id,pid from pub_cpt_item"
        destDb.SqlParameters.Clear()
        destDb.QueryInterfacePara(sqlstr, ds, "")
        Dim i As Integer
        Dim insId As Integer
        Dim pubId As Integer
        Dim insset2 As Collection
        If ds.Tables(0).Rows.Count > 0 Then
            For i = 0 To ds.Tables(0).Rows.Count - 1
                insId = ds.Tables(0).Rows(i)("id")
                ' Contains with an Integer matches the string keys added with CStr, so the test
                ' works on the id's text form.
                If destset.Contains(insId) = True Then

                    Continue For

                End If
                pubId = ds.Tables(0).Rows(i)("pid")
                If insset.Contains(pubId) = False Then
                    Continue For

                End If
                If destsetInsPub.Contains(pubId.ToString) Then
                    insset2 = destsetInsPub(pubId.ToString)
                Else
                    insset2 = New Collection
                    destsetInsPub.Add(insset2, pubId.ToString)
                    If pubIds Is Nothing Then
                        ReDim pubIds(0)
                    Else
                        ' pubIds grows by one element for each new class. For example, length 2
                        ' becomes indexes 0 to 2, so classes are visited in first-seen order.
                        ReDim Preserve pubIds(pubIds.Length)
                    End If
                    pubIds(pubIds.Length - 1) = pubId

                End If

                insset2.Add(insId)
            Next
        End If
        Dim destsign As Integer = 0
        If pubIds Is Nothing Then Exit Sub

        ' pubIds holds class ids, which are the same keys qd_set uses. A class with destination
        ' items but no source detail rows is skipped.
        For Each destsign In pubIds
            '获得遍历的公共id下的所有清单定义的集合
            If Not qd_set.Contains(destsign.ToString) Then
                Continue For
            End If
            Dim qd_ms As Collection = qd_set(destsign.ToString)
            '获得抬头是该pub id的实例集合
            If destsetInsPub.Contains(destsign.ToString) Then
                Dim insset_now As Collection = destsetInsPub(destsign.ToString)

                Dim insValue As Integer = 0
                ' Each destination pub item in the class gets its own full copy of the class's
                ' detail list. For example, 3 items and 4 detail rows produce 12 inserted rows.
                For Each insValue In insset_now

                    If qddeMode = 1 Then
                        '对每个实例加上在目标项目就地复制所有的清单定义本身
                        Dim l As Integer
                        '对清单定义集合中的每一条，人为是原项目的每一条记录
                        For l = 1 To qd_ms.Count
                            Dim qdetail As pub_cpt_detail = qd_ms(l)
                            mark = qdetail.id
                            parentid = qdetail.parentid
                            qd_no = qdetail.qdno
                            qd_name = qdetail.qdna
                            qd_dw = qdetail.dw
                            countitem = qdetail.countitem
                            pro = qdetail.pro
                            AddStr = qdetail.addstr
                            calcrule = qdetail.calcrule
                            express = qdetail.express

                            ' Same mode-1 steps as InductQDDEByPubId. A new fb gets a placeholder
                            ' qd, this de and the detail row pointing at the placeholder, and
                            ' Continue For moves to the next detail row.
                            If IsExistSameFB(parentid) = False Then
                                Dim fbid As Integer
                                Dim qdid_temp As String
                                Dim is_cs As Integer

                                fbid = InsertPub_fb(parentid)
                                qdid_temp = GetPub_qdkNextqdno("AB")
                                ' is_cs of the parent qd is read from srcDb, so the placeholder
                                ' keeps the source's 清单 or 措施 kind.
                                is_cs = Getpub_qdkiscs(parentid, srcDb)
                                'newQD
                                InsertPub_qdk_DE(qdid_temp, fbid, is_cs)
                                InsertPub_dek_DE(parentid, qd_no, qdid_temp)
                                Insertpub_cpt_item_detail_DE(mark, insValue, qdid_temp, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                                Continue For
                            End If
                            '同名分部
                            Dim destfbid As Integer
                            Dim destqdno As String

                            ' When the de already exists under the fb name, the detail row keeps
                            ' the source parentid as its parent.
                            If IsExistSameDE_DE(parentid, qd_no) Then
                                Insertpub_cpt_item_detail_DE(mark, insValue, parentid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                                Continue For

                            End If
                            Dim is_cs2 As Integer = Getpub_qdkiscs(parentid, srcDb)
                            destfbid = GetPub_fbId(parentid)
                            destqdno = GetDeQd(parentid, is_cs2)
                            '同名定额库编号
                            InsertPub_dek_DE(parentid, qd_no, destqdno)
                            Insertpub_cpt_item_detail_DE(mark, insValue, destqdno, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        Next
                    Else
                        '对清单定义集合中的每一条，人为是原项目的每一条记录
                        Dim l As Integer
                        For l = 1 To qd_ms.Count
                            Dim qdetail As pub_cpt_detail = qd_ms(l)
                            Dim pid_de As Integer = qdetail.pid
                            mark = qdetail.id
                            parentid = qdetail.parentid
                            qd_no = qdetail.qdno
                            qd_name = qdetail.qdna
                            qd_dw = qdetail.dw
                            countitem = qdetail.countitem
                            pro = qdetail.pro
                            AddStr = qdetail.addstr
                            calcrule = qdetail.calcrule
                            express = qdetail.express
                            If pro = "清单" Then

                                ' A number already mapped earlier in this call or in earlier calls
                                ' reuses the mapped destination number, and no pub_qdk, pub_dek or
                                ' feature rows are inserted again.
                                If IsExistNoByCol(qd_no) Then
                                    Dim destqdid_temp As String
                                    destqdid_temp = qdCol(qd_no)
                                    Insertpub_cpt_item_detail_QD(mark, pid_de, qd_no, insValue, destqdid_temp, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                                    Continue For

                                End If
                                If IsExisSameQD_QD(qd_no, qd_name, iscs, qd_dw) Then

                                    If IsExistSameQDDE_QD(qd_no) Then
                                        ' An identical qd already exists, so qd_no maps to itself
                                        ' and later rows with this number take the fast path
                                        ' above.
                                        qdCol.Add(qd_no, qd_no)
                                        Insertpub_cpt_item_detail_QD(mark, pid_de, qd_no, insValue, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                                    Else

                                        Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                                        qdCol.Add(maxnewqdno, qd_no)
                                        Insertpub_qdk_QD(qd_no, maxnewqdno)
                                        InsertPub_dek_QD(qd_no, maxnewqdno)
                                        InsertSys_qd_xmtz2(qd_no, maxnewqdno)
                                        Insertpub_cpt_item_detail_QD(mark, pid_de, qd_no, insValue, maxnewqdno, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)


                                    End If
                                Else

                                    Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                                    qdCol.Add(maxnewqdno, qd_no)
                                    Insertpub_qdk_QD(qd_no, maxnewqdno)
                                    InsertPub_dek_QD(qd_no, maxnewqdno)
                                    InsertSys_qd_xmtz2(qd_no, maxnewqdno)
                                    Insertpub_cpt_item_detail_QD(mark, pid_de, qd_no, insValue, maxnewqdno, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                                End If
                            ElseIf pro = "措施" Then
                                ' The key joins the de number and its parent qd number, for
                                ' example "0101+AB001". The same de under two parents is therefore
                                ' mapped separately.
                                If IsExistNoByCol(qd_no & "+" & parentid) Then
                                    Dim destqdid_temp As String
                                    destqdid_temp = qdCol(qd_no & "+" & parentid)
                                    Insertpub_cpt_item_detail_CS(mark, destqdid_temp, insValue, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                                ElseIf IsExisSameCS_CS(parentid) = True Then
                                    If IsExistSameDE_CS(parentid, qd_no) Then
                                        '添加一个相同的对
                                        qdCol.Add(parentid, qd_no & "+" & parentid)
                                        Insertpub_cpt_item_detail_CS(mark, parentid, insValue, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                                    Else
                                        qdCol.Add(parentid, qd_no & "+" & parentid)

                                        InsertPub_dek_CS(parentid, qd_no, parentid)

                                        Insertpub_cpt_item_detail_CS(mark, parentid, insValue, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                                    End If

                                Else

                                    ' The parent qd is copied under a free number, and only this
                                    ' one de is filed under it; other de rows of the parent are
                                    ' added when their own detail rows reach this point.
                                    Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(parentid)

                                    qdCol.Add(maxnewqdno, qd_no & "+" & parentid)
                                    Insertpub_qdk_QD(parentid, maxnewqdno)
                                    InsertPub_dek_CS(parentid, qd_no, maxnewqdno)
                                    InsertSys_qd_xmtz2(parentid, maxnewqdno)

                                    Insertpub_cpt_item_detail_CS(mark, maxnewqdno, insValue, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                                End If
                            End If
                        Next
                    End If
                Next
            End If

        Next


    End Sub
    '有相同的构件实例，导入该构件公共做法定额的做法---保存原清单定额
    Public Sub InductQDDEByPubIdCountItem(ByVal pid As Integer, ByVal srcpid As Integer, ByVal qddeMode As Integer)
        '遍历该类构件实例下的所有清单定额项目
        Dim mark As Integer = 0
        ' Same as InductQDDEByPubId for one source pub item, except that each countitem is checked
        ' against the destination item pid with IsTheSameCountitem. A matching destination count
        ' name replaces it, and no match stores "". In mode 1, a de that already exists under the
        ' fb name keeps the source parentid instead of the qd GetDeQd would pick.
        Dim de_fxno As String = ""
        Dim name As String = ""
        Dim iscs As Integer = 0
        Dim parentid As String = ""
        Dim qd_no As String = ""
        Dim qd_name As String = ""
        Dim qd_dw As String = ""
        Dim countitem As String = ""
        Dim pro As String = ""
        Dim AddStr As String = ""
        Dim calcrule As String = ""
        Dim express As String = ""
        Dim newcountItem As String = ""
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select id, parent_id, qd_no ,qd_name,qd_dw,countitem,property,AddStr,calcrule,express from pub_cpt_item_detail where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcpid)

        If Not srcDb.QueryInterfacePara(sqlstr, ds, "查询构件实例清单项目表出错") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        If qddeMode = 1 Then
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                mark = ds.Tables(0).Rows(i)("id")
                parentid = ds.Tables(0).Rows(i)("parent_id")
                qd_no = ds.Tables(0).Rows(i)("qd_no")
                qd_name = ds.Tables(0).Rows(i)("qd_name")
                qd_dw = ds.Tables(0).Rows(i)("qd_dw")

                countitem = ds.Tables(0).Rows(i)("countitem")
                newcountItem = ""
                ' pid is the destination pub item, so the count names come from the destination
                ' item's shape.
                If Not IsTheSameCountitem(countitem, pid, newcountItem) Then
                    countitem = ""
                Else
                    countitem = newcountItem
                End If

                pro = ds.Tables(0).Rows(i)("property")
                AddStr = ds.Tables(0).Rows(i)("addstr")
                calcrule = ds.Tables(0).Rows(i)("calcrule")
                express = ds.Tables(0).Rows(i)("express")


                If IsExistSameFB(parentid) = False Then
                    Dim fbid As Integer
                    Dim qdid As String
                    Dim is_cs As Integer

                    fbid = InsertPub_fb(parentid)
                    qdid = GetPub_qdkNextqdno("AB")
                    is_cs = Getpub_qdkiscs(parentid, srcDb)
                    'newQD
                    InsertPub_qdk_DE(qdid, fbid, is_cs)
                    ' Only this detail row's de is copied under the placeholder. Later rows of the
                    ' same fb find IsExistSameFB true and go down the path below.
                    InsertPub_dek_DE(parentid, qd_no, qdid)
                    Insertpub_cpt_item_detail_DE(mark, pid, qdid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                    Continue For
                End If
                '同名分部
                Dim destfbid As Integer
                Dim destqdno As String

                If IsExistSameDE_DE(parentid, qd_no) Then

                    Insertpub_cpt_item_detail_DE(mark, pid, parentid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                Else

                    Dim is_cs As Integer = Getpub_qdkiscs(parentid, srcDb)
                    destfbid = GetPub_fbId(parentid)

                    destqdno = GetDeQd(parentid, is_cs)
                    '同名定额库编号
                    InsertPub_dek_DE(parentid, qd_no, destqdno)
                    Insertpub_cpt_item_detail_DE(mark, pid, destqdno, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                End If
            Next
        Else
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                mark = ds.Tables(0).Rows(i)("id")
                parentid = ds.Tables(0).Rows(i)("parent_id")
                qd_no = ds.Tables(0).Rows(i)("qd_no")
                qd_name = ds.Tables(0).Rows(i)("qd_name")
                qd_dw = ds.Tables(0).Rows(i)("qd_dw")
                countitem = ds.Tables(0).Rows(i)("countitem")
                newcountItem = ""
                If Not IsTheSameCountitem(countitem, pid, newcountItem) Then
                    countitem = ""
                Else
                    countitem = newcountItem
                End If
                pro = ds.Tables(0).Rows(i)("property")
                AddStr = ds.Tables(0).Rows(i)("addstr")
                calcrule = ds.Tables(0).Rows(i)("calcrule")
                express = ds.Tables(0).Rows(i)("express")
                If pro = "清单" Then

                    If IsExistNoByCol(qd_no) Then
                        Dim destqdid_temp As String
                        destqdid_temp = qdCol(qd_no)
                        Insertpub_cpt_item_detail_QD(mark, srcpid, qd_no, pid, destqdid_temp, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        Continue For

                    End If
                    If IsExisSameQD_QD(qd_no, qd_name, iscs, qd_dw) Then

                        If IsExistSameQDDE_QD(qd_no) Then
                            qdCol.Add(qd_no, qd_no)
                            Insertpub_cpt_item_detail_QD(mark, srcpid, qd_no, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        Else

                            Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                            qdCol.Add(maxnewqdno, qd_no)
                            Insertpub_qdk_QD(qd_no, maxnewqdno)
                            InsertPub_dek_QD(qd_no, maxnewqdno)
                            InsertSys_qd_xmtz2(qd_no, maxnewqdno)
                            Insertpub_cpt_item_detail_QD(mark, srcpid, qd_no, pid, maxnewqdno, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)


                        End If
                    Else

                        Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                        qdCol.Add(maxnewqdno, qd_no)
                        Insertpub_qdk_QD(qd_no, maxnewqdno)
                        InsertPub_dek_QD(qd_no, maxnewqdno)
                        InsertSys_qd_xmtz2(qd_no, maxnewqdno)
                        Insertpub_cpt_item_detail_QD(mark, srcpid, qd_no, pid, maxnewqdno, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                    End If
                ElseIf pro = "措施" Then
                    If IsExistNoByCol(qd_no & "+" & parentid) Then
                        Dim destqdid_temp As String
                        destqdid_temp = qdCol(qd_no & "+" & parentid)
                        Insertpub_cpt_item_detail_CS(mark, destqdid_temp, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                    ElseIf IsExisSameCS_CS(parentid) = True Then
                        If IsExistSameDE_CS(parentid, qd_no) Then
                            '添加一个相同的对
                            qdCol.Add(parentid, qd_no & "+" & parentid)
                            Insertpub_cpt_item_detail_CS(mark, parentid, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        Else
                            qdCol.Add(parentid, qd_no & "+" & parentid)

                            InsertPub_dek_CS(parentid, qd_no, parentid)

                            Insertpub_cpt_item_detail_CS(mark, parentid, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        End If

                    Else

                        Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(parentid)

                        qdCol.Add(maxnewqdno, qd_no & "+" & parentid)
                        Insertpub_qdk_QD(parentid, maxnewqdno)
                        InsertPub_dek_CS(parentid, qd_no, maxnewqdno)
                        InsertSys_qd_xmtz2(parentid, maxnewqdno)

                        Insertpub_cpt_item_detail_CS(mark, maxnewqdno, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                    End If
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Copies every pub_cpt_item_detail row of source pub item srcpid onto destination pub item
    ''' pid. In mode 1 each row's parent_id is treated as a qd number whose fb name must exist in
    ''' destDb, and the detail is filed under a qd there. Otherwise only rows whose property is 清单
    ''' or 措施 are handled in this loop; 定额 children of a 清单 row are copied by
    ''' Insertpub_cpt_item_detail_QD.
    ''' </summary>
    Public Sub InductQDDEByPubId(ByVal pid As Integer, ByVal srcpid As Integer, ByVal qddeMode As Integer)
        '遍历该类构件实例下的所有清单定额项目
        Dim mark As Integer = 0
        Dim de_fxno As String = ""
        Dim name As String = ""
        Dim iscs As Integer = 0
        Dim parentid As String = ""
        Dim qd_no As String = ""
        Dim qd_name As String = ""
        Dim qd_dw As String = ""
        Dim countitem As String = ""
        Dim pro As String = ""
        Dim AddStr As String = ""
        Dim calcrule As String = ""
        Dim express As String = ""
        Dim newcountItem As String = ""
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select id, parent_id, qd_no ,qd_name,qd_dw,countitem,property,AddStr,calcrule,express from pub_cpt_item_detail where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcpid)

        If Not srcDb.QueryInterfacePara(sqlstr, ds, "查询构件实例清单项目表出错") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        If qddeMode = 1 Then
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                mark = ds.Tables(0).Rows(i)("id")
                parentid = ds.Tables(0).Rows(i)("parent_id")
                qd_no = ds.Tables(0).Rows(i)("qd_no")
                qd_name = ds.Tables(0).Rows(i)("qd_name")
                qd_dw = ds.Tables(0).Rows(i)("qd_dw")

                countitem = ds.Tables(0).Rows(i)("countitem")
                pro = ds.Tables(0).Rows(i)("property")
                AddStr = ds.Tables(0).Rows(i)("addstr")
                calcrule = ds.Tables(0).Rows(i)("calcrule")
                express = ds.Tables(0).Rows(i)("express")


                ' The first row of a new fb creates the fb and a placeholder qd, copies this de
                ' and inserts the detail. Continue For skips the lookup below, because the fb now
                ' exists for later rows.
                If IsExistSameFB(parentid) = False Then
                    Dim fbid As Integer
                    Dim qdid As String
                    Dim is_cs As Integer

                    fbid = InsertPub_fb(parentid)
                    qdid = GetPub_qdkNextqdno("AB")
                    is_cs = Getpub_qdkiscs(parentid, srcDb)
                    'newQD
                    InsertPub_qdk_DE(qdid, fbid, is_cs)
                    InsertPub_dek_DE(parentid, qd_no, qdid)
                    Insertpub_cpt_item_detail_DE(mark, pid, qdid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                    Continue For
                End If
                '同名分部
                Dim destfbid As Integer
                Dim is_cs2 As Integer
                Dim destqdno As String

                ' The de already exists under this fb name, so only the detail row is added. Its
                ' parent becomes the qd GetDeQd returns, which is the first qd of that fb with the
                ' same is_cs, or a new placeholder.
                If IsExistSameDE_DE(parentid, qd_no) Then
                    is_cs2 = Getpub_qdkiscs(parentid, srcDb)
                    destqdno = GetDeQd(parentid, is_cs2)
                    Insertpub_cpt_item_detail_DE(mark, pid, destqdno, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                Else

                    Dim is_cs As Integer = Getpub_qdkiscs(parentid, srcDb)
                    ' destfbid is not read afterwards. GetDeQd performs its own fb lookup by name.
                    destfbid = GetPub_fbId(parentid)

                    destqdno = GetDeQd(parentid, is_cs)
                    '同名定额库编号
                    InsertPub_dek_DE(parentid, qd_no, destqdno)
                    Insertpub_cpt_item_detail_DE(mark, pid, destqdno, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                End If
            Next
        Else
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                mark = ds.Tables(0).Rows(i)("id")
                parentid = ds.Tables(0).Rows(i)("parent_id")
                qd_no = ds.Tables(0).Rows(i)("qd_no")
                qd_name = ds.Tables(0).Rows(i)("qd_name")
                qd_dw = ds.Tables(0).Rows(i)("qd_dw")

                countitem = ds.Tables(0).Rows(i)("countitem")
                pro = ds.Tables(0).Rows(i)("property")
                AddStr = ds.Tables(0).Rows(i)("addstr")
                calcrule = ds.Tables(0).Rows(i)("calcrule")
                express = ds.Tables(0).Rows(i)("express")
                If pro = "清单" Then

                    If IsExistNoByCol(qd_no) Then
                        Dim destqdid_temp As String
                        destqdid_temp = qdCol(qd_no)
                        Insertpub_cpt_item_detail_QD(mark, srcpid, qd_no, pid, destqdid_temp, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        Continue For

                    End If
                    ' iscs is never assigned and stays 0, so 清单 rows are matched only against
                    ' destination qd rows with is_cs 0.
                    If IsExisSameQD_QD(qd_no, qd_name, iscs, qd_dw) Then

                        ' Same number, name, is_cs and dw, and IsExistSameQDDE_QD also finds equal
                        ' features and de rows, so the existing destination qd is reused as is.
                        If IsExistSameQDDE_QD(qd_no) Then
                            qdCol.Add(qd_no, qd_no)
                            Insertpub_cpt_item_detail_QD(mark, srcpid, qd_no, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        Else

                            ' Same header but different features or de rows, so the qd is copied
                            ' under a fresh number from GetPub_qdkqdnoByqdno_QD. Its features and
                            ' de rows go with it.
                            Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                            qdCol.Add(maxnewqdno, qd_no)
                            Insertpub_qdk_QD(qd_no, maxnewqdno)
                            InsertPub_dek_QD(qd_no, maxnewqdno)
                            InsertSys_qd_xmtz2(qd_no, maxnewqdno)
                            Insertpub_cpt_item_detail_QD(mark, srcpid, qd_no, pid, maxnewqdno, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)


                        End If
                    Else

                        Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(qd_no)
                        qdCol.Add(maxnewqdno, qd_no)
                        Insertpub_qdk_QD(qd_no, maxnewqdno)
                        InsertPub_dek_QD(qd_no, maxnewqdno)
                        InsertSys_qd_xmtz2(qd_no, maxnewqdno)
                        Insertpub_cpt_item_detail_QD(mark, srcpid, qd_no, pid, maxnewqdno, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                    End If
                ElseIf pro = "措施" Then
                    If IsExistNoByCol(qd_no & "+" & parentid) Then
                        Dim destqdid_temp As String
                        destqdid_temp = qdCol(qd_no & "+" & parentid)
                        Insertpub_cpt_item_detail_CS(mark, destqdid_temp, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)
                    ElseIf IsExisSameCS_CS(parentid) = True Then
                        ' The destination 措施 qd exists and already has an equal de under its fb
                        ' name, so only the mapping and the detail row are added.
                        If IsExistSameDE_CS(parentid, qd_no) Then
                            '添加一个相同的对
                            qdCol.Add(parentid, qd_no & "+" & parentid)
                            Insertpub_cpt_item_detail_CS(mark, parentid, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        Else
                            qdCol.Add(parentid, qd_no & "+" & parentid)

                            ' The destination 措施 qd exists but lacks this de, so the de is filed
                            ' under the same parent number.
                            InsertPub_dek_CS(parentid, qd_no, parentid)

                            Insertpub_cpt_item_detail_CS(mark, parentid, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                        End If

                    Else

                        ' No matching 措施 qd in destDb. The parent is copied under a free number
                        ' with its features, but only this one de is filed under it.
                        Dim maxnewqdno As String = GetPub_qdkqdnoByqdno_QD(parentid)

                        qdCol.Add(maxnewqdno, qd_no & "+" & parentid)
                        Insertpub_qdk_QD(parentid, maxnewqdno)
                        InsertPub_dek_CS(parentid, qd_no, maxnewqdno)
                        InsertSys_qd_xmtz2(parentid, maxnewqdno)

                        Insertpub_cpt_item_detail_CS(mark, maxnewqdno, pid, qd_no, qd_name, qd_dw, countitem, pro, AddStr, calcrule, express)

                    End If
                End If
            Next
        End If

    End Sub


    '验证是否有相同的清单定义，不管是可用还是不可用的
    'true是
    Private Function IsExisSameQD_QD(ByVal destqdno As String, ByVal destqdna As String, _
                                     ByVal destiscs As Integer, ByVal destdw As String) As Boolean

        ' True when destDb has any pub_qdk row equal on all four of qd_no, qd_na, is_cs and dw. A
        ' failed query counts as no match.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select * from  pub_qdk where qd_no=? and qd_na =? and is_cs=? and dw=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(destqdno)
        destDb.SqlParameters.Add(destqdna)
        destDb.SqlParameters.Add(destiscs)
        destDb.SqlParameters.Add(destdw)
        If destDb.QueryInterfacePara(sqlstr, ds, "IsExistSameQDNo出错") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        Return True

    End Function


    ''' <summary>
    ''' True when destDb has a pub_dek row with this de_no under fx_no srcqdno.
    ''' </summary>
    Private Function IsExisSameDENO_QD(ByVal srcdeno As String, ByVal srcqdno As String) As Boolean
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select * from  pub_dek where de_no=? and fx_no=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(srcdeno)
        destDb.SqlParameters.Add(srcqdno)

        If destDb.QueryInterfacePara(sqlstr, ds, "IsExistSameDENo出错") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Copies the first source pub_qdk row numbered srcqdno into destDb under newqdno. The row is
    ''' re-parented to the destination pub_fb with the same name, which is created when missing. Its
    ''' orderid is the next one within that fb and is_cs. A DBNull fb_na or qd_sx is written as "".
    ''' </summary>
    Private Sub Insertpub_qdk_QD(ByVal srcqdno As String, ByVal newqdno As String)

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select pid,qd_id,is_cs,zy_no,zy_na,fb_no,fb_na,qd_no,qd_na,dw,qd_sx from pub_qdk where qd_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim qdid As Integer = ds.Tables(0).Rows(0)("qd_id")
        Dim is_cs As Integer = ds.Tables(0).Rows(0)("is_cs")
        Dim zy_no As String = ds.Tables(0).Rows(0)("zy_no")
        Dim zy_na As String = ds.Tables(0).Rows(0)("zy_na")
        Dim fb_no As String = ds.Tables(0).Rows(0)("fb_no")
        Dim fb_na As String = ""
        If Not Convert.IsDBNull(ds.Tables(0).Rows(0)("fb_na")) Then
            fb_na = ds.Tables(0).Rows(0)("fb_na")
        End If
        Dim qd_no As String = ds.Tables(0).Rows(0)("qd_no")
        Dim qd_na As String = ds.Tables(0).Rows(0)("qd_na")
        Dim dw As String = ds.Tables(0).Rows(0)("dw")

        Dim qd_sx As String = ""
        If Not Convert.IsDBNull(ds.Tables(0).Rows(0)("qd_sx")) Then
            qd_sx = ds.Tables(0).Rows(0)("qd_sx")
        End If


        ' Only qd_no is replaced. qd_id, is_cs and the text columns keep the source values.
        qd_no = newqdno
        Dim rename As String
        Dim pid As Integer
        Dim order As Integer

        sqlstr = "select name from pub_fb where id=? "
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(CInt(ds.Tables(0).Rows(0)("pid")))

        ' ds is reused: the source fb name is read by the source row's pid, whose value was taken
        ' before this query replaced ds.
        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        rename = ds.Tables(0).Rows(0)("name")
        sqlstr = "select id from pub_fb where name=? "
        destDb.SqlParameters.Clear()
        ' The parameter reads the name from ds before QueryInterfacePara fills ds with the
        ' destination result, so the order of these lines matters.
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("name"))

        If destDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        pid = 0
        If ds.Tables(0).Rows.Count = 0 Then
            pid = DBOperationClass.GetTableNextID("pub_fb")
            order = DBOperationClass.GetPub_fbNextOrderid()
            sqlstr = "insert into pub_fb values(?,?,?)"
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(pid)
            destDb.SqlParameters.Add(rename)
            destDb.SqlParameters.Add(order)
            destDb.ExecSQLPara(sqlstr, True, "新增自定义清单类型表不成功！")

        Else
            pid = ds.Tables(0).Rows(0)("id")
        End If


        Dim orderid As Integer = 0
        ' Orders the copy after the existing rows of the same kind in that fb. For example,
        ' orderids 1 to 4 give 5.
        orderid = GetPub_qdkNextOrderid(pid, is_cs)

        sqlstr = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(pid)
        destDb.SqlParameters.Add(qdid)
        destDb.SqlParameters.Add(is_cs)
        destDb.SqlParameters.Add(zy_no)
        destDb.SqlParameters.Add(zy_na)
        destDb.SqlParameters.Add(fb_no)
        destDb.SqlParameters.Add(fb_na)
        destDb.SqlParameters.Add(qd_no)
        destDb.SqlParameters.Add(qd_na)
        destDb.SqlParameters.Add(dw)
        destDb.SqlParameters.Add(qd_sx)
        destDb.SqlParameters.Add(orderid)
        If Not destDb.ExecSQLPara(sqlstr, True, "") Then Exit Sub

    End Sub

    ''' <summary>
    ''' Copies every sys_qd_xmtz2 row with fx_no srcqdno to newqdno, keeping tz_id, tz_na, tz_nr,
    ''' orderid and islook. This makes the copy's feature list equal to the source's for
    ''' IsExistSameQDDE_QD.
    ''' </summary>
    Private Sub InsertSys_qd_xmtz2(ByVal srcqdno As String, ByVal newqdno As String)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select tz_id,tz_na,tz_nr,orderid ,islook from sys_qd_xmtz2 where fx_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim i As Integer


        For i = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into sys_qd_xmtz2 values(?,?,?,?,?,?)"
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(newqdno)
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("tz_id"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("tz_na"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("tz_nr"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("orderid"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("islook"))

            destDb.ExecSQLPara(sqlstr, True, "插入公共项目特征出错！")
        Next
    End Sub

    ''' <summary>
    ''' Copies every pub_dek row of source qd srcqdno under newqdno, keeping each row's own orderid.
    ''' It stops at the first failed insert, leaving the rows inserted so far in place.
    ''' </summary>
    Private Sub InsertPub_dek_QD(ByVal srcqdno As String, ByVal newqdno As String)

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select * from pub_dek where fx_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(newqdno)
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("chapter_no"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("chapter"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("sector_no"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("sector"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("item_no"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("item"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("item_id"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("de_id"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("de_no"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("de_na"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("de_dw"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("de_sx"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("orderid"))

            If Not destDb.ExecSQLPara(sqlstr, True, "保存公共定额库出错") Then Exit Sub

        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Copies the name and value rows of ins_cpt_item_detail_add from source detail srcqddeid to
    ''' destination detail destqddeid. Each copied row gets a new id, so every detail insert carries
    ''' its extra rows along.
    ''' </summary>
    Private Sub Insertins_cpt_item_detail_add(ByVal srcqddeid As Integer, ByVal destqddeid As Integer)
        Dim sqlstr As String = "select name,value from ins_cpt_item_detail_add where pid=?"
        Dim ds As DataSet = Nothing
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqddeid)
        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim k As Integer
        For k = 0 To ds.Tables(0).Rows.Count - 1
            sqlstr = "insert into ins_cpt_item_detail_add values(?,?,?,?)"
            Dim mark As Integer = DBOperationClass.GetTableNextID("ins_cpt_item_detail_add")
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(destqddeid)
            destDb.SqlParameters.Add(mark)
            destDb.SqlParameters.Add(ds.Tables(0).Rows(k)("name"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(k)("value"))

            destDb.ExecSQLPara(sqlstr, True, "插入构件实例附加尺寸出错！")
        Next
    End Sub


    '2.插入公共清单项目
    Private Sub Insertpub_cpt_item_detail_QD(ByVal srcid As Integer, _
                                             ByVal srcpid As Integer, _
                                             ByVal srcqdno As String, _
                                         ByVal pid As Integer, _
                                         ByVal qd_no As String, _
                                         ByVal qd_name As String, _
                                         ByVal qd_dw As String, _
                                         ByVal countitem As String, _
                                         ByVal pro As String, _
                                         ByVal AddStr As String, _
                                         ByVal calcrule As String, _
                                         ByVal express As String)
        ' Inserts one 清单 detail row with an empty parent. Callers pass the chosen destination
        ' number as qd_no. It then copies every source row of the same pub item whose parent_id is
        ' srcid and whose property is 定额, re-parented to the new row's id, together with their
        ' extra rows.
        Dim mark As Integer = DBOperationClass.GetTableNextID("pub_cpt_item_detail")

        Dim destid As Integer
        Dim sqlstr As String = ""
        ' mark is reused for each child below, so destid keeps the parent's id for their parent_id
        ' column.
        destid = mark
        sqlstr = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"

        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(mark)
        destDb.SqlParameters.Add(pid)
        destDb.SqlParameters.Add("")
        destDb.SqlParameters.Add(qd_no)
        destDb.SqlParameters.Add(qd_name)
        destDb.SqlParameters.Add(qd_dw)
        destDb.SqlParameters.Add(countitem)
        destDb.SqlParameters.Add(pro)
        destDb.SqlParameters.Add(AddStr)
        destDb.SqlParameters.Add(calcrule)
        destDb.SqlParameters.Add(express)
        If Not destDb.ExecSQLPara(sqlstr, True, "") Then Exit Sub
        Insertins_cpt_item_detail_add(srcid, mark)


        '查询定额 
        Dim ds As DataSet = Nothing
        sqlstr = "select * from pub_cpt_item_detail where pid=? and parent_id=? and property='定额' "
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcpid)
        srcDb.SqlParameters.Add(srcid)
        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim j As Integer
        For j = 0 To ds.Tables(0).Rows.Count - 1
            mark = DBOperationClass.GetTableNextID("pub_cpt_item_detail")
            sqlstr = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(mark)
            destDb.SqlParameters.Add(pid)
            destDb.SqlParameters.Add(CStr(destid))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(j)("qd_no")))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(j)("qd_name")))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(j)("qd_dw")))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(j)("countitem")))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(j)("property")))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(j)("AddStr")))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(j)("calcrule")))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(j)("express")))
            If Not destDb.ExecSQLPara(sqlstr, True, "") Then Exit Sub
            Insertins_cpt_item_detail_add(ds.Tables(0).Rows(j)("id"), mark)
        Next
    End Sub

    ''' <summary>
    ''' Reads qd_na and dw of srcqdno from srcDb, then asks IsExisSameQD_QD for a destination row
    ''' with the same number, name and dw and is_cs 1. Returns false when the source row is missing.
    ''' </summary>
    Private Function IsExisSameCS_CS(ByVal srcqdno As String) As Boolean

        Dim qdid As Integer = 0
        Dim qd_name As String = ""
        Dim dw As String = ""
        qd_name = ""
        dw = ""

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select qd_na,dw from pub_qdk where qd_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        qd_name = ds.Tables(0).Rows(0)("qd_na")
        dw = ds.Tables(0).Rows(0)("dw")
        Return IsExisSameQD_QD(srcqdno, qd_name, 1, dw)
    End Function

    ''' <summary>
    ''' True only when both hold: srcqdno has feature lists of the same length in both databases,
    ''' with every destination pair of tz_na and tz_nr found in the source list; and destDb files de
    ''' srcdeno under some qd whose fb has the source qd's fb name. For example, {(A,1),(B,2)}
    ''' against {(B,2),(A,1)} passes the first stage, while {(A,1)} alone fails on the count.
    ''' </summary>
    Private Function IsExistSameDE_CS(ByVal srcqdno As String, ByVal srcdeno As String) As Boolean
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        sqlstr = "select tz_na,tz_nr from sys_qd_xmtz2 where fx_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Return False
        Dim destds As DataSet = Nothing
        sqlstr = "select tz_na,tz_nr from sys_qd_xmtz2 where fx_no=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(srcqdno)
        If destDb.QueryInterfacePara(sqlstr, destds, "") = False Then Return False
        Dim i As Integer
        Dim j As Integer

        If (ds.Tables(0).Rows.Count = destds.Tables(0).Rows.Count) Then
            For i = 0 To destds.Tables(0).Rows.Count - 1
                j = 0
                For j = 0 To ds.Tables(0).Rows.Count - 1
                    If CStr(destds.Tables(0).Rows(i)("tz_na")) = CStr(ds.Tables(0).Rows(j)("tz_na")) AndAlso _
                        CStr(destds.Tables(0).Rows(i)("tz_nr")) = CStr(ds.Tables(0).Rows(j)("tz_nr")) Then
                        Exit For
                    End If

                Next

                ' j reaches Rows.Count only when the inner loop ran to the end without Exit For,
                ' which means this destination feature had no source match.
                If j >= ds.Tables(0).Rows.Count Then Return False
            Next
        Else
            Return False
        End If

        destds = Nothing

        Dim destFbname As String = GetFBName(srcqdno, srcDb)
        ' The match is by de_no and fb name, not by qd number, so a de filed under a different qd
        ' of the same fb still counts as present.
        sqlstr = "select a.de_no,a.de_na,a.de_dw,b.qd_no from pub_dek a,pub_qdk b,pub_fb c where a.de_no=? and a.fx_no =b.qd_no and b.pid=c.id and c.name=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(srcdeno)
        destDb.SqlParameters.Add(destFbname)
        If destDb.QueryInterfacePara(sqlstr, destds, "") = False Then Return False
        If destds.Tables(0).Rows.Count <> 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Copies the first source pub_dek row matching srcqdno and srcdeno under newqdno. It keeps the
    ''' source orderid, unlike InsertPub_dek_DE, which appends after the existing rows.
    ''' </summary>
    Private Sub InsertPub_dek_CS(ByVal srcqdno As String, ByVal srcdeno As String, ByVal newqdno As String)

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select * from pub_dek where fx_no=? and de_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        srcDb.SqlParameters.Add(srcdeno)

        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        sqlstr = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(newqdno)
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("chapter_no"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("chapter"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("sector_no"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("sector"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("item_no"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("item"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("item_id"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_id"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_no"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_na"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_dw"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_sx"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("orderid"))
        If Not destDb.ExecSQLPara(sqlstr, True, "保存公共定额库出错") Then Exit Sub
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Inserts one 措施 detail row under parent paprentId, plus its extra rows. Unlike the 清单 form,
    ''' it copies no children.
    ''' </summary>
    Private Sub Insertpub_cpt_item_detail_CS(ByVal srcid As Integer, _
                                             ByVal paprentId As String, _
                                             ByVal pid As Integer, _
                                             ByVal qd_no As String, _
                                             ByVal qd_name As String, _
                                         ByVal qd_dw As String, _
                                         ByVal countitem As String, _
                                         ByVal pro As String, _
                                         ByVal AddStr As String, _
                                         ByVal calcrule As String, _
                                         ByVal express As String)
        Dim mark As Integer = DBOperationClass.GetTableNextID("pub_cpt_item_detail")
        Dim sqlstr As String = ""

        sqlstr = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"

        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(mark)
        destDb.SqlParameters.Add(pid)
        destDb.SqlParameters.Add(paprentId)
        destDb.SqlParameters.Add(qd_no)
        destDb.SqlParameters.Add(qd_name)
        destDb.SqlParameters.Add(qd_dw)
        destDb.SqlParameters.Add(countitem)
        destDb.SqlParameters.Add(pro)
        destDb.SqlParameters.Add(AddStr)
        destDb.SqlParameters.Add(calcrule)
        destDb.SqlParameters.Add(express)
        If Not destDb.ExecSQLPara(sqlstr, True, "") Then Exit Sub
        Insertins_cpt_item_detail_add(srcid, mark)

    End Sub

    ''' <summary>
    ''' Gets the fb name of the source qd from srcDb, then returns true when destDb has a pub_fb
    ''' with that name. A failed query counts as no fb.
    ''' </summary>
    Private Function IsExistSameFB(ByVal srcqdno As String) As Boolean

        Dim FbName As String = GetFBName(srcqdno, srcDb)
        Dim sqlstr As String = ""
        Dim ds As DataSet = Nothing
        sqlstr = "select id from pub_fb where name=? "
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(FbName)

        If Not destDb.QueryInterfacePara(sqlstr, ds) Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        Return True
    End Function

    '二。插入清单定额库表
    Private Function InsertPub_fb(ByVal srcqdno As String) As Integer
        ' Always inserts a new pub_fb, without a name check. Every caller checks IsExistSameFB
        ' first so names stay unique.
        Dim pid As Integer
        Dim FbName As String = GetFBName(srcqdno, srcDb)
        pid = DBOperationClass.GetTableNextID("pub_fb")
        Dim sqlstr As String = "insert into pub_fb values(?,?,?)"
        Dim order As Integer = DBOperationClass.GetPub_fbNextOrderid()
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(pid)
        destDb.SqlParameters.Add(FbName)
        destDb.SqlParameters.Add(order)
        destDb.ExecSQLPara(sqlstr, True, "新增自定义清单类型表不成功！")
        Return pid
    End Function

    ''' <summary>
    ''' Inserts a placeholder pub_qdk under fb fbid. Only pid, qd_id (CumQdId), is_cs and qd_no
    ''' carry values; the other text columns are "", and orderid is fixed at 1.
    ''' </summary>
    Private Sub InsertPub_qdk_DE(ByVal qdno As String, ByVal fbid As Integer, ByVal iscs As Integer)
        Dim sqlstr As String = ""
        Dim qdid As Integer
        qdid = CumQdId
        Dim orderId As Integer
        sqlstr = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(fbid)
        destDb.SqlParameters.Add(qdid)
        destDb.SqlParameters.Add(iscs)
        destDb.SqlParameters.Add("")
        destDb.SqlParameters.Add("")
        destDb.SqlParameters.Add("")
        destDb.SqlParameters.Add("")
        destDb.SqlParameters.Add(qdno)
        destDb.SqlParameters.Add("")
        destDb.SqlParameters.Add("")
        destDb.SqlParameters.Add("")
        destDb.SqlParameters.Add(1)
        If Not destDb.ExecSQLPara(sqlstr, True, "保存公共清单库出错") Then Exit Sub


    End Sub

    ''' <summary>
    ''' Copies the first source pub_dek row matching srcqdno and srcdeno under newqdno. Its orderid
    ''' is computed before the insert so the de goes after those already under newqdno.
    ''' </summary>
    Private Sub InsertPub_dek_DE(ByVal srcqdno As String, ByVal srcdeno As String, ByVal newqdno As String)

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select * from pub_dek where fx_no=? and de_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        srcDb.SqlParameters.Add(srcdeno)

        If srcDb.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim order As Integer
        order = Getpub_dekNextOrderid(newqdno)
        sqlstr = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(newqdno)
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("chapter_no"))

        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("chapter"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("sector_no"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("sector"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("item_no"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("item"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("item_id"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_id"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_no"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_na"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_dw"))
        destDb.SqlParameters.Add(ds.Tables(0).Rows(0)("de_sx"))

        destDb.SqlParameters.Add(order)

        If Not destDb.ExecSQLPara(sqlstr, True, "保存公共定额库出错") Then Exit Sub
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Inserts one detail row with the given parent and qd values and a new id, then copies the
    ''' source row's extra rows. It is used by the mode-1 path.
    ''' </summary>
    Private Sub Insertpub_cpt_item_detail_DE(ByVal srcid As Integer, _
                                             ByVal pid As Integer, _
                                             ByVal parentid As String, _
                                             ByVal qd_no As String, _
                                             ByVal qd_name As String, _
                                         ByVal qd_dw As String, _
                                         ByVal countitem As String, _
                                         ByVal pro As String, _
                                         ByVal AddStr As String, _
                                         ByVal calcrule As String, _
                                         ByVal express As String)

        Dim mark As Integer = DBOperationClass.GetTableNextID("pub_cpt_item_detail")
        Dim sqlstr As String = ""

        sqlstr = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"

        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(mark)
        destDb.SqlParameters.Add(pid)
        destDb.SqlParameters.Add(parentid)
        destDb.SqlParameters.Add(qd_no)
        destDb.SqlParameters.Add(qd_name)
        destDb.SqlParameters.Add(qd_dw)
        destDb.SqlParameters.Add(countitem)
        destDb.SqlParameters.Add(pro)
        destDb.SqlParameters.Add(AddStr)
        destDb.SqlParameters.Add(calcrule)
        destDb.SqlParameters.Add(express)
        If Not destDb.ExecSQLPara(sqlstr, True, "") Then Exit Sub

        Insertins_cpt_item_detail_add(srcid, mark)

    End Sub
    'true是
    Private Function IsExistSameQDDE_QD(ByVal srcqdno As String) As Boolean

        ' True only when srcqdno has equal feature lists in both databases, comparing tz_na and
        ' tz_nr with DBNull read as "", and equal de lists, comparing de_no, de_na and de_dw. Each
        ' list must have the same length on both sides, and each destination row must find a
        ' matching source row.
        Dim sqlstr As String = ""
        Dim src_ds As DataSet = Nothing
        sqlstr = "select tz_na,tz_nr from sys_qd_xmtz2 where fx_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        If srcDb.QueryInterfacePara(sqlstr, src_ds, "") = False Then Return False
        Dim dest_ds As DataSet = Nothing
        sqlstr = "select tz_na,tz_nr from sys_qd_xmtz2 where fx_no=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(srcqdno)
        If destDb.QueryInterfacePara(sqlstr, dest_ds, "") = False Then Return False

        Dim i As Integer
        Dim j As Integer
        Dim src_tz_na As String
        Dim src_tz_nr As String
        Dim dest_tz_na As String
        Dim dest_tz_nr As String
        If (src_ds.Tables(0).Rows.Count = dest_ds.Tables(0).Rows.Count) Then
            For i = 0 To dest_ds.Tables(0).Rows.Count - 1
                j = 0
                For j = 0 To src_ds.Tables(0).Rows.Count - 1
                    src_tz_na = ""
                    ' Despite their names, src_tz_* hold destination values and dest_tz_* hold
                    ' source values. The equality test is symmetric, so the result is the same.
                    If Not Convert.IsDBNull(dest_ds.Tables(0).Rows(i)("tz_na")) Then
                        src_tz_na = dest_ds.Tables(0).Rows(i)("tz_na")
                    End If
                    dest_tz_na = ""
                    If Not Convert.IsDBNull(src_ds.Tables(0).Rows(j)("tz_na")) Then
                        dest_tz_na = src_ds.Tables(0).Rows(j)("tz_na")
                    End If

                    src_tz_nr = ""
                    If Not Convert.IsDBNull(dest_ds.Tables(0).Rows(i)("tz_nr")) Then
                        src_tz_nr = dest_ds.Tables(0).Rows(i)("tz_nr")
                    End If
                    dest_tz_nr = ""
                    If Not Convert.IsDBNull(src_ds.Tables(0).Rows(j)("tz_nr")) Then
                        dest_tz_nr = src_ds.Tables(0).Rows(j)("tz_nr")
                    End If

                    If src_tz_na = dest_tz_na AndAlso src_tz_nr = dest_tz_nr Then
                        Exit For
                    End If

                Next

                If j >= src_ds.Tables(0).Rows.Count Then Return False
            Next
        Else
            Return False
        End If
        '===============================================================
        src_ds = Nothing

        ' Second stage: the pub_dek rows filed under this number in each database are compared.
        sqlstr = "select de_no,de_na,de_dw from pub_dek where fx_no=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(srcqdno)
        If srcDb.QueryInterfacePara(sqlstr, src_ds, "") = False Then Return False
        dest_ds = Nothing
        sqlstr = "select de_no,de_na,de_dw from pub_dek where fx_no=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(srcqdno)
        If destDb.QueryInterfacePara(sqlstr, dest_ds, "") = False Then Return False

        If (src_ds.Tables(0).Rows.Count = dest_ds.Tables(0).Rows.Count) Then
            For i = 0 To dest_ds.Tables(0).Rows.Count - 1
                j = 0

                For j = 0 To src_ds.Tables(0).Rows.Count - 1

                    If CStr(dest_ds.Tables(0).Rows(i)("de_no")) = CStr(src_ds.Tables(0).Rows(j)("de_no")) AndAlso _
                        CStr(dest_ds.Tables(0).Rows(i)("de_na")) = CStr(src_ds.Tables(0).Rows(j)("de_na")) AndAlso _
                        CStr(dest_ds.Tables(0).Rows(i)("de_dw")) = CStr(src_ds.Tables(0).Rows(j)("de_dw")) Then
                        Exit For
                    End If

                Next
                If j >= src_ds.Tables(0).Rows.Count Then Return False
            Next

        Else
            Return False
        End If
        Return True
    End Function

    '定额重复有两种：1.前后清单不一样，但是定额一样。2
    Private Function IsExistSameDE_DE(ByVal srcqdno As String, ByVal srcdeno As String) As Boolean

        ' Uses the same test as the 措施 path: equal feature lists, plus the de present under the fb
        ' name.
        Return IsExistSameDE_CS(srcqdno, srcdeno)

    End Function

    ''' <summary>
    ''' Checks whether qdCol already maps this key, which is a qd_no or "qd_no+parentid".
    ''' </summary>
    Private Function IsExistNoByCol(ByVal no As String) As Boolean
        If qdCol Is Nothing Then Return False
        If qdCol.Contains(no) = True Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Returns srcqdno unchanged when destDb has no pub_qdk with that number, and "" when the query
    ''' fails. Otherwise it derives the next free number from srcqdno through GetPub_qdkqdnoByqdno.
    ''' </summary>
    Private Function GetPub_qdkqdnoByqdno_QD(ByVal srcqdno As String) As String
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = "select * from  pub_qdk where qd_no=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(srcqdno)

        If destDb.QueryInterfacePara(sqlStr, ds, "IsExistSameQDNo出错") = False Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then Return srcqdno

        Return GetPub_qdkqdnoByqdno(srcqdno)

    End Function
    '重新包括最后的3位号(不同是在原来的基础上)使得是分部3位，否则是Qd21个
    Private Function GetPub_qdkqdnoByqdno(ByVal qdno As String) As String
        ' Chooses the prefix to renumber under. Numbers of length 7 or 12 drop their last three
        ' characters, and any other length is used whole. For example, "0101001" with 0101001 and
        ' 0101002 present gives prefix "0101" and result "0101003", while a 9-character number
        ' with no extensions gets "001" appended.
        Dim prefix As String = ""


        Select Case qdno.Length
            Case 7, 12

                prefix = qdno.Substring(0, qdno.Length - 3)
                Return GetPub_qdkNextqdno(prefix)

            Case 4, 9
                prefix = qdno
                Return GetPub_qdkNextqdno(prefix)
            Case Else
                prefix = qdno
                Return GetPub_qdkNextqdno(prefix)

        End Select


    End Function
    '保存清单定额时，目标分部已存在的情况，获取该分部
    Private Function GetFBName(ByVal qdno As String, ByVal db As DbClass) As String
        ' Returns the name of the pub_fb linked to the first pub_qdk numbered qdno in the given
        ' connection, or "" when there is none. It serves srcDb and destDb alike.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select b.name from pub_qdk a, pub_fb b where a.qd_no=? and a.pid=b.id"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(qdno)
        db.QueryInterfacePara(sqlstr, ds)
        If ds.Tables(0).Rows.Count = 0 Then Return ""
        Return ds.Tables(0).Rows(0)(0)
    End Function

    '保存清单定额时，是不是清单
    Private Function Getpub_qdkiscs(ByVal qdno As String, ByVal db As DbClass) As Integer

        ' Returns the is_cs of the first pub_qdk numbered qdno in db, or 0 when no row exists.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select is_cs from pub_qdk  where qd_no=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(qdno)
        db.QueryInterfacePara(sqlstr, ds)

        If ds.Tables(0).Rows.Count = 0 Then Return 0
        Return ds.Tables(0).Rows(0)(0)
    End Function

    '2.获取目标分部对应的内部编号是同名目标分部的内部id
    Private Function GetPub_fbId(ByVal qdno As String) As Integer
        ' Returns the id of the destination pub_fb that has the source qd's fb name, or 0 when the
        ' query fails or none exists.
        Dim FbName As String = GetFBName(qdno, srcDb)
        Dim sqlstr As String = ""
        Dim ds As DataSet = Nothing
        sqlstr = "select id from pub_fb where name=? "
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(FbName)

        If Not destDb.QueryInterfacePara(sqlstr, ds) Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        Return ds.Tables(0).Rows(0)(0)
    End Function

    '3.获取目标分部对应的清单编号且目标分部下的不可用的【暂时不取可用的】，按内部序号最大
    Private Function GetDeQd(ByVal qdno As String, ByVal iscs As Integer) As String
        ' Returns the number of the first destination qd under the fb named like the source qd's
        ' fb, with the requested is_cs. If the fb has no such qd, a placeholder with the next "AB"
        ' number is inserted and returned. Returns "" when the fb is absent.
        Dim fbid As Integer
        Dim FbName As String = GetFBName(qdno, srcDb)
        Dim sqlstr As String = ""
        Dim ds As DataSet = Nothing
        sqlstr = "select id from pub_fb where name=? "
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(FbName)

        If Not destDb.QueryInterfacePara(sqlstr, ds, "") Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then Return ""
        fbid = ds.Tables(0).Rows(0)(0)

        sqlstr = "select qd_no from pub_qdk where pid=? and is_cs=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(fbid)
        destDb.SqlParameters.Add(iscs)
        destDb.QueryInterfacePara(sqlstr, ds, "")
        If ds.Tables(0).Rows.Count = 0 Then

            Dim newqdno As String = GetPub_qdkNextqdno("AB")

            InsertPub_qdk_DE(newqdno, fbid, iscs)

            Return newqdno

        Else
            Return ds.Tables(0).Rows(0)(0)
        End If
    End Function



    '保存清单定额时，获取目标分部中是清单的大的排序号

    Private Function GetPub_qdkNextOrderid(ByVal pid As Integer, ByVal iscs As Integer) As Integer
        ' One past the largest orderid among destDb's pub_qdk rows under fb pid with this is_cs.
        ' With no rows it is 1. For example, existing 1 and 3 give 4.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select max(orderid) from pub_qdk  where pid=? and is_cs=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(pid)
        destDb.SqlParameters.Add(iscs)

        destDb.QueryInterfacePara(sqlstr, ds, "查询公共清单库不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then

            Return 1
        End If

        Return ds.Tables(0).Rows(0)(0) + 1

    End Function

    ''' <summary>
    ''' Integer overload. It takes the qd_no that sys_qdk in destDb holds for qdid as the prefix and
    ''' returns that prefix with the next three-digit suffix. Returns "" when qdid is not found.
    ''' </summary>
    Private Function GetPub_qdkNextqdno(ByVal qdid As Integer) As String
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select qd_no from sys_qdk where qd_id=?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(qdid)
        destDb.QueryInterfacePara(sqlstr, ds, "查询系统清单库失败！")
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return ""
        End If
        Dim prexNO As String = ds.Tables(0).Rows(0)(0)
        ds = Nothing
        sqlstr = "select qd_no from pub_qdk where qd_no like ?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(prexNO & "%")
        If destDb.QueryInterfacePara(sqlstr, ds, "查询公共清单库失败！") = False Then Return ""
        Dim strs() As String = Nothing
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return prexNO & "001"
        End If
        ReDim strs(0 To ds.Tables(0).Rows.Count - 1)
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            strs(i) = ds.Tables(0).Rows(i)(0)

        Next
        Dim newRSQLNo As String
        newRSQLNo = GetsSuffix(prexNO, strs)
        Return prexNO & newRSQLNo

    End Function

    ''' <summary>
    ''' String overload. It returns pre plus the next three-digit suffix among destDb's pub_qdk
    ''' numbers that start with pre. With none it returns pre &amp; "001", and a failed query
    ''' returns "".
    ''' </summary>
    Private Function GetPub_qdkNextqdno(ByVal pre As String) As String
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select qd_no from pub_qdk where qd_no like ?"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(pre & "%")
        If destDb.QueryInterfacePara(sqlstr, ds, "查询公共清单库失败！") = False Then Return ""
        Dim strs() As String = Nothing
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return pre & "001"
        End If
        ReDim strs(0 To ds.Tables(0).Rows.Count - 1)
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            strs(i) = ds.Tables(0).Rows(i)(0)
        Next
        Dim newRSQLNo As String
        newRSQLNo = GetsSuffix(pre, strs)
        Return pre & newRSQLNo
    End Function
    ''' <summary>
    ''' Counts only entries made of pre followed by exactly three numeric characters, takes the
    ''' largest, adds one and pads to three digits. For example, with pre AB and entries AB001,
    ''' AB007, AB0071 and ABX, only AB001 and AB007 count, so it returns "008". After 999 the result
    ''' has four digits, "1000".
    ''' </summary>
    Private Function GetsSuffix(ByVal pre As String, ByVal STr() As String) As String
        Dim maxnum As Integer = 0
        Dim tempnum As Integer = 0
        maxnum = 0
        If STr Is Nothing Then Return "001"

        Dim i As Integer
        For i = 0 To STr.Length - 1
            If STr(i).Length > pre.Length AndAlso STr(i).Substring(0, pre.Length) = pre _
            AndAlso IsNumeric(STr(i).Substring(pre.Length)) _
            AndAlso STr(i).Substring(pre.Length).Length = 3 Then
                ' The three-character suffix is converted implicitly to Integer, so "007" becomes
                ' 7.
                tempnum = STr(i).Substring(pre.Length)
                maxnum = Math.Max(tempnum, maxnum)
            End If
        Next
        maxnum = maxnum + 1
        If maxnum < 10 Then
            Return "00" & maxnum
        ElseIf maxnum < 100 Then
            Return "0" & maxnum
        Else
            Return maxnum
        End If
    End Function
#End Region

End Class
