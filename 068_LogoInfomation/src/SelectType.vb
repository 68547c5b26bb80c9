' Shows a dialog with two check-box trees, one for floors of a Revit document and one for
' component types, and opens a RebarTable window with the chosen types. On load, GetInit fills the
' floor tree from RevitDBOClass.GetRevitFloor and records each floor node's ElementId in FloorId.
' Because of this, doc must be assigned before the form is shown. Checking a parent node in either
' tree passes its state down to the children through SelectAll. Confirm collects the texts of the
' checked child nodes and continues only when both trees have at least one.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLib

Public Class SelectType
    Public doc As Document
    Public uidoc As UIDocument
    ''' <summary>
    ''' Maps a floor node's text, such as "3F", to that floor's ElementId. GetInit replaces it
    ''' entirely on each load.
    ''' </summary>
    Public FloorId As New Dictionary(Of String, ElementId)
    Private Sub SelectType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GetInit()
    End Sub

    Private Sub AllFloor_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles AllFloor.AfterCheck
        SelectAll(e)
    End Sub
    Private Sub AllGj_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles AllGj.AfterCheck
        SelectAll(e)
    End Sub
    ''' <summary>
    ''' Only second-level nodes count as selections; ticking a root node by itself selects nothing
    ''' until SelectAll has passed the check to its children.
    ''' </summary>
    Private Sub Confirm_Click(sender As Object, e As EventArgs) Handles Confirm.Click
        Dim TrueFloor As New List(Of String)
        Dim TrueGj As New List(Of String)
        Dim SFloor As Integer = 0
        Dim SGj As Integer = 0
        For Each dade1 As TreeNode In AllFloor.Nodes
            For Each xnode1 As TreeNode In dade1.Nodes
                If xnode1.Checked Then
                    Dim svalue As String = xnode1.Text
                    TrueFloor.Add(svalue)
                    SFloor += 1
                End If
            Next
            ' SFloor keeps counting across all root nodes, so the prompt appears once for every
            ' root scanned before the first checked floor is found.
            If SFloor = 0 Then
                MsgBox("请选择楼层")
            End If

        Next
        For Each dade2 As TreeNode In AllGj.Nodes
            For Each xnode2 As TreeNode In dade2.Nodes
                If xnode2.Checked Then
                    Dim svalue As String = xnode2.Text
                    TrueGj.Add(svalue)
                    SGj += 1
                End If
            Next
            If SGj = 0 Then
                MsgBox("请选择构件")
            End If

        Next
        ' If either count is zero, the dialog stays open after the prompts so the user can adjust
        ' the selection.
        If SFloor > 0 And SGj > 0 Then
            Dim TrueFloorId As New Dictionary(Of String, ElementId)
            ' Selected texts with no matching FloorId key are skipped.
            For Each s In TrueFloor
                For Each s1 In FloorId.Keys
                    If s1 = s Then
                        TrueFloorId.Add(s, FloorId(s1))
                    End If
                Next
            Next
            ' The new window gets the document handles and the checked component texts, and this
            ' form closes right after showing it.
            Dim wfr As RebarTable = New RebarTable() With {
                    .doc = doc,
                    .uidoc = uidoc,
                    .getTypeList = TrueGj
                }
            wfr.Show()
            Me.Close()
        End If
    End Sub

    Private Sub Replace_Click(sender As Object, e As EventArgs) Handles Replace.Click
        Me.Close()
    End Sub
    Public Sub GetInit()
        Dim NewFloorId As New Dictionary(Of String, ElementId)
        Dim FloorList = RevitDBOClass.GetRevitFloor(doc)
        ' The loop stops one entry before the end, so the last floor in FloorList never gets a
        ' node. Floors whose Number is missing or empty are skipped.
        For i = 0 To FloorList.Count - 2
            Dim Floor1 = FloorList(i)
            If Floor1.Number Is Nothing Or Floor1.Number = "" Then
                Continue For
            Else
                Dim Floor2 = FloorList(i + 1)

                Dim FloorNode As String = Floor1.Number & "F"
                ' Nodes go under the first root only, keyed by their text. For example, two floors
                ' numbered "2" produce a single "2F" node.
                If AllFloor.Nodes(0).Nodes.ContainsKey(FloorNode) = False Then
                    AllFloor.Nodes(0).Nodes.Add(FloorNode, FloorNode)
                    ' Only the first floor with a given node text is kept.
                    NewFloorId.Add(FloorNode, Floor1.mElementId)
                End If
            End If
        Next
        FloorId = NewFloorId

        AllFloor.ExpandAll() '全部展开
        AllGj.ExpandAll()
    End Sub
    ''' <summary>
    ''' Checking a parent ticks every child; unchecking it clears the children only if all of them
    ''' were checked. For example, with 2 of 3 children ticked, unchecking the parent leaves those 2
    ''' ticked. Leaf nodes have no children, so the AfterCheck events raised for the children stop
    ''' here.
    ''' </summary>
    Private Sub SelectAll(e As TreeViewEventArgs)
        If e.Node.Nodes.Count > 0 Then
            Dim istrue As Boolean = True
            For Each xnode As TreeNode In e.Node.Nodes
                If Not xnode.Checked Then
                    istrue = False
                End If
            Next
            If e.Node.Checked = True Or istrue = True Then
                For Each xnode As TreeNode In e.Node.Nodes
                    If xnode.Checked <> e.Node.Checked Then
                        xnode.Checked = e.Node.Checked
                    End If
                Next
            End If
        End If
    End Sub
End Class
