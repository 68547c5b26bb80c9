' Runs Revit model edits for a plan-drawing form from inside an external event, so that they
' happen in a valid API context. The caller fills the public fields, chooses a branch through
' excute, and raises the event; Execute then reads those fields, opens its own transaction and
' calls the private helpers. Branches switch display style, hide or tag elements, set view scale,
' spot elevation and tag leaders, preview or regenerate drawings, and delete generated views with
' their sheets. GetELeIdList turns a category name into element ids and is shared, so other code
' can call it without an instance.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports PlaneDrawLib.PlanDrawPublicClass
Imports RevitLibIxreVik
Imports System.Runtime.CompilerServices
Public Class LogoEventHandler
    Implements IExternalEventHandler
    ''' <summary>
    ''' Owning form; supplies tag lists, DrawingList, CreateList and combo/preview controls, and
    ''' must be set for every branch except 0 and 1.
    ''' </summary>
    Public dataClass As CreateBuildFrm = Nothing
    Public uidoc As UIDocument = Nothing
    ''' <summary>
    ''' Name of the target view, resolved to a ViewPlan through CreateBuildFrm.getNeedview at the
    ''' start of most branches.
    ''' </summary>
    Public GetView As String = Nothing
    Public whichView As String = Nothing
    ''' <summary>
    ''' Branch selector read by Execute: 0 style, 1 sectioning, 2 room tags, 3 door/window tags, 4
    ''' scale, 5 preview or generate, 6 hide/unhide, 7 and 8 delete drawings, 9 spot elevations.
    ''' </summary>
    Public excute As Integer = 0
    ''' <summary>
    ''' Reused across branches; branch 6 uses whatever view was last stored here rather than
    ''' resolving GetView again.
    ''' </summary>
    Public needview As ViewPlan = Nothing
    ''' <summary>
    ''' Only branch 6 reads this: True hides the collected elements, False unhides them.
    ''' </summary>
    Public ishide As Boolean = True
    ''' <summary>
    ''' Multipurpose option text: style name, category name, room-tag mode, "False"/other for tags,
    ''' or integer text for scale and sectioning.
    ''' </summary>
    Public typeName As String = ""
    ''' <summary>
    ''' Names of drawings that branch 8 deletes before regenerating.
    ''' </summary>
    Public isDel As List(Of String) = Nothing

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute

        Dim doc As Document = app.ActiveUIDocument.Document
        ' One transaction object is shared by all branches; branches 7 and 8 start and commit it
        ' once per deleted drawing.
        Dim tr As New Transaction(doc, "eventhing")

        Select Case excute


            Case 0
                Dim Needgetprintview As ViewPlan = Nothing
                CreateBuildFrm.getNeedview(GetView, Needgetprintview, doc)
                ' Returning before Start leaves no transaction open when no style was chosen.
                If typeName = "" Then
                    Return
                End If
                tr.Start()

                GetStyle(typeName, Needgetprintview)
                tr.Commit()
            Case 6
                Dim idlist As List(Of ElementId) = New List(Of ElementId)
                ' idlist is passed in empty because several GetELeIdList branches append to it
                ' with AddRange instead of replacing it.
                GetELeIdList(typeName, idlist, doc, dataClass, needview, whichView)
                If idlist.Count = 0 Then
                    Return
                End If
                tr.Start()


                If ishide Then
                    needview.HideElements(idlist)
                ElseIf ishide = False Then
                    needview.UnhideElements(idlist)
                End If
                tr.Commit()
            Case 1

                CreateBuildFrm.getNeedview(GetView, needview, doc)
                ' typeName must hold integer text here; CInt throws before the transaction starts
                ' if it does not.
                Dim ceng As Integer = CInt(typeName)
                tr.Start()
                sectioning(doc, needview, ceng, 0, False)
                tr.Commit()
            Case 2
                CreateBuildFrm.getNeedview(GetView, needview, doc)
                tr.Start()
                ' Each room-tag mode first removes every room tag in the view; the two "显示房间名称"
                ' modes then re-tag all rooms on the view's level. Any other typeName commits an
                ' empty transaction.
                If typeName = "不显示房间名称" Then
                    Dim roomids = (From x In New FilteredElementCollector(doc, needview.Id).OfCategory(BuiltInCategory.OST_RoomTags) Select x.Id).ToList
                    If roomids.Count > 0 Then
                        doc.Delete(roomids)
                    End If
                ElseIf typeName = "显示房间名称-带面积" Then

                    ' The level lookup below needs the view, so a missing view rolls back the
                    ' already started transaction instead of leaving it open.
                    If needview Is Nothing Then
                        tr.RollBack()
                        Return
                    End If
                    Dim rooms As List(Of Room) = MethodPublicClass.GetRooms(doc, needview.GenLevel)

                    Dim roomids = (From x In New FilteredElementCollector(doc, needview.Id).OfCategory(BuiltInCategory.OST_RoomTags) Select x.Id).ToList

                    If roomids.Count > 0 Then
                        doc.Delete(roomids)
                    End If
                    Dim roomidlist As List(Of ElementId) = New List(Of ElementId)

                    For Each r As Room In rooms
                        roomidlist.Add(r.Id)
                    Next
                    PlanDrawPublicClass.TagRoom(roomidlist, needview, doc, dataClass.roomtagList, "显示房间名称-带面积")
                ElseIf typeName = "显示房间名称-不带面积" Then
                    If needview Is Nothing Then
                        tr.RollBack()
                        Return
                    End If
                    Dim rooms As List(Of Room) = MethodPublicClass.GetRooms(doc, needview.GenLevel)
                    Dim roomidlist As List(Of ElementId) = New List(Of ElementId)

                    Dim roomids = (From x In New FilteredElementCollector(doc, needview.Id).OfCategory(BuiltInCategory.OST_RoomTags) Select x.Id).ToList

                    If roomids.Count > 0 Then
                        doc.Delete(roomids)
                    End If

                    For Each r As Room In rooms

                        roomidlist.Add(r.Id)
                    Next
                    PlanDrawPublicClass.TagRoom(roomidlist, needview, doc, dataClass.roomtagList, "显示房间名称-不带面积")
                End If
                tr.Commit()
            Case 3
                CreateBuildFrm.getNeedview(GetView, needview, doc)
                tr.Start()
                ' When the form shows "显示牵引线", leaders are toggled on every IndependentTag in the
                ' view; otherwise the form's WDHtagList is hidden or unhidden in the view. In both
                ' paths typeName "False" means off, any other text means on.
                If dataClass.DoorWin.Text = "显示牵引线" Then
                    Dim indtags = (From x In New FilteredElementCollector(doc, needview.Id).OfClass(GetType(IndependentTag)) Select x.Id).ToList
                    If typeName = "False" Then
                        HideTag(indtags, False)
                    Else
                        HideTag(indtags, True)
                    End If
                Else

                    If typeName = "False" Then
                        needview.HideElements(dataClass.WDHtagList)
                    Else
                        needview.UnhideElements(dataClass.WDHtagList)
                    End If
                End If
                tr.Commit()
            Case 4
                CreateBuildFrm.getNeedview(GetView, needview, doc)
                tr.Start()
                ' Sets the first parameter named "视图比例" to the integer in typeName, e.g. "100"
                ' gives 100.
                needview.GetParameters("视图比例")(0).Set((CInt(typeName)))
                tr.Commit()
            Case 5

                PublishModule.Pro = New ProgressClass
                PublishModule.Pro.frm.proClass = PublishModule.Pro
                PublishModule.Pro.StartProgress("开始生成，请稍等...")
                ' Progress increment per item: with 4 entries in CreateList this is 100 / 4 = 25.
                PublishModule.Val = 100 / (dataClass.CreateList.Count)

                ' An already generated drawing is only previewed; the old PreviewControl is
                ' disposed before a new one is hosted, so only one preview is alive at a time.
                If dataClass.DrawingList.Contains(GetView) Then
                    CreateBuildFrm.getNeedview(GetView, needview, doc)
                    If Not dataClass.ElementHost1.Child Is Nothing Then
                        CType(dataClass.ElementHost1.Child, PreviewControl).Dispose()
                        dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                    Else
                        dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                    End If

                Else
                    dataClass.EventWork(app.ActiveUIDocument, GetView, doc, whichView, dataClass)

                End If
                PublishModule.Pro.EndProgress()
            Case 8
                ' Cleared so that EventWork below regenerates without a single target view.
                GetView = Nothing

                PublishModule.Pro = New ProgressClass
                PublishModule.Pro.frm.proClass = PublishModule.Pro
                PublishModule.Pro.StartProgress("开始生成，请稍等...")
                PublishModule.Val = 100 / (dataClass.CreateList.Count)
                Dim needpic As ViewSheet = Nothing
                ' The active view is moved to a plan view first because Revit will not delete the
                ' view that is currently active.
                uidoc.ActiveView = MethodPublicClass.GetViewPlane(doc, Nothing)
                For Each yy As String In isDel
                    CreateBuildFrm.getNeedview(yy, needview, doc)
                    needpic = Nothing
                    ' needpic is reset before each lookup so a sheet found for an earlier name is
                    ' not deleted again.
                    GetPic(yy, needpic)
                    tr.Start()
                    If Not needpic Is Nothing Then
                        doc.Delete(needpic.Id)
                    End If
                    ' The sheet is deleted before its view, and each drawing commits in its own
                    ' transaction, so earlier deletions persist if a later one fails.
                    doc.Delete(needview.Id)
                    tr.Commit()
                Next

                dataClass.EventWork(app.ActiveUIDocument, GetView, doc, whichView, dataClass)
                dataClass.DrawingList.Clear()
                ' After regeneration the drawing list is emptied and the form is closed, ending
                ' the dialog session.
                dataClass.Close()

                PublishModule.Pro.EndProgress()

            Case 7
                Dim needpic As ViewSheet = Nothing
                ' Same deletion loop as branch 8, driven by DrawingList, without progress display
                ' or regeneration.
                uidoc.ActiveView = MethodPublicClass.GetViewPlane(doc, Nothing)
                For Each yy As String In dataClass.DrawingList
                    CreateBuildFrm.getNeedview(yy, needview, doc)
                    needpic = Nothing
                    GetPic(yy, needpic)
                    tr.Start()
                    If Not needpic Is Nothing Then
                        doc.Delete(needpic.Id)
                    End If
                    doc.Delete(needview.Id)

                    tr.Commit()


                Next
            Case 9
                CreateBuildFrm.getNeedview(GetView, needview, doc)
                ' Combo index is zero-based, so selecting the first entry gives 1.
                Dim ceng As Integer = dataClass.ComboBox1.SelectedIndex + 1
                Dim allsp As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(SpotDimension)).ToElements

                tr.Start()
                Dim spidlist As List(Of ElementId) = New List(Of ElementId)
                For Each ele As Element In allsp
                    ' Only spot dimensions whose type name matches this exact string are changed
                    ' and selected; all others are skipped.
                    If ele.Name <> "无符号_3mm_RomanD_0.7_水平线可见" Then
                        Continue For
                    End If


                    ele.GetParameters("显示高程")(0).Set(ceng)
                    spidlist.Add(ele.Id)
                Next
                ' The updated spot dimensions become the UI selection before the simulated
                ' confirmation.
                uidoc.Selection.SetElementIds(spidlist)
                AnalogButton.AnalogButton.SetOk()
                tr.Commit()

        End Select
    End Sub
    ''' <summary>
    ''' Toggles both HasLeader and the "引线" parameter, 1 for on and 0 for off. It reads elements
    ''' through FuncIxreVik.PubModule.doc, not the Execute document, and must run inside an open
    ''' transaction.
    ''' </summary>
    Private Sub HideTag(oldWalltag As List(Of ElementId), v As Boolean)
        For Each yy As ElementId In oldWalltag

            Dim indg As IndependentTag = FuncIxreVik.PubModule.doc.GetElement(yy)

            If v Then
                indg.HasLeader = True
                indg.GetParameters("引线")(0).Set(1)

            Else
                indg.HasLeader = False
                indg.GetParameters("引线")(0).Set(0)

            End If


        Next


    End Sub


    ''' <summary>
    ''' Scans every sheet in the module document; if several share the name, the last one found
    ''' wins, and needpic is left as passed when none matches.
    ''' </summary>
    Private Sub GetPic(viewname As String, ByRef needpic As ViewSheet)
        Dim VS As List(Of Element) = (From x In New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(ViewSheet)) Select x).ToList
        For Each sheet As ViewSheet In VS
            If sheet.Name = viewname Then
                needpic = sheet
            End If
        Next

    End Sub

    ''' <summary>
    ''' Maps the five style names to Revit display styles; any other name leaves the view unchanged.
    ''' </summary>
    Private Sub GetStyle(ByVal typeName As String, ByVal needview As ViewPlan)
        Select Case typeName
            Case "线框"
                needview.DisplayStyle = DisplayStyle.Wireframe
            Case "隐藏线"
                needview.DisplayStyle = DisplayStyle.HLR
            Case "着色"
                needview.DisplayStyle = DisplayStyle.ShadingWithEdges
            Case "一致的颜色"
                needview.DisplayStyle = DisplayStyle.FlatColors
            Case "真实"
                needview.DisplayStyle = DisplayStyle.Realistic
            Case Else
                Return
        End Select
    End Sub


    ''' <summary>
    ''' Resolves a category name to element ids for the given view. Slab and raft rebar names come
    ''' from the form's GetBanJ, falling back to an empty list when it returns Nothing. Several
    ''' later branches append with AddRange, so needList must already be a non-null list.
    ''' </summary>
    Public Shared Sub GetELeIdList(ByVal typeName As String, ByRef needList As List(Of ElementId), doc As Document, dataClass As CreateBuildFrm,
                                   needview As ViewPlan, whichView As String)

        ' Component class names; these are looked up across the whole document for bottom-slab and
        ' foundation views, and limited to the view level's box for every other view.
        Dim jianju() As String = {"门", "窗", "洞", "散水", "台阶", "坡道", "腰线", "墙柱", "框架柱", "构造柱", "砌体柱", "栏板", "栏杆", "幕墙", "间壁墙", "飘窗", "挑檐天沟", "雨篷", "空调板", "框架梁", "次梁", "独立梁", "连梁", "现浇板", "柱墩", "独立基础(桩承台)", "条形基础(桩承台)", "底板后浇带", "基础梁", "预制桩", "冲(钻)孔灌注桩", "沉管灌注桩", "人工挖孔灌注桩", "筏板基础", "集水井", "地沟"}
        Dim gj() As String = {"板面筋", "板底筋", "板温度筋", "单挑板负筋", "双挑板负筋", "跨板面筋", "板分布筋", "板马凳筋",
                       "板拉筋", "板放射筋", "柱上板带", "跨中板带", "通用工具", "其他钢筋"}

        Dim gjFB() As String = {"筏板面筋", "筏板底筋", "中间层筋", "双挑筏板负筋", "单挑筏板负筋", "跨板受力筋", "筏板马凳筋", "筏板拉筋", "筏板放射筋"}

        If gjFB.Contains(typeName) Then

            ' The final True flag separates raft rebar names from the plain slab rebar names
            ' passed with False below.
            needList = If(dataClass.GetBanJ(needview, New String() {typeName}, True), New List(Of ElementId))
        End If
        If gj.Contains(typeName) Then

            needList = If(dataClass.GetBanJ(needview, New String() {typeName}, False), New List(Of ElementId))
        End If


        Dim viewnamecls As ViewName = New ViewName
        If jianju.Contains(typeName) And (whichView = viewnamecls.BottomBan OrElse whichView = viewnamecls.Foundation _
                                            OrElse whichView = viewnamecls.FoundationBeam) Then

            needList = GetRevitElementClass.GetElementIdByClassName(doc, typeName) _
                .ToList()
        ElseIf jianju.Contains(typeName) Then
            needList = GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, typeName,
                                                                       needview.GenLevel) _
                .ToList()
        ElseIf typeName = "吊筋及附加箍筋" Then
            ' Collects the member ids of every group among the elements classed as "板底筋";
            ' non-group elements add nothing.
            Dim yyy As IList(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "板底筋")
            For i = 0 To yyy.Count - 1
                Dim res As Element = yyy(i)
                If TypeOf res Is Group Then
                    needList.AddRange(DirectCast(res, Group).GetMemberIds)
                End If


            Next
        ElseIf typeName = "房间" Then
            Dim rooms As List(Of Room) = MethodPublicClass.GetRooms(doc, needview.GenLevel)

            Dim roomidlist As List(Of ElementId) = New List(Of ElementId)

            For Each r As Room In rooms

                roomidlist.Add(r.Id)
            Next
            needList = roomidlist
        ElseIf typeName = "混凝土柱" Then
            Dim framecolumnList As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(
                doc, "框架柱", needview.GenLevel).ToList()
            Dim wallcolumnList As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(
                doc, "墙柱", needview.GenLevel).ToList()
            needList.AddRange(framecolumnList)
            needList.AddRange(wallcolumnList)
        ElseIf typeName = "混凝土墙" OrElse typeName = "砼墙" Then
            Dim listInnerWall As New List(Of ElementId)()
            Dim listExteriorWall As New List(Of ElementId)()
            listInnerWall = GetRevitElementClass.GetElementIdByClassName(doc, "砼内墙").ToList()
            listExteriorWall = GetRevitElementClass.GetElementIdByClassName(doc, "砼外墙").ToList()
            needList.AddRange(listInnerWall)
            needList.AddRange(listExteriorWall)
        ElseIf typeName = "砌体墙" Then
            ' Masonry walls, unlike concrete walls, are limited to the view level's box.
            Dim listInnerWall As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(
                doc, "砌体外墙", needview.GenLevel).ToList()
            Dim listExteriorWall As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(
                doc, "砌体内墙", needview.GenLevel).ToList()
            needList.AddRange(listInnerWall)
            needList.AddRange(listExteriorWall)
        ElseIf typeName = "楼梯" Then
            ' Stairs are gathered three ways: those tied to the view, those in the view level's
            ' box, and those in the box of the level just below.
            needList.AddRange(GetRevitElementClass.GetElementIdByClassName(doc, typeName, needview).ToList())
            If needview.GenLevel IsNot Nothing Then
                needList.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, typeName,
                                                                                  needview.GenLevel).ToList())

                ' Keeps floors below the view level and sorts them highest first; with floors at
                ' 0, 3 and 6 and the view at 6, the first entry is the floor at 3.
                Dim cg = From x In RevitDBOClass.GetRevitFloor(doc) Where x.mElevation < needview.GenLevel.Elevation
                Dim ibcllskke = (From x In cg Order By x.mElevation Descending Select x).ToList
                If ibcllskke IsNot Nothing Then
                    If ibcllskke.Count > 0 Then
                        Dim tjlev = DirectCast(doc.GetElement(ibcllskke.First.mElementId), Level)

                        needList.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, typeName, tjlev) _
                                  .ToList())
                    End If
                End If
            End If
        End If

    End Sub

    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        ' Name Revit shows for this external event handler.
        Return ("Dialog Event")
    End Function


End Class
