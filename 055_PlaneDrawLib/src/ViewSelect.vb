' Lists the document's views grouped by view family type and makes the double-clicked view the
' active one. On load, SetTreeList collects the views, skips dependent, template and several other
' kinds, and builds a two-level tree. Root nodes are group labels, and child nodes hold the view's
' ElementId in their tag. The double-click handler reads that tag back, sets uiDoc.ActiveView and
' closes with OK, so uiDoc must be assigned before the form is shown.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports FuncIxreVik.PubModule
Public Class ViewSelect
    Property uiDoc As UIDocument
    Private Sub ViewSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetTreeList()
    End Sub
    ''' <summary>
    ''' 设置视图树
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTreeList()
        Dim allViews As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View)).ToElements()
        Dim catnamesAndElements As New Dictionary(Of String, List(Of Element))
        For Each x As Element In allViews

            ' Views that have an owner view are skipped, keeping only top-level views.
            If x.OwnerViewId IsNot Nothing AndAlso x.OwnerViewId.IntegerValue > 0 Then
                Continue For
            End If
            If x.GetTypeId.ToString = -1 Then
                Continue For
            End If
            Dim vw As View = CType(x, View)
            ' Templates and drafting views are dropped here, and the next check drops browser,
            ' sheet, schedule, 3D, legend and walkthrough views by type name.
            If vw.IsTemplate OrElse vw.ViewType.ToString = "DraftingView" Then Continue For
            If vw.ViewType.ToString = "ProjectBrowser" OrElse vw.ViewType.ToString = "SystemBrowser" OrElse vw.ViewType.ToString = "DrawingSheet" OrElse vw.ViewType.ToString = "Schedule" OrElse vw.ViewType.ToString = "ThreeD" OrElse vw.ViewType.ToString = "Legend" OrElse vw.ViewType.ToString = "Walkthrough" Then
                Continue For
            End If
            Dim eleType As ViewFamilyType = doc.GetElement(vw.GetTypeId)
            Dim catname As String = ""
            Dim name As String = eleType.Name
            Dim famname As String = eleType.FamilyName

            ' The group label is the family name, with the type name in brackets when the two
            ' differ; family A and type B give "A(B)".
            If name = famname Then
                catname = name
            Else
                catname = famname & "(" & name & ")"
            End If

            If Not catnamesAndElements.ContainsKey(catname) Then
                catnamesAndElements.Add(catname, New List(Of Element))
            End If
            catnamesAndElements(catname).Add(x)
        Next

        For i As Integer = 0 To catnamesAndElements.Keys.Count - 1
            ' Group nodes are added at root level (parent -1) without a tag, and each child node
            ' stores the view's ElementId as its tag.
            Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListView.AppendNode(New Object() {catnamesAndElements.Keys(i)}, -1)
            If Not catnamesAndElements.ContainsKey(catnamesAndElements.Keys(i)) Then Continue For
            For Each x As Element In catnamesAndElements(catnamesAndElements.Keys(i))
                Dim node1 As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListView.AppendNode(New Object() {x.Name}, node, x.Id)
            Next
        Next
    End Sub

    Private Sub treeListView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles treeListView.MouseDoubleClick
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListView.CalcHitInfo(e.Location).Node
        ' Only level-1 nodes are views, so double-clicks on group headers or empty space do
        ' nothing.
        If node Is Nothing OrElse node.Level <> 1 Then
            Exit Sub
        End If
        uiDoc.ActiveView = doc.GetElement(node.Tag)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
