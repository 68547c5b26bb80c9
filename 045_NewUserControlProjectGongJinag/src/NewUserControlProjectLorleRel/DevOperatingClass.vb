' Static helpers that give WinForms and DevExpress controls a common look and keep tree check
' boxes consistent. The appearance setters each take one control and overwrite its style and
' option properties in place. The TreeList helpers walk TreeListNode children recursively to push
' a CheckState down, roll it up to ancestors, or collect the checked leaves into a caller's list.
' The TreeView helpers do the same for TreeNode.Checked and use a Blue ForeColor to mark a partly
' checked parent. TreeViewDrawNode draws that mark as a small filled square. TreeViewAfterCheck is
' the entry point that updates children first and then ancestors.
Imports System.Windows.Forms
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Data
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.BandedGrid

Namespace NewUserControlProjectLorleRel
    ''' <summary>
    ''' Holds no fields; every method is Shared and acts only on the control or node passed in.
    ''' </summary>
    Public Class DevOperatingClass
        Public Sub New()
        End Sub

#Region "设置窗口外观"
        ''' <summary>
        ''' 设置基本窗体外观
        ''' </summary>
        ''' <param name="frm"></param>
        Public Shared Sub SetWinForm(ByRef frm As Form)

            ' Form1
            '
            frm.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            frm.BackColor = System.Drawing.Color.White
            ' The size is given in GraphicsUnit.Pixel, so together with AutoScaleMode None the
            ' text stays 12 pixels high at any DPI setting.
            frm.Font = New System.Drawing.Font("宋体", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
            frm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            frm.ShowIcon = False
            frm.ShowInTaskbar = False
            frm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        End Sub

#End Region

#Region "treelist操作函数"
        ''' <summary>
        ''' 获取选中节点函数
        ''' </summary>
        ''' <param name="node"></param>
        ''' <param name="listNode"></param>
        Public Shared Sub GetCheckNode(ByVal node As TreeListNode, ByRef listNode As List(Of TreeListNode))
            ' An Unchecked node is skipped together with its whole subtree, so checked descendants
            ' under an unchecked parent are never collected.
            If Not node.CheckState = CheckState.Unchecked Then
                ' Only fully Checked leaves are added; an Indeterminate leaf is neither added nor
                ' descended into, and any non-Unchecked node with children is replaced by its
                ' checked leaves. Example: a parent that is Indeterminate with leaves A Checked
                ' and B Unchecked yields just A.
                If node.CheckState = CheckState.Checked AndAlso node.Nodes.Count = 0 Then
                    '控件的最底层节点
                    listNode.Add(node)
                Else
                    '选中状态，但还有子节点,使用递归访问子节点
                    If node.Nodes.Count > 0 AndAlso Not node.CheckState = CheckState.Unchecked Then
                        ' Results build up in the caller's list in depth-first order; the list
                        ' must already exist, because it is only appended to.
                        For Each n As TreeListNode In node.Nodes
                            GetCheckNode(n, listNode)
                        Next
                    End If
                End If
            End If
        End Sub
        '//-- 过程说明
        '//-- 设置子节点为指定值
        Public Shared Sub SetCheckedChildNodes(ByVal node As TreeListNode, ByVal check As CheckState)
            ' Sets every descendant, depth first, but not the node itself; for a leaf the loop
            ' does nothing.
            For i As Integer = 0 To node.Nodes.Count - 1
                node.Nodes(i).CheckState = check
                SetCheckedChildNodes(node.Nodes(i), check)
            Next
        End Sub
        '//-- 过程说明
        '//-- 设置父枝干节点为指定值
        Public Shared Sub SetCheckedParentNodes(ByVal node As TreeListNode, ByVal check As CheckState)

            ' The climb stops at a root node, whose ParentNode is Nothing.
            If Not node.ParentNode Is Nothing Then
                Dim b As Boolean = True
                Dim state As CheckState = CheckState.Unchecked
                For i As Integer = 0 To node.ParentNode.Nodes.Count - 1
                    '//-- 如果不是全部选中的则
                    state = node.ParentNode.Nodes(i).CheckState
                    ' Each sibling is compared with the requested state rather than with the
                    ' others, so the node's own state must already be set before this call, since
                    ' it is one of the siblings tested.
                    If Not check.Equals(state) Then
                        b = False
                        Exit For
                    End If
                Next
                ' Example: with check Checked and siblings Checked and Unchecked, the parent
                ' becomes Indeterminate; with both Checked it becomes Checked.
                If Not b Then
                    '//-- 子节点状态不一致则父枝干节点为半选中
                    node.ParentNode.CheckState = CheckState.Indeterminate
                Else
                    node.ParentNode.CheckState = check
                End If
                ' The climb keeps the same check value, so once a parent turns Indeterminate every
                ' ancestor above it also turns Indeterminate, because that parent no longer equals
                ' check.
                SetCheckedParentNodes(node.ParentNode, check)
            End If

        End Sub

        ''' <summary>
        ''' 设置treelist控件中所有节点选择状态
        ''' </summary>
        ''' <param name="treeList">treelist控件</param>
        ''' <param name="state">选择状态True or False</param>
        Public Shared Sub SetTreeListCheckState(ByVal treeList As TreeList, ByVal state As CheckState)
            ' Only top-level nodes are walked here; deeper levels are handled by
            ' SetTreeNodeCheckState.
            For Each node As TreeListNode In treeList.Nodes
                If Not node.CheckState = state Then node.CheckState = state
                If node.HasChildren Then   '如果有子节点再递归
                    SetTreeNodeCheckState(node, state)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 改变treelist文件节点下面所有子节点的CheckBox值
        ''' </summary>
        ''' <param name="treeNode">treenode节点</param>
        ''' <param name="state">选择状态True or False</param>
        Public Shared Sub SetTreeNodeCheckState(ByVal treeNode As TreeListNode, ByVal state As CheckState)
            For Each node As TreeListNode In treeNode.Nodes
                ' Recursion happens only inside a child whose state changed: a child already at
                ' state is left as it is, and its descendants are not visited.
                If Not node.CheckState = state Then
                    node.CheckState = state
                    If node.HasChildren Then
                        SetTreeNodeCheckState(node, state)
                    End If
                End If
            Next
        End Sub

#End Region

#Region "TreeView操作函数"

        '设置节点选中时颜色为选中颜色
        ''' <summary>
        ''' 设置节点选中时颜色为选中颜色
        ''' </summary>
        ''' <param name="treeView"></param>
        Public Shared Sub SetTreeViewSelectedEvent(ByRef treeView As TreeView)
            ' Order matters: every node is reset to white first, then the selected one is painted,
            ' so exactly one node stays highlighted.
            TreeColorToWhite(treeView)
            SetSelectedNodeColor(treeView)
        End Sub


        '设置节点选中时颜色为选中颜色
        ''' <summary>
        ''' 设置节点选中时颜色为选中颜色
        ''' </summary>
        ''' <param name="treeView"></param>
        Public Shared Sub SetSelectedNodeColor(ByRef treeView As TreeView)
            ' Expects a selected node, since SelectedNode is Nothing when the tree has no
            ' selection.
            treeView.SelectedNode.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.Highlight)
        End Sub

        '将所有节点颜色设置为白色
        ''' <summary>
        ''' 将所有节点颜色设置为白色
        ''' </summary>
        ''' <param name="treeview"></param>
        Public Shared Sub TreeColorToWhite(treeview As TreeView)
            ' Each root node starts a depth-first walk through TreeNodeColorToWhite that reaches
            ' every level.
            For i As Integer = 0 To treeview.Nodes.Count - 1
                Dim node As TreeNode = treeview.Nodes(i)
                TreeNodeColorToWhite(node)
            Next
        End Sub

        '将当前节点颜色设置为白色
        ''' <summary>
        ''' 将当前节点颜色设置为白色
        ''' </summary>
        ''' <param name="treeNode"></param>
        Public Shared Sub TreeNodeColorToWhite(treeNode As TreeNode)
            treeNode.BackColor = Color.White
            If treeNode.Nodes IsNot Nothing AndAlso treeNode.Nodes.Count > 0 Then
                For Each node As TreeNode In treeNode.Nodes
                    TreeNodeColorToWhite(node)
                Next
            End If
        End Sub

        ''' <summary>
        ''' 鼠标点击改变子节点状态
        ''' </summary>
        ''' <param name="e"></param>
        Public Shared Sub TreeViewAfterCheck(ByVal e As TreeViewEventArgs)
            ' Only user clicks start the cascade. The Checked assignments made by UpdateChildNodes
            ' and SetNoneState raise AfterCheck again with a non-mouse action, and this guard
            ' stops those events from restarting it.
            If e.Action = TreeViewAction.ByMouse Then  ' 判断是否为鼠标选择
                ' A clicked node is now fully checked or unchecked, so any partial Blue mark on it
                ' is cleared.
                e.Node.ForeColor = Color.Black
                ' Children are updated before ancestors because SetNoneState decides each parent's
                ' state from its children's Checked values.
                UpdateChildNodes(e.Node)
                UpdateParentNode(e.Node)
            End If
        End Sub

        ''' <summary>
        ''' 更新子节点   
        ''' </summary>
        ''' <param name="node"></param>
        Public Shared Sub UpdateChildNodes(ByVal node As TreeNode)
            For Each CNode As TreeNode In node.Nodes
                CNode.ForeColor = Color.Black
                ' Every descendant copies the parent's Checked value, and Black clears any partial
                ' mark left lower in the tree.
                CNode.Checked = node.Checked
                UpdateChildNodes(CNode)  ' 递归
            Next
        End Sub

        ''' <summary>
        ''' 更新父节点
        ''' </summary>
        ''' <param name="node"></param>
        Public Shared Sub UpdateParentNode(ByVal node As TreeNode)
            Dim PNode As TreeNode = node.Parent
            If PNode IsNot Nothing Then
                SetNoneState(PNode)
                ' The root is still updated by SetNoneState; the test on PNode.Parent only limits
                ' how far the recursion climbs.
                If PNode.Parent IsNot Nothing Then UpdateParentNode(PNode)  ' 递归
            End If
        End Sub

        ''' <summary>
        ''' 改变父节点的状态
        ''' </summary>
        ''' <param name="parent"></param>
        Public Shared Sub SetNoneState(ByVal parent As TreeNode)
            ' Three outcomes: all children checked, none checked, or some checked. Example:
            ' children Checked and Unchecked gives Checked False with Blue text.
            If IsAllCheck(parent) Then     '所有子节点都选中
                parent.Checked = True
                parent.ForeColor = Color.Black
            ElseIf IsAllUnCheck(parent) Then  '所有子节点都未选中
                parent.Checked = False
                parent.ForeColor = Color.Black
                ' Even when no child is checked, a Blue child means a partly checked subtree
                ' below, so the parent stays marked Blue.
                For Each node As TreeNode In parent.Nodes
                    If Not node.ForeColor = Color.Blue Then
                        Continue For
                    Else
                        parent.ForeColor = Color.Blue
                        Exit For
                    End If
                Next
            Else                                ' 部分子节点选中                  
                ' TreeNode has no third check state, so a partial state is kept as Checked False
                ' plus Blue text.
                parent.Checked = False
                parent.ForeColor = Color.Blue
            End If
        End Sub

        ''' <summary>
        ''' 判断子节点是否全部选中
        ''' </summary>
        ''' <param name="node"></param>
        ''' <returns></returns>
        Public Shared Function IsAllCheck(ByVal node As TreeNode) As Boolean
            For Each CNode As TreeNode In node.Nodes
                If CNode.Checked = False Then
                    Return False
                End If
            Next
            ' A node with no children counts as all checked; SetNoneState only passes parents,
            ' which always have at least one child.
            Return True
        End Function

        ''' <summary>
        ''' 判断子节点是否全都没选中
        ''' </summary>
        ''' <param name="node"></param>
        ''' <returns></returns>
        Public Shared Function IsAllUnCheck(ByVal node As TreeNode) As Boolean
            For Each CNode As TreeNode In node.Nodes
                If CNode.Checked = True Then
                    Return False
                End If
            Next
            ' SetNoneState tests this only after IsAllCheck has failed, so an empty child list
            ' never reaches it from there.
            Return True
        End Function

        ''' <summary>
        ''' 画出叶节点的标识
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Public Shared Sub TreeViewDrawNode(sender As Object, e As System.Windows.Forms.DrawTreeNodeEventArgs, treeView As TreeView)
            ' Nothing, not even the text, is drawn for nodes whose bounds start at X zero or less.
            If Not e.Bounds.Location.X <= 0 Then
                With DirectCast(sender, TreeView)
                    Dim brush As Brush = Brushes.Black
                    If e.Node.ForeColor = Color.Blue Then
                        Dim rectloc As Point = e.Node.Bounds.Location
                        ' The square sits 11 px left of and 2 px below the node's top-left corner.
                        ' For a node at (40, 20) it fills (29, 22) to (38, 31), in the gap before
                        ' the text.
                        rectloc.Offset(-11, 2)
                        Dim rectsize As New Size(9, 9)
                        brush = Brushes.Blue
                        Dim rect As New RectangleF(rectloc, rectsize)
                        e.Graphics.FillRectangle(brush, rect)
                    End If
                    ' Text uses the tree's font rather than the node's, and is drawn Blue for
                    ' partly checked nodes and Black for all others, whatever their ForeColor.
                    e.Graphics.DrawString(e.Node.Text, treeView.Font, brush, e.Bounds.Left, e.Bounds.Top)
                End With
            End If
        End Sub

#Region "treeview设置全选和反选"
        ''' <summary>
        ''' 技施全选和反选TreeView的所有CheckBox的状态
        ''' </summary>
        ''' <param name="treeView">treeview控件</param>
        ''' <param name="state">状态</param>
        Public Shared Sub SetTreeNodeCheckState(ByVal treeView As TreeView, ByVal state As Boolean)
            ' Overload of the TreeList method of the same name, chosen by the TreeView and Boolean
            ' arguments.
            For Each node As TreeNode In treeView.Nodes
                SetTreeNodeCheckBoxState(node, state)
            Next
        End Sub
        ''' <summary>
        ''' 技施全选和反选TreeNode下的子节点所有CheckBox的状态
        ''' </summary>
        ''' <param name="node">treenode节点</param>
        ''' <param name="state">状态</param>
        Public Shared Sub SetTreeNodeCheckBoxState(ByVal node As TreeNode, ByVal state As Boolean)
            ' Every node is set Black, so a full select or clear also removes all partial marks.
            node.ForeColor = Color.Black
            If Not node.Checked = state Then node.Checked = state
            If node.Nodes.Count > 0 Then
                For Each subNode As TreeNode In node.Nodes
                    SetTreeNodeCheckBoxState(subNode, state)
                Next
            End If
        End Sub

#End Region

#End Region

#Region "设置XtraGrid控件外观美化"
        '//--- 过程说明
        '//--- 设置GridView外观
        Public Shared Sub SetGridViewAppearance(ByRef GridView1 As GridView)
            ' 
            ' GridView1
            ' 
            GridView1.Appearance.FocusedCell.BackColor = SystemColors.Highlight
            ' On DevExpress appearances a colour takes effect only when its matching Use flag is
            ' also True, hence each colour line is paired with one.
            GridView1.Appearance.FocusedCell.Options.UseBackColor = True
            GridView1.Appearance.SelectedRow.BackColor = SystemColors.Highlight
            GridView1.Appearance.SelectedRow.Options.UseBackColor = True
            GridView1.Appearance.HorzLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
            GridView1.Appearance.HorzLine.Options.UseBackColor = True
            GridView1.Appearance.SelectedRow.BackColor = SystemColors.Highlight
            GridView1.Appearance.SelectedRow.Options.UseBackColor = True
            GridView1.Appearance.VertLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
            GridView1.Appearance.VertLine.Options.UseBackColor = True
            GridView1.OptionsCustomization.AllowColumnMoving = False
            GridView1.OptionsCustomization.AllowFilter = False
            GridView1.OptionsCustomization.AllowSort = False
            GridView1.OptionsFilter.AllowColumnMRUFilterList = False
            GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
            GridView1.OptionsSelection.MultiSelect = True
            ' CellSelect lets users select blocks of cells rather than whole rows.
            GridView1.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect
            GridView1.OptionsView.RowAutoHeight = True
            GridView1.OptionsView.ShowGroupPanel = False
            GridView1.OptionsView.ShowIndicator = False
            GridView1.RowHeight = 22
        End Sub
        ''' <summary>
        ''' Applies the same settings as SetGridViewAppearance except the multi-select mode, which
        ''' here picks whole rows through a check-box column.
        ''' </summary>
        Public Shared Sub SetBandedGridViewAppearance(ByRef GridView1 As BandedGridView)
            ' 
            ' GridView1
            ' 
            GridView1.Appearance.FocusedCell.BackColor = SystemColors.Highlight
            GridView1.Appearance.FocusedCell.Options.UseBackColor = True
            GridView1.Appearance.SelectedRow.BackColor = SystemColors.Highlight
            GridView1.Appearance.SelectedRow.Options.UseBackColor = True
            GridView1.Appearance.HorzLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
            GridView1.Appearance.HorzLine.Options.UseBackColor = True
            GridView1.Appearance.SelectedRow.BackColor = SystemColors.Highlight
            GridView1.Appearance.SelectedRow.Options.UseBackColor = True
            GridView1.Appearance.VertLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
            GridView1.Appearance.VertLine.Options.UseBackColor = True
            GridView1.OptionsCustomization.AllowColumnMoving = False
            GridView1.OptionsCustomization.AllowFilter = False
            GridView1.OptionsCustomization.AllowSort = False
            GridView1.OptionsFilter.AllowColumnMRUFilterList = False
            GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
            GridView1.OptionsSelection.MultiSelect = True
            GridView1.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
            GridView1.OptionsView.RowAutoHeight = True
            GridView1.OptionsView.ShowGroupPanel = False
            GridView1.OptionsView.ShowIndicator = False
            GridView1.RowHeight = 22
        End Sub
        ''' <summary>
        ''' Gives a standard DataGridView the look of the DevExpress grids: pixel-sized font, lines
        ''' in the same gray, a white background, and no row headers.
        ''' </summary>
        Public Shared Sub SetDataGridView(ByRef GridView As DataGridView)

            Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
            Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
            Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
            DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridViewCellStyle1.Font = New Font("宋体", 12.0!, FontStyle.Regular, GraphicsUnit.Pixel, CType(134, Byte))
            DataGridViewCellStyle1.ForeColor = SystemColors.WindowText
            DataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight
            DataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText
            DataGridViewCellStyle1.WrapMode = DataGridViewTriState.[True]
            DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft
            DataGridViewCellStyle2.BackColor = Color.White
            DataGridViewCellStyle2.Font = New Font("宋体", 12.0!, FontStyle.Regular, GraphicsUnit.Pixel, CType(134, Byte))
            DataGridViewCellStyle2.ForeColor = SystemColors.ControlText
            DataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight
            DataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText
            DataGridViewCellStyle2.WrapMode = DataGridViewTriState.[False]

            ' 22 is only the starting header height; the AutoSize mode set below lets wrapped
            ' header text grow it.
            GridView.ColumnHeadersHeight = 22
            GridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
            GridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            GridView.DefaultCellStyle = DataGridViewCellStyle2
            GridView.GridColor = System.Drawing.Color.FromArgb(206, 206, 206)
            GridView.RowHeadersVisible = False
            GridView.RowHeadersWidth = 22
            GridView.AllowUserToAddRows = False
            GridView.AllowUserToResizeRows = False
            GridView.BackgroundColor = Color.White

            ' The Paint handler draws an outer border in the same gray as the grid lines.
            AddHandler GridView.Paint, New System.Windows.Forms.PaintEventHandler(AddressOf GridView_Paint)

        End Sub

        Private Shared Sub GridView_Paint(sender As Object, e As PaintEventArgs)
            ' Using disposes the pen after each paint, so no pen outlives the event.
            Using pen As New Pen(System.Drawing.Color.FromArgb(206, 206, 206))
            Dim tempGridView As DataGridView = DirectCast(sender, DataGridView)
            ' Width and Height minus one keep the right and bottom edges inside the control; for a
            ' 200 by 100 grid the outline covers pixels 0 to 199 and 0 to 99.
            e.Graphics.DrawRectangle(pen, New Rectangle(0, 0, tempGridView.Width - 1, tempGridView.Height - 1))
            End Using
        End Sub
#End Region

#Region "设置VGridControl控件外观"
        '//--- 过程说明
        '//--- 设置VGridControl外观
        Public Shared Sub SetVGridControlAppearance(ByRef VGridControl1 As VGridControl)
            ' Band borders and grid lines use the same 206 gray as the other grids, so vertical
            ' grids match them.
            VGridControl1.OptionsBehavior.ResizeRowHeaders = False
            VGridControl1.Appearance.BandBorder.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
            VGridControl1.Appearance.BandBorder.Options.UseBackColor = True
            VGridControl1.Appearance.Category.BackColor = System.Drawing.Color.Gainsboro
            VGridControl1.Appearance.Category.Options.UseBackColor = True
            VGridControl1.Appearance.FocusedRow.BackColor = System.Drawing.SystemColors.Highlight
            VGridControl1.Appearance.FocusedRow.Options.UseBackColor = True
            VGridControl1.Appearance.HorzLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
            VGridControl1.Appearance.HorzLine.Options.UseBackColor = True
            VGridControl1.Appearance.VertLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
            VGridControl1.Appearance.VertLine.Options.UseBackColor = True
            VGridControl1.Appearance.PressedRow.Options.UseBackColor = True
            VGridControl1.Appearance.PressedRow.Options.UseBorderColor = True
            VGridControl1.Appearance.PressedRow.Options.UseFont = True
            VGridControl1.Appearance.PressedRow.Options.UseForeColor = True
            VGridControl1.Appearance.PressedRow.Options.UseImage = True
            VGridControl1.Appearance.PressedRow.Options.UseTextOptions = True
            VGridControl1.Appearance.RowHeaderPanel.BackColor = System.Drawing.Color.FromArgb(240, 240, 240)
            VGridControl1.Appearance.RowHeaderPanel.Options.UseBackColor = True
            VGridControl1.Appearance.HideSelectionRow.BackColor = System.Drawing.SystemColors.Highlight
            VGridControl1.Appearance.HideSelectionRow.Options.UseBackColor = True
        End Sub
#End Region

#Region "treelist控件基本外观设置方式"
        '//--- 过程说明
        '//--- treelist控件基本外观设置方式
        Public Shared Sub SetTreeListAppearance(ByRef TreeList1 As TreeList)
            TreeList1.OptionsBehavior.Editable = False
            ' Check boxes are turned on so that the TreeList check-state helpers in this class
            ' have states to read and write.
            TreeList1.OptionsView.ShowCheckBoxes = True
            TreeList1.OptionsView.ShowColumns = False
            TreeList1.OptionsView.ShowHorzLines = False
            TreeList1.OptionsView.ShowIndicator = False
            TreeList1.OptionsView.ShowVertLines = False
            TreeList1.OptionsView.ShowHorzLines = False
        End Sub
#End Region


    End Class

End Namespace
