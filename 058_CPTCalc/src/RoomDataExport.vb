' Produces document exports of tree-list result tables through SumModeReport in ExportDoc mode,
' then opens a print preview. The caller fills the public TreeList fields and sets index, which
' picks the tree to export. Each report gets a depth level: either a fixed 5, or one computed by
' GetLevel, which walks the tree using itemIdx as a per-depth cursor. The remaining routines copy
' a DevExpress TreeList, row by row and recursively, into a Windows Forms TreeListView.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Imports ReportCommonLib
Imports System.Windows.Forms
Imports System.Drawing.Printing

Public Class RoomDataExport
    ''' <summary>
    ''' 管径公式
    ''' </summary>
    ''' <remarks></remarks>
    Public TreeGJFormula As TreeList
    ''' <summary>
    '''  自定义公式
    ''' </summary>
    ''' <remarks></remarks>
    Public TreezdyFormula As TreeList

    ''' <summary>
    '''  沿程损失及局部阻力 
    ''' </summary>
    ''' <remarks></remarks>
    Public TreegclswlResult As TreeList
    ''' <summary>
    ''' 用Qd的推算法计算管道的水头损失，水流的流量为Q(L/S)
    ''' </summary>
    ''' <remarks></remarks>
    Public TreeQdDeResult As TreeList
    ''' <summary>
    ''' Six slots, one sibling cursor for each depth 0 through 5. GetLevel overwrites them on every
    ''' call.
    ''' </summary>
    Public itemIdx(5) As Integer

    ''' <summary>
    ''' Export acts only on 0 and 1, and ExpZdyExcel only on 1 and 3. Any other value makes either
    ''' call do nothing.
    ''' </summary>
    Public index As Integer = 0
    Public zsViewObj As ReportCommonLib.FjZsView = Nothing

    ''' <summary>
    ''' Both branches require zsViewObj to be set; if it is Nothing, a message is shown and nothing
    ''' is exported. The preview only opens when Init returns True.
    ''' </summary>
    Public Sub Export()
        Dim print As New PrintDocument
        Dim report As New SumModeReport
        If index = 1 Then '自定义公式
            If zsViewObj Is Nothing Then
                MsgBox("请先创建自定义公式视图。", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            ' The level is fixed at 5 here rather than taken from the tree's expansion state.
            If report.Init(TreezdyFormula, print, 5, "公式选择",
                           TreezdyFormula.Columns, False,
                           False, -1, ReportBaseClass.ReportMode.ExportDoc) = True Then
                report.PreviewPrint()
            End If
        ElseIf index = 0 Then '管径公式选择
            If zsViewObj Is Nothing Then
                MsgBox("请先创建管径公式视图。", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            If report.Init(TreeGJFormula, print, 5, "管径公式",
                           TreeGJFormula.Columns, False,
                           False, -1, ReportBaseClass.ReportMode.ExportDoc) = True Then
                report.PreviewPrint()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column 0 becomes the item text. Only visible columns from 1 onward become subitems, so
    ''' hidden columns are dropped and later cells shift left. Nothing or DBNull cells become "".
    ''' Because tlv is ByRef and replaced with a new view, the caller's variable receives the
    ''' result.
    ''' </summary>
    Private Sub TransformTreeListToTreeListView(ByVal tl As TreeList, ByRef tlv As TreeListView)
        tlv = New TreeListView
        ' SortOrder.None keeps rows in the source tree's order.
        tlv.Items.SortOrder = SortOrder.None
        If Not tl Is Nothing Then
            For i As Integer = 0 To tl.Nodes.Count - 1 Step 1
                Dim node As TreeListNode = tl.Nodes.Item(i)
                Dim lvti As TreeListViewItem = Nothing
                Dim tmpStr As String = ""
                If node.Item(0) Is Nothing OrElse IsDBNull(node.Item(0)) Then
                    tmpStr = ""
                Else
                    tmpStr = node.Item(0)
                End If
                lvti = New TreeListViewItem(tmpStr)
                If tl.Columns.Count > 1 Then
                    For j As Integer = 1 To tl.Columns.Count - 1 Step 1
                        If tl.Columns.Item(j).Visible = True Then
                            If Not node.Item(j) Is Nothing AndAlso Not IsDBNull(node.Item(j)) Then
                                lvti.SubItems.Add(node.Item(j))
                            Else
                                lvti.SubItems.Add("")
                            End If
                        End If
                    Next
                End If
                tlv.Items.Add(lvti)
                ' Each root's descendants are attached under its new item by
                ' TransformTreeListNode, which recurses to any depth.
                For k As Integer = 0 To node.Nodes.Count - 1 Step 1
                    TransformTreeListNode(node.Nodes.Item(k), lvti)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the same visible-column and null rules as the root rows, reading columns through
    ''' node.TreeList. The new item is added under tlvItem, and the call then recurses into this
    ''' node's children.
    ''' </summary>
    Private Sub TransformTreeListNode(ByVal node As TreeListNode, ByRef tlvItem As TreeListViewItem)
        Dim tmpStr As String = ""
        If node.Item(0) Is Nothing OrElse IsDBNull(node.Item(0)) Then
            tmpStr = ""
        Else
            tmpStr = node.Item(0)
        End If
        Dim lvty As New TreeListViewItem(tmpStr)
        If node.TreeList.Columns.Count > 1 Then
            For j As Integer = 1 To node.TreeList.Columns.Count - 1 Step 1
                If node.TreeList.Columns.Item(j).Visible Then
                    If node.Item(j) Is Nothing OrElse IsDBNull(node.Item(j)) Then
                        lvty.SubItems.Add("")
                    Else
                        lvty.SubItems.Add(node.Item(j))
                    End If
                End If
            Next
        End If
        tlvItem.Items.Add(lvty)

        If node.Nodes.Count > 0 Then
            For j As Integer = 0 To node.Nodes.Count - 1 Step 1
                TransformTreeListNode(node.Nodes.Item(j), lvty)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Index 3 exports the loss-calculation tree and index 1 exports the Qd tree, both with the
    ''' fixed level 5.
    ''' </summary>
    Private Sub ExpZdyExcel()
        Dim tlv As New TreeListView
        If index = 3 Then
            SWLGCL_ReportSelect(True)
        ElseIf index = 1 Then
            DORLETOR_ReportSelect(True)
        End If
    End Sub

    ''' <summary>
    ''' When bn is True, the level is 5; otherwise it comes from how far TreegclswlResult is
    ''' currently expanded.
    ''' </summary>
    Private Sub SWLGCL_ReportSelect(ByVal bn As Boolean)
        Dim print As New PrintDocument
        Dim level As Integer = 0
        Dim tlv As New TreeListView
        Dim report As New SumModeReport
        If bn Then
            level = 5
        Else
            level = GetLevel(TreegclswlResult)
        End If
        If report.Init(TreegclswlResult, print, level, "沿程/局部水力损失计算",
                       TreegclswlResult.Columns, False,
                       False, -1, ReportBaseClass.ReportMode.ExportDoc) = True Then
            report.PreviewPrint()
        End If
    End Sub

    ''' <summary>
    ''' Returns one more than the deepest level of any node that both has children and is expanded,
    ''' or 0 if no such node exists. Example: root A is expanded and has child B, which is collapsed
    ''' and has child C; the result is 1. If B is expanded, the result is 2.
    ''' </summary>
    Private Function GetLevel(ByVal data As TreeList) As Integer
        If data.Nodes.Count = 0 Then
            Return 0
        End If
        ' Depth-first pre-order walk over every node, including those under collapsed parents.
        ' itemIdx(d) holds the current node's position among its siblings at depth d.
        Dim node As TreeListNode = data.Nodes.Item(0)
        Dim level As Integer = 0
        itemIdx(node.Level) = 0
        Do While True
            ' The level <= node.Level test makes level a running maximum, so it never decreases.
            If node.Nodes.Count <> 0 AndAlso node.Expanded AndAlso level <= node.Level Then
                level = node.Level + 1
            End If
            ' Always descend first, resetting the cursor for the child's depth to 0.
            If node.Nodes.Count > 0 Then
                node = node.Nodes.Item(0)
                itemIdx(node.Level) = 0
            Else
                Dim pNode As TreeListNode = node.ParentNode
                ' Climb while the node is the last child of its parent, so the walk resumes at the
                ' nearest ancestor that still has a next sibling.
                While node.Level <> 0 AndAlso itemIdx(node.Level) = pNode.Nodes.Count - 1
                    node = pNode
                    pNode = node.ParentNode
                End While
                If node.Level = 0 Then
                    ' Stop after the last root's subtree; otherwise move on to the next root.
                    If itemIdx(0) = data.Nodes.Count - 1 Then
                        Exit Do
                    End If
                    itemIdx(0) += 1
                    node = data.Nodes.Item(itemIdx(0))
                Else
                    ' Advance to the next sibling under the same parent.
                    itemIdx(node.Level) += 1
                    node = pNode.Nodes.Item(itemIdx(node.Level))
                End If
            End If
        Loop
        Return level
    End Function

    ''' <summary>
    ''' Reads exactly cells 0 to 6 of each node, whatever the column count or visibility. Cell 0 is
    ''' the text and cells 1 to 6 are six subitems. Only Nothing is mapped to "", not DBNull. The
    ''' tree parameter is replaced with a new view.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(ByVal treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As System.Windows.Forms.TreeListView)
        tree = New System.Windows.Forms.TreeListView
        tree.Items.SortOrder = SortOrder.None
        If Not treelist Is Nothing Then
            For i As Integer = 0 To treelist.Nodes.Count - 1
                Dim node As TreeListNode = treelist.Nodes(i)
                Dim re As System.Windows.Forms.TreeListViewItem
                Dim str As String = ""
                If node(0) Is Nothing Then
                    str = ""
                Else
                    str = node(0)
                End If
                re = New System.Windows.Forms.TreeListViewItem(str)
                If node(1) Is Nothing Then
                    re.SubItems.Add("")
                Else
                    re.SubItems.Add(node(1))
                End If
                If node(2) Is Nothing Then
                    re.SubItems.Add("")
                Else
                    re.SubItems.Add(node(2))
                End If
                If node(3) Is Nothing Then
                    re.SubItems.Add("")
                Else
                    re.SubItems.Add(node(3))
                End If
                If node(4) Is Nothing Then
                    re.SubItems.Add("")
                Else
                    re.SubItems.Add(node(4))
                End If
                If node(5) Is Nothing Then
                    re.SubItems.Add("")
                Else
                    re.SubItems.Add(node(5))
                End If
                If node(6) Is Nothing Then
                    re.SubItems.Add("")
                Else
                    re.SubItems.Add(node(6))
                End If
                tree.Items.Add(re)
                ' Children are copied recursively by NodeTransTreeListViewItem.
                For j As Integer = 0 To node.Nodes.Count - 1
                    NodeTransTreeListViewItem(node.Nodes(j), re)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' 将TreeList的节点Node转换为TreeListView的子Item
    ''' </summary>
    ''' <param name="node">TreeList的节点Node</param>
    ''' <param name="reitem">TreeListView的子Item</param>
    ''' <remarks></remarks>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As TreeListNode, ByRef reitem As TreeListViewItem)
        ' Uses the same seven-cell layout as TreeListTransTreeListView, so items at every depth
        ' have matching subitem counts.
        Dim str As String = ""
        If node(0) Is Nothing Then
            str = ""
        Else
            str = node(0)
        End If
        Dim item As New TreeListViewItem(str)
        If node(1) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(1))
        End If
        If node(2) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(2))
        End If
        If node(3) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(3))
        End If
        If node(4) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(4))
        End If
        If node(5) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(5))
        End If
        If node(6) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(6))
        End If
        ' The copy is attached under reitem before the recursion, so child items nest under it.
        reitem.Items.Add(item)
        If node.Nodes.Count > 0 Then
            For j As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes.Item(j), item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as SWLGCL_ReportSelect, applied to TreeQdDeResult: bn True fixes the level at
    ''' 5, otherwise GetLevel measures the expanded depth.
    ''' </summary>
    Private Sub DORLETOR_ReportSelect(ByVal bn As Boolean)
        Dim print As New PrintDocument
        Dim level As Integer = 0
        Dim report As New SumModeReport
        If bn Then
            level = 5
        Else
            level = GetLevel(TreeQdDeResult)
        End If
        If report.Init(TreeQdDeResult, print, level, "用Qd的推算法计算管道的水头损失", TreeQdDeResult.Columns, False, False, -1, ReportBaseClass.ReportMode.ExportDoc) = True Then
            report.PreviewPrint()
        End If
    End Sub


End Class
