' Drives the type grid and the two room trees on the decoration form. Clicking a category in
' TreeViewRoomZS loads that category's element types into TypeGrid through UpdateTypeGrid, which
' sets m_SelectTypeId; ReadOtherProperty then fills PropertyGrid from that id, so the two must run
' in that order. Double-clicking a grid row attaches the type to the selected room's
' RoomSettingData in Decorate.m_roomDataCol and updates the tree. Actions that change the model
' set m_Handler.funName and raise m_ExEvent, so the named routine runs later in the external event
' handler rather than inside the click.
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik

Partial Public Class AutoRoomForm
    Inherits Form

    ''' <summary>
    ''' Images are added in a fixed order: checked at index 0, unchecked at 1, indeterminate at 2.
    ''' Tree node image indexes refer to these positions, so reordering the adds changes which icon
    ''' a node shows.
    ''' </summary>
    Private Sub InitImageList()
        Dim ImageList As New ImageList
        ImageList.Images.Add(My.Resources.Resources.CheckChecked)
        ImageList.Images.Add(My.Resources.Resources.CheckUnchecked)
        ImageList.Images.Add(My.Resources.Resources.CheckIndeterminate)
        TreeViewRoom.ImageList = ImageList
    End Sub

    ''' <summary>
    ''' No model work happens here. The routine name is stored on the handler, and raising the
    ''' external event lets Revit run it later in an API context where transactions are allowed.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        m_Handler.funName = "AddType"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        m_Handler.funName = "CopyType"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        ' Without a selected row there is no type to delete, so the event is not raised.
        If TypeGrid.SelectedRows.Count = 0 Then Return

        m_Handler.funName = "DeleteType"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Header clicks report RowIndex -1 and are ignored. Column 0 holds the type id as text, which
    ''' becomes m_SelectTypeId before ReadOtherProperty reads it.
    ''' </summary>
    Private Sub TypeGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellClick
        If e.RowIndex = -1 Then Return

        TypeGrid.Rows(e.RowIndex).Selected = True
        m_SelectTypeId = New ElementId(CInt(TypeGrid.Rows(e.RowIndex).Cells(0).Value))

        ReadOtherProperty()
        m_Cell = e

        ' The same value 1 is passed to ShowComboBox below; both record that the edit comes from
        ' TypeGrid.
        m_GridIndex = 1

        ' Column 3 gets a drop-down with one fixed entry, followed by the distinct wall-material
        ' values found on the masonry, concrete and parapet wall types. Column 4 gets two fixed
        ' choices.
        If (e.ColumnIndex = 3) Then
            ComboBoxCol.Items.Clear()
            ComboBoxCol.Items.Add("所有墙体通用")

            Dim QiangTiWall As List(Of Element) = GetRevitElementClass.GetElementType(doc, "砌体外墙")
            QiangTiWall.AddRange(GetRevitElementClass.GetElementType(doc, "砌体内墙"))
            Dim ShiMiaoWall As List(Of Element) = GetRevitElementClass.GetElementType(doc, "砼外墙")
            ShiMiaoWall.AddRange(GetRevitElementClass.GetElementType(doc, "砼内墙"))
            Dim LanBan As List(Of Element) = GetRevitElementClass.GetElementType(doc, "栏板")

            Dim WallT = "砌体墙"
            CBBItems(QiangTiWall, WallT)

            WallT = "砼墙"
            CBBItems(ShiMiaoWall, WallT)

            WallT = "栏板"
            CBBItems(LanBan, WallT)

            ShowComboBox(e.RowIndex, e.ColumnIndex, 1)
        ElseIf (e.ColumnIndex = 4) Then
            ComboBoxCol.Items.Clear()
            ComboBoxCol.Items.Add("有保温")
            ComboBoxCol.Items.Add("无保温")
            ShowComboBox(e.RowIndex, e.ColumnIndex, 1)
        End If
    End Sub

    ''' <summary>
    ''' Adds each non-empty "墙体材质" value to ComboBoxCol once. The Contains check merges duplicates:
    ''' two wall types that share material "A" give a single "A" entry, and a value already added
    ''' for an earlier wall group is not repeated.
    ''' </summary>
    Private Sub CBBItems(ByRef Elems As List(Of Element), ByRef WallT As String)
        If Elems.Count = 0 OrElse Elems Is Nothing Then Return

        Dim TempName As New List(Of String)
        For i = 0 To Elems.Count - 1
            If RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", doc) <> "" OrElse RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", doc) <> Nothing Then
                If Not ComboBoxCol.Items.Contains(RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", doc)) Then
                    ComboBoxCol.Items.Add(RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", doc))
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Attaches the double-clicked type to the room selected in TreeViewRoom. The root node (level
    ''' 0) is not a room, so nothing is attached when it is selected.
    ''' </summary>
    Private Sub TypeGrid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellDoubleClick
        If e.RowIndex = -1 Then Return

        If (TreeViewRoom.SelectedNode Is Nothing) Then
            Return
        End If
        If (TreeViewRoom.SelectedNode.Level = 0) Then
            Return
        End If

        ' Column 0 is stored as text and converted to Integer here. Column 1 holds the type name
        ' shown in the tree.
        Dim zsId As Integer = TypeGrid.Rows(e.RowIndex).Cells(0).Value
        Dim typeName As String = TypeGrid.Rows(e.RowIndex).Cells(1).Value
        Dim zsName As String = ""

        Dim roomData As RoomSettingData = Decorate.m_roomDataCol(TreeViewRoom.SelectedNode.Text)
        Select Case m_selectZsClassName
            ' Categories 0 to 2 hold a single type per room, so the category's child node is
            ' replaced rather than appended. ChangeSelectZsType must receive the old id before the
            ' field is overwritten, because it uses the old id to find already placed elements.
            Case m_roomZsArray(0)
                Dim node As TreeNode = TreeViewRoomZS.Nodes(0).Nodes.Find(m_roomZsArray(0), False)(0)
                node.Nodes.Clear()
                node.Nodes.Add(typeName)

                ChangeSelectZsType(roomData, roomData.TpId, New ElementId(zsId))
                roomData.TpId = New ElementId(zsId)
            Case m_roomZsArray(1)
                Dim node As TreeNode = TreeViewRoomZS.Nodes(0).Nodes.Find(m_roomZsArray(1), False)(0)
                node.Nodes.Clear()
                node.Nodes.Add(typeName)

                ChangeSelectZsType(roomData, roomData.LdmId, New ElementId(zsId))
                roomData.LdmId = New ElementId(zsId)
            Case m_roomZsArray(2)
                Dim node As TreeNode = TreeViewRoomZS.Nodes(0).Nodes.Find(m_roomZsArray(2), False)(0)
                node.Nodes.Clear()
                node.Nodes.Add(typeName)

                ChangeSelectZsType(roomData, roomData.TjxId, New ElementId(zsId))
                roomData.TjxId = New ElementId(zsId)
            ' Categories 3 and 4 hold lists. Re-adding an id already in the list does nothing. A
            ' type whose column 3 material matches the "依附墙体材质" of any type already attached is
            ' rejected with a message. Example: if NqmIds holds a type with material "A", a row
            ' whose column 3 is "A" is refused, so each material appears at most once per room.
            Case m_roomZsArray(3)
                Dim node As TreeNode = TreeViewRoomZS.Nodes(0).Nodes.Find(m_roomZsArray(3), False)(0)

                If (roomData.NqmIds.Contains(New ElementId(zsId))) Then
                    GoTo ReadOut
                Else
                    For Each item As ElementId In roomData.NqmIds
                        Dim TempStr As String = RevitDBOClass.GetPropertyValue(doc.GetElement(item), "依附墙体材质", doc)
                        Dim CellStr As String = TypeGrid.Rows(e.RowIndex).Cells(3).Value

                        If TempStr = CellStr Then
                            MsgBox("依附墙体材质类型重复", MsgBoxStyle.Critical)
                            GoTo ReadOut
                        End If

                    Next

                    node.Nodes.Add(typeName)
                    roomData.NqmIds.Add(New ElementId(zsId))
                End If
            Case m_roomZsArray(4)
                Dim node As TreeNode = TreeViewRoomZS.Nodes(0).Nodes.Find(m_roomZsArray(4), False)(0)

                If (roomData.QqIds.Contains(New ElementId(zsId))) Then
                    GoTo ReadOut
                Else
                    For Each item As ElementId In roomData.QqIds
                        Dim TempStr As String = RevitDBOClass.GetPropertyValue(doc.GetElement(item), "依附墙体材质", doc)
                        Dim CellStr As String = TypeGrid.Rows(e.RowIndex).Cells(3).Value

                        If TempStr = CellStr Then
                            MsgBox("依附墙体材质类型重复", MsgBoxStyle.Critical)
                            GoTo ReadOut
                        End If
                    Next

                    node.Nodes.Add(typeName)
                    roomData.QqIds.Add(New ElementId(zsId))
                End If
        End Select

' Every path ends here so the tree is expanded even when nothing was added.
ReadOut:
        TreeViewRoomZS.ExpandAll()
    End Sub

    ''' <summary>
    ''' Offers to retype elements already placed with the old type. An id of Nothing means the room
    ''' had no type before, so there is nothing to replace.
    ''' </summary>
    Private Sub ChangeSelectZsType(roomData As RoomSettingData, zsTypeId As ElementId, NewTypeId As ElementId)
        If zsTypeId Is Nothing Then Return

        Dim ReplaceZs As New List(Of Element)
        Dim zsColl As IList(Of Element) = GetRevitElementClass.GetElementByTypeId(doc, zsTypeId)
        If zsColl Is Nothing OrElse zsColl.Count = 0 Then Return

        ' An element counts as belonging to this room when its "所属房间" parameter holds the id of a
        ' room whose "名称" parameter equals roomData.Name. Matching is by name, so every room with
        ' that name is included.
        For Each zsEle As Element In zsColl
            Dim roomIdStr As String = RevitDBOClass.GetPropertyValue(zsEle, "所属房间", doc)
            If roomIdStr = "" Then Continue For

            Dim roomEle As Element = doc.GetElement(New ElementId(CInt(roomIdStr)))
            Dim nameParam = RevitVersionClass.GetElemParameter(roomEle, "名称")
            If nameParam IsNot Nothing AndAlso nameParam.AsString = roomData.Name Then
                ReplaceZs.Add(zsEle)
            End If
        Next

        ' The user is asked only when at least one matching element exists. All replacements are
        ' made inside a single transaction.
        If ReplaceZs.Count = 0 Then Return
        If MsgBox("该房间内已布置此构件，是否替换房间内的此类构件？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            Dim transScope As New Transaction(doc, "ChangeZs")
            transScope.Start()

            For Each zsEle As Element In ReplaceZs
                ' The room id is read before ChangeTypeId and written back afterwards, which keeps
                ' the element linked to its room across the type change.
                Dim roomIdStr As String = RevitDBOClass.GetPropertyValue(zsEle, "所属房间", doc)
                zsEle.ChangeTypeId(NewTypeId)
                RevitDBOClass.SetPropertyValue(zsEle, "所属房间", roomIdStr, doc)
            Next

            transScope.Commit()
        End If
    End Sub

    Private Sub TypeGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles TypeGrid.CellMouseUp
    End Sub

    Private Sub TreeViewRoom_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewRoom.NodeMouseClick
    End Sub

    Private Sub TreeViewRoom_MouseDown(sender As Object, e As MouseEventArgs) Handles TreeViewRoom.MouseDown
    End Sub

    ''' <summary>
    ''' The clicked node is made the selected node explicitly, because a right-click does not select
    ''' it by default and MouseUp relies on SelectedNode. Level 0 is the room and clears the
    ''' category. Level 1 is a category, and its first attached type is preselected. Level 2 is an
    ''' attached type, and it is preselected under its parent category.
    ''' </summary>
    Private Sub TreeViewRoomZS_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewRoomZS.NodeMouseClick
        TreeViewRoomZS.SelectedNode = TreeViewRoomZS.GetNodeAt(e.X, e.Y)

        Dim behindTypeName As String = ""

        '判断节点类型
        If e.Node.Level = 0 Then
            m_selectZsClassName = ""
        ElseIf e.Node.Level = 1 Then

            m_selectZsClassName = e.Node.Text
            If e.Node.FirstNode IsNot Nothing Then
                behindTypeName = e.Node.FirstNode.Text
            End If

            UpdateTypeGrid(m_selectZsClassName, behindTypeName)
            ReadOtherProperty()
        ElseIf e.Node.Level = 2 Then
            m_selectZsClassName = e.Node.Parent.Text
            behindTypeName = e.Node.Text

            UpdateTypeGrid(m_selectZsClassName, behindTypeName)
            ReadOtherProperty()
        End If
    End Sub

    Private Sub TreeViewRoomZS_MouseDown(sender As Object, e As MouseEventArgs) Handles TreeViewRoomZS.MouseDown
    End Sub

    Private Sub TreeViewRoomZS_MouseUp(sender As Object, e As MouseEventArgs) Handles TreeViewRoomZS.MouseUp
        If TreeViewRoomZS.SelectedNode Is Nothing Then Return
        ' The delete menu opens only for a right-click on an attached type (level 2), which is the
        ' level zsTypeDelete_Click requires.
        If e.Button = System.Windows.Forms.MouseButtons.Right AndAlso TreeViewRoomZS.SelectedNode.Level = 2 Then
            Me.MenuDelete.Show(TreeViewRoomZS, e.X, e.Y)
        End If
    End Sub


    '更新树
    Public Sub UpdateRoomZsTree(roomName As String)
        ' "全部" is not a real room, so it gets no settings entry and no tree.
        If roomName = "全部" Then
            Return
        End If

        '更新Decorate.m_roomDataCol
        If Not Decorate.m_roomDataCol.Contains(roomName) Then
            Dim newRoomData As New GarsaFen.RoomSettingData
            newRoomData.Name = roomName
            Decorate.m_roomDataCol.Add(newRoomData, roomName)
            If Not m_roomTypes.Contains(roomName) Then
                m_roomTypes.Add(roomName)
            End If
        End If
            Dim roomData As GarsaFen.RoomSettingData = Decorate.m_roomDataCol(roomName)
            TreeViewRoomZS.Nodes.Clear()
            Dim roomNode As TreeNode = TreeViewRoomZS.Nodes.Add(roomName)
            Dim node As TreeNode = Nothing

            'ZsNode天棚--------------------------------------------------------
            node = roomNode.Nodes.Add(Me.m_roomZsArray(0), m_roomZsArray(0))
            ' Ids whose element no longer exists in the document are cleared, so rebuilding the
            ' tree also removes stale references from the room settings.
            If roomData.TpId IsNot Nothing Then
                Dim dataE As Element = doc.GetElement(roomData.TpId)
                If dataE IsNot Nothing Then
                    node.Nodes.Add(dataE.Name)
                Else
                    roomData.TpId = Nothing
                End If
            End If

            '楼地面----------------------------------------------------------------
            node = roomNode.Nodes.Add(Me.m_roomZsArray(1), m_roomZsArray(1))
            If roomData.LdmId IsNot Nothing Then
                Dim dataE As Element = doc.GetElement(roomData.LdmId)
                If dataE IsNot Nothing Then
                    node.Nodes.Add(dataE.Name)
                Else
                    roomData.LdmId = Nothing
                End If
            End If

            '踢脚线-----------------------------------------------------------------
            node = roomNode.Nodes.Add(Me.m_roomZsArray(2), m_roomZsArray(2))
            If roomData.TjxId IsNot Nothing Then
                Dim dataE As Element = doc.GetElement(roomData.TjxId)

                If dataE IsNot Nothing Then
                    node.Nodes.Add(dataE.Name)
                Else
                    roomData.TjxId = Nothing
                End If
            End If

            '内墙面
            Dim nk As Element = Nothing
            Dim NkId As ElementId = Nothing
            ' Stale list ids are collected first and removed after the loop, because removing
            ' items from a collection inside its own For Each loop throws.
            Dim RemoveIds As New List(Of ElementId)
            RemoveIds.Clear()
            node = roomNode.Nodes.Add(Me.m_roomZsArray(3), m_roomZsArray(3))
            If roomData.NqmIds.Count <> 0 Then
                For Each NkId In roomData.NqmIds
                    nk = doc.GetElement(NkId)
                    If nk IsNot Nothing Then
                        node.Nodes.Add(nk.Name)
                    Else
                        RemoveIds.Add(NkId)
                    End If
                Next
            End If
            If RemoveIds.Count <> 0 Then
                For Each item As ElementId In RemoveIds
                    roomData.NqmIds.Remove(item)
                Next
            End If
            ' The list is emptied so it can be reused for the wall-skirt ids below.
            RemoveIds.Clear()


            '墙裙
            Dim qq As Element = Nothing
            Dim qqId As ElementId = Nothing
            node = roomNode.Nodes.Add(Me.m_roomZsArray(4), m_roomZsArray(4))
            If roomData.QqIds.Count <> 0 Then
                For Each qqId In roomData.QqIds
                    qq = doc.GetElement(qqId)
                    If qq IsNot Nothing Then
                        node.Nodes.Add(qq.Name)
                    Else
                        RemoveIds.Add(qqId)
                    End If
                Next
            End If
            If RemoveIds.Count <> 0 Then
                For Each item As ElementId In RemoveIds
                    roomData.QqIds.Remove(item)
                Next
            End If

        TreeViewRoomZS.ExpandAll()
    End Sub

    '读取构件类型
    Public Sub ReadType(ByVal classId As Integer)

        ' Fills the grid for one class id in the order GetZsType returns the types. It does not
        ' sort rows, record ids or change the selection.
        Me.TypeGrid.Rows.Clear()

        Dim S2gTypes As List(Of Element) = Nothing
        S2gTypes = Decorate.GetZsType(doc, classId)

        For i = 0 To S2gTypes.Count - 1
            Me.TypeGrid.Rows.Insert(i)
            Me.TypeGrid.Rows(i).Cells(0).Value = S2gTypes(i).Id.ToString
            Me.TypeGrid.Rows(i).Cells(1).Value = S2gTypes(i).Name
            Me.TypeGrid.Rows(i).Cells(2).Value = RevitDBOClass.GetPropertyValue(S2gTypes(i), "描述", doc)

            ' Columns 3 and 4 are filled only for the two wall-surface classes; other classes
            ' leave them empty.
            If classId = Decorate.nqmClassid OrElse classId = Decorate.qqClassid Then
                Me.TypeGrid.Rows(i).Cells(3).Value = RevitDBOClass.GetPropertyValue(S2gTypes(i), "依附墙体材质", doc)
                Me.TypeGrid.Rows(i).Cells(4).Value = RevitDBOClass.GetPropertyValue(S2gTypes(i), "保温基层", doc)
            End If
        Next
    End Sub

    '读取类型
    Public Sub UpdateTypeGrid(ClassName As String, Optional tName As String = "")
        Dim classId = 0

        ' Maps a category name to its class id. Any other text, including the room root name,
        ' returns without touching the grid or the current selection.
        Select Case ClassName
            Case "天棚" : classId = Decorate.tpClassid
            Case "楼地面" : classId = Decorate.ldmClassid
            Case "踢脚线" : classId = Decorate.tjxClassid
            Case "内墙面" : classId = Decorate.nqmClassid
            Case "墙裙" : classId = Decorate.qqClassid
            Case Else
                Return
        End Select

        TypeGrid.Rows.Clear()
        m_TypeIdColl.Clear()

        ' Columns 3 and 4 are hidden by default and shown only for the two wall-surface
        ' categories.
        TypeGrid.Columns(3).Visible = False
        TypeGrid.Columns(4).Visible = False
        If classId = Decorate.nqmClassid OrElse classId = Decorate.qqClassid Then
            TypeGrid.Columns(3).Visible = True
            TypeGrid.Columns(4).Visible = True
        End If

        Dim roomTypes As List(Of Element) = Nothing
        roomTypes = Decorate.GetZsType(doc, classId)

        If roomTypes Is Nothing OrElse roomTypes.Count = 0 Then
            m_SelectTypeId = Nothing
        Else
            ' The flag is kept False while rows are written and set back to True after selection.
            ' When no types exist, the flag is left unchanged.
            m_bCellValueChangedMsg = False
            For i = 0 To roomTypes.Count - 1
                TypeGrid.Rows.Insert(i)
                TypeGrid.Rows(i).Cells(0).Value = roomTypes(i).Id.ToString
                TypeGrid.Rows(i).Cells(1).Value = roomTypes(i).Name
                TypeGrid.Rows(i).Cells(2).Value = RevitDBOClass.GetPropertyValue(roomTypes(i), "描述", doc)

                If classId = Decorate.nqmClassid OrElse classId = Decorate.qqClassid Then
                    TypeGrid.Rows(i).Cells(3).Value = RevitDBOClass.GetPropertyValue(roomTypes(i), "依附墙体材质", doc)
                    TypeGrid.Rows(i).Cells(4).Value = RevitDBOClass.GetPropertyValue(roomTypes(i), "保温基层", doc)
                End If


                ' Records each type id against its name in m_TypeIdColl, which is cleared above so
                ' it matches the grid rows.
                m_TypeIdColl.Add(roomTypes(i).Id, roomTypes(i).Name)
            Next

            ' Rows are sorted by name before choosing a selection. Without tName, the
            ' alphabetically first type becomes m_SelectTypeId. With tName, the row of that name
            ' is selected. If no row matches, m_SelectTypeId keeps its previous value.
            TypeGrid.Sort(TypeGrid.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

            If TypeGrid.Rows.Count = 0 Then
                m_SelectTypeId = Nothing
            ElseIf tName = "" Then
                m_SelectTypeId = New ElementId(CInt(TypeGrid.Rows(0).Cells(0).Value))
            Else
                For i = 0 To TypeGrid.Rows.Count - 1
                    If tName = CStr(TypeGrid.Rows(i).Cells(1).Value) Then
                        TypeGrid.Rows(i).Selected = True
                        m_SelectTypeId = New ElementId(CInt(TypeGrid.Rows(i).Cells(0).Value))
                    End If
                Next
            End If

            m_bCellValueChangedMsg = True
        End If
    End Sub


    ''' <summary>
    ''' Lists the selected type's editable properties. The type's "构件类型" value picks the property
    ''' list from RevitDBOClass.m_GJPropertyColl, and the grid stays empty if there is no id or no
    ''' list for that type.
    ''' </summary>
    Public Sub ReadOtherProperty()
        Me.PropertyGrid.Rows.Clear()
        If m_SelectTypeId Is Nothing Then Return

        ' The flag is False while rows are inserted and True again at the end, but only when an id
        ' exists; the early return above leaves it unchanged.
        m_bCellValueChangedMsg_ = False
        Dim selectType As Element = doc.GetElement(m_SelectTypeId)
        Dim gjType As String = RevitDBOClass.GetProperValue(selectType, doc, "构件类型")
        Dim num As Integer = 0

        If Not RevitDBOClass.m_GJPropertyColl Is Nothing AndAlso RevitDBOClass.m_GJPropertyColl.ContainsKey(gjType) Then
            Dim valueColl As Collection = RevitDBOClass.m_GJPropertyColl(gjType)
            If valueColl IsNot Nothing Then
                For Each pro As RevitLibIxreVik.PropertyData In valueColl
                    ' Some properties are never listed. The two wall-surface types also skip the
                    ' material and insulation entries already shown in TypeGrid columns 3 and 4,
                    ' and "踢脚线" skips the thickness entries.
                    If (pro.propertyName = "构件类型" OrElse pro.propertyName = "所属房间" _
                     OrElse pro.propertyName = "描述" OrElse pro.propertyName = "卷起高度") _
                     OrElse pro.propertyName = "显示类型" Then
                        Continue For
                    Else
                        If (gjType = "内墙面" OrElse gjType = "墙裙") AndAlso (pro.propertyName = "依附墙体材质" _
                            OrElse pro.propertyName = "保温基层" OrElse pro.propertyName = "保温厚度mm" _
                            OrElse pro.propertyName = "厚度") Then
                            Continue For
                        End If

                        If gjType = "踢脚线" AndAlso (pro.propertyName = "保温厚度mm" OrElse pro.propertyName = "厚度") Then
                            Continue For
                        End If

                        Dim value As String = RevitDBOClass.GetProperValue(selectType, doc, pro.propertyName)
                        ' A missing value is shown as an empty cell rather than left as Nothing.
                        If value Is Nothing Then
                            value = ""
                        End If

                        Me.PropertyGrid.Rows.Insert(num)
                        Me.PropertyGrid.Rows(num).Cells(0).Value = pro.propertyName
                        ' "厚度" is listed under the label "保温厚度mm", so the first cell may differ
                        ' from pro.propertyName.
                        If pro.propertyName = "厚度" Then
                            PropertyGrid.Rows(num).Cells(0).Value = "保温厚度mm"
                        End If
                        Me.PropertyGrid.Rows(num).Cells(1).Value = value
                        num += 1
                    End If
                Next
            End If
        End If

        m_bCellValueChangedMsg_ = True
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' Placement needs a specific room selected, not the "全部" root.
        If TreeViewRoom.SelectedNode Is Nothing OrElse TreeViewRoom.SelectedNode.Text = "全部" Then
            MsgBox("请先选中房间再进行布置！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If

        ' Checks every room under the root. The first room with no type attached triggers a single
        ' prompt: Yes stops checking and continues, No cancels. With three empty rooms, the user
        ' is still asked only once.
        For Each node As TreeNode In TreeViewRoom.Nodes(0).Nodes
            Dim roomData As RoomSettingData = Decorate.m_roomDataCol(node.Text)
            If roomData.TpId Is Nothing AndAlso _
               roomData.TjxId Is Nothing AndAlso _
               roomData.QqIds.Count = 0 AndAlso _
               roomData.NqmIds.Count = 0 AndAlso _
               roomData.LdmId Is Nothing Then
                If MsgBox("存在房间中没有挂接天棚等构件类型，这些房间将不布置任何装饰，是否继续布置？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    Exit For
                Else
                    Return
                End If
            End If
        Next

        ' Placement itself runs in the external event handler under the name "CreateByFloor".
        m_Handler.funName = "CreateByFloor"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnPick_Click(sender As Object, e As EventArgs) Handles BtnPick.Click
        ' Uses the same room selection and empty-room checks as BtnOK_Click; only the routine name
        ' raised differs.
        If TreeViewRoom.SelectedNode Is Nothing OrElse TreeViewRoom.SelectedNode.Text = "全部" Then
            MsgBox("请先选中房间再进行布置！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If

        For Each node As TreeNode In TreeViewRoom.Nodes(0).Nodes
            Dim roomData As RoomSettingData = Decorate.m_roomDataCol(node.Text)
            If roomData.TpId Is Nothing AndAlso _
               roomData.TjxId Is Nothing AndAlso _
               roomData.QqIds.Count = 0 AndAlso _
               roomData.NqmIds.Count = 0 AndAlso _
               roomData.LdmId Is Nothing Then
                If MsgBox("存在房间中没有挂接天棚等构件类型，这些房间将不布置任何装饰，是否继续布置？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    Exit For
                Else
                    Return
                End If
            End If
        Next

        ' Raises the pick-based placement routine instead of the by-floor routine.
        m_Handler.funName = "CreatePick"
        m_ExEvent.Raise()
    End Sub

    Private Sub zsTypeDelete_Click(sender As Object, e As EventArgs) Handles zsTypeDelete.Click
        Dim curNode As TreeNode = TreeViewRoomZS.SelectedNode

        If curNode Is Nothing Then Return
        ' Only an attached type node (level 2) can be removed; room and category nodes are
        ' ignored.
        If curNode.Level <> 2 Then Return

        m_Handler.funName = "zsTypeDelete"
        m_ExEvent.Raise()
    End Sub
End Class
