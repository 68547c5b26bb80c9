' BaseControlLib.ControlHelper: helpers for the program's tree lists, grids and forms. Written from their
' callers (the library is absent from the first commit). 045's NewUserControlProjectLorleRel.DevOperatingClass
' holds helpers of the same names for that part's own forms; 045 itself calls these.
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraVerticalGrid

Namespace ControlHelper

    ''' <summary>Check boxes of a tree list kept in step between parents and children.</summary>
    Public NotInheritable Class TreeTool
        Private Sub New()
        End Sub

        ''' <summary>Gives every node below node the state check (node itself is left as it is).</summary>
        Public Shared Sub SetCheckedChildNodes(ByVal node As TreeListNode, ByVal check As CheckState)
            For Each child As TreeListNode In node.Nodes
                child.CheckState = check
                SetCheckedChildNodes(child, check)
            Next
        End Sub

        ''' <summary>
        ''' After node has taken the state check, sets each node above it: the state its children share, or
        ''' Indeterminate where they differ.
        ''' </summary>
        Public Shared Sub SetCheckedParentNodes(ByVal node As TreeListNode, ByVal check As CheckState)
            Dim parent As TreeListNode = node.ParentNode
            If parent Is Nothing Then Return
            Dim state As CheckState = check
            For Each sibling As TreeListNode In parent.Nodes
                If sibling.CheckState <> check Then
                    state = CheckState.Indeterminate
                    Exit For
                End If
            Next
            parent.CheckState = state
            SetCheckedParentNodes(parent, state)
        End Sub

        ''' <summary>Adds to listNode the checked nodes without children at node and below it.</summary>
        Public Shared Sub GetCheckNode(ByVal node As TreeListNode, ByRef listNode As List(Of TreeListNode))
            If node.CheckState = CheckState.Unchecked Then Return
            If node.Nodes.Count = 0 Then
                If node.CheckState = CheckState.Checked Then listNode.Add(node)
                Return
            End If
            For Each child As TreeListNode In node.Nodes
                GetCheckNode(child, listNode)
            Next
        End Sub
    End Class

    ''' <summary>The program's common look of its grids, vertical grids and tree lists.</summary>
    Public NotInheritable Class AppearanceSetting
        Private Shared ReadOnly LineColor As Color = Color.FromArgb(206, 206, 206)

        Private Sub New()
        End Sub

        ''' <summary>A read-only list: lines in light grey, rows marked in the system colour, no grouping panel,
        ''' no sorting, filtering or moving of columns by the user; cells may be selected several at a time.</summary>
        Public Shared Sub SetGridViewAppearance(ByRef gridView As GridView)
            SetGridLook(gridView)
            gridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect
        End Sub

        ''' <summary>The same look for a banded grid, whose rows are chosen with check boxes.</summary>
        Public Shared Sub SetBandedGridViewAppearance(ByRef gridView As BandedGridView)
            SetGridLook(gridView)
            gridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
        End Sub

        Private Shared Sub SetGridLook(ByVal gridView As GridView)
            gridView.Appearance.FocusedCell.BackColor = SystemColors.Highlight
            gridView.Appearance.FocusedCell.Options.UseBackColor = True
            gridView.Appearance.SelectedRow.BackColor = SystemColors.Highlight
            gridView.Appearance.SelectedRow.Options.UseBackColor = True
            gridView.Appearance.HorzLine.BackColor = LineColor
            gridView.Appearance.HorzLine.Options.UseBackColor = True
            gridView.Appearance.VertLine.BackColor = LineColor
            gridView.Appearance.VertLine.Options.UseBackColor = True
            gridView.OptionsCustomization.AllowColumnMoving = False
            gridView.OptionsCustomization.AllowFilter = False
            gridView.OptionsCustomization.AllowSort = False
            gridView.OptionsFilter.AllowColumnMRUFilterList = False
            gridView.OptionsSelection.EnableAppearanceFocusedCell = False
            gridView.OptionsSelection.MultiSelect = True
            gridView.OptionsView.RowAutoHeight = True
            gridView.OptionsView.ShowGroupPanel = False
            gridView.OptionsView.ShowIndicator = False
            gridView.RowHeight = 22
        End Sub

        ''' <summary>A property grid: grey category rows, the focused row in the system colour, row
        ''' headers that the user cannot resize.</summary>
        Public Shared Sub SetVGridControlAppearance(ByRef vGridControl As VGridControl)
            vGridControl.OptionsBehavior.ResizeRowHeaders = False
            vGridControl.Appearance.Category.BackColor = Color.Gainsboro
            vGridControl.Appearance.Category.Options.UseBackColor = True
            vGridControl.Appearance.FocusedRow.BackColor = SystemColors.Highlight
            vGridControl.Appearance.FocusedRow.Options.UseBackColor = True
            vGridControl.Appearance.RowHeaderPanel.BackColor = Color.FromArgb(240, 240, 240)
            vGridControl.Appearance.RowHeaderPanel.Options.UseBackColor = True
        End Sub

        ''' <summary>A check-box tree: node text and its check box only, no columns, lines or indicator; not
        ''' editable.</summary>
        Public Shared Sub SetTreeListAppearance(ByRef treeList As TreeList)
            treeList.OptionsBehavior.Editable = False
            treeList.OptionsView.ShowCheckBoxes = True
            treeList.OptionsView.ShowColumns = False
            treeList.OptionsView.ShowHorzLines = False
            treeList.OptionsView.ShowVertLines = False
            treeList.OptionsView.ShowIndicator = False
        End Sub
    End Class

    ''' <summary>Placing the program's windows.</summary>
    Public NotInheritable Class FormTool
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Places the form in the middle of the screen that holds the host's main window (where there is none,
        ''' the screen under the mouse), so that it opens where the user works.
        ''' </summary>
        Public Shared Sub SetFormCurrentScreen(ByRef frm As Form)
            Dim mainWindow As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            Dim current As Screen = If(mainWindow <> IntPtr.Zero, Screen.FromHandle(mainWindow), Screen.FromPoint(Cursor.Position))
            Dim area As Rectangle = current.WorkingArea
            frm.StartPosition = FormStartPosition.Manual
            frm.Location = New Point(area.Left + Math.Max(0, (area.Width - frm.Width) \ 2),
                                     area.Top + Math.Max(0, (area.Height - frm.Height) \ 2))
        End Sub
    End Class

End Namespace
