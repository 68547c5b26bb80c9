' Builds print-preview reports from DevExpress tree lists that a caller assigns to the public
' fields, with the public index choosing which report is produced. Export dispatches on index to
' one of three routines, each of which creates a new PrintDocument and a detail or sum mode
' report, and calls PreviewPrint only when that report's Init returns True. The detail branches
' first require a stage view object to be set, and otherwise show a message and stop. Helper
' routines copy a tree list into a TreeListView recursively, and GetLevel walks a tree to find how
' deep its expanded nodes reach, keeping its position in the shared itemIdx array.
Imports System.Windows.Forms
Imports ReportCommonLib
Imports TJReportData

Public Class StageDataExport
    ''' <summary>
    ''' Each tree must be assigned before Export reaches the branch that uses it, because its
    ''' Columns property is read without a null check.
    ''' </summary>
    Public tlQddeMx As DevExpress.XtraTreeList.TreeList
    Public tlSwlMx As DevExpress.XtraTreeList.TreeList
    Public tlSwlHz As DevExpress.XtraTreeList.TreeList
    Public tlQddeHz As DevExpress.XtraTreeList.TreeList

    ''' <summary>
    ''' Read only by the relation-table branch, for index 5 and index 4.
    ''' </summary>
    Public tlQDDERationHz As DevExpress.XtraTreeList.TreeList
    Public tlSwlRationHz As DevExpress.XtraTreeList.TreeList

    ''' <summary>
    ''' Six slots, indexes 0 to 5, holding the current sibling position at each tree level while
    ''' GetLevel walks a tree, so a node deeper than level 5 would index past the end.
    ''' </summary>
    Public itemIdx(5) As Integer
    ''' <summary>
    ''' 0 and 2 pick detail tables, 1 and 3 pick grouped tables, and 4 and 5 pick relation tables;
    ''' any other value makes Export do nothing.
    ''' </summary>
    Public index As Integer = 0
    ''' <summary>
    ''' These are only tested for Nothing: index 2 needs gjviewObj and index 0 needs zdyviewObj
    ''' before anything is printed.
    ''' </summary>
    Public gjviewObj As TJReportData.StageView = Nothing
    Public zdyviewObj As TJReportData.StageView = Nothing
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub Export()
        Select Case index
            Case 0, 2
                ExpExcel()
            Case 1, 3
                ExpZdyExcel()
            Case 4, 5
                ExpRationExcel()
        End Select
    End Sub
    Private Sub ExpExcel()
        ' The index is tested again here, so a call with any other index does nothing.
        If index = 0 OrElse index = 2 Then
            Dim doc As New System.Drawing.Printing.PrintDocument
            Dim dp As New DetailModeReport
            If index = 0 Then
                If zdyviewObj Is Nothing Then
                    MsgBox("当前无信息,不能计算", MsgBoxStyle.Information, ReportTitleMsg)
                    Return
                End If
                ' A False result from Init skips the preview without any message.
                If dp.Init(tlSwlMx, doc, 5, "设计洪水位结果表", tlSwlMx.Columns, False, False, -1, ReportBaseClass.ReportMode.DetailMode) Then
                    dp.PreviewPrint()
                End If
            ElseIf index = 2 Then
                If gjviewObj Is Nothing Then
                    MsgBox("当前无信息,不能计算", MsgBoxStyle.Information, ReportTitleMsg)
                    Return
                End If
                If dp.Init(tlQddeMx, doc, 5, "单宽流量结果表", tlQddeMx.Columns, False, False, -1, ReportBaseClass.ReportMode.DetailMode) Then
                    dp.PreviewPrint()
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Copies each top-level node into tlv, with column 0 as the item text and the remaining
    ''' columns as sub items, then hands the children to TransformTreeListNode; an empty or missing
    ''' source, or a missing target, leaves tlv unchanged.
    ''' </summary>
    Private Sub TransformTreeListToTreeListView(ByVal tl As DevExpress.XtraTreeList.TreeList, ByRef tlv As TreeListView)
        If tl Is Nothing OrElse tl.Nodes.Count = 0 OrElse tlv Is Nothing Then
            Return
        End If
        Dim columnCount As Integer = tl.Columns.Count
        For k As Integer = 0 To tl.Nodes.Count - 1
            Dim tlvItem As TreeListViewItem = Nothing
            If columnCount > 0 Then
                ' A Nothing cell becomes an empty string, so each row keeps its place and its
                ' column alignment.
                If Not tl.Nodes(k).Item(0) Is Nothing Then
                    tlvItem = tlv.Items.Add(tl.Nodes(k).Item(0).ToString)
                Else
                    tlvItem = tlv.Items.Add("")
                End If
            End If
            If columnCount > 1 Then
                For i As Integer = 1 To columnCount - 1
                    If Not tl.Nodes(k).Item(i) Is Nothing Then
                        tlvItem.SubItems.Add(tl.Nodes(k).Item(i))
                    Else
                        tlvItem.SubItems.Add("")
                    End If
                Next

                ' Children are copied only inside the columnCount > 1 block, so a one-column tree
                ' yields top-level rows with no children.
                If tl.Nodes(k).Nodes.Count > 0 Then
                    For j = 0 To tl.Nodes(k).Nodes.Count - 1
                        TransformTreeListNode(columnCount, tl.Nodes(k).Nodes(j), tlvItem)
                    Next
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds tlNode under tlvItem, filling it the same way as the top level, then recurses into each
    ''' child with the new item as parent, which preserves the full hierarchy.
    ''' </summary>
    Private Sub TransformTreeListNode(ByVal columnCount As Integer, ByVal tlNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef tlvItem As TreeListViewItem)
        Dim item As TreeListViewItem = Nothing
        If columnCount > 0 Then
            If Not tlNode.Item(0) Is Nothing Then
                item = tlvItem.Items.Add(tlNode.Item(0))
            Else
                item = tlvItem.Items.Add("")
            End If
        End If

        If columnCount > 1 Then
            For i As Integer = 1 To columnCount - 1
                ' At node level 4 the value in column 6 is left out, so those rows carry one sub
                ' item fewer than rows at other levels.
                If Not (tlNode.Level = 4 AndAlso i = 6) Then
                    If Not tlNode.Item(i) Is Nothing Then
                        item.SubItems.Add(tlNode.Item(i).ToString)
                    Else
                        item.SubItems.Add("")
                    End If
                End If
            Next

            If tlNode.Nodes.Count > 0 Then
                For j = 0 To tlNode.Nodes.Count - 1
                    TransformTreeListNode(columnCount, tlNode.Nodes(j), item)
                Next
            End If
        End If

    End Sub

    Private Sub ExpZdyExcel()
        If index = 1 OrElse index = 3 Then

            Dim tree As New TreeListView
            If index = 1 Then
                ' Passing True fixes the level at 5 instead of measuring it with GetLevel.
                SWLGCL_ReportSelect(True)
            ElseIf index = 3 Then
                DORLETOR_ReportSelect(True)
            End If
        End If
    End Sub

    Private Sub SWLGCL_ReportSelect(ByVal bn As Boolean)
        Dim doc As New System.Drawing.Printing.PrintDocument
        Dim dp As SumModeReport
        Dim level As Integer = 0
        dp = New SumModeReport
        If bn Then
            level = 5
        Else
            ' With False, the level follows how deeply tlSwlHz is currently expanded.
            level = GetLevel(tlSwlHz)
        End If
        If dp.Init(tlSwlHz, doc, level, "水流量分组表", tlSwlHz.Columns, False, False, -1, ReportBaseClass.ReportMode.SumMode) Then
            dp.PreviewPrint()
        End If
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first without recursion, and returns one more than the level of the
    ''' deepest expanded node that has children. For example, with roots A (expanded, one leaf
    ''' child) and B (a leaf), A lifts level to 1. The walk then moves to A's child, backtracks to
    ''' A, steps to B, and returns 1 at the last root.
    ''' </summary>
    Private Function GetLevel(ByVal data As DevExpress.XtraTreeList.TreeList) As Integer
        Dim rootNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim tempNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim parentNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim level As Integer = 0
        If data.Nodes.Count = 0 Then
            Return 0
        End If
        rootNode = data.Nodes(0)
        tempNode = rootNode
        itemIdx(tempNode.Level) = 0
        While True
            ' The level can only rise, because the test requires level to be at most the node's
            ' own level, and collapsed nodes never raise it.
            If tempNode.Nodes.Count <> 0 AndAlso tempNode.Expanded AndAlso level <= tempNode.Level Then
                level = tempNode.Level + 1
            End If
            If tempNode.Nodes.Count > 0 Then
                tempNode = tempNode.Nodes(0)
                itemIdx(tempNode.Level) = 0
            Else
                ' Backtracking: the walk climbs while the current node is the last child of its
                ' parent, then steps to the next sibling.
                parentNode = tempNode.ParentNode
                While True
                    ' At the root level, the last root ends the walk; otherwise the walk moves to
                    ' the next root and skips the sibling step below by jumping to e0.
                    If tempNode.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            Return level
                        End If
                        itemIdx(0) += 1
                        tempNode = data.Nodes(itemIdx(0))
                        GoTo e0
                    End If

                    If itemIdx(tempNode.Level) <> parentNode.Nodes.Count - 1 Then
                        Exit While
                    End If
                    tempNode = parentNode
                    parentNode = tempNode.ParentNode
                End While
                itemIdx(tempNode.Level) += 1
                tempNode = parentNode.Nodes(itemIdx(tempNode.Level))
            End If
e0:
        End While
    End Function
    ''' <summary>
    ''' Replaces tree with a new TreeListView through the ByRef argument and copies every root node
    ''' along with its descendants into it.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(ByVal treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As TreeListView)
        tree = New TreeListView
        ' With no sorting, the items keep the source node order.
        tree.Items.SortOrder = System.Windows.Forms.SortOrder.None
        ' A Nothing source still leaves the new, empty view in tree.
        If treelist Is Nothing Then Exit Sub
        For i As Integer = 0 To treelist.Nodes.Count - 1
            Dim tlnode As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes(i)
            Dim ss As String = ""
            ' Exactly columns 0 to 6 are read whatever the list's column count is, and each
            ' Nothing becomes an empty string.
            If tlnode(0) Is Nothing Then
                ss = ""
            Else
                ss = CType(tlnode(0), String)
            End If
            Dim item As New TreeListViewItem(ss)
            If tlnode(1) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(tlnode(1))
            End If
            If tlnode(2) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(tlnode(2))
            End If
            If tlnode(3) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(tlnode(3))
            End If
            If tlnode(4) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(tlnode(4))
            End If
            If tlnode(5) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(tlnode(5))
            End If
            If tlnode(6) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(tlnode(6))
            End If
            tree.Items.Add(item)
            For j As Integer = 0 To tlnode.Nodes.Count - 1
                NodeTransTreeListViewItem(tlnode.Nodes(j), item)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds one item from columns 0 to 6 of node, in the same way as the root rows, adds it under
    ''' reitem, and recurses so that each descendant lands beneath its own parent item.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef reitem As TreeListViewItem)
        Dim ss As String = ""
        If node(0) Is Nothing Then
            ss = ""
        Else
            ss = CType(node(0), String)
        End If
        Dim item As New TreeListViewItem(ss)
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
        reitem.Items.Add(item)
        If node.Nodes.Count > 0 Then
            For j As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(j), item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as SWLGCL_ReportSelect, applied to tlQddeHz.
    ''' </summary>
    Private Sub DORLETOR_ReportSelect(ByVal bn As Boolean)
        Dim doc As New System.Drawing.Printing.PrintDocument
        Dim level As Integer = 0
        Dim dp As SumModeReport
        dp = New SumModeReport
        If bn Then
            level = 5
        Else
            level = GetLevel(tlQddeHz)
        End If
        If dp.Init(tlQddeHz, doc, level, "单宽流量分组表", tlQddeHz.Columns, False, False, -1, ReportBaseClass.ReportMode.SumMode) Then
            dp.PreviewPrint()
        End If
    End Sub

    ''' <summary>
    ''' Both relation tables use a fixed level of 5 in sum mode, and no view object check is made
    ''' before printing.
    ''' </summary>
    Private Sub ExpRationExcel()
        If index = 4 OrElse index = 5 Then
            Dim doc As New System.Drawing.Printing.PrintDocument
            Dim dp As New SumModeReport

            If index = 4 Then
                If dp.Init(tlSwlRationHz, doc, 5, "水位流量关系率定表", tlSwlRationHz.Columns, False, False, -1, ReportBaseClass.ReportMode.SumMode) Then
                    dp.PreviewPrint()
                End If
            ElseIf index = 5 Then
                If dp.Init(tlQDDERationHz, doc, 5, "单宽流量关系率定表", tlQDDERationHz.Columns, False, False, -1, ReportBaseClass.ReportMode.SumMode) Then
                    dp.PreviewPrint()
                End If
            End If


        End If
    End Sub

End Class
