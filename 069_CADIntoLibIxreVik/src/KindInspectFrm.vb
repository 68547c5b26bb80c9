''' <summary>
''' Shows, per floor band, which family symbols remain in a shared collection after symbols matched
''' by a name table are taken out. Init must run before the form loads, because Load builds the
''' floor tree from floorlist and then calls SetData. SetData removes, for each type name in data
''' and each key listed under it, at most one matching symbol from that key's sub-collection in
''' CPTProCol. It then fills InspectClassList from the sub-collections keyed by each floor's element
''' id. Selecting a floor node rebuilds the list for that floor only, and the grid is rebound to the
''' new list each time. Removals change the caller's collections, since Init keeps references to
''' them.
''' </summary>
Public Class KindInspectFrm
    Private floorlist As New List(Of RevitLibIxreVik.FloorDefinition)
    Private CPTProCol As New Collection
    Private data As New Dictionary(Of String, String())
    ''' <summary>
    ''' CPTProCol maps a string key to a Collection of FamilySymbol, and data maps a type name to
    ''' the CPTProCol keys to search for it.
    ''' </summary>
    Public Sub Init(floorlist As List(Of RevitLibIxreVik.FloorDefinition), CPTProCol As Collection, data As Dictionary(Of String, String()))
        Me.floorlist = floorlist
        Me.CPTProCol = CPTProCol
        Me.data = data
    End Sub
    Private InspectClassList As New List(Of InspectClass)
    ''' <summary>
    ''' Set by SetData after its removal pass, so that pass, which mutates CPTProCol, runs once per
    ''' form instance.
    ''' </summary>
    Private matchesRemoved As Boolean = False
    Private Sub KindInspectFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim nodeAll As New TreeNode
        nodeAll.Text = "全部"
        ' Each node spans floor i up to floor i+1, so the last floor gets no node of its own;
        ' floor 1 at elevation 0 with the next floor at 3.6 gives the text 1(0~3.6). An empty or
        ' single-floor list leaves only the root.
        For i As Integer = 0 To floorlist.Count - 2
            Dim floor As RevitLibIxreVik.FloorDefinition = floorlist.Item(i)
            Dim nextfloor As RevitLibIxreVik.FloorDefinition = floorlist.Item(i + 1)
            Dim node As New TreeNode
            node.Text = floor.Number.ToString & "(" & floor.mElevation.ToString & "~" & nextfloor.mElevation.ToString & ")"
            node.Tag = floor.Number
            nodeAll.Nodes.Add(node)
        Next
        TreeView1.Nodes.Add(nodeAll)
        TreeView1.ExpandAll()
        TreeView1.SelectedNode = TreeView1.Nodes(0)
        TreeView1.SelectedNode.BackColor = Color.CornflowerBlue
        ' The list is built before binding, so the grid first shows all floors.
        SetData()
        DataGridView1.DataSource = InspectClassList
        DataGridView1.Refresh()
        ' Writes a 1-based row number into the first grid column; the selection handler repeats
        ' this after each rebind.
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            DataGridView1.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub
    Private Sub SetData()
        ' The matching types are removed on the first call only; later calls just rebuild the list.
        If Not matchesRemoved Then
            For Each key As String In Me.data.Keys
                Dim names As String() = Me.data(key)
                For Each name As String In names
                    If CPTProCol.Contains(name) = False Then Continue For
                    Dim CPTCol As Collection = CPTProCol(name)
                    Dim cptColCount As Integer = CPTCol.Count
                    ' Walks backwards because Collection indices are 1-based and Remove shifts
                    ' later items; Exit For stops at the first match from the end, so each listed
                    ' key loses at most one symbol per type name.
                    For a As Integer = cptColCount To 1 Step -1
                        Dim cptFamilySymbol As Autodesk.Revit.DB.FamilySymbol = CPTCol(a)
                        If cptFamilySymbol.Name <> key Then
                            ' Loose compare: both names are trimmed and full-width parentheses, ×
                            ' and * are mapped to ( ) and x, so （200×400） matches (200*400).
                            If cptFamilySymbol.Name.Trim.Replace("（", "(").Replace("）", ")").Replace("×", "x").Replace("*", "x") <> key.Trim.Replace("（", "(").Replace("）", ")").Replace("×", "x").Replace("*", "x") Then
                                Continue For
                            End If
                        End If
                        CType(CPTProCol(name), Collection).Remove(a)
                        Exit For
                    Next
                Next
            Next
            matchesRemoved = True
        End If
        InspectClassList = New List(Of InspectClass)
        For i As Integer = 0 To floorlist.Count - 2
            Dim floor As RevitLibIxreVik.FloorDefinition = floorlist.Item(i)
            Dim nextfloor As RevitLibIxreVik.FloorDefinition = floorlist.Item(i + 1)
            ' Floors are looked up by their element id as text; a floor without an entry adds no
            ' rows, and its symbols are added in reverse collection order.
            If CPTProCol.Contains(floor.mElementId.IntegerValue.ToString) = False Then Continue For
            Dim f As String = floor.Number.ToString & "(" & floor.mElevation.ToString & "~" & nextfloor.mElevation.ToString & ")"
            Dim CPTCol As Collection = CPTProCol(floor.mElementId.IntegerValue.ToString)
            Dim cptColCount As Integer = CPTCol.Count
            For a As Integer = cptColCount To 1 Step -1
                Dim cptFamilySymbol As Autodesk.Revit.DB.FamilySymbol = CPTCol(a)
                Dim item As New InspectClass
                item.Floor = f
                item.Type = cptFamilySymbol.Name
                item.ID = cptFamilySymbol.Id.IntegerValue.ToString
                item.IndexId = floor.Number
                InspectClassList.Add(item)
            Next
        Next
    End Sub

    ''' <summary>
    ''' One grid row: floor band text, symbol name, symbol element id as text, and the floor number.
    ''' </summary>
    Public Class InspectClass
        Property Floor As String
        Property Type As String
        Property ID As String
        Property IndexId As String
    End Class

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        If e.Node.Index = -1 Then Exit Sub
        Dim index As Integer = 0
        ' The root rebuilds the full list through SetData; any other node filters by the floor
        ' number stored in its Tag.
        If TreeView1.SelectedNode.Text = "全部" Then
            SetData()
        ElseIf Not String.IsNullOrEmpty(TreeView1.SelectedNode.Text) Then
            Dim selectedFloorName As String = TreeView1.SelectedNode.Tag
            For Each key As String In Me.data.Keys
                Dim names As String() = Me.data(key)
                For Each name As String In names
                    ' This pass matches names exactly and is skipped once matchesRemoved is True,
                    ' which the SetData call in Load sets.
                    If matchesRemoved OrElse CPTProCol.Contains(name) = False Then Continue For
                    Dim CPTCol As Collection = CPTProCol(name)
                    Dim cptColCount As Integer = CPTCol.Count
                    For a As Integer = cptColCount To 1 Step -1
                        Dim cptFamilySymbol As Autodesk.Revit.DB.FamilySymbol = CPTCol(a)
                        If cptFamilySymbol.Name <> key Then
                            Continue For
                        End If
                        CPTCol.Remove(a)
                        Exit For
                    Next
                Next
            Next
            InspectClassList = New List(Of InspectClass)
            For i As Integer = 0 To floorlist.Count - 2
                Dim floor As RevitLibIxreVik.FloorDefinition = floorlist.Item(i)
                ' Only the floor whose Number equals the node's Tag adds rows, with the same band
                ' text as in SetData.
                If selectedFloorName <> floor.Number Then Continue For
                Dim nextfloor As RevitLibIxreVik.FloorDefinition = floorlist.Item(i + 1)
                If CPTProCol.Contains(floor.mElementId.IntegerValue.ToString) = False Then Continue For
                Dim f As String = floor.Number.ToString & "(" & floor.mElevation.ToString & "~" & nextfloor.mElevation.ToString & ")"
                Dim CPTCol As Collection = CPTProCol(floor.mElementId.IntegerValue.ToString)
                Dim cptColCount As Integer = CPTCol.Count
                For a As Integer = cptColCount To 1 Step -1
                    Dim cptFamilySymbol As Autodesk.Revit.DB.FamilySymbol = CPTCol(a)
                    Dim item As New InspectClass
                    item.Floor = f
                    item.Type = cptFamilySymbol.Name
                    item.ID = cptFamilySymbol.Id.IntegerValue.ToString
                    item.IndexId = floor.Number
                    InspectClassList.Add(item)
                Next
            Next
        End If
        ' Rebinding replaces the grid rows, so the row numbers below must be written again.
        DataGridView1.DataSource = InspectClassList
        DataGridView1.Refresh()
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            DataGridView1.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Any removals already made in CPTProCol remain in the caller's collection after the form
        ' closes.
        Close()
    End Sub
End Class
