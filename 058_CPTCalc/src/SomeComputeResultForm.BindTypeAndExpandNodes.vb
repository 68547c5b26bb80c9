' Builds a WinForms TreeView that groups computed component classes under type names taken from a
' dictionary table. It also handles the component tree: a click highlights the node, gathers the
' leaf names below it and passes them to a view object that fills the formula tree. Expand and
' collapse buttons act on whichever of four DevExpress tree lists belongs to the selected tab, and
' the level-by-level versions depend on GetLevel. GetLevel and the other walkers visit every node
' without recursion, storing the sibling position for each level in the itemIdx array, so two
' walks must never run interleaved. Closing the form clears the result collections, resets shared
' flags and drops three intermediate database tables.
Option Explicit On
Imports ReportCommonLib.TableClass
Imports ReportCommonLib.ReportClass.Report
Imports System.Windows.Forms
Imports SqlDbOperating
Imports BaseControlLib.Progress
Imports ReportCommonLib
Imports ReportCommonLib.NodeClass
Imports CptLib.CountRecClass

Partial Public Class SomeComputeResultForm
   Inherits System.Windows.Forms.Form


   ''' <summary>
   ''' Declared WithEvents so that Handles clauses can bind to it; the expand and collapse buttons
   ''' use this tree when tab index 3 is selected.
   ''' </summary>
   Private WithEvents TreegclswlResult As DevExpress.XtraTreeList.TreeList
   ''' <summary>
   ''' The tree list that the expand and collapse buttons act on when tab index 1 is selected.
   ''' </summary>
   Private WithEvents TreeQdDeResult As DevExpress.XtraTreeList.TreeList

#Region "根据计算结果绑定分部分项（措施）清单及定额-构件清单/定额计算公式"

   '根据计算结果，绑定分部分项（措施）清单/根据计算结果，绑定分部分项（措施）定额-构件定额计算公式
   Private Sub BindType(ByVal calcResult As Collection, ByVal tvType As TreeView)
       ' An empty or missing result returns before the tree is cleared, so the tree keeps whatever
       ' it showed before.
       If calcResult Is Nothing OrElse calcResult.Count = 0 Then Exit Sub
       If tvType Is Nothing Then Exit Sub
       ' The tree is cleared and the "全部" node is added before the query runs, so if the query
       ' fails or returns no rows, the tree holds only that unexpanded node.
       tvType.Nodes.Clear()
       Dim topNode As TreeNode = tvType.Nodes.Add("全部") '最顶层树节点
       Dim ds As DataSet = Nothing
       ' Column 1 (component_type_id) is matched against class names and column 2
       ' (component_type_name) becomes the group text; the ORDER BY fixes the order of the group
       ' nodes.
       Dim sqlStr As String = "select classtypeid,component_type_id,component_type_name from dic_Component_type order by remark1 ,component_type_id"
       ' g_db is shared, so its parameter list is emptied first; otherwise parameters left by an
       ' earlier call would go out with this parameterless query.
       g_db.SqlParameters.Clear()
       If Not g_db.QueryInterfacePara(sqlStr, ds, "classcount") Then Exit Sub
       If ds.Tables(0).Rows.Count = 0 Then
           ds.Dispose()
           ds = Nothing
           Exit Sub
       End If
       '将钢筋名字从当前计算结果中一条一条的取出，得到一个结果集合，这个结果集合没重复的
       Dim result As New Collection
       For Each collA As Collection In calcResult
           For Each collB As Collection In collA
               ' Because of the Exit For below, each innermost collection adds at most its first
               ' class not already present. Example: items with classes X, X, Y and an empty
               ' result add only X.
               For Each item As CptLib.CountRecClass In collB
                   If result.Contains(item.cptClass) = False Then
                       ' The class name serves as both value and key, so Contains is a key lookup;
                       ' VB Collection keys compare without regard to case.
                       result.Add(item.cptClass, item.cptClass)
                       Exit For
                   End If
               Next
           Next
       Next
       '新建一个集合，用于存放-某个新第一分层下面的新的第二分层标准字符串
       Dim typeCol As New Collection '类型集合
       ' The outer loop runs over rows, so classes are appended to each group in row order.
       ' Example: rows (A,柱), (B,梁), (C,柱) and result {C, A} give typeCol["柱"] = {A, C}, and no 梁
       ' group is created.
       For i As Integer = 0 To ds.Tables(0).Rows.Count - 1 '根据构件类型的顺序，将其条目递减加入至总构件表中
           For Each item As String In result
               If item = ds.Tables(0).Rows(i).Item(1) Then
                   ' A group is created on the first matching row for a type name; later rows with
                   ' the same name only append their class.
                   If typeCol.Contains(CType(ds.Tables(0).Rows(i).Item(2), String)) = False Then
                       Dim col As New Collection
                       col.Add(item, item)
                       typeCol.Add(col, CType(ds.Tables(0).Rows(i).Item(2), String))
                   Else
                       Dim col As Collection = CType(typeCol(ds.Tables(0).Rows(i).Item(2)), Collection)
                       If col.Contains(item) = False Then
                           col.Add(item, item)
                       End If
                   End If
               End If
           Next
       Next
       If typeCol IsNot Nothing Then
           For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
               '根据构件类型的顺序、且其名字在计算结果集合中存在，且两者在新集合collA中存在，将新集合collA的分层添加到树上
               If result.Contains(CType(ds.Tables(0).Rows(i).Item(1), String)) Then
                   If typeCol.Contains(CType(ds.Tables(0).Rows(i).Item(2), String)) Then
                       Dim marked As Boolean = False
                       ' Several rows can share one type name, so the Tag of each existing child
                       ' is checked to avoid adding the group twice.
                       For Each nodeA As TreeNode In topNode.Nodes
                           If CType(nodeA.Tag, String) = ds.Tables(0).Rows(i).Item(2) Then
                               marked = True
                               Exit For
                           End If
                       Next
                       If marked = False Then '当顶级树节点下的子节点层没有钢筋类型，则新建节点加入至顶级树节点的子节点层中，并将节点的名字加在节点的Tag属性上
                           Dim nodeB As TreeNode = topNode.Nodes.Add(ds.Tables(0).Rows(i).Item(2))
                           nodeB.Tag = ds.Tables(0).Rows(i).Item(2)
                           Dim m_marked As Boolean = False
                           ' Each class collected for the group becomes a child whose Tag equals
                           ' its text.
                           For Each itemClass As String In typeCol(ds.Tables(0).Rows(i).Item(2))
                               For Each subNode As Object In nodeB.Nodes
                                   If subNode.Text = itemClass Then
                                       m_marked = True
                                       Exit For
                                   End If
                               Next
                               If m_marked = False Then
                                   nodeB.Nodes.Add(itemClass).Tag = itemClass
                               End If
                           Next
                       End If
                   End If
               End If
           Next
       End If
       ' Only the top node is expanded; the group nodes stay collapsed until the user opens them.
       topNode.Expand()
       ds.Dispose()
       ds = Nothing
   End Sub
#End Region

#Region "查看计算错误报告"
   '绑定查看计算错误报告事件
   Private Sub btnError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnError.Click
       ' The report form is created once and kept in FrmSomeCalcError; later clicks only focus it.
       ' In both cases this form is minimized so the report stays in front.
       If FrmSomeCalcError Is Nothing Then
           FrmSomeCalcError = New SomeCalcErrorReport
           FrmSomeCalcError.Show()
           Me.WindowState = FormWindowState.Minimized
       Else
           FrmSomeCalcError.Focus()
           Me.WindowState = FormWindowState.Minimized
       End If
   End Sub
#End Region

#Region "获取当前算量模式"
   '获取当前算量模式
   Public Shared Function GetMode(ByRef mode As Integer)
       ' Fills mode by reference from the Solid_Y column of the first row. It returns False,
       ' leaving mode unchanged, when the query fails or finds no rows, and True otherwise. With
       ' no declared return type, the Boolean is returned as Object.
       Dim sql As String = "Select * from h_b_s_solid_type"
       Dim ds As DataSet = Nothing
       g_db.SqlParameters.Clear()
       If Not g_db.QueryInterfacePara(sql, ds, "h_b_s_solid_type") Then Return False
       If ds.Tables(0).Rows.Count = 0 Then
           ds.Dispose()
           ds = Nothing
           Return False
       End If
       mode = CType(ds.Tables(0).Rows(0)("Solid_Y"), Integer)
       ds.Dispose()
       ds = Nothing
       Return True
   End Function
#End Region

#Region "关闭窗体时,删除与计算结果表的连接"
   Private Sub SomeComputeResultForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
       ' isShow, gjNameCol and floorCol are shared members, so clearing them affects the class as
       ' a whole, not only this instance.
       SomeComputeResultForm.isShow = True
       SomeComputeResultForm.gjNameCol.Clear()
       SomeComputeResultForm.floorCol.Clear()

       Me.gjQdDeList.Clear()
       Me.gjqddeCol.Clear()
       Me.gjDeList.Clear()
       Me.gjdeCol.Clear()

       Me.fbQdList.Clear()
       Me.fbQdDeList.Clear()
       Me.fbDeList.Clear()

       Me.csQdList.Clear()
       Me.csQdDelist.Clear()
       Me.csDeList.Clear()

       Me.zslist.Clear()
       Me.zscol.Clear()
       Me.mcdList.Clear()

       Me.qdkResultCol.Clear()
       Me.DekResultCol.Clear()
       Me.CsqdResultcol.Clear()
       Me.CsdeResultCol.Clear()
       Me.sgqdkResultCol.Clear()
       Me.sgDekResultCol.Clear()
       Me.sgCsqdResultcol.Clear()
       Me.sgCsdeResultCol.Clear()

       ' Resets the module-wide flag on close.
       PubModule.IsStudyVersion = False

       '删除构建的表
       Dim sqlDrop As String = "if object_id('MiddleComponent') is not null drop table MiddleComponent"
       ' Each drop is guarded by object_id, so closing does not fail when an intermediate table
       ' was never built. The parameter list is emptied before every statement.
       g_db.SqlParameters.Clear()
       g_db.ExecSQLPara(sqlDrop, True, "", CommandType.Text)
       sqlDrop = "if object_id('MiddleComponent_QD') is not null drop table MiddleComponent_QD"
       g_db.SqlParameters.Clear()
       g_db.ExecSQLPara(sqlDrop, True, "", CommandType.Text)
       sqlDrop = "if object_id('MiddleComponent_DE') is not null drop table MiddleComponent_DE"
       g_db.SqlParameters.Clear()
       g_db.ExecSQLPara(sqlDrop, True, "", CommandType.Text)
   End Sub
#End Region

#Region "节点鼠标点击事件"
   Private Sub tvQDType_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeGouJian.NodeMouseClick
       ' On tab 2 the clicked node is also set as the selection of Treezdy; in all cases the click
       ' is then handled as a TreeGouJian selection.
       If (Me.TabQDItem.SelectedIndex = 2) Then
           Treezdy.SelectedNode = e.Node
       Else
           Me.TreeGouJian.SelectedNode = e.Node
       End If
       SelectGj(e.Node)
       ' The selection is set again after SelectGj returns, once the view has been rebuilt.
       Me.TreeGouJian.SelectedNode = e.Node
   End Sub
#End Region

#Region "根据选中的节点，显示其下的构件计算统计表"

   Private Sub SelectGj(ByVal node As System.Windows.Forms.TreeNode)
       ' Resets every node in TreeGouJian to white, using SetColor for subtrees, so that only the
       ' clicked node remains highlighted.
       For i As Integer = 0 To Me.TreeGouJian.Nodes.Count - 1
           Dim nodeTemp As TreeNode = Me.TreeGouJian.Nodes.Item(i)
           nodeTemp.BackColor = Color.White
           If nodeTemp.Nodes.Count <> 0 Then SetColor(nodeTemp)
       Next
       Dim classname() As String = Nothing
       Dim selectnode As TreeNode = node
       selectnode.BackColor = Color.SkyBlue
       ' A leaf passes only its own text. A parent passes the texts of all leaves below it but not
       ' its own text (see AddClassName).
       If selectnode.Nodes.Count = 0 Then
           ReDim Preserve classname(0)
           classname(0) = selectnode.Text
       Else
           Me.AddClassName(selectnode, classname)
       End If
       ' The marquee is closed in the Finally block, so it disappears even when building the view
       ' throws.
       MarqueeProgress.Start()
       MarqueeProgress.SetTipInfo("开始计算并统计,请等待...")
       Try
           If Me.mode = 0 Then
               ' In mode 0 a single GjView is created lazily and reused on later clicks, with
               ' gjqddeCol and the eight result collections bound once during init.
               If gjviewObj Is Nothing Then
                   Me.gjviewObj = New GjView
                   gjviewObj.allCol = gjqddeCol
                   gjviewObj.init(Me.TreeGJFormula, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, _
                                  sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                   ' isGjFirst is set to False by whichever branch runs first, so DataInsert is
                   ' called at most once for the two branches together.
                   If isGjFirst = True Then gjviewObj.DataInsert(False, False, False, chkGirderCombine.Checked) : isGjFirst = False
               End If
               gjviewObj.GetGoujianResult(classname, True, Me.rbtnBmcph.Checked, False)
           Else
               ' In the other mode a new GjdeView is built on every click, bound to gjdeCol.
               Dim gjdeView As New GjdeView
               gjdeView.allCol = gjdeCol
               gjdeView.init(Me.TreeGJFormula, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, _
                             sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
               If isGjFirst = True Then gjdeView.DataInsert(False, False, False, chkGirderCombine.Checked) : isGjFirst = False
               gjdeView.AddGjdeTree(classname)
           End If
       Finally
           MarqueeProgress.close()
       End Try
   End Sub
#End Region

#Region "设置节点背景色为白色"
   Private Sub SetColor(ByVal node As System.Windows.Forms.TreeNode)
       ' Recursively whitens every descendant of node; the node itself is coloured by its caller.
       If node.Nodes.Count = 0 Then Exit Sub
       For i As Integer = 0 To node.Nodes.Count - 1
           Dim nodeG As System.Windows.Forms.TreeNode = node.Nodes.Item(i)
           nodeG.BackColor = Color.White
           If nodeG.Nodes.Count <> 0 Then SetColor(nodeG)
       Next
   End Sub
#End Region

#Region "获取要显示的构件名称集合"
   Private Sub AddClassName(ByVal pnode As TreeNode, ByRef classname() As String)
       ' Depth-first: each leaf child is appended by enlarging the array by one, and each non-leaf
       ' child is descended into. Example: children X (leaf) and Y (with leaves Y1, Y2) give
       ' {"X","Y1","Y2"}. classname may be Nothing on entry.
       For i As Integer = 0 To pnode.Nodes.Count - 1
           If pnode.Nodes.Item(i).Nodes.Count = 0 Then
               If classname Is Nothing Then
                   ReDim classname(0)
               Else
                   ReDim Preserve classname(classname.Length)
               End If
               classname(classname.Length - 1) = pnode.Nodes.Item(i).Text
           Else
               AddClassName(pnode.Nodes.Item(i), classname)
           End If
       Next
   End Sub
#End Region

#Region "构件清单（定额）计算-公式树添加自定义功能"
#Region "全展开"
#Region "全展开按钮事件"
   Private Sub btnExpendAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpendAll.Click
       ' Tab-to-tree mapping used by every button handler here: 0 → TreeGJFormula, 1 →
       ' TreeQdDeResult, 2 → TreezdyFormula, 3 → TreegclswlResult. Any other index does nothing.
       If Me.TabQDItem.SelectedIndex = 1 Then
           TreeQdDeResult.ExpandAll()
           Exit Sub
       ElseIf TabQDItem.SelectedIndex = 0 Then
           TreeGJFormula.ExpandAll()
           Exit Sub
       Else
           If TabQDItem.SelectedIndex = 2 Then
               TreezdyFormula.ExpandAll()
               Exit Sub
           End If
       End If
       If TabQDItem.SelectedIndex = 3 Then TreegclswlResult.ExpandAll()
   End Sub
#End Region

#End Region

#Region "全收缩"
#Region "全收缩按钮事件"
   Private Sub btnCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseAll.Click
       ' Uses the same tab-to-tree mapping as btnExpendAll_Click, but collapses the whole tree.
       If TabQDItem.SelectedIndex = 1 Then
           TreeQdDeResult.CollapseAll()
           Exit Sub
       ElseIf TabQDItem.SelectedIndex = 0 Then
           TreeGJFormula.CollapseAll()
           Exit Sub
       Else
           If TabQDItem.SelectedIndex = 2 Then
               TreezdyFormula.CollapseAll()
               Exit Sub
           End If
       End If
       If TabQDItem.SelectedIndex = 3 Then TreegclswlResult.CollapseAll()
   End Sub
#End Region

#End Region

#Region "全展开"
   Private Sub btnNodeExpend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNodeExpend.Click
       If Me.TabQDItem.SelectedIndex = 1 Then
           ' BeginUpdate/EndUpdate hold back repainting while many nodes change state, so the tree
           ' redraws once.
           TreeQdDeResult.BeginUpdate()
           TreeListExpand(TreeQdDeResult)
           TreeQdDeResult.EndUpdate()
           Exit Sub
       ElseIf TabQDItem.SelectedIndex = 0 Then
           TreeGJFormula.BeginUpdate()
           TreeListExpand(TreeGJFormula)
           TreeGJFormula.EndUpdate()
           Exit Sub
       Else
           If TabQDItem.SelectedIndex = 2 Then
               TreezdyFormula.BeginUpdate()
               TreeListExpand(TreezdyFormula)
               TreezdyFormula.EndUpdate()
               Exit Sub
           End If
       End If
       If TabQDItem.SelectedIndex = 3 Then
           TreegclswlResult.BeginUpdate()
           TreeListExpand(TreegclswlResult)
           TreegclswlResult.EndUpdate()
       End If
   End Sub

   Private Sub TreeIsExpand(ByVal item As DevExpress.XtraTreeList.Nodes.TreeListNode)
       ' Opens collapsed children; for children already open, it goes down into them. Each click
       ' therefore opens only the outermost collapsed level along every branch.
       If item.Nodes.Count = 0 Then Exit Sub
       For lp As Integer = 0 To item.Nodes.Count - 1
           If item.Nodes.Item(lp).Expanded = False Then
               item.Nodes.Item(lp).Expanded = True
           Else
               TreeIsExpand(item.Nodes.Item(lp))
           End If
       Next
   End Sub

   Private Sub TreeListExpand(ByVal treeListItem As DevExpress.XtraTreeList.TreeList)
       If treeListItem.Nodes.Count = 0 Then Exit Sub
       ' Example: root R is open, child A is collapsed, and child B is open with a collapsed child
       ' B1. One click opens A and B1; the next click opens their children.
       For lp As Integer = 0 To treeListItem.Nodes.Count - 1
           If CType(treeListItem.Nodes.Item(lp), DevExpress.XtraTreeList.Nodes.TreeListNode).Expanded = False Then
               Dim nodeItem As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListItem.Nodes.Item(lp)
               treeListItem.Nodes.Item(lp).Expanded = True
           Else
               TreeIsExpand(treeListItem.Nodes.Item(lp))
           End If
       Next
   End Sub
#End Region

#Region "全收缩"
   Private Sub btnNodeCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNodeCollapse.Click
       If Me.TabQDItem.SelectedIndex = 1 Then
           ' Collapses one level per click, starting from the deepest open level.
           TreeQdDeResult.BeginUpdate()
           TreeisCollApse(TreeQdDeResult)
           TreeQdDeResult.EndUpdate()
           Exit Sub
       ElseIf TabQDItem.SelectedIndex = 0 Then
           TreeGJFormula.BeginUpdate()
           TreeisCollApse(TreeGJFormula)
           TreeGJFormula.EndUpdate()
           Exit Sub
       Else
           If TabQDItem.SelectedIndex = 2 Then
               TreezdyFormula.BeginUpdate()
               TreeisCollApse(TreezdyFormula)
               TreezdyFormula.EndUpdate()
               Exit Sub
           End If
       End If
       If TabQDItem.SelectedIndex = 3 Then
           TreegclswlResult.BeginUpdate()
           TreeisCollApse(TreegclswlResult)
           TreegclswlResult.EndUpdate()
       End If
   End Sub

   Private Sub TreeisCollApse(ByVal data As DevExpress.XtraTreeList.TreeList)
       '判断是否有树节点，
       If data.Nodes.Count = 0 Then Exit Sub
       Dim level As Integer = 0
       '判断有最大的层数
       level = GetLevel(data)
       If level = 0 Then Exit Sub
       Dim flg As Integer = level - 1
       If flg < 0 Then Exit Sub
       ' Nodes at level flg are collapsed and not descended into. Nodes at any other level are
       ' searched by IsCollapse.
       For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In data.Nodes
           If n.Level = flg Then
               If n.Nodes.Count > 0 Then
                   If n.Expanded Then
                       n.Expanded = False
                   End If
               End If
           Else
               IsCollapse(n, flg)
           End If
       Next
   End Sub

   Private Sub IsCollapse(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal level As Integer)
       ' Same rule as TreeisCollApse, applied below node: collapse open parents at the given level
       ' and recurse through every other child.
       If node.Nodes.Count = 0 Then Exit Sub
       For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
           If n.Level = level Then
               If n.Nodes.Count > 0 Then
                   If n.Expanded Then
                       n.Expanded = False
                   End If
               End If
           Else
               IsCollapse(n, level)
           End If
       Next
   End Sub

   Private Sub TreeisCollApse(ByVal data As DevExpress.XtraTreeList.TreeList, ByVal index As Integer)
       '判断是否有树节点，
       If data.Nodes.Count = 0 Then Exit Sub
       Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes.Item(0)
       Dim level As Integer = 0
       '判断有最大的层数
       level = GetLevel(data)
       node = data.Nodes.Item(0)
       itemIdx(node.Level) = 0
       data.BeginUpdate()
       Do While True
           ' Collapses open parents at the level returned by GetLevel.
           If (node.Nodes.Count <> 0 And node.Level = level) Then
               If node.Expanded = True Then
                   node.Expanded = False
               End If
           End If
           ' Each node reached by stepping to a next sibling or next root is set expanded; first
           ' children are entered without a change.
           If node.HasChildren Then
               node = node.Nodes.Item(0)
               itemIdx(node.Level) = 0
           Else
               Dim ppitem As DevExpress.XtraTreeList.Nodes.TreeListNode = node.ParentNode
               Do While True
                   If (node.Level = 0) Then
                       If (itemIdx(0) = (data.Nodes.Count - 1)) Then
                           ' The tree's only exit is after the last root, and it is paired with
                           ' the BeginUpdate above.
                           data.EndUpdate()
                           Exit Sub
                       Else
                           itemIdx(0) += 1
                           node = CType(data.Nodes.Item(itemIdx(0)), DevExpress.XtraTreeList.Nodes.TreeListNode)
                           CType(node, DevExpress.XtraTreeList.Nodes.TreeListNode).Expanded = True
                           GoTo Step0
                       End If
                   Else
                       If (itemIdx(node.Level) <> (ppitem.Nodes.Count - 1)) Then
                           Exit Do
                       Else
                           node = ppitem
                           ppitem = node.ParentNode
                       End If
                   End If
               Loop
               itemIdx(node.Level) += 1
               node = ppitem.Nodes.Item(CType(itemIdx(node.Level), Integer))
               node.Expanded = True
           End If
Step0:
       Loop
   End Sub

   Private Function GetMasLevel(ByVal data As System.Windows.Forms.TreeListView) As Integer
       ' Walks every item in pre-order with itemIdx as the sibling-position stack. It returns the
       ' deepest level of an expanded item that has children, or 0 when there is none, including
       ' when only roots are open. Example: an open item at level 2 gives 2.
       If data.ItemsCount = 0 Then Return 0
       Dim oItem As System.Windows.Forms.TreeListViewItem = data.Items(0)
       Dim masLevel As Integer = 0
       itemIdx(oItem.Level) = 0
       Do While True
           If oItem.Items.Count <> 0 AndAlso oItem.IsExpanded Then
               If masLevel < oItem.Level Then
                   masLevel = oItem.Level
               End If
           End If
           If oItem.ChildrenCount > 0 Then
               oItem = oItem.Items(0)
               itemIdx(oItem.Level) = 0
           Else
               Dim ppitem As TreeListViewItem = oItem.Parent
               Do While True
                   If (oItem.Level = 0) Then
                       If (itemIdx(0) = (data.Items.Count - 1)) Then
                           GoTo Step1
                       Else
                           itemIdx(0) += 1
                           oItem = data.Items(itemIdx(0))
                           GoTo Step0
                       End If
                   Else
                       If (itemIdx(oItem.Level) <> ppitem.Items.Count - 1) Then
                           Exit Do
                       Else
                           oItem = ppitem
                           ppitem = oItem.Parent
                       End If
                   End If
               Loop
               itemIdx(oItem.Level) += 1
               oItem = ppitem.Items(itemIdx(oItem.Level))
           End If

Step0:
       Loop
Step1:
       Return masLevel
   End Function

   Private Function GetLevel(ByVal data As DevExpress.XtraTreeList.TreeList) As Integer
       ' Walks every node, collapsed ones included, in pre-order without recursion. itemIdx(level)
       ' holds the sibling index at each depth, so the array needs a slot for every level in the
       ' tree.
       If data.Nodes.Count = 0 Then Return 0
       Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes(0)
       Dim maxLevel As Integer = 0
       itemIdx(node.Level) = 0
       Do While True
           ' Only open parents count. Example: an open parent at level 1 gives 2, and a tree with
           ' no open parent gives 0.
           If node.Nodes.Count <> 0 AndAlso node.Expanded AndAlso maxLevel <= node.Level Then
               maxLevel = node.Level + 1
           End If
           If node.Nodes.Count > 0 Then
               node = node.Nodes.Item(0)
               itemIdx(node.Level) = 0
           Else
               Dim ppitem As DevExpress.XtraTreeList.Nodes.TreeListNode = node.ParentNode
               ' Climbs while the node is the last child of its parent, then moves to the next
               ' sibling. A root that is not the last root jumps to the next root, and the last
               ' root ends the walk.
               Do While True
                   If (node.Level = 0) Then
                       If (itemIdx(0) = (data.Nodes.Count - 1)) Then
                           GoTo Step1
                       Else
                           itemIdx(0) += 1
                           node = data.Nodes.Item(CType(itemIdx(0), Integer))
                           GoTo Step0
                       End If
                   Else
                       If (itemIdx(node.Level) <> ppitem.Nodes.Count - 1) Then
                           Exit Do
                       Else
                           node = ppitem
                           ppitem = node.ParentNode
                       End If
                   End If
               Loop
               itemIdx(node.Level) += 1
               node = ppitem.Nodes.Item(CType(itemIdx(node.Level), Integer))
           End If

Step0:
       Loop
Step1:
       Return maxLevel
   End Function

   Private Function GetLevel(ByVal data As TreeListView) As Integer
       ' Same walk as the DevExpress overload, but it ignores expansion: any item with children
       ' counts. The result is therefore the greatest Level present. Example: items down to level
       ' 2 give 2, and roots only give 0.
       If data.ItemsCount = 0 Then Return 0
       Dim oItem As TreeListViewItem = data.Items(0)
       Dim maxLevel As Integer = 0
       itemIdx(oItem.Level) = 0
       Do While True
           If oItem.Items.Count <> 0 AndAlso maxLevel <= oItem.Level Then
               maxLevel = oItem.Level + 1
           End If
           If oItem.ChildrenCount > 0 Then
               oItem = oItem.Items(0)
               itemIdx(oItem.Level) = 0
           Else
               Dim ppitem As TreeListViewItem = oItem.Parent
               Do While True
                   If (oItem.Level = 0) Then
                       If (itemIdx(0) = (data.Items.Count - 1)) Then
                           GoTo Step1
                       Else
                           itemIdx(0) += 1
                           oItem = CType(data.Items(itemIdx(0)), TreeListViewItem)
                           GoTo Step0
                       End If
                   Else
                       If (itemIdx(oItem.Level) <> ppitem.Items.Count - 1) Then
                           Exit Do
                       Else
                           oItem = ppitem
                           ppitem = oItem.Parent
                       End If
                   End If
               Loop
               itemIdx(oItem.Level) += 1
               oItem = ppitem.Items(itemIdx(oItem.Level))
           End If

Step0:
       Loop
Step1:
       Return maxLevel
   End Function
#End Region
#End Region

End Class
