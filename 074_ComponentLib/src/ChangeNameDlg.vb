' Shows a dialog for picking a component from a three-level tree: a class node at level 0, type
' nodes at level 1 and item nodes at level 2. Every level-2 item whose id is known has that id
' stored in TreeNode.Name. The caller sets `type` and `paperid` before the form loads. One radio
' button picks "all" mode, whose loaders list `pub_cpt_item` rows; the other picks "floor" mode,
' whose loaders list `ins_cpt_item` rows joined to `pub_cpt_item` and filtered by a paper id.
' After the tree is built, it is searched for the level-2 node whose numeric Name equals a target
' id, and that node is preselected. A double-click on an item, or the OK button, closes the dialog
' with DialogResult.OK.
Imports Func.DBOperationClass

Public Class ChangeNameDlg
    ''' <summary>
    ''' Key that drives the whole load, and it must be set before the form is shown. A negative
    ''' value routes to the decoration loaders, where its absolute value is used. Zero or a positive
    ''' value is looked up through GetClassName to pick a loader. In floor mode it is also the id
    ''' the tree is searched for.
    ''' </summary>
    Public type As Integer
    ''' <summary>
    ''' Paper id used as the `a.pid` filter by the floor-mode loaders LoadDeco, LoadGirder and
    ''' LoadCom. It stays 0 unless the caller sets it. LoadSingleCom and LoadIntOutDeco ignore it
    ''' and use a local value from GetPaperId instead.
    ''' </summary>
    Public paperid As Integer = 0
    Public NewType As Integer = 0
    ''' <summary>
    ''' Closes the dialog with OK. The double-click handler also calls this, with Nothing for both
    ''' arguments, once a real item is chosen.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Picks the mode from RadioBtnAll at load time. BtncptEdit_Click calls this again to rebuild
    ''' the tree after an edit.
    ''' </summary>
    Private Sub ChangeNameDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.RadioBtnAll.Checked Then
            LoadReNameComAll(Me.type)
        Else
            LoadReNameCom(Me.type)
        End If
    End Sub
    Private Sub NewCPT(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer)
        Dim CptRecVal As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, CptRecVal)
    End Sub
    ''' <summary>
    ''' All-mode loader. It clears the tree, fills it through the loader that matches `type`,
    ''' expands every node, and then preselects one item. The search walks exactly three levels
    ''' (class, type, item) and stops at the first level-2 node whose numeric Name equals the
    ''' target. Placeholder nodes have an empty Name, fail IsNumeric, and are skipped.
    ''' </summary>
    Private Sub LoadReNameComAll(ByVal type As Integer)
        Me.TreeViewChangeName.Nodes.Clear()
        ' A negative type builds the decoration tree, and the target id is Abs(type). For example,
        ' type = -15 loads through LoadDecoAll(-15) and selects the item node whose Name is "15".
        If type < 0 Then
            LoadDecoAll(type)
            Me.TreeViewChangeName.ExpandAll()
            Dim nodec As System.Windows.Forms.TreeNode = Nothing
            Dim nodeb As System.Windows.Forms.TreeNode = Nothing
            Dim nodea As System.Windows.Forms.TreeNode = Nothing
            For Each nodec In Me.TreeViewChangeName.Nodes
                For Each nodeb In nodec.Nodes
                    For Each nodea In nodeb.Nodes
                        ' Guards CInt. Placeholder nodes and other non-numeric names would throw
                        ' an exception on conversion, so they are skipped.
                        If Microsoft.VisualBasic.IsNumeric(nodea.Name) = False Then
                            Continue For
                        End If
                        Dim LoadType As Integer = System.Math.Abs(type)
                        If CInt(nodea.Name) = LoadType Then
                            Me.TreeViewChangeName.SelectedNode = nodea
                            Me.TreeViewChangeName.Select()
                            Exit Sub
                        End If
                    Next
                Next
            Next
        Else
            '载入原有历史类别构件
            Dim className As String = GetClassName(type)
            ' Routes by the class name that GetClassName returns for `type`. The two wall-face
            ' names get the two-branch decoration tree. The three girder names get a single-branch
            ' girder tree. The names in the next list get a tree limited to that one class. Every
            ' other name falls to the generic loader.
            Select Case className
                Case "内墙面", "外墙面"
                    LoadIntOutDecoAll(type)
                Case "圈梁", "反梁", "过梁"
                    LoadGirderAll(type)
                Case "条形基础(桩承台)", "独立基础(桩承台)", "满堂基础(桩承台)", "基础梁", "屋面", "独立柱面", "天棚", "楼地面", "房间"
                    LoadSingleComAll(type)
                Case Else
                    LoadComAll(type)
            End Select
            ' Expands the tree before selecting, so the selected node is visible when the tree
            ' gets focus.
            Me.TreeViewChangeName.ExpandAll()
            Dim nodeclass As System.Windows.Forms.TreeNode = Nothing
            Dim nodetype As System.Windows.Forms.TreeNode = Nothing
            Dim nodecpt As System.Windows.Forms.TreeNode = Nothing
            For Each nodeclass In Me.TreeViewChangeName.Nodes
                For Each nodetype In nodeclass.Nodes
                    For Each nodecpt In nodetype.Nodes
                        If Microsoft.VisualBasic.IsNumeric(nodecpt.Name) = False Then
                            Continue For
                        End If
                        ' In all mode the tree holds `pub_cpt_item` ids, so the target here is
                        ' GetPubId(type) rather than `type` itself.
                        Dim LoadType As Integer = GetPubId(type)
                        If CInt(nodecpt.Name) = LoadType Then
                            Me.TreeViewChangeName.SelectedNode = nodecpt
                            Me.TreeViewChangeName.Select()
                            Exit Sub
                        End If
                    Next
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Floor-mode counterpart of LoadReNameComAll. It uses the same routing but calls the loaders
    ''' that list `ins_cpt_item` rows. Expansion and selection run after either branch, and the
    ''' target is `type` unchanged, because these trees are named by `ins_cpt_item` ids.
    ''' </summary>
    Private Sub LoadReNameCom(ByVal type As Integer)
        Me.TreeViewChangeName.Nodes.Clear()
        ' Negative types go to LoadDeco, which passes Abs(type) to its lookups. The search below
        ' still compares node names against the raw, negative `type`.
        If type < 0 Then
            LoadDeco(type)
        Else
            '载入原有历史类别构件
            Dim className As String = GetClassName(type)
            Select Case className
                Case "内墙面", "外墙面"
                    LoadIntOutDeco(type)
                Case "圈梁", "反梁", "过梁"
                    LoadGirder(type)
                Case "条形基础(桩承台)", "独立基础(桩承台)", "满堂基础(桩承台)", "基础梁", "屋面", "独立柱面", "天棚", "楼地面", "房间"
                    LoadSingleCom(type)
                Case Else
                    LoadCom(type)
            End Select
        End If
        Me.TreeViewChangeName.ExpandAll()
        Dim nodeclass As System.Windows.Forms.TreeNode = Nothing
        Dim nodetype As System.Windows.Forms.TreeNode = Nothing
        Dim nodecpt As System.Windows.Forms.TreeNode = Nothing
        For Each nodeclass In Me.TreeViewChangeName.Nodes
            For Each nodetype In nodeclass.Nodes
                For Each nodecpt In nodetype.Nodes
                    If Microsoft.VisualBasic.IsNumeric(nodecpt.Name) = False Then
                        Continue For
                    End If
                    ' First match wins. For example, with type = 0 after LoadCom has added its
                    ' extra node, the search stops at the "Q0" node named "0", unless an earlier
                    ' item node also carries id 0.
                    If CInt(nodecpt.Name) = type Then
                        Me.TreeViewChangeName.SelectedNode = nodecpt
                        Me.TreeViewChangeName.Select()
                        Exit Sub
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds one "装饰" class node from Abs(type). Under it go one or two type nodes: both wall-face
    ''' names when the item's class name is one of them, otherwise just that class name. Each type
    ''' node lists every `pub_cpt_item` row under it, in `orderid` order. A type name with no
    ''' `pub_cpt_class` row is skipped, not shown as empty.
    ''' </summary>
    Private Sub LoadDecoAll(ByVal type As Integer)
        ' The class node's Name comes from GetClassTypepubId, not from a query here. Only the
        ' level-2 names matter for selection, so this value only labels the node.
        Dim classtypeId As Integer = GetClassTypepubId(System.Math.Abs(type)) '获取类型id
        Dim node As New System.Windows.Forms.TreeNode
        node.Text = "装饰" '获取名称
        node.Name = classtypeId '获取id值
        Me.TreeViewChangeName.Nodes.Add(node) '添加节点
        Dim newclassname As String
        newclassname = GetClassNameByPubid(System.Math.Abs(type))
        Dim cptClassID As Integer = GetCptClassID(System.Math.Abs(type))
        Dim typenames() As String = Nothing
        If newclassname = "内墙面" Or newclassname = "外墙面" Then
            ReDim typenames(1)
            typenames(0) = "内墙面"
            typenames(1) = "外墙面"
        Else
            ReDim typenames(0)
            typenames(0) = newclassname
        End If
        Dim i As Integer = 0
        For i = 0 To typenames.Length - 1
            '查找type类型id
            Dim ds As System.Data.DataSet
            ds = Nothing
            Dim Classsql As String
            ' Looks up the class row by typename alone, with no parent filter. If several rows
            ' share the name, only the first returned row is used.
            Classsql = "select id from pub_cpt_class where typename=? "
            ' `g_db` holds a single shared parameter list. It is cleared before each query so that
            ' only this query's values are bound, in the same order as the `?` placeholders.
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(typenames(i))
            ' A failed query leaves the method at once, so the tree keeps whatever nodes were
            ' already added.
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Continue For
            Dim dc As System.Data.DataRow
            dc = ds.Tables(0).Rows(0)
            Dim tn As New System.Windows.Forms.TreeNode
            tn.Name = dc("id")
            tn.Text = typenames(i)
            node.Nodes.Add(tn)
            Dim ds1 As System.Data.DataSet
            ds1 = Nothing
            Classsql = "select id,descript ,name from pub_cpt_item  where pid=? order by orderid asc"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dc("id"))
            If g_db.QueryInterfacePara(Classsql, ds1, "加载墙构件出错！") = False Then Exit Sub
            ' A type with no items still gets one child with empty text. This keeps the type node
            ' visible as a branch, and the double-click handler ignores that child.
            If ds1.Tables(0).Rows.Count = 0 Then
                tn.Nodes.Add("")
            Else
                Dim dc1 As System.Data.DataRow
                For Each dc1 In ds1.Tables(0).Rows
                    Dim tn1 As New System.Windows.Forms.TreeNode
                    tn1.Name = dc1("id")
                    ' Item labels read "name(descript)". For example, name "Q1" with descript
                    ' "240" shows as "Q1(240)".
                    tn1.Text = CStr(dc1("name")) & "(" & CStr(dc1("descript")) & ")"
                    tn.Nodes.Add(tn1)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Floor-mode version of LoadDecoAll with the same node layout. Its items are `ins_cpt_item`
    ''' rows whose `pub_id` points at a `pub_cpt_item` under the type and whose `pid` equals the
    ''' `paperid` field. Node names are the `ins_cpt_item` ids, and the order follows `a.orderid`.
    ''' </summary>
    Private Sub LoadDeco(ByVal type As Integer)
        Dim classtypeId As Integer = GetClassTypepubId(System.Math.Abs(type)) '获取类型id
        Dim node As New System.Windows.Forms.TreeNode
        node.Text = "装饰" '获取名称
        node.Name = classtypeId '获取id值
        Me.TreeViewChangeName.Nodes.Add(node) '添加节点
        Dim newclassname As String
        newclassname = GetClassNameByPubid(System.Math.Abs(type))
        Dim cptClassID As Integer = GetCptClassID(System.Math.Abs(type))
        Dim typenames() As String = Nothing
        If newclassname = "内墙面" Or newclassname = "外墙面" Then
            ReDim typenames(1)
            typenames(0) = "内墙面"
            typenames(1) = "外墙面"
        Else
            ReDim typenames(0)
            typenames(0) = newclassname
        End If
        Dim i As Integer = 0
        For i = 0 To typenames.Length - 1
            '查找type类型id
            Dim ds As System.Data.DataSet
            ds = Nothing
            Dim Classsql As String
            Classsql = "select id from pub_cpt_class where typename=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(typenames(i))
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Continue For
            Dim dc As System.Data.DataRow
            dc = ds.Tables(0).Rows(0)
            Dim tn As New System.Windows.Forms.TreeNode
            tn.Name = dc("id")
            tn.Text = typenames(i)
            node.Nodes.Add(tn)
            Dim ds1 As System.Data.DataSet
            ds1 = Nothing
            ' The two `?` placeholders are bound in order: `b.pid` takes the class id and `a.pid`
            ' takes `paperid`.
            Classsql = "select a.id ,b.descript ,b.name from ins_cpt_item a ,pub_cpt_item b where b.pid=? and b.id=a.pub_id and a.pid =? order by a.orderid asc"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dc("id"))
            g_db.SqlParameters.Add(paperid)
            If g_db.QueryInterfacePara(Classsql, ds1, "加载墙构件出错！") = False Then Exit Sub
            If ds1.Tables(0).Rows.Count = 0 Then
                tn.Nodes.Add("")
            Else
                Dim dc1 As System.Data.DataRow
                For Each dc1 In ds1.Tables(0).Rows
                    Dim tn1 As New System.Windows.Forms.TreeNode
                    tn1.Name = dc1("id")
                    tn1.Text = CStr(dc1("name")) & "(" & CStr(dc1("descript")) & ")"
                    tn.Nodes.Add(tn1)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Lists a single class in all mode. The class node comes from GetClassType and GetClassTypeId.
    ''' Each type name is found under that class id, and its `pub_cpt_item` rows are listed beneath
    ''' it.
    ''' </summary>
    Private Sub LoadSingleComAll(ByVal type As Integer)
        Dim Classname As String = GetClassType(type)
        Dim newclassid As Integer
        Dim paperid As Integer = GetPaperId(type) '获取图纸id号
        ' When GetPaperId returns 0, nothing is added, so the tree stays empty and no item can be
        ' selected.
        If paperid = 0 Then Exit Sub
        newclassid = GetClassTypeId(type)
        Dim node As New System.Windows.Forms.TreeNode
        node.Text = Classname '获取名称
        node.Name = newclassid '获取id值
        Me.TreeViewChangeName.Nodes.Add(node) '添加节点
        Dim newclassname As String
        newclassname = GetClassName(type)
        Dim typenames() As String = Nothing
        ' When the class name is one of the three beam names, all three are listed as sibling type
        ' nodes. Any other name gives a single type node.
        If newclassname = "框架梁" Or newclassname = "次梁" Or newclassname = "独立梁" Then
            ReDim typenames(2)
            typenames(0) = "框架梁"
            typenames(1) = "次梁"
            typenames(2) = "独立梁"
        Else
            ReDim typenames(0)
            typenames(0) = newclassname
        End If
        Dim i As Integer = 0
        For i = 0 To typenames.Length - 1
            '查找type类型id
            Dim ds As System.Data.DataSet
            ds = Nothing
            Dim Classsql As String
            ' Unlike the decoration lookup, this one is restricted to the parent class id, so the
            ' same typename under another class is not picked up.
            Classsql = "select id from pub_cpt_class where pid=? and typename=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newclassid)
            g_db.SqlParameters.Add(typenames(i))
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Continue For
            Dim dc As System.Data.DataRow
            dc = ds.Tables(0).Rows(0)
            Dim tn As New System.Windows.Forms.TreeNode
            ' Reads column 0, which is `id`, by position. It is the only column selected.
            tn.Name = dc(0)
            tn.Text = typenames(i)
            node.Nodes.Add(tn)
            Dim ds1 As System.Data.DataSet
            ds1 = Nothing
            Classsql = "select id ,descript ,name from pub_cpt_item  where pid=? order by orderid asc"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dc(0))
            If g_db.QueryInterfacePara(Classsql, ds1, "加载墙构件出错！") = False Then Exit Sub
            If ds1.Tables(0).Rows.Count = 0 Then
                tn.Nodes.Add("")
                Exit Sub
            Else
                Dim dc1 As System.Data.DataRow
                For Each dc1 In ds1.Tables(0).Rows
                    Dim tn1 As New System.Windows.Forms.TreeNode
                    tn1.Name = dc1("id")
                    tn1.Text = CStr(dc1("name")) & "(" & CStr(dc1("descript")) & ")"
                    tn.Nodes.Add(tn1)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Floor-mode version of LoadSingleComAll. Its items are `ins_cpt_item` rows filtered by the
    ''' local paper id from GetPaperId(type), and they are ordered by the library `orderid`
    ''' (`b.orderid`).
    ''' </summary>
    Private Sub LoadSingleCom(ByVal type As Integer)
        Dim Classname As String = GetClassType(type)
        Dim newclassid As Integer
        ' This local shadows the `paperid` field. The query below binds this value, not the field.
        Dim paperid As Integer = GetPaperId(type) '获取图纸id号
        If paperid = 0 Then Exit Sub
        newclassid = GetClassTypeId(type)
        Dim node As New System.Windows.Forms.TreeNode
        node.Text = Classname '获取名称
        node.Name = newclassid '获取id值
        Me.TreeViewChangeName.Nodes.Add(node) '添加节点
        Dim newclassname As String
        newclassname = GetClassName(type)
        Dim typenames() As String = Nothing
        If newclassname = "框架梁" Or newclassname = "次梁" Or newclassname = "独立梁" Then
            ReDim typenames(2)
            typenames(0) = "框架梁"
            typenames(1) = "次梁"
            typenames(2) = "独立梁"
        Else
            ReDim typenames(0)
            typenames(0) = newclassname
        End If
        Dim i As Integer = 0
        For i = 0 To typenames.Length - 1
            '查找type类型id
            Dim ds As System.Data.DataSet
            ds = Nothing
            Dim Classsql As String
            Classsql = "select id from pub_cpt_class where pid=? and typename=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newclassid)
            g_db.SqlParameters.Add(typenames(i))
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Continue For
            Dim dc As System.Data.DataRow
            dc = ds.Tables(0).Rows(0)
            Dim tn As New System.Windows.Forms.TreeNode
            tn.Name = dc(0)
            tn.Text = typenames(i)
            node.Nodes.Add(tn)
            Dim ds1 As System.Data.DataSet
            ds1 = Nothing
            ' Node names come from `a.id`, the instance id. That id is what LoadReNameCom compares
            ' against `type`.
            Classsql = "select a.id ,b.descript ,b.name from ins_cpt_item a ,pub_cpt_item b where b.pid=? and b.id=a.pub_id and a.pid =? order by b.orderid "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dc(0))
            g_db.SqlParameters.Add(paperid)
            If g_db.QueryInterfacePara(Classsql, ds1, "加载墙构件出错！") = False Then Exit Sub
            If ds1.Tables(0).Rows.Count = 0 Then
                tn.Nodes.Add("")
                Exit Sub
            Else
                Dim dc1 As System.Data.DataRow
                For Each dc1 In ds1.Tables(0).Rows
                    Dim tn1 As New System.Windows.Forms.TreeNode
                    tn1.Name = dc1("id")
                    tn1.Text = CStr(dc1("name")) & "(" & CStr(dc1("descript")) & ")"
                    tn.Nodes.Add(tn1)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds a girder tree in all mode. The class node holds a single type node that is named and
    ''' labelled by the class name itself, so its Name is text, not an id. The items come from
    ''' `pub_cpt_item` under the class id that GetCptClassID returns for the item's pub id.
    ''' </summary>
    Private Sub LoadGirderAll(ByVal type As Integer)
        Dim Classname As String = GetClassType(type)
        Dim newclassid As Integer
        newclassid = GetClassTypeId(type)
        Dim node As New System.Windows.Forms.TreeNode
        node.Text = Classname '获取名称
        node.Name = newclassid '获取id值
        Me.TreeViewChangeName.Nodes.Add(node) '添加节点
        '查找对应梁的小构件
        Dim dc As System.Data.DataRow
        Dim ds2 As System.Data.DataSet
        ds2 = Nothing
        Dim node1 As New System.Windows.Forms.TreeNode
        ' The level-1 Name here is non-numeric. That is harmless, because selection only converts
        ' level-2 names.
        node1.Text = GetClassName(type) '获取名称
        node1.Name = GetClassName(type) '获取id值
        ' The item filter is GetCptClassID(GetPubId(type)), not a `pub_cpt_class` lookup by
        ' typename as in the other loaders.
        Dim cls As Integer = GetCptClassID(GetPubId(type))
        node.Nodes.Add(node1) '添加节点
        Dim gjsql1 As String = "select id ,descript ,name from pub_cpt_item  where pid=? order by orderid asc"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cls)
        If g_db.QueryInterfacePara(gjsql1, ds2, "通过小构件类型找实例构件的Type出错") = False Then Exit Sub
        ' When there are no items, a placeholder goes under the class node at level 1, where
        ' selection and double-click never look, and loading stops.
        If ds2.Tables(0).Rows.Count = 0 Then
            node.Nodes.Add("")
            Exit Sub
        End If
        For Each dc In ds2.Tables(0).Rows
            Dim node3 As New System.Windows.Forms.TreeNode
            node3.Name = dc(0)
            node3.Text = CStr(dc("name")) & "(" & CStr(dc("descript")) & ")"
            node1.Nodes.Add(node3)
        Next
    End Sub
    ''' <summary>
    ''' Floor-mode girder tree. The layout matches LoadGirderAll, but it lists `ins_cpt_item` rows
    ''' for the `paperid` field, and the item names are instance ids.
    ''' </summary>
    Private Sub LoadGirder(ByVal type As Integer)
        Dim Classname As String = GetClassType(type)
        Dim newclassid As Integer
        newclassid = GetClassTypeId(type)
        Dim node As New System.Windows.Forms.TreeNode
        node.Text = Classname '获取名称
        node.Name = newclassid '获取id值
        Me.TreeViewChangeName.Nodes.Add(node) '添加节点
        '查找对应梁的小构件
        Dim dc As System.Data.DataRow
        Dim ds2 As System.Data.DataSet
        ds2 = Nothing
        Dim node1 As New System.Windows.Forms.TreeNode
        node1.Text = GetClassName(type) '获取名称
        node1.Name = GetClassName(type) '获取id值
        Dim cls As Integer = GetCptClassID(GetPubId(type))
        node.Nodes.Add(node1) '添加节点
        ' Positional binding: the first value is the class id from GetCptClassID and the second is
        ' `paperid`, matching `b.pid` then `a.pid`.
        Dim gjsql1 As String = "select a.id,b.descript ,b.name from ins_cpt_item a ,pub_cpt_item b where b.pid=? and b.id=a.pub_id and a.pid =? order by b.orderid "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cls)
        g_db.SqlParameters.Add(paperid)
        If g_db.QueryInterfacePara(gjsql1, ds2, "通过小构件类型找实例构件的Type出错") = False Then Exit Sub
        If ds2.Tables(0).Rows.Count = 0 Then
            node.Nodes.Add("")
            Exit Sub
        End If
        For Each dc In ds2.Tables(0).Rows
            Dim node3 As New System.Windows.Forms.TreeNode
            node3.Name = dc(0)
            node3.Text = CStr(dc("name")) & "(" & CStr(dc("descript")) & ")"
            node1.Nodes.Add(node3)
        Next
    End Sub
    ''' <summary>
    ''' Generic all-mode loader. Under one class node it lists every `pub_cpt_class` child as a type
    ''' node and every `pub_cpt_item` under each type as an item. For type 0 the class is fixed at
    ''' id 2, labelled "墙,栏板(杆)", and items are labelled by GetNameByType. Otherwise the class comes
    ''' from GetClassType and GetClassTypeId, and labels use "name(descript)".
    ''' </summary>
    Private Sub LoadComAll(ByVal type As Integer)
        Dim dc As System.Data.DataRow
        Dim ds As System.Data.DataSet = Nothing
        Dim newclassid As Integer
        Dim Classsql As String = ""
        Dim classnode As New System.Windows.Forms.TreeNode
        ' Type 0 has no class lookup. It uses class id 2 directly, which also sets up the extra
        ' "0墙" branch added at the end.
        If type = 0 Then
            newclassid = 2
            '查找type类型id
            Classsql = "select typename ,id from pub_cpt_class where pid=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newclassid)
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            ' With no child classes under class 2, the method exits before adding even the class
            ' node, so the tree stays empty.
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            classnode.Text = "墙,栏板(杆)" '获取名称
            classnode.Name = 2 '获取id值
            Me.TreeViewChangeName.Nodes.Add(classnode) '添加节点
            For Each dc In ds.Tables(0).Rows
                Dim node As New System.Windows.Forms.TreeNode
                ' The query selects `typename, id`, so column 1 is the id and column 0 is the
                ' label.
                node.Name = dc(1)
                node.Text = dc(0)
                classnode.Nodes.Add(node)
                Dim ds1 As System.Data.DataSet
                ds1 = Nothing
                Dim classcsql1 As String
                classcsql1 = "select id ,descript ,name from pub_cpt_item  where pid=? order by orderid asc"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(dc(1))
                If g_db.QueryInterfacePara(classcsql1, ds1, "加载墙构件出错！") = False Then Exit Sub
                If ds1.Tables(0).Rows.Count = 0 Then
                    node.Nodes.Add("")
                Else
                    Dim dc1 As System.Data.DataRow
                    For Each dc1 In ds1.Tables(0).Rows
                        Dim node1 As New System.Windows.Forms.TreeNode
                        node1.Name = dc1(0)
                        ' In this branch the label comes from GetNameByType on the item id, not
                        ' from the `name` and `descript` columns that were also fetched.
                        node1.Text = GetNameByType(dc1(0))
                        node.Nodes.Add(node1)
                    Next
                End If
            Next
        Else
            ' A non-zero type still reaches the class-2 extras below if GetClassTypeId returns 2.
            Dim classtype As String = GetClassType(type)
            newclassid = GetClassTypeId(type)
            classnode.Text = classtype '获取名称
            classnode.Name = newclassid '获取id值
            Me.TreeViewChangeName.Nodes.Add(classnode) '添加节点
            '查找墙类型id
            Classsql = "select typename ,id from pub_cpt_class where pid=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newclassid)
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For Each dc In ds.Tables(0).Rows
                Dim node As New System.Windows.Forms.TreeNode
                node.Name = dc("id")
                node.Text = dc("typename")
                classnode.Nodes.Add(node)
                Dim dc1 As System.Data.DataRow
                Dim ds1 As System.Data.DataSet
                ds1 = Nothing
                Classsql = "select id ,descript ,name from pub_cpt_item  where pid=? order by orderid asc"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(dc("id"))
                If g_db.QueryInterfacePara(Classsql, ds1, "加载墙构件出错！") = False Then Exit Sub
                If ds1.Tables(0).Rows.Count = 0 Then
                    node.Nodes.Add("")
                Else
                    For Each dc1 In ds1.Tables(0).Rows
                        Dim node1 As New System.Windows.Forms.TreeNode
                        node1.Name = dc1("id")
                        node1.Text = CStr(dc1("name")) & "(" & CStr(dc1("descript")) & ")"
                        node.Nodes.Add(node1)
                    Next
                End If
            Next
        End If
        ' Whenever the class is 2, an extra "0墙" type node is added with a single item "Q0" named
        ' "0". Its id of 0 lets the selection loop match a target of 0.
        If newclassid = 2 Then
            Dim classnode1 As New System.Windows.Forms.TreeNode
            classnode1.Text = "0墙" '获取名称
            classnode1.Name = "0" '获取id值
            classnode.Nodes.Add(classnode1) '添加节点
            Dim classnode2 As New System.Windows.Forms.TreeNode
            classnode2.Text = "Q0" '获取名称
            classnode2.Name = "0" '获取id值
            classnode1.Nodes.Add(classnode2) '添加节点
        End If
    End Sub
    ''' <summary>
    ''' Floor-mode version of LoadComAll. It has the same layout and the same class-2 extras, but
    ''' its items are `ins_cpt_item` rows for the `paperid` field, named by instance id and ordered
    ''' by `b.orderid`.
    ''' </summary>
    Private Sub LoadCom(ByVal type As Integer)
        Dim dc As System.Data.DataRow
        Dim ds As System.Data.DataSet = Nothing
        Dim newclassid As Integer
        Dim Classsql As String = ""
        Dim classnode As New System.Windows.Forms.TreeNode
        If type = 0 Then
            newclassid = 2
            '查找type类型id
            Classsql = "select typename ,id from pub_cpt_class where pid=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newclassid)
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            classnode.Text = "墙,栏板(杆)" '获取名称
            classnode.Name = 2 '获取id值
            Me.TreeViewChangeName.Nodes.Add(classnode) '添加节点
            For Each dc In ds.Tables(0).Rows
                Dim node As New System.Windows.Forms.TreeNode
                node.Name = dc(1)
                node.Text = dc(0)
                classnode.Nodes.Add(node)
                Dim ds1 As System.Data.DataSet
                ds1 = Nothing
                Dim classcsql1 As String
                ' Only `a.id` is selected here, because the label comes from GetNameByType on that
                ' id.
                classcsql1 = "select a.id from ins_cpt_item a ,pub_cpt_item b where b.pid=? and b.id=a.pub_id and a.pid =? order by b.orderid"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(dc(1))
                ' The second placeholder is `a.pid`, bound to the `paperid` field. While the
                ' caller leaves it at 0, this matches only rows whose `pid` is 0.
                g_db.SqlParameters.Add(paperid)
                If g_db.QueryInterfacePara(classcsql1, ds1, "加载墙构件出错！") = False Then Exit Sub
                If ds1.Tables(0).Rows.Count = 0 Then
                    node.Nodes.Add("")
                Else
                    Dim dc1 As System.Data.DataRow
                    For Each dc1 In ds1.Tables(0).Rows
                        Dim node1 As New System.Windows.Forms.TreeNode
                        node1.Name = dc1(0)
                        node1.Text = GetNameByType(dc1(0))
                        node.Nodes.Add(node1)
                    Next
                End If
            Next
        Else
            Dim classtype As String = GetClassType(type)
            newclassid = GetClassTypeId(type)
            classnode.Text = classtype '获取名称
            classnode.Name = newclassid '获取id值
            Me.TreeViewChangeName.Nodes.Add(classnode) '添加节点
            '查找墙类型id
            Classsql = "select typename ,id from pub_cpt_class where pid=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newclassid)
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For Each dc In ds.Tables(0).Rows
                Dim node As New System.Windows.Forms.TreeNode
                node.Name = dc("id")
                node.Text = dc("typename")
                classnode.Nodes.Add(node)
                Dim dc1 As System.Data.DataRow
                Dim ds1 As System.Data.DataSet
                ds1 = Nothing
                ' Three columns are selected so that the label can be built as "name(descript)".
                Classsql = "select a.id , b.descript ,b.name from ins_cpt_item a ,pub_cpt_item b where b.pid=? and b.id=a.pub_id and a.pid =? order by b.orderid "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(dc("id"))
                g_db.SqlParameters.Add(paperid)
                If g_db.QueryInterfacePara(Classsql, ds1, "加载墙构件出错！") = False Then Exit Sub
                If ds1.Tables(0).Rows.Count = 0 Then
                    node.Nodes.Add("")
                Else
                    For Each dc1 In ds1.Tables(0).Rows
                        Dim node1 As New System.Windows.Forms.TreeNode
                        node1.Name = dc1("id")
                        node1.Text = CStr(dc1("name")) & "(" & CStr(dc1("descript")) & ")"
                        node.Nodes.Add(node1)
                    Next
                End If
            Next
        End If
        If newclassid = 2 Then
            Dim classnode1 As New System.Windows.Forms.TreeNode
            classnode1.Text = "0墙" '获取名称
            classnode1.Name = "0" '获取id值
            classnode.Nodes.Add(classnode1) '添加节点
            Dim classnode2 As New System.Windows.Forms.TreeNode
            classnode2.Text = "Q0" '获取名称
            classnode2.Name = "0" '获取id值
            classnode1.Nodes.Add(classnode2) '添加节点
        End If

    End Sub
    ''' <summary>
    ''' All-mode wall-face decoration tree. It builds a "装饰" class node named by GetClassTypeId and
    ''' always tries both wall-face type names under that class id. A name without a matching class
    ''' row is skipped.
    ''' </summary>
    Private Sub LoadIntOutDecoAll(ByVal type As Integer)
        Dim paperid As Integer = GetPaperId(type) '获取图纸id号
        If paperid = 0 Then Exit Sub
        Dim classtypeId As Integer = GetClassTypeId(type) '获取类型id
        Dim node As New System.Windows.Forms.TreeNode
        node.Text = "装饰" '获取名称
        node.Name = classtypeId '获取id值
        Me.TreeViewChangeName.Nodes.Add(node) '添加节点
        ' Both names are fixed here, whichever wall face `type` belongs to, so either face can be
        ' picked.
        Dim typenames(1) As String
        typenames(0) = "内墙面"
        typenames(1) = "外墙面"
        Dim i As Integer = 0
        For i = 0 To typenames.Length - 1
            '查找type类型id
            Dim ds As System.Data.DataSet
            ds = Nothing
            Dim Classsql As String
            ' Restricted to the parent class id, unlike LoadDecoAll, which matches on typename
            ' alone.
            Classsql = "select id from pub_cpt_class where pid=? and typename=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(classtypeId)
            g_db.SqlParameters.Add(typenames(i))
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Continue For
            Dim dc As System.Data.DataRow
            dc = ds.Tables(0).Rows(0)
            Dim tn As New System.Windows.Forms.TreeNode
            tn.Name = dc("id")
            tn.Text = typenames(i)
            node.Nodes.Add(tn)
            Dim ds1 As System.Data.DataSet
            ds1 = Nothing
            Classsql = "select id ,descript ,name from pub_cpt_item where pid=? order by orderid asc"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dc("id"))
            If g_db.QueryInterfacePara(Classsql, ds1, "加载墙构件出错！") = False Then Exit Sub
            If ds1.Tables(0).Rows.Count = 0 Then
                tn.Nodes.Add("")
            Else
                Dim dc1 As System.Data.DataRow
                For Each dc1 In ds1.Tables(0).Rows
                    Dim tn1 As New System.Windows.Forms.TreeNode
                    tn1.Name = dc1("id")
                    tn1.Text = CStr(dc1("name")) & "(" & CStr(dc1("descript")) & ")"
                    tn.Nodes.Add(tn1)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Floor-mode wall-face tree. It uses the local paper id from GetPaperId(type) and lists
    ''' `ins_cpt_item` rows, named by instance id.
    ''' </summary>
    Private Sub LoadIntOutDeco(ByVal type As Integer)
        Dim paperid As Integer = GetPaperId(type) '获取图纸id号
        If paperid = 0 Then Exit Sub
        Dim classtypeId As Integer = GetClassTypeId(type) '获取类型id
        Dim node As New System.Windows.Forms.TreeNode
        node.Text = "装饰" '获取名称
        node.Name = classtypeId '获取id值
        Me.TreeViewChangeName.Nodes.Add(node) '添加节点
        Dim typenames(1) As String
        typenames(0) = "内墙面"
        typenames(1) = "外墙面"
        Dim i As Integer = 0
        For i = 0 To typenames.Length - 1
            '查找type类型id
            Dim ds As System.Data.DataSet
            ds = Nothing
            Dim Classsql As String
            Classsql = "select id from pub_cpt_class where pid=? and typename=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(classtypeId)
            g_db.SqlParameters.Add(typenames(i))
            If g_db.QueryInterfacePara(Classsql, ds, "加载墙构件出错！") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Continue For
            Dim dc As System.Data.DataRow
            dc = ds.Tables(0).Rows(0)
            Dim tn As New System.Windows.Forms.TreeNode
            tn.Name = dc("id")
            tn.Text = typenames(i)
            node.Nodes.Add(tn)
            Dim ds1 As System.Data.DataSet
            ds1 = Nothing
            ' Binds the type id to `b.pid` and the local paper id to `a.pid`, in placeholder
            ' order.
            Classsql = "select a.id ,b.descript ,b.name from ins_cpt_item a ,pub_cpt_item b where b.pid=? and b.id=a.pub_id and a.pid =? order by b.orderid"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dc("id"))
            g_db.SqlParameters.Add(paperid)
            If g_db.QueryInterfacePara(Classsql, ds1, "加载墙构件出错！") = False Then Exit Sub
            If ds1.Tables(0).Rows.Count = 0 Then
                tn.Nodes.Add("")
            Else
                Dim dc1 As System.Data.DataRow
                For Each dc1 In ds1.Tables(0).Rows
                    Dim tn1 As New System.Windows.Forms.TreeNode
                    tn1.Name = dc1("id")
                    tn1.Text = CStr(dc1("name")) & "(" & CStr(dc1("descript")) & ")"
                    tn.Nodes.Add(tn1)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Double-clicking confirms the dialog, but only on a real item. That means a node at level 2
    ''' (class at 0, type at 1) with non-empty text.
    ''' </summary>
    Private Sub TreeViewChangeName_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewChangeName.MouseDoubleClick
        If Me.TreeViewChangeName.SelectedNode Is Nothing Then
            Exit Sub
        End If
        If Me.TreeViewChangeName.SelectedNode.Level = 2 Then
            ' Placeholder children from Nodes.Add("") have empty text. Skipping them keeps an
            ' empty type from closing the dialog with OK.
            If Me.TreeViewChangeName.SelectedNode.Text = "" Then Exit Sub
            Me.OK_Button_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Passes the current `type` to RaiseProPer1, then reruns the load handler so the tree is
    ''' rebuilt in the current mode and the selection is restored.
    ''' </summary>
    Private Sub BtncptEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtncptEdit.Click
        g_ProperParam.RaiseProPer1(Me.type)
        ChangeNameDlg_Load(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both radio buttons when the choice flips. The Checked guard makes
    ''' only the newly checked button reload, so each switch rebuilds the tree once.
    ''' </summary>
    Private Sub RadioBtnAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnAll.CheckedChanged
        If RadioBtnAll.Checked Then
            LoadReNameComAll(type)
        End If
    End Sub

    ''' <summary>
    ''' Switches to floor mode, which rebuilds the tree and searches for `type` itself instead of
    ''' GetPubId(type).
    ''' </summary>
    Private Sub RadioBtnFloor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnFloor.CheckedChanged
        If RadioBtnFloor.Checked Then
            LoadReNameCom(type)
        End If
    End Sub
End Class
