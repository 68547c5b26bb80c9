' Lets the user assign decoration types to room names for one decoration category, held in
' m_zsType, and then builds those decorations in the Revit model for chosen levels. Init loads the
' saved room settings and the room names, fills the level combo box and the type grid, and
' freshTreeList rebuilds the room tree with each room's assigned types under it. Checking grid
' rows writes the checked type ids into the RoomSettingData of every selected room. Selecting a
' single room does the reverse and checks that room's types in the grid. The flags m_bShow and
' m_bCellValueChangedMsg keep these handlers from firing on each other's changes made in code.
' Button1 saves the settings, asks for levels and runs CreateZs, which calls NewRoomsDecoration
' once per level.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList.Nodes
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridView

Imports GarsaFen.Decorate
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitVersionClass
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.GeometryMath
Public Class AutoDecorateForm
    ''' <summary>
    ''' Document used for every lookup and transaction on the form; Init sets it, so Init must run
    ''' before any other member.
    ''' </summary>
    Public doc As Document = Nothing
    ''' <summary>
    ''' Levels returned by GetFloorLevels; reloaded in Init and again in Button1_Click before they
    ''' are used.
    ''' </summary>
    Public m_levels As IList(Of Level)
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' Levels checked in SelectLevelForm; CreateZs builds decorations only for these.
    ''' </summary>
    Public m_sellevels As New List(Of Level)
    ''' <summary>
    ''' Distinct room names shown as top-level tree nodes when "全部" is selected; grows as new names
    ''' are met in Init and freshTreeList.
    ''' </summary>
    Public m_roomTypes As New List(Of String)
    ''' <summary>
    ''' Decoration category; every handler compares it with "天棚", "楼地面", "踢脚线", "内墙面" or "墙裙" to
    ''' pick which RoomSettingData field to use and what to create. The caller must set it before
    ''' Init, because Init reads it.
    ''' </summary>
    Public m_zsType As String = ""
    ''' <summary>
    ''' While False, TypeGrid_CellValueChanged returns at once. Handlers clear it before changing
    ''' checkboxes in code and set it again afterwards. It starts False and Init leaves it False, so
    ''' grid edits are only applied after TreeList1_SelectionChanged has run once.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False
    Public m_checkNames As New List(Of String)
    ''' <summary>
    ''' True while the tree is rebuilt or reselected in code; it suppresses
    ''' TreeList1_SelectionChanged and the custom focus colouring. It starts True, so the tree
    ''' rebuild caused by Init setting the combo index does not reset the grid.
    ''' </summary>
    Public m_bShow As Boolean = True
    ''' <summary>
    ''' Receives the CheckResult entries that NewRoomsDecoration records for failed floors and for
    ''' separator-line boundaries.
    ''' </summary>
    Public resultList As New List(Of CheckResult)
    ''' <summary>
    ''' Candidate types listed in TypeGrid. The caller must fill it before Init, because Init builds
    ''' one grid row per item.
    ''' </summary>
    Public types As New List(Of Element)
    ''' <summary>
    ''' Fills the form from the document: room settings and room names first, then the levels, then
    ''' the type grid. Setting LevelComboBox.SelectedIndex fires SelectedIndexChanged and so builds
    ''' the tree before the grid rows exist.
    ''' </summary>
    Public Sub Init(ByVal m_doc As Document, ByVal uiapp As UIApplication)
        doc = m_doc
        m_uiapp = uiapp

        m_levels = GetFloorLevels(doc)

        ' ReadRoomSet is called inside its own transaction, which is committed once the names have
        ' been copied out.
        Dim tr As New Transaction(doc, "Other")
        tr.Start()
        m_roomDataCol = SettingClass.ReadRoomSet(doc)
        If m_roomDataCol.Count > 0 Then
            Dim icount As Integer = m_roomDataCol.Count
            ' VB Collection indexing is 1-based, so the loop runs from 1 to Count.
            For i = 1 To icount
                Dim rData As RoomSettingData = CType(m_roomDataCol.Item(i), RoomSettingData)
                If Not m_roomTypes.Contains(rData.Name) Then
                    m_roomTypes.Add(rData.Name)
                End If
            Next
        End If
        tr.Commit()

        ' Adds the name of every room in the document. A name with no saved setting gets an empty
        ' RoomSettingData keyed by that name, so later lookups by name always succeed.
        Dim rooms As List(Of Room) = GetRooms(doc)
        For Each room As Room In rooms
            Dim sName As String = GetElemParameter(room, "名称").AsString
            If Not m_roomTypes.Contains(sName) Then
                m_roomTypes.Add(sName)
            End If

            If Not m_roomDataCol.Contains(sName) Then
                Dim data As New RoomSettingData
                data.Name = sName
                m_roomDataCol.Add(data, sName)
            End If
        Next
        ' Item 0 "全部" stands for all levels; every other item is a level name, in the order
        ' GetFloorLevels returns them.
        m_levels = GetFloorLevels(doc)
        Me.LevelComboBox.Items.Add("全部")
        For Each lv As Level In m_levels
            Me.LevelComboBox.Items.Add(lv.Name)
        Next

        ' For a plan view, the level of the active view is preselected. If no item matches its
        ' name, nothing is selected and freshTreeList exits on its Nothing check. For any other
        ' view type, "全部" is selected.
        If (doc.ActiveView).GetType().ToString().Contains("Plan") Then
            Dim curLevel As Level = doc.ActiveView.GenLevel
            For i = 0 To LevelComboBox.Items.Count - 1
                If LevelComboBox.Items(i).ToString = curLevel.Name Then
                    LevelComboBox.SelectedIndex = i
                    Exit For
                End If
            Next
        Else
            LevelComboBox.SelectedIndex = 0
        End If


        '类型列表
        TypeGrid.Columns(2).Visible = False
        For i = 0 To types.Count - 1
            TypeGrid.Rows.Insert(i)
            TypeGrid.Rows(i).Cells(0).Value = False
            TypeGrid.Rows(i).Cells(3).Value = types.Item(i).Id.IntegerValue.ToString
            TypeGrid.Rows(i).Cells(1).Value = types.Item(i).Name

            If m_zsType = "内墙面" OrElse m_zsType = "墙裙" Then
                Dim sName As String = GetPropertyValue(types.Item(i), "依附墙体材质", doc)

                TypeGrid.Rows(i).Cells(2).Value = sName
            End If
        Next

        ' From here on, tree selection changes drive the grid checkboxes.
        m_bShow = False
    End Sub

    ''' <summary>
    ''' Each change of level rebuilds the room tree.
    ''' </summary>
    Private Sub LevelComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LevelComboBox.SelectedIndexChanged
        freshTreeList()
    End Sub
    ''' <summary>
    ''' Rebuilds TreeList1 from a flat list of DecorateDataClass rows. A room row has an empty
    ''' parentId and the room name as its Id. A type row has the room name as its parentId and type
    ''' name plus room name as its Id, so the same type under two rooms gets distinct keys; for
    ''' example, type "A" under room "B1" gets the Id "AB1".
    ''' </summary>
    Sub freshTreeList()
        If LevelComboBox.SelectedItem Is Nothing Then Exit Sub
        Me.TreeList1.ClearNodes()
        Dim lastDataList As List(Of DecorateDataClass) = New List(Of DecorateDataClass)
        ' "全部" lists every known room name. Any other item lists only the rooms placed on the
        ' level with that name.
        If LevelComboBox.Text = "全部" Then
            For Each roomName As String In m_roomTypes
                Dim nodeData As DecorateDataClass = New DecorateDataClass
                nodeData.parentId = ""
                nodeData.Id = roomName
                nodeData.ZsName = roomName
                nodeData.ZsId = ""
                lastDataList.Add(nodeData)

                If m_roomDataCol.Contains(roomName) Then
                    Dim rSettingData As RoomSettingData = CType(m_roomDataCol.Item(roomName), RoomSettingData)


                    Dim idList As List(Of ElementId) = New List(Of ElementId)

                    ' The single-id categories contribute at most one child, while "内墙面" and "墙裙"
                    ' contribute every stored id.
                    Select Case m_zsType
                        Case "天棚"
                            If Not rSettingData.TpId Is Nothing Then
                                idList.Add(rSettingData.TpId)
                            End If
                        Case "楼地面"
                            If Not rSettingData.LdmId Is Nothing Then
                                idList.Add(rSettingData.LdmId)
                            End If
                        Case "踢脚线"
                            If Not rSettingData.TjxId Is Nothing Then
                                idList.Add(rSettingData.TjxId)
                            End If
                        Case "内墙面"
                            If rSettingData.NqmIds.Count > 0 Then
                                For Each id As ElementId In rSettingData.NqmIds
                                    idList.Add(id)
                                Next

                            End If
                        Case "墙裙"
                            If rSettingData.QqIds.Count > 0 Then
                                For Each id As ElementId In rSettingData.QqIds
                                    idList.Add(id)
                                Next
                            End If
                    End Select

                    For Each id As ElementId In idList
                        Dim elem As Element = doc.GetElement(id)
                        ' Ids whose element has been deleted or is no longer valid are silently
                        ' left out of the tree.
                        If Not elem Is Nothing AndAlso elem.IsValidObject Then
                            Dim newNodeData As DecorateDataClass = New DecorateDataClass
                            newNodeData.parentId = roomName
                            newNodeData.Id = elem.Name + roomName
                            newNodeData.ZsName = elem.Name
                            newNodeData.ZsId = elem.Id.IntegerValue.ToString
                            lastDataList.Add(newNodeData)
                        End If
                    Next
                Else
                    ' An unknown name is given an empty setting so that later grid edits have an
                    ' object to write into.
                    Dim data As New RoomSettingData
                    data.Name = roomName
                    m_roomDataCol.Add(data, roomName)
                End If

            Next
        Else
            ' The first level whose name equals the combo text is used; if none matches, the tree
            ' is left empty.
            Dim selLevel As Level = Nothing
            For Each lv As Level In m_levels
                If lv.Name = LevelComboBox.Text Then
                    selLevel = lv
                    Exit For
                End If
            Next
            If selLevel Is Nothing Then Exit Sub
            Dim rooms As List(Of Room) = GetRooms(doc, selLevel)

            ' Collapses the rooms to distinct names while keeping first-seen order, because
            ' settings and tree nodes are per name, not per room.
            Dim roomNames As New List(Of String)
            For Each room As Room In rooms

                Dim sName As String = GetElemParameter(room, "名称").AsString
                If roomNames.Count = 0 Then
                    roomNames.Add(sName)
                Else
                    If Not roomNames.Contains(sName) Then
                        roomNames.Add(sName)
                    Else
                        Continue For
                    End If
                    If roomNames.Count = 0 Then Exit Sub

                End If

            Next

            For Each roomName As String In roomNames
                Dim nodeData As DecorateDataClass = New DecorateDataClass
                nodeData.parentId = ""
                nodeData.Id = roomName
                nodeData.ZsName = roomName
                nodeData.ZsId = ""
                lastDataList.Add(nodeData)

                If m_roomDataCol.Contains(roomName) Then
                    Dim rSettingData As RoomSettingData = CType(m_roomDataCol.Item(roomName), RoomSettingData)

                    Dim idList As List(Of ElementId) = New List(Of ElementId)

                    Select Case m_zsType
                        Case "天棚"
                            If Not rSettingData.TpId Is Nothing Then
                                idList.Add(rSettingData.TpId)
                            End If
                        Case "楼地面"
                            If Not rSettingData.LdmId Is Nothing Then
                                idList.Add(rSettingData.LdmId)
                            End If
                        Case "踢脚线"
                            If Not rSettingData.TjxId Is Nothing Then
                                idList.Add(rSettingData.TjxId)
                            End If
                        Case "内墙面"
                            If rSettingData.NqmIds.Count > 0 Then
                                For Each id As ElementId In rSettingData.NqmIds
                                    idList.Add(id)
                                Next

                            End If
                        Case "墙裙"
                            If rSettingData.QqIds.Count > 0 Then
                                For Each id As ElementId In rSettingData.QqIds
                                    idList.Add(id)
                                Next

                            End If
                    End Select

                    For Each id As ElementId In idList
                        Dim elem As Element = doc.GetElement(id)
                        If Not elem Is Nothing AndAlso elem.IsValidObject Then
                            Dim newNodeData As DecorateDataClass = New DecorateDataClass
                            newNodeData.parentId = roomName
                            newNodeData.Id = elem.Name + roomName
                            newNodeData.ZsName = elem.Name
                            newNodeData.ZsId = elem.Id.IntegerValue.ToString
                            lastDataList.Add(newNodeData)
                        End If
                    Next
                Else
                    Dim data As New RoomSettingData
                    data.Name = roomName
                    m_roomDataCol.Add(data, roomName)

                    ' A name first seen here is also added to m_roomTypes, so it appears when "全部"
                    ' is chosen later.
                    If Not m_roomTypes.Contains(roomName) Then
                        m_roomTypes.Add(roomName)
                    End If
                End If

            Next
        End If

        ' Key and parent field names must be set before DataSource so the control builds the
        ' hierarchy. BeginUpdate/EndUpdate batch the redraw, and ExpandAll shows the assigned
        ' types under every room.
        TreeList1.BeginUpdate()
        TreeList1.ParentFieldName = "parentId"
        TreeList1.KeyFieldName = "Id"
        TreeList1.DataSource = lastDataList
        TreeList1.EndUpdate()
        TreeList1.RefreshDataSource()
        TreeList1.ExpandAll()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub TypeGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellContentClick

    End Sub

    ''' <summary>
    ''' Commits a checkbox edit straight away so CellValueChanged fires on the click rather than
    ''' when the cell loses focus.
    ''' </summary>
    Private Sub TypeGrid_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles TypeGrid.CurrentCellDirtyStateChanged
        If Me.TypeGrid.IsCurrentCellDirty Then
            Me.TypeGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Applies the checked grid rows to every selected room. It also keeps the selection rules and
    ''' rebuilds the tree so the new assignment shows.
    ''' </summary>
    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        If Not m_bCellValueChangedMsg Then Exit Sub
        ' RowIndex -1 is the header row.
        If e.RowIndex = -1 Then Exit Sub
        ' Cleared before the loops below change other rows' checkboxes, so those changes do not
        ' re-enter this handler.
        m_bCellValueChangedMsg = False

        ' For "内墙面"/"墙裙", checking a row unchecks the other rows with the same material text in
        ' column 2, so at most one type per material stays checked. For example, with materials
        ' M1, M1, M2, checking row 0 unchecks row 1 and leaves row 2. Any other category allows
        ' only one checked row.
        If e.ColumnIndex = 0 Then
            Dim bCheck As String = TypeGrid.Rows(e.RowIndex).Cells(0).Value.ToString
            If bCheck = "True" Then
                If m_zsType = "内墙面" OrElse m_zsType = "墙裙" Then
                    Dim sName As String = TypeGrid.Rows(e.RowIndex).Cells(2).Value.ToString

                    For i = 0 To TypeGrid.Rows.Count - 1
                        If i = e.RowIndex Then Continue For
                        Dim rName As String = TypeGrid.Rows(i).Cells(2).Value.ToString
                        If rName = sName Then
                            TypeGrid.Rows(i).Cells(0).Value = False
                        End If
                    Next
                Else
                    For i = 0 To TypeGrid.Rows.Count - 1
                        If i = e.RowIndex Then Continue For
                        TypeGrid.Rows(i).Cells(0).Value = False
                    Next
                End If

            End If
        End If

        ' Collects the ids of all checked rows, in grid order.
        Dim elems As List(Of ElementId) = New List(Of ElementId)
        For i = 0 To TypeGrid.Rows.Count - 1
            Dim bCheck As String = TypeGrid.Rows(i).Cells(0).Value.ToString
            If bCheck = "True" Then
                elems.Add(New ElementId(CInt(TypeGrid.Rows(i).Cells(3).Value.ToString)))
            End If
        Next

        ' A room counts as selected if its own node or any of its type nodes is selected.
        Dim rooms As List(Of String) = New List(Of String)
        For i = 0 To TreeList1.Nodes.Count - 1
            Dim bHasSelChild As Boolean = False
            For Each node As TreeListNode In TreeList1.Nodes(i).Nodes
                If node.Selected Then
                    bHasSelChild = True
                End If
            Next
            If TreeList1.Nodes(i).Selected OrElse bHasSelChild Then
                Dim sRName As String = CType(TreeList1.GetDataRecordByNode(TreeList1.Nodes(i)), DecorateDataClass).ZsName
                rooms.Add(sRName)
                If m_roomDataCol.Contains(sRName) Then
                    Dim rSettingData As RoomSettingData = CType(m_roomDataCol.Item(sRName), RoomSettingData)

                    ' Single-id categories store the first checked id, or Nothing when no row is
                    ' checked. Wall-surface categories replace the list with a new list holding
                    ' every checked id, or an empty list. Changes stay in memory until Button1
                    ' saves them.
                    Select Case m_zsType
                        Case "天棚"
                            If elems.Count > 0 Then
                                rSettingData.TpId = elems(0)
                            Else
                                rSettingData.TpId = Nothing
                            End If
                        Case "楼地面"
                            If elems.Count > 0 Then
                                rSettingData.LdmId = elems(0)
                            Else
                                rSettingData.LdmId = Nothing
                            End If
                        Case "踢脚线"
                            If elems.Count > 0 Then
                                rSettingData.TjxId = elems(0)
                            Else
                                rSettingData.TjxId = Nothing
                            End If
                        Case "内墙面"
                            If elems.Count > 0 Then
                                Dim idList As List(Of ElementId) = New List(Of ElementId)
                                For Each elem As ElementId In elems
                                    idList.Add(elem)
                                Next

                                rSettingData.NqmIds = idList
                            Else
                                rSettingData.NqmIds = New List(Of ElementId)

                            End If
                        Case "墙裙"
                            If elems.Count > 0 Then
                                Dim idList As List(Of ElementId) = New List(Of ElementId)
                                For Each elem As ElementId In elems
                                    idList.Add(elem)
                                Next

                                rSettingData.QqIds = idList
                            Else
                                rSettingData.QqIds = New List(Of ElementId)

                            End If
                    End Select
                End If
            End If

        Next

        ' m_bShow stops the rebuild and the reselection below from triggering SelectionChanged,
        ' which would otherwise uncheck the grid.
        m_bShow = True
        freshTreeList()

        ' Reselects the same rooms by name because the rebuild creates new nodes.
        For i = 0 To TreeList1.Nodes.Count - 1
            Dim sRName As String = CType(TreeList1.GetDataRecordByNode(TreeList1.Nodes(i)), DecorateDataClass).ZsName
            If rooms.Contains(sRName) Then
                TreeList1.Nodes(i).Selected = True
            Else
                TreeList1.Nodes(i).Selected = False
            End If
        Next
        m_bShow = False
        m_bCellValueChangedMsg = True
    End Sub

    ''' <summary>
    ''' Syncs the grid with the tree selection. All rows are unchecked first, with grid handling
    ''' off. Only when exactly one room is selected are the rows whose id appears among that room's
    ''' type nodes checked again; with several rooms selected, the grid stays empty.
    ''' </summary>
    Private Sub TreeList1_SelectionChanged(sender As Object, e As EventArgs) Handles TreeList1.SelectionChanged
        If m_bShow Then Exit Sub

        Dim selNodes As List(Of TreeListNode) = New List(Of TreeListNode)
        For i = 0 To TreeList1.Nodes.Count - 1
            Dim bHasSelChild As Boolean = False
            For Each node As TreeListNode In TreeList1.Nodes(i).Nodes
                If node.Selected Then
                    bHasSelChild = True
                End If
            Next
            If TreeList1.Nodes(i).Selected OrElse bHasSelChild Then
                Dim sRName As String = CType(TreeList1.GetDataRecordByNode(TreeList1.Nodes(i)), DecorateDataClass).ZsName

                selNodes.Add(TreeList1.Nodes(i))
            End If
        Next

        m_bCellValueChangedMsg = False
        For i = 0 To TypeGrid.Rows.Count - 1
            TypeGrid.Rows(i).Cells(0).Value = False
        Next

        If selNodes.Count = 1 Then
            Dim lDatas As List(Of String) = New List(Of String)
            ' Child nodes carry the type id text in ZsId, which matches the text in grid column 3.
            For Each node As TreeListNode In selNodes(0).Nodes
                Dim zsId As String = CType(TreeList1.GetDataRecordByNode(node), DecorateDataClass).ZsId
                lDatas.Add(zsId)
            Next

            For i = 0 To TypeGrid.Rows.Count - 1
                If lDatas.Contains(TypeGrid.Rows(i).Cells(3).Value.ToString) Then
                    TypeGrid.Rows(i).Cells(0).Value = True
                End If
            Next

        End If

        m_bCellValueChangedMsg = True

    End Sub

    ''' <summary>
    ''' Paints the focused node DodgerBlue, except while the tree is being rebuilt in code.
    ''' </summary>
    Private Sub TreeList1_CustomDrawNodeCell(sender As Object, e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles TreeList1.CustomDrawNodeCell, TreeList1.CustomDrawNodeCell
        If m_bShow Then Exit Sub

        If e.Node.Focused Then
            e.Appearance.BackColor = System.Drawing.Color.DodgerBlue
        End If
    End Sub

    ''' <summary>
    ''' Saves the room settings first, in their own transaction, so they are kept even if the user
    ''' then cancels. An empty settings collection ends here and the form stays open. OK builds the
    ''' decorations and closes the form. Cancel clears the chosen levels and leaves the form open.
    ''' Any other dialog result closes the form without building.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim t As New Transaction(doc, "Other")
        t.Start()
        SettingClass.SaveRoomSet(doc, m_roomDataCol)
        t.Commit()

        If m_roomDataCol.Count = 0 Then Exit Sub

        m_levels = GetFloorLevels(doc)
        Dim sform As New SelectLevelForm()
        sform.Init(m_levels, doc)
        Dim r As DialogResult = sform.ShowDialog()
        If r = DialogResult.OK Then
            m_sellevels = sform.m_CheckLevels

            CreateZs()
        ElseIf r = DialogResult.Cancel Then
            m_sellevels.Clear()
            Exit Sub
        End If

        Me.Close()
    End Sub

    Private Sub TreeList1_AfterFocusNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterFocusNode

    End Sub
    ''' <summary>
    ''' Builds the decorations level by level, then runs one more transaction for wall placement
    ''' checks and floor openings. At the end it offers a 3D view of what was created.
    ''' </summary>
    Sub CreateZs()
        Dim Elements As New List(Of Element)
        Dim M_Form_Progress As New FormProgress
        ' Resizes and lays out the progress form's controls before the progress starts.
        M_Form_Progress.Size = New Size(351, 217)
        M_Form_Progress.prgTipCPt.Location = New System.Drawing.Point(5, 109)
        M_Form_Progress.prgTip.Visible = True
        M_Form_Progress.labelTipCPT.Location = New System.Drawing.Point(10, 75)
        M_Form_Progress.Label2.Location = New System.Drawing.Point(102, 148)
        M_Form_Progress.LabelTime.Location = New System.Drawing.Point(178, 149)
        M_Form_Progress.labelTip.Visible = True

        M_Form_Progress.StartProgress("开始布置，请稍等...")
        Dim k As Integer = 0
        Dim customPosScaleDatas As List(Of CustomCurveData) = New List(Of CustomCurveData)
        Dim transNew1 As New Transaction(doc, "New Decorate")

        For Each lv As Level In m_sellevels
            ' Percent is (k+1)/count*100; for example, with three levels it shows 33.3, 66.7 and
            ' then 100. k advances after the call, so m_sellevels(k) is the current level.
            M_Form_Progress.SetProgress("正在布置楼层：" & m_sellevels(k).Name, (k + 1) / m_sellevels.Count * 100)

            k = 1 + k
            Dim viewP As ViewPlan = Nothing
            ' When several floor plan views share the level, the last match wins. With none, viewP
            ' stays Nothing and NewRoomsDecoration returns an empty list for that level.
            Dim viewFps As List(Of ViewPlan) = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(doc)
            For Each vp As ViewPlan In viewFps
                If vp.GenLevel.Id = lv.Id Then
                    viewP = vp
                End If
            Next

            Dim rooms As List(Of Room) = GeometryClass.GetRooms(doc, lv)
            Dim newRooms As List(Of Room) = New List(Of Room)
            For Each room As Room In rooms
                newRooms.Add(room)
            Next
            Try
                ' The RoomUpdater flag is raised only while rooms are decorated, and Finally
                ' resets it even when NewRoomsDecoration throws.
                RoomUpdater.m_bNewDreateForRoom = True
                Elements.AddRange(NewRoomsDecoration(viewP, newRooms, m_roomDataCol, resultList, M_Form_Progress, customPosScaleDatas, True))
            Finally
                RoomUpdater.m_bNewDreateForRoom = False
            End Try
        Next

        ' Curve data gathered across all levels goes to InspectDWallLocation. Then each queued
        ' floor gets one opening per stored curve array, and the queue is cleared. Any exception
        ' is caught and the transaction is still committed, so work done before the failure is
        ' kept.
        Try

            transNew1.Start()
            InspectDWallLocation(customPosScaleDatas)

            If Not m_OpeningFloorDatas Is Nothing AndAlso m_OpeningFloorDatas.Count > 0 Then
                For Each opFloor As OpeningFloorData In m_OpeningFloorDatas
                    For Each arr As CurveArray In opFloor.OCurveArrArr
                        doc.Create.NewOpening(opFloor.Floor, arr, True)
                    Next


                Next

                m_OpeningFloorDatas.Clear()
            End If
        Catch ex As Exception

        Finally
            transNew1.Commit()
        End Try


        ' Elements deleted during the later steps are dropped before the count check and the 3D
        ' view.
        Dim newEles As List(Of Element) = New List(Of Element)
        For Each ele As Element In Elements
            If ele.IsValidObject Then
                newEles.Add(ele)
            End If
        Next
        If M_Form_Progress IsNot Nothing Then
            M_Form_Progress.EndProgress()
        End If
        ' When nothing was created, the progress ends without asking to show the result.
        If newEles.Count = 0 Then
            Exit Sub
        End If
        Dim r As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
        If r = TaskDialogResult.Yes Then
            Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newEles, 1)
        End If
    End Sub
    ''' <summary>
    ''' Creates the decorations of category m_zsType for the given rooms and returns those that are
    ''' still valid. It first turns off the end joins of every wall on the rooms' boundaries and
    ''' commits that. One transaction then clears each room's old decorations and creates the new
    ''' ones. The same transaction is then restarted to turn the joins back on and to write each
    ''' room's decoration ids. crs gets failure records and curveDatas gets one entry per decoration
    ''' wall created.
    ''' </summary>
    Private Function NewRoomsDecoration(ByVal view As Autodesk.Revit.DB.View, ByVal rooms As List(Of Room), ByVal roomDataColl As Collection,
                                               ByRef crs As List(Of CheckResult), ByVal Pro As FormProgress, ByRef curveDatas As List(Of CustomCurveData),
                                               Optional ByVal bLevel As Boolean = False) As List(Of Element)

        Dim Elements As New List(Of Element)
        Dim ptoff As Double = 0.6
        ' Without a plan view, nothing is created and no transaction is opened.
        If view Is Nothing Then Return Elements


        Dim posindex As Integer = 1
        Dim roomDecorateDatas As Collection = New Collection
        Dim walls As List(Of Integer) = New List(Of Integer)

        Dim walltransaction As Transaction = New Transaction(doc, "New Decorate")


        walltransaction.Start()
        For Each room As Room In rooms

            ' Boundary options follow the document's room boundary location setting and also store
            ' free boundary faces; the same options are built again in the second pass.
            Dim areaVol As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(doc)
            Dim spaceBAndV As New SpatialElementBoundaryOptions
            spaceBAndV.StoreFreeBoundaryFaces = True
            spaceBAndV.SpatialElementBoundaryLocation = areaVol.GetSpatialElementBoundaryLocation(SpatialElementType.Room)

            Dim boundary As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(spaceBAndV)
            If boundary IsNot Nothing Then
                ' Only the first loop, boundary(0), is scanned for walls. Wall ids are kept as
                ' integers and deduplicated, so each wall's joins are changed once.
                For Each bsegment As BoundarySegment In boundary(0)
                    Dim boundaryElem As Element = GetBoundarySegmentElem(doc, bsegment)
                    If Not boundaryElem Is Nothing AndAlso TypeOf boundaryElem Is Wall Then
                        If Not walls.Contains(boundaryElem.Id.IntegerValue) Then
                            walls.Add(boundaryElem.Id.IntegerValue)
                        End If

                    End If
                Next

            End If
        Next

        For Each wallId As Integer In walls
            ' End 0 and end 1 are the wall's two ends.
            WallUtils.DisallowWallJoinAtEnd(CType(doc.GetElement(New ElementId(wallId)), Wall), 0)
            WallUtils.DisallowWallJoinAtEnd(CType(doc.GetElement(New ElementId(wallId)), Wall), 1)
        Next
        walltransaction.Commit()

        Dim nFloorOrTiJa As Integer = 1
        Dim roomNoDatas As Collection = New Collection
        Dim newWall As Wall = Nothing
        Dim ld As FloorType = Nothing

        Dim transNew As New Transaction(doc, "New Decorate")



        transNew.Start()

        Dim totallcout As Integer = 0


        For Each room As Room In rooms

            ' Per-room progress; for example, the second of four rooms shows 50.
            Pro.SetProgressCPT("正在布置房间名称:" & room.Name & " 房间ID:" & room.Id.ToString, (totallcout + 1) / rooms.Count * 100)
            totallcout = 1 + totallcout
            Dim newItemIds As List(Of ElementId) = New List(Of ElementId)
            ' The room's id list starts with whatever ClearRoomDecorateData1 returns for this room
            ' and category; the ids of new elements are added to it.
            newItemIds = DecorateData.ClearRoomDecorateData1(doc, room, m_zsType)

            Dim curRoomDectorateData As RoomSettingData = Nothing

            Dim rName As String = GetElemParameter(room, "名称").AsString
            ' The room's "标高" parameter gives its level; rooms without it, or whose name has no
            ' setting, are skipped.
            Dim levelID As Parameter = room.LookupParameter("标高")
            If levelID Is Nothing Then
                Continue For
            End If
            Dim rlv As Level = Nothing
            rlv = GetFloorLevel(doc, doc.GetElement(levelID.AsElementId))

            If roomDataColl.Contains(rName) Then
                curRoomDectorateData = CType(roomDataColl.Item(rName), RoomSettingData)
            Else
                Continue For
            End If

            Dim areaVol As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(doc)
            Dim spaceBAndV As New SpatialElementBoundaryOptions
            spaceBAndV.StoreFreeBoundaryFaces = True
            spaceBAndV.SpatialElementBoundaryLocation = areaVol.GetSpatialElementBoundaryLocation(SpatialElementType.Room)

            Dim boundary As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(spaceBAndV)

            If boundary Is Nothing OrElse boundary.Count = 0 Then Continue For

            Dim bsegmentsEx As List(Of BoundarySegmentEx) = Nothing
            ' MergeBoundarySegments returns Nothing when the room's walls do not close; the user
            ' is told and the room is skipped.
            bsegmentsEx = MergeBoundarySegments(boundary)

            If bsegmentsEx Is Nothing Then
                MsgBox("房间: " & room.Name & " 墙体未闭合！", MsgBoxStyle.OkOnly, "提示")
                Continue For
            End If


            Dim weidutcu As Curve
            Dim lineclist As List(Of Curve) = New List(Of Curve)
            For Each bs As BoundarySegmentEx In bsegmentsEx
                lineclist.Add(bs.Curve)
            Next


            ' The ceiling and floor categories both call NewDecorateFloor with the merged boundary
            ' curves, the room level and the stored type id. They run only if that type still
            ' exists. A CheckResult is kept only when its FailReason is not empty.
            If m_zsType = "天棚" Then
                If Not curRoomDectorateData.TpId Is Nothing Then
                    Dim ftype As Element = doc.GetElement(curRoomDectorateData.TpId)
                    If Not ftype Is Nothing Then
                        Dim crn As CheckResult = New CheckResult
                        Dim flr As Element = NewDecorateFloor(lineclist, rlv, curRoomDectorateData.TpId, room, crn)

                        If Not flr Is Nothing Then
                            nFloorOrTiJa = 2
                            Elements.Add(flr)

                            newItemIds.Add(flr.Id)
                        End If

                        If crn.FailReason <> "" Then
                            crs.Add(crn)

                        End If
                    End If
                End If
            End If


            If m_zsType = "楼地面" Then
                If Not curRoomDectorateData.LdmId Is Nothing Then
                    Dim ftype As Element = doc.GetElement(curRoomDectorateData.LdmId)
                    If Not ftype Is Nothing Then
                        Dim crn As CheckResult = New CheckResult
                        Dim flr As Element = NewDecorateFloor(lineclist, rlv, curRoomDectorateData.LdmId, room, crn)

                        If Not flr Is Nothing Then
                            nFloorOrTiJa = 2
                            Elements.Add(flr)

                            newItemIds.Add(flr.Id)
                        End If

                        If crn.FailReason <> "" Then
                            crs.Add(crn)

                        End If
                    End If
                End If
            End If

            Dim bindex As Integer = 0
            ' Wall-type categories handle each merged segment with its neighbours taken
            ' cyclically. With 4 segments, index 0 pairs with 3 and 1, and index 3 pairs with 2
            ' and 0.
            If m_zsType = "踢脚线" OrElse m_zsType = "内墙面" OrElse m_zsType = "墙裙" Then
                For Each bsEx As BoundarySegmentEx In bsegmentsEx
                    Dim bInspectEx As Boolean = False
                    Dim inspectcurve As Curve = Nothing

                    Dim preBs As BoundarySegmentEx = Nothing
                    Dim nextBs As BoundarySegmentEx = Nothing
                    If bindex = 0 Then
                        preBs = bsegmentsEx(bsegmentsEx.Count - 1)
                        nextBs = bsegmentsEx(bindex + 1)
                    ElseIf bindex = bsegmentsEx.Count - 1 Then
                        preBs = bsegmentsEx(bindex - 1)
                        nextBs = bsegmentsEx(0)
                    Else
                        preBs = bsegmentsEx(bindex - 1)
                        nextBs = bsegmentsEx(bindex + 1)
                    End If

                    ' A separator line (ModelCurve) on the boundary is always logged as a notice,
                    ' whatever the category; the segment still goes on to the checks below.
                    If TypeOf bsEx.Element Is ModelCurve Then

                        Dim ck As CheckResult = New CheckResult

                        ck.FunctionName = "布置内墙面"
                        ck.FailReason = "边界为分隔线"
                        ck.ProcessingMode = "房间中存在房间分隔线不布置装饰面，可忽略。"

                        ck.ElemID = bsEx.Element.Id.ToString
                        crs.Add(ck)

                    End If

                    ' If a neighbour is a separator line parallel or opposite to this segment
                    ' (angle 0 or π within double_equals), the segment is flagged and that
                    ' neighbour's curve is kept. The next neighbour is checked last, so it wins
                    ' when both match; for example, directions (1,0,0) and (-1,0,0) give π and are
                    ' flagged.
                    If Not preBs.Element Is Nothing AndAlso TypeOf preBs.Element Is ModelCurve Then
                        Dim dir As XYZ = bsEx.Curve.GetEndPoint(1) - bsEx.Curve.GetEndPoint(0)
                        Dim dir1 As XYZ = preBs.Curve.GetEndPoint(1) - preBs.Curve.GetEndPoint(0)

                        If double_equals(dir.AngleTo(dir1), 0) OrElse double_equals(dir.AngleTo(dir1), Math.PI) Then
                            inspectcurve = preBs.Curve
                            bInspectEx = True
                        End If
                    End If

                    If Not nextBs.Element Is Nothing AndAlso TypeOf nextBs.Element Is ModelCurve Then
                        Dim dir As XYZ = bsEx.Curve.GetEndPoint(1) - bsEx.Curve.GetEndPoint(0)
                        Dim dir1 As XYZ = nextBs.Curve.GetEndPoint(1) - nextBs.Curve.GetEndPoint(0)

                        If double_equals(dir.AngleTo(dir1), 0) OrElse double_equals(dir.AngleTo(dir1), Math.PI) Then
                            inspectcurve = nextBs.Curve
                            bInspectEx = True
                        End If
                    End If

                    ' Segments with no element are skipped. bindex is advanced on this path too so
                    ' the neighbour lookup stays aligned with the loop.
                    If bsEx.Element Is Nothing Then
                        bindex = bindex + 1

                        Continue For
                    End If

                    If m_zsType = "踢脚线" Then
                        If Not curRoomDectorateData.TjxId Is Nothing Then
                            Dim ck As CheckResult = Nothing

                            Dim wj As Wall = NewDecorateWall(bsEx.Curve, curRoomDectorateData.TjxId, room, bsEx.Element, ck)

                            If Not wj Is Nothing Then
                                ' Records the segment curve, the new wall's id, the host element
                                ' and the separator flag and curve; CreateZs later passes these to
                                ' InspectDWallLocation.
                                Dim cucv As CustomCurveData = New CustomCurveData
                                cucv.Curve = bsEx.Curve
                                cucv.DecorateWallId = wj.Id
                                cucv.bInspectEx = bInspectEx
                                cucv.InspectCurve = inspectcurve
                                cucv.HostElemId = bsEx.Element.Id
                                curveDatas.Add(cucv)
                                Elements.Add(wj)
                                newItemIds.Add(wj.Id)
                            End If

                        End If
                    End If
                    If m_zsType = "内墙面" Then
                        If curRoomDectorateData.NqmIds.Count > 0 Then
                            Dim ftype As ElementId = Nothing
                            ' The last id in NqmIds whose element still exists is used for every
                            ' segment. For example, with [A, B, C] where C is deleted, B is used;
                            ' other checked types are not used here.
                            For Each eid As ElementId In curRoomDectorateData.NqmIds
                                Dim lrTypeF As Element = doc.GetElement(eid)
                                If lrTypeF Is Nothing Then
                                    Continue For
                                Else
                                    ftype = eid
                                End If
                            Next

                            If Not ftype Is Nothing Then
                                Dim ck As CheckResult = Nothing
                                Dim wn As Wall = NewDecorateWall(bsEx.Curve, ftype, room, bsEx.Element, ck)

                                If Not wn Is Nothing Then
                                    Dim cucv As CustomCurveData = New CustomCurveData
                                    cucv.Curve = bsEx.Curve
                                    cucv.DecorateWallId = wn.Id
                                    cucv.bInspectEx = bInspectEx
                                    cucv.InspectCurve = inspectcurve
                                    cucv.HostElemId = bsEx.Element.Id
                                    curveDatas.Add(cucv)

                                    Elements.Add(wn)
                                    newItemIds.Add(wn.Id)
                                End If

                            End If


                        End If

                    End If
                    If m_zsType = "墙裙" Then
                        If curRoomDectorateData.QqIds.Count > 0 Then
                            Dim ftype As ElementId = Nothing
                            Dim ftype1 As ElementId = Nothing

                            ' Same choice as above: the last existing id in QqIds. ftype1 is never
                            ' assigned.
                            For Each eid As ElementId In curRoomDectorateData.QqIds
                                Dim lrTypeF As Element = doc.GetElement(eid)
                                If lrTypeF Is Nothing Then
                                    Continue For
                                Else
                                    ftype = eid
                                End If
                            Next


                            If Not ftype Is Nothing Then
                                Dim ck As CheckResult = Nothing

                                Dim wq As Wall = NewDecorateWall(bsEx.Curve, ftype, room, bsEx.Element, ck)

                                If Not wq Is Nothing Then
                                    Dim cucv As CustomCurveData = New CustomCurveData
                                    cucv.Curve = bsEx.Curve
                                    cucv.DecorateWallId = wq.Id
                                    cucv.bInspectEx = bInspectEx
                                    cucv.HostElemId = bsEx.Element.Id
                                    cucv.InspectCurve = inspectcurve
                                    curveDatas.Add(cucv)

                                    Elements.Add(wq)
                                    newItemIds.Add(wq.Id)
                                End If

                            End If

                        End If

                    End If
                    bindex = bindex + 1
                Next


            End If


            ' Keyed by the room id text; rooms skipped by an earlier Continue For get no entry.
            roomDecorateDatas.Add(newItemIds, room.Id.ToString, Nothing, Nothing)

        Next

        ' Commits the creations, then reuses the same transaction object for the join restore and
        ' the property writes.
        transNew.Commit()

        transNew.Start()


        For Each wallId As Integer In walls
            WallUtils.AllowWallJoinAtEnd(CType(doc.GetElement(New ElementId(wallId)), Wall), 0)
            WallUtils.AllowWallJoinAtEnd(CType(doc.GetElement(New ElementId(wallId)), Wall), 1)
        Next
        ' Joins the room's ids with ";", for example ids 101 and 205 give "101;205". A room with
        ' no entry gets an empty string.
        For Each room As Room In rooms
            Dim newitemids As List(Of ElementId) = Nothing

            If roomDecorateDatas.Contains(room.Id.ToString) Then

                newitemids = CType(roomDecorateDatas.Item(room.Id.ToString), List(Of ElementId))

            End If
            Dim sz As String = ""
            If Not newitemids Is Nothing Then
                For k = 0 To newitemids.Count - 1
                    sz = sz & newitemids(k).ToString
                    If Not k = newitemids.Count - 1 Then
                        sz = sz & ";"
                    End If
                Next
            Else
                Dim i As Integer = 1

            End If


            ' Attaches the entity from GetEntity("房间") to the room and regenerates before "装饰ID集合"
            ' and "面积" are written. The area is written as the text of Room.Area, which is in
            ' Revit internal units.
            RevitLibIxreVik.RevitDBOClass.AddProperty(room, GetEntity("房间", doc, Nothing, ""))
            doc.Regenerate()
            SetPropertyValue(room, "装饰ID集合", sz, doc)
            SetPropertyValue(room, "面积", room.Area.ToString, doc)
        Next

        transNew.Commit()


        ' Keeps only the created elements that are still valid after the joins were restored.
        Dim newEles As List(Of Element) = New List(Of Element)
        For Each ele As Element In Elements
            If ele.IsValidObject Then
                newEles.Add(ele)
            End If
        Next


        Return newEles
    End Function
    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        TreeList1.ExpandAll()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        TreeList1.CollapseAll()
    End Sub

    ''' <summary>
    ''' Double-clicking a row toggles its checkbox and then does the same rule enforcement and room
    ''' update as TypeGrid_CellValueChanged. The flag is cleared first, so the toggle itself is not
    ''' handled twice.
    ''' </summary>
    Private Sub TypeGrid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        m_bCellValueChangedMsg = False

        Dim bCheck As String = TypeGrid.Rows(e.RowIndex).Cells(0).Value.ToString
        If bCheck = "True" Then
            TypeGrid.Rows(e.RowIndex).Cells(0).Value = False
        Else
            TypeGrid.Rows(e.RowIndex).Cells(0).Value = True
        End If

        If TypeGrid.Rows(e.RowIndex).Cells(0).Value.ToString = "True" Then
            If m_zsType = "内墙面" OrElse m_zsType = "墙裙" Then
                Dim sName As String = TypeGrid.Rows(e.RowIndex).Cells(2).Value.ToString

                For i = 0 To TypeGrid.Rows.Count - 1
                    If i = e.RowIndex Then Continue For
                    Dim rName As String = TypeGrid.Rows(i).Cells(2).Value.ToString
                    If rName = sName Then
                        TypeGrid.Rows(i).Cells(0).Value = False
                    End If
                Next
            Else
                For i = 0 To TypeGrid.Rows.Count - 1
                    If i = e.RowIndex Then Continue For
                    TypeGrid.Rows(i).Cells(0).Value = False
                Next
            End If

        End If


        ' Same collection of checked ids and write-back to the selected rooms as in
        ' TypeGrid_CellValueChanged.
        Dim elems As List(Of ElementId) = New List(Of ElementId)
        For i = 0 To TypeGrid.Rows.Count - 1
            Dim bCheck1 As String = TypeGrid.Rows(i).Cells(0).Value.ToString
            If bCheck1 = "True" Then
                elems.Add(New ElementId(CInt(TypeGrid.Rows(i).Cells(3).Value.ToString)))
            End If
        Next

        Dim rooms As List(Of String) = New List(Of String)
        For i = 0 To TreeList1.Nodes.Count - 1
            Dim bHasSelChild As Boolean = False
            For Each node As TreeListNode In TreeList1.Nodes(i).Nodes
                If node.Selected Then
                    bHasSelChild = True
                End If
            Next
            If TreeList1.Nodes(i).Selected OrElse bHasSelChild Then
                Dim sRName As String = CType(TreeList1.GetDataRecordByNode(TreeList1.Nodes(i)), DecorateDataClass).ZsName
                rooms.Add(sRName)
                If m_roomDataCol.Contains(sRName) Then
                    Dim rSettingData As RoomSettingData = CType(m_roomDataCol.Item(sRName), RoomSettingData)

                    Select Case m_zsType
                        Case "天棚"
                            If elems.Count > 0 Then
                                rSettingData.TpId = elems(0)
                            Else
                                rSettingData.TpId = Nothing
                            End If
                        Case "楼地面"
                            If elems.Count > 0 Then
                                rSettingData.LdmId = elems(0)
                            Else
                                rSettingData.LdmId = Nothing
                            End If
                        Case "踢脚线"
                            If elems.Count > 0 Then
                                rSettingData.TjxId = elems(0)
                            Else
                                rSettingData.TjxId = Nothing
                            End If
                        Case "内墙面"
                            If elems.Count > 0 Then
                                Dim idList As List(Of ElementId) = New List(Of ElementId)
                                For Each elem As ElementId In elems
                                    idList.Add(elem)
                                Next

                                rSettingData.NqmIds = idList
                            Else
                                rSettingData.NqmIds = New List(Of ElementId)

                            End If
                        Case "墙裙"
                            If elems.Count > 0 Then
                                Dim idList As List(Of ElementId) = New List(Of ElementId)
                                For Each elem As ElementId In elems
                                    idList.Add(elem)
                                Next

                                rSettingData.QqIds = idList
                            Else
                                rSettingData.QqIds = New List(Of ElementId)

                            End If
                    End Select
                End If
            End If

        Next

        ' Rebuilds and reselects with SelectionChanged suppressed, then turns grid handling back
        ' on.
        m_bShow = True
        freshTreeList()

        For i = 0 To TreeList1.Nodes.Count - 1
            Dim sRName As String = CType(TreeList1.GetDataRecordByNode(TreeList1.Nodes(i)), DecorateDataClass).ZsName
            If rooms.Contains(sRName) Then
                TreeList1.Nodes(i).Selected = True
            Else
                TreeList1.Nodes(i).Selected = False
            End If
        Next
        m_bShow = False
        m_bCellValueChangedMsg = True
    End Sub

    ''' <summary>
    ''' Sets the "Column1" cell of every row to True; whether CellValueChanged acts on each change
    ''' depends on m_bCellValueChangedMsg at that moment.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        For i = 0 To TypeGrid.Rows.Count - 1
            TypeGrid.Rows(i).Cells("Column1").Value = True
        Next
    End Sub

    ''' <summary>
    ''' Sets the "Column1" cell of every row to False, under the same flag.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        For i = 0 To TypeGrid.Rows.Count - 1
            TypeGrid.Rows(i).Cells("Column1").Value = False
        Next
    End Sub
End Class
