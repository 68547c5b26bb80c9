' A Windows Forms dialog that creates beams along the walls bounding Revit rooms, with the beam
' height chosen per room name. Init loads the levels into a tree, gathers the room names and
' restores saved heights from the data storage, and the load handler then fills the grid from
' these. Edits in the grid are validated and copied into FLDatas. The OK button collects the
' checked level Ids, picks the matching rooms and hands them to NewFLbyRoom. NewFLbyRoom walks
' each room's merged boundary, builds a raised beam curve per wall, cuts it around hosted doors
' and windows, skips places already occupied according to m_listCustomBox, and records failures as
' CheckResult entries. Init must run before the form is shown, because the load handler and beam
' creation read the lists it fills.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports System.Math
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Events
Imports System.Collections.ObjectModel
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports SqlDbOperating
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports GraphicsMathLib

Public Class AutoPLFLForm
    Public doc As Document = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Public m_levels As List(Of Autodesk.Revit.DB.Level) = New List(Of Autodesk.Revit.DB.Level)()
    ''' <summary>
    ''' Ids of the checked level nodes as text. The OK button fills this list, and CreateFLByRoom
    ''' matches it against each room's level Id.
    ''' </summary>
    Public m_selectLevels As List(Of String) = New List(Of String)()
    Public m_rooms As List(Of Autodesk.Revit.DB.Architecture.Room) = New List(Of Autodesk.Revit.DB.Architecture.Room)()
    ''' <summary>
    ''' Distinct room names in the order they were first seen; each one becomes one grid row.
    ''' </summary>
    Public m_roomTypes As List(Of String) = New List(Of String)()
    ''' <summary>
    ''' Cell value captured in CellEnter so that a rejected edit can be put back. Button3_Click also
    ''' sets it for each row before writing to that row.
    ''' </summary>
    Public m_oldValue As String = ""
    ''' <summary>
    ''' Gate for TypeGrid_CellValueChanged. It is False while the load handler fills the grid, so
    ''' loaded heights are not handled as user edits.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard for TreeView1_AfterCheck. It starts True so the checks set by LoadLevel
    ''' during Init are ignored, and Init clears it afterwards.
    ''' </summary>
    Public m_check As Boolean = True
    ''' <summary>
    ''' Boxes of elements already placed, used by GetAllInterElems for the occupancy test. Each new
    ''' beam appends its own box here, so later walls in the same run are tested against it.
    ''' </summary>
    Public m_listCustomBox As List(Of CustomBox) = New List(Of CustomBox)()
    Public m_BeamForm As AutoFLForm
    ''' <summary>
    ''' Failures from beam creation, passed ByRef to NewFLbyRoom.
    ''' </summary>
    Public resultList As List(Of CheckResult) = New List(Of CheckResult)()
    Public beams As List(Of Autodesk.Revit.DB.Element) = New List(Of Autodesk.Revit.DB.Element)()
    ''' <summary>
    ''' Beam height per room name, as millimetre text. It is loaded in Init, updated by grid edits
    ''' and read by NewFLbyRoom.
    ''' </summary>
    Public FLDatas As List(Of FLData) = New List(Of FLData)()
    ''' <summary>
    ''' Beam section width and height in feet for the wall being processed. Lh keeps its previous
    ''' value when no FLData matches the current room name.
    ''' </summary>
    Public Lb As Double
    Public Lh As Double
    Public View3d As View3D
    ''' <summary>
    ''' Public field initialised False. When True, elements overlapped by a new beam are listed in
    ''' m_DelElemIds and the beam is still created. When False, such an overlap blocks the beam.
    ''' </summary>
    Public canCover As Boolean = False
    Public m_DelElemIds As List(Of Integer) = New List(Of Integer)()
    Public m_datastorage As DataSaveInDataStorage

    Public Sub Init(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, levels As List(Of Autodesk.Revit.DB.Level), listCustomBox As List(Of CustomBox), BeamForm As AutoFLForm, datastorage As DataSaveInDataStorage)
        Me.doc = doc
        Me.m_app = app
        Me.m_levels = levels
        Me.m_rooms = ComponentFunctionLib.GeometryClass.GetRooms(doc)
        Me.m_listCustomBox = listCustomBox
        Me.m_BeamForm = BeamForm
        Call LoadLevel()

        Me.TreeView1.Nodes(0).Expand()
        ' The checks set during LoadLevel are done, so later user clicks go through the AfterCheck
        ' propagation.
        Me.m_check = False
        View3d = GetView3D()
        m_datastorage = datastorage

        '获取所有房间套型，并去重
        For Each room As Autodesk.Revit.DB.Architecture.Room In m_rooms
            ' Rooms are grouped by this parameter value and duplicates are dropped, keeping the
            ' first-seen order. The Count = 0 branch does the same thing as the Contains test
            ' failing.
            Dim strType As String = RevitVersionClass.GetElemParameter(room, "名称").AsString()
            If m_roomTypes.Count = 0 Then
                m_roomTypes.Add(strType)
            Else
                If m_roomTypes.Contains(strType) Then
                    Continue For
                Else
                    m_roomTypes.Add(strType)
                End If
            End If
        Next

        ' Saved heights take the form name,height entries separated by '*'. For example,
        ' 'A,200*B,150*' yields two FLData entries, and the trailing empty piece is skipped.
        Dim resultStr As String = m_datastorage.GetProperValue("fl_autodata")
        If resultStr Is Nothing OrElse resultStr = "" Then
        Else
            Dim pathxml() = resultStr.Split("*")
            For Each pStr As String In pathxml
                If pStr = "" Then
                    Continue For
                End If
                Dim FLData As New FLData
                Dim parameters() = pStr.Split(",")
                FLData.name = parameters(0)
                ' The height goes through CInt, so fractional text is rounded and non-numeric text
                ' throws, which ends Init at that point.
                FLData.high = CInt(parameters(1))
                FLDatas.Add(FLData)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Returns the first 3D view whose type Id is not -1, or Nothing when the document has no 3D
    ''' view.
    ''' </summary>
    Private Function GetView3D() As View3D
        Dim intView3d As View3D = Nothing
        Dim collection As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements
        If collection.Count = 0 Then
            Return Nothing
        End If

        For Each elem As Element In collection
            Dim tmp As View3D = elem
            If tmp.GetTypeId.IntegerValue = -1 Then
                Continue For
            Else
                intView3d = tmp
                Exit For
            End If
        Next

        Return intView3d
    End Function

    Private Sub LoadLevel()
        ' The root node and every level node start checked. node.Name stores the level Id as text,
        ' which the OK button later collects.
        Me.TreeView1.Nodes(0).Checked = True
        For Each level As Autodesk.Revit.DB.Level In m_levels
            Dim node As TreeNode = Me.TreeView1.Nodes(0).Nodes.Add(level.Name)
            node.Checked = True
            node.Name = level.Id.ToString()
        Next

        Me.TreeView1.Nodes(0).Expand()
    End Sub

    Private Sub AutoPLFLForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Suppresses edit handling while rows are filled. The flag is reset at the end even if
        ' filling throws, because the Catch swallows the error.
        m_bCellValueChangedMsg = False
        Try

            ' One row per room name: column 1 holds the name and column 2 holds the saved height
            ' when FLDatas has an entry for that name. Rows without an entry stay empty.
            For i As Integer = 0 To m_roomTypes.Count - 1
                TypeGrid.Rows.Insert(i)
                TypeGrid.Rows(i).Cells(1).Value = m_roomTypes(i)
                For Each FLData As FLData In FLDatas
                    If FLData.name = m_roomTypes(i) Then
                        TypeGrid.Rows(i).Cells(2).Value = FLData.high
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
        m_bCellValueChangedMsg = True

    End Sub

    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        ' Setting Checked inside this handler raises AfterCheck again, so the flag stops the
        ' nested calls.
        If m_check = True Then
            Return
        End If
        m_check = True
        ' Checking or unchecking the root applies the same state to every level node.
        If e.Node.Level = 0 Then
            If e.Node.Checked = True Then
                For Each node As TreeNode In e.Node.Nodes
                    node.Checked = True
                Next
            Else
                For Each node As TreeNode In e.Node.Nodes
                    node.Checked = False
                Next
            End If
        Else
            ' For a level node, the root is checked only when all its siblings are checked, so
            ' unchecking any one level unchecks the root.
            Dim checkedCount As Integer = 0
            For Each node As TreeNode In e.Node.Parent.Nodes
                If node.Checked = True Then
                    checkedCount += 1
                End If
            Next
            If checkedCount = e.Node.Parent.Nodes.Count Then
                e.Node.Parent.Checked = True
            Else
                e.Node.Parent.Checked = False
            End If
        End If

        m_check = False
    End Sub

    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        If Not m_bCellValueChangedMsg Then
            Return
        End If

        ' Only the height column is handled. An emptied cell clears the stored height for that
        ' room name.
        If e.ColumnIndex = 2 Then
            If Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing OrElse Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString() = "" Then
                For Each FLData As FLData In FLDatas
                    If FLData.name = Me.TypeGrid.Rows(e.RowIndex).Cells(1).Value.ToString() Then
                        FLData.high = ""

                        Exit For
                    End If
                Next

                Exit Sub
            End If

            Dim value As String = Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
            ' A rejected value is put back from m_oldValue. That assignment fires this handler
            ' again with the old value.
            If Not IsNumeric(value) Then
                MsgBox("请输入正整数！", MsgBoxStyle.OkOnly, "提示")
                Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = m_oldValue
                Exit Sub
            End If

            ' The text is compared as a number here, so for example '0' and '-5' are rejected.
            If value <= 0 Then
                MsgBox("请输入正整数！", MsgBoxStyle.OkOnly, "提示")
                Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = m_oldValue
                Exit Sub
            End If
            ' Rejects fractions. For '2.5', CInt gives 2 and the difference of 0.5 is non-zero.
            ' For '200' the difference is 0, so it passes.
            If Math.Abs(CInt(value) - value) > 0.0 Then
                MsgBox("请输入正整数！", MsgBoxStyle.OkOnly, "提示")
                Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = m_oldValue
                Exit Sub
            End If

            ' Updates the existing entry for this room name, or adds one when none exists, so an
            ' edit never adds a second entry for a name already present.
            Dim isSame As Boolean = False
            For Each FLData As FLData In FLDatas
                If FLData.name = Me.TypeGrid.Rows(e.RowIndex).Cells(1).Value.ToString() Then
                    FLData.high = Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
                    isSame = True
                    Exit For
                End If
            Next

            If isSame = False Then
                Dim FLData As New FLData
                FLData.name = Me.TypeGrid.Rows(e.RowIndex).Cells(1).Value.ToString()
                FLData.high = Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
                Me.FLDatas.Add(FLData)
            End If

        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' node.Name holds the level Id text set in LoadLevel.
        For Each node As TreeNode In TreeView1.Nodes(0).Nodes
            If node.Checked = True Then
                m_selectLevels.Add(node.Name)
            End If
        Next

        ' The dialog reports OK after creation even when no room matched. Failures are collected
        ' in resultList.
        Call CreateFLByRoom()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CreateFLByRoom()
        Dim selectRooms As New List(Of Autodesk.Revit.DB.Architecture.Room)()
        ' Gathers rooms whose name matches a row that has a height and whose level is among the
        ' checked ones. Rows with an empty height are skipped.
        For i As Integer = 0 To TypeGrid.Rows.Count - 1

            Dim floorType As ElementId = Nothing
            If Me.TypeGrid.Rows(i).Cells(2).Value Is Nothing OrElse Me.TypeGrid.Rows(i).Cells(2).Value.ToString() = "" Then
                Continue For
            End If
            For j As Integer = 0 To TypeGrid.Rows.Count - 1
                If IsNumeric(Me.TypeGrid.Rows(i).Cells(2).Value.ToString()) Then

                End If
            Next

            For Each room As Autodesk.Revit.DB.Architecture.Room In m_rooms
                ' Level Ids are compared as integer text, the same form that LoadLevel stored in
                ' node.Name.
                If room.Parameter(BuiltInParameter.ROOM_NAME).AsString() = Me.TypeGrid.Rows(i).Cells(1).Value.ToString() AndAlso m_selectLevels.Contains(room.Level.Id.IntegerValue.ToString()) Then
                    selectRooms.Add(room)
                Else
                    Continue For
                End If
            Next

        Next

        If selectRooms.Count = 0 Then

            Return
        End If
        Dim beams1 As New List(Of Autodesk.Revit.DB.Element)
        ' Newly created beams are appended to beams for the caller.
        beams1 = NewFLbyRoom(selectRooms, doc, resultList)
        If beams1.Count > 0 Then
            beams.AddRange(beams1)
        End If
    End Sub

    '根据房间创建梁
    Private Function NewFLbyRoom(ByVal rooms As List(Of Architecture.Room), ByVal doc As Document, ByRef crs As List(Of ComponentFunctionLib.CheckResult)) As List(Of Autodesk.Revit.DB.Element)
        ' Returns the created beam elements. Failures go into crs instead of stopping the run.
        Dim piles As New List(Of Autodesk.Revit.DB.Element)
        If rooms.Count = 0 Then

            Return piles
        End If
        Dim beamtype As FamilySymbol = Nothing

        Dim formProgress As New FormProgress()
        formProgress.StartProgress("开始布置，请稍等...")
        ' Progress is reported as (index + 1) / count as a percentage, so with 4 rooms it reports
        ' 25, 50, 75 and 100.
        Dim count As Integer = rooms.Count
        Dim index As Integer = 0
        Try
        For Each room As Autodesk.Revit.DB.Architecture.Room In rooms
            formProgress.SetProgressCPT("正在布置:构件ID:" & room.Id.IntegerValue.ToString & "构件名称:" & room.Name, ((index + 1) / count * 100))
            index = index + 1
            '获取房间边界
            Dim areaSettings As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(doc)
            Dim options As New SpatialElementBoundaryOptions()
            options.StoreFreeBoundaryFaces = True
            options.SpatialElementBoundaryLocation = areaSettings.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
            Dim seg As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(options)
            Dim segex As List(Of BoundarySegmentEx) = Nothing
            If seg IsNot Nothing AndAlso seg.Count <> 0 Then
                Decorate.m_activeDoc = doc
                ' Rooms with no boundary, or whose merged boundary comes back Nothing, are skipped
                ' without any CheckResult.
                segex = Decorate.MergeBoundarySegments(seg)
                If segex Is Nothing Then
                    Continue For
                End If
            Else
                Continue For
            End If


            ' Each merged segment yields at most one beam path, which may then be split around
            ' openings.
            For i As Integer = 0 To segex.Count - 1
                Dim segx As BoundarySegmentEx = segex(i)
                If segx.Element Is Nothing Then
                    Continue For
                End If
                Dim segPreEx_ As New BoundarySegmentEx()
                Dim segNextEx_ As New BoundarySegmentEx()
                ' With more than two segments the neighbours wrap around: segment 0's previous is
                ' the last segment, and the last segment's next is segment 0. With two or fewer
                ' segments, both neighbours stay as freshly constructed objects.
                If segex.Count > 2 And i = 0 Then
                    segPreEx_ = segex(segex.Count - 1)
                ElseIf segex.Count > 2 And Not i = 0 Then
                    segPreEx_ = segex(i - 1)
                End If
                If segex.Count > 2 And i = segex.Count - 1 Then
                    segNextEx_ = segex(0)
                ElseIf segex.Count > 2 And Not i = segex.Count - 1 Then
                    segNextEx_ = segex(i + 1)
                End If
                ' Segments bounded by something other than a wall, or by a wall that isStructWall
                ' flags, get a failure record and no beam.
                If Not (TypeOf segx.Element Is Wall) OrElse AutoGLEx.isStructWall(CType(segx.Element, Wall)) Then
                    Dim cr As New CheckResult
                    cr.FunctionName = "布置反梁"
                    cr.ProcessingMode = "墙体非建筑墙，请检查墙体构件类型后重新布置。"
                    cr.FailReason = "墙体非建筑墙"
                    cr.ElemID = segx.Element.Id.ToString
                    crs.Add(cr)
                    Continue For
                End If

                Dim isTrimPre As Boolean = False
                Dim isTrimNext As Boolean = False
                ' Trimming against a neighbour happens only when it is a different wall that
                ' isStructWall flags. The beam end then moves to the intersection of the two
                ' location curves instead of the offset line end.
                If TypeOf segPreEx_.Element Is Wall AndAlso segx.Element.Id.IntegerValue <> segPreEx_.Element.Id.IntegerValue AndAlso segPreEx_.Element.Id.IntegerValue <> -1 AndAlso AutoGLEx.isStructWall(CType(segPreEx_.Element, Wall)) Then
                    isTrimPre = True
                End If
                If TypeOf segNextEx_.Element Is Wall AndAlso segx.Element.Id.IntegerValue <> segNextEx_.Element.Id.IntegerValue AndAlso segNextEx_.Element.Id.IntegerValue <> -1 AndAlso AutoGLEx.isStructWall(CType(segNextEx_.Element, Wall)) Then
                    isTrimNext = True
                End If

                Dim walltmp As Wall = segx.Element
                Dim locationCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(walltmp)
                Dim locationLine As Curve = Nothing
                If locationCurve.GetType = GetType(Line) Then

                    Dim wallwidth As Double = walltmp.Width
                    Dim wallHeight As Double = RevitLibIxreVik.RevitClass.GetWallHeight(doc, walltmp)
                    Dim endpt1 As Autodesk.Revit.DB.XYZ = Nothing
                    Dim endpt2 As Autodesk.Revit.DB.XYZ = Nothing
                    Dim resultArr1 As IntersectionResultArray = Nothing
                    Dim resultArr2 As IntersectionResultArray = Nothing
                    ' CadLib works in millimetres, so feet are multiplied by 304.8 here and
                    ' divided back when Revit points are rebuilt.
                    Dim ptbeg As New CadLib.PointDouble(segx.Curve.GetEndPoint(0).X * 304.8, segx.Curve.GetEndPoint(0).Y * 304.8)
                    Dim ptEnd As New CadLib.PointDouble(segx.Curve.GetEndPoint(1).X * 304.8, segx.Curve.GetEndPoint(1).Y * 304.8)
                    Dim lineobj As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptbeg, ptEnd)

                    Dim ptsource As New CadLib.PointDouble(locationCurve.GetEndPoint(0).X * 304.8, locationCurve.GetEndPoint(0).Y * 304.8)

                    ' The boundary segment is moved by half the wall width, with the start of the
                    ' wall's location curve as the reference point, to give the beam line. For a
                    ' 200 mm wall the shift is 100 mm.
                    Dim moveobj As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(lineobj, GraphicsMathLib.Unit.CovertToMilliMeters(walltmp.Width) / 2, ptsource)
                    Dim ptbeg_ As CadLib.PointDouble
                    Dim ptend_ As CadLib.PointDouble
                    moveobj.GetBegEndPoint(ptbeg_, ptend_)
                    ' The Z values of the new line come from the location curve ends, because the
                    ' CadLib points are 2D.
                    Dim locationLine_ As Autodesk.Revit.DB.Line = ComponentFunctionLib.GeometryClass.CreateLine(New Autodesk.Revit.DB.XYZ(ptbeg_.X / 304.8, ptbeg_.Y / 304.8, locationCurve.GetEndPoint(0).Z), New Autodesk.Revit.DB.XYZ(ptend_.X / 304.8, ptend_.Y / 304.8, locationCurve.GetEndPoint(1).Z))
                    If isTrimPre = True Then
                        Dim tmpLocationCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(segPreEx_.Element)
                        ' Only the first intersection point is used. When there is none, the
                        ' offset line end is kept.
                        locationCurve.Intersect(tmpLocationCurve, resultArr1)
                        If resultArr1 IsNot Nothing Then
                            endpt1 = resultArr1(0).XYZPoint
                        Else
                            endpt1 = locationLine_.GetEndPoint(0)
                        End If
                    Else
                        endpt1 = locationLine_.GetEndPoint(0)
                    End If
                    If isTrimNext = True Then
                        Dim tmpLocationCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(segNextEx_.Element)
                        locationCurve.Intersect(tmpLocationCurve, resultArr2)
                        If resultArr2 IsNot Nothing Then
                            endpt2 = resultArr2(0).XYZPoint
                        Else
                            endpt2 = locationLine_.GetEndPoint(1)
                        End If
                    Else
                        endpt2 = locationLine_.GetEndPoint(1)
                    End If

                    locationLine = ComponentFunctionLib.GeometryClass.CreateLine(endpt1, endpt2)
                ElseIf locationCurve.GetType = GetType(Arc) Then
                    locationLine = locationCurve
                End If
                If locationLine Is Nothing Then
                    Continue For
                End If
                Dim startLeveltmp As Autodesk.Revit.DB.Level = Nothing
                Dim endLeveltmp As Autodesk.Revit.DB.Level = Nothing
                Dim startoffsettmp As Double = 0
                Dim endoffsettmp As Double = 0
                ' The start level returned here is used later as the beam's level.
                RevitLibIxreVik.RevitClass.GetWallHeightParameter(doc, walltmp, startLeveltmp, endLeveltmp, startoffsettmp, endoffsettmp)


                '反梁截面高度
                For Each FLData As FLData In FLDatas
                    ' The height is looked up by room name. For '200', Lh becomes 200 / 304.8,
                    ' about 0.656 ft.
                    If room.Parameter(BuiltInParameter.ROOM_NAME).AsString() = FLData.name Then
                        Lh = CDbl(FLData.high) / 304.8
                    End If
                Next

                ' The beam width equals the wall width.
                Lb = walltmp.Width
                Try
                    ' The type is built from the rule currently selected in the AutoFLForm passed
                    ' to Init, using the wall width and Lh as the section sizes.
                    beamtype = ComponentFunctionLib.GeometryClass.NewBeamType(doc, "CX反梁", m_BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).Name, Lb, Lh, False)
                    '2018.08.11图元操作记录增加
                    Call RevitLibIxreVik.RevitDBOClass.AddProperty(beamtype, RevitDBOClass.GetEntity("反梁", doc, Nothing, ""))

                    ' Without a beam type the whole run stops and returns only the beams made so
                    ' far. An exception in the block is recorded as a failure and the wall is
                    ' skipped.
                    If beamtype Is Nothing Then
                        Return piles
                    End If
                Catch ex As Exception
                    Dim crType As New CheckResult
                    crType.FunctionName = "布置反梁"
                    crType.FailReason = "反梁类型获取失败"
                    crType.ProcessingMode = "无法获取反梁类型，请检查反梁规则后重新布置。"
                    crType.ElemID = walltmp.Id.ToString()
                    crs.Add(crType)
                    Continue For
                Finally

                End Try

                Dim point As New Autodesk.Revit.DB.XYZ(0, 0, 0)

                '获取墙上的开洞
                Dim intersectBox As Autodesk.Revit.DB.BoundingBoxXYZ = walltmp.BoundingBox(doc.GetElement(walltmp.OwnerViewId))
                '获取开洞族实例
                Dim openInstnaceList As List(Of Autodesk.Revit.DB.Element) = RevitIntersectClass.GetElementByBoxAndCategory(doc,
                                                                                             Autodesk.Revit.DB.BuiltInCategory.OST_Windows, intersectBox).ToList
                openInstnaceList.AddRange(RevitIntersectClass.GetElementByBoxAndCategory(doc,
                                                                                     Autodesk.Revit.DB.BuiltInCategory.OST_Doors, intersectBox))
                '保存反梁遇到的开洞
                Dim opencurves As New List(Of Autodesk.Revit.DB.Curve)
                Dim opendets As New List(Of Double)

                For Each openInstnace As FamilyInstance In openInstnaceList
                    If openInstnace.Host Is Nothing Then
                        Continue For
                    End If
                    If Not openInstnace.Host.Id.ToString = walltmp.Id.ToString Then
                        Continue For
                    End If

                    Dim opencurve As Curve = Nothing
                    Dim opendet As Double
                    Dim openwidth As Double
                    ComponentFunctionLib.GeometryClass.GetOpeningData(openInstnace, openwidth, opendet)
                    ' The opening is located on the location curve. Its span is then laid out as a
                    ' curve of the opening width, centred on that point.
                    Dim pt As Autodesk.Revit.DB.XYZ = ComponentFunctionLib.GeometryClass.GetOpeningLocation2(doc, openInstnace, locationCurve, 0)

                    If locationCurve.GetType = GetType(Autodesk.Revit.DB.Line) Then
                        ' On a straight wall the span runs half the width each way along the wall
                        ' direction.
                        Dim direct1 As Autodesk.Revit.DB.XYZ = CType(locationCurve, Autodesk.Revit.DB.Line).Direction
                        opencurve = ComponentFunctionLib.GeometryClass.CreateLine(pt - direct1 * openwidth / 2,
                                                                                  pt + direct1 * openwidth / 2)
                    ElseIf locationCurve.GetType = GetType(Arc) Then
                        Dim direc1 As New XYZ(1, 0, 0)
                        Dim direc2 As New XYZ(0, 1, 0)
                        Dim arcTmp As Arc = locationCurve
                        Dim pt1 As XYZ = New XYZ(pt.X, pt.Y, arcTmp.Center.Z)

                        ' The angle of the point from the arc centre is measured from the X axis
                        ' and mapped into the range 0 to 2π. For example, a point straight below
                        ' the centre gives AngleTo = π/2, which becomes 3π/2.
                        Dim localpt As XYZ = pt1 - arcTmp.Center
                        Dim angle As Double = localpt.AngleTo(direc1)
                        If localpt.Y < 0 Then
                            angle = 2 * PI - angle
                        End If

                        ' Half the opening width is turned into an angle by dividing by the
                        ' radius. A 3 ft opening on a 6 ft radius spans 0.25 rad either side of
                        ' its centre.
                        Dim incurvelength As Double = openwidth / 2
                        Dim angleTmp As Double = incurvelength / arcTmp.Radius
                        Dim newarc As Arc = Arc.Create(arcTmp.Center, arcTmp.Radius, angle - angleTmp, angle + angleTmp, direc1, direc2)
                        opencurve = newarc
                    End If
                    If opencurve Is Nothing Then
                        Continue For
                    End If
                    opencurves.Add(opencurve)
                    ' The stored height is the span's base Z plus the offset that GetOpeningData
                    ' returns.
                    opendets.Add(opencurve.GetEndPoint(0).Z + opendet)
                Next

                '开洞信息不全，退出
                If Not opencurves.Count = opendets.Count Then
                    Continue For
                End If

                ' The beam curve is the wall line raised by Lh.
                Dim translatept As New Autodesk.Revit.DB.XYZ(0, 0, Lh)
                Dim light_move As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(translatept)
                Dim curveList As List(Of Curve) = New List(Of Curve)()
                Dim wallLine As Curve = locationLine.CreateTransformed(light_move)

                curveList.Add(wallLine)
                ' The count before cutting, which is 1, is used below to tell whether the cuts
                ' left no piece at all.
                Dim shouldCount As Integer = curveList.Count
                '根据开洞修改反梁长度
                For m As Integer = 0 To opencurves.Count - 1

                    Dim opencurve As Curve = opencurves(m)
                    Dim opendet As Double = opendets(m)
                    ' Each opening end gets a vertical line from just above the span's base up to
                    ' base + offset + Lh − 0.0001 ft. The raised beam curve meets these lines, and
                    ' is cut, only if its height lies within that range.
                    Dim translatept_ As New XYZ(0, 0, opendet - opencurve.GetEndPoint(0).Z + (Lh - 0.0001))
                    Dim light_move_1 As Transform = Transform.CreateTranslation(translatept_)
                    Dim opencurve_ As Curve = opencurve.CreateTransformed(light_move_1)
                    Dim ptline As Line = ComponentFunctionLib.GeometryClass.CreateLine(opencurve.GetEndPoint(0) + New XYZ(0, 0, 0.0001), opencurve_.GetEndPoint(0))
                    Dim ptline1 As Line = ComponentFunctionLib.GeometryClass.CreateLine(opencurve.GetEndPoint(1) + New XYZ(0, 0, 0.0001), opencurve_.GetEndPoint(1))
                    ' When the span runs the same way as the beam curve the lines are passed in
                    ' this order, otherwise they are swapped. This makes the first line the one
                    ' nearer the beam start, so CutCurve keeps the start-to-first piece and the
                    ' second-to-end piece.
                    If (opencurve.GetEndPoint(0) - opencurve.GetEndPoint(1)).Normalize().IsAlmostEqualTo((wallLine.GetEndPoint(0) - wallLine.GetEndPoint(1)).Normalize()) Then
                        CutCurve(ptline, ptline1, curveList)
                    Else
                        CutCurve(ptline1, ptline, curveList)
                    End If

                Next
                ' A failure is recorded when the cuts left fewer pieces than the single starting
                ' curve.
                If Not curveList.Contains(locationCurve) AndAlso shouldCount > curveList.Count Then
                    Dim cr_ As New CheckResult
                    cr_.FunctionName = "布置反梁"
                    cr_.ElemID = walltmp.Id.ToString()
                    cr_.FailReason = "反梁遇门窗洞"
                    cr_.ProcessingMode = "生成反梁长度小于等于门窗洞宽且生成位置被门窗洞占据，请核查模型进行调整后重新布置。"
                    crs.Add(cr_)
                End If

                For n As Integer = 0 To curveList.Count - 1
                    Try
                        Dim existElems As New List(Of Autodesk.Revit.DB.Element)()
                        ' A solid of the beam section, swept along the piece and pointing down, is
                        ' tested against the existing elements whose boxes meet this piece's box.
                        Dim ss As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormCurve(doc, curveList(n), Lb, Lh, New XYZ(0, 0, -1))
                        Dim rec_ As New BoundingBoxXYZ()
                        ComponentFunctionLib.GeometryClass.SetBoundingBoxByCurve(curveList(n), Lb, Lh, rec_, 1)

                        GetAllInterElems(m_listCustomBox, doc, rec_, existElems, False, False, False, False)
                        Dim isCanCreate As Boolean = True
                        For Each elem As Autodesk.Revit.DB.Element In existElems
                            If ComponentFunctionLib.GeometryClass.GetSolidFromInstance(doc, elem) Is Nothing OrElse
                               ComponentFunctionLib.GeometryClass.GetSolidFromInstance(doc, elem).Count = 0 Then
                                Continue For
                            End If
                            Dim tmpsolid As Solid = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(doc, elem)(0)
                            Dim solidcreate As Solid = Nothing
                            solidcreate = BooleanOperationsUtils.ExecuteBooleanOperation(tmpsolid, ss, BooleanOperationsType.Intersect)
                            If solidcreate Is Nothing Then
                                Continue For
                            End If
                            ' An element counts as a duplicate when more than a third of its
                            ' volume lies inside the new beam. For a 0.9 ft³ element, an overlap
                            ' of 0.31 ft³ is enough.
                            If solidcreate.Volume > tmpsolid.Volume / 3 Then
                                If canCover = True Then
                                    If Not m_DelElemIds.Contains(elem.Id.IntegerValue) Then
                                        m_DelElemIds.Add(elem.Id.IntegerValue)
                                    End If
                                Else
                                    ' Without canCover, the first blocking element ends the check
                                    ' and the piece is skipped.
                                    isCanCreate = False
                                    Dim cr As New CheckResult
                                    cr.FunctionName = "布置反梁"
                                    cr.FailReason = "重复布置反梁"
                                    cr.ProcessingMode = "生成位置已布置反梁，不再布置新反梁，请核查调整模型后重新布置。"
                                    cr.ElemID = walltmp.Id.ToString()
                                    crs.Add(cr)
                                    Exit For
                                End If
                            End If

                        Next
                        If isCanCreate = True Then
                            ' The beam is placed on the start level read from
                            ' GetWallHeightParameter.
                            Dim id As ElementId = ComponentFunctionLib.GeometryClass.NewBeam(doc, beamtype, curveList(n), startLeveltmp)
                            Dim pile As Autodesk.Revit.DB.Element = doc.GetElement(id)
                            Dim rec As BoundingBoxXYZ = rec_

                            If rec Is Nothing Then
                                Continue For
                            End If

                            ' The box is rounded to 5 decimals, like the bounds in
                            ' GetAllInterElems, and appended so that later pieces and walls are
                            ' tested against this beam.
                            Dim myBox As New CustomBox
                            myBox.ID = id.IntegerValue
                            myBox.X1 = Math.Round(rec.Min.X, 5)
                            myBox.X2 = Math.Round(rec.Max.X, 5)
                            myBox.Y1 = Math.Round(rec.Min.Y, 5)
                            myBox.Y2 = Math.Round(rec.Max.Y, 5)
                            myBox.Z1 = Math.Round(rec.Min.Z, 5)
                            myBox.Z2 = Math.Round(rec.Max.Z, 5)
                            m_listCustomBox.Add(myBox)
                            piles.Add(pile)

                        End If
                    Catch ex As Exception
                        ' Any error while testing or creating a piece records a failure for the
                        ' wall, and the loop moves on to the next piece.
                        Dim crBeam As New CheckResult
                        crBeam.FunctionName = "布置反梁"
                        crBeam.FailReason = "反梁生成失败"
                        crBeam.ProcessingMode = "反梁生成失败，请核查模型进行调整后重新布置。"
                        crBeam.ElemID = walltmp.Id.ToString()
                        crs.Add(crBeam)
                    Finally

                    End Try
                Next

            Next

        Next
        Finally
        ' The Finally block also runs on the early Return when no beam type is made, so the
        ' progress window is closed in that case too.
        If formProgress IsNot Nothing Then
            formProgress.EndProgress()
        End If
        End Try


        Return piles
    End Function

    ''' <summary>
    ''' Adds to colInterElems the element for each box in boxList that overlaps box1 grown by a
    ''' margin on each axis. Nothing is added when boxList is empty or box1 is Nothing.
    ''' </summary>
    Public Sub GetAllInterElems(boxList As List(Of CustomBox), doc As Document, box1 As Autodesk.Revit.DB.BoundingBoxXYZ, ByRef colInterElems As List(Of Autodesk.Revit.DB.Element), Optional IsLineDecorate As Boolean = False, Optional IsAreaDecorate As Boolean = False, Optional IsBasics As Boolean = False, Optional IsTP As Boolean = False)
        If boxList Is Nothing OrElse boxList.Count = 0 Then
            Return
        End If
        If box1 Is Nothing Then
            Return
        End If

        ' The default margin is 10/304.8 ft, i.e. 10 mm, on all axes. The flags below replace it,
        ' and later flags win over earlier ones: IsBasics uses no XY margin, IsLineDecorate 500 mm
        ' in XY, IsAreaDecorate 5 mm in XY and 60 mm in Z, and IsTP 5 mm in XY with 600 mm below
        ' and 60 mm above.
        Dim ex As Double = Math.Round(box1.Min.X - 10 / 304.8 * 1, 5)
        Dim ey As Double = Math.Round(box1.Max.X + 10 / 304.8 * 1, 5)
        Dim ez As Double = Math.Round(box1.Min.Y - 10 / 304.8 * 1, 5)
        Dim fa As Double = Math.Round(box1.Max.Y + 10 / 304.8 * 1, 5)
        Dim fb As Double = Math.Round(box1.Min.Z - 10 / 304.8 * 1, 5)
        Dim fc As Double = Math.Round(box1.Max.Z + 10 / 304.8 * 1, 5)
        If IsBasics Then
            ex = Math.Round(box1.Min.X, 5)
            ey = Math.Round(box1.Max.X, 5)
            ez = Math.Round(box1.Min.Y, 5)
            fa = Math.Round(box1.Max.Y, 5)
            fb = Math.Round(box1.Min.Z - 10 / 304.8 * 1, 5)
            fc = Math.Round(box1.Max.Z + 10 / 304.8 * 1, 5)
        End If
        If IsLineDecorate Then
            ex = Math.Round(box1.Min.X - 10 / 304.8 * 50, 5)
            ey = Math.Round(box1.Max.X + 10 / 304.8 * 50, 5)
            ez = Math.Round(box1.Min.Y - 10 / 304.8 * 50, 5)
            fa = Math.Round(box1.Max.Y + 10 / 304.8 * 50, 5)
            fb = Math.Round(box1.Min.Z - 10 / 304.8 * 1, 5)
            fc = Math.Round(box1.Max.Z + 10 / 304.8 * 1, 5)
        End If
        If IsAreaDecorate Then
            ex = Math.Round(box1.Min.X - 10 / 304.8 * 0.5, 5)
            ey = Math.Round(box1.Max.X + 10 / 304.8 * 0.5, 5)
            ez = Math.Round(box1.Min.Y - 10 / 304.8 * 0.5, 5)
            fa = Math.Round(box1.Max.Y + 10 / 304.8 * 0.5, 5)
            fb = Math.Round(box1.Min.Z - 10 / 304.8 * 6, 5)
            fc = Math.Round(box1.Max.Z + 10 / 304.8 * 6, 5)
        End If
        If IsTP Then
            ex = Math.Round(box1.Min.X - 10 / 304.8 * 0.5, 5)
            ey = Math.Round(box1.Max.X + 10 / 304.8 * 0.5, 5)
            ez = Math.Round(box1.Min.Y - 10 / 304.8 * 0.5, 5)
            fa = Math.Round(box1.Max.Y + 10 / 304.8 * 0.5, 5)
            fb = Math.Round(box1.Min.Z - 10 / 304.8 * 60, 5)
            fc = Math.Round(box1.Max.Z + 10 / 304.8 * 6, 5)
        End If

        ' An axis overlaps when either end of the box lies in the range, when the box spans the
        ' whole range, or when an end is within 0.001 ft of a range end. All three axes must
        ' overlap.
        Dim collect1 = From x In boxList
                    Where ((x.X1 >= ex And x.X1 <= ey) OrElse
                            (x.X2 >= ex And x.X2 <= ey) OrElse
                            (x.X1 < ex And x.X2 > ey) OrElse
                            (Math.Abs(x.X1 - ex) < 0.001) OrElse
                            (Math.Abs(x.X1 - ey) < 0.001) OrElse
                            (Math.Abs(x.X2 - ex) < 0.001) OrElse
                            (Math.Abs(x.X2 - ey) < 0.001)) And
                           ((x.Y1 >= ez And x.Y1 <= fa) OrElse
                            (x.Y2 >= ez And x.Y2 <= fa) OrElse
                            (x.Y1 < ez And x.Y2 > fa) OrElse
                            (Math.Abs(x.Y1 - ez) < 0.001) OrElse
                            (Math.Abs(x.Y1 - fa) < 0.001) OrElse
                            (Math.Abs(x.Y2 - ez) < 0.001) OrElse
                            (Math.Abs(x.Y2 - fa) < 0.001)) And
                           ((x.Z1 >= fb And x.Z1 <= fc) OrElse
                            (x.Z2 >= fb And x.Z2 <= fc) OrElse
                            (x.Z1 < fb And x.Z2 > fc) OrElse
                            (Math.Abs(x.Z1 - fb) < 0.001) OrElse
                            (Math.Abs(x.Z1 - fc) < 0.001) OrElse
                            (Math.Abs(x.Z2 - fb) < 0.001) OrElse
                            (Math.Abs(x.Z2 - fc) < 0.001))


        For Each customBox As CustomBox In collect1
            colInterElems.Add(doc.GetElement(New ElementId(customBox.ID)))
        Next
    End Sub

    ''' <summary>
    ''' Finds the first curve in curves that both lines intersect and splits it into a piece from
    ''' its start to the first intersection and a piece from the second intersection to its end,
    ''' dropping the middle. Curves met by neither line, or by only one, are left as they are.
    ''' </summary>
    Private Sub CutCurve(line1 As Line, line2 As Line, ByRef curves As List(Of Curve))
        For Each curve1 As Curve In curves
            Dim resultArr1 As IntersectionResultArray = Nothing
            Dim resultArr2 As IntersectionResultArray = Nothing
            curve1.Intersect(line1, resultArr1)
            curve1.Intersect(line2, resultArr2)
            If Not resultArr1 Is Nothing AndAlso Not resultArr2 Is Nothing Then
                ' Removing from the list being enumerated is why each branch returns straight
                ' afterwards. Continuing the For Each would throw, because the list has changed.
                curves.Remove(curve1)
                If curve1.GetType = GetType(Autodesk.Revit.DB.Line) Then
                    Dim line_new1 As Autodesk.Revit.DB.Line = ComponentFunctionLib.GeometryClass.CreateLine(curve1.GetEndPoint(0), resultArr1(0).XYZPoint)
                    Dim line_new2 As Autodesk.Revit.DB.Line = ComponentFunctionLib.GeometryClass.CreateLine(resultArr2(0).XYZPoint, curve1.GetEndPoint(1))
                    ' A piece for which CreateLine gives Nothing is left out.
                    If Not line_new1 Is Nothing OrElse Not line_new2 Is Nothing Then
                        If Not line_new1 Is Nothing Then
                            curves.Add(line_new1)
                        End If
                        If Not line_new2 Is Nothing Then
                            curves.Add(line_new2)
                        End If
                    End If
                    Return
                ElseIf curve1.GetType = GetType(Arc) Then
                    Dim arc1 As Arc = TryCast(curve1, Arc)
                    Dim endpara1 As Double = arc1.GetEndParameter(0)
                    Dim endpara2 As Double = arc1.GetEndParameter(1)
                    Dim angle1 As Double = 0
                    Dim angle2 As Double = 0

                    ' The arc's start parameter plus the angle from the start point to the first
                    ' intersection gives the end of the first piece.
                    Dim div As XYZ = curve1.GetEndPoint(0) - arc1.Center
                    Dim div1 As XYZ = resultArr1(0).XYZPoint - arc1.Center
                    Dim angle11 As Double = div.AngleTo(div1)
                    ' AngleTo returns a value from 0 to π. So when the turn from start to
                    ' intersection points away from the arc's normal (an angle over 0.1 rad), the
                    ' sweep is taken as 2π minus that angle: 90° the wrong way becomes 270°.
                    If div.CrossProduct(div1).AngleTo(arc1.XDirection.CrossProduct(arc1.YDirection)) > 0.1 Then
                        angle11 = 2 * PI - angle11
                    End If

                    angle1 = endpara1 + angle11
                    Dim arc_new1 As Arc = Arc.Create(arc1.Center, arc1.Radius, endpara1, endpara1 + angle11, arc1.XDirection, arc1.YDirection)
                    ' The second piece is measured backwards from the arc end to the second
                    ' intersection, running from endpara2 − angle22 to endpara2.
                    div = resultArr2(0).XYZPoint - arc1.Center
                    div1 = curve1.GetEndPoint(1) - arc1.Center
                    Dim angle22 As Double = div.AngleTo(div1)
                    If div.CrossProduct(div1).AngleTo(arc1.XDirection.CrossProduct(arc1.YDirection)) > 0.1 Then
                        angle22 = 2 * PI - angle22
                    End If
                    angle2 = endpara2 - angle22
                    Dim arc_new2 As Arc = Arc.Create(arc1.Center, arc1.Radius, endpara2 - angle22, endpara2, arc1.XDirection, arc1.YDirection)
                    If Not arc_new1 Is Nothing OrElse Not arc_new2 Is Nothing Then
                        If Not arc_new1 Is Nothing Then
                            curves.Add(arc_new1)
                        End If
                        If Not arc_new2 Is Nothing Then
                            curves.Add(arc_new2)
                        End If
                    End If
                    Return
                End If
            End If
        Next
    End Sub

    Private Sub TypeGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellEnter
        ' Remembers the cell's value on entry so that CellValueChanged can restore it on
        ' rejection. An empty cell is remembered as empty text.
        If Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
            Me.m_oldValue = ""
        Else
            Me.m_oldValue = Me.TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        End If

    End Sub

    ''' <summary>
    ''' One saved beam height per room name. high holds millimetre text, and an empty value means no
    ''' height.
    ''' </summary>
    Public Class FLData
        Public name As String = ""
        Public high As String = ""

    End Class

    ''' <summary>
    ''' Replaces the contents of fl_autodata. All rows are deleted, then one row is inserted per
    ''' FLData with a non-empty height, binding the name and height to the two placeholders in
    ''' order.
    ''' </summary>
    Private Sub setRule()
        Dim strUpdate As String

        strUpdate = "delete from fl_autodata"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(strUpdate, True, "", CommandType.Text)

        For Each FLData As FLData In FLDatas
            If FLData.high = "" Then
                Continue For
            End If
            strUpdate = "insert into fl_autodata (ElemName,High) values(?,?)"
            g_db.SqlParameters.Clear()

            g_db.SqlParameters.Add(FLData.name.ToString, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(FLData.high.ToString, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strUpdate, True, "", CommandType.Text)

        Next
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If TypeGrid.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Offers each grid row's room name in a tree. On OK, the text box value is written into
        ' the height cell of every checked name.
        Dim updateFrm As New UpdateFlData()
        updateFrm.TreeView1.Nodes(0).Expand()

        For i As Integer = 0 To TypeGrid.Rows.Count - 1
            Dim node As TreeNode = updateFrm.TreeView1.Nodes(0).Nodes.Add(TypeGrid.Rows(i).Cells(1).Value.ToString())
        Next

        If updateFrm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim builtList As New List(Of String)

            For Each node As TreeNode In updateFrm.TreeView1.Nodes(0).Nodes
                If node.Checked = True Then
                    builtList.Add(node.Text)
                End If
            Next

            ' Each write fires CellValueChanged, which puts back m_oldValue when the value is
            ' rejected. So m_oldValue is set to the row's current height before each write, and
            ' the original value is restored afterwards.
            Dim savedOldValue As String = m_oldValue
            For i As Integer = 0 To TypeGrid.Rows.Count - 1
                Dim rowName As String = TypeGrid.Rows(i).Cells(1).Value.ToString()
                If builtList.Contains(rowName) Then
                    If TypeGrid.Rows(i).Cells(2).Value Is Nothing Then
                        m_oldValue = ""
                    Else
                        m_oldValue = TypeGrid.Rows(i).Cells(2).Value.ToString()
                    End If
                    TypeGrid.Rows(i).Cells(2).Value = updateFrm.TextBox1.Text
                End If
            Next
            m_oldValue = savedOldValue

        End If
        updateFrm.Dispose()
    End Sub
End Class
