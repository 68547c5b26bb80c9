' Fills a tree list with one root node, "所有楼层", whose children are the floors read from the Revit
' document in doc, so doc must be set before the control loads. Each child shows the floor's
' dictionary key and carries the floor's element id in its Tag. Checking any node pushes its check
' state down to the children and up to the parents through TreeTool.
Imports System.Windows.Forms
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports BaseControlLib.ControlHelper
Imports BaseControlLib

Namespace NewUserControlProjectGongJinag
Public Class FloorUserControl
    Public doc As Autodesk.Revit.DB.Document = Nothing

    Private Sub FloorUserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.TreeListFloor.Nodes.Clear()
        Dim floornode = Me.TreeListFloor.AppendNode(New Object() {"所有楼层"}, -1)

        Dim FloorNameList As New Dictionary(Of String, RevitLibIxreVik.FloorDefinition)
        RevitLibIxreVik.RevitDBOClass.loadFloorInformation(doc, FloorNameList)

        For Each floorinformation As KeyValuePair(Of String, RevitLibIxreVik.FloorDefinition) In FloorNameList
            Dim CNode As TreeListNode = floornode.Nodes.Add(New Object() {floorinformation.Key})
            ' Only the key is shown as text; the element id is kept in Tag so a checked node can
            ' be traced back to its floor definition.
            CNode.Tag = floorinformation.Value.mElementId
        Next
        Me.TreeListFloor.EndUnboundLoad()
        Me.TreeListFloor.ExpandToLevel(0)
        Me.TreeListFloor.ExpandAll()
    End Sub


    Private Sub TreeListFloor_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeListFloor.AfterCheckNode
        TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub
End Class
End Namespace
