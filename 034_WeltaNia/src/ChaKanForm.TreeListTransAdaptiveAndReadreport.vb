' Copies DevExpress TreeList rows into a TreeListView and drives report preview for the tabs of
' ChaKanForm. The Adaptive entry points build a new TreeListView from a range of root nodes, then
' hand each child to NodeTransTreeListViewItemAdaptive, which recurses depth first so the copy
' keeps the source hierarchy and order. NodeTransTreeListViewItem is the recursive variant that
' reads a fixed seven columns instead of the visible ones. The two button handlers both branch on
' TabZong.SelectedTab.Name, pick the tree control for that tab (and for some tabs a sub-tab
' index), and either build a DetailModeReport or SumModeReport directly or pass the work to a
' per-tab selector such as FbReportSelect.
Imports ReportCommonLib.ReportBaseClass
Imports ReportCommonLib
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码"

#End Region

#Region "处理Tree"
    ''' <summary>
    ''' Makes one item from cells 0 to 6 of node and appends it under reitem. Cell 0 becomes the
    ''' item text and cells 1 to 6 become six subitems in order, whether or not their columns are
    ''' visible. The node must therefore expose at least seven cells.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As TreeListNode, ByRef reitem As TreeListViewItem)
        Dim retext As String = ""
        ' Nothing and DBNull both become an empty string, so the text and every subitem slot is
        ' always filled and the columns stay aligned.
        If IsNothing(node.Item(0)) OrElse IsDBNull(node.Item(0)) Then
            retext = ""
        Else
            retext = node.Item(0)
        End If
        Dim rootitem As TreeListViewItem = New TreeListViewItem(retext)
        If IsNothing(node.Item(1)) OrElse IsDBNull(node.Item(1)) Then
            rootitem.SubItems.Add("")
        Else
            rootitem.SubItems.Add(node.Item(1))
        End If
        If IsNothing(node.Item(2)) OrElse IsDBNull(node.Item(2)) Then
            rootitem.SubItems.Add("")
        Else
            rootitem.SubItems.Add(node.Item(2))
        End If

        If IsNothing(node.Item(3)) OrElse IsDBNull(node.Item(3)) Then
            rootitem.SubItems.Add("")
        Else
            rootitem.SubItems.Add(node.Item(3))
        End If
        If IsNothing(node.Item(4)) OrElse IsDBNull(node.Item(4)) Then
            rootitem.SubItems.Add("")
        Else
            rootitem.SubItems.Add(node.Item(4))
        End If
        If IsNothing(node.Item(5)) OrElse IsDBNull(node.Item(5)) Then
            rootitem.SubItems.Add("")
        Else
            rootitem.SubItems.Add(node.Item(5))
        End If
        If IsNothing(node.Item(6)) OrElse IsDBNull(node.Item(6)) Then
            rootitem.SubItems.Add("")
        Else
            rootitem.SubItems.Add(node.Item(6))
        End If
        reitem.Items.Add(rootitem)
        ' Each child is added under rootitem rather than reitem, so the recursion rebuilds the
        ' full subtree depth first in the source order.
        If node.Nodes.Count > 0 Then
            For i = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(i), rootitem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies root nodes with indices startI through count, both inclusive, plus all their
    ''' descendants, into a new TreeListView returned through tlv.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListViewAdaptive(ByVal tl As DevExpress.XtraTreeList.TreeList, ByRef tlv As TreeListView, startI As Integer, count As Integer)
        ' The caller's variable is replaced by a new, empty view. Items already in any view the
        ' caller passed in are never added to.
        tlv = New TreeListView
        ' EndUpdate in the Finally block balances this call on every exit, including the early
        ' Exit Sub when tl is Nothing and any exception thrown while copying.
        tlv.BeginUpdate()
        Try
        ' With sorting off, items keep the order in which they are added, which is the TreeList's
        ' root order.
        tlv.Items.SortOrder = SortOrder.None
        If tl Is Nothing Then
            Exit Sub
        End If
        ' count is treated as the last index, not as a number of rows. Example: 5 root nodes and
        ' count 10 gives count 4, so rows 0 to 4 are copied. With no root nodes count becomes -1,
        ' and for any non-negative startI the loop does not run.
        If count > tl.Nodes.Count - 1 Then
            count = tl.Nodes.Count - 1
        End If
        For i = startI To count
            Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = tl.Nodes.Item(i)
            Dim rootItem As TreeListViewItem = Nothing
            Dim retext As String = ""
            If IsNothing(node.Item(0)) OrElse IsDBNull(node.Item(0)) Then
                retext = ""
            Else
                retext = node.Item(0)
            End If
            rootItem = New TreeListViewItem(retext)

            ' Column 0 is always used as the item text, even when it is hidden. Only columns 1 and
            ' up are filtered by visibility. Hidden columns are skipped rather than left blank, so
            ' later values shift left. Example: columns 0 to 3 with column 2 hidden give subitems
            ' from columns 1 and 3.
            If tl.Columns.Count > 1 Then
                For j = 1 To tl.Columns.Count - 1
                    If Not node.TreeList.Columns.Item(j).Visible Then
                        Continue For
                    End If
                    ' DBNull is written as an empty string, as it is in child rows.
                    If IsNothing(node.Item(j)) OrElse IsDBNull(node.Item(j)) Then
                        rootItem.SubItems.Add("")
                    Else
                        rootItem.SubItems.Add(node.Item(j))
                    End If
                Next
            End If
            tlv.Items.Add(rootItem)
            ' Only root nodes are limited by the index range. Every descendant of a copied root is
            ' copied through the recursive helper, however many there are.
            If node.Nodes.Count > 0 Then
                For j = 0 To node.Nodes.Count - 1
                    NodeTransTreeListViewItemAdaptive(node.Nodes(j), rootItem)
                Next

            End If


        Next
        Finally
            tlv.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' Same copy as the ranged overload, always starting at root index 0 and ending at most at
    ''' index 10000.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListViewAdaptive(ByVal tl As DevExpress.XtraTreeList.TreeList, ByRef tlv As TreeListView)
        tlv = New TreeListView
        tlv.BeginUpdate()
        Try
        tlv.Items.SortOrder = SortOrder.None
        If tl Is Nothing Then
            Exit Sub
        End If
        ' The cap is an inclusive index. Example: 20000 root nodes leave count at 10000, so 10001
        ' roots are copied. With 3 roots count becomes 2.
        Dim count As Integer = 10000
        If count > tl.Nodes.Count - 1 Then
            count = tl.Nodes.Count - 1
        End If
        For i = 0 To count
            Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = tl.Nodes.Item(i)
            Dim rootItem As TreeListViewItem = Nothing
            Dim retext As String = ""
            If IsNothing(node.Item(0)) OrElse IsDBNull(node.Item(0)) Then
                retext = ""
            Else
                retext = node.Item(0)
            End If
            rootItem = New TreeListViewItem(retext)

            If tl.Columns.Count > 1 Then
                For j = 1 To tl.Columns.Count - 1
                    If Not node.TreeList.Columns.Item(j).Visible Then
                        Continue For
                    End If
                    If IsNothing(node.Item(j)) OrElse IsDBNull(node.Item(j)) Then
                        rootItem.SubItems.Add("")
                    Else
                        rootItem.SubItems.Add(node.Item(j))
                    End If
                Next
            End If
            tlv.Items.Add(rootItem)
            If node.Nodes.Count > 0 Then
                For j = 0 To node.Nodes.Count - 1
                    NodeTransTreeListViewItemAdaptive(node.Nodes(j), rootItem)
                Next

            End If


        Next
        Finally
            tlv.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Recursive helper for the Adaptive copy. It builds the item for node using the same rules as
    ''' the root loop: cell 0 as text, visible columns 1 and up as subitems, Nothing or DBNull as an
    ''' empty string. It appends the item to tlvItem and then does the same for each child under the
    ''' new item.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItemAdaptive(ByVal node As TreeListNode, ByRef tlvItem As TreeListViewItem)
        Dim retext As String = ""
        If IsNothing(node.Item(0)) OrElse IsDBNull(node.Item(0)) Then
            retext = ""
        Else
            retext = node.Item(0)
        End If
        Dim rootitem As TreeListViewItem = New TreeListViewItem(retext)
        ' Visibility is read from node.TreeList, the node's own tree, so every level of the copy
        ' drops the same columns as the roots.
        If node.TreeList.Columns.Count > 1 Then
            For i = 1 To node.TreeList.Columns.Count - 1
                If Not node.TreeList.Columns.Item(i).Visible Then
                    Continue For
                End If
                If IsNothing(node.Item(i)) OrElse IsDBNull(node.Item(i)) Then
                    rootitem.SubItems.Add("")
                Else
                    rootitem.SubItems.Add(node.Item(i))
                End If
            Next
        End If
        tlvItem.Items.Add(rootitem)
        If node.Nodes.Count > 0 Then
            For i = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItemAdaptive(node.Nodes(i), rootitem)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Works in two phases. First it expands every node of the tree shown on the selected tab and
    ''' sub-tab. Then it creates a print document and previews the report for that tab. Detail
    ''' reports here get a fixed level (3 for the component tabs, 5 through the selectors given
    ''' True). The summary tabs still use GetLevel.
    ''' </summary>
    Private Sub BtnReadreport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnReadreport.Click
        If TabZong.SelectedTab.Name = "qddegj" Then
            tlQddemx.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "qddefbfx" Then
            If TabFbFormula.SelectedIndex = 0 Then
                tlFbfxqd.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 1 Then
                TreeFbDeFormual.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 2 Then
                TreeDEJJ.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 3 Then
                tlCsqd.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 4 Then
                TreeCSqdde.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 5 Then
                TreeCSJJ.ExpandAll()
            End If
        End If
        If TabZong.SelectedTab.Name = "qddecsqd" Then
            If TabControCuos.SelectedIndex = 0 Then
                tlCsqd1.ExpandAll()
            ElseIf TabControCuos.SelectedIndex = 1 Then
                TreeCSqdde1.ExpandAll()
            ElseIf TabControCuos.SelectedIndex = 2 Then
                TreeCSJJ1.ExpandAll()
            End If
        End If
        If TabZong.SelectedTab.Name = "qddegcl" Then
            ' Sub-tab indices 0 to 2 are matched explicitly. Any other index expands
            ' TreeCSQdDeResults.
            If TabDORLETOR.SelectedIndex = 0 Then
                tlGclqd.ExpandAll()
            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                TreeQdDeResult.ExpandAll()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                TreeCSQdResult.ExpandAll()
            Else
                TreeCSQdDeResults.ExpandAll()
            End If
        End If
        If TabZong.SelectedTab.Name = "qddezshz" Then
            tlZshz.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "qddemcdhz" Then
            tlMcdhz.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "swlgj" Then
            tlSwlmx.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "swlgcl" Then
            tlSwlhz.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "zbhz" Then
            tlZbhz.ExpandAll()
        End If
        Dim pd As New System.Drawing.Printing.PrintDocument
        If TabZong.SelectedTab.Name = "qddegj" Then
            ' The expansion above has already happened when this check stops the handler, so the
            ' tree stays expanded even though no report is shown.
            If gjviewObj Is Nothing Then
                MsgBox("请选择构件类型", MsgBoxStyle.Information, "算量")
                Exit Sub
            End If
            Dim dr As New DetailModeReport

            ' The report is previewed only when Init returns True. A False result ends the click
            ' with no message.
            If dr.Init(tlQddemx, pd, 3, "工程量计算式（按构件）", tlQddemx.Columns, False, False, -1, ReportMode.CUSTOM_SELECTION) Then
                dr.PreviewPrint()
            End If

        ElseIf TabZong.SelectedTab.Name = "qddefbfx" Then
            ' True is forwarded as isExpandAll. In FbReportSelect this makes the report use level
            ' 5 instead of GetLevel.
            FbReportSelect(True)
        ElseIf TabZong.SelectedTab.Name = "qddecsqd" Then
            CsReportSelect(True)
        ElseIf TabZong.SelectedTab.Name = "qddegcl" Then
            DORLETOR_ReportSelect(True)
        ElseIf TabZong.SelectedTab.Name = "qddezshz" Then
            Dim myreport As New SumModeReport
            Dim level As Integer = 0
            ' The summary reports take their level from GetLevel for the tree even in this
            ' expand-all handler, unlike the fixed levels used for the detail reports.
            level = GetLevel(tlZshz)
            If myreport.Init(tlZshz, pd, level, "房间装饰汇总表", tlZshz.Columns, False, False, -1, ReportMode.SUM_SELECTION) Then
                myreport.PreviewPrint()
            End If
        ElseIf TabZong.SelectedTab.Name = "qddemcdhz" Then
            Dim myreport As New SumModeReport
            Dim level As Integer = 0
            level = GetLevel(tlMcdhz)
            If myreport.Init(tlMcdhz, pd, level, "门窗洞汇总表", tlMcdhz.Columns, False, False, -1, ReportMode.SUM_SELECTION) Then
                myreport.PreviewPrint()
            End If
        ElseIf TabZong.SelectedTab.Name = "swlgj" Then
            Dim rt As New DetailModeReport
            ' This tab needs zdyviewObj, just as the component tab needs gjviewObj. The report is
            ' built only when it is set.
            If zdyviewObj Is Nothing Then
                MsgBox("请选择构件类型", MsgBoxStyle.Information, "算量")
                Exit Sub
            End If
            Dim strtile As String = ""
            ' The report title follows m_isQDMxRule. The tree and columns are the same for both
            ' titles.
            If Me.m_isQDMxRule = True Then
                strtile = "清单规则实物量明细"
            Else
                strtile = "定额规则实物量明细"
            End If
            If rt.Init(tlSwlmx, pd, 3, strtile, tlSwlmx.Columns, False, False, -1, ReportMode.CUSTOM_SELECTION) Then
                rt.PreviewPrint()
            End If
        ElseIf TabZong.SelectedTab.Name = "swlgcl" Then
            SWLGCL_ReportSelect(True)
        ElseIf TabZong.SelectedTab.Name = "zdyhzb" Then
            ' This tab has no branch in the expansion phase above, so expansion is up to
            ' Zdyhzb_ReportSelect and its True argument.
            Zdyhzb_ReportSelect(True, Me.m_isQDUserdefinedRule)
        ElseIf TabZong.SelectedTab.Name = "zbhz" Then
            Dim myreport As New SumModeReport
            Dim level As Integer = 0
            level = GetLevel(tlZbhz)
            If myreport.Init(tlZbhz, pd, level, "指标汇总表", tlZbhz.Columns, False, False, -1, ReportMode.SUM_SELECTION) Then
                myreport.PreviewPrint()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles BtnOpen. It runs the same tab dispatch as BtnReadreport_Click but does not expand
    ''' the trees first. It takes each detail level from GetLevel and passes False to the selectors.
    ''' It has no gjviewObj or zdyviewObj checks. The qddezshz and qddemcdhz tabs have no branch
    ''' here, so clicking on them does nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOpen.Click
        Dim pd As New System.Drawing.Printing.PrintDocument
        If TabZong.SelectedTab.Name = "qddegj" Then
            Dim level As Integer = 0
            level = GetLevel(tlQddemx)
            Dim dr As New DetailModeReport
            If dr.Init(tlQddemx, pd, level, "工程量计算式（按构件）", tlQddemx.Columns, False, False, -1, ReportMode.CUSTOM_SELECTION) Then
                dr.PreviewPrint()
            End If
        ElseIf TabZong.SelectedTab.Name = "qddefbfx" Then
            FbReportSelect(False)
        ElseIf TabZong.SelectedTab.Name = "qddecsqd" Then
            CsReportSelect(False)
        ElseIf TabZong.SelectedTab.Name = "qddegcl" Then
            DORLETOR_ReportSelect(False)
        ElseIf TabZong.SelectedTab.Name = "swlgj" Then
            Dim level As Integer = 0
            level = GetLevel(tlSwlmx)
            Dim rt As New DetailModeReport
            Dim strtile As String = ""
            If Me.m_isQDMxRule = True Then
                strtile = "清单规则实物量明细"
            Else
                strtile = "定额规则实物量明细"
            End If
            If rt.Init(tlSwlmx, pd, level, strtile, tlSwlmx.Columns, False, False, -1, ReportMode.CUSTOM_SELECTION) Then
                rt.PreviewPrint()
            End If
        ElseIf TabZong.SelectedTab.Name = "swlgcl" Then
            SWLGCL_ReportSelect(False)
        ElseIf TabZong.SelectedTab.Name = "zdyhzb" Then
            Zdyhzb_ReportSelect(False, Me.m_isQDUserdefinedRule)
        ElseIf TabZong.SelectedTab.Name = "zbhz" Then
            Dim myreport As New SumModeReport
            Dim level As Integer = 0
            level = GetLevel(tlZbhz)
            If myreport.Init(tlZbhz, pd, level, "指标汇总表", tlZbhz.Columns, False, False, -1, ReportMode.SUM_SELECTION) Then
                myreport.PreviewPrint()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Previews the report for the sub-tab selected in TabFbFormula. isExpandAll chooses a fixed
    ''' level of 5, while False takes GetLevel of that sub-tab's tree. Each sub-tab uses
    ''' DEFAULT_SELECTION, unlike the CUSTOM_SELECTION used by the component tabs.
    ''' </summary>
    Private Sub FbReportSelect(ByVal isExpandAll As Boolean)
        Dim pd As New System.Drawing.Printing.PrintDocument
        Dim level As Integer = 0
        ' Indices 0 to 2 are separate If blocks, while 3 to 5 form one If/ElseIf chain.
        ' SelectedIndex holds a single value, so exactly one report is built for indices 0 to 5.
        ' Any other index builds none.
        If TabFbFormula.SelectedIndex = 0 Then
            If isExpandAll Then
                level = 5
            Else
                level = GetLevel(tlFbfxqd)
            End If
            Dim dr As New DetailModeReport
            If dr.Init(tlFbfxqd, pd, level, "分部清单", tlFbfxqd.Columns, False, False, -1, ReportMode.DEFAULT_SELECTION) Then
                dr.PreviewPrint()
            End If
        End If
        If TabFbFormula.SelectedIndex = 1 Then
            Dim dr As New DetailModeReport
            If isExpandAll Then
                level = 5
            Else
                level = GetLevel(TreeFbDeFormual)
            End If
            If dr.Init(TreeFbDeFormual, pd, level, "分部清单定额", TreeFbDeFormual.Columns, False, False, -1, ReportMode.DEFAULT_SELECTION) Then
                dr.PreviewPrint()
            End If
        End If
        If TabFbFormula.SelectedIndex = 2 Then
            Dim dr As New DetailModeReport
            If isExpandAll Then
                level = 5
            Else
                level = GetLevel(TreeDEJJ)
            End If
            If dr.Init(TreeDEJJ, pd, level, "分部定额计价", TreeDEJJ.Columns, False, False, -1, ReportMode.DEFAULT_SELECTION) Then
                dr.PreviewPrint()
            End If
        End If
        ' Indices 3 to 5 reuse the measure trees that BtnReadreport_Click expands for this tab, so
        ' isExpandAll True pairs an expanded tree with level 5.
        If TabFbFormula.SelectedIndex = 3 Then
            Dim dr As New DetailModeReport
            If isExpandAll Then
                level = 5
            Else
                level = GetLevel(tlCsqd)
            End If
            If dr.Init(tlCsqd, pd, level, "措施清单", tlCsqd.Columns, False, False, -1, ReportMode.DEFAULT_SELECTION) Then
                dr.PreviewPrint()
            End If
        ElseIf TabFbFormula.SelectedIndex = 4 Then
            Dim dr As New DetailModeReport
            If isExpandAll Then
                level = 5
            Else
                level = GetLevel(TreeCSqdde)
            End If
            If dr.Init(TreeCSqdde, pd, level, "措施清单定额", TreeCSqdde.Columns, False, False, -1, ReportMode.DEFAULT_SELECTION) Then
                dr.PreviewPrint()
            End If
        ElseIf TabFbFormula.SelectedIndex = 5 Then
            Dim dr As New DetailModeReport
            If isExpandAll Then
                level = 5
            Else
                level = GetLevel(TreeCSJJ)
            End If
            If dr.Init(TreeCSJJ, pd, level, "措施定额计价", TreeCSJJ.Columns, False, False, -1, ReportMode.DEFAULT_SELECTION) Then
                dr.PreviewPrint()
            End If
        End If
    End Sub
End Class
