' A dialog that turns one of four caller-supplied DevExpress tree lists into a print-preview
' report. The user picks a grouping (by item or by bill/quota) with the radio buttons and a mode
' (detail or summary) with the check boxes. The export handler checks that the matching tree has
' rows, and then sends detail requests to ExpExcel and summary requests to ExpZdyExcel. Both call
' SetIndex first, which turns the control state into a code from 0 to 3 that picks the tree and
' the report title. Before showing the form, the caller must fill the tree fields, and for detail
' mode also gjviewObj or zdyviewObj.
Imports DevExpress.XtraTreeList.Nodes
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports ReportCommonLib
Imports System.Data.OleDb
Imports System.Data.SqlClient
Public Class ExportExcel
    Public TreeGJFormula As DevExpress.XtraTreeList.TreeList     '构件计算
    Public TreezdyFormula As DevExpress.XtraTreeList.TreeList    '自定义量
    Public TreegclswlResult As DevExpress.XtraTreeList.TreeList   '工程量实物量
    Public TreeQdDeResult As DevExpress.XtraTreeList.TreeList    '清单定额结果
    ''' <summary>
    ''' Per-depth sibling cursors for GetLevel: itemIdx(d) is the position of the current node among
    ''' its siblings at depth d, which covers levels 0 to 5.
    ''' </summary>
    Public itemIdx(5) As Integer                          '树的索引
    ''' <summary>
    ''' Set by SetIndex: 0 means bill/quota detail, 1 bill/quota summary, 2 item detail and 3 item
    ''' summary.
    ''' </summary>
    Public index As Integer = 0                                  '报表弹出形式
    ''' <summary>
    ''' Only tested for Nothing: ExpExcel refuses to print the component-formula tree (index 0)
    ''' while this is unset, and the custom-quantity tree (index 2) while zdyviewObj is unset.
    ''' </summary>
    Public gjviewObj As GjView = Nothing
    Public zdyviewObj As GjView = Nothing

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts on item grouping in detail mode, so the first click of Export is already a valid
    ''' combination.
    ''' </summary>
    Private Sub ExportExcel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rbtItem.Checked = True
        chkDetail.Checked = True
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' The check-box handlers stop both boxes from being checked at once, but unchecking one
        ' leaves both clear, and that case is rejected here.
        If chkColl.Checked = False AndAlso chkDetail.Checked = False Then
            MessageBox.Show("请选择需要的统计方式。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            ' Each summary or detail choice first checks its own tree; an empty or missing tree
            ' exits without closing the form.
            If rbtItem.Checked Then '按构件统计
                If chkColl.Checked Then
                    If TreegclswlResult Is Nothing OrElse TreegclswlResult.Nodes.Count = 0 Then
                        MessageBox.Show("当前无工程计算结果。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ExpZdyExcel()
                Else
                    If chkDetail.Checked Then
                        If TreezdyFormula Is Nothing OrElse TreezdyFormula.Nodes.Count = 0 Then
                            MessageBox.Show("当前无工程计算结果。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        ExpExcel()
                    End If
                End If
            End If
            ' At most one radio button is checked, so at most one of these two blocks runs an
            ' export.
            If rbtQDDE.Checked Then '按清单定额统计 
                If chkColl.Checked Then
                    If TreeQdDeResult Is Nothing OrElse TreeQdDeResult.Nodes.Count = 0 Then
                        MessageBox.Show("当前无工程计算结果。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ExpZdyExcel()
                Else
                    If chkDetail.Checked Then
                        If TreeGJFormula Is Nothing OrElse TreeGJFormula.Nodes.Count = 0 Then
                            MessageBox.Show("当前无工程计算结果。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        ExpExcel()
                    End If
                End If
            End If
        End If
        ' The form also closes when neither radio button is checked, and in that case nothing is
        ' exported.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Detail report: index 2 prints TreezdyFormula and index 0 prints TreeGJFormula, each with a
    ''' fixed level of 5 and the tree's own columns; preview opens only when Init returns True.
    ''' </summary>
    Private Sub ExpExcel()
        SetIndex()
        Dim printDoc As PrintDocument = New PrintDocument()
        Dim detailReportOBJ As DetailModeReport = New DetailModeReport()
        ' Only 0 or 2 are possible here, because this method is reached only while chkDetail is
        ' checked.
        If index = 2 Then
            If Me.zdyviewObj Is Nothing Then
                MsgBox("无工程计算结果", MsgBoxStyle.Information, "提示")
                Return
            End If
            If detailReportOBJ.Init(TreezdyFormula, printDoc, 5, "工程量计算式", TreezdyFormula.Columns, False, False, -1, ReportBaseClass.ReportMode.Detail) Then
                detailReportOBJ.PreviewPrint()
            End If
        ElseIf index = 0 Then
            If Me.gjviewObj Is Nothing Then
                MsgBox("无工程计算结果", MsgBoxStyle.Information, "提示")
                Return
            End If
            If detailReportOBJ.Init(TreeGJFormula, printDoc, 5, "构件计算式", TreeGJFormula.Columns, False, False, -1, ReportBaseClass.ReportMode.Detail) Then
                detailReportOBJ.PreviewPrint()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Summary report: index 3 prints the quantity/physical-quantity tree and index 1 prints the
    ''' bill/quota tree, both with bn True, so the level is fixed at 5 rather than measured.
    ''' </summary>
    Private Sub ExpZdyExcel()
        SetIndex()
        Dim TreeView As New TreeListView
        If index = 3 Then
            SWLGCL_ReportSelect(True)
        ElseIf index = 1 Then
            DORLETOR_ReportSelect(True)
        End If
    End Sub

    ''' <summary>
    ''' Together with chkColl_CheckedChanged, this makes the two boxes act like a radio pair that
    ''' can also be left empty.
    ''' </summary>
    Private Sub chkDetail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDetail.CheckedChanged
        If chkDetail.Checked = True Then
            chkColl.Checked = False
        End If
    End Sub

    Private Sub chkColl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColl.CheckedChanged
        If chkColl.Checked = True Then
            chkDetail.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' If neither box is checked, index keeps its earlier value.
    ''' </summary>
    Private Sub SetIndex()
        If chkColl.Checked = True Then
            If rbtItem.Checked = True Then
                index = 3
            ElseIf rbtQDDE.Checked Then
                index = 1
            End If
        ElseIf chkDetail.Checked = True Then
            If rbtItem.Checked = True Then
                index = 2
            ElseIf rbtQDDE.Checked Then
                index = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' bn selects the depth passed to Init: True gives a fixed 5, and False measures the levels
    ''' currently expanded in TreegclswlResult through GetLevel.
    ''' </summary>
    Private Sub SWLGCL_ReportSelect(ByVal bn As Boolean) '工程量实物量
        Dim printDoc As PrintDocument = New PrintDocument()
        Dim nlevel As Integer = 0
        Dim sumReportOBJ As SumModeReport = New SumModeReport()
        '这里有两种打印方式，第一种，当前的实际实物量树形结构，第二种当前要打印的级次

        If bn = True Then
            nlevel = 5
        Else
            nlevel = GetLevel(Me.TreegclswlResult)
        End If
        If sumReportOBJ.Init(Me.TreegclswlResult, printDoc, nlevel, "工程量实物量", Me.TreegclswlResult.Columns, False, False, -1, ReportBaseClass.ReportMode.Sum) Then
            sumReportOBJ.PreviewPrint()
        End If
    End Sub

    ''' <summary>
    ''' Walks every node in pre-order without recursion, using itemIdx as sibling cursors, and
    ''' returns one more than the deepest level of any expanded node that has children; an empty or
    ''' fully collapsed tree gives 0. Example: an expanded root with collapsed children gives 0 + 1
    ''' = 1.
    ''' </summary>
    Private Function GetLevel(ByVal data As DevExpress.XtraTreeList.TreeList) As Integer
        Dim tn As TreeListNode
        Dim nextTn As TreeListNode
        Dim ndx As Integer
        Dim ParentNode As TreeListNode
        Dim iRet As Integer

        If data.Nodes.Count = 0 Then Return 0
        tn = data.Nodes(0)
        iRet = 0
        itemIdx(tn.Level) = 0

        While True
            ' Nodes.Count works as a Boolean here, so any non-zero count counts as having
            ' children.
            If tn.Nodes.Count AndAlso tn.Expanded = True Then
                If iRet <= tn.Level Then iRet = tn.Level + 1
            End If
            ' The walk goes down even into collapsed nodes, so expanded nodes below a collapsed
            ' parent still raise the result.
            If tn.Nodes.Count Then
                tn = tn.Nodes(0)
                itemIdx(tn.Level) = 0
                Continue While
            End If
            ParentNode = tn.ParentNode

            ' A leaf was reached: climb until some ancestor has a next sibling, then resume the
            ' outer descent from it.
            While True
                If tn.Level = 0 Then
                    ' The last root has been finished, so the whole tree has been visited.
                    If itemIdx(0) = data.Nodes.Count - 1 Then
                        Return iRet
                    Else
                        itemIdx(0) += 1
                        tn = data.Nodes(itemIdx(0))
                        Exit While
                    End If
                End If
                ' The last child of ParentNode is done: move up one level and test the parent's
                ' own siblings.
                If itemIdx(tn.Level) = ParentNode.Nodes.Count - 1 Then
                    tn = ParentNode
                    ParentNode = tn.ParentNode
                Else
                    itemIdx(tn.Level) += 1
                    tn = ParentNode.Nodes(itemIdx(tn.Level))
                    Exit While
                End If
            End While
        End While
    End Function


    ''' <summary>
    ''' Builds a fresh TreeListView into the ByRef argument; a Nothing source leaves it empty. Each
    ''' root's cells 0 to 6 become the item text plus six subitems, with Nothing turned into "", and
    ''' children are copied recursively. SortOrder None keeps the source order.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(ByVal treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As TreeListView)
        Dim item As TreeListViewItem
        tree = New TreeListView()
        tree.Items.SortOrder = System.Windows.Forms.SortOrder.None
        If treelist Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To treelist.Nodes.Count - 1
            Dim Tn As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes(i)
            Dim strText As String = ""
            If Tn(0) Is Nothing Then
                strText = ""
            Else
                strText = Tn(0)
            End If
            item = New TreeListViewItem(strText)
            If Tn(1) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(Tn(1))
            End If
            If Tn(2) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(Tn(2))
            End If
            If Tn(3) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(Tn(3))
            End If

            If Tn(4) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(Tn(4))
            End If
            If Tn(5) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(Tn(5))
            End If
            If Tn(6) Is Nothing Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(Tn(6))
            End If

            tree.Items.Add(item)

            For j As Integer = 0 To Tn.Nodes.Count - 1
                NodeTransTreeListViewItem(Tn.Nodes(j), item)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Recursive step of the copy: it adds the node under reitem, using the same seven-cell layout,
    ''' and then its children in order, so depth and sibling order match the source tree.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef reitem As TreeListViewItem)
        Dim strText As String = ""
        If node(0) Is Nothing Then
            strText = ""
        Else
            strText = node(0)
        End If
        Dim Item As TreeListViewItem = New TreeListViewItem(strText)
        If node(1) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(1))
        End If
        If node(2) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(2))
        End If
        If node(3) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(3))
        End If

        If node(4) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(4))
        End If
        If node(5) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(5))
        End If
        If node(6) Is Nothing Then
            Item.SubItems.Add("")
        Else
            Item.SubItems.Add(node(6))
        End If

        reitem.Items.Add(Item)
        If node.Nodes.Count > 0 Then
            For i As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(i), Item)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Same as SWLGCL_ReportSelect, but for TreeQdDeResult: bn True fixes the level at 5, and False
    ''' measures the expanded depth with GetLevel.
    ''' </summary>
    Private Sub DORLETOR_ReportSelect(ByVal bn As Boolean) '工程量
        Dim printDoc As PrintDocument = New PrintDocument()
        Dim nlevel As Integer = 0
        Dim sumReportOBJ As SumModeReport = New SumModeReport()

        '这里有两种打印方式，第一种，当前的实际实物量树形结构，第二种当前要打印的级次

        If bn = True Then
            nlevel = 5
        Else
            nlevel = GetLevel(Me.TreeQdDeResult)
        End If
        If sumReportOBJ.Init(Me.TreeQdDeResult, printDoc, nlevel, "清单定额", Me.TreeQdDeResult.Columns, False, False, -1, ReportBaseClass.ReportMode.Sum) Then
            sumReportOBJ.PreviewPrint()
        End If
    End Sub
End Class
