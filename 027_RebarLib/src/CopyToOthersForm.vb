' Shows a dialog that copies the rebar data of one selected component onto other components picked
' in a checkable tree. The same DataTable, keyed by id/pid, builds both trees. The left TreeView
' lists every component; selecting a level-3 node there rebuilds the right DevExpress TreeList
' without that component. On OK, the source's computed-result rows, rebar item rows and their
' parameter rows are read and re-inserted under each checked target. Existing target data is
' either deleted first or the target is skipped, depending on the user's answer.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList.Nodes
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports BaseControlLib.ControlHelper.TreeTool
Imports RebarEngine
Imports SqlDbOperating.DBOperationClass

Public Class CopyToOthersForm
    Dim rebarDT As DataTable = Nothing
    Dim SelectNodeId As String = ""

    ''' <summary>
    ''' Must be called before the form is shown, because Load reads rebarDT. SelectNodeId is the
    ''' component to preselect in the source tree.
    ''' </summary>
    Public Sub init(doc As Document, rebarDT As DataTable, SelectNodeId As String)
        Me.rebarDT = rebarDT
        Me.SelectNodeId = SelectNodeId
    End Sub

    Private Sub CopyToOthersForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadSourceData(SourceTreeList, rebarDT)

    End Sub

    ''' <summary>
    ''' Checking a node cascades its state down to its children and then up to its ancestors. Bulk
    ''' select or clear of the whole tree is left to the buttons below.
    ''' </summary>
    Private Sub TargetTreeView_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles TargetTreeView.AfterCheckNode
        Call SetCheckedChildNodes(e.Node, e.Node.CheckState)
        Call SetCheckedParentNodes(e.Node, e.Node.CheckState)

    End Sub
    Private Sub ExpandBtn_Click(sender As Object, e As EventArgs) Handles ExpandBtn.Click
        TargetTreeView.ExpandAll()
    End Sub

    Private Sub ShrinkBtn_Click(sender As Object, e As EventArgs) Handles ShrinkBtn.Click
        TargetTreeView.CollapseAll()
    End Sub

    Private Sub SeleceAllBtn_Click(sender As Object, e As EventArgs) Handles SeleceAllBtn.Click
        SetTreeListCheckState(TargetTreeView, CheckState.Checked)
    End Sub

    Private Sub ClearAllBtn_Click(sender As Object, e As EventArgs) Handles ClearAllBtn.Click
        SetTreeListCheckState(TargetTreeView, CheckState.Unchecked)
    End Sub

    '加载构件数据
    Private Function LoadSourceData(tree As TreeView, rebarDt As DataTable) As Boolean
        ' Adds a fixed root node, so work-type rows land at level 1 and components at level 3. The
        ' AfterSelect and OK handlers rely on that depth. The method returns False when the table
        ' has no pid=0 rows, but the bare root is still added.
        tree.Nodes.Clear()
        Dim projectDirNode As New TreeNode("司屯东Ⅲ号通风井")
        tree.Nodes.Add(projectDirNode)
        Dim dataRows = rebarDt.Select("pid=0")
        If (dataRows.Length <= 0) Then
            Return False
        End If

        For Each dr As DataRow In dataRows
            Dim id As String = dr("id")
            Dim name As String = dr("名称")
            Dim workTypeNode = New TreeNode(name)
            workTypeNode.Tag = id
            tree.Nodes(0).Nodes.Add(workTypeNode)
            RebarTreeAllChild(workTypeNode, id, rebarDt)
        Next
        tree.ExpandAll()

        Return True
    End Function

    Private Sub RebarTreeAllChild(treeNode As TreeNode, pid As String, dt As DataTable)
        ' The filter is built by string concatenation, so pid must be numeric text, for example
        ' "12" gives "pid=12".
        Dim dataRows = dt.Select("pid=" & pid)
        If (dataRows.Length <= 0) Then
            Return
        End If

        For Each dr As DataRow In dataRows
            Dim id As String = dr("id")
            Dim name As String = dr("名称")
            Dim workPid As String = dr("workPid")
            Dim newTreeNode As TreeNode
            ' A row with an empty workPid is shown only if it has child rows, so empty grouping
            ' rows are hidden. Rows with a workPid are kept even when they are leaves.
            If (String.IsNullOrEmpty(workPid)) Then
                Dim chRows = dt.Select("pid=" & id)
                If (chRows.Count <= 0) Then
                    Continue For
                End If
            End If
            newTreeNode = New TreeNode(name)
            newTreeNode.Tag = id
            treeNode.Nodes.Add(newTreeNode)
            ' Preselecting the node whose id was passed to init raises AfterSelect, which in turn
            ' fills the target tree.
            If SelectNodeId = id Then
                SourceTreeList.SelectedNode = newTreeNode
            End If

            RebarTreeAllChild(newTreeNode, id, dt)
        Next
    End Sub

    Private Sub SourceTreeList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles SourceTreeList.AfterSelect
        Call SetTreeViewSelectedEvent(SourceTreeList)
        ' The target tree is cleared for every selection. Only a level-3 component repopulates it,
        ' so choosing a group leaves the target side empty.
        TargetTreeView.Nodes.Clear()
        Dim level = SourceTreeList.SelectedNode.Level
        If (level <> 3) Then
            Return
        End If

        ' Tracks the current source component, which OK uses to read the source data and which the
        ' target builder uses to exclude the source.
        SelectNodeId = SourceTreeList.SelectedNode.Tag.ToString
        LoadTargetData(TargetTreeView, rebarDT)

    End Sub
    Private Sub LoadTargetData(tree As TreeList, rebarDT As DataTable)
        Dim dataRows = rebarDT.Select("pid=0")
        If dataRows.Length <= 0 Then
            Return
        End If
        For Each dr As DataRow In dataRows
            Dim id As String = dr("id")
            Dim name As String = dr("名称")
            ' Passing -1 as the parent appends a root node. The target tree has no extra root, so
            ' its components sit at level 2, not level 3.
            Dim workTypeNode = TargetTreeView.AppendNode(New Object() {name}, -1)
            workTypeNode.Tag = id
            RebarTreeAllChild(workTypeNode, id, rebarDT)
        Next

        TargetTreeView.EndUnboundLoad()

        TargetTreeView.ExpandAll()
    End Sub

    Private Sub RebarTreeAllChild(treeNode As TreeListNode, pid As String, dt As DataTable)
        Dim dataRows = dt.Select("pid=" & pid)
        If (dataRows.Length <= 0) Then
            Return
        End If

        For Each dr As DataRow In dataRows
            Dim id As String = dr("id")
            ' The source component is left out so it can never be chosen as its own copy target.
            If SelectNodeId = id Then
                Continue For
            End If
            Dim name As String = dr("名称")
            Dim workPid As String = dr("workPid")
            Dim newTreeNode As TreeListNode
            If (String.IsNullOrEmpty(workPid)) Then
                Dim chRows = dt.Select("pid=" & id)
                If (chRows.Count <= 0) Then
                    Continue For
                End If
            End If
            ' The third argument becomes the node's Tag, which is the id that OK later reads from
            ' the checked node.
            newTreeNode = TargetTreeView.AppendNode(New Object() {name}, treeNode, id)

            RebarTreeAllChild(newTreeNode, id, dt)
        Next
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click

        ' The level-3 check mirrors AfterSelect, ensuring SelectNodeId refers to a component
        ' rather than a group.
        If SourceTreeList.SelectedNode Is Nothing OrElse SourceTreeList.SelectedNode.Level <> 3 Then
            MsgBox("请选择构件", MsgBoxStyle.Information, "提示")
            Return
        End If

        Dim fromDT As DataTable = Load_gj_compute_result(SelectNodeId)
        Dim fromRebars As DataTable = Load_pub_rebar(SelectNodeId)

        If fromRebars Is Nothing OrElse fromDT Is Nothing Then
            MsgBox("原钢筋数据为空！！！", MsgBoxStyle.Information, "提示")
            Return
        End If

        '目标构件数据
        Dim iSExist_pub_rebar As Boolean = False
        Dim nodelist As New List(Of Integer)
        ' Walks exactly three levels (work type, group, component). Only checked nodes at the
        ' third level are collected. The Tag is converted to Integer when it is added to the list.
        For Each node As TreeListNode In TargetTreeView.Nodes
            If (node.Nodes.Count = 0) Then
                Continue For
            End If
            For Each node2 As TreeListNode In node.Nodes
                If (node2.Nodes.Count = 0) Then
                    Continue For
                End If
                For Each node3 As TreeListNode In node2.Nodes
                    If node3.CheckState = CheckState.Checked Then
                        nodelist.Add(node3.Tag)
                        ' After one target is found to hold rebar items, no further database
                        ' checks are made for the prompt.
                        If Not iSExist_pub_rebar Then
                            If IsExit_pub_rebar(node3.Tag.ToString) Then
                                iSExist_pub_rebar = True
                            End If
                        End If
                    End If

                Next
            Next
        Next
        If nodelist.Count = 0 Then
            ' With nothing checked, answering Yes still closes the dialog with OK, copying
            ' nothing.
            If MsgBox("请选择目标构件", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                DialogResult = System.Windows.Forms.DialogResult.OK
                Close()
            End If
            Return
        End If

        Dim isCover As Boolean = False
        If iSExist_pub_rebar Then
            If MsgBox("已存在原钢筋数据，是否覆盖存在的数据？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                isCover = True
            End If
        End If

        Dim i As Integer = 0
        For Each id As Integer In nodelist
            ' Overwriting deletes the target's existing results, items and parameters first.
            ' Declining skips every target that already has items, so existing data is never
            ' merged.
            If (isCover) Then
                DeleteData(id)
            Else
                If IsExit_pub_rebar(id.ToString) Then
                    Continue For
                End If
            End If


            For Each dr As DataRow In fromDT.Rows
                ' A result row and its rebar item are linked by an offset of 200000. For example,
                ' result id 15 pairs with item id 200015.
                Dim fRebarDR_id As Integer = CInt(dr("id")) + 200000
                Dim cRowDR As DataRow = fromRebars.Select("id=" & fRebarDR_id)(0)
                ' Each copied item gets a fresh pub_rebar id, which is also passed as the fourth
                ' argument of the insert.
                Dim tid As Integer = SqlDbOperating.DBOperationClass.GetTableNextID("pub_rebar")

                Dim Name As String = cRowDR("Name")
                Dim Shape As String = cRowDR("Shape")
                Dim DimA As String = cRowDR("DimA")
                Dim DimB As String = cRowDR("DimB")
                Dim DimC As String = cRowDR("DimC")
                Dim DimD As String = cRowDR("DimD")

                Call RebarEngine.SqlRebarData.Insert_gj_dg_item(tid, id, Name, tid, Shape, DimA, DimB, DimC, DimD)

                Dim rebarModel As RebarEngine.SteelModuleDb = New RebarEngine.SteelModuleDb(dr)
                Dim newId = RebarEngine.GjResultUtility.Get_gj_compute_result_MinId()
                rebarModel.Id = newId
                ' Keeps the same offset link for the copy. For example, a new item tid of 200040
                ' gives the new result row Fid 40.
                rebarModel.Fid = tid - 200000

                Call RebarEngine.GjResultUtility.addRebarToDB(rebarModel)

                ' Parameters are read from the source item id and re-inserted under the new tid,
                ' one row per property and value.
                Dim dt As DataSet = RebarEngine.SqlRebarData.Load_gj_dg_item_param(fRebarDR_id)
                If Not dt Is Nothing Then
                    For Each p_row As DataRow In dt.Tables(0).Rows
                        Dim PropID As String = p_row("t_property")
                        Dim Value As String = p_row("t_value")
                        Call RebarEngine.SqlRebarData.Insert_gj_dg_item_param(tid, PropID, Value)
                    Next
                End If

            Next

            ' i counts the target components that received data; targets skipped as already
            ' populated are not counted.
            i = i + 1
        Next

        MsgBox("已复制" & i & "根钢筋信息到指定构件下！", MsgBoxStyle.Information, "提示")
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancleBtn_Click(sender As Object, e As EventArgs) Handles CancleBtn.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the first table of the result set, or Nothing, which OK reports as missing source
    ''' data.
    ''' </summary>
    Private Function Load_gj_compute_result(pid As String) As DataTable

        Dim mds = RebarEngine.GjResultUtility.Load_gj_result_DGRebar(pid)

        If mds Is Nothing Then
            Return Nothing
        Else
            Dim dt As DataTable = mds.Tables(0)

            Return dt
        End If

    End Function

    ''' <summary>
    ''' Clears every record the copy would write for that component id, so a copy that overwrites
    ''' starts from nothing.
    ''' </summary>
    Private Sub DeleteData(id As Integer)
        RebarEngine.GjResultUtility.Delete_gj_compute_result_DGRebar(id)
        RebarEngine.SqlRebarData.Delete_gj_dg_item(id)
        RebarEngine.SqlRebarData.Delete_gj_dg_item_param(id)
    End Sub


    Private Function Load_pub_rebar(pid As String) As DataTable

        ' Queries by SelectNodeId. An empty result is turned into Nothing, so OK treats a
        ' component with no items the same as a failed load.
        Dim mds = RebarEngine.SqlRebarData.Load_gj_dg_item_ByPid(SelectNodeId)

        If mds Is Nothing OrElse mds.Tables.Count = 0 OrElse mds.Tables(0).Rows.Count = 0 Then
            Return Nothing
        Else
            Dim dt As DataTable = mds.Tables(0)

            Return dt
        End If

    End Function

    ''' <summary>
    ''' Returns True when the component has at least one rebar item row; a Nothing or empty result
    ''' counts as absent.
    ''' </summary>
    Private Function IsExit_pub_rebar(pid As String) As Boolean

        Dim mds = RebarEngine.SqlRebarData.Load_gj_dg_item_ByPid(pid)

        If mds Is Nothing OrElse mds.Tables.Count = 0 OrElse mds.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function


End Class
