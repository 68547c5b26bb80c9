Imports Autodesk.Revit.DB.Structure
Imports DevExpress.XtraTreeList.Nodes
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Server
Imports Autodesk.Revit.DB.Mechanical
Imports DevExpress.XtraEditors
Imports System.Math
Imports SqlDB
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI.Selection
Imports GraphicsMathLib.GraphicsMath
Imports RevitFunc
Imports RevitFunc.ComFunction
Imports RebarEngine
Imports ProjectXmlAndImge
Imports DevExpress.XtraSplashScreen
Imports SqlDbOperating

Partial Public Class RebarInfoCopy
    Inherits System.Windows.Forms.Form

    Public Sub GetCheckedParentNodes(ByVal MNode As TreeListNode, ByRef classNameList As List(Of String), ByRef ElemNameList As List(Of String), ByRef ElemNamedic As Dictionary(Of String, List(Of String)))
        For i = 0 To MNode.Nodes.Count - 1
            If MNode.Nodes(i).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                If MNode.Nodes(i).Tag IsNot Nothing AndAlso MNode.Nodes(i).Tag.ToString <> "" Then
                    classNameList.Add(MNode.Nodes(i).Tag.ToString)
                    If MNode.Nodes(i).Tag.ToString = 参数化族 Then
                        classNameList.Add("矩形柱")
                        classNameList.Add("构造柱")
                    End If
                    If MNode.Nodes(i).Tag.ToString = 参数化墙身 Then
                        classNameList.Add("墙身")
                        classNameList.Add("柱垂直分布筋")
                    End If
                    If MNode.Nodes(i).Tag.ToString = 参数化梁 Then
                        classNameList.Add("梁")
                        classNameList.Add("支座负筋")
                    End If
                    If MNode.Nodes(i).Tag.ToString = "主梁" Then
                        classNameList.Add("主梁")
                        classNameList.Add("次梁")
                    End If
                    If MNode.Nodes(i).Tag.ToString = "板" Then
                        classNameList.Add("板底筋")
                        classNameList.Add("板面筋")
                    End If
                End If
                If MNode.Tag IsNot Nothing AndAlso MNode.Tag.ToString <> "" Then
                    ElemNameList.Add(MNode.Nodes(i).GetDisplayText(0))
                End If
                If MNode.Nodes(i).Nodes.Count > 0 Then
                    GetCheckedParentNodes(MNode.Nodes(i), classNameList, ElemNameList, ElemNamedic)
                    If MNode.Nodes(i).Tag IsNot Nothing AndAlso MNode.Nodes(i).Tag.ToString <> "" Then
                        For Each ElemName In ElemNameList
                            For Each kv In elemdic
                                If classNameList.Contains(kv.Value(0)) AndAlso kv.Value(1).ToString = ElemName Then
                                    If ElemNamedic.Keys.Contains(kv.Value(0)) Then
                                        Continue For
                                    Else
                                        ElemNamedic.Add(kv.Value(0), ElemNameList)
                                    End If
                                End If
                            Next
                        Next
                    End If

                End If
            End If

        Next

    End Sub

    '首先复制构件钢筋信息设置表信息
    Public Sub CopyDefalueGjzsTable()
        If cxtfilelist.Contains(TextBox_PathCxt.Text) Then
            Exit Sub
        End If
        Dim sSQL As String = ""
        Dim ds As New DataSet
        sSQL = "select * from DefalueGjzsTable"
        temp_db.QueryInterfacePara(sSQL, ds, "")
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim id As String = DBOperationClass.GetTableNextID("DefalueGjzsTable")
        If id < 20000 Then id = 20001
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim sourceId As String = dr(0).ToString
            Dim label As String = dr(1).ToString
            Dim skstype As String = dr(2).ToString
            If Not DefalueGjzsTableIdDic.ContainsKey(sourceId) Then DefalueGjzsTableIdDic.Add(sourceId, id)
            sSQL = "insert into DefalueGjzsTable (idd,label,SkStall) values(" + id + ",'" + label.Replace("'", "''") + "'," + skstype + ")"
            g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
            id += 1
        Next
        Dim lstBZ As New List(Of String)
        lstBZ.Add("Defalue_rebar")
        lstBZ.Add("Defalue_rebarBD")
        lstBZ.Add("Defalue_rebarMD")
        For Each tableName In lstBZ
            sSQL = "select * from " + tableName
            temp_db.QueryInterfacePara(sSQL, ds, "")
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Continue For
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim source As String = dr(1).ToString
                If Not DefalueGjzsTableIdDic.ContainsKey(source) Then Continue For
                source = DefalueGjzsTableIdDic(source)
                Dim value As String = ""
                For i As Integer = 1 To dr.ItemArray.Length - 1
                    value += "" + If(i = 1, source, dr(i).ToString) + ","
                Next
                If value IsNot Nothing AndAlso value <> "" Then
                    value = value.TrimEnd(",")
                End If
                value = "" + dr(0).ToString + "," + value
                sSQL = "insert into " + tableName + " values(" + value + ")"
                g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
            Next
        Next

    End Sub

    Public Sub CopyPub_cpt_item(ByRef dt As DataTable, eletypeListId As Dictionary(Of String, String), Optional eleslListId As Dictionary(Of String, String) = Nothing)
        Dim sSQL As String = "select * from Pub_cpt_item"
        Dim ds As New DataSet
        Dim testdic = New Dictionary(Of String, String)
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sSQL, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim id = ds.Tables(0).Rows(i)(0).ToString
                Dim eletypeid = ds.Tables(0).Rows(i)(2).ToString
                If Not testdic.ContainsKey(id) Then
                    testdic.Add(id, eletypeid)
                Else
                    Continue For
                End If
            Next
        End If
        sSQL = "select * from ins_cpt_item"
        ds = New DataSet
        g_db.QueryInterfacePara(sSQL, ds, "")
        Dim elsltestdic = New Dictionary(Of String, String)
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Exit Sub
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim dr = ds.Tables(0).Rows(i)
            Dim cptid = dr(0).ToString
            Dim specverid = dr(2).ToString
            Dim label_num = dr(3).ToString
            Dim labelofid = dr(4).ToString
            Dim type = dr(5).ToString
            Dim eletypeid = dr(6).ToString
            If Not elsltestdic.ContainsKey(eletypeid) Then
                elsltestdic.Add(eletypeid, cptid)
            End If
        Next
        Dim cpt_ids As New HashSet(Of String)
        ds = New DataSet
        temp_db.QueryInterfacePara(sSQL, ds, "")
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Exit Sub
        Dim new_cptid As String = DBOperationClass.GetTableNextID("Pub_cpt_item")
        For j As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim dr As DataRow = ds.Tables(0).Rows(j)
            Dim cptid = dr("cptid").ToString
            Dim id = dr(0).ToString
            Dim specverid = dr(3).ToString
            Dim label_num = dr(4).ToString
            Dim labelofid = dr(5).ToString
            Dim type = dr(6).ToString
            Dim eletypeid = dr(7).ToString
            If Not eletypeListId.ContainsKey(eletypeid) Then
                Continue For
            Else
                Dim testval = ""
                If testdic.ContainsKey(cptid) Then
                    testval = testdic(cptid).ToString
                End If
                If testval <> eletypeListId(eletypeid) Then
                    cpt_ids.Add(eletypeid)
                    Dim newRow = dt.NewRow
                    newRow(0) = eletypeid
                    newRow(1) = "钢筋"
                    newRow(2) = "存在重复构件"

                    dt.Rows.Add(newRow)
                    Continue For
                Else
                    If Not elsltestdic.ContainsKey(eletypeid) Then
                        If Not Pub_cpt_itemDic.ContainsKey(id) Then
                            Pub_cpt_itemDic.Add(id, new_cptid)
                        End If
                        sSQL = "insert into Pub_cpt_item values (" + cptid + "," + new_cptid + "," + specverid + "," + label_num + "," + labelofid + "," + type + "," + eletypeid + ")"
                        cpt_ids.Add(eletypeid)
                        g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
                        new_cptid += 1
                    Else

                        If Not Pub_cpt_itemDic.ContainsKey(id) Then
                            Pub_cpt_itemDic.Add(id, elsltestdic(eletypeid).ToString)
                        End If
                    End If
                    cpt_ids.Add(eletypeid)

                End If
            End If
        Next
        For Each kv In eletypeListId
            If Not cpt_ids.Contains(kv.Key) Then
                If eleslListId Is Nothing Then
                    Continue For
                End If
                For Each slkv In eleslListId
                    If slkv.Value = kv.Value Then

                        Dim newRow = dt.NewRow
                        newRow(0) = slkv.Key
                        newRow(1) = "钢筋"
                        newRow(2) = "存在重复构件"

                        dt.Rows.Add(newRow)

                    End If
                Next
            End If

        Next
    End Sub

    Public Sub CopyIns_cpt_item()
        Dim sSQL As String = "select * from ins_cpt_item"
        Dim ds As New DataSet
        g_db.QueryInterfacePara(sSQL, ds, "")
        Dim testdic = New Dictionary(Of String, String)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim dr = ds.Tables(0).Rows(i)
                Dim id = dr(0).ToString
                Dim siteid = dr(1).ToString
                Dim cptid = dr(2).ToString
                Dim key = siteid + "!$" + cptid
                If Not testdic.ContainsKey(key) Then
                    testdic.Add(key, id)
                Else
                    Continue For
                End If
            Next
        End If
        ds = New DataSet
        temp_db.QueryInterfacePara(sSQL, ds, "")
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Exit Sub
        Dim new_insertid As Integer = DBOperationClass.GetTableNextID("ins_cpt_item")
        For j As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim dr = ds.Tables(0).Rows(j)
            Dim siteid = dr("siteid").ToString
            If Not FloorListId.Contains(siteid) Then
                Continue For
            End If
            Dim id = dr(0).ToString
            Dim cptid = dr("cptid").ToString
            If Not Pub_cpt_itemDic.ContainsKey(cptid) Then

                Continue For
            End If
            Dim newcptid = Pub_cpt_itemDic(cptid)
            Dim key = siteid + "!$" + newcptid

            If testdic.ContainsKey(key) Then
                If Not ins_cpt_itemDic.ContainsKey(id) Then
                    ins_cpt_itemDic.Add(id, testdic(key))
                End If
            Else
                Dim seat_pt_x = dr(6).ToString
                If Not ins_cpt_itemDic.ContainsKey(id) Then
                    ins_cpt_itemDic.Add(id, CStr(new_insertid))
                End If
                g_db.SqlParameters.Clear()
                Dim restValues As String = ""
                For k As Integer = 3 To dr.ItemArray.Length - 1
                    restValues += ",?"
                    g_db.SqlParameters.Add(dr(k))
                Next
                sSQL = "insert into ins_cpt_item values (" + CStr(new_insertid) + "," + siteid + "," + newcptid + restValues + ")"
                g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
            End If
            new_insertid += 1
        Next

    End Sub

    Public Sub CopyIns_cpt_item_rebar_property()

        For Each kv In ins_cpt_itemDic
            g_db.ExecSQLPara("delete from ins_cpt_item_rebar_property where ins_cpt_itemid =" + kv.Value + "", True, "", CommandType.Text)
        Next

        Dim sSQL As String = "select * from ins_cpt_item_rebar_property"
        Dim ds As New DataSet
        Dim newIdLst As New List(Of String)
        temp_db.QueryInterfacePara(sSQL, ds, "")
        Dim new_insertid As String = DBOperationClass.GetTableNextID("ins_cpt_item_rebar_property")
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim dr = ds.Tables(0).Rows(i)
            Dim ins_cpt_itemid = dr(0).ToString
            Dim labelid = dr(1).ToString
            Dim valueofid = dr(2).ToString

            If labelid.Contains(构件钢筋信息设置) Then
                If DefalueGjzsTableIdDic.ContainsKey(valueofid) Then
                    valueofid = DefalueGjzsTableIdDic(valueofid)
                End If
            End If
            Dim valuetype = dr(3).ToString

            If Not ins_cpt_itemDic.ContainsKey(ins_cpt_itemid) Then

                Continue For
            Else
                ins_cpt_itemid = ins_cpt_itemDic(ins_cpt_itemid)
            End If

            sSQL = "insert into ins_cpt_item_rebar_property values (" + ins_cpt_itemid + "," + new_insertid + ",'" + labelid.Replace("'", "''") + "'," + valueofid + "," + valuetype + ")"


            g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)

            new_insertid += 1
        Next

    End Sub
    Public Sub Copylay_cpt_item_rebar_property(listElementId As List(Of ElementId))

        For Each id In listElementId
            g_db.ExecSQLPara("delete from lay_item_rebar_Property where cptid =" + id.ToString + "", True, "", CommandType.Text)
        Next

        Dim sSQL As String = "select * from lay_item_rebar_Property"
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(sSQL, ds, "")
        Dim new_insertid As String = DBOperationClass.GetTableNextID("lay_item_rebar_Property")
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim dr = ds.Tables(0).Rows(i)
            Dim cptid = dr(0).ToString
            Dim labelid = dr(1).ToString
            Dim valueofid = dr(2).ToString

            If labelid.Contains(构件钢筋信息设置) Then
                If DefalueGjzsTableIdDic.ContainsKey(valueofid) Then
                    valueofid = DefalueGjzsTableIdDic(valueofid)
                End If
            End If
            SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(CInt(cptid), labelid, valueofid)

        Next


    End Sub

End Class
