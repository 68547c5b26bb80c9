' Shows a print preview of one of four DevExpress tree lists, chosen by the public index field.
' Export sends indexes 0 and 2 to ExpExcel, which builds a DetailModeReport over a formula tree,
' but only once the matching view object has been set. Indexes 1 and 3 go to ExpZdyExcel, which
' builds a SumModeReport over a result tree. The helpers copy a DevExpress tree into a
' TreeListView recursively, and GetLevel walks a tree depth first, using the shared itemIdx array
' as a sibling cursor for each depth.
Option Explicit On
Imports System.Windows.Forms
Imports ReportCommonLib
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports CPTCalc.BaseClass
Imports System.Drawing.Printing

Public Class SomeDataExport
    ''' <summary>
    ''' The caller must assign these trees before Export. Each report reads the chosen tree's
    ''' Columns, so the selected tree cannot be Nothing.
    ''' </summary>
    Public TreeGJFormula, TreezdyFormula, TreegclswlResult, TreeQdDeResult As DevExpress.XtraTreeList.TreeList
    ''' <summary>
    ''' Six slots, for depths 0 to 5. GetLevel keeps one child position per depth here, so it cannot
    ''' walk a tree with nodes deeper than level 5.
    ''' </summary>
    Public itemIdx(5) As Integer
    ''' <summary>
    ''' 0 selects TreeGJFormula, 1 TreeQdDeResult, 2 TreezdyFormula and 3 TreegclswlResult. Any
    ''' other value makes Export do nothing.
    ''' </summary>
    Public index As Integer = 0
    ''' <summary>
    ''' These are only checked for Nothing, as a sign that a calculation has run before reports 0
    ''' and 2 are allowed.
    ''' </summary>
    Public gjviewObj As GjView = Nothing, zdyviewObj As GjView = Nothing
    Public Sub Export()
        Select Case index
            Case 0, 2
                ExpExcel()

            Case 1, 3
                ExpZdyExcel()
        End Select
    End Sub

    Private Sub ExpExcel()
        Dim defPrintDocument As New PrintDocument
        Dim treeReport As New DetailModeReport

        If index = 2 Then
            If zdyviewObj Is Nothing Then
                ' Tells the user to click "Calculate" first and then "Report generation", and
                ' shows no report.
                MsgBox("请先点击““计算””,再点击““报表生成””。", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            ' The report is built at depth 5 from all of the tree's columns, and the preview opens
            ' only if Init returns True.
            If treeReport.Init(TreezdyFormula, defPrintDocument, 5, "管井基本计算公式", TreezdyFormula.Columns, False, False, -1, DetailModeReport.ReportMode.report_new) = True Then
                treeReport.PreviewPrint()
            End If
        ElseIf index = 0 Then
            If gjviewObj Is Nothing Then
                MsgBox("请先点击““计算””,再点击““报表生成””。", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            If treeReport.Init(TreeGJFormula, defPrintDocument, 5, "管井基本计算公式", TreeGJFormula.Columns, False, False, -1, DetailModeReport.ReportMode.report_new) = True Then
                treeReport.PreviewPrint()
            End If
        End If
    End Sub

    Private Sub ExpZdyExcel()
        Dim treeview As New TreeListView

        ' True fixes the report depth at 5, so GetLevel is not consulted on this path.
        If index = 3 Then
            SWLGCL_ReportSelect(True)
            Exit Sub
        ElseIf index = 1 Then
            DORLETOR_ReportSelect(True)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds tree as a new TreeListView and hands it back through ByRef, replacing whatever the
    ''' caller passed in. Column 0 of each top-level node becomes the item text and columns 1 to 6
    ''' become sub-items, with Nothing turned into "". Children are appended by
    ''' NodeTransTreeListViewItem.
    ''' </summary>
    Private Sub TreeListTransTreeListView(treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As TreeListView)
        tree = New TreeListView
        ' With no sorting, the items keep the source node order.
        tree.Items.SortOrder = SortOrder.None
        If treelist IsNot Nothing Then
            ' This local shadows the index field and only holds the last top-level position.
            Dim index As Integer = treelist.Nodes.Count - 1
            For i As Integer = 0 To index
                Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes(i)
                Dim nodeName As String = ""
                If node(0) Is Nothing Then
                    nodeName = ""
                Else
                    nodeName = node(0)
                End If
                Dim item As New System.Windows.Forms.TreeListViewItem(nodeName)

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
                Dim count As Integer = node.Nodes.Count - 1
                Dim j As Integer = 0
                For j = 0 To count
                    NodeTransTreeListViewItem(node.Nodes(j), item)
                Next
            Next

        End If
    End Sub
    ''' <summary>
    ''' Copies one node's columns 0 to 6 into a new item under reitem, with Nothing turned into "".
    ''' It then recurses into every child in order, so the whole subtree is rebuilt depth first. It
    ''' uses no instance state.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef reitem As TreeListViewItem)
        Dim nodeName As String = ""
        If node(0) Is Nothing Then
            nodeName = ""
        Else
            nodeName = node(0)
        End If
        Dim item As New System.Windows.Forms.TreeListViewItem(nodeName)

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
            Dim index As Integer = node.Nodes.Count - 1
            Dim i As Integer
            For i = 0 To index
                NodeTransTreeListViewItem(node.Nodes(i), item)
            Next
        End If
    End Sub

    Private Sub SWLGCL_ReportSelect(bn As Boolean)
        Dim defPrintDocument As New PrintDocument
        Dim level As Integer = 0
        Dim treeReport As New SumModeReport

        ' When bn is False, the depth comes from GetLevel on the tree's current expansion state
        ' instead of the fixed 5.
        If bn Then
            level = 5
        Else
            level = GetLevel(TreegclswlResult)
        End If
        If treeReport.Init(TreegclswlResult, defPrintDocument, level, "水文地质计算", TreegclswlResult.Columns, False, False, -1, DetailModeReport.ReportMode.report_new) = True Then
            treeReport.PreviewPrint()
        End If
    End Sub

    Private Sub DORLETOR_ReportSelect(bn As Boolean)
        Dim defPrintDocument As New PrintDocument
        Dim level As Integer = 0
        Dim treeReport As New SumModeReport

        ' Same depth choice as SWLGCL_ReportSelect, applied to TreeQdDeResult.
        If bn Then
            level = 5
        Else
            level = GetLevel(TreeQdDeResult)
        End If
        If treeReport.Init(TreeQdDeResult, defPrintDocument, level, "管井计算", TreeQdDeResult.Columns, False, False, -1, DetailModeReport.ReportMode.report_new) = True Then
            treeReport.PreviewPrint()
        End If
    End Sub

    ''' <summary>
    ''' Returns one more than the deepest level of any expanded node that has children, or 0 for an
    ''' empty tree. For example, expanded root A with leaf child B gives 1, and collapsed A gives 0.
    ''' The walk is preorder without recursion: itemIdx(level) records which sibling is current at
    ''' each depth.
    ''' </summary>
    Private Function GetLevel(ByVal data As DevExpress.XtraTreeList.TreeList) As Integer
        If data.Nodes.Count = 0 Then
            Return 0
        End If
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes(0)
        Dim maxLevel As Integer = 0
        itemIdx(node.Level) = 0
        Do While (True)
            ' The maxLevel <= node.Level test means maxLevel only ever grows.
            If node.Nodes.Count <> 0 AndAlso node.Expanded AndAlso maxLevel <= node.Level Then
                maxLevel = node.Level + 1
            End If
            If node.Nodes.Count > 0 Then
                ' Descend to the first child and reset that depth's cursor.
                node = node.Nodes(0)
                itemIdx(node.Level) = 0
            Else
                Dim parent As DevExpress.XtraTreeList.Nodes.TreeListNode = node.ParentNode
                While (True)
                    ' Back at the top level: either the last root has been finished, so return, or
                    ' move to the next root and restart the outer loop.
                    If node.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            Return maxLevel
                        End If
                        itemIdx(0) += 1
                        node = data.Nodes(itemIdx(0))
                        Continue Do
                    End If
                    ' If this node is the last child, climb to its parent and test again.
                    ' Otherwise stop climbing.
                    If itemIdx(node.Level) = parent.Nodes.Count - 1 Then
                        node = parent
                        parent = node.ParentNode
                    Else
                        Exit While
                    End If
                End While
                ' Step to the next sibling under the same parent, for example from child 0 to
                ' child 1.
                itemIdx(node.Level) += 1
                node = parent.Nodes(itemIdx(node.Level))
            End If
        Loop
    End Function

End Class
