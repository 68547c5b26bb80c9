Imports Autodesk.Revit.DB
Public Class SelectView
    Private Sub SelectAll_Click(sender As Object, e As EventArgs)
        Me.treeListView.CheckAll()
    End Sub
    Private Sub SelectView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetTreeList()
        Me.treeListView.ExpandAll()
    End Sub
    Private Sub SetTreeList()
        ' Collects every View element in the document, then drops unwanted ones and groups the
        ' rest by their view family type for the tree.
        Dim list = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(View)).ToElements()
        Dim diviews As New Dictionary(Of String, List(Of Element))
        For Each view As Element In list
            ' Views with a positive owner view id belong to another view, so only top-level views
            ' are listed.
            If view.OwnerViewId IsNot Nothing AndAlso view.OwnerViewId.IntegerValue > 0 Then '非明细表、视图分割
                Continue For
            End If
            ' Skips views whose type id is -1, the invalid id, because the lookup of the family
            ' type below needs a real type.
            If CDbl(view.GetTypeId().ToString()) = -1 Then Continue For
            Dim tempView As View = view
            If tempView.ViewType.ToString = "ProjectBrowser" OrElse tempView.ViewType.ToString = "SystemBrowser" OrElse tempView.ViewType.ToString = "DrawingSheet" OrElse tempView.ViewType.ToString = "Schedule" OrElse tempView.ViewType.ToString = "ThreeD" OrElse tempView.ViewType.ToString = "Legend" OrElse tempView.ViewType.ToString = "Walkthrough" Then '剔除图例平面视图 Legend
                Continue For
            End If
            Dim viewType = FuncIxreVik.PubModule.doc.GetElement(tempView.GetTypeId())
            Dim str As String = ""
            Dim vtStr As String = viewType.Name
            ' The excluded view types above leave only views whose type can be cast to
            ' ViewFamilyType here.
            Dim vtn As String = CType(viewType, ViewFamilyType).FamilyName
            ' The group key is the family name alone when it matches the type name, otherwise
            ' "family(type)": family "Floor Plan" with type "Arch" gives "Floor Plan(Arch)".
            If vtStr = vtn Then
                str = vtStr
            Else
                str = vtn + "(" + vtStr + ")"
            End If
            If Not diviews.ContainsKey(str) Then
                diviews.Add(str, New List(Of Element))
            End If
            diviews(str).Add(view)
        Next
        ' The root "全部" node is appended first with parent -1, so the groups below pass 0 as their
        ' parent.
        Dim parentNote = Me.treeListView.AppendNode(New Object() {"全部"}, -1)
        For i As Integer = 0 To diviews.Keys.Count - 1
            Dim childNode = Me.treeListView.AppendNode(New Object() {diviews.Keys(i)}, 0)
            If diviews.ContainsKey(diviews.Keys(i)) Then
                For Each v As Element In diviews(diviews.Keys(i))
                    ' Each leaf stores the view's ElementId as its tag, so checked leaves can be
                    ' mapped back to views.
                    Dim gston = Me.treeListView.AppendNode(New Object() {v.Name}, childNode, v.Id)
                Next
            End If
        Next
    End Sub
    Private Sub UnSelectAll_Click(sender As Object, e As EventArgs)
        Me.treeListView.UncheckAll()
    End Sub
    Private Sub Expand_Click(sender As Object, e As EventArgs) Handles Expand.Click
        Me.treeListView.ExpandAll()
    End Sub

    Private Sub Shrink_Click(sender As Object, e As EventArgs) Handles Shrink.Click
        Me.treeListView.CollapseAll()
    End Sub

    Private Sub Replace_Click(sender As Object, e As EventArgs) Handles Replace.Click
        Me.Close()
    End Sub

    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click
        ' With nothing checked, a prompt is shown and the form stays open because DialogResult is
        ' not set.
        If Me.treeListView.GetAllCheckedNodes().Count = 0 Then
            MsgBox("请选择要生成的视图", MsgBoxStyle.OkCancel, "提示")
            Return
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub treeListView_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles treeListView.AfterCheckNode
        ' Passes the changed node and its new state to the shared helpers, children first and then
        ' parents.
        NewUserControlProjectGongJinag.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectGongJinag.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub
End Class
