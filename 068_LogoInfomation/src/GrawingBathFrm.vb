' Lets the user pick views of one type and a title block in a dialog, then hands the choice to a
' Revit external event handler. On load it groups the document's views by view type and lists the
' title block names; each radio button fills the tree with one group, with some area plan buttons
' filtering further by title. The OK button gathers the checked view ids and the combo box text
' into the handler's fields, raises the event and closes the form, so the handler's work runs
' later in a valid Revit API context.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports BaseControlLib.ControlHelper
Public Class GrawingBathFrm
    Public doc As Document = Nothing
    Public m_Handler As DesinDrawingEventHandler = New DesinDrawingEventHandler
    Public m_ExEvent As ExternalEvent = Nothing

    Private Sub GrawingBathFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The event is created here from this handler instance, so the fields set in btnOk_Click
        ' must go on this same object.
        Me.m_Handler = New DesinDrawingEventHandler
        Me.m_ExEvent = ExternalEvent.Create(Me.m_Handler)

        Dim eleList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View)).ToElements.ToList
        viewTypeNameDic = New Dictionary(Of String, List(Of Element))
        For Each ele In eleList
            ' Skips any element whose OwnerViewId is a positive id.
            If ele.OwnerViewId IsNot Nothing AndAlso ele.OwnerViewId.IntegerValue > 0 Then Continue For
            Dim curView = TryCast(ele, View)
            ' Keeps views that support reveal constraints, plus schedules even when they do not.
            If curView.SupportsRevealConstraints = False AndAlso curView.ViewType.ToString <> "Schedule" Then Continue For
            If viewTypeNameDic.ContainsKey(curView.ViewType.ToString) = False Then
                viewTypeNameDic.Add(curView.ViewType.ToString, New List(Of Element))
            End If
            viewTypeNameDic(curView.ViewType.ToString).Add(ele)
        Next

        BaseControlLib.ControlHelper.AppearanceSetting.SetTreeListAppearance(Me.TreeList1)
        ' Setting this raises CheckedChanged when the state changes, which reads viewTypeNameDic,
        ' so it has to come after the grouping above.
        Me.RadioButton1.Checked = True

        ComboBox1.Items.Clear()
        Dim list As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements.ToList()
        For Each ele As Element In list
            ComboBox1.Items.Add(ele.Name)
        Next
        ' An empty list leaves the combo box text empty, and that is what btnOk_Click passes on.
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Keyed by ViewType.ToString, such as "FloorPlan" or "AreaPlan"; each list keeps the
    ''' collector's order.
    ''' </summary>
    Dim viewTypeNameDic As Dictionary(Of String, List(Of Element)) = New Dictionary(Of String, List(Of Element))

    ''' <summary>
    ''' Builds one root node with every view of the group beneath it, each child tagged with its
    ''' ElementId for btnOk_Click; an unknown key leaves the tree empty.
    ''' </summary>
    Private Sub SetTreeList(keyValue As String)
        Me.TreeList1.Nodes.Clear()
        If viewTypeNameDic.ContainsKey(keyValue) = False Then Return
        Dim node As TreeListNode = Me.TreeList1.AppendNode(New Object() {"所有视图"}, -1)
        For Each viewEle In viewTypeNameDic(keyValue)
            Me.TreeList1.AppendNode(New Object() {viewEle.Name}, node, viewEle.Id)
        Next
        Me.TreeList1.ExpandAll()
    End Sub

    Private Sub SetTreeList(keyValue As String, key As String)
        Me.TreeList1.Nodes.Clear()
        If viewTypeNameDic.ContainsKey(keyValue) = False Then Return
        Dim node As TreeListNode = Me.TreeList1.AppendNode(New Object() {"所有视图"}, -1)
        For Each viewEle In viewTypeNameDic(keyValue)
            ' The cast assumes every view in the group is a ViewPlan, which holds for the
            ' "AreaPlan" key the callers pass.
            Dim viewName = DirectCast(viewEle, ViewPlan).Title
            viewName = viewName.Replace("（", "(")
            viewName = viewName.Replace("）", ")")
            ' A title such as "Area Plan（Gross）" becomes "AreaPlan(Gross)"; key is not normalized,
            ' so the radio text must already be in this form to match.
            viewName = viewName.Replace(" ", "")
            If viewName.Contains(key) = False Then Continue For

            Me.TreeList1.AppendNode(New Object() {viewEle.Name}, node, viewEle.Id)
        Next
        Me.TreeList1.ExpandAll()
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If Me.RadioButton1.Checked Then
            SetTreeList("ThreeD")
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        If Me.RadioButton3.Checked Then
            SetTreeList("FloorPlan")
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        If Me.RadioButton4.Checked Then
            SetTreeList("Section")
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        If Me.RadioButton5.Checked Then
            SetTreeList("Elevation")
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton6.CheckedChanged
        If Me.RadioButton6.Checked Then
            SetTreeList("AreaPlan", Me.RadioButton6.Text)
        End If
    End Sub


    Private Sub TreeList1_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles TreeList1.AfterCheckNode
        ' Passes the node's new check state to the TreeTool helpers for its child nodes and its
        ' parent nodes.
        TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim checkNodes As List(Of ElementId) = New List(Of ElementId)
        ' Only second-level nodes carry view ids, so the root's own check state is not read.
        For i As Integer = 0 To Me.TreeList1.Nodes.Count - 1
            For j As Integer = 0 To Me.TreeList1.Nodes(i).Nodes.Count - 1
                If Me.TreeList1.Nodes(i).Nodes(j).Checked = False Then Continue For
                checkNodes.Add(CType(Me.TreeList1.Nodes(i).Nodes(j).Tag, ElementId))
            Next
        Next
        Me.m_Handler.tkValue = ComboBox1.Text
        Me.m_Handler.viewList = checkNodes
        ' The handler fields must be set before Raise; the handler's work runs after this method
        ' returns and the form has closed.
        Me.m_ExEvent.Raise()
        Me.Close()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub RadioButton2_CheckedChanged_1(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If Me.RadioButton2.Checked Then
            SetTreeList("AreaPlan", Me.RadioButton2.Text)
        End If
    End Sub

    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton7.CheckedChanged
        If Me.RadioButton7.Checked Then
            SetTreeList("AreaPlan", Me.RadioButton7.Text)
        End If
    End Sub

    Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton8.CheckedChanged
        If Me.RadioButton8.Checked Then
            SetTreeList("AreaPlan", Me.RadioButton8.Text)
        End If
    End Sub
End Class
