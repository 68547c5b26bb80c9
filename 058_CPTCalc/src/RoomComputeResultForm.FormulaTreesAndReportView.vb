' Builds and navigates the room result trees for this form: DevExpress TreeList rows are copied
' into a TreeListView, depth is measured across either tree type, and the formula and report views
' are driven from there. The depth walkers all share the itemIdx field, one child index per tree
' level, which is also handed to the report exporter. Double-clicking a level-4 formula row
' centres the matching Revit element, using the element id stored in column 6. Report loading is
' guarded by flags, so the underlying result data is inserted only on the first load.
Imports Autodesk.Revit.UI
Imports BaseControlLib.Progress
Imports CPTCalc.RoomComputeGJClass
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports ReportCommonLib

Partial Public Class RoomComputeResultForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the highest Level among expanded nodes that have children, or 0 for an empty view.
    ''' It walks the tree depth-first without recursion, keeping the current child position per
    ''' level in itemIdx. For example, with one expanded root whose expanded child has leaf
    ''' children, the result is 1.
    ''' </summary>
    Private Function GetMasLevel(data As TreeListView) As Integer
        If data.ItemsCount = 0 Then
            GetMasLevel = 0
            Exit Function
        End If
        Dim node As TreeListViewItem = data.Items.Item(0)
        Dim levelMax As Integer = 0
        ' itemIdx must have a slot for every level the tree reaches, because each level writes its
        ' own entry.
        itemIdx(node.Level) = 0
FirstLabel:
        While True
            If node.Items.Count <> 0 Then
                If node.IsExpanded Then
                    If levelMax < node.Level Then levelMax = node.Level
                End If
            End If
            ' Descending always starts at child 0, so this level's index is reset for each new
            ' parent.
            If node.ChildrenCount > 0 Then
                node = node.Items(0)
                itemIdx(node.Level) = 0
            Else
                ' For a leaf, climb while the node is its parent's last child, then step to the
                ' next sibling at the level where one exists.
                Dim pNode As TreeListViewItem = node.Parent
                While True
                    ' Level 0 is checked before pNode is used, because a root's Parent is Nothing.
                    ' After the last root the walk ends; otherwise it restarts at the top of the
                    ' loop from the next root.
                    If node.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            GetMasLevel = levelMax
                            Exit Function
                        Else
                            itemIdx(0) += 1
                            node = data.Items(itemIdx(0))
                            GoTo FirstLabel
                        End If
                    End If
                    If itemIdx(node.Level) = pNode.Items.Count - 1 Then
                        node = pNode
                        pNode = node.Parent
                    Else
                        Exit While
                    End If
                End While
                ' itemIdx(node.Level) still holds the old position here, so incrementing it
                ' selects the following sibling under pNode.
                itemIdx(node.Level) += 1
                node = pNode.Items(itemIdx(node.Level))
            End If
        End While
    End Function

    ''' <summary>
    ''' 得到第一级节点最大级数
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLevel(data As DevExpress.XtraTreeList.TreeList) As Integer
        ' Uses the same itemIdx-driven walk as GetMasLevel, but returns Level + 1 of the deepest
        ' expanded parent, so the result counts levels rather than giving the last index.
        If data.Nodes.Count = 0 Then
            GetLevel = 0
            Exit Function
        End If
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes.Item(0)
        Dim levelMax As Integer = 0
        itemIdx(node.Level) = 0
FirstLabel:
        While True
            If node.Nodes.Count <> 0 Then
                If node.Expanded Then
                    ' Example: if only root nodes (Level 0) are expanded, levelMax becomes 1. If a
                    ' Level 2 node is also expanded, it becomes 3. With nothing expanded the
                    ' result stays 0.
                    If levelMax <= node.Level Then levelMax = node.Level + 1
                End If
            End If
            If node.Nodes.Count > 0 Then
                node = node.Nodes.Item(0)
                itemIdx(node.Level) = 0
            Else
                Dim pNode As DevExpress.XtraTreeList.Nodes.TreeListNode = node.ParentNode
                While True
                    If node.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            GetLevel = levelMax
                            Exit Function
                        Else
                            itemIdx(0) += 1
                            node = data.Nodes.Item(itemIdx(0))
                            GoTo FirstLabel
                        End If
                    End If
                    If itemIdx(node.Level) = pNode.Nodes.Count - 1 Then
                        node = pNode
                        pNode = node.ParentNode
                    Else
                        Exit While
                    End If
                End While
                itemIdx(node.Level) += 1
                node = pNode.Nodes.Item(itemIdx(node.Level))
            End If
        End While
    End Function

    ''' <summary>
    ''' This TreeListView overload ignores expansion state: every node with children counts, giving
    ''' Level + 1 of the deepest such node.
    ''' </summary>
    Private Function GetLevel(data As TreeListView) As Integer
        If data.ItemsCount = 0 Then
            GetLevel = 0
            Exit Function
        End If
        Dim node As TreeListViewItem = data.Items.Item(0)
        Dim levelMax As Integer = 0
        itemIdx(node.Level) = 0
FirstLabel:
        While True
            ' The branch test uses Items.Count while the descent below uses ChildrenCount; both
            ' must agree for the walk to stay in step with itemIdx.
            If node.Items.Count <> 0 Then
                If levelMax <= node.Level Then levelMax = node.Level + 1
            End If
            If node.ChildrenCount > 0 Then
                node = node.Items(0)
                itemIdx(node.Level) = 0
            Else
                Dim pNode As TreeListViewItem = node.Parent
                While True
                    If node.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            GetLevel = levelMax
                            Exit Function
                        Else
                            itemIdx(0) += 1
                            node = data.Items(itemIdx(0))
                            GoTo FirstLabel
                        End If
                    End If
                    If itemIdx(node.Level) = pNode.Items.Count - 1 Then
                        node = pNode
                        pNode = node.Parent
                    Else
                        Exit While
                    End If
                End While
                itemIdx(node.Level) += 1
                node = pNode.Items(itemIdx(node.Level))
            End If
        End While
    End Function

    ''' <summary>
    ''' Replaces tree with a new TreeListView whenever it is called, so the caller's reference is
    ''' always swapped out. If treelist is Nothing, the result is an empty view.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(treelist As TreeList, ByRef tree As TreeListView)
        tree = New TreeListView
        ' SortOrder.None keeps items in the same order as the source nodes, instead of re-sorting
        ' them by text.
        tree.Items.SortOrder = SortOrder.None
        If treelist IsNot Nothing Then
            For i As Integer = 0 To treelist.Nodes.Count - 1
                Dim Node As TreeListNode = treelist.Nodes.Item(i)
                Dim StrNode As String = ""
                ' Column 0 becomes the item text and columns 1 to 6 become sub-items, with a null
                ' cell written as an empty string. This keeps every row at seven columns in the
                ' same positions.
                If Node(0) Is Nothing Then
                    StrNode = ""
                Else
                    StrNode = Node(0)
                End If
                Dim Item As TreeListViewItem = New TreeListViewItem(StrNode)
                If Node(1) Is Nothing Then
                    Item.SubItems.Add("")
                Else
                    Item.SubItems.Add(Node(1))
                End If
                If Node(2) Is Nothing Then
                    Item.SubItems.Add("")
                Else
                    Item.SubItems.Add(Node(2))
                End If
                If Node(3) Is Nothing Then
                    Item.SubItems.Add("")
                Else
                    Item.SubItems.Add(Node(3))
                End If
                If Node(4) Is Nothing Then
                    Item.SubItems.Add("")
                Else
                    Item.SubItems.Add(Node(4))
                End If
                If Node(5) Is Nothing Then
                    Item.SubItems.Add("")
                Else
                    Item.SubItems.Add(Node(5))
                End If
                If Node(6) Is Nothing Then
                    Item.SubItems.Add("")
                Else
                    Item.SubItems.Add(Node(6))
                End If
                tree.Items.Add(Item)
                ' Each root's subtree is copied depth-first, so children keep their original order
                ' beneath the new item.
                For k As Integer = 0 To Node.Nodes.Count - 1
                    NodeTransTreeListViewItem(Node.Nodes(k), Item)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies one TreeList node, with the same seven-column rule as the root copy, then recurses so
    ''' the whole subtree is rebuilt under reitem. reitem itself is only appended to, never
    ''' reassigned.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(node As TreeListNode, ByRef reitem As TreeListViewItem)
        Dim StrNode As String = ""
        If node(0) Is Nothing Then
            StrNode = ""
        Else
            StrNode = node(0)
        End If
        Dim Item As TreeListViewItem = New TreeListViewItem(StrNode)
        If node(1) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(1))
        End If
        If node(2) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(2))
        End If
        If node(3) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(3))
        End If
        If node(4) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(4))
        End If
        If node(5) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(5))
        End If
        If node(6) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(6))
        End If
        ' The item is attached to its parent before its own children are added, so the recursive
        ' calls below receive a node that is already placed.
        reitem.Items.Add(Item)
        If node.Nodes.Count > 0 Then
            For i As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(i), Item)
            Next
        End If
    End Sub

    '竖向荷载修改属性
    Private Sub Treezdy_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles Treezdy.NodeMouseClick
        If TabQDItem.SelectedIndex = 2 Then
            Treezdy.SelectedNode = e.Node
        Else
            Treezdy.SelectedNode = e.Node
        End If
        ' Both branches above select the clicked node, so LoadZSData always receives the node that
        ' was clicked, together with the current m_isQDRule flag.
        LoadZSData(e.Node, Treezdy, True, m_isQDRule)
    End Sub

    ''' <summary>
    ''' 选择水平荷载形成
    ''' </summary>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Private Sub Selectzdy(node As TreeNode)
        ' Only root nodes are reset to white here; roots that have children are passed to SetColor
        ' before the chosen node is highlighted.
        For Each item As TreeNode In Treezdy.Nodes
            item.BackColor = Color.White
            If item.Nodes.Count <> 0 Then
                SetColor(item)
            End If
        Next
        Dim classnames() As String = Nothing
        Dim i = node
        i.BackColor = Color.SkyBlue
        ' A leaf contributes just its own text as the only class name; a parent has its names
        ' gathered by AddClassName.
        If i.Nodes.Count = 0 Then
            ReDim classnames(0)
            classnames(0) = i.Text
        Else
            AddClassName(i, classnames)
        End If
        '水平结果
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo(PubModule.Resources.itemOne("062"))
        Try
            If mode = 0 Then

                ' The GjView is created once and reused. Its DataInsert runs only while
                ' isswlGJFirst is True, so later selections just re-query it with new class names.
                If zdyviewObj Is Nothing Then
                    zdyviewObj = New ReportCommonLib.GjView
                    zdyviewObj.allCol = gjswlCol
                    zdyviewObj.init(TreezdyFormula, swlResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, Nothing, Nothing, Nothing, Nothing)
                    If isswlGJFirst = True Then
                        zdyviewObj.DataInsert(False, False, False, chkGirderCombine.Checked)
                        isswlGJFirst = False
                    End If
                End If
                zdyviewObj.GetGoujianResult(classnames, True, False, False, True, PubModule.Resources.itemOne("061"), False, True)
            End If

        Finally
            ' Runs in Finally, so the marquee closes even when view creation or the result query
            ' throws.
            MarqueeProgress.close()
        End Try
    End Sub

    Private Sub TreezdyFormula_BeforeExpand(sender As Object, e As BeforeExpandEventArgs) Handles TreezdyFormula.BeforeExpand

    End Sub

    Private Sub TreezdyFormula_DoubleClick(sender As Object, e As System.EventArgs) Handles TreezdyFormula.DoubleClick
        ' Only rows at Level 4 can trigger navigation. Column 6 must hold a numeric element id;
        ' blank or "-" means there is no element.
        If TreezdyFormula.Selection Is Nothing OrElse TreezdyFormula.Selection.Count = 0 Then Exit Sub
        Dim node As TreeListNode = TreezdyFormula.Selection(0)
        If node Is Nothing Then Exit Sub
        If node.Level <> 4 Then Exit Sub
        If node.Item(6) Is Nothing Then Exit Sub
        Dim column5 As String = node.Item(5)
        Dim column6 As String = node.Item(6)
        Dim elemId As Integer = 0
        If (Trim(column6) = "") Then Exit Sub
        If (Trim(column6) = "-") Then Exit Sub
        ' Implicit string-to-Integer conversion; text that is not numeric raises an exception
        ' here.
        elemId = column6
        ShowElementsCenterAndHighlight(PubModule.m_commandData.Application.ActiveUIDocument, elemId)
    End Sub

    Private Sub TreeGJFormula_DoubleClick(sender As Object, e As EventArgs) Handles TreeGJFormula.DoubleClick
        ' Same behaviour as the TreezdyFormula double-click, applied to the TreeGJFormula grid.
        If TreeGJFormula.Selection Is Nothing OrElse TreeGJFormula.Selection.Count = 0 Then Exit Sub
        Dim node As TreeListNode = TreeGJFormula.Selection(0)
        If node Is Nothing Then Exit Sub
        If node.Level <> 4 Then Exit Sub
        If node.Item(6) Is Nothing Then Exit Sub
        Dim column5 As String = node.Item(5)
        Dim column6 As String = node.Item(6)
        Dim elemId As Integer = 0
        If (Trim(column6) = "") Then Exit Sub
        If (Trim(column6) = "-") Then Exit Sub
        elemId = column6
        ShowElementsCenterAndHighlight(PubModule.m_commandData.Application.ActiveUIDocument, elemId)
    End Sub

    ''' <summary>
    ''' 选择构件后使其在三维视图中以最大范围好显示，选中对象，并使其高亮线
    ''' </summary>
    Sub ShowElementsCenterAndHighlight(ByVal uiDoc As Autodesk.Revit.UI.UIDocument, ByVal fid As Integer)
        ' Ids of zero or below are ignored without any message.
        If fid > 0 Then

            Dim elem_id As Autodesk.Revit.DB.ElementId = New Autodesk.Revit.DB.ElementId(fid)
            Dim elem_1 As Autodesk.Revit.DB.Element = uiDoc.Document.GetElement(elem_id)
            Try
                RevitLib.RevitClass.CenterInView(uiDoc, elem_1)

            Catch ex As Exception
                ' Any exception from looking up or centring the element is shown as the
                ' component-deleted prompt, and nothing else happens.
                Dim deletedPrompt As New Prompt
                deletedPrompt.ShowComponentDeletedMessage
                Return
            End Try

        End If

    End Sub
    Private Sub TreeGJFormula_BeforeExpand(sender As Object, e As BeforeExpandEventArgs) Handles TreeGJFormula.BeforeExpand

    End Sub
    Private Sub btnReportView_Click(sender As System.Object, e As System.EventArgs) Handles btnReportView.Click
        ' The export is blocked only when CheckGreen fails and CaclTJCheckDog also returns
        ' something other than 1.
        If Not CheckGreen() Then
            If LockClass.WELSAVIOLockClass.CaclTJCheckDog() <> 1 Then
                Dim msgPrompt As New Prompt()
                msgPrompt.ShowWithOutElementMessage(PubModule.isNotShowRoomStudyMSG)
                Exit Sub
            End If
        End If
        Dim ret As Boolean
        ' Only tabs 0 and 1 are checked for empty formula trees; on other tabs ret stays False and
        ' the export goes ahead.
        Select Case TabQDItem.SelectedIndex
            Case 0
                If TreeGJFormula.Nodes.Count = 0 Then
                    ret = True
                End If
            Case 1
                If TreezdyFormula.Nodes.Count = 0 Then
                    ret = True
                End If
        End Select
        If ret Then
            MsgBox(PubModule.Resources.itemOne("063"), vbOKOnly, PubModule.Resources.itemOne("016"))
            Exit Sub
        End If
        Dim data As New RoomDataExport
        data.TreeGJFormula = TreeGJFormula
        data.TreezdyFormula = TreezdyFormula
        data.TreegclswlResult = TreegclswlResult
        data.TreeQdDeResult = TreeQdDeResult
        data.index = TabQDItem.SelectedIndex
        ' The shared itemIdx array is passed as it stands, so it carries whatever positions the
        ' last depth walk left in it.
        data.itemIdx = itemIdx
        data.zsViewObj = zsViewObj
        data.Export()
    End Sub

    Private Sub TabQDItem_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TabQDItem.SelectedIndexChanged
        ' SelectedIndex is -1 when no tab is selected, so the handler returns early.
        If TabQDItem.SelectedIndex = -1 Then Return
        Select Case TabQDItem.SelectedIndex
            Case 0
            Case 1
            Case 2

        End Select
        ' On returning to tab 0, the first TreeGouJian node is reloaded and highlighted, but only
        ' if the tree has nodes.
        If TabQDItem.SelectedIndex = 0 AndAlso TreeGouJian.Nodes.Count > 0 Then
            LoadZSData(Me.TreeGouJian.Nodes(0), Me.TreeGouJian, False, False)
            Me.TreeGouJian.Nodes(0).BackColor = Color.SkyBlue
        End If

    End Sub
    ''' <summary>
    ''' 功能加载梁及水平梁水平恒荷载，属性面板
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadGCLSWL()
        ' The load flag is set before any work starts, so a load that fails partway is not retried
        ' on later calls.
        If SWLGCL_FBQDIsLoad = True Then Exit Sub
        SWLGCL_FBQDIsLoad = True
        MarqueeProgress.Start()
        Try
            MarqueeProgress.SetTipInfo(PubModule.Resources.itemOne("062"))
            Dim View As New ReportCommonLib.FbQdView
            View.init(TreegclswlResult, swlResultCol, sgqdkResultCol, Nothing)
            ' IsswlDORLETORFirst limits DataInsert to the first load; its value carries over
            ' outside this method.
            If IsswlDORLETORFirst = True Then
                View.DataInsert(False, False, False, chkGirderCombine.Checked)
                IsswlDORLETORFirst = False
            End If
            ' Builds the result tree from View.list, which holds the data filled by init and by
            ' any DataInsert above.
            View.AddDORLETORTree(View.list, True, True, False, False, True, PubModule.Resources.itemOne("061"), False, True)
        Finally
            MarqueeProgress.close()
        End Try
    End Sub

End Class
