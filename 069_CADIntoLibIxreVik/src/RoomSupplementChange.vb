' Converts enclosed regions of the active plan view into Revit rooms, chosen by one picked point
' or by a window, then names and tags them from CAD text. Both pick handlers follow the same
' sequence. They prepare the view, record the rooms already at the pick through the RoomChange
' host in changle, let NewRooms2 create rooms in the enclosed regions, keep only the rooms
' matching the pick, and delete the rest through DelList. Names come from the combo box text or,
' in auto mode, from keyword-filtered CAD text whose box centre lies inside the room; a room
' holding several texts is copied once per extra text. Box picks also collect naming issues in
' mReFailList and show them in InspectForm.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CadLib.CAD数据
Imports FuncIxreVik
Imports GraphicsMathLib
Imports Autodesk.Revit.UI.Selection
Imports RevitLibIxreVik
Imports CadLib
Imports BaseControlLib


''' <summary>
''' Form whose pick handlers are called through BaseFormInterFace and whose text picking runs
''' through IModelChangeUpdata.ChangeModel; on close it hands the handler form back to changle.
''' </summary>
Public Class RoomSupplementChange
    Implements BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' RoomChange host that supplies room lookups, room outlines, CAD text and the view name; every
    ''' handler dereferences it, so it must be set before the form is used.
    ''' </summary>
    Public changle As RoomChange = Nothing
    Public cbChangeNoNameRoom As Boolean = False

    ''' <summary>
    ''' Naming issues from the last conversion; cleared at the start of each naming pass and, after
    ''' a box pick, passed to InspectForm when not empty.
    ''' </summary>
    Public mReFailList As List(Of InspectClass) = New List(Of InspectClass)
    ''' <summary>
    '''   要删除的元素
    ''' </summary>
    ''' <remarks></remarks>
    Public DelList As List(Of Autodesk.Revit.DB.ElementId) = New List(Of ElementId)
    ''' <summary>
    ''' Keywords for auto naming: a CAD text survives the filter only if its string contains at
    ''' least one entry, so an empty list discards every text.
    ''' </summary>
    Public RoomNamelist As List(Of String) = New List(Of String)


    ''' <summary>
    ''' Name reported to the host; the same string is passed as the list type when InspectForm is
    ''' opened after a box pick.
    ''' </summary>
    Public ReadOnly Property ClassName As String Implements FuncIxreVik.BaseFormInterFace.ClassName
        Get
            Return "房间"
        End Get
    End Property

    Public Sub FormReLoad() Implements FuncIxreVik.BaseFormInterFace.FormReLoad
    End Sub

    '拾取状态将所在的组合进行转化,单选转化
    Public Sub PickPointChange(pickPoint As Autodesk.Revit.DB.XYZ) Implements BaseFormInterFace.PickPointChange
        ' Stays Nothing unless a newly created room encloses the pick point; Nothing later stops
        ' the naming with a message.
        Dim selRoom As Room = Nothing
        '获取cad单个图元信息
        Dim pickAutodeskPoint As CadLib.PointDouble = New PointDouble(pickPoint.X * 304.8, pickPoint.Y * 304.8)  '从内部到外部单位的转换
        ' One Transaction object is reused for every step below, each started and then committed
        ' or rolled back before the next Start.
        Dim tran As Transaction = New Transaction(PubModule.m_doc, "房间转化")

        Try
            tran.Start()
            ' Prepares the active plan view with RoomChange.sectioning and makes rooms and three
            ' more categories visible; a failure rolls back only these view changes and the
            ' conversion goes on.
            RoomChange.sectioning(PubModule.m_doc, CType(PubModule.m_doc.ActiveView, ViewPlan), 2100, 0, False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(BuiltInCategory.OST_Rooms), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000551, BuiltInCategory)), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000161, BuiltInCategory)), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000162, BuiltInCategory)), False)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try

        '获取点选所在的房间
        Dim roomlist As List(Of Element) = changle.GetRoomListByPt(pickAutodeskPoint)
        ' A fresh dictionary for each pick, so groups from an earlier conversion do not carry
        ' over; GetSameRoomDic fills it from the rooms found at the pick point.
        changle.BeforeRoomGroup = New Dictionary(Of GraphicsBlock, List(Of Element))()
        changle.GetSameRoomDic(roomlist, changle.BeforeRoomGroup)
        Try
            tran.Start()
            RevitDwgClass.SetSelectedDwgVisible(False) '隐藏选中的cad图层
            CADConvertEventHandler.SetSelectedLayerVisible(True)
            ' NewRooms2 places a room in each enclosed region it finds on the active view's level;
            ' all new ids are queued in DelList so that only the picked one survives.
            DelList.AddRange(PubModule.m_doc.Create.NewRooms2(PubModule.m_doc.ActiveView.GenLevel))
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try
        '成功之后进行Recover
        Dim i As Integer = 0
        Dim delRoom As Room = Nothing
        Dim RoomEleList As List(Of Element) = New List(Of Element)
        ' Scans the new rooms for one whose outline contains the pick point; rooms for which
        ' GetRoomGraphicsBlock returns Nothing are skipped. The first match is kept, taken out of
        ' DelList and ends the scan, so at most one room survives.
        While i < DelList.Count
            delRoom = PubModule.m_doc.GetElement(DelList(i))
            Dim roomBlocks() As GraphicsBlock = changle.GetRoomGraphicsBlock(delRoom)
            If roomBlocks Is Nothing Then
                i += 1
                Continue While
            End If
            Dim RoomGraphyBlock As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomBlocks)

            If GraphicsMathLib.OverlayClass.IsPointInGraphy(RoomGraphyBlock, pickAutodeskPoint) Then '单个房间转化的东西
                selRoom = delRoom
                Dim FliterroomList As IList(Of Element) = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
                ' Looks for a tag of this room in the active view; when none exists one is placed
                ' at the room's location point, so the later tag-type change has a tag to find.
                RoomEleList = FliterroomList.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).Where(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = delRoom.Id.IntegerValue).ToList()
                If RoomEleList.Count = 0 Then
                    Dim B As LinkElementId = New LinkElementId(delRoom.Id)
                    Dim locationRoom As Location = delRoom.Location
                    Dim locationPlace As LocationPoint = TryCast(locationRoom, LocationPoint)
                    Dim placeactive As XYZ = locationPlace.Point
                    Dim UV As UV = New UV(placeactive.X, placeactive.Y)
                    Dim createRoomTag As RoomTag = FuncIxreVik.PubModule.doc.Create.NewRoomTag(B, UV, PubModule.m_doc.ActiveView.Id)
                End If
                DelList.RemoveAt(i) '不删除在Cad图层中的房间
                Exit While
            Else
                i += 1
            End If
        End While

        ' Deletes every other new room; each delete has its own Try so one failing id does not
        ' stop the rest, and DelList is emptied for the next pick.
        Try '提交事务
            tran.Start()
            If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                For Each Id As ElementId In DelList
                    Try
                        PubModule.m_doc.Delete(Id)
                    Catch ex As Exception

                    End Try
                Next
                DelList.Clear()
            End If
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.Message + ex.StackTrace)
        End Try


        ' No new room enclosed the point, for example because walls or separation lines leave the
        ' region open, so nothing is named.
        If selRoom Is Nothing Then
            MsgBox("所点选位置无法产生闭合边界，请确认墙体及分隔线的位置后，再重新转化。", vbInformation, "提示")
            Return
        End If
        '文字命名

        Dim roomnames As Collection = New Collection
        ' Collects CAD text blocks into a 1-based VB Collection that the keyword filter and the
        ' inside test below both shrink.
        changle.GetRoomNames(roomnames, False)
        mReFailList.Clear()
        Dim RoomEleCategory As IList(Of Element) = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
        ' Tags of the active view after the tag step, searched by room id below.
        RoomEleList = RoomEleCategory.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList()
        ' The combo box text picks the mode: the literal "自动识别" selects auto naming, and any other
        ' text becomes the room name as typed.
        Dim revitRoomName As String = cb_RoomName.Text.Trim(" ")
        '这里是真正的转化时刻（理论需要Transaction）
        Dim RevitRoomList As List(Of Autodesk.Revit.DB.Architecture.Room) = New List(Of Autodesk.Revit.DB.Architecture.Room)()
        ' Holds the kept room plus any copies made for extra texts; all of them go to DelSamGraEle
        ' at the end.
        RevitRoomList.Add(selRoom)
        If revitRoomName = "自动识别" Then
            ' Keeps only texts that contain a RoomNamelist keyword. Remove shifts later items
            ' down, so i advances only past a kept item, and the GoTo works as a continue for the
            ' outer loop.
            i = 1
            While Not (i > roomnames.Count)
                Dim Cadtext As TextObjectBlock = roomnames(i)
                For Each RoomName In RoomNamelist
                    If Cadtext.TextStr.Contains(RoomName) Then
                        i += 1
                        GoTo lab1
                    End If
                Next

                roomnames.Remove(i)
lab1:
            End While


            ' Rebuilds the room outline and moves each remaining text whose bounding-box centre
            ' falls inside it into newTextList. Taken texts leave roomnames, so i again advances
            ' only on a miss. Example: a text box spanning X 1000–2000 and Y 500–700 is tested at
            ' (1500, 600).
            Dim roombox = changle.GetRoomGraphicsBlock(selRoom)
            Dim roomGraphicsBlock As CadLib.GraphicsBlock() = roombox
            Dim roomGraphy As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomGraphicsBlock)
            i = 1
            Dim newTextList As List(Of TextObjectBlock) = New List(Of TextObjectBlock)
            While Not (i > roomnames.Count)
                Dim textBlock As TextObjectBlock = roomnames(i)   '房间名称
                If GraphicsMathLib.OverlayClass.IsPointInGraphy(roomGraphy, New PointDouble((textBlock.DblMbr.XMin + textBlock.DblMbr.XMax) / 2, (textBlock.DblMbr.YMin + textBlock.DblMbr.YMax) / 2)) Then
                    newTextList.Add(textBlock)
                    roomnames.Remove(i)
                Else
                    i += 1
                End If

            End While

            '创建标记，进行赋值
            Try
                tran.Start()
                ' Tags are retyped to the first symbol of this family, so GetFamily has to find it
                ' with at least one symbol.
                Dim RoomFamily As Family = CreateDetailElement.GetFamily(PubModule.m_doc, "房间转化标记-橄榄绿-2.5-黑体")
                Dim RoomSymbolList As List(Of Element) = RevitVersionClass.GetFamilySymbols(RoomFamily)
                ' One text inside: it becomes the room name, trimmed of spaces.
                If newTextList.Count = 1 Then
                    selRoom.Name = newTextList(0).TextStr.Trim(" ")
                    Dim RoomTag_ As Element = RoomEleList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = selRoom.Id.IntegerValue)
                    RoomTag_.ChangeTypeId(RoomSymbolList(0).Id)
                ElseIf newTextList.Count > 1 Then
                    For l As Integer = 0 To newTextList.Count - 1
                        If (l = 0) Then
                            ' CAD millimetres back to feet: a centre X of 1500 becomes 1500 /
                            ' 304.8 ≈ 4.92 ft, while Z keeps the room's own height.
                            CType(selRoom.Location, LocationPoint).Point = New XYZ(((newTextList(l).DblMbr.XMax + newTextList(l).DblMbr.XMin) / 2) / 304.8, ((newTextList(l).DblMbr.YMax + newTextList(l).DblMbr.YMin) / 2) / 304.8, CType(selRoom.Location, LocationPoint).Point.Z)
                            Dim RoomTag_ As Element = RoomEleList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = selRoom.Id.IntegerValue)
                            If RoomTag_ IsNot Nothing Then
                                RoomTag_.ChangeTypeId(RoomSymbolList(0).Id)
                                CType(RoomTag_.Location, LocationPoint).Point = New XYZ(((newTextList(l).DblMbr.XMax + newTextList(l).DblMbr.XMin) / 2) / 304.8, ((newTextList(l).DblMbr.YMax + newTextList(l).DblMbr.YMin) / 2) / 304.8, CType(selRoom.Location, LocationPoint).Point.Z)
                            End If
                            selRoom.Name = newTextList(l).TextStr.Trim(" ")
                        Else
                            ' CopyElement with a zero vector duplicates the room in place; the
                            ' first returned id is the copy.
                            Dim eleList As ICollection(Of ElementId) = ElementTransformUtils.CopyElement(PubModule.m_doc, selRoom.Id, New XYZ(0, 0, 0))
                            Dim newroom As Room = PubModule.m_doc.GetElement(eleList(0))
                            CType(newroom.Location, LocationPoint).Point = New XYZ(((newTextList(l).DblMbr.XMax + newTextList(l).DblMbr.XMin) / 2) / 304.8, ((newTextList(l).DblMbr.YMax + newTextList(l).DblMbr.YMin) / 2) / 304.8, CType(selRoom.Location, LocationPoint).Point.Z)
                            newroom.Name = newTextList(l).TextStr.Trim(" ")
                            Dim roomTag1 As Autodesk.Revit.DB.Architecture.RoomTag = PubModule.m_doc.Create.NewRoomTag(New LinkElementId(newroom.Id), New UV(((newTextList(l).DblMbr.XMax + newTextList(l).DblMbr.XMin) / 2) / 304.8, ((newTextList(l).DblMbr.YMax + newTextList(l).DblMbr.YMin) / 2) / 304.8), PubModule.m_doc.ActiveView.Id)
                            roomTag1.ChangeTypeId(RoomSymbolList(0).Id)

                            RevitRoomList.Add(newroom)
                        End If
                    Next
                Else

                    ' No text inside: the room keeps its current name and only its tag is retyped.
                    Dim RoomTag_ As Element = RoomEleList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = selRoom.Id.IntegerValue)
                    RoomTag_.ChangeTypeId(RoomSymbolList(0).Id)
                End If

                Try
                    ' Visibility is reapplied in its own Try so a failure here does not roll back
                    ' the naming.
                    RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(BuiltInCategory.OST_Rooms), False)
                    RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000551, BuiltInCategory)), False)
                    RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000161, BuiltInCategory)), False)
                    RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000162, BuiltInCategory)), False)
                Catch ex As Exception

                End Try
                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
            End Try
        Else
            Try
                tran.Start()
                Dim RoomFamily As Family = CreateDetailElement.GetFamily(PubModule.m_doc, "房间转化标记-橄榄绿-2.5-黑体")
                Dim RoomSymbolList As List(Of Element) = RevitVersionClass.GetFamilySymbols(RoomFamily)
                ' Manual mode: the tag is retyped and the room takes the trimmed combo box text.
                Dim RoomTag_ As Element = RoomEleList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = selRoom.Id.IntegerValue)
                RoomTag_.ChangeTypeId(RoomSymbolList(0).Id)
                selRoom.Name = cb_RoomName.Text.Trim(" ")

                Try
                    RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(BuiltInCategory.OST_Rooms), False)
                    RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000551, BuiltInCategory)), False)
                    RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000161, BuiltInCategory)), False)
                    RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000162, BuiltInCategory)), False)
                Catch ex As Exception

                End Try


                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
            End Try
        End If


        ' Tags are collected again because naming may have added tags for copied rooms.
        RoomEleCategory = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
        RoomEleList = RoomEleCategory.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList()
        '进行去除多余的Room标记
        Try
            tran.Start()
            ' Runs last, after all tags exist, in its own transaction; a failure rolls back only
            ' this step.
            changle.DelSamGraEle(RevitRoomList, RoomEleList, mReFailList, True)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try
    End Sub

    '窗选状态将所选的组合进行转化
    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' A box whose corners lie less than 1 apart by CalcDistance, such as a click without a
        ' drag, is ignored.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Return
        End If
        ' The marquee progress is closed in the Finally below, whatever happens inside.
        Progress.MarqueeProgress.Start()
        Try
        Progress.MarqueeProgress.SetTipInfo("正在进行房间转化")
        ' The box diagonal is turned into CAD geometry, and its bounding rectangle mbr serves as
        ' the selection window in CAD units.
        Dim tmpL As Line = Line.CreateBound(pickBox.Min(), pickBox.Max())
        Dim Graphy As GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByElem(tmpL)
        Dim mbr As MBRDoubleVar = Graphy.DblMbr

        '将窗选内的房间单选转化
        Dim tran As Transaction = New Transaction(PubModule.m_doc, "房间转化")

        Try
            tran.Start()
            RoomChange.sectioning(PubModule.m_doc, CType(PubModule.m_doc.ActiveView, ViewPlan), 2100, 0, False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(BuiltInCategory.OST_Rooms), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000551, BuiltInCategory)), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000161, BuiltInCategory)), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000162, BuiltInCategory)), False)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try

        '获取窗选的房间
        Dim roomlist As List(Of Element) = changle.GetRoomDicByBox(mbr)
        ' As in the point pick, a fresh group dictionary is filled, here from the rooms found
        ' inside the window.
        changle.BeforeRoomGroup = New Dictionary(Of GraphicsBlock, List(Of Element))()
        changle.GetSameRoomDic(roomlist, changle.BeforeRoomGroup)

        ' Closed rectangle with the first corner repeated. Example: mbr 0–5000 by 0–3000 gives
        ' (0,0), (0,3000), (5000,3000), (5000,0), (0,0).
        Dim cadgraphyblock() As PointDouble = {New PointDouble(mbr.XMin, mbr.YMin), New PointDouble(mbr.XMin, mbr.YMax), New PointDouble(mbr.XMax, mbr.YMax), New PointDouble(mbr.XMax, mbr.YMin), New PointDouble(mbr.XMin, mbr.YMin)}
        Dim newGraphy As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(cadgraphyblock.ToArray())
        Try
            tran.Start()
            ' Unlike the point pick, a failure to create rooms is shown to the user.
            DelList.AddRange(PubModule.m_doc.Create.NewRooms2(PubModule.m_doc.ActiveView.GenLevel))
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.Message + ex.StackTrace)
        End Try
        '成功之后进行Recover
        Dim i As Integer = 0
        Dim DelRoomTag As Room = Nothing
        Dim Revitroomlist As List(Of Room) = New List(Of Room)
        Dim DelRoomList As List(Of Element) = New List(Of Element)
        ' Keeps every new room whose outline lies fully inside the window, not only the first.
        ' After RemoveAt the next id shifts into slot i, so i is not advanced on a match.
        While i < DelList.Count
            DelRoomTag = PubModule.m_doc.GetElement(DelList(i))
            Dim roomBlocks() As GraphicsBlock = changle.GetRoomGraphicsBlock(DelRoomTag)
            If roomBlocks Is Nothing Then
                i += 1
                Continue While
            End If
            Dim DelRoomGraphyBlock As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomBlocks)
            If GraphicsMathLib.LayerObjectClass.IsFullContain(newGraphy, DelRoomGraphyBlock) Then  '单个房间转化的东西
                Dim FliterroomList As IList(Of Element) = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
                DelRoomList = FliterroomList.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).Where(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = DelRoomTag.Id.IntegerValue).ToList()
                If DelRoomList.Count = 0 Then
                    Dim B As LinkElementId = New LinkElementId(DelRoomTag.Id)
                    Dim locationRoom As Location = DelRoomTag.Location
                    Dim locationPlace As LocationPoint = TryCast(locationRoom, LocationPoint)
                    Dim placeactive As XYZ = locationPlace.Point
                    Dim UV As UV = New UV(placeactive.X, placeactive.Y)
                    ' The missing tag is created in its own short transaction, one per room that
                    ' lacks a tag in the active view.
                    tran.Start()
                    Dim createRoomTag As RoomTag = FuncIxreVik.PubModule.doc.Create.NewRoomTag(B, UV, PubModule.m_doc.ActiveView.Id)
                    tran.Commit()
                End If
                Revitroomlist.Add(DelRoomTag)
                DelList.RemoveAt(i)    '不删除在Cad图层中的房间

            Else
                i += 1
            End If
        End While

        ' As in the point pick, the remaining rooms are deleted one by one and DelList is emptied.
        Try '提交事务
            tran.Start()
            If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                For Each Id As ElementId In DelList
                    Try
                        PubModule.m_doc.Delete(Id)
                    Catch ex As Exception

                    End Try
                Next
                DelList.Clear()
            End If
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.Message + ex.StackTrace)
        End Try

        '文字命名
        Dim roomnames As Collection = New Collection
        ' Texts are gathered once and shared by all rooms in the loop: a text placed in one room
        ' is removed and cannot name a later room.
        changle.GetRoomNames(roomnames, False)
        mReFailList.Clear()
        Dim revitRoomName As String = cb_RoomName.Text.Trim(" ")
        Dim FliterroomList1 As IList(Of Element) = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
        DelRoomList = FliterroomList1.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList()

        ' Starts with the kept rooms and gains each copy made for extra texts, for the final
        ' DelSamGraEle pass.
        Dim newrevitroomlist As List(Of Room) = New List(Of Room)
        newrevitroomlist.AddRange(Revitroomlist)
        ' Each room is named in its own transaction, so a failure rolls back only that room.
        For Each curRoom As Room In Revitroomlist
            '文字命名

            If revitRoomName = "自动识别" Then
                ' The keyword filter runs again for every room; after the first pass it removes
                ' nothing more.
                i = 1
                While Not (i > roomnames.Count)
                    Dim Cadtext As TextObjectBlock = roomnames(i)
                    For Each RoomName In RoomNamelist
                        If Cadtext.TextStr.Contains(RoomName) Then
                            i += 1
                            GoTo lab1
                        End If
                    Next

                    roomnames.Remove(i)
lab1:
                End While

                Dim roombox = changle.GetRoomGraphicsBlock(curRoom)
                Dim roomGraphicsBlock As CadLib.GraphicsBlock() = roombox
                Dim roomGraphy As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomGraphicsBlock)
                i = 1
                Dim newTextList As List(Of TextObjectBlock) = New List(Of TextObjectBlock)
                While Not (i > roomnames.Count)
                    Dim textBlock As TextObjectBlock = roomnames(i)   '房间名称
                    If GraphicsMathLib.OverlayClass.IsPointInGraphy(roomGraphy, New PointDouble((textBlock.DblMbr.XMin + textBlock.DblMbr.XMax) / 2, (textBlock.DblMbr.YMin + textBlock.DblMbr.YMax) / 2)) Then
                        newTextList.Add(textBlock)
                        roomnames.Remove(i)
                    Else
                        i += 1
                    End If

                End While

                '创建标记，进行赋值
                Try
                    tran.Start()
                    Dim RoomFamily As Family = CreateDetailElement.GetFamily(PubModule.m_doc, "房间转化标记-橄榄绿-2.5-黑体")
                    Dim RoomSymbolList As List(Of Element) = RevitVersionClass.GetFamilySymbols(RoomFamily)
                    If newTextList.Count = 1 Then
                        curRoom.Name = newTextList(0).TextStr.Trim(" ")
                        Dim RoomTag_ As Element = DelRoomList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = curRoom.Id.IntegerValue)
                        RoomTag_.ChangeTypeId(RoomSymbolList(0).Id)
                    ElseIf newTextList.Count > 1 Then
                        ' Records the split as a NonLineErr issue listing the room and every copy.
                        ' Type joins the first space-separated word of each name with "/", e.g.
                        ' names "Bed 1" and "Hall" give "Bed/Hall".
                        Dim infchange As InspectClass = New InspectClass
                        For l As Integer = 0 To newTextList.Count - 1
                            If (l = 0) Then
                                CType(curRoom.Location, LocationPoint).Point = New XYZ(((newTextList(l).DblMbr.XMax + newTextList(l).DblMbr.XMin) / 2) / 304.8, ((newTextList(l).DblMbr.YMax + newTextList(l).DblMbr.YMin) / 2) / 304.8, CType(curRoom.Location, LocationPoint).Point.Z)
                                Dim RoomTag_ As Element = DelRoomList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = curRoom.Id.IntegerValue)
                                If RoomTag_ IsNot Nothing Then
                                    RoomTag_.ChangeTypeId(RoomSymbolList(0).Id)
                                    CType(RoomTag_.Location, LocationPoint).Point = New XYZ(((newTextList(l).DblMbr.XMax + newTextList(l).DblMbr.XMin) / 2) / 304.8, ((newTextList(l).DblMbr.YMax + newTextList(l).DblMbr.YMin) / 2) / 304.8, CType(curRoom.Location, LocationPoint).Point.Z)
                                End If

                                curRoom.Name = newTextList(l).TextStr.Trim(" ")
                                infchange.InsIdList.Add(curRoom.Id)
                                infchange.Type = curRoom.Name.Split(" "c).First
                            Else
                                Dim eleList As ICollection(Of ElementId) = ElementTransformUtils.CopyElement(PubModule.m_doc, curRoom.Id, New XYZ(0, 0, 0))
                                Dim newroom As Room = PubModule.m_doc.GetElement(eleList(0))
                                CType(newroom.Location, LocationPoint).Point = New XYZ(((newTextList(l).DblMbr.XMax + newTextList(l).DblMbr.XMin) / 2) / 304.8, ((newTextList(l).DblMbr.YMax + newTextList(l).DblMbr.YMin) / 2) / 304.8, CType(curRoom.Location, LocationPoint).Point.Z)
                                newroom.Name = newTextList(l).TextStr.Trim(" ")
                                Dim roomTag1 As Autodesk.Revit.DB.Architecture.RoomTag = PubModule.m_doc.Create.NewRoomTag(New LinkElementId(newroom.Id), New UV(((newTextList(l).DblMbr.XMax + newTextList(l).DblMbr.XMin) / 2) / 304.8, ((newTextList(l).DblMbr.YMax + newTextList(l).DblMbr.YMin) / 2) / 304.8), PubModule.m_doc.ActiveView.Id)
                                roomTag1.ChangeTypeId(RoomSymbolList(0).Id)
                                infchange.InsIdList.Add(eleList(0))
                                infchange.Type += "/" & newroom.Name.Split(" "c).First
                                newrevitroomlist.Add(newroom)
                            End If
                        Next
                        infchange.ErrList.Add(IssueEnum.NonLineErr)
                        mReFailList.Add(infchange)
                    Else
                        ' No text inside: the tag is retyped and the name kept, and a NonNameErr
                        ' issue records the room id and the first word of its current name.
                        Dim RoomTag_ As Element = DelRoomList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = curRoom.Id.IntegerValue)
                        RoomTag_.ChangeTypeId(RoomSymbolList(0).Id)
                        '房间没有识别到文字
                        Dim InDInfo As New InspectClass
                        InDInfo.InsId = curRoom.Id
                        InDInfo.Type = PubModule.m_doc.GetElement(curRoom.Id).Name.Split(" "c).First
                        InDInfo.ErrList.Add(IssueEnum.NonNameErr)
                        mReFailList.Add(InDInfo)
                    End If

                    Try
                        RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(BuiltInCategory.OST_Rooms), False)
                        RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000551, BuiltInCategory)), False)
                        RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000161, BuiltInCategory)), False)
                        RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000162, BuiltInCategory)), False)
                    Catch ex As Exception

                    End Try
                    tran.Commit()
                Catch ex As Exception
                    tran.RollBack()
                End Try
            Else
                Try
                    tran.Start()
                    Dim RoomFamily As Family = CreateDetailElement.GetFamily(PubModule.m_doc, "房间转化标记-橄榄绿-2.5-黑体")
                    Dim RoomSymbolList As List(Of Element) = RevitVersionClass.GetFamilySymbols(RoomFamily)
                    ' Manual mode gives every room in the window the same combo box text.
                    curRoom.Name = cb_RoomName.Text.Trim(" ")
                    Dim RoomTag_ As Element = DelRoomList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = curRoom.Id.IntegerValue)
                    RoomTag_.ChangeTypeId(RoomSymbolList(0).Id)

                    Try
                        RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(BuiltInCategory.OST_Rooms), False)
                        RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000551, BuiltInCategory)), False)
                        RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000161, BuiltInCategory)), False)
                        RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories(CType(-2000162, BuiltInCategory)), False)
                    Catch ex As Exception

                    End Try
                    tran.Commit()
                Catch ex As Exception
                    tran.RollBack()
                End Try
            End If

        Next

        ' Tags are collected again so those created for copies are included.
        Dim RoomEleCategory As IList(Of Element) = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()

        DelRoomList = RoomEleCategory.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList()
        Try
            tran.Start()
            changle.DelSamGraEle(newrevitroomlist, DelRoomList, mReFailList, True)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try

        Finally
            Progress.MarqueeProgress.close()
        End Try

        ' The issue list opens only when this box pick recorded issues.
        If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
            Return
        End If

        ' Reuses an open InspectForm by activating and restoring it. Otherwise a new one is built
        ' from mReFailList and shown, owned by the process main window, only when IsExistErr
        ' reports something.
        Dim AXform As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
        If AXform Is Nothing OrElse AXform.IsDisposed Then
            Dim t As String = "房间"
            Dim Form As InspectForm = New InspectForm
            Form.Init(mReFailList, t) '命令名为错误清单类型名
            If Form.IsExistErr() Then
                FuncIxreVik.PubModule.m_RevitHandler.mIObj = Form
                Dim mwHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
                Form.Show(System.Windows.Forms.Control.FromHandle(mwHandle))
            End If

        Else
            AXform.Activate()
            AXform.WindowState = FormWindowState.Normal
        End If

        ' Reached after the issue-form step, also when the form already existed; the early Return
        ' above skips it.
        AnalogButton.AnalogButton.SetOk()
    End Sub


    ''' <summary>
    ''' Runs the text-pick loop for event 1, which btn_GetText raises. The loop ends only when
    ''' GetPickUpText leaves FinishPick True. Each pick with text adds its first block's trimmed
    ''' string to the combo box and selects it, so a picked name switches off auto naming unless it
    ''' reads "自动识别".
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        Select Case CInt(obj)
            Case 1
                Dim str As String
                Dim FinishPick As Boolean = False
                While (True)
                    Dim textlist As List(Of TextObjectBlock) = changle.GetPickUpText(FinishPick)
                    If FinishPick Then
                        Return
                    End If
                    If Not (textlist Is Nothing) AndAlso textlist.Count > 0 Then
                        Dim PickUpText As TextObjectBlock = textlist(0)
                        str = PickUpText.TextStr.Trim()
                        cb_RoomName.Properties.Items.Add(str)
                        cb_RoomName.Text = str
                    Else

                        ' Empty pick: the form takes focus and asks for text, then the loop waits
                        ' for the next pick.
                        Me.Focus()
                        MsgBox("请选中字体！", vbInformation, "提示")
                    End If
                End While
        End Select
    End Sub

    '在窗体中拾取，修改窗选
    Private Sub btn_GetText_Click(sender As Object, e As EventArgs) Handles btn_GetText.Click

        ' Buttons act only when the active view has the name stored in changle; otherwise the
        ' click does nothing.
        If (PubModule.m_doc.ActiveView.Name <> changle.ViewName) Then
            Return
        End If
        AnalogButton.AnalogButton.SetOk()
        ' mIObj points the handler back at this form, and event 1 matches the only case
        ' ChangeModel handles.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub
    '-----------------------------------------------------------------------------------
    '将拾取按钮点下后再做的事件
    Private Sub btn_GetPoint_Click(sender As Object, e As EventArgs) Handles btn_GetPoint.Click
        If (PubModule.m_doc.ActiveView.Name <> changle.ViewName) Then
            Return
        End If
        AnalogButton.AnalogButton.SetOk()
        ' Point and box picks register the form with m_Handler, not with m_RevitHandler as text
        ' picking does.
        FuncIxreVik.PubModule.m_Handler.m_Form = Me
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.GetPointMarkUp)
    End Sub
    '-----------------------------------------------------------------------------------
    '将拾取按钮点下后再做的事件
    Private Sub btn_GetBox_Click(sender As Object, e As EventArgs) Handles btn_GetBox.Click
        If (PubModule.m_doc.ActiveView.Name <> changle.ViewName) Then
            Return
        End If
        AnalogButton.AnalogButton.SetOk()
        FuncIxreVik.PubModule.m_Handler.m_Form = Me
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.GetBoxMarkUp)

    End Sub

    ''' <summary>
    ''' Closing shows changle again and returns m_Handler.m_Form to it, so m_Form no longer refers
    ''' to this form.
    ''' </summary>
    Private Sub RoomSupplementChange_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        changle.Visible = True
        FuncIxreVik.PubModule.m_Handler.m_Form = changle
    End Sub

    ''' <summary>
    ''' Has no body, so it returns the Boolean default, False.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
    End Function
End Class
