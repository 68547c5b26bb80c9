' Copies stair rebar data, the forderid -12 bar type templates and a rebar-set hierarchy from
' temp_db into g_db. Each copy reads source rows from temp_db, removes the matching rows in g_db,
' then inserts. The shared SqlParameters list is cleared before each parameterised statement,
' because @0, @1 and so on are filled in the order values are added. CopyTygj first clears rows
' that hang off the given ids and then runs a fixed chain of copies. The PX copy returns a
' dictionary from old id to new id, and the range and steel-property copies build on it. The later
' copies use those dictionaries to re-point their parent references, so the chain order must be
' kept.
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports RebarEngine
Imports SqlDB
Imports SqlDbOperating

Partial Public Class RebarInfoCopy
    Inherits Form

    ''' <summary>
    ''' Copies the BD_StairGJ rows of the given stairs, then the member rows that belong to them,
    ''' then the sign rows tied to both. Each step reads the whole table from temp_db and filters
    ''' the rows in memory.
    ''' </summary>
    Private Sub CopyStair(ByVal StairIdList As List(Of String))
        ' An empty list means there is nothing to copy, so the method returns before it touches
        ' either database.
        If StairIdList.Count = 0 OrElse StairIdList Is Nothing Then Exit Sub
        '钢筋
        Dim strsql As String = "select * from BD_StairGJ"
        Dim table As New DataSet
        ' delKeyList ends up holding the source Id of every copied rebar row. The member and sign
        ' loops below filter on it, so this loop must run first.
        Dim delKeyList As New List(Of String)
        temp_db.QueryInterfacePara(strsql, table)
        ' i1 is the first free Id in BD_StairGJ. It is written as the first column of each insert,
        ' so the copies get consecutive ids, e.g. 41, 42, 43 when GetTableNextID gives 41.
        Dim i1 As String = DBOperationClass.GetTableNextID("BD_StairGJ")
        For i = 0 To table.Tables(0).Rows.Count - 1
            Dim row = table.Tables(0).Rows(i)
            Dim Id = row("Id").ToString()
            Dim StairId = row("StairId").ToString()
            If Not StairIdList.Contains(StairId) Then Continue For
            Dim GJ_NO = row("GJ_NO").ToString()
            Dim Gz = row("Gz").ToString()
            Dim PartOrder = row("PartOrder").ToString()
            ' The delete runs only the first time an Id is seen, so a repeated source Id is
            ' deleted once but inserted again for each occurrence.
            If Not delKeyList.Contains(Id) Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Id)
                g_db.ExecSQLPara("delete from BD_StairGJ where Id=@0", True)
            End If
            delKeyList.Add(Id)
            ' Column order is new Id, source Id, StairId, GJ_NO, Gz, PartOrder. The insert names
            ' no columns, so the table's columns must match this order.
            strsql = "insert into BD_StairGJ values(@0,@1,@2,@3,@4,@5)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i1)
            g_db.SqlParameters.Add(Id)
            g_db.SqlParameters.Add(StairId)
            g_db.SqlParameters.Add(GJ_NO)
            g_db.SqlParameters.Add(Gz)
            g_db.SqlParameters.Add(PartOrder)
            g_db.ExecSQLPara(strsql, True)
            ' Adding 1 to the String i1 is numeric addition in VB, so "41" becomes "42" rather
            ' than "411".
            i1 = i1 + 1
        Next
        '钢筋成员
        strsql = "select * from BD_StairMebmber"
        Dim MebTable As New DataSet
        ' MebelKeyList collects the Ids of copied member rows, and the sign loop requires a sign's
        ' BdGjIndex to be in it.
        Dim MebelKeyList As New List(Of String)
        temp_db.QueryInterfacePara(strsql, MebTable)
        Dim j1 As String = DBOperationClass.GetTableNextID("BD_StairMebmber")
        For i = 0 To MebTable.Tables(0).Rows.Count - 1
            Dim row = MebTable.Tables(0).Rows(i)
            Dim Id = row("Id").ToString()
            Dim BdGjId = row("BdGjId").ToString()
            ' A member is copied only if its BdGjId is the source Id of a rebar row copied above.
            If Not delKeyList.Contains(BdGjId) Then Continue For
            Dim TemplateId = row("TemplateId").ToString
            Dim Value = row("Value").ToString
            If Not MebelKeyList.Contains(Id) Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Id)
                g_db.ExecSQLPara("delete from BD_StairMebmber where Id=@0", True)
            End If
            MebelKeyList.Add(Id)
            strsql = "insert into BD_StairMebmber values(@0,@1,@2,@3)"
            g_db.SqlParameters.Clear()
            ' Unlike the rebar rows, members keep their source Id, so the delete above clears
            ' exactly the row that is rewritten here.
            g_db.SqlParameters.Add(Id)
            g_db.SqlParameters.Add(BdGjId)
            g_db.SqlParameters.Add(TemplateId)
            g_db.SqlParameters.Add(Value)
            g_db.ExecSQLPara(strsql, True)
            Id = Id + 1
        Next
        'sign
        strsql = "select * from BD_StairSign"
        Dim SignTable As New DataSet
        Dim SignelKeyList As New List(Of String)
        temp_db.QueryInterfacePara(strsql, SignTable)
        Dim k1 As String = DBOperationClass.GetTableNextID("BD_StairSign")
        For i = 0 To SignTable.Tables(0).Rows.Count - 1
            Dim row = SignTable.Tables(0).Rows(i)
            Dim Id = row("Id").ToString()
            Dim BdGjIndex = row("BdGjIndex").ToString()
            Dim PointID = row("PointID").ToString()
            ' A sign row is copied only when its own Id is among the copied rebar Ids and its
            ' BdGjIndex is among the copied member Ids. Missing either one skips the row.
            If Not delKeyList.Contains(Id) Then Continue For
            If Not MebelKeyList.Contains(BdGjIndex) Then Continue For
            Dim SignSymNo = row("SignSymNo").ToString
            Dim SignStart = row("SignStart").ToString
            Dim SignEnd = row("SignEnd").ToString
            Dim LineNum = row("LineNum").ToString
            If Not SignelKeyList.Contains(Id) Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Id)
                g_db.ExecSQLPara("delete from BD_StairSign where Id=@0", True)
            End If
            SignelKeyList.Add(Id)
            strsql = "insert into BD_StairSign values(@0,@1,@2,@3,@4,@5,@6)"
            g_db.SqlParameters.Clear()
            ' Signs, like members, are reinserted under their source Id, so each insert replaces
            ' the row deleted just before it.
            g_db.SqlParameters.Add(Id)
            g_db.SqlParameters.Add(BdGjIndex)
            g_db.SqlParameters.Add(PointID)
            g_db.SqlParameters.Add(SignSymNo)
            g_db.SqlParameters.Add(SignStart)
            g_db.SqlParameters.Add(SignEnd)
            g_db.SqlParameters.Add(LineNum)
            g_db.ExecSQLPara(strsql, True)
            Id = Id + 1
        Next
    End Sub
    ''' <summary>
    ''' The bar type templates with forderid -12 are written into the project from the temporary
    ''' database under new Ids, together with their steel properties. They are the same for every
    ''' entry, so they are written once when the dictionary holds any entry.
    ''' </summary>
    Private Sub CopyOther(ByVal eletypeListId As Dictionary(Of String, String))
        For Each eletypeitem In eletypeListId
            Dim strsql1 As String = "select * from BD_GjType where forderid=-12"
            Dim table1 As New DataSet
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(eletypeitem.Key)
            g_db.QueryInterfacePara(strsql1, table1)
            ' Every forderid -12 type already in g_db is removed first, so afterwards the project
            ' holds only the copies read from temp_db.
            If (Not table1 Is Nothing) AndAlso table1.Tables.Count > 0 Then
                For Each row As DataRow In table1.Tables(0).Rows
                    strsql1 = "delete from BD_GjType where forderid=-12 and Id=@0"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CInt(row("Id").ToString))
                    g_db.ExecSQLPara(strsql1, True)
                    ' Its steel properties (forderid -Id) go with it.
                    strsql1 = "delete from BD_GjSteelProperty where forderid=@0"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(-1 * CInt(row("Id").ToString))
                    g_db.ExecSQLPara(strsql1, True)
                Next
            End If
            Dim theTableDataSet As New DataSet
            strsql1 = "select * from BD_GjType where forderid=-12"
            temp_db.SqlParameters.Clear()
            temp_db.SqlParameters.Add(eletypeitem.Key)
            temp_db.QueryInterfacePara(strsql1, theTableDataSet)
            ' New ids start at the next free BD_GjType Id and rise by one per copied template,
            ' e.g. 120 and 121 for two templates.
            Dim Id = DBOperationClass.GetTableNextID("BD_GjType")
            If (Not theTableDataSet Is Nothing) AndAlso theTableDataSet.Tables.Count > 0 Then
                For Each row As DataRow In theTableDataSet.Tables(0).Rows
                    Dim fType = row("fType").ToString
                    Dim PartOrder = row("PartOrder").ToString
                    Dim GjColor = row("GjColor").ToString
                    Dim DatumPoint = row("DatumPoint").ToString
                    Dim DatumOffset = row("DatumOffset").ToString
                    Dim Transform = row("Transform").ToString
                    Dim AreaPointArrayStirrupHook = row("AreaPointArrayStirrupHook").ToString
                    Dim IfIncludeSP = row("IfIncludeSP").ToString
                    Dim SPDirection = row("SPDirection").ToString
                    Dim TemplateCode = row("TemplateCode").ToString
                    Dim AreaPointArray = row("AreaPointArray").ToString
                    Dim AreaLineTypeArray = row("AreaLineTypeArray").ToString
                    ' forderid is fixed at -12 in the SQL text, so thirteen parameters fill the
                    ' fourteen columns.
                    strsql1 = "insert into BD_GjType values(@0,@1,-12,@2,@3,@4,@5,@6,@7,@8,@9,@10,@11,@12)"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(Id)
                    g_db.SqlParameters.Add(fType)
                    g_db.SqlParameters.Add(PartOrder)
                    g_db.SqlParameters.Add(GjColor)
                    g_db.SqlParameters.Add(DatumPoint)
                    g_db.SqlParameters.Add(DatumOffset)
                    g_db.SqlParameters.Add(Transform)
                    g_db.SqlParameters.Add(AreaPointArrayStirrupHook)
                    g_db.SqlParameters.Add(IfIncludeSP)
                    g_db.SqlParameters.Add(SPDirection)
                    g_db.SqlParameters.Add(TemplateCode)
                    g_db.SqlParameters.Add(AreaPointArray)
                    g_db.SqlParameters.Add(AreaLineTypeArray)
                    g_db.ExecSQLPara(strsql1, True)
                    '这里还有参数
                    strsql1 = "select * from BD_GjSteelProperty where forderid=@0"
                    temp_db.SqlParameters.Clear()
                    ' Source properties are found by the negated source Id, e.g. forderid -7 for
                    ' template 7. The insert below files them under the negated new Id, e.g. -120,
                    ' so they stay linked to the copy.
                    temp_db.SqlParameters.Add(-1 * CInt(row("Id").ToString))
                    Dim theTableDataSet1 As New DataSet
                    temp_db.QueryInterfacePara(strsql1, theTableDataSet1)
                    ' id1 is fetched again for each template, which gives that template's steel
                    ' properties their own run of consecutive ids.
                    Dim id1 = DBOperationClass.GetTableNextID("BD_GjSteelProperty")
                    If (Not theTableDataSet1 Is Nothing) AndAlso theTableDataSet1.Tables.Count > 0 Then
                        For Each spRow As DataRow In theTableDataSet1.Tables(0).Rows
                            Dim Fno = spRow("Fno").ToString()
                            Dim FName1 = spRow("FName").ToString()
                            strsql1 = "insert into BD_GjSteelProperty values(@0,@1,@2,@3)"
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(-1 * Id)
                            g_db.SqlParameters.Add(id1)
                            g_db.SqlParameters.Add(Fno)
                            g_db.SqlParameters.Add(FName1)
                            g_db.ExecSQLPara(strsql1, True)
                            id1 = id1 + 1
                        Next
                    End If
                    Id = Id + 1
                Next
            End If
            Exit For
        Next
    End Sub
    ''' <summary>
    ''' Clears the project rows under the PX records of each given parent id, then rebuilds the
    ''' hierarchy from temp_db through the copy chain.
    ''' </summary>
    Private Sub CopyTygj(ByVal IdList As List(Of String))
        '先删除
        For Each Id In IdList
            ' The PX rows are looked up in g_db by PID. Their own Ids are the keys that the six
            ' dependent tables use.
            Dim strsql1 As String = "select * from BD_RebarGJTY_PX where PID=@0"
            Dim table1 As New DataSet
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Id)
            g_db.QueryInterfacePara(strsql1, table1)
            ' An id with no result set is skipped, and one with an empty table runs no deletes.
            If table1 Is Nothing OrElse table1.Tables.Count <= 0 Then Continue For
            For i1 As Integer = 0 To table1.Tables(0).Rows.Count - 1 Step 1
                Dim PId As Integer = table1.Tables(0).Rows(i1)("Id")
                ' Range rows refer to the PX Id as a quoted PX_Id value, while the other tables
                ' use PID, pid or IdRef. The Cj, Gj and XData deletes are limited to Stp_Type
                ' BD_RebarGJTY_CJ.
                Dim strsql = "delete From LORDEMEX_CableTray_Range where PX_Id='" & PId & "'"
                g_db.ExecSQLPara(strsql, True)
                strsql = "delete  From LORDEMEX_CableTray_gjInfo where PID=" & PId
                g_db.ExecSQLPara(strsql, True)
                strsql = "delete  From LORDEMEX_CableTray_Cj where Stp_Type='BD_RebarGJTY_CJ' and pid =" & PId
                g_db.ExecSQLPara(strsql, True)
                strsql = "delete  From LORDEMEX_CableTray_Gj where Stp_Type='BD_RebarGJTY_CJ' and pid =" & PId
                g_db.ExecSQLPara(strsql, True)
                strsql = "delete  From LORDEMEX_CableTray_XData where Stp_Type='BD_RebarGJTY_CJ' and IdRef =" & PId
                g_db.ExecSQLPara(strsql, True)
                strsql = "delete  From LORDEMEX_CableTray_SteelProperty where PID=" & PId
                g_db.ExecSQLPara(strsql, True)
            Next
        Next
        '先复制一下

        Dim pxIdMappingDic = CopyGJTYDataPx()
        Dim pxRangeMappingDic = CopyRangeView(pxIdMappingDic)
        ' The steel-property copy needs both the PX and range dictionaries. The CJ, GJ and XData
        ' copies use the dictionary it returns to re-point steel references.
        Dim steelIdMappingDic = CopyGJTYSteelProperty(pxIdMappingDic, pxRangeMappingDic)
        CopyGJTYCJ(pxIdMappingDic, steelIdMappingDic)
        CopyGJTYGJ(pxIdMappingDic, steelIdMappingDic)
        CpoyGJTYxData(pxIdMappingDic, steelIdMappingDic)
    End Sub
    ''' <summary>
    ''' 复制单位范围
    ''' </summary>
    Private Function CopyRangeView(ByVal pxIdMappingDic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' Maps each source range EntityId to its new range Id. EntityId must be unique across all
        ' copied ranges, because Dictionary.Add rejects a repeated key.
        Dim rangeMapping As New Dictionary(Of String, String)
        For Each id In pxIdMappingDic
            ' Ranges are read from temp_db by the source PX Id, which is the dictionary key.
            Dim sql = String.Format("select * from BD_RebarGJTY_PX_Range where pid={0}", id.Key)
            Dim theDataSet As DataSet = Nothing
            temp_db.SqlParameters.Clear()
            temp_db.QueryInterfacePara(sql, theDataSet)
            ' A PX with no range rows, or whose first row starts with a null, adds nothing to the
            ' mapping.
            If theDataSet Is Nothing OrElse theDataSet.Tables.Count = 0 OrElse theDataSet.Tables(0).Rows.Count = 0 OrElse IsDBNull(theDataSet.Tables(0).Rows(0)(0)) Then
                Continue For
            End If
            For Each pRow As DataRow In theDataSet.Tables(0).Rows
                Dim newId = CxToolDBClass.Get_CxTool_PX_Range_NextId
                ' Each copy is passed the new PX Id from the dictionary value, e.g. source PX 15
                ' mapped to "230" passes 230. The flag and interval columns go through CDbl, so
                ' each must be numeric.
                CxToolDBClass.Insert_CxTool_PX_Range(newId, CInt(id.Value), CStr(pRow("VALUE")), CDbl(pRow("IsOpen")), CDbl(pRow("IsSphaer")), CDbl(pRow("IsOnlyWatch")), CDbl(pRow("INTERVAL")))
                rangeMapping.Add(pRow("EntityId").ToString, newId.ToString)
            Next
        Next
        Return rangeMapping
    End Function
    ''' <summary>
    ''' Copies every XData row from temp_db and swaps IdRef for the new id when the row belongs to a
    ''' PX or a steel property.
    ''' </summary>
    Private Sub CpoyGJTYxData(ByVal pxIdMappingDic As Dictionary(Of String, String), ByVal steelIdMappingDic As Dictionary(Of String, String))
        Dim sql = "select * from BD_RebarGJTY_XData"
        Dim theDataSet As DataSet = Nothing
        temp_db.SqlParameters.Clear()
        temp_db.QueryInterfacePara(sql, theDataSet)
        If theDataSet Is Nothing OrElse theDataSet.Tables.Count = 0 OrElse theDataSet.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For Each row As DataRow In theDataSet.Tables(0).Rows
            Dim stpType = row("Stp_Type").ToString
            Dim dataId = CStr(row("IdRef"))
            Dim attName = row("Att_Name").ToString
            Dim attValue = row("Att_Value").ToString
            Dim attrType = row("Att_Type").ToString
            Dim xnewId As String = dataId
            ' PX and steel-property rows whose source id was not copied are dropped, and rows of
            ' any other Stp_Type keep their IdRef unchanged. For example, a BD_RebarGJTY_PX row
            ' with IdRef 15 and the mapping 15 to 230 is written with 230.
            If stpType = "BD_RebarGJTY_PX" Then
                If pxIdMappingDic.ContainsKey(dataId) Then
                    xnewId = pxIdMappingDic(dataId)
                Else
                    Continue For
                End If
            ElseIf stpType = "BD_GjSteelProperty" Then
                If steelIdMappingDic.ContainsKey(dataId) Then
                    xnewId = steelIdMappingDic(dataId)
                Else
                    Continue For
                End If
            End If
            ' CInt requires the final id to be numeric, and that includes an unmapped IdRef of
            ' another Stp_Type.
            CxToolDBClass.Insert_CxTool_xdata(stpType, CInt(xnewId), attName, attValue, attrType)
        Next
    End Sub
    ''' <summary>
    ''' Copies each GJ row from temp_db whose pid belongs to a copied PX, translating pid and stpid
    ''' to the new ids.
    ''' </summary>
    Private Sub CopyGJTYGJ(ByVal pxIdMappingDic As Dictionary(Of String, String), ByVal steelIdMappingDic As Dictionary(Of String, String))
        Dim sql = "select * from BD_RebarGJTY_GJ"
        Dim theDataSet As DataSet = Nothing
        temp_db.SqlParameters.Clear()
        temp_db.QueryInterfacePara(sql, theDataSet)
        If theDataSet Is Nothing OrElse theDataSet.Tables.Count = 0 OrElse theDataSet.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For Each row As DataRow In theDataSet.Tables(0).Rows
            Dim id = CInt(row("Id"))
            Dim idx = row("idx").ToString
            Dim gjno = row("gjno").ToString
            Dim gjsheitianchong = row("gjsheitianchong").ToString
            Dim stpid = CStr(row("stpid"))
            Dim pxId = CInt(row("pid"))
            Dim maxhandle = row("maxhandle").ToString
            Dim remark = row("remark").ToString
            Dim gjspxid As Integer = 0
            ' Rows whose PX was not copied are skipped, so a GJ row never points at a PX missing
            ' from the project.
            If pxIdMappingDic.ContainsKey(CStr(pxId)) Then
                gjspxid = CInt(pxIdMappingDic(CStr(pxId)))
            Else
                Continue For
            End If
            Dim memid As String = ""

            ' A blank stpid, or one with no mapping, is written as it stands rather than dropped.
            If Not String.IsNullOrWhiteSpace(stpid) AndAlso steelIdMappingDic.ContainsKey(stpid) Then
                memid = steelIdMappingDic(stpid)
            Else
                memid = stpid
            End If
            ' The source Id is reused unchanged; only the PX and steel references are translated.
            CxToolDBClass.Insert_CxTool_gjinfo(id, idx, gjno, gjsheitianchong, memid, gjspxid, maxhandle, remark)

        Next
    End Sub



End Class
