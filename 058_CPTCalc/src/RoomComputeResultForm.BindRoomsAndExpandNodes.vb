' Fills and drives the tree views of the room calculation result form: a class tree grouped by
' type from the CPTListData table, a room-name tree whose Tag keeps an id-to-name lookup, and
' formula trees that FjZsView, GjView or GjdeView fill when a component node is clicked. A click
' whitens every highlight, collects the class names under the node and passes them to a view
' object. That view's DataInsert runs only while its first-time flag is set, so data loads once
' and later clicks only filter. The formula trees are DevExpress TreeLists, and the selected tab
' index decides which one the expand and collapse buttons act on. The closing handler empties the
' result collections and drops three dictionary tables.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports BaseControlLib.Progress
Imports CadLib.CadDrawTool
Imports CadLib.FrameLib
Imports CommonLib
Imports CptLib
Imports ElevationLib
Imports Func
Imports GraphicsMathLib
Imports ReportCommonLib
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports SqlDB
Imports SqlDbOperating

Partial Public Class RoomComputeResultForm
    Inherits System.Windows.Forms.Form

    '放样结果使用
    ''房间名称


    Private Sub BindType(ByVal calcResult As Collection, ByVal tvType As TreeView)
        If calcResult Is Nothing OrElse calcResult.Count = 0 OrElse tvType Is Nothing Then Exit Sub
        ' The root is added before the table is read, so a failed or empty query still leaves it
        ' in the tree with no children.
        Dim nRoot As TreeNode = tvType.Nodes.Add("钢筋大类")
        Dim dataConfig As DataSet = Nothing
        ' Column 1 (designname) is matched against each record's cptClass, and column 2 (type)
        ' becomes the grouping node.
        Dim sqlGetcpt As String = "select  cpt_class,designname,type from CPTListData"
        ' Parameters live on the shared g_db object, so they are cleared before every statement.
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlGetcpt, dataConfig, "load_cpt_class") Then

            Exit Sub
        End If
        If dataConfig.Tables(0).Rows.Count = 0 Then
            dataConfig.Dispose()
            dataConfig = Nothing
            Exit Sub
        End If
        Dim nameType As New Collection
        Dim typDic As Collection
        ' Collects distinct cptClass values keyed by themselves, and Collection keys compare
        ' without regard to case. Exit For leaves the record loop after the first new class, so
        ' each sub-collection adds at most one class per pass. For example, a sub-collection
        ' holding A, B with nothing collected yet adds only A.
        For Each col As Collection In calcResult
            For Each subCol As Collection In col
                For Each c As CountRecClass In subCol
                    If Not nameType.Contains(c.cptClass) Then
                        nameType.Add(c.cptClass, c.cptClass)
                        Exit For
                    End If
                Next
            Next
        Next
        ' Groups the collected classes by type. For a row (x, A, T) where A was collected,
        ' typDic("T") receives A; the group is created on first sight and repeats are ignored.
        typDic = New Collection
        For i = 0 To dataConfig.Tables(0).Rows.Count - 1
            For Each cptName As String In nameType
                If cptName = dataConfig.Tables(0).Rows(i)(1) Then
                    If typDic.Contains(dataConfig.Tables(0).Rows(i)(2)) Then
                        Dim kCol As Collection = typDic.Item(dataConfig.Tables(0).Rows(i)(2))
                        If Not kCol.Contains(cptName) Then
                            kCol.Add(cptName, cptName)
                        End If
                    Else
                        Dim dic As New Collection
                        dic.Add(cptName, cptName)
                        typDic.Add(dic, dataConfig.Tables(0).Rows(i)(2))
                    End If
                End If
            Next
        Next
        If typDic Is Nothing Then Exit Sub
        ' Rows are walked in table order, so type nodes appear in the order of their first
        ' matching row. The Tag check keeps one node per type even when several rows share it.
        For i = 0 To dataConfig.Tables(0).Rows.Count - 1
            If nameType.Contains(dataConfig.Tables(0).Rows(i)(1)) AndAlso typDic.Contains(dataConfig.Tables(0).Rows(i)(2)) Then
                Dim inChild = False
                For Each node As TreeNode In nRoot.Nodes
                    If CStr(node.Tag) = dataConfig.Tables(0).Rows(i)(2) Then
                        inChild = True
                        Exit For
                    End If
                Next
                If Not inChild Then
                    Dim sNode As TreeNode = nRoot.Nodes.Add(dataConfig.Tables(0).Rows(i)(2))
                    sNode.Tag = dataConfig.Tables(0).Rows(i)(2)
                    Dim isNew As Boolean = False
                    ' The whole group comes from typDic when the type node is created, and later
                    ' rows of the same type skip this block.
                    For Each cptClass As String In typDic(dataConfig.Tables(0).Rows(i)(2))
                        isNew = False
                        For Each sTreeNode As TreeNode In sNode.Nodes
                            If CStr(sTreeNode.Tag) = cptClass Then
                                isNew = True
                                Exit For
                            End If
                        Next
                        If Not isNew Then
                            sNode.Nodes.Add(cptClass).Tag = cptClass
                        End If
                    Next
                End If

            End If
        Next
        nRoot.Expand()
        dataConfig.Dispose()
        dataConfig = Nothing
    End Sub

    Private Sub btnError_Click(sender As Object, e As EventArgs) Handles btnError.Click
        ' Keeps a single report window in PubModule: the first click creates and shows it, and
        ' later clicks only focus it. In both cases this form is minimized.
        If PubModule.FrmSomeCalcError Is Nothing Then
            PubModule.FrmSomeCalcError = New SomeCalcErrorReport
            PubModule.FrmSomeCalcError.Show()
            Me.WindowState = FormWindowState.Minimized
        Else
            PubModule.FrmSomeCalcError.Focus()
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub
    Private Function GetRoomNames(doc As Document, listSelectedRoom As List(Of Element), ByRef colRoomNameKeyIsName As Collection, ByRef colRoomNameKeyIsId As Collection) As Boolean
        ' On empty input the ByRef collections stay unassigned, which is how BindRoomName sees
        ' that there is nothing to show.
        If (listSelectedRoom Is Nothing OrElse listSelectedRoom.Count = 0) Then
            Return False
        End If
        ' The id collection maps each element id, used as a string key, to its name. The name
        ' collection holds each distinct name once in first-seen order, and because keys ignore
        ' case, "Kitchen" and "kitchen" become one entry.
        colRoomNameKeyIsId = New Collection
        colRoomNameKeyIsName = New Collection
        For Each ele As Element In listSelectedRoom
            Dim room As Architecture.Room = ele
            Dim roomName As String = ele.Name
            Dim id As Integer = ele.Id.IntegerValue
            If Not colRoomNameKeyIsId.Contains(id) Then
                colRoomNameKeyIsId.Add(roomName, id)
            End If
            If Not colRoomNameKeyIsName.Contains(roomName) Then
                colRoomNameKeyIsName.Add(roomName, roomName)
            End If
        Next
        Return True
    End Function
    ''' <summary>
    '''  获取房间中文名称
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Sub BindRoomName(tvRoom As TreeView, listSelectedRoom As List(Of Element))
        ' Cleared first, so a rebind or an empty selection leaves no rooms from before.
        tvRoom.Nodes.Clear()
        Dim colRoomNameKeyIsName As Collection = Nothing
        Dim colRoomNameKeyIsId As Collection = Nothing
        ' The Boolean result is ignored; a Nothing name collection is the signal instead.
        GetRoomNames(PubModule.m_doc, listSelectedRoom, colRoomNameKeyIsName, colRoomNameKeyIsId)
        If colRoomNameKeyIsName Is Nothing Then
            Return
        End If
        Dim node = tvRoom.Nodes.Add("全部")
        ' The id-to-name collection is carried on the tree's Tag, and LoadZSData hands a tree's
        ' Tag to FjZsView.fjidnameCol.
        tvRoom.Tag = colRoomNameKeyIsId
        Dim count = colRoomNameKeyIsName.Count
        ' Collection indexes are 1-based, hence 1 To count, with one child under the root per
        ' distinct name.
        For i = 1 To count
            node.Nodes.Add(CStr(colRoomNameKeyIsName.Item(i)))
        Next
        node.Expand()
    End Sub
    ''' <summary>
    ''' 获取本房间中的所有房间，只有一个房间时，仍返回true
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRooms(doc As Document, ByRef rooms As List(Of Architecture.Room)) As Boolean
        ' RoomFilter limits the collector to rooms; the TryCast below still skips anything that is
        ' not a Room.
        Dim filter As New Architecture.RoomFilter
        Dim iter = (New FilteredElementCollector(doc)).WherePasses(filter).GetElementIterator
        iter.Reset()
        While iter.MoveNext
            Dim room As Architecture.Room = TryCast(iter.Current, Architecture.Room)
            If room Is Nothing Then
                Continue While
            End If
            ' Rooms with area at or below 0.0001 (Revit internal square feet) are skipped;
            ' unplaced or unenclosed rooms report zero area.
            If (room.Area <= 0.0001) Then

                Continue While
            End If
            ' The caller must supply the list; results are appended, not replaced.
            rooms.Add(room)

        End While
        ' Returns True even when no room qualified.
        Return True
    End Function
    ''' <summary>
    ''' 返回当前模式,0:展开方式，1：弯钩
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMode(ByRef mode As Integer)
        ' Only the first row is read; its "mode" column, named through NameOf on the parameter,
        ' goes to the ByRef argument.
        Dim sqlGetcpt As String = "select  *  from RoomPageCoefficient"
        Dim dataConfig As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' No return type is declared, so a boxed Boolean comes back, and mode keeps its old value
        ' whenever False is returned.
        If Not g_db.QueryInterfacePara(sqlGetcpt, dataConfig, "load_cpt_class") Then
            Return False
        End If
        If dataConfig.Tables(0).Rows.Count = 0 Then
            dataConfig.Dispose()
            dataConfig = Nothing
            Return False
        End If
        mode = dataConfig.Tables(0).Rows(0)(NameOf(mode))
        dataConfig.Dispose()
        dataConfig = Nothing
        Return True
    End Function

    Private Sub RoomComputeResultForm_FormClosing(sender As Object, e As FormClosingEventArgs)


        ' Empties every result and list collection and resets the flags, so no data from this run
        ' is reused.
        isShow = True
        gjNameCol.Clear()
        floorCol.Clear()



        gjQdDeList.Clear()
        gjqddeCol.Clear()

        gjDeList.Clear()
        gjdeCol.Clear()

        fbQdList.Clear()
        fbQdDeList.Clear()
        fbDeList.Clear()

        csQdList.Clear()
        csQdDelist.Clear()
        csDeList.Clear()

        zslist.Clear()
        zscol.Clear()
        zdyZscol.Clear()
        mcdList.Clear()

        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()

        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()
        IsStudyVersion = False

        ' Drops the three dictionary tables. "if exists" keeps a statement from failing when a
        ' table is absent, and parameters are cleared before each call.
        Dim sqlDelDictype As String = "drop table if exists DicType"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sqlDelDictype, True, "", CommandType.Text)
        '删除表单字典表
        sqlDelDictype = "drop table if exists dictable"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sqlDelDictype, True, "", CommandType.Text)
        '删除表单列表字典表
        sqlDelDictype = "drop table if exists dicColumn"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sqlDelDictype, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' 构件单击事件，用于被选中构件高亮显示，与被展开构件的好展开显示计算结果Function
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TreeGouJian_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeGouJian.NodeMouseClick
        ' On tab index 2 the clicked node becomes Treezdy's selection, otherwise TreeGouJian's;
        ' loading always uses TreeGouJian in non-custom mode.
        If TabQDItem.SelectedIndex = 2 Then
            Treezdy.SelectedNode = e.Node
        Else
            TreeGouJian.SelectedNode = e.Node

        End If

        LoadZSData(e.Node, TreeGouJian, False, False)
    End Sub

    Private Sub LoadZSData(node As TreeNode, tv As TreeView, isZdy As Boolean, isQDRule As Boolean)
        ' Every node is reset to white, roots here and descendants through SetColor, before the
        ' new selection is highlighted.
        For i = 0 To tv.Nodes.Count - 1
            Dim n = tv.Nodes(i)
            n.BackColor = System.Drawing.Color.White
            If n.Nodes.Count <> 0 Then
                SetColor(n)
            End If
        Next
        Dim classname() As String = Nothing

        Dim n0 = node
        ' A leaf supplies its own text and is highlighted. A parent supplies only its direct
        ' children's text, not deeper leaves, and stays white: a parent with children B and C
        ' gives {B, C}.
        If n0.Nodes.Count = 0 Then

            ReDim classname(0)
            classname(0) = node.Text
            node.BackColor = System.Drawing.Color.SkyBlue
        Else
            ReDim classname(n0.Nodes.Count - 1)
            For i = 0 To n0.Nodes.Count - 1
                classname(i) = n0.Nodes(i).Text
            Next
        End If

        ' The marquee is closed in Finally, so an exception inside the views does not leave it
        ' showing.
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在过滤汇总结果，请稍等....")

        Try
            Dim viewObj As New FjZsView()
            ' BindRoomName stores an id-to-name collection on a tree's Tag, and that is what
            ' reaches the view here.
            viewObj.fjidnameCol = tv.Tag
            viewObj.fjnameidCol = zsfjidCol

            ' Custom mode keeps separate collections and first-time flags for list-rule and other
            ' data. DataInsert runs once per flag, and later clicks only call TreeAdd with the new
            ' class names.
            If isZdy Then
                viewObj.init(Me.TreezdyFormula, isZdy)
                If isQDRule Then
                    viewObj.zdyCol = zdyQDZscol
                    If isZdyQDZsFirst Then
                        Call viewObj.DataInsert(False, False, False, False, isZdy, isQDRule, True, True)
                        isZdyQDZsFirst = False
                    End If

                Else
                    viewObj.zdyCol = zdyZscol
                    If isZdyZsFirst Then
                        Call viewObj.DataInsert(False, False, False, False, isZdy, isQDRule, True, True)
                        isZdyZsFirst = False
                    End If
                End If

                viewObj.TreeAdd(classname, isZdy, True)
                ExpandNodesByLevel(2, TreezdyFormula)
            Else
                ' The non-custom path uses zscol and the isZsFirst flag in the same once-only way.
                viewObj.col = zscol
                viewObj.init(Me.TreeGJFormula, isZdy)
                If isZsFirst Then
                    Call viewObj.DataInsert(False, False, False, False, isZdy, isQDRule, True, True)
                    isZsFirst = False
                End If
                viewObj.TreeAdd(classname, isZdy, True)
                ExpandNodesByLevel(2, TreeGJFormula)
            End If

            Me.zsViewObj = viewObj
        Finally
            Progress.MarqueeProgress.close()
        End Try
    End Sub
    Private Sub SelectGj(node As TreeNode)
        For i = 0 To TreeGouJian.Nodes.Count - 1
            Dim n = TreeGouJian.Nodes(i)
            n.BackColor = System.Drawing.Color.White
            If n.Nodes.Count <> 0 Then
                SetColor(n)
            End If
        Next

        Dim classname() As String = Nothing
        Dim n0 = node
        ' Unlike LoadZSData, the clicked node is highlighted even when it is a parent, and a
        ' parent contributes every leaf below it through AddClassName.
        n0.BackColor = System.Drawing.Color.SkyBlue
        If n0.Nodes.Count = 0 Then
            ReDim classname(0)
            classname(0) = n0.Text
        Else
            AddClassName(n0, classname)
        End If
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在过滤汇总结果，请稍等....")
        Try
            ' Mode 0 reuses one GjView built on first need, while other modes build a new GjdeView
            ' on each click. Both share isGjFirst, so DataInsert runs only for whichever view
            ' loads first.
            If mode = 0 Then
                If gjviewObj Is Nothing Then
                    gjviewObj = New GjView
                    gjviewObj.allCol = gjqddeCol
                    gjviewObj.init(TreeGJFormula, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)

                    If isGjFirst Then
                        Call gjviewObj.DataInsert(False, False, False, chkGirderCombine.Checked)
                        isGjFirst = False
                    End If
                End If
                gjviewObj.GetGoujianResult(classname, True, rbtnBmcph.Checked, False, True, "构件布置结果")
            Else
                Dim viewObj As New GjdeView
                viewObj.allCol = gjdeCol
                viewObj.init(Me.TreeGJFormula, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                If isGjFirst Then
                    Call viewObj.DataInsert(False, False, False, chkGirderCombine.Checked)
                    isGjFirst = False
                End If
                viewObj.AddGjdeTree(classname)
            End If
        Finally
            Progress.MarqueeProgress.close()
        End Try
    End Sub
    Private Sub SetColor(node As TreeNode)

        ' Depth-first: whitens each descendant and recurses into those with children, stopping at
        ' leaves.
        If node.Nodes.Count <> 0 Then
            For i = 0 To node.Nodes.Count - 1
                Dim n = node.Nodes(i)
                n.BackColor = System.Drawing.Color.White
                If n.Nodes.Count <> 0 Then
                    SetColor(n)
                End If
            Next
        End If
    End Sub
    Private Sub AddClassName(pnode As TreeNode, ByRef classname() As String)
        ' Appends leaf texts depth-first in child order, growing the array by one for each leaf; a
        ' Nothing array starts at length 1. Children B (a leaf) and C (with leaves D and E) give
        ' {B, D, E}.
        For i = 0 To pnode.Nodes.Count - 1
            If pnode.Nodes(i).Nodes.Count = 0 Then
                If classname Is Nothing Then
                    ReDim classname(0)
                Else
                    ReDim Preserve classname(classname.Length)
                End If
                classname(classname.Length - 1) = pnode.Nodes(i).Text
            Else
                AddClassName(pnode.Nodes(i), classname)
            End If
        Next
    End Sub
    Private Sub btnExpendAll_Click(sender As Object, e As EventArgs) Handles btnExpendAll.Click
        ' Tab 0 maps to TreeGJFormula and tab 1 to TreezdyFormula; any other tab does nothing.
        If TabQDItem.SelectedIndex = 0 Then
            TreeGJFormula.ExpandAll()
        ElseIf TabQDItem.SelectedIndex = 1 Then
            TreezdyFormula.ExpandAll()
        End If
    End Sub
    ''' <summary>
    ''' 折叠所有节点
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCollapseAll_Click(sender As Object, e As EventArgs) Handles btnCollapseAll.Click
        If TabQDItem.SelectedIndex = 0 Then
            TreeGJFormula.CollapseAll()
        ElseIf TabQDItem.SelectedIndex = 1 Then
            TreezdyFormula.CollapseAll()
        End If
    End Sub
    ''' <summary>
    ''' 展开一节点及其下所有子节点
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNodeExpend_Click(sender As Object, e As EventArgs) Handles btnNodeExpend.Click
        If TabQDItem.SelectedIndex = 0 Then
            ' BeginUpdate and EndUpdate suspend redrawing while many nodes change.
            TreeGJFormula.BeginUpdate()
            TreeListExpand(TreeGJFormula)
            TreeGJFormula.EndUpdate()
        ElseIf TabQDItem.SelectedIndex = 1 Then
            TreezdyFormula.BeginUpdate()
            TreeListExpand(TreezdyFormula)
            TreezdyFormula.EndUpdate()
        End If
    End Sub
    Private Sub TreeIsExpand(item As DevExpress.XtraTreeList.Nodes.TreeListNode)
        ' Opens collapsed children and descends only through children already open, so one call
        ' opens the next level under each open branch.
        If item.Nodes.Count <> 0 Then
            For j = 0 To item.Nodes.Count - 1
                If item.Nodes(j).Expanded = False Then
                    item.Nodes(j).Expanded = True
                Else
                    TreeIsExpand(item.Nodes(j))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' TreeList展开
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeListExpand(treeListItem As DevExpress.XtraTreeList.TreeList)
        ' Each click opens one more level: a collapsed root opens and stops there, and an open
        ' root passes to TreeIsExpand. With roots open and their children closed, the children
        ' open and grandchildren stay closed.
        If treeListItem.Nodes.Count <> 0 Then
            For i = 0 To treeListItem.Nodes.Count - 1
                If treeListItem.Nodes(i).Expanded = False Then
                    Dim sonNode = treeListItem.Nodes(i)
                    treeListItem.Nodes(i).Expanded = True
                Else
                    TreeIsExpand(treeListItem.Nodes(i))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 折叠一节点及其下所有子节点
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNodeCollapse_Click(sender As Object, e As EventArgs) Handles btnNodeCollapse.Click
        If TabQDItem.SelectedIndex = 0 Then
            TreeGJFormula.BeginUpdate()
            TreeisCollApse(TreeGJFormula)
            TreeGJFormula.EndUpdate()
        ElseIf TabQDItem.SelectedIndex = 1 Then
            TreezdyFormula.BeginUpdate()
            TreeisCollApse(TreezdyFormula)
            TreezdyFormula.EndUpdate()
        End If
    End Sub
    Private Sub TreeisCollApse(data As DevExpress.XtraTreeList.TreeList)
        If data.Nodes.Count <> 0 Then
            ' GetLevel sets the depth, and open nodes with children at Level GetLevel - 1 are
            ' closed. If GetLevel returns 3, Level 2 nodes close; if it returns 0, nothing
            ' changes.
            Dim level As Integer = 0
            Dim item_p As DevExpress.XtraTreeList.Nodes.TreeListNode
            level = GetLevel(data)
            If level <> 0 Then
                Dim lev As Integer = level - 1
                If lev >= 0 Then
                    ' Roots at other levels are searched through IsCollapse.
                    For Each item_p In data.Nodes
                        If item_p.Level = lev Then
                            If item_p.Nodes.Count > 0 AndAlso item_p.Expanded Then
                                item_p.Expanded = False
                            End If
                        Else
                            IsCollapse(item_p, lev)
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    Private Sub IsCollapse(node As DevExpress.XtraTreeList.Nodes.TreeListNode, level As Integer)
        ' Descent stops at the target level, so nodes below it keep their state, while nodes above
        ' it are searched whether open or not.
        If node.Nodes.Count <> 0 Then
            For Each item_son As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                If item_son.Level = level Then
                    If item_son.Nodes.Count > 0 AndAlso item_son.Expanded Then
                        item_son.Expanded = False
                    End If
                Else
                    IsCollapse(item_son, level)
                End If
            Next
        End If
    End Sub
    Private Sub TreeisCollApse(data As DevExpress.XtraTreeList.TreeList, index As Integer)
        ' An iterative depth-first walk that uses the itemIdx field as a stack of child positions,
        ' one entry per level, so itemIdx needs a slot for the deepest level reached.
        If data.Nodes.Count <> 0 Then
            Dim item_p As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes(0)
            Dim rootLevel As Integer = 0
            rootLevel = GetLevel(data)

            item_p = data.Nodes(0)
            itemIdx(item_p.Level) = 0
            data.BeginUpdate()
            Do While True
                ' Open nodes with children at rootLevel are closed as the walk visits them.
                If item_p.Nodes.Count <> 0 And item_p.Level = rootLevel AndAlso item_p.Expanded Then
                    item_p.Expanded = False
                End If

                ' HasChildren ignores expansion, so the walk also goes into closed nodes.
                If item_p.HasChildren Then
                    item_p = item_p.Nodes(0)
                    itemIdx(item_p.Level) = 0
                Else
                    Dim pNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                    pNode = item_p.ParentNode
                    Do While True
                        ' When the climb reaches a root, the walk ends after the last root; this
                        ' is the only exit and the only place EndUpdate matches the earlier
                        ' BeginUpdate. Otherwise it moves to the next root.
                        If item_p.Level = 0 Then
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                data.EndUpdate()
                                Exit Sub
                            Else
                                itemIdx(0) += 1
                                item_p = data.Nodes(itemIdx(0))
                                ' Each newly reached root or sibling is expanded, and if it has
                                ' children at rootLevel, the top of the loop closes it again.
                                item_p.Expanded = True
                            End If
                            Exit Do
                        End If
                        ' After the last child at this level the walk steps up to the parent and
                        ' keeps climbing; otherwise it moves to the next sibling and leaves the
                        ' climb.
                        If itemIdx(item_p.Level) = pNode.Nodes.Count - 1 Then
                            item_p = pNode
                            pNode = item_p.ParentNode
                        Else
                            itemIdx(item_p.Level) += 1
                            item_p = pNode.Nodes(itemIdx(item_p.Level))
                            item_p.Expanded = True
                            Exit Do
                        End If
                    Loop
                End If
            Loop
        End If
    End Sub

End Class
