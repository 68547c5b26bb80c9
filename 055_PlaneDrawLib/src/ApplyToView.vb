' Builds a dialog where the user picks views of the open Revit document from a three-level tree
' and picks a plan name from a combo box, then hands both back to the caller. The caller fills
' listPro and outSelected before showing the form. On load the form fills the combo, then
' SetTreeList groups the document's views under fixed Chinese category nodes, matched by ViewType
' and by a keyword in the name of the view's type. On confirm, the ElementIds stored as tags on
' checked third-level nodes go into selelectedView under the chosen plan name, and the dialog
' closes with OK.
Imports Autodesk.Revit.DB
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports FuncIxreVik
Imports NewUserControlProjectLorleRel

Public Class ApplyToView
    Inherits Form

    ''' <summary>
    ''' Plan names for ProSelect; the caller must fill this before the form loads, because Load
    ''' reads it only once.
    ''' </summary>
    Public listPro As New List(Of String)

    Public outSelected As String = ""
    ''' <summary>
    ''' Order matters here: the combo is filled before its selection is set, and the tree gets its
    ''' appearance and nodes before ExpandAll opens them.
    ''' </summary>
    Private Sub ApplyToView_Load(sender As Object, e As EventArgs) Handles Me.Load
        For Each pro In listPro
            ProSelect.Items.Add(pro)
        Next
        ProSelect.SelectedItem = outSelected
        DevOperatingClass.SetTreeListAppearance(Sheeted)
        SetTreeList(Sheeted)
        Sheeted.ExpandAll()
    End Sub

    ''' <summary>
    ''' Fills the tree with the root '全部' at level 0, one category per typeList entry at level 1,
    ''' and matching views at level 2 whose Tag is the view's ElementId. It then removes empty
    ''' categories. Views are read from PubModule.doc, so that document must already be set.
    ''' </summary>
    Public Shared Sub SetTreeList(Sheeted As DevExpress.XtraTreeList.TreeList)
        Dim typeNum As New ViewTypeNum

        Dim viewList As List(Of Element) = New FilteredElementCollector(PubModule.doc).OfClass(GetType(View)).ToElements.ToList
        Dim viewDic As New Dictionary(Of String, List(Of Element))
        For Each ele In viewList
            ' Views owned by another view (positive OwnerViewId) are left out, as are schedules.
            ' The rest are grouped by ViewType name, for example every floor plan under the key
            ' 'FloorPlan'.
            If ele.OwnerViewId IsNot Nothing AndAlso ele.OwnerViewId.IntegerValue > 0 Then
                Continue For
            End If
            Dim v = TryCast(ele, View)
            If v.ViewType.ToString = "Schedule" Then
                Continue For
            End If
            If Not viewDic.ContainsKey(v.ViewType.ToString) Then
                viewDic.Add(v.ViewType.ToString, New List(Of Element))
            End If

            viewDic(v.ViewType.ToString).Add(ele)
        Next

        ' Display names of the category nodes; entry i is paired by position with viewTypeList(i).
        Dim typeList = New List(Of String) From {
        "结构平面（柱墙图）",
        "结构平面（梁图）",
        "结构平面（板图）",
        "结构平面（独立基础图）",
        "结构平面（基础梁图）",
        "结构平面（底板图）",
        "楼层平面（建筑平面图）",
        "立面（立面图）",
        "剖面（建筑剖面）",
        "剖面（楼梯剖图）",
        "楼梯平面（楼梯平面图）",
        "楼层平面",
        "结构平面",
        "天花板平面"
    }
        ' ViewType names, read with the same index as typeList, so order must match entry for
        ' entry.
        Dim viewTypeList = New List(Of String) From {
            "EngineeringPlan",
            "EngineeringPlan",
            "EngineeringPlan",
            "EngineeringPlan",
            "EngineeringPlan",
            "EngineeringPlan",
            "FloorPlan",
            "Elevation",
            "Section",
            "Section",
            "FloorPlan",
            "FloorPlan",
            "EngineeringPlan",
            "CeilingPlan",
            "DraftingView",
            "Legend",
            "Schedule"
    }

        ' Last index of typeList, so the loop visits 14 categories; for example, i = 7 pairs
        ' '立面（立面图）' with 'Elevation'.
        Dim num = typeList.Count - 1

        Dim viewAll As New HashSet(Of ElementId)
        Dim sheets = New FilteredElementCollector(PubModule.doc).OfClass(GetType(ViewSheet)).ToElements.ToList
        For Each pickSheet As ViewSheet In sheets
            Dim viewset = pickSheet.GetAllPlacedViews
            For Each itemViewId In viewset
                viewAll.Add(itemViewId)
            Next
        Next

        ' Parent -1 makes '全部' a root node; as the first node appended it gets id 0, the parent id
        ' used for every category node below.
        Dim rootNode = Sheeted.AppendNode(New Object() {"全部"}, -1)
        For i As Integer = 0 To num
            Dim normalNode = Sheeted.AppendNode(New Object() {typeList(i)}, 0)
            ' The category node already exists at this point, so a category with no views of its
            ' ViewType stays empty until the pruning pass removes it.
            If Not viewDic.ContainsKey(viewTypeList(i)) Then
                Continue For
            End If
            For Each itemView In viewDic(viewTypeList(i))
                ' Views without a view type (id -1) are skipped, because the keyword test needs
                ' the type element's name.
                If itemView.GetTypeId.ToString = "-1" Then
                    Continue For
                End If
                Dim itemTypeEle = PubModule.doc.GetElement(itemView.GetTypeId)

                ' Each category keeps only views whose type name contains its keyword, and the
                ' tests run per category. So a floor plan whose type name contains both '楼层平面' and
                ' '建筑平面图' is listed under both of those categories.
                If typeList(i) = "结构平面（柱墙图）" Then
                    If Not itemTypeEle.Name.Contains("柱墙图") Then
                        Continue For
                    End If
                    ' The view's ElementId is stored as the node's Tag, which Confirm_apply_Click
                    ' reads back.
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "结构平面（梁图）" Then
                    If Not itemTypeEle.Name.Contains("梁图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "结构平面（板图）" Then
                    If Not itemTypeEle.Name.Contains("板图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "结构平面（独立基础图）" Then
                    If Not itemTypeEle.Name.Contains("独立基础图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "结构平面（基础梁图）" Then
                    If Not itemTypeEle.Name.Contains("基础梁图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "结构平面（底板图）" Then
                    If Not itemTypeEle.Name.Contains("底板图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "楼层平面（建筑平面图）" Then
                    If Not itemTypeEle.Name.Contains("建筑平面图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "立面（立面图）" Then
                    If Not itemTypeEle.Name.Contains("立面图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "剖面（建筑剖面）" Then
                    If Not itemTypeEle.Name.Contains("建筑剖面") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "剖面（楼梯剖图）" Then
                    If Not itemTypeEle.Name.Contains("楼梯剖图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "楼梯平面（楼梯平面图）" Then
                    If Not itemTypeEle.Name.Contains("楼梯平面图") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "楼层平面" Then
                    If Not itemTypeEle.Name.Contains("楼层平面") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "天花板平面" Then
                    If Not itemTypeEle.Name.Contains("天花板平面") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                ElseIf typeList(i) = "结构平面" Then
                    If Not itemTypeEle.Name.Contains("结构平面") Then
                        Continue For
                    End If
                    Sheeted.AppendNode(New Object() {itemView.Name}, normalNode, itemView.Id)


                End If
            Next
        Next


        Dim nodeCount = Sheeted.GetNodeList.Count - 1

        ' Walks from last to first so that removing a node does not shift the indexes still to be
        ' visited; only level-1 category nodes with no children are removed.
        For i = nodeCount To 0 Step -1

            Dim itemNode = Sheeted.GetNodeList()(i)

            If itemNode.Level = 1 AndAlso itemNode.Nodes.Count = 0 Then
                itemNode.ParentNode.Nodes.Remove(itemNode)
            Else
                Continue For
            End If

        Next
    End Sub

    ''' <summary>
    ''' Joins the ViewId collections of every sheet property into one list, in order. Entries whose
    ''' ViewId is Nothing are skipped, and duplicate ids are kept.
    ''' </summary>
    Public Shared Function GetAddViewName(listSheet As List(Of CreateSheet.SheetProperty), viewList As List(Of Element)) As List(Of ElementId)

        Dim listView As New List(Of ElementId)

        For Each it As CreateSheet.SheetProperty In listSheet
            If it.ViewId IsNot Nothing Then
                For Each itId In it.ViewId
                    listView.Add(itId)
                Next
            End If
        Next

        Return listView
    End Function

    ''' <summary>
    ''' Returns True only when the element's Id is in the given set.
    ''' </summary>
    Private Shared Function isExistSheet(ele As Element, listof As HashSet(Of ElementId))
        Dim status As Boolean = False

        If listof.Contains(ele.Id) Then
            status = True
        End If

        Return status
    End Function

    ''' <summary>
    ''' Focusing a node passes its current check state to the DevOperatingClass child and parent
    ''' helpers, the same way checking it does.
    ''' </summary>
    Private Sub Sheeted_AfterFocusNode(sender As Object, e As NodeEventArgs) Handles Sheeted.AfterFocusNode
        DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult, so selelectedView stays empty and a modal caller
    ''' receives Cancel.
    ''' </summary>
    Private Sub Replace_apply_Click(sender As Object, e As EventArgs) Handles Replace_apply.Click
        Me.Close()
    End Sub

    Private Sub Expand_apply_Click(sender As Object, e As EventArgs) Handles Expand_apply.Click
        Me.Sheeted.ExpandAll()
    End Sub

    Private Sub Col_Apply_Click(sender As Object, e As EventArgs) Handles Col_Apply.Click
        Me.Sheeted.CollapseAll()
    End Sub

    Private Sub Sheeted_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles Sheeted.AfterCheckNode
        DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)


    End Sub

    ''' <summary>
    ''' Filled only by Confirm_apply_Click: one entry keyed by the chosen plan name, holding the
    ''' ElementIds of the checked views.
    ''' </summary>
    Public selelectedView As New Dictionary(Of String, List(Of ElementId))
    Private Sub Confirm_apply_Click(sender As Object, e As EventArgs) Handles Confirm_apply.Click
        Dim listView As New List(Of ElementId)

        ' Both a checked node and a selected plan are required; if either is missing, a prompt is
        ' shown and the dialog stays open.
        If Sheeted.GetAllCheckedNodes.Count = 0 Then
            MsgBox("请选择需要应用的视图", MsgBoxStyle.Information, "提示")
        ElseIf ProSelect.SelectedItem Is Nothing Then
            MsgBox("请选择方案", MsgBoxStyle.Information, "提示")
        Else
            ' DialogResult is set before Close so that a modal caller sees OK.
            Me.DialogResult = DialogResult.OK
            For Each node In Sheeted.GetAllCheckedNodes
                ' Only level-2 nodes hold a view ElementId in Tag, so checked root or category
                ' nodes add nothing.
                If node.Level = 2 Then
                    listView.Add(node.Tag)
                End If
            Next
            ' Add would throw on a plan name that is already a key; the Close that follows limits
            ' the dictionary to one entry per dialog.
            selelectedView.Add(ProSelect.SelectedItem, listView)
            Me.Close()
        End If
    End Sub
End Class
