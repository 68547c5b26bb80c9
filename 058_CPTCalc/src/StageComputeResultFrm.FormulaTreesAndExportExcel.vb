' Walks DevExpress TreeList and TreeListView header trees to measure their depth, and copies a
' TreeList into a TreeListView with seven columns per row. It also handles the work-condition
' tree, the double-click formula trees, report export and tab switching for the stage result form.
' The three depth functions share the itemIdx array field as a per-level sibling cursor, and the
' export hands that same array to StageDataExport. Selectzdy builds zdyviewObj on first use and
' inserts its data only while isswlGJFirst is still set, so later selections reuse the loaded
' view.
#Region "引用"

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports BaseControlLib.Progress
Imports CommonLib
Imports CommonLib.Common
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports LockClass
Imports ProjectXmlAndImge
Imports RevitGeometryLib
Imports RevitLib
Imports TJReportData
#End Region

Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

#Region "属性"

#Region "treeListView层级"

    '获取treeListview表头层级
    Private Function GetMasLevel(ByVal data As TreeListView) As Integer
        ' Runs a depth-first walk without recursion and returns the highest Level of any node that
        ' has children and is expanded. The result is that node's Level, not Level + 1. For
        ' example, a root whose expanded child at Level 1 has children returns 1. Collapsed
        ' branches are still walked, because descent checks only ChildrenCount.
        If data.ItemsCount = 0 Then Return 0
        Dim node As TreeListViewItem = data.Items(0)
        Dim level As Integer = 0 '当前表头深度，即层级

        ' itemIdx(k) holds the position of the current node among its siblings at depth k, so the
        ' array must be longer than the deepest Level in the tree.
        itemIdx(node.Level) = 0
        While (True)
            If node.Items.Count <> 0 AndAlso node.IsExpanded Then
                If level < node.Level Then
                    level = node.Level
                End If
            End If
            If node.ChildrenCount > 0 Then
                node = node.Items(0)
                itemIdx(node.Level) = 0
            Else
                ' A leaf was reached, so this climbs to find the next unvisited node. While the
                ' current node is the last of its siblings it steps up to the parent. At Level 0
                ' it either moves to the next root or, after the last root, returns the result.
                Dim pnode As TreeListViewItem = node.Parent
                While (True)
                    If node.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            Return level
                        Else
                            itemIdx(0) += 1
                            node = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If
                    If itemIdx(node.Level) = pnode.Items.Count - 1 Then
                        node = pnode
                        pnode = node.Parent
                    Else
                        itemIdx(node.Level) += 1
                        node = pnode.Items(itemIdx(node.Level)) '依然没有子节点的父节点的兄弟节点
                        Exit While
                    End If

                End While
            End If
        End While
        Return level

    End Function

    ''' <summary>
    ''' Returns the header depth as Level + 1 of the deepest expanded node that has children. For
    ''' example, one expanded root with an expanded child that holds a leaf gives max(0 + 1, 1 + 1)
    ''' = 2. An empty tree or a tree of only leaves gives 0.
    ''' </summary>
    Private Function GetLevel(ByVal data As TreeList) As Integer
        If data.Nodes.Count = 0 Then Return 0
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes.Item(0)
        Dim level As Integer = 0 '当前表头深度，即层级

        itemIdx(node.Level) = 0
        While (True)
            If node.Nodes.Count <> 0 AndAlso node.Expanded Then
                If level <= node.Level Then
                    level = node.Level + 1
                End If
            End If
            If node.Nodes.Count > 0 Then
                node = node.Nodes(0)
                itemIdx(node.Level) = 0
            Else
                ' ParentNode is Nothing for a root, but the Level = 0 branch below handles roots
                ' before pnode is used.
                Dim pnode As DevExpress.XtraTreeList.Nodes.TreeListNode = node.ParentNode
                While (True)
                    If node.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            Return level
                        Else
                            itemIdx(0) += 1
                            node = data.Nodes.Item(itemIdx(0))
                            Exit While
                        End If
                    End If
                    If itemIdx(node.Level) = pnode.Nodes.Count - 1 Then
                        node = pnode
                        pnode = node.ParentNode
                    Else
                        itemIdx(node.Level) += 1
                        node = pnode.Nodes(itemIdx(node.Level)) '依然没有子节点的父节点的兄弟节点
                        Exit While
                    End If

                End While
            End If
        End While
        Return level

    End Function

    '获取treeListview表头层级
    Private Function GetLevel(ByVal data As TreeListView) As Integer
        ' Uses the same walk and Level + 1 rule as the TreeList overload, but ignores IsExpanded.
        ' Every node with items counts, so a root with one leaf child returns 1 whether or not it
        ' is expanded.
        If data.ItemsCount = 0 Then Return 0
        Dim node As TreeListViewItem = data.Items(0)
        Dim level As Integer = 0 '当前表头深度，即层级

        itemIdx(node.Level) = 0
        While (True)
            If node.Items.Count <> 0 Then
                If level <= node.Level Then
                    level = node.Level + 1
                End If
            End If
            If node.ChildrenCount > 0 Then
                node = node.Items(0)
                itemIdx(node.Level) = 0
            Else
                Dim pnode As TreeListViewItem = node.Parent
                While (True)
                    If node.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            Return level
                        Else
                            itemIdx(0) += 1
                            node = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If
                    If itemIdx(node.Level) = pnode.Items.Count - 1 Then
                        node = pnode
                        pnode = node.Parent
                    Else
                        itemIdx(node.Level) += 1
                        node = pnode.Items(itemIdx(node.Level)) '依然没有子节点的父节点的兄弟节点
                        Exit While
                    End If

                End While
            End If
        End While
        Return level

    End Function

    ''' <summary>
    ''' Always assigns a fresh TreeListView to tree, even when treelist is Nothing, so the caller
    ''' gets an empty view rather than its old one. Column 0 becomes the item text and columns 1 to
    ''' 6 become sub-items, with a null cell turned into "". Deeper nodes are added by
    ''' NodeTransTreeListViewItem.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(ByVal treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As TreeListView)
        tree = New TreeListView
        ' SortOrder.None keeps the items in the same order as the source nodes.
        tree.Items.SortOrder = SortOrder.None
        If treelist Is Nothing Then Exit Sub
        For i As Integer = 0 To treelist.Nodes.Count - 1
            Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes(i)

            Dim text As String = ""
            If node(0) Is Nothing Then
                text = ""
            Else
                ' The cell value is converted implicitly to String here and for each sub-item
                ' below.
                text = node(0)
            End If
            Dim topItem As TreeListViewItem = New TreeListViewItem(text)
            If node(1) Is Nothing Then
                topItem.SubItems.Add("")
            Else
                topItem.SubItems.Add(node(1))
            End If
            If node(2) Is Nothing Then
                topItem.SubItems.Add("")
            Else
                topItem.SubItems.Add(node(2))
            End If
            If node(3) Is Nothing Then
                topItem.SubItems.Add("")
            Else
                topItem.SubItems.Add(node(3))
            End If
            If node(4) Is Nothing Then
                topItem.SubItems.Add("")
            Else
                topItem.SubItems.Add(node(4))
            End If
            If node(5) Is Nothing Then
                topItem.SubItems.Add("")
            Else
                topItem.SubItems.Add(node(5))
            End If
            If node(6) Is Nothing Then
                topItem.SubItems.Add("")
            Else
                topItem.SubItems.Add(node(6))
            End If

            ' The top item is added before its children are converted, so each recursive call
            ' attaches to an item already in the tree.
            tree.Items.Add(topItem)
            For j As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(j), topItem)
            Next

        Next
    End Sub

    ''' <summary>
    ''' Recursively copies one node and its whole subtree under reitem, using the same seven-column
    ''' layout as TreeListTransTreeListView. reitem is only read and never reassigned, so the ByRef
    ''' has no effect on the caller.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef reitem As TreeListViewItem)

        Dim text As String = ""
        If node(0) Is Nothing Then
            text = ""
        Else
            text = node(0)
        End If
        Dim topItem As TreeListViewItem = New TreeListViewItem(text)
        If node(1) Is Nothing Then
            topItem.SubItems.Add("")
        Else
            topItem.SubItems.Add(node(1))
        End If
        If node(2) Is Nothing Then
            topItem.SubItems.Add("")
        Else
            topItem.SubItems.Add(node(2))
        End If
        If node(3) Is Nothing Then
            topItem.SubItems.Add("")
        Else
            topItem.SubItems.Add(node(3))
        End If
        If node(4) Is Nothing Then
            topItem.SubItems.Add("")
        Else
            topItem.SubItems.Add(node(4))
        End If
        If node(5) Is Nothing Then
            topItem.SubItems.Add("")
        Else
            topItem.SubItems.Add(node(5))
        End If
        If node(6) Is Nothing Then
            topItem.SubItems.Add("")
        Else
            topItem.SubItems.Add(node(6))
        End If

        ' The new item is attached to its parent before the recursion, so each child call receives
        ' topItem as its own parent.
        reitem.Items.Add(topItem)
        If node.Nodes.Count > 0 Then
            For j As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(j), topItem)
            Next
        End If

    End Sub

#End Region

#End Region

#Region "自定义工况选择"

    Private Sub Treezdy_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvSwl.NodeMouseClick


    End Sub
    ''' <summary>
    ''' Clears the previous highlight, marks the clicked node sky blue and collects the names to
    ''' query. A leaf sends only its own text. A node with children has its names gathered by
    ''' AddClassName. The result is then loaded into tlSwlMx through zdyviewObj, but only when mode
    ''' is 0.
    ''' </summary>
    Private Sub Selectzdy(ByVal node As TreeNode)
        ' Each root is reset to white here, and SetColor is called only for roots that have
        ' children.
        For i As Integer = 0 To tvSwl.Nodes.Count - 1
            Dim Onode As TreeNode = tvSwl.Nodes.Item(i)
            Onode.BackColor = System.Drawing.Color.White
            If Onode.Nodes.Count <> 0 Then
                SetColor(Onode)
            End If
        Next
        Dim items() As String = Nothing
        Dim _node As TreeNode = node
        _node.BackColor = System.Drawing.Color.SkyBlue
        If _node.Nodes.Count = 0 Then
            ReDim items(0)
            items(0) = _node.Text
        Else
            AddClassName(_node, items)
        End If

        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("处理数据中，请稍后!")

        Try
            If mode = 0 Then
                ' The view object is created and initialized against tlSwlMx once and then reused.
                ' DataInsert runs only on that first creation while isswlGJFirst is True, and the
                ' flag is then cleared so the data is not inserted twice.
                If zdyviewObj Is Nothing Then
                    zdyviewObj = New StageView
                    zdyviewObj.allCol = gjswlCol
                    zdyviewObj.init(tlSwlMx, gjQdDeList, swlResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                    If isswlGJFirst = True Then
                        zdyviewObj.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                        isswlGJFirst = False
                    End If

                End If

                zdyviewObj.GetGoujianResult(items, True, False, False, True)
            End If
        Finally
            ' The marquee progress is closed in Finally, so it is dismissed even when loading
            ' throws.
            MarqueeProgress.close()
        End Try
    End Sub

    Private Sub TreezdyFormula_BeforeExpand(sender As Object, e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles tlSwlMx.BeforeExpand

    End Sub

    ''' <summary>
    ''' Only rows at Level 3 respond. Column 6 holds an element id as text. A blank value or the
    ''' literal "手工起点" is skipped, and any other value is converted with CInt and centered in the
    ''' active Revit view.
    ''' </summary>
    Private Sub TreezdyFormula_DoubleClick(sender As Object, e As EventArgs) Handles tlSwlMx.DoubleClick
        If tlSwlMx.Selection Is Nothing OrElse tlSwlMx.Selection.Count = 0 Then Exit Sub
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = tlSwlMx.Selection.Item(0)
        If node Is Nothing Then Exit Sub
        If node.Level = 3 Then


            If node(6) Is Nothing = False Then
                Dim FP As String = node(5)
                Dim SG As String = node(6)

                Dim sgId As Integer = 0
                If Trim(SG) = "" OrElse Trim(SG) = "手工起点" Then

                Else
                    sgId = CInt(SG)
                    ShowElementsCenterAndHighlight(m_commandData.Application.ActiveUIDocument, sgId)
                End If

            End If

        End If
    End Sub

#End Region

#Region "分析计算式"

    ''' <summary>
    ''' Applies the same Level 3 rule as the custom tree: column 6 is read as an element id and
    ''' centered, and blank or "手工起点" values are ignored.
    ''' </summary>
    Private Sub TreeGJFormula_DoubleClick(sender As Object, e As EventArgs) Handles tlQddeMx.DoubleClick
        If tlQddeMx.Selection Is Nothing OrElse tlQddeMx.Selection.Count = 0 Then Exit Sub
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = tlQddeMx.Selection.Item(0)
        If node Is Nothing Then Exit Sub
        If node.Level = 3 Then

            If node(6) Is Nothing = False Then
                Dim FP As String = node(5)
                Dim SG As String = node(6)

                Dim sgId As Integer = 0
                If Trim(SG) = "" OrElse Trim(SG) = "手工起点" Then

                Else
                    sgId = CInt(SG)
                    ShowElementsCenterAndHighlight(m_commandData.Application.ActiveUIDocument, sgId)
                End If


            End If

        End If
    End Sub

    ''' <summary>
    ''' Ids of zero or less are ignored. GetElement can return Nothing for an id that no longer
    ''' resolves to an element. Any exception raised while centering is shown to the user as the
    ''' component-deleted message instead of propagating.
    ''' </summary>
    Public Sub ShowElementsCenterAndHighlight(uiDoc As UIDocument, fid As Integer)
        If fid <= 0 Then Exit Sub
        Dim elementId As New ElementId(fid)

        Dim fe As Element = uiDoc.Document.GetElement(elementId)
        Try
            RevitLib.RevitClass.CenterInView(uiDoc, fe)

        Catch ex As Exception
            Dim msgPrompt As New Prompt
            msgPrompt.ShowComponentDeletedMessage()
        End Try

    End Sub

    Private Sub TreeGJFormula_BeforeExpand(sender As Object, e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles tlQddeMx.BeforeExpand


    End Sub

#End Region

#Region "导出报表"

    ''' <summary>
    ''' Export continues only when CaclTJCheckDog returns exactly 1, and it is refused when the tree
    ''' for the selected tab has no nodes. The tab indexes map as follows: 0 is tlSwlMx, 1 is
    ''' tlSwlHz, 2 is tlQddeMx, 3 is tlQddeHz, 4 is tlSwlRationHZ and 5 is tlQDDERationHZ. Any other
    ''' index is never treated as empty.
    ''' </summary>
    Private Sub btnExportExcel_Click(sender As Object, e As EventArgs) Handles btnExportExcel.Click
        If WELSAVIOLockClass.CaclTJCheckDog() <> 1 Then
            Dim msgPrompt As New Prompt
            msgPrompt.ShowWithOutElementMessage(isNotShowStageStudyMSG)
            Exit Sub
        End If
        Dim isempty As Boolean = False
        Select Case TabQDItem.SelectedIndex
            Case 2
                If tlQddeMx.Nodes.Count = 0 Then isempty = True
            Case 3
                If tlQddeHz.Nodes.Count = 0 Then isempty = True
            Case 0
                If tlSwlMx.Nodes.Count = 0 Then isempty = True
            Case 1
                If tlSwlHz.Nodes.Count = 0 Then isempty = True
            Case 4
                If tlSwlRationHZ.Nodes.Count = 0 Then isempty = True
            Case 5
                If tlQDDERationHZ.Nodes.Count = 0 Then isempty = True
        End Select
        If isempty Then
            MsgBox("非法操作！请生成数据后再导出！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        ' All six trees are passed, not just the visible one. The selected index tells the
        ' exporter which tree to use, and the form's own itemIdx array and both view objects are
        ' shared with it.
        Dim dataExport As New StageDataExport
        dataExport.tlQddeMx = tlQddeMx
        dataExport.tlSwlMx = tlSwlMx
        dataExport.tlSwlHz = Me.tlSwlHz
        dataExport.tlQddeHz = Me.tlQddeHz
        dataExport.tlQDDERationHz = Me.tlQDDERationHZ
        dataExport.tlSwlRationHz = Me.tlSwlRationHZ
        dataExport.index = Me.TabQDItem.SelectedIndex
        dataExport.itemIdx = itemIdx
        dataExport.gjviewObj = gjviewObj
        dataExport.zdyviewObj = zdyviewObj
        dataExport.Export()
    End Sub

#End Region

#Region "计算结果 页面"

    ''' <summary>
    ''' Calls SetPageVisible first, then loads the data for the chosen tab, then refreshes the
    ''' ration-filtered data. Tab 1 and tab 3 load their summaries. Tabs 0 and 2 load stage data for
    ''' the selected stage type, with blIsSWL set to True for tab 0 and False for tab 2.
    ''' </summary>
    Private Sub TabQDItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabQDItem.SelectedIndexChanged
        If TabQDItem.SelectedIndex = -1 Then Exit Sub

        SetPageVisible()
        Select Case TabQDItem.SelectedIndex
            Case 1
                LoadGCLSWL()
            Case 0, 2
                ' With no stage type selected, tabs 0 and 2 return here, so LoadRationFilteredData
                ' is not called for them.
                If Me.tvStageTypeName.SelectedNode Is Nothing Then Exit Sub
                Dim blIsSWL As Boolean = False
                If TabQDItem.SelectedIndex = 2 Then
                    blIsSWL = False
                ElseIf TabQDItem.SelectedIndex = 0 Then
                    blIsSWL = True
                End If
                LoadStageData(Me.tvStageTypeName.SelectedNode, Me.tvStageTypeName, blIsSWL)
        End Select
        Select Case TabQDItem.SelectedIndex
            Case 3
                LoadGCLQDDE()
        End Select
        Select Case TabQDItem.SelectedIndex
            Case 2
            Case Else
        End Select
        ' This runs for every other index, including 1 and 3, after that tab's own load has
        ' finished.
        LoadRationFilteredData()
    End Sub

#End Region

End Class
