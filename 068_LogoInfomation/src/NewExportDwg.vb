' Dialog where the user ticks type-and-floor pairs in a two-level tree and gets them back grouped.
' The caller must set getTypeName and getFloor before loading, because loading builds one child
' per type and, under each type, one leaf per floor key. Exporting groups the ticked leaves by
' floor and by type, then sets DialogResult to OK.
Imports Autodesk.Revit.DB
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList

Public Class NewExportDwg
    Public getTypeName As List(Of String)
    ''' <summary>
    ''' Only the keys are read here, as leaf captions and tags.
    ''' </summary>
    Public getFloor As Dictionary(Of String, ElementId)
    Public doc As Document
    Public getSelectedFloorList As New List(Of String)
    Public getSelectedStyleList As New Dictionary(Of String, List(Of String))
    Public classNameAndFloorDic As New Dictionary(Of String, List(Of String))

    Private Sub NewExportDwg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call SetDInit()
        Call BaseControlLib.ControlHelper.AppearanceSetting.SetTreeListAppearance(TreeList1)
    End Sub


    Sub SetDInit()
        Dim root As TreeListNode = TreeList1.AppendNode(New Object() {"全部类型"}, -1)
        For Each c In getTypeName
            Dim node1 As TreeListNode = TreeList1.AppendNode(New Object() {c}, root, c)
            For Each fl In getFloor.Keys
                TreeList1.AppendNode(New Object() {fl}, node1, fl)
            Next
        Next

        TreeList1.ExpandAll()
    End Sub

    Private Sub ExportAllDwg_Click(sender As Object, e As EventArgs) Handles ExportAllDwg.Click
        Dim selectedStyleList As New Dictionary(Of String, List(Of String))
        Dim nodeList As New List(Of TreeListNode)
        ' Each returned node is read as a floor leaf under a type node, so a ticked leaf "1F"
        ' under "Wall" adds "Wall" to selectedStyleList("1F") and "1F" to
        ' classNameAndFloorDic("Wall").
        BaseControlLib.ControlHelper.TreeTool.GetCheckNode(TreeList1.Nodes(0), nodeList)
        For i = 0 To nodeList.Count - 1
            Dim nd = nodeList(i)
            Dim className = CStr(nd.ParentNode.GetValue(0))
            Dim flName = CStr(nd.GetValue(0))

            If selectedStyleList.ContainsKey(flName) = False Then
                selectedStyleList.Add(flName, New List(Of String))
            End If
            selectedStyleList(flName).Add(className)

            If classNameAndFloorDic.ContainsKey(className) = False Then
                classNameAndFloorDic.Add(className, New List(Of String))
            End If
            classNameAndFloorDic(className).Add(flName)
        Next

        ' This check runs after the loop, which adds nothing when no node is returned, so
        ' getSelectedStyleList keeps its earlier value.
        If nodeList.Count = 0 Then
            MsgBox("请选择需要导出的数据", , "提示")
            Exit Sub
        End If

        getSelectedStyleList = selectedStyleList
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ExportDReplace_Click(sender As Object, e As EventArgs) Handles ExportDReplace.Click
        Me.Close()
    End Sub


    Private Sub ExpandDAll_Click(sender As Object, e As EventArgs) Handles ExpandDAll.Click
        TreeList1.ExpandAll()
    End Sub

    Private Sub ShrinkDAll_Click(sender As Object, e As EventArgs) Handles ShrinkDAll.Click
        TreeList1.CollapseAll()
    End Sub

    Private Sub TreeList1_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles TreeList1.AfterCheckNode
        ' Pushes the new check state to the node's children and then to its parents.
        BaseControlLib.ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        BaseControlLib.ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

End Class
