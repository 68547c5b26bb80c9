' Turns CAD room-name text into Revit rooms on the active plan view through a panel that a shared
' handler calls back via ChangeModel and PickBoxChange. ChangZD fills every unroomed plan circuit
' on the level and passes candidate names to a RoomConfirmation form. PickBoxChange works inside a
' dragged box: it keeps only new rooms lying wholly within the box and names each one from keyword
' text whose centre falls inside it. Both paths first group the existing rooms by identical
' outline into BeforeRoomGroup, so DelSamGraEle can later drop new rooms that duplicate old ones
' or merge them into the old ones. Room outlines and CAD text share millimetre coordinates, which
' come from scaling Revit feet by 304.8. Keyword and checkbox settings are packed into strs when
' the form closes and saved to the document's data storage when the CloseRoom callback runs.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

Imports CadLib
Imports CadLib.Cad
Imports CadLib.CadOperation
Imports CxFmRevitBase
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.TransformGraphy
Imports RebarConstants
Imports RevitLibIxreVik
Imports RevitLibIxreVik.CreateDetailElement
Imports RevitLibIxreVik.PublicMethod
Imports RevitLibIxreVik.RevitBaseData
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitElementoperation
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitSelectElementsClass
Imports RevitLibIxreVik.RevitVersionClass


Imports FuncIxreVik

Imports AnalogButton
Imports BaseControlLib
Imports SqlDbOperating
''' <summary>
''' Serves as the handler's target object: the form sets itself as mIObj before raising an
''' EnumshowType event, and the handler passes the picked rectangle to PickBoxChange.
''' </summary>
Public Class RoomChange
    Implements BaseFormInterFace
    Implements IModelChangeUpdata

#Region "Class Member"
    ''' <summary>
    ''' Room-name keywords; InitializeData and CacheUIDataToSql write the same sequence into the
    ''' settings as the default when nothing else is set.
    ''' </summary>
    Private qhs As New List(Of String) From {"室", "厅", "房", "间", "库", "卧", "心电", "井", "卫", "阳台", "站", "区", "办", "更衣", "CT", "DR"}
    Private isFirstOpen As Boolean = True
    ''' <summary>
    ''' Names of the CAD layers chosen as holding room-name text; GetRoomNames looks each one up in
    ''' AllLayerCol, and ChangZD refuses to run while it is empty.
    ''' </summary>
    Private ZFCol As Collection                    '所有
    ''' <summary>
    ''' Keyed by layer name; each value is a Collection of CAD entities on that layer, as
    ''' GetRoomNames casts it.
    ''' </summary>
    Private AllLayerCol As Collection
    Private PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    '带返回值
    Private mReFailList As New List(Of InspectClass)

    '房间树形结构
    Public RoomIdList As New List(Of ElementId)
    ''' <summary>
    ''' Rooms on the active view's level before a whole-view conversion; ChangZD captures them to
    ''' decide whether to ask about overwriting.
    ''' </summary>
    Public BeforeRoomList As New List(Of Element)
    Public BeforeRoomTagList As New List(Of Element)
    ''' <summary>
    ''' Existing rooms grouped by identical outline; filled before new rooms are made and consumed
    ''' by DelSamGraEle, which removes each group once it is matched so that no old group pairs with
    ''' two new ones.
    ''' </summary>
    Public BeforeRoomGroup As New Dictionary(Of GraphicsBlock, List(Of Element))

    ''' <summary>
    ''' Set from the overwrite prompt in ChangZD: Yes sets True, No sets False.
    ''' </summary>
    Public IsChangeName As Boolean = True

    ''' <summary>
    ''' Name of the view the form was opened for; the button handlers do nothing when the active
    ''' view's name differs.
    ''' </summary>
    Public ViewName As String

    '+++ 2023/11/15 +++
    Public DataSaveClass As DataSaveInDataStorage
    ''' <summary>
    ''' Ids returned by NewRooms2 in PickBoxChange; ids of kept rooms are taken out, and whatever
    ''' remains is deleted and the list cleared.
    ''' </summary>
    Public DelList As New List(Of Autodesk.Revit.DB.ElementId)
    ''' <summary>
    ''' Settings string packed as keywords/no-name flag/show flag by CacheUIDataToSql, for example
    ''' "A,B/1/0", and saved by the CloseRoom case of ChangeModel.
    ''' </summary>
    Public strs As String = ""
#End Region

#Region "窗体函数"
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <param name="ZFCol"></param>
    ''' <param name="ZLCol"></param>
    ''' <param name="MCDCol"></param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal ZFCol As Collection, ZLCol As Collection, MCDCol As Collection, AllLayerCol As Collection)
        ' Only references to the caller's collections are kept, so later changes the caller makes
        ' to them are seen here.
        Me.ZFCol = ZFCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    ReadOnly Property ClassName() As String Implements BaseFormInterFace.ClassName
        Get
            Return "房间"
        End Get
    End Property

    ''' <summary>
    ''' 窗体加载函数
    ''' </summary>
    Private Sub RoomChangeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '公共初始化
        FormReLoad()

        ' Runs after FormReLoad and reads DataSaveClass, which must already be assigned by whoever
        ' opens the form.
        InitializeData()

        '调整窗体大小
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, Me.SplitContainer1)
    End Sub
    ''' <summary>
    ''' Refills the layer list, then registers this form as the handler's target object before
    ''' raising ShowRoom, so tag visibility follows cbShow.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        '加载房间标注
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(EnumshowType.ShowRoom)
    End Sub
    ''' <summary>
    ''' Any failure while filling the list is swallowed, leaving whatever items were added so far.
    ''' </summary>
    Private Sub Load_listzf()
        Try
            Me.ListRoomName.Items.Clear()
            Dim listitem As String
            If ZFCol IsNot Nothing Then
                For Each listitem In ZFCol
                    Me.ListRoomName.Items.Add(listitem)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the saved settings: the first "/"-separated field fills txtRoomName and the second,
    ''' read as an integer, sets cb_ChangeNoNameRoom (0 unchecks it, anything else checks it). For
    ''' example "A,B/0/1" gives the keywords "A,B" and an unchecked box. cbShow is checked in every
    ''' branch, so the third field is not read back.
    ''' </summary>
    Private Sub InitializeData()
        '+++ 2023/11/15 +++
        Dim strs As String = DataSaveClass.GetProperValue("房间转化设置")
        '设置界面数据
        If strs = "" Then
            txtRoomName.Text = "室,厅,房,间,库,卧,心电,井,卫,阳台,站,区,办,更衣,CT,DR"
            cb_ChangeNoNameRoom.Checked = True
            cbShow.Checked = True
        Else
            Dim values As List(Of String) = strs.Split("/"c).ToList

            txtRoomName.Text = values.Item(0)
            Dim flag As Integer = values.Item(1)
            If flag = 0 Then
                cb_ChangeNoNameRoom.Checked = False
            Else
                cb_ChangeNoNameRoom.Checked = True
            End If

            cbShow.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Called from the Closing handler before CloseRoom is raised, so strs is ready when
    ''' ChangeModel saves it. An empty textbox is stored as the default keywords, and each checkbox
    ''' then adds "/1" or "/0"; keywords "A,B" with the first box checked and the second unchecked
    ''' give "A,B/1/0".
    ''' </summary>
    Private Sub CacheUIDataToSql()
        If Not String.IsNullOrEmpty(txtRoomName.Text) Then
            strs = txtRoomName.Text
        Else
            strs = "室,厅,房,间,库,卧,心电,井,卫,阳台,站,区,办,更衣,CT,DR"
        End If

        If cb_ChangeNoNameRoom.Checked Then
            strs = strs & "/1"
        Else
            strs = strs & "/0"
        End If

        If cbShow.Checked Then
            strs = strs & "/1"
        Else
            strs = strs & "/0"
        End If
    End Sub

#End Region

#Region " 跟随修改平面按钮变化"
    ''' <summary>
    ''' 平面按钮被点击
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Public Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' obj carries an EnumshowType value raised through the handler; any other value matches no
        ' case and does nothing.
        Select Case CInt(obj)
            Case EnumshowType.ShowRoom
                ' Shows or hides room tags according to cbShow.
                PublicMethod.LayerVisibleAndTagCreate(EnumshowType.ShowRoom, Me.cbShow.Checked, False, Nothing, Nothing)

            Case EnumshowType.Pickup
                ' Loops so that several texts can be picked in a row; only a cancelled pick,
                ' reported by GetPickUpText through IsEscape, ends the loop.
                Dim IsEscape As Boolean = False
                While IsEscape = False
                    Dim Textlist As List(Of CadLib.TextObjectBlock) = GetPickUpText(IsEscape)
                    If IsEscape Then
                        Exit While
                    Else
                        If Textlist IsNot Nothing AndAlso Textlist.Count > 0 Then
                            ' Only the first text found near the pick is used; its trimmed string
                            ' is appended to the keyword box, with a comma unless the box is
                            ' empty.
                            Textlist(0).Replaced()
                            Dim txt As String = Textlist.Item(0).TextStr.Trim
                            ' Trim(" ") strips only spaces, so a box holding only spaces counts as
                            ' empty and is overwritten.
                            If Me.txtRoomName.Text.Trim(" ") = "" Then
                                txtRoomName.Text = txt
                                Continue While
                            Else
                                txtRoomName.Text = txtRoomName.Text & "," & txt
                                Continue While
                            End If
                        Else
                            ' Nothing was found at the pick, so the user is warned and picking
                            ' continues instead of leaving the loop.
                            Me.Focus()
                            MsgBox("请选中字体！", MsgBoxStyle.Information, "提示")
                            Continue While
                        End If
                    End If
                End While
            ' Writing to the data storage changes the document, so it gets its own transaction; on
            ' failure the transaction is rolled back and the stack trace is shown.
            Case EnumshowType.CloseRoom
                '持久化窗体参数
                Dim transaction As New Transaction(PubModule.m_doc, "保存数据")
                Try
                    transaction.Start()

                    DataSaveClass.SetPropertyValue("房间转化设置", strs)

                    transaction.Commit()
                Catch ex As Exception
                    transaction.RollBack()
                    MsgBox(ex.StackTrace & ex.Message)
                End Try
        End Select
    End Sub
    Public Sub PickPointChange(ByVal pickPoint As Autodesk.Revit.DB.XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    ''' <summary>
    ''' Converts rooms inside a rectangle dragged in the active view. NewRooms2 creates rooms across
    ''' the whole level, only those wholly inside the box are kept, and each kept room is named from
    ''' keyword text whose centre lies inside it. Rooms with several matching texts or none are
    ''' collected in mReFailList for the inspection form.
    ''' </summary>
    Public Sub PickBoxChange(ByVal pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' A box whose corners are less than 1 apart is ignored, so a plain click converts nothing.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Return
        ' The marquee is started before the Try whose Finally closes it, so it closes whatever
        ' happens in between.
        Progress.MarqueeProgress.Start()
        Try
        Progress.MarqueeProgress.SetTipInfo("正在进行房间转化")
        ' The bounding rectangle of the box's diagonal gives the box extents in the same CAD
        ' coordinates used for room outlines.
        Dim pickLine As Line = Line.CreateBound(pickBox.Min, pickBox.Max)
        Dim pickGrahpy As CadLib.MBRDoubleVar = CADConvertClass.GetGraphyByElem(pickLine).DblMbr

        '设置视图
        Dim transaction As New Transaction(PubModule.m_doc, "房间转化")
        '转化之前，设置视图
        Try
            ' Sets the view range and unhides the room categories so that new rooms and tags
            ' appear; the same Transaction object is started and committed again for each later
            ' step.
            transaction.Start()
            sectioning(PubModule.m_doc, PubModule.m_doc.ActiveView)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_Rooms), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(CType(-2000551, BuiltInCategory)), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_RoomInteriorFill), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_RoomReference), False)
            transaction.Commit()
        Catch ex As Exception
            transaction.RollBack()
        End Try

        '获取一定框范围内的所有房间
        Dim rooms As List(Of Element) = GetRoomDicByBox(pickGrahpy)

        '房间按重叠分组
        BeforeRoomGroup = New Dictionary(Of CadLib.GraphicsBlock, List(Of Element))
        ' Existing rooms that overlap the box are grouped by identical outline before any new room
        ' exists, so DelSamGraEle can compare new rooms against them.
        GetSameRoomDic(rooms, BeforeRoomGroup)

        '将选择的CAD图元转化为CadLib.GraphicsBlock   除外墙中心线
        Dim cadGra As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(
     {New PointDouble(pickGrahpy.XMin, pickGrahpy.YMin),
     New PointDouble(pickGrahpy.XMin, pickGrahpy.YMax),
      New PointDouble(pickGrahpy.XMax, pickGrahpy.YMax),
     New PointDouble(pickGrahpy.XMax, pickGrahpy.YMin),
     New PointDouble(pickGrahpy.XMin, pickGrahpy.YMin)}.ToArray())

        '针对墙体不连在一起的房间
        '1. 创建房间
        Try
            ' NewRooms2 creates rooms in the enclosed regions of the active view's level and
            ' returns their ids; all of them are queued in DelList, and only the ones found inside
            ' the box are taken off again.
            transaction.Start()

            DelList.AddRange(PubModule.m_doc.Create.NewRooms2(PubModule.m_doc.ActiveView.GenLevel))
            transaction.Commit()
        Catch ex As Exception
            transaction.RollBack()
            MsgBox(ex.Message & ex.StackTrace)
        End Try

        '2. 创建房间一个一个的标记
        '此处遇到了包含关系的处理，需要删除多余的房间。
        '判断房间是否包含
        Dim t As Integer = 0
        ' CreateRomes collects the rooms kept for naming, while DelList shrinks as those rooms are
        ' taken out.
        Dim CreateRomes As New List(Of Architecture.Room)
        Dim delList1 As New List(Of Element)
        ' t only advances when the current id stays in DelList, because RemoveAt shifts the next
        ' id into position t.
        While t < DelList.Count
            Dim room As Architecture.Room = PubModule.m_doc.GetElement(DelList(t))
            '成功转化的房间
            Dim romeGraphy As CadLib.GraphicsBlock() = GetRoomGraphicsBlock(room)
            ' Rooms without a usable outline stay in DelList and are deleted below.
            If romeGraphy Is Nothing Then
                t += 1
                Continue While
            End If
            Dim roomRegion As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(romeGraphy)

            ' A room is kept only when its outline lies entirely inside the rectangle built from
            ' the box, so rooms that merely cross the box edge are discarded.
            If GraphicsMathLib.LayerObjectClass.IsFullContain(cadGra, roomRegion) Then
                Dim ElementList1 = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
                ' Finds the tags in the active view that point at this room; a tag is added only
                ' when there is none, placed at the room's location point.
                delList1 = ElementList1.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList.Where(Function(x) CType(x, Architecture.RoomTag).Room.Id.IntegerValue = room.Id.IntegerValue).ToList
                If delList1.Count = 0 Then
                    Dim roomID = New LinkElementId(room.Id)
                    Dim location As Autodesk.Revit.DB.Location = CType(room, Room).Location
                    Dim roomLocation As LocationPoint = TryCast(location, LocationPoint)
                    Dim roomPoint As XYZ = roomLocation.Point
                    Dim roomUV = New UV(roomPoint.X, roomPoint.Y)
                    ' Each tag gets its own start and commit on the shared transaction.
                    transaction.Start()
                    Dim roomtag = FuncIxreVik.PubModule.doc.Create.NewRoomTag(roomID, roomUV, PubModule.m_doc.ActiveView.Id)
                    transaction.Commit()
                End If
                CreateRomes.Add(room)
                DelList.RemoveAt(t)
            Else
                t += 1
            End If
        End While

        '删除包含的房间，以免重复
        Try
            ' Deletes every room left in DelList, each in its own try so one failure does not stop
            ' the rest, then empties the list for the next box.
            transaction.Start()

            If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                For Each id As ElementId In DelList
                    Try
                        PubModule.m_doc.Delete(id)
                    Catch ex As Exception

                    End Try
                Next
                DelList.Clear()
            End If

            transaction.Commit()
        Catch ex As Exception
            transaction.RollBack()
            MsgBox(ex.Message & ex.StackTrace)
        End Try

        Dim texts As New Collection
        ' Collects all text on the chosen layers, not only the text inside the box; the keyword
        ' test and the point-in-room test below narrow it down.
        GetRoomNames(texts, False)
        mReFailList.Clear()

        '获取
        Dim namestr As String = Me.txtRoomName.Text.Trim(" ")
        ' Tags in the active view are read once here, after the tags above were created; tags made
        ' later for room copies are not in delList2.
        Dim RoomTagList = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
        Dim delList2 = RoomTagList.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList
        ' createRoom starts as the kept rooms and later also receives the copies made for extra
        ' texts, so DelSamGraEle checks both.
        Dim createRoom = New List(Of Room)
        createRoom.AddRange(CreateRomes)
        For Each room In CreateRomes
            Dim m As Integer = 1
            ' Keeps only texts that contain at least one keyword and removes the rest in place; m
            ' advances only when a text is kept, because Remove shifts the next text into index m.
            ' An empty box makes namestr split into one empty string, which every text contains,
            ' so nothing is removed. After the first room the collection is already filtered, and
            ' this pass removes nothing.
            While m <= texts.Count
                Dim te As TextObjectBlock = texts.Item(m)
                Dim str() As String = namestr.Split(",")
                Dim bool As Boolean = False
                For Each qh As String In str
                    If te.TextStr.Contains(qh) Then
                        m += 1
                        bool = True
                        Exit For
                    End If
                Next
                If bool = False Then
                    texts.Remove(m)
                End If
            End While

            '2023/11/23的逻辑，文字在房间内，就给这个房间命名
            Dim romeGraphy As CadLib.GraphicsBlock() = GetRoomGraphicsBlock(room)
            ' Texts are matched by the centre of their bounding rectangle, and each matched text
            ' is removed, so a text can name only the first room in CreateRomes order that
            ' contains it.
            Dim roomRegion As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(romeGraphy)
            Dim i = 1
            Dim templist As New List(Of TextObjectBlock)
            While i <= texts.Count
                Dim te As TextObjectBlock = texts.Item(i)
                ' Example: a text spanning X 1000–3000 and Y 500–700 is tested at the point (2000,
                ' 600).
                If GraphicsMathLib.OverlayClass.IsPointInGraphy(roomRegion, New PointDouble((te.DblMbr.XMin + te.DblMbr.XMax) / 2, (te.DblMbr.YMin + te.DblMbr.YMax) / 2)) Then
                    templist.Add(te)
                    texts.Remove(i)
                    Continue While
                Else
                    i += 1
                    Continue While
                End If
            End While

            '赋值房间名称
            transaction.Start()
            ' Every tag changed below is switched to the first type of this tag family.
            Dim Family As Autodesk.Revit.DB.Family = CreateDetailElement.GetFamily(PubModule.m_doc, "房间转化标记-橄榄绿-2.5-黑体")
            Dim TypeList As List(Of Element) = RevitVersionClass.GetFamilySymbols(Family)
            ' One text: the room takes its trimmed string as its name, and the room's tag gets the
            ' family type.
            If templist.Count = 1 Then
                Dim te As TextObjectBlock = templist.Item(0)
                CType(room, Room).Name = te.TextStr.Trim(" ")
                Dim selectizr = delList2.Find(Function(x) CType(x, Architecture.RoomTag).Room.Id.IntegerValue = room.Id.IntegerValue)
                selectizr.ChangeTypeId(TypeList(0).Id)
            ElseIf templist.Count > 1 Then
                ' Several texts: the room takes the first text's name and moves, with its tag, to
                ' that text's centre; each further text gets a copy of the room placed at its own
                ' centre with a new tag. All the ids and names go into one InspectClass flagged
                ' NonLineErr.
                Dim inspectItem = New InspectClass
                For t1 = 0 To templist.Count - 1
                    Dim te As TextObjectBlock = templist.Item(t1)
                    If t1 = 0 Then
                        ' Text centres are in millimetres, so dividing by 304.8 gives Revit feet;
                        ' a centre X of 6096 becomes 20 ft. Z is kept from the room's current
                        ' point.
                        CType(CType(room, Room).Location, LocationPoint).Point = New XYZ((te.DblMbr.XMax + te.DblMbr.XMin) / 2 / 304.8, (te.DblMbr.YMax + te.DblMbr.YMin) / 2 / 304.8, CType(CType(room, Room).Location, LocationPoint).Point.Z)
                        Dim selectizr = delList2.Find(Function(x) CType(x, Architecture.RoomTag).Room.Id.IntegerValue = room.Id.IntegerValue)
                        If Not selectizr Is Nothing Then
                            selectizr.ChangeTypeId(TypeList(0).Id)
                            CType(CType(selectizr, Architecture.RoomTag).Location, LocationPoint).Point = New XYZ((te.DblMbr.XMax + te.DblMbr.XMin) / 2 / 304.8, (te.DblMbr.YMax + te.DblMbr.YMin) / 2 / 304.8, CType(CType(room, Room).Location, LocationPoint).Point.Z)
                        End If
                        CType(room, Room).Name = te.TextStr.Trim(" ")

                        '存储信息
                        inspectItem.InsIdList.Add(room.Id)
                        ' Type keeps only the part of the room name before the first space.
                        inspectItem.Type = CType(room, Room).Name.Split(" ")(0)
                    Else
                        '复制一个
                        Dim LMn = Autodesk.Revit.DB.ElementTransformUtils.CopyElement(PubModule.m_doc, room.Id, New XYZ(0, 0, 0))
                        Dim LnM = PubModule.m_doc.GetElement(LMn(0))
                        CType(LnM.Location, LocationPoint).Point = New XYZ((te.DblMbr.XMax + te.DblMbr.XMin) / 2 / 304.8, (te.DblMbr.YMax + te.DblMbr.YMin) / 2 / 304.8, CType(CType(room, Room).Location, LocationPoint).Point.Z)
                        LnM.Name = te.TextStr.Trim(" ")
                        '布置一个room
                        Dim roomtag = PubModule.m_doc.Create.NewRoomTag(New LinkElementId(LnM.Id), New UV((te.DblMbr.XMax + te.DblMbr.XMin) / 2 / 304.8, (te.DblMbr.YMax + te.DblMbr.YMin) / 2 / 304.8), PubModule.m_doc.ActiveView.Id)
                        roomtag.ChangeTypeId(TypeList(0).Id)
                        '存储
                        inspectItem.InsIdList.Add(LMn(0))
                        ' Type accumulates the names joined by "/", giving "A/B/C" for three
                        ' texts.
                        inspectItem.Type = inspectItem.Type & "/" & LnM.Name.Split(" ")(0)
                        createRoom.Add(LnM)
                    End If
                Next

                inspectItem.ErrList.Add(IssueEnum.NonLineErr)
                mReFailList.Add(inspectItem)

            Else
                ' No text: the tag is still restyled, and the room is reported with NonNameErr.
                Dim selectizr = delList2.Find(Function(x) CType(x, Architecture.RoomTag).Room.Id.IntegerValue = room.Id.IntegerValue)
                selectizr.ChangeTypeId(TypeList(0).Id)
                Dim inspectItem = New InspectClass
                inspectItem.InsId = CType(room, Room).Id
                inspectItem.Type = PubModule.m_doc.GetElement(CType(room, Room).Id).Name.Split(" ")(0)
                inspectItem.ErrList.Add(IssueEnum.NonNameErr)
                mReFailList.Add(inspectItem)
            End If

            ' Repeats the category unhiding inside the per-room transaction; failures here are
            ' ignored so the naming still commits.
            Try
                '设置视图
                RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_Rooms), False)
                RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(CType(-2000551, BuiltInCategory)), False)
                RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_RoomInteriorFill), False)
                RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_RoomReference), False)
            Catch ex As Exception

            End Try

            transaction.Commit()
        Next

        ' Tags are read again so that those created for room copies are included when DelSamGraEle
        ' deletes rooms along with their tags.
        Dim ElementList2 = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
        Dim delList3 = ElementList2.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList

        Try
            ' DelSamGraEle runs with its default ChangeName of True, so a new room matching an old
            ' outline is either dropped or gives its name to the old room.
            transaction.Start()

            '删除文字相同的房间
            DelSamGraEle(createRoom, delList3, mReFailList)

            transaction.Commit()
        Catch ex As Exception
            transaction.RollBack()
        End Try

        Finally
            ' Closes the marquee even if a step above throws.
            Progress.MarqueeProgress.close()
        End Try

        ' The inspection form opens only when something needs review; a form of that name that is
        ' already open is activated and restored instead of creating a second one.
        If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
            Return
        Else
            Dim Form = System.Windows.Forms.Application.OpenForms("InspectForm")
            If Form Is Nothing OrElse Form.IsDisposed Then
                Dim type As String = "房间"
                Dim inspectDlg As New InspectForm
                inspectDlg.Init(mReFailList, type)
                ' The new form is shown only if Init reports errors; it is owned by the main
                ' window of the current process and becomes the handler's target object.
                If inspectDlg.IsExistErr Then
                    FuncIxreVik.PubModule.m_RevitHandler.mIObj = (inspectDlg)
                    Dim ptr As System.IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                    inspectDlg.Show(System.Windows.Forms.Form.FromHandle(ptr))
                End If
            Else
                Form.Activate()
                Form.WindowState = FormWindowState.Normal
            End If
        End If
        ' Reached only when mReFailList has entries; the Return above ends the method before this
        ' point when the list is empty.
        AnalogButton.AnalogButton.SetOk()
    End Sub
#End Region

#Region "窗体中按钮函数"
    ''' <summary>
    ''' 转化之前设置视图
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        ' Converts every unroomed enclosure on the active view's level: it sets the view range,
        ' takes a snapshot of existing rooms and tags, asks whether to overwrite, creates rooms
        ' with CreateRooms, hands the texts to SetRoomName and finally hides this form. Choosing
        ' Cancel at the prompt returns False before anything is created.
        If ZFCol.Count = 0 Then
            MsgBox("请先提取房间名称图层。", MsgBoxStyle.Information, "提示")
            Return False
        End If

        ' One transaction object is reused: for the view setup here, again around CreateRooms, and
        ' then passed to SetRoomName for hiding rooms.
        Dim t As New Transaction(PubModule.m_doc, "房间转化")
        Try
            t.Start()

            sectioning(PubModule.m_doc, PubModule.m_doc.ActiveView)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_Rooms), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(CType(-2000551, BuiltInCategory)), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_RoomInteriorFill), False)
            RevitVersionClass.SetCategoryHidden(PubModule.m_doc.ActiveView, PubModule.m_doc.Settings.Categories.Item(BuiltInCategory.OST_RoomReference), False)

            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox("1")
        End Try

        BeforeRoomGroup = New Dictionary(Of CadLib.GraphicsBlock, List(Of Element))
        '过滤指定房间范围内的所有房间
        BeforeRoomList = New List(Of Element)
        ' Only rooms visible in the active view and on the view's own level count as existing; the
        ' tags are those owned by the active view.
        BeforeRoomList.AddRange(New FilteredElementCollector(PubModule.m_doc, PubModule.m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Rooms).WhereElementIsNotElementType().ToElements().Where(Function(x) x.LevelId = PubModule.m_doc.ActiveView.GenLevel.Id).ToList)
        BeforeRoomTagList = New List(Of Element)
        BeforeRoomTagList.AddRange(New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements().Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList)

        ' The overwrite question is asked only if such rooms exist; otherwise IsChangeName keeps
        ' its current value.
        If BeforeRoomList.Count > 0 Then
            Dim id = MsgBox("是否覆盖原有房间？", MsgBoxStyle.YesNoCancel, "提示")
            If id = MsgBoxResult.No Then
                IsChangeName = False
            ElseIf id = MsgBoxResult.Yes Then
                IsChangeName = True
            Else
                Return False
            End If
        End If
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在分析房间名称")
        ' Existing rooms are grouped by outline before new rooms are created, so the groups hold
        ' only old rooms.
        GetSameRoomDic(BeforeRoomList, BeforeRoomGroup)

        '2.创建房间
        Try
            t.Start()

            ' RoomIdList is replaced with the ids CreateRooms returns; SetRoomName tests text
            ' positions against these rooms.
            RoomIdList.Clear()
            RoomIdList.AddRange(CreateRooms())

            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.Message & ex.StackTrace)
        End Try
        '修改房间名称
        Dim texts As New Collection
        ' Collects all texts on the name layers without filtering; SetRoomName decides which ones
        ' to keep.
        GetRoomNames(texts, False)

        SetRoomName(t, texts)

        ' The form is hidden while the confirmation form takes over.
        Me.Visible = False
    End Function

    Private Function CreateRooms() As List(Of ElementId)

        ' Must run inside an open transaction, which ChangZD provides. Each plan circuit of the
        ' active level that has no room gets a new room, tagged in the active view if it has no
        ' tag there yet. A failure on one circuit is swallowed and the loop moves on, so the
        ' returned list holds only rooms whose creation and tagging both succeeded.
        Dim lRoomIdList As New List(Of ElementId)

        '获取标高
        Dim level As Level = PubModule.m_doc.ActiveView.GenLevel
        '获取房间围墙集
        Dim planTopology As PlanTopology = PubModule.m_doc.get_PlanTopology(level)

        Dim viewId As ElementId = PubModule.m_doc.ActiveView.Id
        For Each circuit As PlanCircuit In planTopology.Circuits '房间未生成
            If circuit.IsRoomLocated = False Then
                Try
                    Dim room As Room = FuncIxreVik.PubModule.doc.Create.NewRoom(Nothing, circuit)
                    '新增房间标记

                    Dim RoomTagList = New FilteredElementCollector(PubModule.m_doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()

                    ' Tags are collected again for each circuit, so a tag created for an earlier
                    ' circuit is seen.
                    Dim delList0 = RoomTagList.Where(Function(x) x.OwnerViewId = PubModule.m_doc.ActiveView.Id).ToList.Where(Function(x) CType(x, Architecture.RoomTag).Room.Id.IntegerValue = room.Id.IntegerValue).ToList
                    If delList0.Count = 0 Then
                        Dim roomID = New LinkElementId(room.Id)
                        Dim location As Autodesk.Revit.DB.Location = CType(room, Room).Location
                        Dim roomLocation As LocationPoint = TryCast(location, LocationPoint)
                        Dim roomPoint As XYZ = roomLocation.Point
                        Dim roomUV = New UV(roomPoint.X, roomPoint.Y)
                        Dim roomtag = FuncIxreVik.PubModule.doc.Create.NewRoomTag(roomID, roomUV, viewId)
                    End If

                    lRoomIdList.Add(room.Id)
                Catch ex As Exception

                End Try
            End If
        Next

        Return lRoomIdList
    End Function

    ''' <summary>
    ''' 修改房间名称
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <remarks></remarks>
    Friend Sub SetRoomName(ByVal ts As Transaction, ByRef RoomNameCol As Collection)
        '信息确认(Item2023.11.12)
        Dim form As RoomConfirmation = New RoomConfirmation
        ' The confirmation form receives this form, the full text collection and the no-name
        ' option; this method only decides which texts become candidate names.
        form.changle = Me
        form.RoomNameCol = RoomNameCol
        '2023.11.20新增
        form.cbChangeNoNameRoom = cb_ChangeNoNameRoom.Checked
        Dim Nolist As New List(Of RoomConfirmation.RoomName)
        ' Full-width commas are treated like ASCII commas and blank entries are dropped, so "A，，B"
        ' yields the keywords A and B.
        Dim roomstrs As String = Me.txtRoomName.Text.Replace("，", ",")
        Dim res() As String = roomstrs.Split(",")
        Dim qhstr As New List(Of String)
        For i = 0 To res.Length - 1
            If res(i).Trim(" ") = "" Then
                Continue For
            Else
                qhstr.Add(res(i))
            End If
        Next

        '删除一些重复的
        Dim num As Integer = 1
        ' Walks every text once. A text is skipped if it contains a keyword or its trimmed string
        ' is already listed; otherwise it is listed only when its centre lies inside one of the
        ' rooms in RoomIdList. Nolist therefore ends up holding texts without a keyword that lie
        ' inside new rooms, each name at most once.
        While num <= RoomNameCol.Count
            Dim textObj As TextObjectBlock = RoomNameCol.Item(num)
            Dim bool As Boolean = False
            For Each ss As String In qhstr
                If textObj.TextStr.Contains(ss) Then
                    bool = True
                    Exit For
                End If
            Next

            ' Duplicate check: a second text reading "A" is not added again.
            For Each room As RoomConfirmation.RoomName In Nolist
                If room.PName = textObj.TextStr.Trim(" ") Then
                    bool = True
                    Exit For
                End If
            Next
            '无论是从qhcolist还是从noList，只要有，就计数
            If bool = True Then
                num += 1
                Continue While
            End If
            '房间本身不含有关键字的
            Dim b As Boolean = False
            For Each r In RoomIdList
                Dim e As Architecture.Room = PubModule.m_doc.GetElement(r)
                Dim roomGraphy As CadLib.GraphicsBlock() = GetRoomGraphicsBlock(e)
                ' A room without an outline ends the search for this text, and the text is then
                ' not listed even if a later room contains it.
                If roomGraphy Is Nothing Then
                    num += 1
                    Continue While
                End If
                Dim roomRegion As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomGraphy)
                If GraphicsMathLib.OverlayClass.IsPointInGraphy(roomRegion, New PointDouble((textObj.DblMbr.XMin + textObj.DblMbr.XMax) / 2, (textObj.DblMbr.YMin + textObj.DblMbr.YMax) / 2)) Then
                    b = True
                    Exit For
                Else
                    Continue For
                End If
            Next

            '房间内含关键字的
            If b Then
                ' The Id starts as the current count and is renumbered from 1 before display.
                Nolist.Add(New RoomConfirmation.RoomName(Nolist.Count, textObj.TextStr.Trim(" "), textObj))
            End If
            num += 1
            Continue While
        End While

        ' No candidates: the confirmation form is shown and its Next button clicked at once,
        ' skipping the manual step.
        If Nolist.Count = 0 Then
            Progress.MarqueeProgress.close()
            form.Show(System.Windows.Forms.Form.FromHandle(Me.Handle))
            form.btnNext.PerformClick()
        Else
            ts.Start()

            ' The newly created rooms are hidden in the view while the user reviews the candidate
            ' names.
            PubModule.m_doc.ActiveView.HideElements(RoomIdList)

            ts.Commit()

            For i = 0 To Nolist.Count - 1
                ' Ids become 1-based, so three entries get 1, 2 and 3.
                Nolist(i).Id = i + 1
            Next
            form.GridControl1.DataSource = Nolist
            form.RoomNamelist = Nolist
            form.GridView1.RefreshData()
            Progress.MarqueeProgress.close()
            form.Show(System.Windows.Forms.Form.FromHandle(Me.Handle))
        End If
    End Sub

    '提取按钮
    Private Sub BtnWallNameGet_Click(sender As Object, e As EventArgs) Handles BtnWallNameGet.Click

        ' Layer extraction is raised as a handler event rather than run inside the click.
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.ButtonRoomName)
    End Sub

    '删除按钮
    Private Sub BtnWallNameDel_Click(sender As Object, e As EventArgs) Handles BtnWallNameDel.Click
        '此函数在窗体中，当窗体无法更新时，需要调用按钮表达事件。
        AnalogButton.AnalogButton.SetOk()
        ' With nothing selected no deletion happens, although SetOk has already run.
        If ListRoomName.SelectedIndex < 0 Then Return
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListRoomName, RevitDwgClass.ZFCol, EnumButtonType.RoomNameDel)
        Return
    End Sub

    '清空按钮
    Private Sub BtnWallNameClear_Click(sender As Object, e As EventArgs) Handles BtnWallNameClear.Click
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListRoomName, RevitDwgClass.ZFCol, EnumButtonType.RoomNameCler)
    End Sub


    ''' <summary>
    ''' 获取房间中的所有的文字图元
    ''' </summary>
    ''' <param name="RoomNames"></param>
    ''' <remarks></remarks>
    Friend Sub GetRoomNames(ByRef RoomNames As Collection, bn As Boolean)
        ' Appends to RoomNames without clearing it, so callers pass a new Collection; nothing is
        ' added when no name layers are set.
        If ZFCol Is Nothing OrElse ZFCol.Count = 0 Then Exit Sub

        If bn = False Then
            Dim ii As Integer
            For ii = 1 To ZFCol.Count
                Dim LayerName As String = ZFCol.Item(ii)
                ' Layers missing from AllLayerCol, or mapped to Nothing, are skipped.
                If AllLayerCol.Contains(LayerName) = False OrElse AllLayerCol.Item(LayerName) Is Nothing Then Continue For
                '根据图层获取该图层下所有的CAD图元
                Dim objs As Collection = DirectCast(AllLayerCol.Item(LayerName), Collection)
                If objs Is Nothing OrElse objs.Count = 0 Then Continue For

                Dim jj As Integer
                For jj = 1 To objs.Count
                    '将CAD图元转化为CadLib.GraphicsBlock
                    Dim gra As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(objs.Item(jj))
                    If gra Is Nothing Then
                        Continue For
                    End If
                    If TypeOf (gra) Is CadLib.TextObjectBlock Then
                        '文字
                        Dim r2 As String
                        r2 = CType(gra, CadLib.TextObjectBlock).TextStr
                        ' The integer MBR is filled from the double MBR with CInt, which rounds
                        ' halves to even: 2.5 becomes 2 and 3.5 becomes 4.
                        gra.MBR.XMin = CInt(gra.DblMbr.XMin)
                        gra.MBR.XMax = CInt(gra.DblMbr.XMax)
                        gra.MBR.YMin = CInt(gra.DblMbr.YMin)
                        gra.MBR.YMax = CInt(gra.DblMbr.YMax)
                        RoomNames.Add(gra)
                    Else
                        '非文字
                    End If
                Next

            Next
        Else

            Dim pickLine As Line = Line.CreateBound(PickedBox.Min, PickedBox.Max)
            Dim pickGrahpy As CadLib.MBRDoubleVar = CADConvertClass.GetGraphyByElem(pickLine).DblMbr

            Dim ii As Integer
            For ii = 1 To ZFCol.Count
                Dim LayerName As String = ZFCol.Item(ii)
                If AllLayerCol.Contains(LayerName) = False OrElse AllLayerCol.Item(LayerName) Is Nothing Then Continue For
                '根据图层获取该图层下所有的CAD图元
                Dim objs As Collection = DirectCast(AllLayerCol.Item(LayerName), Collection)
                If objs Is Nothing OrElse objs.Count = 0 Then Continue For

                Dim jj As Integer
                For jj = 1 To objs.Count
                    '将CAD图元转化为CadLib.GraphicsBlock
                    Dim gra As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(objs.Item(jj))
                    If gra Is Nothing Then
                        Continue For
                    End If
                    Dim linembr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(gra)
                    If TypeOf (gra) Is CadLib.TextObjectBlock Then
                        '文字
                        Dim r2 As String
                        r2 = CType(gra, CadLib.TextObjectBlock).TextStr
                        gra.MBR.XMin = CInt(gra.DblMbr.XMin)
                        gra.MBR.XMax = CInt(gra.DblMbr.XMax)
                        gra.MBR.YMin = CInt(gra.DblMbr.YMin)
                        gra.MBR.YMax = CInt(gra.DblMbr.YMax)
                        RoomNames.Add(gra)
                    Else
                        '非文字
                    End If
                Next
            Next
        End If
    End Sub


    '根据拾取点获取文字
    Function GetPickUpText(ByRef IsEsc As Boolean) As List(Of CadLib.TextObjectBlock)
        ' This local collection shadows the field, so the picked layer does not change the form's
        ' layer list; Tiqu fills it, and a returned point of Nothing is treated as a cancelled
        ' pick.
        Dim ZFCol As New Collection
        Dim pt As XYZ = RevitDwgClass.Tiqu(ZFCol, True, False, True, True)
        If pt Is Nothing Then
            IsEsc = True
            Return Nothing
        End If
        ' Only the first picked layer is searched.
        Dim txtlayer As String = ZFCol(1)
        Dim txtCol As Collection = RevitDwgClass.AllLayerCol(txtlayer)

        Dim TextList As New List(Of CadLib.TextObjectBlock)
        For Each item In txtCol
            If TypeOf (item) Is CADTextData Then
                Dim data = CType(item, CADTextData)
                Dim pt1 = GetMovePt(pt, data.Angle, data.Height) '获取移动查点 保证只查到一个
                Dim textGrahpy As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByGJElem(item)
                Dim text As CadLib.TextObjectBlock = CType(textGrahpy, CadLib.TextObjectBlock)
                Dim TextPs() As CadLib.PointDouble = GetTextToPs(text)
                Dim graphy As CadLib.GraphicsBlock = PsToGraphicsBlock(TextPs)  '获取范围图形
                ' A text is kept when the outline rectangle built from its insertion point, angle
                ' and MBR size passes IsVisible at the shifted point; matches are returned in
                ' layer order.
                If GraphicsMathLib.LayerObjectClass.IsVisible(graphy, pt1) Then
                    text.Replaced()
                    TextList.Add(text)
                End If

            Else
                Continue For
            End If
        Next


        Return TextList
    End Function

    '获取移动点
    Private Function GetMovePt(pt As Autodesk.Revit.DB.XYZ, ang As Double, width As Double) As CadLib.PointDouble
        ' Moves the picked point 400 along the direction ang − 45, using the same angle units as
        ' the text's Angle.
        Dim pt1 = RevitCXConversionLib.TransformGraphy.XYToPointDouble(pt)
        pt1 = GraphicsMathLib.ComponentMath.GetExtendPt(pt1, ang - 45, 400)
        Return pt1
    End Function


    ''' <summary>
    ''' Returns a closed outline of five points: the insertion point, that point moved along the
    ''' text angle by MBR.XMax, then moved perpendicular by MBR.YMax, the matching corner back at
    ''' the start side, and finally the first point repeated. MBR.XMax and MBR.YMax are used as the
    ''' text's length and height.
    ''' </summary>
    Public Shared Function GetTextToPs(ByVal text As CadLib.TextObjectBlock) As CadLib.PointDouble()
        Dim ps(4) As CadLib.PointDouble
        Dim BasePoint As New CadLib.PointDouble(text.X, text.Y)
        Dim length As Double = text.MBR.XMax
        Dim height As Double = text.MBR.YMax
        ps(0) = BasePoint
        ps(1) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(0), text.Angle, length)
        ps(2) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(1), text.Angle + 90, height)
        ps(3) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(0), text.Angle + 90, height)
        ps(4) = ps(0)
        Return ps
    End Function

    Private Function PsToGraphicsBlock(ps() As CadLib.PointDouble) As CadLib.GraphicsBlock
        ' n points give n − 1 segments, so a five-point outline becomes four edges joined into one
        ' block.
        Dim gras(ps.Length - 2) As CadLib.GraphicsBlock
        For i As Integer = 0 To ps.Length - 2
            gras(i) = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ps(i), ps(i + 1))
        Next
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(gras)
    End Function

    '一键转化
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        '判断当前是否在开启的视图中执行命令，否则窗体的行为会存在问题。
        If PubModule.m_doc.ActiveView.Name <> ViewName Then
            Return
        End If
        ' The conversion itself runs through the handler event, not inside the click.
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.RoomChange)
    End Sub

    '窗体关闭前
    Private Sub RoomChange_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Runs first so that strs holds the current settings before CloseRoom saves them.
        CacheUIDataToSql()

        ' While a handler event is still running the close is cancelled; otherwise this form is
        ' registered as the target and CloseRoom is raised, and ChangeModel's CloseRoom case saves
        ' strs.
        If FuncIxreVik.PubModule.m_Handler.IsEventRun Then
            '独立事件未执行完，窗体不可关闭，避免后续
            e.Cancel = True
        Else
            '取消显示符号
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(EnumshowType.CloseRoom)

            FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.HideWall)
        End If

    End Sub

    '调整窗体大小
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btn_Setting.Click
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, Me.SplitContainer1)
    End Sub
    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        '加载房间标注
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        ' ChangeModel's ShowRoom case reads cbShow, so toggling the box reapplies tag visibility
        ' at once.
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(EnumshowType.ShowRoom)
    End Sub


#End Region

#Region "Item2023-11-10新增"
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn_GetText.Click
        '此函数在窗体中，当窗体无法更新时，需要调用按钮表达事件。
        If PubModule.m_doc.ActiveView.Name <> ViewName Then
            Return
        End If
        AnalogButton.AnalogButton.SetOk()
        ' Starts the pickup loop in ChangeModel through the handler.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(EnumshowType.Pickup)
    End Sub

    ''' <summary>
    ''' Normalizes the keyword box: full-width commas become ASCII commas and empty or space-only
    ''' entries are removed, so "A，，B, " becomes "A,B". Entries are not trimmed, and a box with no
    ''' entries is left unchanged.
    ''' </summary>
    Private Sub txtRoomName_LostFocus(sender As Object, e As EventArgs) Handles txtRoomName.LostFocus
        '此函数在窗体中，当窗体无法更新时，需要调用按钮表达事件。
        Dim roomstrs As String = Me.txtRoomName.Text.Replace("，", ",")
        Dim res() As String = roomstrs.Split(",")
        Dim qhstr As New List(Of String)
        For i = 0 To res.Length - 1
            If res(i).Trim(" ") = "" Then
                Continue For
            Else
                qhstr.Add(res(i))
            End If
        Next
        If qhstr.Count > 0 Then
            Me.txtRoomName.Text = qhstr(0)
            For j = 1 To qhstr.Count - 1
                Me.txtRoomName.Text = Me.txtRoomName.Text & "," & qhstr(j)
            Next
        End If
    End Sub
    Private Sub BtnVerificationList_Click(sender As Object, e As EventArgs) Handles BtnSupTransformation.Click
        '此函数在窗体中，当窗体无法更新时，需要调用按钮表达事件。
        If PubModule.m_doc.ActiveView.Name <> ViewName Then
            Return
        End If
        AnalogButton.AnalogButton.SetOk()
        ' Registers this form with the handler before raising BomSupTransformation.
        FuncIxreVik.PubModule.m_Handler.m_Form = Me
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.BomSupTransformation)
    End Sub

#End Region

#Region "房间图形处理"
    ''' <summary>
    ''' 获取房间的边界图形
    ''' </summary>
    ''' <param name="proom"></param>
    ''' <returns></returns>
    Public Function GetRoomGraphicsBlock(ByVal proom As Architecture.Room) As CadLib.GraphicsBlock()
        ' Builds the outline from the first edge loop of the first planar face that GetAllFaceList
        ' returns, one segment per edge from end point to start point, with X and Y scaled from
        ' feet to millimetres (a 10 ft edge becomes 3048 mm). Other loops are ignored. Returns
        ' Nothing for a null room or when no face is found.
        If proom Is Nothing Then Return Nothing
        Dim faceList As List(Of PlanarFace) = PublicMethod.GetAllFaceList(PubModule.m_doc, proom)
        Dim gras As CadLib.GraphicsBlock() = Nothing
        If faceList.Count = 0 Then Return gras

        For Each roomEdge As Edge In faceList(0).EdgeLoops(0)
            Dim endPt As New CadLib.PointDouble(roomEdge.AsCurve().EndPoint().X * 304.8, roomEdge.AsCurve().EndPoint().Y * 304.8)
            Dim startPt As New CadLib.PointDouble(roomEdge.AsCurve().StartPoint().X * 304.8, roomEdge.AsCurve().StartPoint().Y * 304.8)
            If gras Is Nothing Then
                ReDim gras(0)
            Else
                ' The array grows by one element per edge; ReDim Preserve copies it each time.
                ReDim Preserve gras(gras.Length)
            End If
            gras(gras.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy(endPt, startPt)
        Next
        Return gras
    End Function

    ''' <summary>
    ''' 设置平面视图范围
    ''' </summary>
    Public Shared Sub sectioning(ByVal m_doc As Document, ByVal drawingViewPlan As ViewPlan, Optional ByVal sectInt As Integer = 2100, Optional ByVal BottomClipPlane As Double = 0, Optional ByVal isTou As Boolean = False)
        ' Sets the plan's view range relative to its own level, converting millimetre inputs to
        ' feet. Must run inside an open transaction; any API failure is swallowed and the range is
        ' left as it was.
        Dim planView As ViewPlan = drawingViewPlan
        Dim curLevel As Level = planView.GenLevel
        Dim nextLevel As Level
        Dim floorHeight As Double
        '首层取室外地坪
        If Not isTou AndAlso RevitDBOClass.GetPropertyValue(curLevel, "楼层编号", m_doc) <> "" AndAlso RevitDBOClass.GetPropertyValue(curLevel, "楼层编号", m_doc) = "1" Then
            Dim sql As String = "select prjvalue from Prj_Information where prjname='室外地坪'"
            Dim ds As DataSet = Nothing
            Dim errStr As String = ""
            SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, ds, errStr)
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then BottomClipPlane = CDbl(ds.Tables(0).Rows(0)("prjvalue").ToString()) * 1000
        End If

        nextLevel = RevitFloorClass.GetNextFloorLevel(m_doc, curLevel)
        ' Without a next level, or when the next level is the same one, the floor height defaults
        ' to 9.8425 ft, which is 3000 mm at 304.8 mm per foot.
        If nextLevel Is Nothing OrElse curLevel.Id.ToString() = nextLevel.Id.ToString() Then
            floorHeight = 9.84251968503937
        Else
            ' Level elevations are in feet, so the difference is already in Revit units.
            floorHeight = nextLevel.Elevation - curLevel.Elevation
        End If

        Try
            Dim viewRange As PlanViewRange = planView.GetViewRange()
            viewRange.SetLevelId(PlanViewPlane.TopClipPlane, planView.GenLevel.Id)
            viewRange.SetOffset(PlanViewPlane.TopClipPlane, floorHeight)
            ' The cut plane is sectInt millimetres converted to feet and capped at the floor
            ' height: the default 2100 gives about 6.89 ft, and a 2000 mm storey (about 6.56 ft)
            ' caps it at 6.56 ft.
            Dim cutOffset As Double = sectInt / 304.8
            If cutOffset > floorHeight Then cutOffset = floorHeight
            viewRange.SetLevelId(PlanViewPlane.CutPlane, planView.GenLevel.Id)
            viewRange.SetOffset(PlanViewPlane.CutPlane, cutOffset)
            viewRange.SetLevelId(PlanViewPlane.BottomClipPlane, planView.GenLevel.Id)
            ' The bottom clip and the view depth share the same offset.
            viewRange.SetOffset(PlanViewPlane.BottomClipPlane, BottomClipPlane / 304.8)
            viewRange.SetLevelId(PlanViewPlane.ViewDepthPlane, planView.GenLevel.Id)
            viewRange.SetOffset(PlanViewPlane.ViewDepthPlane, BottomClipPlane / 304.8)
            planView.SetViewRange(viewRange)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 获取当前视图所有房间的图形
    ''' </summary>
    Public Function GetRoomDicAll() As Dictionary(Of ElementId, CadLib.GraphicsBlock)
        ' Maps each room visible in the active view, on any level, to its outline; rooms for which
        ' ConstructGraphy returns Nothing are left out.
        Dim roomDic As New Dictionary(Of ElementId, CadLib.GraphicsBlock)
        Dim rooms As List(Of Element) = New FilteredElementCollector(PubModule.m_doc, PubModule.m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Rooms).WhereElementIsNotElementType().ToElements().ToList
        For Each ele As Element In rooms
            Dim roomGraphy As CadLib.GraphicsBlock() = GetRoomGraphicsBlock(CType(ele, Room))
            Dim roomRegion As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomGraphy)
            If roomRegion Is Nothing Then
                Continue For
            End If
            roomDic.Add(ele.Id, roomRegion)
        Next
        Return roomDic
    End Function

    ''' <summary>
    ''' 获取与框范围重叠的房间
    ''' </summary>
    Public Function GetRoomDicByBox(ByVal boxmbr As CadLib.MBRDoubleVar) As List(Of Element)
        ' Keeps rooms on the active view's level whose outline bounding rectangle overlaps the
        ' box, so rooms only partly inside are included; PickBoxChange groups these as the
        ' existing rooms.
        Dim roomList As New List(Of Element)
        Dim rooms As List(Of Element) = New FilteredElementCollector(PubModule.m_doc, PubModule.m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Rooms).WhereElementIsNotElementType().ToElements().Where(Function(x) x.LevelId = PubModule.m_doc.ActiveView.GenLevel.Id).ToList
        For Each ele As Element In rooms
            Dim roomGraphy As CadLib.GraphicsBlock() = GetRoomGraphicsBlock(CType(ele, Room))
            Dim roomRegion As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomGraphy)
            If roomRegion Is Nothing Then
                Continue For
            End If
            Dim roomMbr As CadLib.MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(roomRegion)
            If GraphicsMathLib.OverlayClass.IsMbrOver(roomMbr, boxmbr) Then roomList.Add(ele)
        Next
        Return roomList
    End Function

    ''' <summary>
    ''' 获取包含该点的房间
    ''' </summary>
    Public Function GetRoomListByPt(ByVal pt As CadLib.PointDouble) As List(Of Element)
        ' Returns every room on the active level whose outline contains the point; overlapping
        ' rooms can give more than one result.
        Dim roomList As New List(Of Element)
        Dim rooms As List(Of Element) = New FilteredElementCollector(PubModule.m_doc, PubModule.m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Rooms).WhereElementIsNotElementType().ToElements().Where(Function(x) x.LevelId = PubModule.m_doc.ActiveView.GenLevel.Id).ToList
        For Each ele As Element In rooms
            Dim roomGraphy As CadLib.GraphicsBlock() = GetRoomGraphicsBlock(CType(ele, Room))
            Dim roomRegion As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomGraphy)
            If roomRegion Is Nothing Then
                Continue For
            ElseIf GraphicsMathLib.OverlayClass.IsPointInGraphy(roomRegion, pt) Then
                roomList.Add(ele)
            End If
        Next
        Return roomList
    End Function

    ''' <summary>
    ''' 新建房间与原有房间图形相同时的处理
    ''' </summary>
    Public Sub DelSamGraEle(ByRef EleList As List(Of Room), ByRef RoomTagList As List(Of Element), ByRef pmReFailList As List(Of InspectClass), Optional ByVal ChangeName As Boolean = True)
        ' Must run inside an open transaction. New rooms are grouped by identical outline, and
        ' each group is paired with the first old group in BeforeRoomGroup whose outline passes
        ' IsSameGra; the paired old group is then removed so it cannot pair again.
        Dim tagFamily As Autodesk.Revit.DB.Family = CreateDetailElement.GetFamily(PubModule.m_doc, "房间转化标记-橄榄绿-2.5-黑体")
        Dim TypeList As List(Of Element) = RevitVersionClass.GetFamilySymbols(tagFamily)
        Dim newRoomGroup As New Dictionary(Of CadLib.GraphicsBlock, List(Of Element))
        Dim newRooms As List(Of Element) = EleList.Select(Function(x) CType(x, Element)).ToList
        GetSameRoomDic(newRooms, newRoomGroup)

        For Each newPair As KeyValuePair(Of CadLib.GraphicsBlock, List(Of Element)) In newRoomGroup
            Dim k As Integer = 0
            While k < BeforeRoomGroup.Count
                Dim oldPair As KeyValuePair(Of CadLib.GraphicsBlock, List(Of Element)) = BeforeRoomGroup.ElementAt(k)
                If IsSameGra(newPair.Key, oldPair.Key) Then
                    ' With ChangeName, old rooms of zero area are deleted, and the last one with
                    ' positive area is kept as oldRoom.
                    If ChangeName Then
                        Dim oldRoom As Room = Nothing
                        For Each ele As Element In oldPair.Value
                            Dim oldEle As Room = CType(ele, Room)
                            If oldEle.Area > 0 Then
                                oldRoom = oldEle
                            Else
                                Try
                                    PubModule.m_doc.Delete(ele.Id)
                                Catch ex As Exception
                                End Try
                            End If
                        Next

                        ' Names are compared by the part before the first space, and new rooms
                        ' with the same name as oldRoom are deleted: old "A 1" and new "A 7" both
                        ' give "A". If none match, oldRoom takes the first new room's name and
                        ' location, its tag is replaced by one of the styled type, and that first
                        ' new room is deleted.
                        If oldRoom IsNot Nothing Then
                            Dim oldName As String = oldRoom.Name.Split(" ").First
                            Dim isSame As Boolean = False
                            For Each newEle As Element In newPair.Value
                                If newEle.Name.Split(" ").First = oldName Then
                                    isSame = True
                                    DelRoom(newEle, RoomTagList, pmReFailList, ChangeName)
                                End If
                            Next

                            If Not isSame Then
                                '原有房间改用新名称
                                Dim oldTag As Element = Nothing
                                Try
                                    oldTag = RoomTagList.Find(Function(x) CType(x, Architecture.RoomTag).Room.Id.IntegerValue = oldRoom.Id.IntegerValue)
                                Catch ex As Exception
                                End Try
                                If oldTag IsNot Nothing Then
                                    Try
                                        PubModule.m_doc.Delete(oldTag.Id)
                                    Catch ex As Exception
                                    End Try
                                End If
                                oldRoom.Name = newPair.Value(0).Name.Split(" ").First
                                CType(oldRoom.Location, LocationPoint).Point = CType(newPair.Value(0).Location, LocationPoint).Point
                                ' The new tag is placed at oldRoom's moved location point.
                                Dim newTag As Architecture.RoomTag = PubModule.m_doc.Create.NewRoomTag(New LinkElementId(oldRoom.Id), New UV(CType(oldRoom.Location, LocationPoint).Point.X, CType(oldRoom.Location, LocationPoint).Point.Y), PubModule.m_doc.ActiveView.Id)
                                newTag.ChangeTypeId(TypeList(0).Id)
                                DelRoom(newPair.Value(0), RoomTagList, pmReFailList, ChangeName)
                            End If
                        Else
                            ' Every old room in this group had zero area, so the group is kept and
                            ' the search moves on to the next old group.
                            k += 1
                            Continue While
                        End If
                    Else
                        ' Without ChangeName every new room in the group is deleted, leaving the
                        ' old rooms as they were.
                        For Each newEle As Element In newPair.Value
                            DelRoom(newEle, RoomTagList, pmReFailList, ChangeName)
                        Next
                    End If
                    ' The loop exits right after this removal, so the shifted indexes are never
                    ' read.
                    BeforeRoomGroup.Remove(oldPair.Key)
                    Exit While
                End If
                k += 1
            End While
        Next
    End Sub

    ''' <summary>
    ''' 判断两个图形的线段是否相同
    ''' </summary>
    Public Function IsSameGra(ByVal Max As CadLib.GraphicsBlock, ByVal tempGra As CadLib.GraphicsBlock) As Boolean
        ' Both blocks must be UnionBlock. Returns True when every segment of the first block has a
        ' segment in the second with the same end points in either direction. The second block may
        ' hold extra segments: a square against the same square plus one more edge gives True, but
        ' with the arguments swapped it gives False.
        Dim begPt1 As CadLib.PointDouble, endPt1 As CadLib.PointDouble
        Dim begPt2 As CadLib.PointDouble, endPt2 As CadLib.PointDouble
        For Each gra As CadLib.GraphicsBlock In CType(Max, CadLib.UnionBlock).data
            gra.GetBegEndPoint(begPt1, endPt1)
            Dim isFind As Boolean = False
            Dim j As Integer = 1
            ' data is indexed here from 1 up to Count.
            While j <= CType(tempGra, CadLib.UnionBlock).data.Count
                Dim temp As CadLib.GraphicsBlock = CType(tempGra, CadLib.UnionBlock).data(j)
                temp.GetBegEndPoint(begPt2, endPt2)
                If (GraphicsMathLib.ComponentMath.IsSamePoint(begPt1, begPt2) AndAlso GraphicsMathLib.ComponentMath.IsSamePoint(endPt1, endPt2)) OrElse (GraphicsMathLib.ComponentMath.IsSamePoint(endPt1, begPt2) AndAlso GraphicsMathLib.ComponentMath.IsSamePoint(begPt1, endPt2)) Then
                    isFind = True
                    Exit While
                End If
                j += 1
            End While
            If Not isFind Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' 房间按图形相同分组
    ''' </summary>
    Public Sub GetSameRoomDic(ByRef roomlist As List(Of Element), ByRef roomdic As Dictionary(Of CadLib.GraphicsBlock, List(Of Element)))
        ' Appends to roomdic: each room joins the first group whose key outline it matches, and
        ' otherwise its own outline becomes a new key. Rooms without an outline, or that throw,
        ' are skipped. Because IsSameGra is called with the room's outline first, a room whose
        ' edges are a subset of a key's edges joins that group.
        Dim roomGraphy As CadLib.GraphicsBlock()
        Dim roomRegion As CadLib.GraphicsBlock
        Dim isFind As Boolean
        For Each ele As Element In roomlist
            Try
                roomGraphy = GetRoomGraphicsBlock(CType(ele, Room))
                roomRegion = GraphicsMathLib.LayerObjectClass.ConstructGraphy(roomGraphy)
                If roomRegion IsNot Nothing Then
                    isFind = False
                    For Each pair As KeyValuePair(Of CadLib.GraphicsBlock, List(Of Element)) In roomdic
                        If IsSameGra(roomRegion, pair.Key) Then
                            roomdic(pair.Key).Add(ele)
                            isFind = True
                            Exit For
                        End If
                    Next
                    ' {ele}.ToList starts a group that holds just this room.
                    If Not isFind Then roomdic.Add(roomRegion, {ele}.ToList)
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' 删除房间及其标记
    ''' </summary>
    Public Sub DelRoom(ByVal ele As Element, ByVal RoomTagList As List(Of Element), ByRef pmReFailList As List(Of InspectClass), Optional ByVal IsChange As Boolean = True)
        ' Must run inside an open transaction. Deletes the room and, if RoomTagList holds a tag
        ' for it, that tag. When IsChange is False, the first InspectClass entry that refers to
        ' the room through InsId or InsIdList is also removed. Each step has its own try, so the
        ' tag is still deleted if deleting the room fails.
        Dim eleTag As Element = Nothing
        Try
            ' An exception during the search, such as a tag whose Room is Nothing, is caught and
            ' leaves eleTag as Nothing.
            eleTag = RoomTagList.Find(Function(x) CType(x, Architecture.RoomTag).Room.Id.IntegerValue = ele.Id.IntegerValue)
        Catch ex As Exception
        End Try

        Try
            If Not IsChange Then
                For i As Integer = 0 To pmReFailList.Count - 1
                    Dim inspectItem As InspectClass = pmReFailList(i)
                    If inspectItem.InsId IsNot Nothing AndAlso inspectItem.InsId.IntegerValue = ele.Id.IntegerValue Then
                        ' RemoveAt is followed by Exit For, so only one entry is removed and
                        ' indexes never shift under the loop.
                        pmReFailList.RemoveAt(i)
                        Exit For
                    End If
                    If inspectItem.InsIdList IsNot Nothing AndAlso inspectItem.InsIdList.Contains(ele.Id) Then
                        pmReFailList.RemoveAt(i)
                        Exit For
                    End If
                Next
            End If
            PubModule.m_doc.Delete(ele.Id)
        Catch ex As Exception
        End Try

        If eleTag IsNot Nothing Then
            Try
                PubModule.m_doc.Delete(eleTag.Id)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

End Class
