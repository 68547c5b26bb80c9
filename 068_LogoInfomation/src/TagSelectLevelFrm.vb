' Dialog that lists the document's floors under one root node in a check tree and returns the
' ElementIds of the floors the user checks. Load fills the tree from
' RevitLib.RevitDBOClass.GetRevitFloor, so doc must be set before the form is shown. The check
' handler keeps parent and child check states in step, and the OK button copies checked floor
' nodes into SelectLevelList before closing.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports BaseControlLib
Public Class TagSelectLevelFrm

    '读取标高，并赋值到列表中
    'Property
    Public doc As Document = Nothing
    Public SelectLevelList As New List(Of ElementId)
    Public DrawingType As DrawingViewType = DrawingViewType.柱墙图
    Public DrawingName As String = ""
    Public iscreatetag As Boolean
    Public uiDoc As UIDocument = Nothing

    Private Sub TagSelectLevelFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ControlHelper.AppearanceSetting.SetTreeListAppearance(TagTreeList)

        Dim sfloor As List(Of RevitLib.FloorDefinition) = RevitLib.RevitDBOClass.GetRevitFloor(doc)

        Dim allNode As TreeListNode = TagTreeList.AppendNode(New Object() {"全部标高"}, -1)
        For i As Integer = 0 To sfloor.Count - 1
            ' Each floor node's tag holds its ElementId, which Button1_Click reads back when
            ' collecting checked levels.
            Dim node As TreeListNode = TagTreeList.AppendNode(New Object() {sfloor(i).mName}, allNode, sfloor(i).mElementId)
        Next

        TagTreeList.ExpandAll()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Only children of the root node are read, so the root's own check reaches the list only
        ' through the children updated in TagTreeList_AfterCheckNode.
        For Each subnode As TreeListNode In TagTreeList.Nodes(0).Nodes
            If subnode.Checked Then
                SelectLevelList.Add(subnode.Tag)
            End If
        Next

        iscreatetag = CheckBox1.Checked

        ' With no level checked, the dialog stays open and DialogResult is left unset, although
        ' iscreatetag has already been taken from CheckBox1.
        If SelectLevelList.Count = 0 Then
            MsgBox("请选择标高。", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub TagTreeList_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles TagTreeList.AfterCheckNode
        ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub


End Class
