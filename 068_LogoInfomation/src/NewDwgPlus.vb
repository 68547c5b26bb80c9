' Lets the user pick type-and-floor pairs from a checkable tree and returns the choice to the
' caller. The caller must set getTypeName and getFloor before the form loads, or the loops that
' build the tree fail on Nothing. The tree has one root, one child per type name, and under each
' type one leaf per floor key. Export reads the collected nodes into two dictionaries and closes
' with OK.
Imports Autodesk.Revit.DB
Imports BaseControlLib.ControlHelper.AppearanceSetting
Imports BaseControlLib.ControlHelper.TreeTool

Public Class NewDwgPlus

    Public getTypeName As List(Of String)
    Public getFloor As Dictionary(Of String, ElementId)
    Public isid As Integer
    Public doc As Document

    Private Sub NewExportDwg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetDInit()
        SetTreeListAppearance(TreeList1)
    End Sub

    Public Sub SetDInit()
        Dim parentnode = TreeList1.AppendNode(New Object() {"全部类型"}, -1)
        For Each name As String In getTypeName
            ' Every type node gets the same full set of floor leaves, and each node's name is also
            ' its tag.
            Dim parentnode1 = TreeList1.AppendNode(New Object() {name}, parentnode, name)
            For Each f In getFloor.Keys
                TreeList1.AppendNode(New Object() {f}, parentnode1, f)
            Next
        Next
        TreeList1.ExpandAll()
    End Sub

    Public getSelectedFloorList As New List(Of String)

    Public getSelectedStyleList As New Dictionary(Of String, List(Of String)) '项目，楼层
    Public classNameAndFloorDic As New Dictionary(Of String, List(Of String)) '项目，楼层
    Private Sub ExportAllDwg_Click(sender As Object, e As EventArgs) Handles ExportAllDwg.Click

        Dim isChagAllDwgC = 0
        Dim dic1 As New Dictionary(Of String, List(Of String))
        Dim nodelist As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        ' Collection starts at the root, and each collected node is then read as a floor leaf
        ' whose parent holds the type name.
        GetCheckNode(TreeList1.Nodes(0), nodelist)
        For i = 0 To nodelist.Count - 1

            Dim childNode = nodelist(i)
            Dim parentNode = childNode.ParentNode
            Dim parentName As String = CStr(parentNode.GetValue(0)) '1层 类型
            Dim floorName As String = CStr(childNode.GetValue(0)) '2层楼层
            ' This inverts the tree: types A and B checked at floor 1F give dic1 {1F: [A, B]} and
            ' classNameAndFloorDic {A: [1F], B: [1F]}.
            If Not dic1.ContainsKey(floorName) Then
                dic1.Add(floorName, New List(Of String))
            End If
            dic1(floorName).Add(parentName)
            If Not classNameAndFloorDic.ContainsKey(parentName) Then
                classNameAndFloorDic.Add(parentName, New List(Of String))
            End If
            classNameAndFloorDic(parentName).Add(floorName)
        Next
        ' With no nodes the loop above adds nothing, so getSelectedStyleList and DialogResult stay
        ' unchanged.
        If nodelist.Count = 0 Then
            MsgBox("请选择需要导出的数据", vbOKOnly, "提示")
            Return
        End If
        getSelectedStyleList = dic1
        DialogResult = DialogResult.OK
    End Sub

    Private Sub ExportDReplace_Click(sender As Object, e As EventArgs) Handles ExportDReplace.Click
        Close()
    End Sub

    Private Sub ExpandDAll_Click(sender As Object, e As EventArgs) Handles ExpandDAll.Click
        TreeList1.ExpandAll()
    End Sub

    Private Sub ShrinkDAll_Click(sender As Object, e As EventArgs) Handles ShrinkDAll.Click
        TreeList1.CollapseAll()
    End Sub

    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        ' The new check state is passed both down to child nodes and up to parent nodes.
        SetCheckedChildNodes(e.Node, e.Node.CheckState)
        SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs)

    End Sub
End Class
