Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' 工程量计算式（按构件）: the quantities of one component class as a tree, loaded level by level as the window
''' expands it. Written from its callers (034 ChaKanForm's SelectGj/Selectzdy and the BeforeExpand handlers; the class
''' is not in the tree). Level 0: the bill items (清单) and quota items (定额) with their unit and total; level 1: the
''' floors; level 2: the components; level 3: each element's position, quantity and formula, with the component id in
''' column 5 and the element id in column 6 (the window's double-click shows that element).
''' </summary>
Public Class GjView
    Inherits ViewClass

    Private ReadOnly m_sources As New List(Of Collection)
    ''' <summary>The kept rows by component class (cptclass).</summary>
    Public allCol As New Dictionary(Of String, List(Of DataResluts))

    Private Const Placeholder As String = "…"

    ''' <summary>
    ''' The tree list and the twelve result collections (bill, quota, measure bill, measure quota; the same of the
    ''' construction results; the same of the merged results). Any may be Nothing. They are kept by reference.
    ''' </summary>
    Public Sub init(tl As TreeList, qdk As Collection, dek As Collection, csqd As Collection, csde As Collection,
                    sgqdk As Collection, sgdek As Collection, sgcsqd As Collection, sgcsde As Collection,
                    unionqdk As Collection, uniondek As Collection, unioncsqd As Collection, unioncsde As Collection)
        treelist = tl
        m_sources.Clear()
        m_sources.AddRange({qdk, dek, csqd, csde, sgqdk, sgdek, sgcsqd, sgcsde, unionqdk, uniondek, unioncsqd, unioncsde})
    End Sub

    ''' <summary>
    ''' Keeps the rows to show (ViewClass.AddCol) and groups them by component class. iscombine merges the girder rows of
    ''' the bill and quota results; the measure bill results and the construction and merged results keep their negatives
    ''' and are not merged.
    ''' </summary>
    Public Overrides Sub DataInsert(nebn As Boolean, zerobn As Boolean, floorbn As Boolean, iscombine As Boolean)
        list.Clear()
        allCol.Clear()
        For i = 0 To m_sources.Count - 1
            Dim main = (i = 0 OrElse i = 1 OrElse i = 3)
            AddCol(m_sources(i), If(main, nebn, True), zerobn, floorbn, main AndAlso iscombine)
        Next
        For Each data As DataResluts In list
            Dim key = If(data.cptclass, "")
            If Not allCol.ContainsKey(key) Then allCol.Add(key, New List(Of DataResluts))
            allCol(key).Add(data)
        Next
    End Sub

    ''' <summary>
    ''' Shows the items of the given classes (level 0, each with its floors loaded as level 1). tzbn adds the bill
    ''' items' characteristics from tzTableName, isContainRemark their remark.
    ''' </summary>
    Public Sub GetGoujianResult(className() As String, tzbn As Boolean, isbmcp As Boolean, isdwhs As Boolean,
                                isContainRemark As Boolean, tzTableName As String, isSwl As Boolean, isZdy As Boolean)
        treelist.BeginUpdate()
        Try
            treelist.Nodes.Clear()
            EnsureColumns("序号", "项目名称", "单位", "工程量", "计算式", "构件", "图元")
            If className Is Nothing Then Return
            Dim items As New List(Of DataResluts)
            For Each name In className
                If name IsNot Nothing AndAlso allCol.ContainsKey(name) Then items.AddRange(allCol(name))
            Next
            ' items in the bill order: each bill item followed by its quota items
            Dim numbering As New ItemNumbering
            For Each g In GroupItems(items)
                Dim first = g(0)
                Dim number = numbering.Next(first)
                Dim total = g.Sum(AddressOf Quantity)
                Dim node = treelist.AppendNode(New Object() {number, first.qd_no & vbCrLf & GetItemName(first, tzbn, isContainRemark, tzTableName),
                                                             first.dw, PubJssClass.CTDbl(total), "", "", ""}, CType(Nothing, TreeListNode))
                node.Tag = g
                LoadNodeLeve1(node)
            Next
        Finally
            treelist.EndUpdate()
        End Try
    End Sub

    ''' <summary>Loads an item's floors (level 1) under it, each with its rows and a node to expand.</summary>
    Public Sub LoadNodeLeve1(node As TreeListNode)
        LoadChildren(node, Function(d) d.floorfrom & "|" & d.floorto,
                     Function(g) New Object() {"", GetFloorStr(g(0).floorfrom, g(0).floorto), g(0).dw, PubJssClass.CTDbl(g.Sum(AddressOf Quantity)), FloorNote(g), "", ""},
                     True)
    End Sub

    ''' <summary>Loads a floor's components (level 2) under it.</summary>
    Public Sub LoadNodeLeve2(node As TreeListNode)
        LoadChildren(node, Function(d) d.Gj_name & "|" & d.Gj_id,
                     Function(g) New Object() {"", g(0).Gj_name, g(0).dw, PubJssClass.CTDbl(g.Sum(AddressOf Quantity)), "", CStr(g(0).Gj_id), ""},
                     True)
    End Sub

    ''' <summary>Loads a component's elements (level 3) under it: position, quantity, formula, component and element id.</summary>
    Public Sub LoadNodeLeve3(node As TreeListNode)
        LoadChildren(node, Function(d) d.fid & "|" & d.position & "|" & d.formula,
                     Function(g) New Object() {"", g(0).position, g(0).dw, PubJssClass.CTDbl(g.Sum(Function(d) d.result)), g(0).formula, CStr(g(0).Gj_id), CStr(g(0).fid)},
                     False)
    End Sub

    ''' <summary>
    ''' Puts the groups of the node's rows under it once (a node not yet loaded holds only a placeholder, so that the
    ''' tree shows it can be expanded).
    ''' </summary>
    Private Sub LoadChildren(node As TreeListNode, key As Func(Of DataResluts, String),
                             cells As Func(Of List(Of DataResluts), Object()), expandable As Boolean)
        If node Is Nothing Then Return
        Dim rows = TryCast(node.Tag, List(Of DataResluts))
        If rows Is Nothing Then Return
        If node.Nodes.Count > 0 AndAlso node.Nodes(0).Tag IsNot Nothing Then Return
        node.Nodes.Clear()
        For Each g In rows.GroupBy(key).Select(Function(x) x.ToList())
            Dim child = treelist.AppendNode(cells(g), node)
            child.Tag = g
            If expandable Then treelist.AppendNode(New Object() {"", Placeholder, "", "", "", "", ""}, child)
        Next
    End Sub
End Class
