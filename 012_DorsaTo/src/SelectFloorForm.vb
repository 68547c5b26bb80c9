' Lists the document's plan views in a tree, grouped by view type name, and makes the plan the
' user picks the active Revit view. init must run first, because it fills uiDoc and ViewNameDic,
' which both the double-click and Open handlers read. A selected child node is resolved by looking
' up its parent's text in ViewNameDic and matching its own text against plan names. The dialog
' reports OK only when a matching plan became active.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports System.Collections.Generic
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Public Class SelectFloorForm

    Private doc As Autodesk.Revit.DB.Document
    Private uiDoc As UIDocument
    Private elemList As IList(Of Element) = New List(Of Element)()
    Public m_levels As IList(Of Level)
    Public ViewNameDic As New Dictionary(Of String, List(Of ViewPlan))
    Public Sub init(ByVal uiApp As UIApplication)
        Me.uiDoc = uiApp.ActiveUIDocument
        Me.doc = Me.uiDoc.Document

        ' Collects every ViewPlan in the document, including those later skipped for having no
        ' level.
        Dim collector As New FilteredElementCollector(Me.doc)

        collector.OfClass(GetType(ViewPlan))

        elemList = collector.ToElements()
        ViewNameDic = New Dictionary(Of String, List(Of ViewPlan))()
        For i As Integer = 0 To elemList.Count - 1
            Dim plan As ViewPlan = CType(elemList(i), ViewPlan)
            '去除非楼层平面视图
            If plan.GenLevel Is Nothing Then
                Continue For
            End If
            ' Plans are grouped under the name of their view type element, so two types that share
            ' a name merge into one group.
            Dim viewType = Me.doc.GetElement(plan.GetTypeId())
            If Not ViewNameDic.ContainsKey(viewType.Name) Then
                ViewNameDic.Add(viewType.Name, New List(Of ViewPlan))

            End If
            ViewNameDic(viewType.Name).Add(plan)
        Next

        Dim BeamTreeList As New DevExpress.XtraTreeList.TreeList()

        ' Each group becomes a top-level node (Level 0) and each plan name becomes a child (Level
        ' 1), which is the level the handlers test for.
        For Each viewPlanGroup In ViewNameDic
            Dim no As System.Windows.Forms.TreeNode = tvwCompontype.Nodes.Add(viewPlanGroup.Key)
            For Each plan As ViewPlan In viewPlanGroup.Value
                no.Nodes.Add(plan.Name)
            Next
        Next
        tvwCompontype.ExpandAll()

    End Sub
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub tvwCompontype_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvwCompontype.DoubleClick
        ' Only child nodes are accepted; a type node or no selection does nothing on double-click.
        If tvwCompontype.SelectedNode IsNot Nothing AndAlso tvwCompontype.SelectedNode.Level = 1 Then
            For Each elem As Element In ViewNameDic(tvwCompontype.SelectedNode.Parent.Text)
                Dim plan As ViewPlan = CType(elem, ViewPlan)
                If Not plan Is Nothing Then
                    ' Matched by name among the plans under the selected type node.
                    If tvwCompontype.SelectedNode.Text = plan.Name Then
                        uiDoc.ActiveView = plan
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        ' If one group holds plans with the same name, the first one in collector
                        ' order wins.
                        Exit For
                    End If
                End If
            Next
            ' Runs even when nothing matched, and in that case DialogResult is not set to OK.
            Close()
        End If
    End Sub

    Private Sub BtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpen.Click
        If Me.tvwCompontype.SelectedNode IsNot Nothing AndAlso Me.tvwCompontype.SelectedNode.Level = 1 Then
            For Each elem As Element In ViewNameDic(Me.tvwCompontype.SelectedNode.Parent.Text)
                Dim plan As ViewPlan = CType(elem, ViewPlan)
                If Not plan Is Nothing Then
                    If Me.tvwCompontype.SelectedNode.Text = plan.Name Then
                        uiDoc.ActiveView = plan
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Exit For
                    End If
                End If
            Next
            Close()
        Else
            ' Asks the user to pick a floor node to open when no plan node is selected.
            MsgBox("请选择指定的楼层节点需要打开的楼层。", MsgBoxStyle.OkOnly, "提示：")
        End If
    End Sub

End Class
