' Shows room-calculation quantity tables as print previews built by ReportCommonLib.SumModeReport.
' The caller fills the four TreeList fields, and zsViewObj for detail tables, before showing the
' dialog. btnExport_Click validates the chosen options and checks that the matching tree has
' nodes. SetIndex then encodes the choice into index, which ExpExcel (detail tables) and
' ExpZdyExcel (summary tables) read to pick the tree and title. GetLevel walks a tree using
' itemIdx as a per-level position stack, and the remaining methods copy a DevExpress TreeList into
' a nested TreeListView.
Imports DevExpress.XtraTreeList
Imports ReportCommonLib
Imports System.Drawing.Printing
Public Class ExportRoomCalcExcel

    Public TreeGJFormula As TreeList
    Public TreezdyFormula As TreeList
    Public TreegclswlResult As TreeList
    Public TreeQdDeResult As TreeList
    ''' <summary>
    ''' Scratch position stack for GetLevel: slot n holds the sibling index of the node currently
    ''' visited at level n. With upper bound 5 it has slots for levels 0 through 5.
    ''' </summary>
    Public itemIdx(5) As Int32
    ''' <summary>
    ''' Written by SetIndex: 0 = chkDetail with rbtQDDE, 1 = chkColl with rbtQDDE, 2 = chkDetail
    ''' with rbtItem, 3 = chkColl with rbtItem. If neither radio button is checked, the previous
    ''' value is kept.
    ''' </summary>
    Public index As Int32 = 0
    ''' <summary>
    ''' Must be non-null before ExpExcel builds a detail table; otherwise the user is prompted and
    ''' nothing is exported.
    ''' </summary>
    Public zsViewObj As FjZsView = Nothing

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub ExportRoomCalcExcel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Defaults to the item-based detail table.
        rbtItem.Checked = True
        chkDetail.Checked = True
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        ' At least one table type must be chosen before anything runs.
        If chkColl.Checked = False AndAlso chkDetail.Checked = False Then
            MessageBox.Show("请选择数量表类别", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If rbtItem.Checked Then
            ' If both boxes are ticked, the summary table wins because the detail branch is an
            ' ElseIf, so one click produces at most one report.
            If chkColl.Checked Then
                If TreegclswlResult Is Nothing OrElse TreegclswlResult.Nodes.Count = 0 Then
                    MessageBox.Show("数据为空，请先导入数据!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                '导出单项汇总 工程量数量汇总表
                ExpZdyExcel()
            ElseIf chkDetail.Checked Then
                If TreezdyFormula Is Nothing OrElse TreezdyFormula.Nodes.Count = 0 Then
                    MessageBox.Show("数据为空，请先导入数据!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                '导出单项汇总 工程量数量表
                ExpExcel()
            End If
        End If
        ' Tested separately from rbtItem. If neither radio button is checked, no export runs, but
        ' the dialog still closes below.
        If rbtQDDE.Checked Then
            If chkColl.Checked Then
                If TreeQdDeResult Is Nothing OrElse TreeQdDeResult.Nodes.Count = 0 Then
                    MessageBox.Show("数据为空，请先导入数据!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                '导出清单定额汇总 工程量数量汇总表
                ExpZdyExcel()
            ElseIf chkDetail.Checked Then
                If TreeGJFormula Is Nothing OrElse TreeGJFormula.Nodes.Count = 0 Then
                    MessageBox.Show("数据为空，请先导入数据!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                '导出清单定额汇总 工程量数量表
                ExpExcel()
            End If

        End If
        ' The empty-data returns above skip this line, leaving the dialog open so the user can
        ' change the selection.
        Close()
    End Sub


    ''' <summary>
    ''' Builds the detail quantity table. index 2 uses TreezdyFormula and index 0 uses
    ''' TreeGJFormula, both at level 5. Any other index does nothing.
    ''' </summary>
    Private Sub ExpExcel()
        SetIndex()
        Dim print As New PrintDocument
        Dim sumObj As New ReportCommonLib.SumModeReport
        If index = 2 Then
            If zsViewObj Is Nothing Then
                MsgBox("请先计算房间楼面!", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            ' Each call gets a fresh PrintDocument, and the preview opens only when Init returns
            ' True.
            If sumObj.Init(Me.TreezdyFormula, print, 5, "工程量数量表", TreezdyFormula.Columns, _
             False, False, -1, ReportCommonLib.SumModeReport.ReportMode.aogment) = True Then
                sumObj.PreviewPrint()
            End If

        ElseIf index = 0 Then
            If zsViewObj Is Nothing Then
                MsgBox("请先计算房间楼面!", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            If sumObj.Init(Me.TreeGJFormula, print, 5, "工程量数量表", TreeGJFormula.Columns, _
            False, False, -1, ReportCommonLib.SumModeReport.ReportMode.aogment) = True Then
                sumObj.PreviewPrint()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies the top-level nodes of tl into tlv. Column 0 becomes the item text and later columns
    ''' become subitems, with null cells turned into empty strings. Child nodes are handed to
    ''' TransformTreeListNode. Nothing happens if either argument is null or tl has no nodes.
    ''' </summary>
    Private Sub TransformTreeListToTreeListView(ByVal tl As TreeList, ByRef tlv As TreeListView)
        If Not tl Is Nothing AndAlso tl.Nodes.Count <> 0 AndAlso Not tlv Is Nothing Then
            Dim colCount As Int32 = tl.Columns.Count
            Dim rowIdx As Int32 = 0
            While rowIdx <= tl.Nodes.Count - 1
                Dim tlvItem As TreeListViewItem = Nothing
                If colCount > 0 Then
                    If Not tl.Nodes(rowIdx).Item(0) Is Nothing Then
                        tlvItem = tlv.Items.Add(tl.Nodes(rowIdx).Item(0).ToString)
                    Else
                        tlvItem = tlv.Items.Add("")
                    End If
                End If
                ' Subitems and child nodes are added only when there are at least two columns, so
                ' a single-column tree yields only flat top-level items.
                If colCount > 1 Then
                    Dim colIdx As Int32 = 1
                    While colIdx <= colCount - 1
                        If Not tl.Nodes(rowIdx).Item(colIdx) Is Nothing Then
                            tlvItem.SubItems.Add(tl.Nodes(rowIdx).Item(colIdx))
                        Else
                            tlvItem.SubItems.Add("")
                        End If
                        colIdx = colIdx + 1
                    End While

                    If tl.Nodes(rowIdx).Nodes.Count > 0 Then
                        Dim childItemidx As Int32 = 0
                        While childItemidx <= tl.Nodes(rowIdx).Nodes.Count - 1
                            TransformTreeListNode(colCount, tl.Nodes(rowIdx).Nodes(childItemidx), tlvItem)
                            childItemidx = childItemidx + 1
                        End While
                    End If
                End If
                rowIdx = rowIdx + 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' Recursively adds tlNode under tlvItem as a new child item, then repeats the same steps for
    ''' tlNode's own children beneath that new item.
    ''' </summary>
    Private Sub TransformTreeListNode(ByVal columnCount As Integer, ByVal tlNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef tlvItem As TreeListViewItem)
        Dim listViewItem As TreeListViewItem = Nothing
        If columnCount > 0 Then
            If Not tlNode.Item(0) Is Nothing Then
                listViewItem = tlvItem.Items.Add(tlNode.Item(0))
            Else
                listViewItem = tlvItem.Items.Add("")
            End If
        End If
        Dim j As Integer = 1
        If columnCount > 1 Then
            While j <= columnCount - 1
                ' Column 6 is skipped for nodes at level 4. For example, with 8 columns a level-4
                ' row gets subitems from columns 1 to 5 and 7, one fewer than the other rows.
                If tlNode.Level <> 4 OrElse j <> 6 Then
                    If Not tlNode.Item(j) Is Nothing Then
                        listViewItem.SubItems.Add(tlNode.Item(j).ToString)
                    Else
                        listViewItem.SubItems.Add("")
                    End If
                End If
                j = j + 1
            End While
            ' As in the top-level routine, children are descended into only when there are two or
            ' more columns.
            If tlNode.Nodes.Count > 0 Then
                Dim i As Integer = 0
                While i <= tlNode.Nodes.Count - 1
                    Me.TransformTreeListNode(columnCount, tlNode.Nodes(i), listViewItem)
                    i += 1
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the summary table: index 3 uses the item tree and index 1 uses the TreeQdDeResult
    ''' tree. Any other index does nothing.
    ''' </summary>
    Private Sub ExpZdyExcel()
        SetIndex()
        Dim treelist As New TreeListView
        If index = 3 Then
            SWLGCL_ReportSelect(True)
        ElseIf index = 1 Then
            DORLETOR_ReportSelect(True)
        End If
    End Sub

    ''' <summary>
    ''' Maps the check-box and radio-button state to index. chkColl is tested first, matching the
    ''' precedence used in btnExport_Click.
    ''' </summary>
    Private Sub SetIndex()
        If chkColl.Checked Then
            If rbtItem.Checked Then
                index = 3
            ElseIf rbtQDDE.Checked Then
                index = 1
            End If
        ElseIf chkDetail.Checked Then
            If rbtItem.Checked Then
                index = 2
            ElseIf rbtQDDE.Checked Then
                index = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Previews the summary table for TreegclswlResult.
    ''' </summary>
    Private Sub SWLGCL_ReportSelect(ByVal bn As Boolean)
        Dim printdoc As New PrintDocument
        Dim level As Int32 = 0
        Dim sumReport As New ReportCommonLib.SumModeReport
        ' With bn True the report depth is fixed at 5. Otherwise it follows how many levels are
        ' currently expanded, as computed by GetLevel.
        If bn = True Then
            level = 5
        Else
            level = GetLevel(TreegclswlResult)
        End If

        If sumReport.Init(Me.TreegclswlResult, printdoc, level, "数量汇总表", TreegclswlResult.Columns, _
            False, False, -1, ReportCommonLib.SumModeReport.ReportMode.aogment) = True Then
            sumReport.PreviewPrint()
        End If
    End Sub
    ''' <summary>
    ''' Returns how many tree levels are open: the largest Level+1 among expanded nodes that have
    ''' children, or 0 if there are no nodes or none is expanded. It visits every node depth-first,
    ''' including those under collapsed nodes. Example: root A is expanded, its child A1 is expanded
    ''' with leaf A1a, and root B is collapsed. A gives 1, A1 gives 2, so the result is 2.
    ''' </summary>
    Private Function GetLevel(ByVal data As TreeList) As Int32
        Dim num As Int32 = 0
        If data.Nodes.Count = 0 Then
            num = 0
        Else
            Dim treelistnode As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes.Item(0)
            Dim leafCount As Int32 = 0
            Me.itemIdx(treelistnode.Level) = 0
            Do
                ' Only raises leafCount, so the deepest expanded level seen so far is kept.
                If treelistnode.Nodes.Count <> 0 AndAlso treelistnode.Expanded AndAlso leafCount <= treelistnode.Level Then
                    leafCount = treelistnode.Level + 1
                End If
                ' Descend to the first child and reset that level's position to 0.
                If treelistnode.Nodes.Count > 0 Then
                    treelistnode = treelistnode.Nodes.Item(0)
                    Me.itemIdx(treelistnode.Level) = 0
                Else
                    ' On a leaf, climb until an ancestor level still has an unvisited sibling.
                    Dim treelistnode2 As DevExpress.XtraTreeList.Nodes.TreeListNode = treelistnode.ParentNode
                    While True
                        ' At root level, either finish after the last root or move to the next
                        ' root and restart the outer loop so it is evaluated.
                        If treelistnode.Level = 0 Then
                            If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                                num = leafCount
                                Return num
                            End If
                            Me.itemIdx(0) = Me.itemIdx(0) + 1
                            treelistnode = data.Nodes.Item(Me.itemIdx(0))
                            Continue Do
                        End If
                        ' An unvisited sibling remains at this level, so stop climbing.
                        If Me.itemIdx(treelistnode.Level) <> treelistnode2.Nodes.Count - 1 Then
                            Exit While
                        End If
                        treelistnode = treelistnode2
                        treelistnode2 = treelistnode.ParentNode
                    End While
                    ' Advance to the next sibling through the parent's child list, using the
                    ' incremented position.
                    Me.itemIdx(treelistnode.Level) = Me.itemIdx(treelistnode.Level) + 1
                    treelistnode = treelistnode2.Nodes.Item(Me.itemIdx(treelistnode.Level))
                End If
            Loop
        End If
        Return num
    End Function
    ''' <summary>
    ''' Rebuilds tree from treelist, with item sorting turned off so nodes keep their source order.
    ''' Columns 0 to 6 are copied for every node no matter how many columns the list has, and
    ''' children are nested through NodeTransTreeListViewItem.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(ByVal treelist As TreeList, ByRef tree As TreeListView)
        ' The caller's reference is always replaced, so a null treelist yields an empty view
        ' rather than Nothing.
        tree = New TreeListView
        tree.Items.SortOrder = SortOrder.None
        If Not treelist Is Nothing Then
            '数据行循环
            For i As Int32 = 0 To treelist.Nodes.Count - 1 Step 1
                Dim treenode As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes(i)
                Dim stco0 As String = ""
                If treenode(0) Is Nothing Then
                    stco0 = ""
                Else
                    stco0 = CStr(treenode(0))
                End If
                Dim litem As New TreeListViewItem(stco0)
                ' Null cells in columns 1 to 6 become empty strings so every item has six
                ' subitems.
                If treenode(1) Is Nothing Then
                    litem.SubItems.Add("")
                Else
                    litem.SubItems.Add(treenode(1))
                End If
                If treenode(2) Is Nothing Then
                    litem.SubItems.Add("")
                Else
                    litem.SubItems.Add(treenode(2))
                End If
                If treenode(3) Is Nothing Then
                    litem.SubItems.Add("")
                Else
                    litem.SubItems.Add(treenode(3))
                End If
                If treenode(4) Is Nothing Then
                    litem.SubItems.Add("")
                Else
                    litem.SubItems.Add(treenode(4))
                End If
                If treenode(5) Is Nothing Then
                    litem.SubItems.Add("")
                Else
                    litem.SubItems.Add(treenode(5))
                End If
                If treenode(6) Is Nothing Then
                    litem.SubItems.Add("")
                Else
                    litem.SubItems.Add(treenode(6))
                End If
                tree.Items.Add(litem)
                ' Each root's descendants are attached under its item after the item is added to
                ' the view.
                If treenode.Nodes.Count > 0 Then
                    For y As Int32 = 0 To treenode.Nodes.Count - 1 Step 1
                        NodeTransTreeListViewItem(treenode.Nodes(y), litem)
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Converts node into an item with the same seven-column layout, adds it under reitem, then
    ''' recurses into node's children beneath the new item.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef reitem As TreeListViewItem)
        Dim stco0 As String = ""
        If node(0) Is Nothing Then
            stco0 = ""
        Else
            stco0 = CStr(node(0))
        End If
        Dim litem As New TreeListViewItem(stco0)
        If node(1) Is Nothing Then
            litem.SubItems.Add("")
        Else
            litem.SubItems.Add(node(1))
        End If
        If node(2) Is Nothing Then
            litem.SubItems.Add("")
        Else
            litem.SubItems.Add(node(2))
        End If
        If node(3) Is Nothing Then
            litem.SubItems.Add("")
        Else
            litem.SubItems.Add(node(3))
        End If
        If node(4) Is Nothing Then
            litem.SubItems.Add("")
        Else
            litem.SubItems.Add(node(4))
        End If
        If node(5) Is Nothing Then
            litem.SubItems.Add("")
        Else
            litem.SubItems.Add(node(5))
        End If
        If node(6) Is Nothing Then
            litem.SubItems.Add("")
        Else
            litem.SubItems.Add(node(6))
        End If
        ' The item is attached before its children are processed, so they nest beneath it in
        ' source order.
        reitem.Items.Add(litem)
        If node.Nodes.Count > 0 Then
            For y As Int32 = 0 To node.Nodes.Count - 1 Step 1
                NodeTransTreeListViewItem(node.Nodes(y), litem)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Summary-table counterpart of SWLGCL_ReportSelect, reading TreeQdDeResult instead. It uses
    ''' the same fixed level 5 when bn is True and GetLevel otherwise.
    ''' </summary>
    Private Sub DORLETOR_ReportSelect(ByVal bn As Boolean)
        Dim printdoc As New PrintDocument
        Dim level As Int32 = 0
        Dim sumReport As New ReportCommonLib.SumModeReport
        If bn = True Then
            level = 5
        Else
            level = GetLevel(TreeQdDeResult)
        End If

        If sumReport.Init(Me.TreeQdDeResult, printdoc, level, "数量汇总表", TreeQdDeResult.Columns, _
               False, False, -1, ReportCommonLib.SumModeReport.ReportMode.aogment) = True Then
            sumReport.PreviewPrint()
        End If

    End Sub
End Class
