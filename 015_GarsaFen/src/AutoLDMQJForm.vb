' A Revit add-in dialog for setting the "起卷批量高度" parameter and creating decoration elements along
' room walls or floor outlines. Init must run before the form loads: it fills the level tree, room
' list, floor types, placed floors and the room-name list that Load turns into grid rows. The grid
' shows an element id, a name and a height. Editing the height is validated, recorded in QJdatas
' and written back to that element. Button1 collects the checked levels and then runs either the
' room path or the floor path. Each path groups the matching elements by name, finds or creates a
' decoration type whose parameter equals the row's height, and places decorations in one
' transaction per row.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Public Class AutoLDMQJForm
    Public doc As Document = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    ''' <summary>
    ''' Set by Init from the caller. Each level becomes one child node under the tree root.
    ''' </summary>
    Public m_levels As New List(Of Level)
    ''' <summary>
    ''' Holds level ids as strings, taken from the node Name set in LoadLevel. It is filled only
    ''' when Button1 is clicked.
    ''' </summary>
    Public m_selectLevels As New List(Of String)
    Public m_rooms As New List(Of Room)
    ''' <summary>
    ''' Distinct room names in first-seen order. Load and RadioButton1 use it as the row source, and
    ''' UpdateRoom rebuilds it.
    ''' </summary>
    Public m_roomTypes As New List(Of String)
    Public m_floorTypes As New List(Of Element)
    Public m_floors As New List(Of Element)
    Public m_ldmqjs As New List(Of Element)
    ''' <summary>
    ''' The cell value captured on CellEnter. CellValueChanged puts it back when an entry is
    ''' rejected.
    ''' </summary>
    Public m_oldValue As String = ""
    ''' <summary>
    ''' While False, CellValueChanged and both radio handlers do nothing. It stays False until Load
    ''' finishes and is turned off again while the grid is refilled, so programmatic fills never
    ''' write to the model.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False
    ''' <summary>
    ''' Starts True so the Checked assignments made in LoadLevel do not run the AfterCheck logic.
    ''' Init turns it off afterwards.
    ''' </summary>
    Public m_check As Boolean = True

    ''' <summary>
    ''' A name/height pair recorded for each grid row the user edits.
    ''' </summary>
    Public Class LDMQJData
        Public name As String = ""
        Public high As String = ""
    End Class
    ''' <summary>
    ''' Shared, so the entries outlive any single form instance. It holds at most one entry per
    ''' name, because an existing entry is updated in place.
    ''' </summary>
    Public Shared QJdatas As New List(Of LDMQJData)


    Private Sub AutoLDMQJForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '初始化表格
        m_bCellValueChangedMsg = False
        Try
            ' Adds one row per distinct room name. The id column takes the first room carrying
            ' that name.
            For i As Integer = 0 To m_roomTypes.Count - 1
                TypeGrid.Rows.Insert(i)
                ' FirstRoomNamed returns Nothing when no room matches, so the next line throws.
                ' The empty Catch then silently ends the fill and keeps the rows already added.
                Dim room As Room = FirstRoomNamed(m_roomTypes(i))
                TypeGrid.Rows(i).Cells(0).Value = room.Id.ToString
                TypeGrid.Rows(i).Cells(1).Value = m_roomTypes(i)
                TypeGrid.Rows(i).Cells(2).Value = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(room, "起卷批量高度", doc)
            Next
        Catch ex As Exception

        End Try
        ' Turned on only after the fill, so loading the rows does not trigger writes back to the
        ' model.
        m_bCellValueChangedMsg = True
    End Sub
    Public Sub Init(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal levels As List(Of Level))
        Me.doc = doc
        m_app = app
        m_levels = levels
        ' The rooms are loaded once here. UpdateRoom and CreateQjByRoom filter this list instead
        ' of querying the document again.
        m_rooms = ComponentFunctionLib.GeometryClass.GetRooms(doc)

        ''获取楼板
        Dim floortypes As Type
        floortypes = GetType(FloorType)
        Dim floortypeFilter As Autodesk.Revit.DB.FilteredElementCollector = _
          New Autodesk.Revit.DB.FilteredElementCollector(doc).OfClass(floortypes)

        ' Every floor type in the document is collected. RadioButton2 shows one grid row per type.
        Dim tempFloorType As IList(Of Element) = floortypeFilter.ToElements
        For Each e As Element In tempFloorType
            m_floorTypes.Add(e)
        Next
        '获取已经布置的楼板
        Dim floorIds As IList(Of ElementId) = ComponentFunctionLib.GetElementClass.GetElementIdList(4)
        For Each eid As ElementId In floorIds
            m_floors.Add(doc.GetElement(eid))
        Next
        ' The tree is filled while m_check is still True, so checking the nodes here does not run
        ' the AfterCheck logic.
        LoadLevel()

        Me.TreeView1.Nodes(0).Expand()
        m_check = False
        ' Loads the existing decoration types. Both create paths first search this list for a type
        ' whose height matches before creating a new one.
        m_ldmqjs = Decorate.GetZsType(doc, Decorate.ldmqjClassid)
        '房间名称的集合
        For Each room As Room In m_rooms
            Dim strRoomName As String = RevitLibIxreVik.RevitVersionClass.GetElemParameter(room, "名称").AsString
            ' Keeps only the first occurrence of each name. For rooms named A, B, A the list
            ' becomes A, B.
            If m_roomTypes.Count = 0 Then
                m_roomTypes.Add(strRoomName)
            Else
                If m_roomTypes.Contains(strRoomName) Then
                    Continue For
                Else
                    m_roomTypes.Add(strRoomName)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The root node and every level node start checked. Each node's Name holds the level id, so
    ''' Button1 can match it later against Level.Id.IntegerValue.
    ''' </summary>
    Private Sub LoadLevel()
        Me.TreeView1.Nodes(0).Checked = True
        For Each l As Level In m_levels
            Dim tree0 As TreeNode = Me.TreeView1.Nodes(0).Nodes.Add(l.Name)
            tree0.Checked = True
            tree0.Name = l.Id.ToString
        Next
        Me.TreeView1.Nodes(0).Expand()
        Dim str As String = ""
    End Sub

    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        ' Setting Checked on other nodes raises AfterCheck again. The flag makes those nested
        ' events return at once, so only the node the user clicked is processed.
        If m_check Then Exit Sub
        m_check = True
        ' Checking or unchecking the root cascades to every level node.
        If e.Node.Level = 0 Then
            If e.Node.Checked Then
                For Each t As TreeNode In e.Node.Nodes
                    t.Checked = True
                Next
            Else
                For Each t As TreeNode In e.Node.Nodes
                    t.Checked = False
                Next
            End If
        Else
            ' A level node changes the root's state instead. The root is checked only when every
            ' level is checked: with 3 levels and 2 checked, j is 2, which is not 3, so the root
            ' is unchecked.
            Dim j As Integer = 0
            For Each t As TreeNode In e.Node.Parent.Nodes
                If t.Checked Then
                    j += 1
                End If
            Next
            If j = e.Node.Parent.Nodes.Count Then
                e.Node.Parent.Checked = True
            Else
                e.Node.Parent.Checked = False
            End If
        End If
        m_check = False
        ' Room mode only refreshes for the clicked node. A root click therefore leads to a single
        ' UpdateRoom call with the root's text.
        If RadioButton1.Checked Then
            UpdateRoom(e.Node.Text, e.Node.Checked)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds m_roomTypes and the grid for one level name, or for every room when the name is
    ''' "全部楼层". Each distinct room name keeps its first room, so row i pairs roomstemp(i) with
    ''' m_roomTypes(i).
    ''' </summary>
    Public Sub UpdateRoom(ByVal levelName As String, ByVal isCheck As Boolean)
        m_roomTypes.Clear()
        Dim roomstemp As New List(Of Element)
        ' Unchecking "全部楼层" just empties the grid.
        If levelName = "全部楼层" And Not isCheck Then
            TypeGrid.Rows.Clear()
            Exit Sub
        End If
        For Each e As Element In m_rooms
            If levelName = "全部楼层" Then
                TypeGrid.Rows.Clear()
                Dim room As Room = e
                Dim strRoomName As String = RevitLibIxreVik.RevitVersionClass.GetElemParameter(room, "名称").AsString
                If m_roomTypes.Count = 0 Then
                    m_roomTypes.Add(strRoomName)
                    roomstemp.Add(e)
                Else
                    If m_roomTypes.Contains(strRoomName) Then
                        Continue For
                    Else
                        m_roomTypes.Add(strRoomName)
                        roomstemp.Add(e)
                    End If
                End If
            Else
                Dim room As Room = e
                ' Rooms are matched by the display name of their level. Matching rooms are
                ' collected only when isCheck is True, so unchecking one level clears the grid and
                ' adds no rows.
                If room.Level.Name = levelName Then
                    TypeGrid.Rows.Clear()
                    If isCheck Then
                        Dim strRoomName As String = RevitLibIxreVik.RevitVersionClass.GetElemParameter(room, "名称").AsString
                        If m_roomTypes.Count = 0 Then
                            m_roomTypes.Add(strRoomName)
                            roomstemp.Add(e)
                        Else
                            If m_roomTypes.Contains(strRoomName) Then
                                Continue For
                            Else
                                m_roomTypes.Add(strRoomName)
                                roomstemp.Add(e)
                            End If
                        End If

                    End If

                End If
            End If
        Next
        ' When no room matched at all, the method returns here. In that case the grid was never
        ' cleared and keeps its earlier rows.
        If m_roomTypes.Count = 0 Then Exit Sub
        Try
            For i As Integer = 0 To roomstemp.Count - 1
                TypeGrid.Rows.Insert(i)
                TypeGrid.Rows(i).Cells(0).Value = roomstemp(i).Id.ToString
                TypeGrid.Rows(i).Cells(1).Value = m_roomTypes(i)
                ' This method does not turn off m_bCellValueChangedMsg. isExit is what stops
                ' CellValueChanged from writing the value just read back into the model.
                isExit = True
                TypeGrid.Rows(i).Cells(2).Value = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(roomstemp(i), "起卷批量高度", doc)
                isExit = False
            Next
        Catch ex As Exception
            ' Resets the guard if a parameter read throws, so later user edits are not ignored.
            isExit = False
        End Try

    End Sub
    ''' <summary>
    ''' Switching to floor mode replaces the rows with one row per floor type. Column 0 holds the
    ''' type id, so edits write to the type itself.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If Not m_bCellValueChangedMsg Then Exit Sub
        If RadioButton2.Checked Then
            TypeGrid.Rows.Clear()
            ' Turned off during the fill so the values read into column 2 are not treated as user
            ' edits.
            m_bCellValueChangedMsg = False
            Try
                For i As Integer = 0 To m_floorTypes.Count - 1
                    Dim type As Element = m_floorTypes(i)
                    TypeGrid.Rows.Insert(i)
                    TypeGrid.Rows(i).Cells(0).Value = m_floorTypes(i).Id.ToString
                    TypeGrid.Rows(i).Cells(1).Value = m_floorTypes(i).Name
                    TypeGrid.Rows(i).Cells(2).Value = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(m_floorTypes(i), "起卷批量高度", doc)
                Next
            Catch ex As Exception

            End Try
            m_bCellValueChangedMsg = True
        End If
    End Sub

    ''' <summary>
    ''' Switching back to room mode refills the grid from m_roomTypes as it stands, which may still
    ''' reflect the last UpdateRoom call.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If Not m_bCellValueChangedMsg Then Exit Sub
        If RadioButton1.Checked Then
            TypeGrid.Rows.Clear()
            m_bCellValueChangedMsg = False
            Try
                For i As Integer = 0 To m_roomTypes.Count - 1
                    TypeGrid.Rows.Insert(i)
                    Dim room As Room = FirstRoomNamed(m_roomTypes(i))
                    TypeGrid.Rows(i).Cells(0).Value = room.Id.ToString
                    TypeGrid.Rows(i).Cells(1).Value = m_roomTypes(i)
                    TypeGrid.Rows(i).Cells(2).Value = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(room, "起卷批量高度", doc)
                Next
            Catch ex As Exception

            End Try
            m_bCellValueChangedMsg = True
        End If
    End Sub

    ''' <summary>
    ''' Only column 2 edits are handled. Three checks restore m_oldValue and return when the text is
    ''' not numeric, is not above zero, or is not a whole number.
    ''' </summary>
    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        If Not m_bCellValueChangedMsg Then Exit Sub
        If e.ColumnIndex = 2 Then
            If isExit Then
                Exit Sub
            End If
            ' A cleared cell has Value Nothing, so this ToString call can throw.
            Dim temp As String = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
            If Not IsNumeric(temp) Then
                MsgBox("请输入正整数！", 0, "提示")
                TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = m_oldValue
                Exit Sub
            End If
            If CDbl(temp) <= 0 Then
                MsgBox("请输入正整数！", 0, "提示")
                TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = m_oldValue
                Exit Sub
            End If
            ' CInt rounds. For "2.5", CInt gives 2 and the difference is 0.5, so the entry is
            ' rejected. For "3" the difference is 0 and the entry is accepted.
            If Math.Abs(CInt(temp) - CDbl(temp)) > 0 Then
                MsgBox("请输入正整数！", 0, "提示")
                TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = m_oldValue
                Exit Sub
            End If
            Dim isFind As Boolean = False
            ' Records the height against the row's name, updating an existing entry or appending a
            ' new one.
            For Each QJItem As LDMQJData In QJdatas
                If QJItem.name = TypeGrid.Rows(e.RowIndex).Cells(1).Value.ToString Then
                    QJItem.high = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
                    isFind = True
                    Exit For
                End If
            Next
            If Not isFind Then
                Dim qjdata As New LDMQJData
                qjdata.name = TypeGrid.Rows(e.RowIndex).Cells(1).Value.ToString
                qjdata.high = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
                QJdatas.Add(qjdata)
            End If
            ' Column 0 holds the integer id of the room or floor type shown in the row. Each
            ' accepted edit is written to that element in its own transaction.
            Dim pid As New Autodesk.Revit.DB.ElementId(CInt(TypeGrid.Rows(e.RowIndex).Cells(0).Value))
            Dim el As Element = doc.GetElement(pid)
            Dim str As String = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
            Dim tran As Transaction
            tran = New Transaction(doc, "SetHigh")
            tran.Start()
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(el, "起卷批量高度", str, doc)
            tran.Commit()
            isExit = False
        End If

    End Sub

    ''' <summary>
    ''' Captures the value shown before editing so a rejected edit can be put back.
    ''' </summary>
    Private Sub TypeGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellEnter
        If TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
            m_oldValue = ""
        Else
            m_oldValue = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        End If
    End Sub
    ''' <summary>
    ''' Set only by UpdateRoom's fill, as the guard that CellValueChanged checks.
    ''' </summary>
    Public isExit As Boolean = False
    ''' <summary>
    ''' The mode is chosen by RadioButton1 and the form closes afterwards. m_selectLevels is only
    ''' appended to, never cleared.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        For Each tree As TreeNode In Me.TreeView1.Nodes(0).Nodes
            If tree.Checked Then
                m_selectLevels.Add(tree.Name)
            End If
        Next
        If RadioButton1.Checked Then
            CreateQjByRoom()
        Else
            CreateQjByLdm()
        End If
        setRule()
        Me.Close()
    End Sub
    Private Sub setRule()

    End Sub
    ''' <summary>
    ''' Floor mode. For each row with a height, a type is found or created, the floors carrying that
    ''' type name on checked levels are gathered, and decorations are placed along each floor's
    ''' outline.
    ''' </summary>
    Private Sub CreateQjByLdm()
        Dim Decorates As New List(Of Element)
        For j As Integer = 0 To TypeGrid.Rows.Count - 1

            Dim defalutLdmType As ElementId = Nothing
            Dim alledif As New List(Of Element)
            ' Rows with no height value are skipped entirely.
            If TypeGrid.Rows(j).Cells(2).Value Is Nothing OrElse TypeGrid.Rows(j).Cells(2).Value.ToString = "" Then Continue For
            ' Type lookup compares the stored parameter text with the row text, so "3" and "3.0"
            ' count as different heights.
            For Each e As Element In m_ldmqjs
                If RevitLibIxreVik.RevitDBOClass.GetProperValue(e, doc, "起卷批量高度") = TypeGrid.Rows(j).Cells(2).Value.ToString Then
                    defalutLdmType = e.Id
                    Exit For
                End If
            Next
            If defalutLdmType Is Nothing Then
                defalutLdmType = Decorate.AddZsType(doc, Decorate.ldmqjClassid)
                Dim type As Element = doc.GetElement(defalutLdmType)
                ' A newly created type is appended, so a later row with the same height reuses it
                ' instead of creating another.
                m_ldmqjs.Add(type)
                Dim tran1 As Transaction = New Transaction(doc, "SetHigh")
                tran1.Start()
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(type, "起卷批量高度", TypeGrid.Rows(j).Cells(2).Value.ToString, doc)
                tran1.Commit()
            End If
            ' Floors are matched by element Name against the type name in column 1, and then by
            ' whether their level id was checked.
            For Each floor As Element In m_floors
                If floor.Name = TypeGrid.Rows(j).Cells(1).Value.ToString Then
                    Dim lv As Level = RevitLibIxreVik.RevitFloorClass.GetElemFloorLevel(doc, floor)
                    If Not lv Is Nothing Then
                        If m_selectLevels.Contains(lv.Id.IntegerValue.ToString) Then
                            alledif.Add(floor)
                        End If
                    End If
                End If
            Next
            ' Commit runs in Finally. If one floor throws, the loop stops, the elements created
            ' before it are kept, and the error is shown.
            Dim trans As Transaction = New Transaction(doc, "New Decorate")
            Try
                trans.Start()
                If alledif.Count <> 0 Then
                    For Each floor As Autodesk.Revit.DB.Floor In alledif
                        Dim curveArr As New Autodesk.Revit.DB.CurveArray
                        Dim curveArrArr As CurveArrArray = Nothing
                        ' A floor whose outline yields Nothing is skipped.
                        Dim pmcurveArray As CurveArray = ComponentFunctionLib.GeometryClass.GetPmCurveArrFromFloor(doc, m_app, floor, curveArr, curveArrArr, 1, False)
                        If pmcurveArray Is Nothing Then
                            Continue For
                        End If
                        Dim pmcurveList As New List(Of Curve)
                        If pmcurveArray.Size <> 0 Then
                            For ii As Integer = 0 To pmcurveArray.Size - 1
                                pmcurveList.Add(pmcurveArray(ii))

                            Next
                        End If
                        If Not pmcurveList Is Nothing AndAlso pmcurveList.Count <> 0 Then
                            Dim lv As Level = doc.GetElement(floor.LevelId)
                            ' Decorations are placed at the Z of the first curve's start point, on
                            ' the floor's own level.
                            Dim newDecorates As List(Of Element) = Decorate.NewLDMQJForCurves(pmcurveList, defalutLdmType, pmcurveList(0).GetEndPoint(0).Z, lv)

                            For Each e As Element In newDecorates
                                If e.IsValidObject Then
                                    Decorates.Add(e)
                                End If
                            Next
                        End If


                    Next

                End If
            Catch ex As Exception
                MsgBox(ex.StackTrace & ex.Message)
            Finally
                ' Committed even when the loop threw, which keeps whatever was placed before the
                ' failure.
                trans.Commit()
            End Try

        Next
        ' Only elements still valid are counted. The 3D preview is offered when at least one was
        ' created.
        If Decorates.Count <> 0 Then
            Dim taskRes As Autodesk.Revit.UI.TaskDialogResult = Autodesk.Revit.UI.TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If taskRes = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, Decorates, 2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Room mode. It uses the same per-row type lookup as CreateQjByLdm, but places decorations
    ''' along the wall-bounded edges of every room with the row's name on a checked level.
    ''' </summary>
    Private Sub CreateQjByRoom()
        Dim Decorates As New List(Of Element)
        For j As Integer = 0 To TypeGrid.Rows.Count - 1
            Dim defalutLdmType As ElementId = Nothing
            Dim alledif As New List(Of Room)
            If TypeGrid.Rows(j).Cells(2).Value Is Nothing OrElse TypeGrid.Rows(j).Cells(2).Value.ToString = "" Then Continue For
            For Each e As Element In m_ldmqjs
                If RevitLibIxreVik.RevitDBOClass.GetProperValue(e, doc, "起卷批量高度") = TypeGrid.Rows(j).Cells(2).Value.ToString Then
                    defalutLdmType = e.Id
                    Exit For
                End If
            Next
            If defalutLdmType Is Nothing Then
                defalutLdmType = Decorate.AddZsType(doc, Decorate.ldmqjClassid)
                Dim type As Element = doc.GetElement(defalutLdmType)
                m_ldmqjs.Add(type)
                Dim tran1 As Transaction = New Transaction(doc, "SetHigh")
                tran1.Start()
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(type, "起卷批量高度", TypeGrid.Rows(j).Cells(2).Value.ToString, doc)
                tran1.Commit()
            End If
            ' Rooms are matched on the built-in ROOM_NAME parameter. The grid was filled from the
            ' "名称" parameter.
            For Each room As Room In m_rooms
                If room.Parameter(BuiltInParameter.ROOM_NAME).AsString = TypeGrid.Rows(j).Cells(1).Value.ToString Then
                    If m_selectLevels.Contains(room.Level.Id.IntegerValue.ToString) Then
                        alledif.Add(room)
                    End If
                End If
            Next
            Dim trans As Transaction = New Transaction(doc, "New Decorate")
            Try
                trans.Start()
                If alledif.Count <> 0 Then
                    For Each room As Room In alledif
                        Dim pmcurveList As New List(Of Curve)
                        ' The room's extent in plan, taken from its bounding box in its owner
                        ' view.
                        Dim roombbox As BoundingBoxXYZ = room.BoundingBox(doc.GetElement(room.OwnerViewId))
                        ' The box spans 1500 mm below to 1500 mm above the level elevation. Revit
                        ' stores feet internally, so 1500 / 304.8 ≈ 4.92 ft on each side.
                        Dim minpoint As New XYZ(roombbox.Min.X, roombbox.Min.Y, room.Level.Elevation - 1500 / 304.8)
                        Dim maxpoint As New XYZ(roombbox.Max.X, roombbox.Max.Y, room.Level.Elevation + 1500 / 304.8)
                        Dim searchbox As New BoundingBoxXYZ
                        searchbox.Min = minpoint
                        searchbox.Max = maxpoint
                        ' Only floors from this id list that intersect the box are considered. A
                        ' room with no such floor is skipped.
                        Dim alledif_floorIds As IList(Of ElementId) = ComponentFunctionLib.GetElementClass.GetElementIdList(4)
                        Dim floorList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBox(doc, searchbox, alledif_floorIds)
                        ' The height is the lowest top among the intersecting floors. With tops at
                        ' 0.0 and 0.33 ft, the height is 0.0.
                        Dim maxvaluez As Double = Double.MaxValue
                        Dim height As Double = 0
                        If floorList.Count = 0 Then Continue For
                        For Each f As Autodesk.Revit.DB.Floor In floorList
                            Dim bbox As BoundingBoxXYZ = f.BoundingBox(doc.GetElement(f.OwnerViewId))
                            If bbox.Max.Z < maxvaluez Then
                                maxvaluez = bbox.Max.Z
                            End If
                        Next
                        If maxvaluez <> Double.MaxValue Then
                            height = maxvaluez
                        End If
                        ' Boundary loops are measured at the document's room boundary location
                        ' setting, and free boundary faces are included.
                        Dim areaVolumeSetting As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(doc)
                        Dim opt As New SpatialElementBoundaryOptions
                        opt.StoreFreeBoundaryFaces = True
                        opt.SpatialElementBoundaryLocation = areaVolumeSetting.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
                        Dim geosegList As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(opt)
                        If geosegList Is Nothing OrElse geosegList.Count = 0 Then Continue For
                        Dim radloopos As List(Of BoundarySegmentEx) = Nothing
                        ' The segments are merged before filtering. A room is skipped when there
                        ' are no loops or the merge returns Nothing.
                        radloopos = Decorate.MergeBoundarySegments(geosegList)
                        If radloopos Is Nothing Then Continue For
                        For Each bounary As BoundarySegmentEx In radloopos
                            ' Only edges bounded by a wall get a decoration. Room separation lines
                            ' and other boundaries are left out.
                            If TypeOf bounary.Element Is Wall Then
                                pmcurveList.Add(bounary.Curve)
                            End If
                        Next
                        If pmcurveList.Count = 0 Then Continue For
                        ' Placed at the floor-top height found above, on the room's level.
                        Dim newDecorates As List(Of Element) = Decorate.NewLDMQJForCurves(pmcurveList, defalutLdmType, height, room.Level)

                        For Each e As Element In newDecorates
                            If e.IsValidObject Then
                                Decorates.Add(e)
                            End If
                        Next
                    Next

                End If
            Catch ex As Exception
                MsgBox(ex.StackTrace & ex.Message)
            Finally
                ' As in floor mode, this commits even after an exception, so rooms processed
                ' before the error keep their decorations.
                trans.Commit()
            End Try

        Next
        If Decorates.Count <> 0 Then
            Dim taskRes As Autodesk.Revit.UI.TaskDialogResult = Autodesk.Revit.UI.TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If taskRes = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, Decorates, 2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear search by the "名称" parameter that returns the first room with that name, or Nothing
    ''' when none matches.
    ''' </summary>
    Private Function FirstRoomNamed(ByVal name As String) As Room
        For Each r As Room In m_rooms
            If RevitLibIxreVik.RevitVersionClass.GetElemParameter(r, "名称").AsString = name Then Return r
        Next
        Return Nothing
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Bulk edit. The dialog lists the name of every grid row, and on OK each checked name gets the
    ''' text from TextBox1.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If TypeGrid.Rows.Count = 0 Then Exit Sub
        Dim updateFm As New UpdateQjData
        updateFm.TreeView1.Nodes(0).Expand()
        For j As Integer = 0 To TypeGrid.Rows.Count - 1
            ' The node text is the row name in column 1. It is the only link back to the row.
            Dim node As TreeNode = updateFm.TreeView1.Nodes(0).Nodes.Add(TypeGrid.Rows(j).Cells(1).Value.ToString)

        Next


        If updateFm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim onlyselectName As New List(Of String)
            For Each t As TreeNode In updateFm.TreeView1.Nodes(0).Nodes
                If t.Checked Then
                    onlyselectName.Add(t.Text)
                End If
            Next
            For j As Integer = 0 To TypeGrid.Rows.Count - 1
                If onlyselectName.Contains(TypeGrid.Rows(j).Cells(1).Value.ToString) Then
                    ' Each assignment raises CellValueChanged, so the bulk value goes through the
                    ' same validation and write-back as a manual edit.
                    TypeGrid.Rows(j).Cells(2).Value = updateFm.TextBox1.Text
                End If
            Next
        End If
    End Sub
End Class
