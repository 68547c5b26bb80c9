' Runs requests from outside Revit inside Revit's API context as an external event handler. The
' caller fills the public fields (function name, node name, type id, UI document and element
' collections) and raises the event. Execute then opens the type properties dialog, starts
' placement of a type, or reconfigures the active view and then starts placement. Placement of a
' family type is tracked in two steps: DocumentChanged only raises IdleFlag, and the next Idling
' pass attaches the storage entity to the type and its instances inside a transaction. Room
' requests go through CreateRoom, which loops on picked points instead of posting a placement
' request.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports ComponentFunctionLib.GeometryClass
Imports FuncIxreVik.PubModule
Imports ProjectXmlAndImge.ReadClassAndImage
Imports RevitLibIxreVik.GetRevitElementClass
Imports RevitLibIxreVik.RevitClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitVersionClass
Imports Autodesk.Revit.DB.Architecture
Imports RevitLibIxreVik.SysFunc
Imports RevitLibIxreVik

''' <summary>
'''     用于将Revit外部的事务，传入到Revit内部，补充Revit的外部事件操作
'''      如果添加族，那么会需要打开文件获取调用方法，因为Revit的API接口，都在Revit中执行
''' </summary>
Public Class OpenFunc
    Implements IExternalEventHandler

    ''' <summary>
    ''' Selects the branch in Execute; the default single space matches no case, so Execute returns
    ''' without acting until a caller sets "编辑类型", "Create" or "SetView".
    ''' </summary>
    Public m_FuncName As String = " "
    ''' <summary>
    ''' Node name that decides the view range, the transparency levels, the entity written after
    ''' placement, and whether placement is monitored at all (grid, reference plane and room are
    ''' not).
    ''' </summary>
    Public m_SelNode As String = ""
    ''' <summary>
    ''' Name written to ROOM_NAME of each room that CreateRoom renames or creates.
    ''' </summary>
    Public m_TypeName As String = ""
    Public Shared commandData As ExternalCommandData ''此实例，在外部程序中赋予数值
    Public m_revit As ExternalCommandData = Nothing
    Public m_activeDoc As Document
    Public m_uidoc As UIDocument
    Public m_elements As ElementSet
    Public m_selectid As ElementId = Nothing
    ''' <summary>
    ''' Id of the element type to place; an IntegerValue of 0 is taken as a request to create rooms
    ''' instead of placing a type.
    ''' </summary>
    Public m_elemid As ElementId = Nothing
    ''data维护事务组，可以进行 同时的多主体协同交互进行  本教程不实现（多主体） 只实现单主体
    Public t As Transaction
    Public m_app As UIApplication
    ''' <summary>
    ''' Keys of m_AllElem whose elements ShowElem unhides; every other key listed in m_AllNodeStr
    ''' has its elements hidden.
    ''' </summary>
    Public m_ShowElem As New List(Of String)
    ''' <summary>
    ''' Keyed by node name; each item must be a List(Of Element), because the transparency and
    ''' visibility methods cast items directly to that type.
    ''' </summary>
    Public m_AllElem As New Collection
    Public m_AllNodeStr As New List(Of String)

    ''' <summary>
    ''' Raised by DocumentChangedForSomething and consumed by IdlingHandler; while it is False,
    ''' idling passes return at once and the handler stays attached.
    ''' </summary>
    Public IdleFlag As Boolean = False
    ''' <summary>
    ''' Instance count of the type taken before placement; IdlingHandler writes entities only once
    ''' the count exceeds it.
    ''' </summary>
    Public haveCount As Integer = 0

    '设置活动窗体到最前面
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetForegroundWindow", SetLastError:=True)>
    Friend Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        m_app = app
        ' Nothing can run without a UI document, and m_activeDoc is refreshed on every call so
        ' later steps act on the current document.
        If m_uidoc Is Nothing Then Return
        m_activeDoc = m_uidoc.Document
        Dim view As View = app.ActiveUIDocument.ActiveView
        ''调用调整过的Revit界面程序
        Select Case m_FuncName
            Case "编辑类型" ''菜单调用
                InitDoc(m_activeDoc)
                ''以下执行添加的操作
                SetSelectElemId(app.ActiveUIDocument, m_selectid)
                ' A posted command runs only after this handler returns, so the selection set just
                ' before it is what the Type Properties dialog opens on.
                Dim postCommand As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.TypeProperties)
                app.PostCommand(postCommand)
                Return
            Case "Create" ''放置
                GoTo CreateElem
            Case "SetView" ''调用设置视口
                GoTo SetViewPrj
            Case Else
                Return
        End Select

' Reached only from "Create"; the SetView branch repeats the same placement steps at its end,
' guarded by a null check on m_elemid.
CreateElem: '创建添加

        '打开放置构建的时候，将Revit主窗口置于最前，然后再放置
        Dim MainHwnd As IntPtr
        ' Brings Revit's main window forward so the user's next click lands in the model view
        ' rather than in the calling window.
        MainHwnd = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetForegroundWindow(MainHwnd)

        '如果是轴网，参照平面 ，房间，则直接打开方程框，不进行监控
        If m_elemid.IntegerValue = 0 Then '如果是房间创建，那么进行房间的创建
            CreateRoom()

        Else '否则是其他构建的创建

            '为了方便判断开始计算时候，记录数量，主要用于监控构件的放置
            haveCount = 0
            ' Baseline count: if five instances of the type already exist, haveCount is 5 and only
            ' a sixth instance lets IdlingHandler write the entity.
            Dim selectElems As IList(Of Element) = GetElementByType(app.ActiveUIDocument.Document, m_activeDoc.GetElement(m_elemid))
            If Not selectElems Is Nothing Then
                If selectElems.Count > 0 Then haveCount = selectElems.Count
            End If

            Dim elementType As ElementType = m_activeDoc.GetElement(m_elemid)


            ' Revit carries out the placement request after Execute returns, so its outcome is
            ' observed through the events attached below rather than here.
            m_uidoc.PostRequestForElementTypePlacement(elementType)

        End If

        ' The DocumentChanged handler detaches itself on the first change, and the Idling handler
        ' detaches after its single flagged pass.
        If m_SelNode <> "轴网" AndAlso m_SelNode <> "参照平面" AndAlso m_SelNode <> "房间" Then
            AddHandler m_app.Idling, AddressOf IdlingHandler
            ''接着进行事件监控，然后把已经选择的实体赋予给元素，
            ''设置添加事件, 移动事件
            AddHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething
        End If

        ''Revit 外执行有执行位置限制 只能在Revit API环境中操作
        Exit Sub
SetViewPrj: '设置视口可见性隐藏参照平面
        ''每次进行还起始只要添加，多事务 时间存在
        Dim tx As New Transaction(m_activeDoc, "SetView")
        tx.Start()

        ''设置视口可见性
        view.Parameter(BuiltInParameter.VIEW_PHASE_FILTER).Set(New ElementId(-1)) ''-1阶段
        view.Parameter(BuiltInParameter.VIEW_DETAIL_LEVEL).Set(0) '默认
        view.Parameter(BuiltInParameter.VIEW_DISCIPLINE).Set(CInt(ViewDiscipline.Architectural)) ''建筑/空 选择
        view.Parameter(BuiltInParameter.VIEW_SCALE_PULLDOWN_METRIC).Set(4095) '1:出图
        If m_SelNode = "砌体拉结筋" Then
            view.Parameter(BuiltInParameter.VIEW_SKETCH_PLANE_HIDDEN).Set(2)
        Else '通过判断 然后设置
            view.Parameter(BuiltInParameter.VIEW_SKETCH_PLANE_HIDDEN).Set(3)
        End If


        ''遍历得到视口的所有过滤器，设置为视口可见
        view.AreModelCategoriesHidden = False
        ' Every filter applied to the view is made visible, so no filter hides elements during
        ' placement.
        For Each filterElemId In view.GetFilters()
            view.SetFilterVisibility(filterElemId, True)
        Next
        view.DisplayStyle = DisplayStyle.ShadingWithEdges

        ''如果视口是平面视口，那么设置视口范围
        Dim planView As ViewPlan = TryCast(view, ViewPlan)
        If planView IsNot Nothing Then
            Dim sourceLevel As Level = m_activeDoc.GetElement(planView.GenLevel.Id)
            Dim level7 = GetFloorLevelHeight(m_activeDoc, sourceLevel)
            ''获取视口的范围进行设置  并设置空间范围,首先设置基准
            Dim viewRange As PlanViewRange = planView.GetViewRange()
            Select Case m_SelNode
                Case "楼地面", "内墙面", "外墙面", "墙裙", "门", "窗", "洞", "飘窗", "转角飘窗", "门联窗", "壁龛", "房间"
                    viewRange.SetLevelId(PlanViewPlane.CutPlane, planView.GenLevel.Id)
                    ' Revit lengths are in feet, so millimetres are divided by 304.8: for these
                    ' finish and opening nodes, 2100 mm puts the cut and top planes about 6.89 ft
                    ' above the view's level.
                    viewRange.SetOffset(PlanViewPlane.CutPlane, 2100 / 304.8)
                    viewRange.SetLevelId(PlanViewPlane.TopClipPlane, planView.GenLevel.Id)
                    viewRange.SetOffset(PlanViewPlane.TopClipPlane, 2100 / 304.8)
                Case Else
                    viewRange.SetLevelId(PlanViewPlane.CutPlane, planView.GenLevel.Id)
                    ' Other nodes cut at the height from GetFloorLevelHeight plus 3000 mm (about
                    ' 9.84 ft); if that height is 10 ft, the cut and top planes sit about 19.84 ft
                    ' above the level.
                    viewRange.SetOffset(PlanViewPlane.CutPlane, level7 + 3000 / 304.8)
                    viewRange.SetLevelId(PlanViewPlane.TopClipPlane, planView.GenLevel.Id)
                    viewRange.SetOffset(PlanViewPlane.TopClipPlane, level7 + 3000 / 304.8)
            End Select


            viewRange.SetLevelId(PlanViewPlane.BottomClipPlane, planView.GenLevel.Id)
            ' The bottom and view depth planes both sit 3000 mm below the level, so they coincide.
            viewRange.SetOffset(PlanViewPlane.BottomClipPlane, -3000 / 304.8)
            viewRange.SetLevelId(PlanViewPlane.ViewDepthPlane, planView.GenLevel.Id)
            viewRange.SetOffset(PlanViewPlane.ViewDepthPlane, -3000 / 304.8)
            planView.SetViewRange(viewRange)
        End If

        ''设置可见性，把除了开始的基本构建，全部隐藏掉
        SetVisibility()

        tx.Commit()

        ' Starting tx again after Commit opens a new transaction on the same document for the
        ' override and visibility changes.
        tx.Start()
        SetFloorTM()
        SetWallTM()
        ShowElem()
        tx.Commit()

        ''如果已经打开参照平面命令的话，那么只要直接再打开一个
        If m_SelNode = "参照平面" Then
            ' If this check fails, neither the reference-plane command nor the placement step
            ' below runs.
            If Not Decorate.CheckViewPlan(m_app, m_activeDoc) Then Return
            ''执行现有命令
            Dim postCommand As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ReferencePlane)
            app.PostCommand(postCommand)
        End If

        ' Same placement start and event hookup as CreateElem, run after the view has been
        ' prepared.
        If m_elemid IsNot Nothing Then
            Dim mainHandle As IntPtr
            mainHandle = Autodesk.Windows.ComponentManager.ApplicationWindow
            SetForegroundWindow(mainHandle)

            '如果是轴网，参照平面 ，房间，则直接打开方程框，不进行监控
            If m_elemid.IntegerValue = 0 Then '如果是房间创建，那么进行房间的创建
                CreateRoom()

            Else '否则是其他构建的创建

                '为了方便判断开始计算时候，记录数量，主要用于监控构件的放置
                haveCount = 0
                Dim selectElems As IList(Of Element) = GetElementByType(app.ActiveUIDocument.Document, m_activeDoc.GetElement(m_elemid))
                If Not selectElems Is Nothing Then
                    If selectElems.Count > 0 Then haveCount = selectElems.Count
                End If

                Dim elementType As ElementType = m_activeDoc.GetElement(m_elemid)


                m_uidoc.PostRequestForElementTypePlacement(elementType)

            End If

            If m_SelNode <> "轴网" AndAlso m_SelNode <> "参照平面" AndAlso m_SelNode <> "房间" Then
                AddHandler m_app.Idling, AddressOf IdlingHandler
                ''接着进行事件监控，然后把已经选择的实体赋予给元素，
                ''设置添加事件, 移动事件
                AddHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething
            End If
        End If

    End Sub

    ''' <summary>
    ''' Performs the deferred write once flagged. It proceeds only while the type's "构件类型" property
    ''' reads empty, and then compares the current instance count with haveCount. If new instances
    ''' exist, it clears old properties on the type and on each instance and sets the GetEntity
    ''' result on them, all in one transaction.
    ''' </summary>
    Public Sub IdlingHandler(ByVal sender As Object, ByVal args As IdlingEventArgs)
        Dim theApp As UIApplication = CType(sender, UIApplication)
        If Not IdleFlag Then Return
        Dim entity As Entity = GetEntity(m_SelNode, m_activeDoc, Nothing, "")

        Dim elmentType As ElementType = theApp.ActiveUIDocument.Document.GetElement(m_elemid)

        If GetPropertyValue(elmentType, "构件类型", m_activeDoc) = "" Then
            Dim selectElems As IList(Of Element) = GetElementByType(theApp.ActiveUIDocument.Document, elmentType)
            If Not selectElems Is Nothing Then
                ' With a baseline of 5 and 6 instances now present, all six instances, not only
                ' the new one, are cleared and given the entity.
                If selectElems.Count > haveCount Then
                    Dim t As Transaction = New Transaction(theApp.ActiveUIDocument.Document, "SetProperty")
                    t.Start()
                    ClearProperty(elmentType)
                    elmentType.SetEntity(entity)
                    For n As Integer = 0 To selectElems.Count - 1
                        ' A failure on one instance is swallowed, so the others in the same
                        ' transaction still receive the entity.
                        Try
                            ClearProperty(selectElems(n))
                            selectElems(n).SetEntity(entity)
                        Catch ex As Exception

                        End Try
                    Next
                    t.Commit()

                End If
            End If
        End If


        ' Once IdleFlag is set, the handler runs a single pass, clears the flag and then detaches.
        IdleFlag = False
        RemoveHandler theApp.Idling, AddressOf IdlingHandler
    End Sub

    ''用于事件监控，给监控的信息赋予实体任务
    Public Sub DocumentChangedForSomething(ByVal sender As Object, ByVal e As DocumentChangedEventArgs)
        ''主体声明事件监控 Idle 事件 不改变 API 上下文 不会修改 数据库
        IdleFlag = True

        ' Detaching here means only the first change after placement flags the idling pass; later
        ' edits do not trigger it again.
        RemoveHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething

    End Sub

    ''创建房间，可以调整
    Public Sub CreateRoom()

        If Not Decorate.CheckViewPlan(m_app, m_activeDoc) Then Return
        ' Rooms use the active view's level, and the picked point's Z is set to that level's
        ' elevation so IsPointInRoom tests at that height.
        Dim sourceLevel As Level = m_activeDoc.ActiveView.GenLevel ' 获取选择图的标高
        Dim tx4 As New Transaction(m_activeDoc, "CreateRoom")

        ' The loop has no exit condition and ends only on an exception, in practice when the user
        ' cancels PickPoint; the Catch then commits any open transaction and returns.
        Do
            Dim editPt As XYZ = XYZ.Zero
            Try
                tx4.Start()
                ' 选择一个房间
                editPt = m_app.ActiveUIDocument.Selection.PickPoint("选择一个房间来修改其名称。单击处若不存在房间，将会新建一个房间。")
                ' 调整Z坐标位置
                editPt = New XYZ(editPt.X, editPt.Y, sourceLevel.Elevation)
                ' 获取点击处的房间...
                Dim roomList As List(Of Room) = GetRooms(m_activeDoc, sourceLevel)
                Dim ishave As Boolean = False
                For Each R As Room In roomList
                    ' Only the first room containing the point is renamed; Exit For stops the
                    ' search there.
                    If R.IsPointInRoom(editPt) Then
                        ' ... 并进行相应的修改
                        R.Parameter(BuiltInParameter.ROOM_NAME).Set(m_TypeName)
                        ishave = True
                        Exit For
                    End If
                Next
                If Not ishave Then
                    ' When no room contains the point, a room is created at the picked XY on the
                    ' level, tagged in the active view and named.
                    Dim room As Room = m_activeDoc.Create.NewRoom(sourceLevel, New UV(editPt.X, editPt.Y))
                    If room IsNot Nothing Then
                        Dim linkElemid As LinkElementId = New LinkElementId(room.Id)
                        Dim roomTag As IndependentTag = m_activeDoc.Create.NewRoomTag(linkElemid, New UV(editPt.X, editPt.Y), m_activeDoc.ActiveView.Id)
                        room.Parameter(BuiltInParameter.ROOM_NAME).Set(m_TypeName)
                    End If

                End If
            Catch ex As Exception

                ' Each finished iteration was already committed at the loop's end; this commit
                ' also keeps whatever the interrupted iteration changed.
                If tx4.HasStarted() Then tx4.Commit()
                Return
            End Try
            tx4.Commit()
        Loop


    End Sub

    ''设置楼面透明度 板
    Private Sub SetFloorTM()
        '1===== 设置透明度
        Dim trans As New List(Of Element)
        ' Changes view overrides, so it must run inside an open transaction; Execute calls it in
        ' the second one.
        trans.AddRange(CType(m_AllElem.Item("现浇板"), List(Of Element)))

        ' Surface transparency runs from 0 to 100: slabs get 60 for the ceiling, slab-haunch and
        ' column-cap nodes, 1 for beam nodes, and 0 (opaque) otherwise.
        Dim tm As Integer = 0 '不透明
        ''并根据不同的类别设置为不同的透明度
        Select Case m_SelNode
            Case "天棚"
                tm = 60 ''设置为半透明
            Case "板加腋", "柱帽"
                tm = 60 ''设置为半透明
            Case "框架梁", "次梁", "独立梁", "连梁", "暗梁", "楼梯梁", "梁加腋"
                tm = 1
            Case Else

        End Select
        For Each ele As Element In trans
            '获取元素
            If Not ele.IsValidObject Then Continue For
            Dim obs As OverrideGraphicSettings = m_activeDoc.ActiveView.GetElementOverrides(ele.Id)
            obs.SetSurfaceTransparency(tm)
            ' The existing overrides are read back and only their transparency changes, so other
            ' overrides on the element are kept.
            m_activeDoc.ActiveView.SetElementOverrides(ele.Id, obs)
        Next
    End Sub
    ''设置墙的透明度 门窗洞
    Private Sub SetWallTM()
        Dim trans As New List(Of Element)
        ' Exterior and interior masonry walls get the same transparency.
        trans.AddRange(CType(m_AllElem.Item("砌体外墙"), List(Of Element)))
        trans.AddRange(CType(m_AllElem.Item("砌体内墙"), List(Of Element)))

        ' 50 for door, window and opening nodes, 75 for lintel, ring-beam and sill nodes, else 0.
        Dim tm As Integer = 0 '不透明
        ''并根据不同的类别设置为不同的透明度
        Select Case m_SelNode
            Case "门", "窗", "洞", "飘窗", "转角飘窗", "门联窗", "壁龛"
                tm = 50
            Case "过梁", "反梁", "圈梁", "窗台"
                tm = 75
            Case Else
        End Select
        For Each ele As Element In trans
            '获取元素
            If Not ele.IsValidObject Then Continue For
            Dim obs As OverrideGraphicSettings = m_activeDoc.ActiveView.GetElementOverrides(ele.Id)
            obs.SetSurfaceTransparency(tm)
            m_activeDoc.ActiveView.SetElementOverrides(ele.Id, obs)
        Next
    End Sub

    ''设置类别可见性
    Private Sub SetVisibility()
        ''需要设置可见性的类别
        Dim Clist = {-2000011, -2000151, -2000100, -2000126, -2000032, -2000120, -2000014, -2001300, -2001330, -2001320, -2000023,
                          -2000035, -2000038, -2000180, -2000181, -2009030, -2001350, -2000480, -2000160, -2000161, -2000162, -2000066, -2000220, -2000260, -2000530}

        ' The ids are negative built-in category ids; a failure on one is swallowed so the
        ' remaining categories are still made visible.
        For Each i As Integer In Clist
            Dim cat As Category = Category.GetCategory(doc, New ElementId(i))
            ''编辑并设置其在Revit环境中设置其是否可见
            Try
                RevitVersionClass.SetVisibility(doc.ActiveView, cat, True)
            Catch ex As Exception

            End Try

        Next

    End Sub
    ''只显示本程序存在构建 ，即轴网，参照平面
    Private Sub ShowElem()

        Dim UnHideElemIDs As New List(Of ElementId)
        Dim HideElemIds As New List(Of ElementId)
        ''获取另外的类进行排查
        For Each elem As String In m_AllNodeStr
            ' Each node's elements go wholly to the unhide list or wholly to the hide list,
            ' depending on whether the node is in m_ShowElem.
            Dim allFamilyInstance As List(Of Element) = CType(m_AllElem.Item(elem), List(Of Element))
            If m_ShowElem.Contains(elem) Then
                For Each Item As Element In allFamilyInstance
                    If Not Item.IsValidObject Then Continue For
                    UnHideElemIDs.Add(Item.Id)
                Next
            Else
                For Each Item As Element In allFamilyInstance
                    If Not Item.IsValidObject Then Continue For
                    HideElemIds.Add(Item.Id)
                Next
            End If

        Next
        ''解锁隐藏，用于其他元素解锁
        RevitLibIxreVik.RevitClass.UnhideElements(m_activeDoc, m_activeDoc.ActiveView, UnHideElemIDs)
        ''锁定隐藏，用于所有元素其锁
        RevitLibIxreVik.RevitClass.HideElements(m_activeDoc, m_activeDoc.ActiveView, HideElemIds)

    End Sub

    ''' <summary>
    ''' Name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
End Class
