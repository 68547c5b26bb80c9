Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' 房间装饰汇总表 of 034 ChaKanForm: the decoration results (楼地面, 踢脚线, 内墙面, 天棚) by room. Written from its
''' caller (the class is not in the tree; the standalone program's report of 079 finds a decoration's room through its
''' drawing): here a decoration's room is its parent element (pfid), named through fjidnameCol, the model's rooms by
''' element id that the window hands in. Level 0: the rooms; level 1: the decorations (class and name); level 2: their
''' bill and quota items (code, name, unit, quantity); level 3: the floors.
''' </summary>
Public Class FjZsView
    Inherits ViewClass

    ''' <summary>The model's rooms: element id (as text) to room name.</summary>
    Public fjidnameCol As Collection
    ''' <summary>The window's room collection, handed over with the view; nothing here reads it.</summary>
    Public fjnameidCol As Collection
    ''' <summary>The decoration results by room name (ArrayList of DataResluts); the window keeps it across views.</summary>
    Public col As New Collection

    Public Sub init(tl As TreeList, isFloorDetail As Boolean)
        treelist = tl
    End Sub

    ''' <summary>
    ''' Reads the decoration results of the project database into col by room name; negative rows only with nebn,
    ''' rows of (nearly) zero only with zerobn.
    ''' </summary>
    Public Overloads Sub DataInsert(nebn As Boolean, zerobn As Boolean, floorbn As Boolean, iscombine As Boolean,
                                    isSwl As Boolean, isZdy As Boolean, isAuto As Boolean, isUnion As Boolean)
        col.Clear()
        If fjidnameCol Is Nothing Then Return
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select b.pfid,a.qd_no,a.qd_name,a.qd_dw,a.property,b.floorfrom,b.floorto,b.name,b.position,b.result," &
                                       "b.formula,b.cptclass,b.fid,a.pid from pub_cpt_item_detail a,ins_compute_result b where b.pid=a.id and b.pfid<>0 and " &
                                       "(b.cptclass='楼地面' or b.cptclass='踢脚线' or b.cptclass='内墙面' or b.cptclass='天棚') order by b.pfid,b.orderid",
                                       ds, "查询装饰计算结果出错") OrElse ds Is Nothing Then Return
        For Each r As DataRow In ds.Tables(0).Rows
            Dim room = CStr(r("pfid"))
            If Not fjidnameCol.Contains(room) Then Continue For
            Dim d As New DataResluts With {
                .pfid = CInt(r("pfid")), .qd_no = Text(r("qd_no")), .qd_na = Text(r("qd_name")), .dw = Text(r("qd_dw")),
                .pro = Text(r("property")), .floorfrom = Text(r("floorfrom")), .floorto = Text(r("floorto")),
                .Gj_name = Text(r("cptclass")) & ":" & Text(r("name")), .position = Text(r("position")), .result = CDbl(r("result")),
                .formula = Text(r("formula")), .cptclass = Text(r("cptclass")), .fid = CInt(r("fid")), .Gj_id = CInt(r("pid"))}
            If d.result < 0 AndAlso Not nebn Then Continue For
            If Math.Abs(d.result) < 0.0005 AndAlso Not zerobn Then Continue For
            Dim name = CStr(fjidnameCol(room))
            If Not col.Contains(name) Then col.Add(New ArrayList, name)
            CType(col(name), ArrayList).Add(d)
        Next
    End Sub

    ''' <summary>Shows the given rooms (by name) with their decorations, items and floors.</summary>
    Public Sub TreeAdd(className() As String, isSwl As Boolean, isZdy As Boolean)
        treelist.BeginUpdate()
        Try
            treelist.Nodes.Clear()
            EnsureColumns("序号", "名称", "项目名称", "单位", "工程量")
            If className Is Nothing Then Return
            Dim roomNo = 0
            For Each name In className
                If name Is Nothing OrElse Not col.Contains(name) Then Continue For
                roomNo += 1
                Dim room = treelist.AppendNode(New Object() {roomNo.ToString(), name, "", "", ""}, CType(Nothing, TreeListNode))
                Dim decorationNo = 0
                For Each decoration In CType(col(name), ArrayList).Cast(Of DataResluts)().GroupBy(Function(d) d.Gj_name).Select(Function(g) g.ToList())
                    decorationNo += 1
                    Dim dNode = treelist.AppendNode(New Object() {roomNo & "." & decorationNo, decoration(0).Gj_name, "", "", ""}, room)
                    For Each item In GroupItems(decoration)
                        Dim iNode = treelist.AppendNode(New Object() {"", item(0).qd_no, item(0).qd_na, item(0).dw,
                                                                      PubJssClass.CTDbl(item.Sum(AddressOf Quantity))}, dNode)
                        For Each floor In item.GroupBy(Function(d) d.floorfrom & "|" & d.floorto).Select(Function(g) g.ToList())
                            treelist.AppendNode(New Object() {"", GetFloorStr(floor(0).floorfrom, floor(0).floorto), FloorNote(floor), "",
                                                              PubJssClass.CTDbl(floor.Sum(AddressOf Quantity))}, iNode)
                        Next
                    Next
                Next
            Next
        Finally
            treelist.EndUpdate()
        End Try
    End Sub

    Private Shared Function Text(value As Object) As String
        Return If(IsDBNull(value), "", CStr(value))
    End Function
End Class
