Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' 门窗洞汇总表 of 034 ChaKanForm: the doors, windows and openings of the installation results, by kind. Written from
''' its callers (init, DataInsert, TreeAdd) on the same reading as the standalone program's view of 079 (which draws
''' into a TreeListView): one entry per component and floor range, its area from the first 面积 row and its count from
''' the tail of the first 面积/数量 formula ("…×n"). Level 0: the kinds; level 1: the components (name, description);
''' level 2: their floors (count and area times the number of floors).
''' </summary>
Public Class MCDViewClass
    Inherits ViewClass

    ''' <summary>The entries by kind (门, 窗, 洞): ArrayList of MCDtable in query order.</summary>
    Public col As New Collection

    Public Sub init(tl As TreeList)
        treelist = tl
    End Sub

    Public Overrides Sub DataInsert(nebn As Boolean, zerobn As Boolean, floorbn As Boolean, iscombine As Boolean)
        col.Clear()
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select c.id,c.name,c.descript,a.floorfrom,a.floorto,b.countitem,a.cptclass,a.formula,a.result " &
                                       "from ins_compute_result a,pub_cpt_item_detail b,pub_cpt_item c where (a.cptclass='门' or a.cptclass='窗' " &
                                       "or a.cptclass='洞') and a.pid=b.id and b.pid=c.id order by a.cptclass,c.id,a.floorfrom",
                                       ds, "查询门窗洞出错") OrElse ds Is Nothing Then Return
        Dim current As MCDtable = Nothing
        Dim currentClass As String = Nothing
        Dim hasArea = False, hasNum = False
        For Each r As DataRow In ds.Tables(0).Rows
            Dim id = CInt(r("id")), floorfrom = CInt(r("floorfrom"))
            If currentClass Is Nothing OrElse id <> current.id OrElse floorfrom <> current.floorfrom OrElse CStr(r("cptclass")) <> currentClass Then
                If currentClass IsNot Nothing Then AddEntry(currentClass, current)
                current = New MCDtable With {.id = id, .gj_name = Text(r("name")), .descript = Text(r("descript")),
                                             .floorfrom = floorfrom, .floorto = CInt(r("floorto"))}
                currentClass = CStr(r("cptclass"))
                hasArea = False : hasNum = False
            End If
            Dim countitem = Text(r("countitem"))
            If countitem.Contains("面积") AndAlso Not hasArea Then
                current.result = PubJssClass.CTDbl(CDbl(r("result")))
                hasArea = True
            End If
            If (countitem.Contains("面积") OrElse countitem.Contains("数量")) AndAlso Not hasNum Then
                ' 尺寸标注 "XX×XX" 或 "X×X×X" followed by one character: the count is the number after the last ×
                Dim tail = Trim(Text(r("formula")))
                tail = tail.Substring(tail.LastIndexOf("×") + 1)
                If tail.Length > 0 Then tail = tail.Substring(0, tail.Length - 1)
                If IsNumeric(tail) Then
                    current.num = CInt(tail)
                    hasNum = True
                End If
            End If
        Next
        If currentClass IsNot Nothing Then AddEntry(currentClass, current)
    End Sub

    Private Sub AddEntry(cptclass As String, entry As MCDtable)
        If Not col.Contains(cptclass) Then col.Add(New ArrayList, cptclass)
        CType(col(cptclass), ArrayList).Add(entry)
    End Sub

    ''' <summary>Shows the given kinds (门, 窗, 洞) with their components and floors.</summary>
    Public Sub TreeAdd(className() As String)
        treelist.BeginUpdate()
        Try
            treelist.Nodes.Clear()
            EnsureColumns("序号", "名称", "描述", "数量", "面积")
            If className Is Nothing Then Return
            Dim no = 0
            For Each name In className
                If name Is Nothing OrElse Not col.Contains(name) Then Continue For
                Dim kind = treelist.AppendNode(New Object() {"", name, "", "", ""}, CType(Nothing, TreeListNode))
                For Each component In CType(col(name), ArrayList).Cast(Of MCDtable)().GroupBy(Function(m) m.id).Select(Function(g) g.ToList())
                    no += 1
                    Dim floors = component.Select(Function(m) New With {.Entry = m, .Times = FloorTimes(m)}).ToList()
                    Dim cNode = treelist.AppendNode(New Object() {no.ToString(), component(0).gj_name, component(0).descript,
                                                                  floors.Sum(Function(f) f.Entry.num * f.Times).ToString(),
                                                                  PubJssClass.CTDbl(floors.Sum(Function(f) f.Entry.result * f.Times))}, kind)
                    For Each f In floors
                        treelist.AppendNode(New Object() {"", GetFloorStr(CStr(f.Entry.floorfrom), CStr(f.Entry.floorto)), "",
                                                          (f.Entry.num * f.Times).ToString(), PubJssClass.CTDbl(f.Entry.result * f.Times)}, cNode)
                    Next
                Next
            Next
        Finally
            treelist.EndUpdate()
        End Try
    End Sub

    ''' <summary>The number of floors an entry stands for (a range from the foundation, -100, counts it as one more).</summary>
    Private Shared Function FloorTimes(m As MCDtable) As Integer
        If m.floorfrom = m.floorto Then Return 1
        If m.floorfrom = -100 Then Return Math.Abs(m.floorto - Func.PaperClass.GetMinLay()) + 2
        Return Math.Abs(m.floorto - m.floorfrom) + 1
    End Function

    Private Shared Function Text(value As Object) As String
        Return If(IsDBNull(value), "", CStr(value))
    End Function
End Class
