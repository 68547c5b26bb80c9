' Lets the user pick a result set (the item radio button or the QDDE one) and a report style
' (summary or detail) and then previews a printable report built from one of four DevExpress
' TreeLists that the caller fills in beforehand. btnExport_Click checks that a style is chosen and
' that the matching tree has nodes, then calls ExpZdyExcel for summary or ExpExcel for detail.
' Both call SetIndex, which maps the current controls to index, and index picks the tree, title
' and report class. The two check boxes uncheck each other through their CheckedChanged handlers.
' The class also has helpers that copy a TreeList into a TreeListView, and GetLevel, which
' measures how deep the expanded nodes go.
Imports TJReportData
Public Class ExportStageCalcExcel
    '清单
    Public TreeGJFormula As DevExpress.XtraTreeList.TreeList
    '自定义
    Public TreezdyFormula As DevExpress.XtraTreeList.TreeList
    '定额项目结果
    Public TreegclswlResult As DevExpress.XtraTreeList.TreeList
    '清单定额结果
    Public TreeQdDeResult As DevExpress.XtraTreeList.TreeList
    ''' <summary>
    ''' Holds the sibling position at each depth during GetLevel, indexed by node level. It has six
    ''' slots (0 to 5), so it only covers trees whose levels stay within 0 to 5.
    ''' </summary>
    Public itemIdx(5) As Integer
    ''' <summary>
    ''' Set by SetIndex: 0 is QDDE detail, 1 is QDDE summary, 2 is item detail and 3 is item
    ''' summary.
    ''' </summary>
    Public index As Integer = 0
    ''' <summary>
    ''' ExpExcel only tests these for Nothing, as a gate before building the detail reports.
    ''' </summary>
    Public gjviewObj As StageView = Nothing
    Public zdyviewObj As StageView = Nothing

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ExportRoomCalcExcel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Starts on item plus detail, so a valid combination is already selected when the form
        ' opens.
        rbtItem.Checked = True
        chkDetail.Checked = True
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' Both boxes can end up unchecked because each CheckedChanged handler only clears the
        ' other box and never sets it.
        If chkColl.Checked = False AndAlso chkDetail.Checked = False Then
            MessageBox.Show("请选择导出格式！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' Summary is tested before detail. The check box handlers normally keep both from being
        ' checked at the same time.
        If rbtItem.Checked Then
            If chkColl.Checked Then
                ' Item summary reads TreegclswlResult, while item detail reads TreezdyFormula.
                ' Checking for emptiness here keeps an empty tree from reaching the report code.
                If TreegclswlResult Is Nothing OrElse TreegclswlResult.Nodes.Count = 0 Then
                    MessageBox.Show("该结果不存在！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ExpZdyExcel()
              
            ElseIf chkDetail.Checked Then
                If TreezdyFormula Is Nothing OrElse TreezdyFormula.Nodes.Count = 0 Then
                    MessageBox.Show("该结果不存在！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ExpExcel()
            End If
           
        End If
        If rbtQDDE.Checked Then
            If chkColl.Checked Then
                If TreeQdDeResult Is Nothing OrElse TreeQdDeResult.Nodes.Count = 0 Then
                    MessageBox.Show("该结果不存在！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ExpZdyExcel()
               
            ElseIf chkDetail.Checked Then
                If TreeGJFormula Is Nothing OrElse TreeGJFormula.Nodes.Count = 0 Then
                    MessageBox.Show("该结果不存在！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ExpExcel()
            End If
           
        End If

        ' Runs only after a report path has been taken. Each early Return above leaves the form
        ' open so the user can change the choice.
        Me.Close()
    End Sub
    Private Sub ExpExcel()
        ' Recomputes index from the current controls. Only 0 and 2 are handled below, so any other
        ' value produces no report.
        SetIndex()
        '获取PrintDocument
        Dim pd As New Drawing.Printing.PrintDocument
        '获取预览报表实例

        Dim report As New ReportCommonLib.DetailModeReport
        ' Init gets the tree, a fixed level of 5, a title and the tree's columns. The preview
        ' opens only when Init returns True.
        If index = 2 Then
            If Me.zdyviewObj Is Nothing Then
                MsgBox("数据为空！", MsgBoxStyle.Information, "提示")
                Return
            End If
            '生成报表
            If report.Init(Me.TreezdyFormula, pd, 5, "计算阶段自定义明细报表", TreezdyFormula.Columns, False) Then
                report.PreviewPrint()
            End If
        ElseIf index = 0 Then
            If Me.gjviewObj Is Nothing Then
                MsgBox("数据为空！", MsgBoxStyle.Information, "提示")
                Return
            End If
            '生成报表
            If report.Init(Me.TreeGJFormula, pd, 5, "计算阶段清单明细报表", TreeGJFormula.Columns, False) Then
                report.PreviewPrint()
            End If
        End If
        
    End Sub

    ''' <summary>
    ''' Adds each root node to tlv, using column 0 as the item text and the remaining columns as
    ''' subitems, then hands the children to TransformTreeListNode. It returns without doing
    ''' anything when the source is Nothing or empty, or when tlv is Nothing.
    ''' </summary>
    Private Sub TransformTreeListToTreeListView(ByVal tl As DevExpress.XtraTreeList.TreeList, ByRef tlv As TreeListView)
        Dim i As Integer
        Dim tlvItem As TreeListViewItem
        Dim columnCount As Integer
        If tl Is Nothing OrElse tl.Nodes.Count = 0 OrElse tlv Is Nothing Then Return
        columnCount = tl.Columns.Count

        For i = 0 To tl.Nodes.Count - 1
            tlvItem = Nothing
            If columnCount > 0 Then
                If tl.Nodes(i).Item(0) IsNot Nothing Then
                    tlvItem = tlv.Items.Add(tl.Nodes(i).Item(0).ToString())
                Else
                    tlvItem = tlv.Items.Add("")
                End If
            End If
            If columnCount > 1 Then
                Dim j As Integer
                For j = 1 To columnCount - 1
                    If tl.Nodes(i).Item(j) IsNot Nothing Then
                        tlvItem.SubItems.Add(tl.Nodes(i).Item(j))
                    Else
                        tlvItem.SubItems.Add("")
                    End If
                Next
                ' Children are walked only inside the columnCount > 1 branch, so a one-column tree
                ' copies just its roots.
                If tl.Nodes(i).Nodes.Count > 0 Then
                    For j = 0 To tl.Nodes(i).Nodes.Count - 1
                        TransformTreeListNode(columnCount, tl.Nodes(i).Nodes(j), tlvItem)
                    Next
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds tlNode under tlvItem in the same way, then recurses depth-first so the copy keeps the
    ''' source's nesting.
    ''' </summary>
    Private Sub TransformTreeListNode(ByVal columnCount As Integer, ByVal tlNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef tlvItem As TreeListViewItem)
        Dim j As Integer
        Dim tlvSubItem As TreeListViewItem = Nothing
        If columnCount > 0 Then
            If tlNode.Item(0) IsNot Nothing Then
                tlvSubItem = tlvItem.Items.Add(tlNode.Item(0))
            Else
                tlvSubItem = tlvItem.Items.Add("")
            End If
        End If
        If columnCount > 1 Then
            For j = 1 To columnCount - 1
                ' At level 4, column 6 is skipped, so those rows get one fewer subitem. For
                ' example, with 8 columns a level-4 row gets 6 subitems instead of 7.
                If tlNode.Level = 4 And j = 6 Then
                Else
                    If tlNode.Item(j) IsNot Nothing Then
                        tlvSubItem.SubItems.Add(tlNode.Item(j).ToString())
                    Else
                        tlvSubItem.SubItems.Add("")
                    End If
                End If

            Next
            If tlNode.Nodes.Count > 0 Then
                For j = 0 To tlNode.Nodes.Count - 1
                    TransformTreeListNode(columnCount, tlNode.Nodes(j), tlvSubItem)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Index 3 leads to the item summary and index 1 to the QDDE summary. Passing True fixes the
    ''' report level at 5 instead of measuring it with GetLevel.
    ''' </summary>
    Private Sub ExpZdyExcel()
        SetIndex()
        Dim ntree As New TreeListView
        If index = 3 Then
            SWLGCL_ReportSelect(True)
           
        ElseIf index = 1 Then
            DORLETOR_ReportSelect(True)
          
        End If
    End Sub
    ''' <summary>
    ''' If neither radio button is checked, index keeps whatever value it had before.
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
    ''' When bn is True the level is fixed at 5. Otherwise it is the depth of the expanded nodes
    ''' found by GetLevel.
    ''' </summary>
    Private Sub SWLGCL_ReportSelect(ByVal bn As Boolean)
        '获取PrintDocument
        Dim pd As New Drawing.Printing.PrintDocument
        Dim level As Integer = 0
        '获取预览报表实例
        Dim report As New ReportCommonLib.SumModeReport
        '生成报表
        If bn Then
            level = 5
        Else
            level = GetLevel(Me.TreegclswlResult)
        End If
        If report.Init(Me.TreegclswlResult, pd, level, "定额项目汇总报表", TreegclswlResult.Columns, False) Then
            report.PreviewPrint()
        End If

    End Sub
    ''' <summary>
    ''' Walks the whole tree in preorder without recursion, storing the current sibling position per
    ''' level in itemIdx. MaxLevel becomes one more than the deepest expanded node that has
    ''' children. For example, an expanded root at level 0 with only leaf children gives 1, and a
    ''' collapsed root gives 0. Collapsed subtrees are still visited, but they do not raise the
    ''' result.
    ''' </summary>
    Private Function GetLevel(ByVal data As DevExpress.XtraTreeList.TreeList) As Integer
        Dim MyCurrentNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim MaxLevel As Integer
        If data.Nodes.Count = 0 Then
            Return 0
        End If
        ' 从第一个非虚根节点开始遍历 
        MyCurrentNode = data.Nodes(0)
        MaxLevel = 0
        ' Each slot is reset whenever the walk first enters that level, so old positions from an
        ' earlier branch are not reused.
        itemIdx(MyCurrentNode.Level) = 0
        Do
            ' 如果设置全部展开，并且有子节点 
            If (MyCurrentNode.Nodes.Count <> 0) And MyCurrentNode.Expanded Then
                ' 如果现在层次比最大层次大 
                If MyCurrentNode.Level >= MaxLevel Then
                    ' 就是新的 最大层次数 
                    MaxLevel = MyCurrentNode.Level + 1
                End If
            End If
            If MyCurrentNode.Nodes.Count > 0 Then
                MyCurrentNode = MyCurrentNode.Nodes(0)
                itemIdx(MyCurrentNode.Level) = 0
            Else
                Dim MyParentNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                MyParentNode = MyCurrentNode.ParentNode
                Do
                    If MyCurrentNode.Level = 0 Then
                        ' The walk ends only after the last root's subtree is done.
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            Return MaxLevel
                        Else
                            itemIdx(0) += 1
                            MyCurrentNode = data.Nodes(itemIdx(0))
                            Exit Do
                        End If
                    Else
                        ' After the last sibling, the walk climbs to the parent and loops again,
                        ' so the parent is then checked against its own siblings (or against the
                        ' roots at level 0).
                        If itemIdx(MyCurrentNode.Level) = MyParentNode.Nodes.Count - 1 Then
                            MyCurrentNode = MyParentNode
                            MyParentNode = MyCurrentNode.ParentNode
                        Else
                            itemIdx(MyCurrentNode.Level) += 1
                            MyCurrentNode = MyParentNode.Nodes(itemIdx(MyCurrentNode.Level))
                            Exit Do
                        End If
                    End If

                Loop
            End If
        Loop

    End Function
    ''' <summary>
    ''' Always assigns a new TreeListView to the ByRef argument, so the caller gets an empty view
    ''' when treelist is Nothing. Exactly columns 0 to 6 are copied, so the source needs at least
    ''' seven columns. SortOrder.None keeps the source order.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(ByVal treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As TreeListView)
        tree = New TreeListView
        tree.Items.SortOrder = SortOrder.None
        If treelist Is Nothing Then Return
        For i As Integer = 0 To treelist.Nodes.Count - 1
            Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode
            node = treelist.Nodes(i)
            Dim wordstr As String = ""
            If node(0) Is Nothing Then
                wordstr = ""
            Else
                wordstr = CStr(node(0))
            End If
            Dim item As TreeListViewItem = New TreeListViewItem(wordstr)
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
            tree.Items.Add(item)
            For j As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(j), item)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds the item for one node from columns 0 to 6, appends it under reitem, then recurses
    ''' depth-first into the node's children.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef reitem As TreeListViewItem)
        Dim wordstr As String = ""
        If node.Item(0) Is Nothing Then
            wordstr = ""
        Else
            wordstr = CStr(node.Item(0))
        End If
        Dim item As TreeListViewItem = New TreeListViewItem(wordstr)
        If node.Item(1) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node.Item(1))
        End If
        If node.Item(2) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node.Item(2))
        End If
        If node.Item(3) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node.Item(3))
        End If
        If node.Item(4) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node.Item(4))
        End If
        If node.Item(5) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node.Item(5))
        End If
        If node.Item(6) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node.Item(6))
        End If
        reitem.Items.Add(item)
        If node.Nodes.Count > 0 Then
            For i As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(i), item)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Follows the same logic as SWLGCL_ReportSelect, but uses TreeQdDeResult and the QDDE summary
    ''' title.
    ''' </summary>
    Private Sub DORLETOR_ReportSelect(ByVal bn As Boolean)
        '获取PrintDocument
        Dim pd As New Drawing.Printing.PrintDocument
        Dim level As Integer = 0
        '获取预览报表实例
        Dim report As New ReportCommonLib.SumModeReport
        '生成报表
        If bn Then
            level = 5
        Else
            level = GetLevel(Me.TreeQdDeResult)
        End If
        If report.Init(Me.TreeQdDeResult, pd, level, "清单定额汇总报表", TreeQdDeResult.Columns, False) Then
            report.PreviewPrint()
        End If
    End Sub

    ''' <summary>
    ''' Checking one box clears the other. Unchecking a box never checks the other, which is why
    ''' btnExport_Click tests for both being off.
    ''' </summary>
    Private Sub chkDetail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDetail.CheckedChanged
        If chkDetail.Checked Then
            chkColl.Checked = False
        End If
    End Sub

    Private Sub chkColl_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkColl.CheckedChanged
        If chkColl.Checked Then
            chkDetail.Checked = False
        End If
    End Sub
End Class
