' A selection dialog for an export: the caller copies a two-level tree into it with InitTree,
' shows it modally, and on an OK result reads the checked second-level tags from
' GetSelectTreeNodeTag. It also reads four Boolean option fields, which mirror their checkboxes.
' Check changes made with the mouse spread down to descendants, and unchecks also spread up to
' ancestors, so the tree stays consistent.
Imports PeltaTia

Public Class OutExcelTreeFrm

    ''' <summary>
    ''' Each flag keeps its initial False until its checkbox raises CheckedChanged, so it tracks
    ''' only changes the user makes after the form is built.
    ''' </summary>
    Public IsExportEmptyTable As Boolean = False
    Public IsQuantity As Boolean = False
    Public IsRemittanceAmount As Boolean = False
    Public IsListingQuota As Boolean = False

    Private Sub OutExcelTreeFrm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub


    ''' <summary>
    ''' Builds fresh nodes with the same Text and Tag, copying exactly two levels; deeper nodes are
    ''' dropped. The tree is never cleared here, so calling this twice shows every entry twice.
    ''' </summary>
    Public Sub InitTree(nodes As TreeNodeCollection)

        Dim spcFloorNod As TreeNode = Nothing
        Dim spcCPTTypeNod As TreeNode = Nothing

        For Each node As TreeNode In nodes
            spcFloorNod = New TreeNode
            spcFloorNod.Text = node.Text
            spcFloorNod.Tag = node.Tag
            For Each chileNode As TreeNode In node.Nodes
                spcCPTTypeNod = New TreeNode
                spcCPTTypeNod.Text = chileNode.Text
                spcCPTTypeNod.Tag = chileNode.Tag
                spcFloorNod.Nodes.Add(spcCPTTypeNod)
            Next
            trvSpecialty.Nodes.Add(spcFloorNod)
        Next
        trvSpecialty.ExpandAll()

    End Sub

    ''' <summary>
    ''' Scans only second-level nodes, so a checked top-level node adds nothing by itself. For
    ''' example, checked children tagged 3 and 7 give {3, 7}. CInt turns a Nothing tag into 0 and
    ''' throws on a tag it cannot convert.
    ''' </summary>
    Public Function GetSelectTreeNodeTag() As List(Of Integer)

        Dim result As New List(Of Integer)

        For Each floorNode As TreeNode In trvSpecialty.Nodes
            For Each tpNode As TreeNode In floorNode.Nodes
                If tpNode.Checked Then
                    result.Add(CInt(tpNode.Tag))
                End If
            Next
        Next
        Return result

    End Function


    Private Sub btnExpansion_Click(sender As Object, e As EventArgs) Handles btnExpansion.Click
        trvSpecialty.ExpandAll()

    End Sub

    Private Sub btnCollapsible_Click(sender As Object, e As EventArgs) Handles btnCollapsible.Click
        trvSpecialty.CollapseAll()

    End Sub

    ''' <summary>
    ''' Setting Checked in code raises AfterCheck with a non-mouse Action, which the handlers
    ''' ignore, so descendants must be set explicitly here.
    ''' </summary>
    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click

        For Each node As TreeNode In trvSpecialty.Nodes
            node.Checked = True
            setChildNodeCheckedState(node, True)
        Next
    End Sub

    Private Sub btnNoSelectAll_Click(sender As Object, e As EventArgs) Handles btnNoSelectAll.Click

        For Each node As TreeNode In trvSpecialty.Nodes
            node.Checked = False
            setChildNodeCheckedState(node, False)
        Next
    End Sub
    ''' <summary>
    ''' Requires currNode.Parent to exist. Unchecks each ancestor in turn and stops once the parent
    ''' just set is at top level.
    ''' </summary>
    Private Sub setParentNodeCheckedState(ByVal currNode As TreeNode, ByVal state As Boolean)
        Dim parentNode As TreeNode = currNode.Parent
        parentNode.Checked = state
        If currNode.Parent.Parent IsNot Nothing Then
            setParentNodeCheckedState(currNode.Parent, state)
        End If
    End Sub

    ''' <summary>
    ''' Depth-first; a leaf ends the recursion because its Nodes count is zero.
    ''' </summary>
    Private Sub setChildNodeCheckedState(ByVal currNode As TreeNode, ByVal state As Boolean)
        Dim nodes As TreeNodeCollection = currNode.Nodes
        If nodes.Count > 0 Then
            For Each cNode As TreeNode In nodes
                cNode.Checked = state
                setChildNodeCheckedState(cNode, state)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Only mouse actions propagate, so the programmatic Checked changes made below do not re-enter
    ''' here. Checking a node never checks its parent, while unchecking also clears every ancestor.
    ''' </summary>
    Private Sub trvFloor_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles trvSpecialty.AfterCheck
        If e.Action = TreeViewAction.ByMouse Then
            If e.Node.Checked Then
                setChildNodeCheckedState(e.Node, True)
            Else
                If Not e.Node.Checked Then
                    setChildNodeCheckedState(e.Node, False)
                    If Not e.Node.Parent Is Nothing Then
                        setParentNodeCheckedState(e.Node, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attached to the same AfterCheck event as the handler above with identical logic, so both run
    ''' for each mouse check.
    ''' </summary>
    Private Sub trvCPTType_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles trvSpecialty.AfterCheck

        If e.Action = TreeViewAction.ByMouse Then
            If e.Node.Checked Then
                setChildNodeCheckedState(e.Node, True)
            Else
                If Not e.Node.Checked Then
                    setChildNodeCheckedState(e.Node, False)
                    If Not e.Node.Parent Is Nothing Then
                        setParentNodeCheckedState(e.Node, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The caller should treat the selection and flags as meaningful only when the result is OK.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing without setting DialogResult leaves a modal dialog reporting Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    Private Sub chkQuantity_CheckedChanged(sender As Object, e As EventArgs) Handles chkQuantity.CheckedChanged
        IsQuantity = chkQuantity.Checked
    End Sub

    Private Sub chkRemittanceAmount_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemittanceAmount.CheckedChanged
        IsRemittanceAmount = chkRemittanceAmount.Checked
    End Sub

    Private Sub chkListingQuota_CheckedChanged(sender As Object, e As EventArgs) Handles chkListingQuota.CheckedChanged
        IsListingQuota = chkListingQuota.Checked
    End Sub

    Private Sub chkExportEmptyTable_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportEmptyTable.CheckedChanged
        IsExportEmptyTable = chkExportEmptyTable.Checked
    End Sub
End Class
