' A dialog form that lets the user tick views in a tree grouped under top-level nodes and hands
' the chosen views back to its caller through public fields. The caller fills doc, listSheetP,
' beforeStr, outSheetName and PicHost before showing the form, because Load builds the tree from
' them. The combo box filters which top-level groups are visible, and the toggle button collapses
' or expands the tree. On confirm, each ticked view is either accepted, skipped, or accepted with
' a note in listRemove to take it off the sheet it already sits on. The user settles that last
' case through a ViewTip dialog, and can apply one answer to every later view.
Imports Autodesk.Revit.DB
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Public Class AddView
    ''' <summary>
    ''' Names of the accepted views, joined by commas; the trailing comma is cut off when confirming
    ''' ends.
    ''' </summary>
    Public liststr As String = ""
    Public listviewID As New List(Of ElementId)
    ''' <summary>
    ''' Ids handed to the tree builder; confirming also accepts, without asking, a view found on
    ''' outSheetName whose id is in this list.
    ''' </summary>
    Public beforeStr As New List(Of ElementId)
    Public outSheetName As String = ""
    Public doc As Document
    ''' <summary>
    ''' Maps a sheet name to the view ids the user agreed to take off that sheet; it is cleared at
    ''' the start of each confirm.
    ''' </summary>
    Public listRemove As New Dictionary(Of String, List(Of ElementId))
    Public listSheetP As List(Of CreateSheet.SheetProperty)
    Public viewList As List(Of Element)
    Public PicHost As DevExpress.XtraGrid.GridControl



    Private Sub AddView_Load(sender As Object, e As EventArgs) Handles Me.Load
        '加载视图列表
        viewList = New FilteredElementCollector(doc).OfClass(GetType(View)).ToElements.ToList

        ' Mode 1 builds the default tree. The checkbox handler rebuilds it with mode 2.
        ApplyToView.SetTreeList(AddTreelist, 1, listSheetP, beforeStr)

        '默认伸展节点
        AddTreelist.ExpandAll()

        '添加过滤器
        SetFiter()

    End Sub

    Private Sub SetFiter()
        ' Every top-level node's first-column text becomes one filter entry. Since all entries
        ' start checked, the tree first shows every group.
        With AddTreelist.Nodes
            Dim ncount As Integer = .Count - 1
            For nI As Integer = 0 To ncount
                CheckedCom_Add.Properties.Items.Add(.Item(nI).GetDisplayText(0))
            Next
            CheckedCom_Add.CheckAll() '默认全部选择
        End With

    End Sub

    '重绘树形菜单
    Private Sub CheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckEdit1.CheckedChanged
        '重绘节点数
        '选中，显示未创建的视图和创建但没放置的视图
        If CheckEdit1.Checked Then
            AddTreelist.ClearNodes()


            ApplyToView.SetTreeList(AddTreelist, 2, listSheetP, beforeStr)

        Else
            AddTreelist.ClearNodes()

            ApplyToView.SetTreeList(AddTreelist, 1, listSheetP, beforeStr)

        End If
        '默认扩展所有节点
        SetFiter()

        ' The tree has just been expanded, so the button is put back into its "collapse next"
        ' state to stay in step with it.
        ExpOrShr.Tag = "shrink"
        ExpOrShr.Text = "收缩"
        AddTreelist.ExpandAll()
    End Sub

    Private Sub ExpOrShr_Click(sender As Object, e As EventArgs) Handles ExpOrShr.Click
        ExpOrShrClass(ExpOrShr, AddTreelist)
    End Sub

    Private Sub ExpOrShrClass(toggleButton As Button, tree As TreeList)
        ' The Tag holds the action the next click will perform: "shrink" collapses the tree and
        ' switches the Tag to "expand", and any other value expands it.
        If toggleButton.Tag = "shrink" Then
            toggleButton.Tag = "expand"
            toggleButton.Text = "展开"

            '收缩节点
            tree.CollapseAll()
        Else
            toggleButton.Tag = "shrink"
            toggleButton.Text = "收缩"

            '伸展节点
            tree.ExpandAll()

        End If
    End Sub

    Private Sub CheckedCom_Add_Properties_Closed(sender As Object, e As ClosedEventArgs) Handles CheckedCom_Add.Properties.Closed
        Dim list As String = CheckedCom_Add.Properties.GetCheckedItems
        ' An empty selection would hide every group, so all entries are re-checked instead.
        If list = "" Then
            CheckedCom_Add.CheckAll()
            list = CheckedCom_Add.Properties.GetCheckedItems
        End If

        ' GetCheckedItems joins items as "A, B". Dropping spaces and splitting on commas gives
        ' {"A","B"}, and these are matched against each group's display text.
        list = list.Replace(" ", "")

        Dim tmp() As String = list.Split(",")

        '设置node是否可视;如果不在过滤器范围，则隐藏
        For Each tnode As TreeListNode In AddTreelist.Nodes

            ' Only top-level nodes are tested. Each group's direct children follow the group's
            ' visibility.
            If tnode.Level = 0 Then
                If tmp.Contains(tnode.GetDisplayText(0)) Then

                    tnode.Visible = True
                    For Each subNode As TreeListNode In tnode.Nodes
                        subNode.Visible = True
                    Next

                Else
                    tnode.Visible = False
                    For Each subNode As TreeListNode In tnode.Nodes
                        subNode.Visible = False
                    Next
                End If
            End If

        Next

    End Sub

    Private Sub Confirm_Bat_Click(sender As Object, e As EventArgs) Handles Confirm_Bat.Click
        If True Then
            listRemove.Clear()

            Dim listcheckNode As List(Of TreeListNode)
            '获取所有勾选的节点
            listcheckNode = AddTreelist.GetAllCheckedNodes
            If listcheckNode.Count = 0 Then
                MsgBox("请选择需要添加的视图", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            Dim viewNum As Integer
            '判断是否已经添加过该视图，如果添加过，主要是Sheet下是否有相同的视图

            Dim isNoShowTip As Boolean
            Dim isRemoveView As Boolean

            For i As Integer = 0 To listcheckNode.Count - 1

                If listcheckNode(i).Level = 0 Then Continue For
                ' This counts every checked node, group nodes included. With one group and two of
                ' its views ticked, viewNum is 3, and that number is what ViewTip shows as the
                ' total.
                viewNum = listcheckNode.Count
                Dim isHave As Boolean = False
                Dim sheetName As String = ""


                ' Returns the name of the sheet that already holds this view, or an empty string
                ' if no sheet does. The flag isHave is passed in as well.
                sheetName = CreateSheet.JudgeIsHaveSheet(listcheckNode(i), isHave, doc, PicHost)

                'sheetName ="" :表示图纸中还未创建该视图
                '明细表和图例视图可放置在多个Sheet，其他视图只能在一个Sheet
                Dim isShowV As Boolean = (sheetName = outSheetName And (beforeStr IsNot Nothing AndAlso beforeStr.Contains(listcheckNode(i).Tag))) OrElse CType(doc.GetElement(listcheckNode(i).Tag), View).ViewType = ViewType.Schedule OrElse CType(doc.GetElement(listcheckNode(i).Tag), View).ViewType = ViewType.Legend


                If isShowV Then

                    liststr &= listcheckNode(i).GetDisplayText(0) & ","
                    listviewID.Add(listcheckNode(i).Tag)
                Else
                    '已添加的视图，需要删除
                    If isHave And sheetName <> "" Then


                        ' After the user ticks "don't ask again" in ViewTip, their last answer
                        ' (kept in isRemoveView) is reused for every later view that is already
                        ' placed.
                        If isNoShowTip Then
                            If isRemoveView Then
                                '已经添加的视图，至少要保留一个


                                If Not listRemove.ContainsKey(sheetName) Then
                                    listRemove.Add(sheetName, New List(Of ElementId))
                                End If

                                listRemove(sheetName).Add(listcheckNode(i).Tag)

                                liststr &= listcheckNode(i).GetDisplayText(0) & ","
                                listviewID.Add(listcheckNode(i).Tag)
                            Else

                                '不再提示
                                '包含，不重复添加
                                If Not isRemoveView Then
                                    Continue For
                                End If
                            End If
                        Else
                            '显示提示
                            '不满足添加视图的条件
                            ViewDispose(listcheckNode(i).Tag, viewNum, i, isNoShowTip, isHave, sheetName, isRemoveView)

                            If Not isRemoveView Then
                                Continue For
                            Else
                                liststr &= listcheckNode(i).GetDisplayText(0) & ","
                                listviewID.Add(listcheckNode(i).Tag)
                            End If

                        End If


                    Else
                        ' Views not placed on any sheet are accepted as they are.
                        liststr &= listcheckNode(i).GetDisplayText(0) & ","
                        listviewID.Add(listcheckNode(i).Tag)
                    End If


                End If

            Next

            ' Setting DialogResult closes the modal form, and the caller reads liststr, listviewID
            ' and listRemove. "Plan1,Plan2," becomes "Plan1,Plan2".
            DialogResult = System.Windows.Forms.DialogResult.OK
            If liststr.Contains(",") Then liststr = liststr.Remove(liststr.Length - 1)

        End If

    End Sub

    ''' <summary>
    ''' Asks whether a view already placed on sheetName should be moved. OK marks the view for
    ''' removal from that sheet and Cancel keeps it where it is; in both cases the ChE_Tip box sets
    ''' whether to stop asking. Any other dialog result leaves both flags unchanged. Nothing happens
    ''' when isHave is false.
    ''' </summary>
    Private Sub ViewDispose(v As ElementId, viewNum As Integer, i As Integer, ByRef isNoShowTip As Boolean, isHave As Boolean, sheetName As String, ByRef isRemoveView As Boolean)
        If isHave Then


            Dim tipDialog As New ViewTip
            ' viewNum and i let the dialog show where this view falls in the list of checked
            ' nodes.
            tipDialog.viewNum = viewNum
            tipDialog.currentView = i

            tipDialog.viewname = doc.GetElement(v).Name
            tipDialog.sheetname = sheetName

            tipDialog.ShowDialog()


            If tipDialog.DialogResult = DialogResult.OK Then


                isRemoveView = True
                isNoShowTip = tipDialog.ChE_Tip.Checked

                If Not listRemove.ContainsKey(sheetName) Then
                    listRemove.Add(sheetName, New List(Of ElementId))
                End If

                listRemove(sheetName).Add(v)
            ElseIf tipDialog.DialogResult = DialogResult.Cancel Then


                isRemoveView = False
                isNoShowTip = tipDialog.ChE_Tip.Checked


            End If
        End If
    End Sub

    '多选
    Private Sub AddTreelist_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles AddTreelist.AfterCheckNode
        ' The new check state is pushed down to the node's children and up to its parents, so
        ' group and view ticks stay consistent.
        NewUserControlProjectGongJinag.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectGongJinag.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)

        With AddTreelist.Selection
            ' When several rows are selected, ticking one of them applies the same state to the
            ' whole selection.
            If .Count > 1 Then
                For Each tmp In AddTreelist.Selection
                    tmp.Checked = e.Node.CheckState
                Next
            End If

        End With
    End Sub

    Private Sub CheckedCom_Add_MouseEnter(sender As Object, e As EventArgs) Handles CheckedCom_Add.MouseEnter
        ' The tooltip shows the full comma-separated filter selection, which may not fit in the
        ' box itself.
        CheckedCom_Add.ToolTip = CheckedCom_Add.Properties.GetCheckedItems
    End Sub

    Private Sub SelectAll_Bat_Click(sender As Object, e As EventArgs) Handles SelectAll_Bat.Click
        AddTreelist.CheckAll()
    End Sub

    Private Sub ColAll_Bat_Click(sender As Object, e As EventArgs) Handles ColAll_Bat.Click
        AddTreelist.UncheckAll()
    End Sub

    Private Sub Cancel_Bat_Click(sender As Object, e As EventArgs) Handles Cancel_Bat.Click
        ' Closing here leaves DialogResult unset to OK, so the caller can tell it apart from a
        ' confirmed choice.
        Close()

    End Sub

    Private Sub AddTreelist_CustomDrawNodeCell(sender As Object, e As CustomDrawNodeCellEventArgs) Handles AddTreelist.CustomDrawNodeCell
    End Sub
End Class
