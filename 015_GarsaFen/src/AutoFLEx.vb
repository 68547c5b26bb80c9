' Places beam instances of a generated beam type along non-structural walls in a Revit document,
' as an external event handler that a form raises. Execute first saves the form's rules to its
' data storage. It then lets the user pick walls or rooms, or hands off to manual placement or a
' batch dialog. Next it snapshots the bounding boxes of existing elements through GetOldBeams and
' builds beams with NewFLbyWall or NewFLbyRoom. Both builders lift the wall axis, cut it around
' hosted doors and windows with CutCurve, and test each piece against the box snapshot through
' GetAllInterElems before placing it. Execute then unjoins and deletes queued elements, removes
' beams largely covered by another element, and lists any CheckResult entries gathered along the
' way.
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System
Imports System.Windows
Imports System.Collections.Generic
Imports GeometryGraphy = RevitGeometryLib.GeometryGraphy
Imports CadLib
Imports GraphicsMathLib
Imports CXSolidClass
Imports RevitGeometryLib
Imports SqlDatCXlass = SqlDB.SqlDataClass
Imports ComponentFunctionLib
Imports Autodesk.Revit.DB.Structure
Imports RevitLibIxreVik
Imports Line = Autodesk.Revit.DB.Line

''' <summary>
''' Holds the document and application captured on each Execute. It also holds state shared between
''' the placement steps: the box snapshot of existing elements, ids queued for deletion, and whether
''' overlapping elements may be replaced rather than block a new beam.
''' </summary>
Public Class AutoFLEx
    Implements IExternalEventHandler
    ''' <summary>
    ''' Must be assigned before the event is raised, since Execute reads this form's rule list,
    ''' selected mode, window state and data storage.
    ''' </summary>
    Public BeamForm As AutoFLForm

    Public doc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' Filled by GetOldBeams; these are the ids whose boxes make up m_listCustomBox.
    ''' </summary>
    Public m_OldBeamIds As New List(Of ElementId)
    ''' <summary>
    ''' Axis-aligned boxes scanned by GetAllInterElems to find obstacles for a new beam segment;
    ''' NewFLbyRoom appends each beam it places, so later segments in the same run are tested
    ''' against it.
    ''' </summary>
    Public m_listCustomBox As New List(Of CustomBox)

    ''' <summary>
    ''' Reset to False at the start of every Execute; when True, an overlapping element is queued in
    ''' m_DelElemIds instead of blocking the new segment and producing a conflict record.
    ''' </summary>
    Public canCover As Boolean = False
    ''' <summary>
    ''' Integer ids deleted after placement, in the same transaction that unjoins geometry; cleared
    ''' on each Execute and replaced by the batch dialog's list when that dialog returns OK.
    ''' </summary>
    Public m_DelElemIds As New List(Of Integer)
    Public isSetRule As Boolean = False
    ''' <summary>
    ''' Runs in Revit's API context when the external event fires. The order is fixed: rules are
    ''' written in their own transaction, elements are picked with the form minimized, GetOldBeams
    ''' takes the box snapshot before any beam exists, beams are created, then unjoin/delete, cover
    ''' removal and the result list follow, each in a separate transaction.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        m_app = app.Application
        m_uiapp = app
        m_DelElemIds.Clear()
        canCover = False
        Dim str_FL_rule As String
        ' A transaction is required because SetPropertyValue writes to the data storage element.
        Dim tran As New Transaction(doc, "fl_ts")
        tran.Start()
        str_FL_rule = ""
        Dim listAllFLs As List(Of CheckResult)
        For Each frui In BeamForm.m_BeamRuleList
            ' Each rule is serialized as Name,B,H,Bottom and followed by "*", so two rules give
            ' "n1,b1,h1,o1*n2,b2,h2,o2*" with a trailing separator; an empty rule list writes an
            ' empty string.
            Dim onerule = frui.Name.ToString + "," + frui.B.ToString + "," + frui.H.ToString + "," + frui.Bottom.ToString
            str_FL_rule += onerule + "*"
        Next
        BeamForm.m_datastorage.SetPropertyValue("pub_fl_rule", str_FL_rule)
        tran.Commit()
        listAllFLs = New List(Of CheckResult)
        Dim walls As New List(Of Element)
        Dim rooms As New List(Of Element)
        ' The mode string picks the path: by wall, by room, manual, or batch. Any other value
        ' leaves walls, rooms and beams empty, so the later steps run over nothing.
        If BeamForm.m_bPickObject = "按墙" Then
            Dim wallrefs As IList(Of Reference) = Nothing
            ' Minimized so the user can pick in the model; the window is restored both after a
            ' successful pick and when picking is cancelled.
            BeamForm.WindowState = FormWindowState.Minimized
            Try
                ' PickObjects throws when the user cancels, and the catch turns that into a silent
                ' return with nothing placed.
                wallrefs = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New WallSelectFilter, "选择墙")
            Catch ex As Exception
                BeamForm.WindowState = FormWindowState.Normal
                Return
            End Try
            BeamForm.WindowState = FormWindowState.Normal
            For Each wallref In wallrefs
                Dim e As Element = doc.GetElement(wallref.ElementId)
                ' Only picked elements whose category integer id equals this fixed value are kept;
                ' the rest are dropped without a report.
                If e.Category.Id.IntegerValue = -2000011 Then
                    walls.Add(e)
                End If
            Next
        ElseIf BeamForm.m_bPickObject = "按房间" Then
            Dim roomrefs As IList(Of Reference) = Nothing
            ' Leaves without doing anything when Decorate.CheckViewPlan returns False; the code
            ' after this assumes the active view can be cast to ViewPlan.
            If (Not Decorate.CheckViewPlan(app, app.ActiveUIDocument.Document)) Then
                Exit Sub
            End If
            BeamForm.WindowState = FormWindowState.Minimized
            Dim vp As ViewPlan = doc.ActiveView
            ' When present, the value must be four semicolon-separated integers in millimetres:
            ' top, cut, bottom and view-depth offsets. Fewer parts or non-integer text make Split
            ' indexing or CInt throw here.
            Dim doorwindowrange As String = RevitDBOClass.GetPropertyValue(vp, "门窗范围", doc)
            If (doorwindowrange <> "") Then
                Dim tran2 As New Transaction(doc, "SetView")
                tran2.Start()
                Dim topoffset = CInt(doorwindowrange.Split(";")(0))
                Dim cutoffset = CInt(doorwindowrange.Split(";")(1))
                Dim bottomoffset = CInt(doorwindowrange.Split(";")(2))
                Dim ViewRange = CInt(doorwindowrange.Split(";")(3))
                ' All four planes are tied to the view's own level and the offsets are turned from
                ' millimetres into feet by dividing by 304.8; for example "2300;1200;0;0" puts the
                ' cut plane 1200 / 304.8 ≈ 3.94 ft above the level.
                Dim vr As PlanViewRange = vp.GetViewRange
                vr.SetLevelId(PlanViewPlane.TopClipPlane, vp.GenLevel.Id)
                vr.SetOffset(PlanViewPlane.TopClipPlane, topoffset / 304.8)
                vr.SetLevelId(PlanViewPlane.CutPlane, vp.GenLevel.Id)
                vr.SetOffset(PlanViewPlane.CutPlane, cutoffset / 304.8)
                vr.SetLevelId(PlanViewPlane.BottomClipPlane, vp.GenLevel.Id)
                vr.SetOffset(PlanViewPlane.BottomClipPlane, bottomoffset / 304.8)
                vr.SetLevelId(PlanViewPlane.ViewDepthPlane, vp.GenLevel.Id)
                vr.SetOffset(PlanViewPlane.ViewDepthPlane, ViewRange / 304.8)
                ' The new view range is committed before room picking starts, so the pick happens
                ' in the adjusted view.
                vp.SetViewRange(vr)
                tran2.Commit()
            End If

            Try
                roomrefs = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New RoomSelectFilter, "选择房间")
            Catch ex As Exception
                BeamForm.WindowState = FormWindowState.Normal
                Return
            End Try
            BeamForm.WindowState = FormWindowState.Normal
            ' Stays True until a re-pick returns at least one room.
            Dim flag As Boolean = True
            ' An empty pick asks whether to try again. No ends the command, Yes enters a loop that
            ' repeats the pick until it returns rooms, and cancelling the pick or answering No
            ' inside the loop also ends the command.
            If roomrefs.Count = 0 Then
                If MsgBox("提取房间个数为0，是否继续选择：" + vbNewLine +
                          "点击【是】返回选择房间界；" + vbNewLine +
                          "点击【否】退出布置反梁功。" + vbNewLine +
                          "视图中无法房间的原因有：" + vbNewLine +
                          "（1）房间被隐藏，图元隐藏可以到构件显隐中进行显示房间，类型隐藏可以到vv视图可见性中显示房间；" + vbNewLine +
                          "（2）视图剖切导致无法看到房间，请使用视图剖切工具选择门窗位置，或者使用revit的视图范围将剖切面设置在1200位置；" + vbNewLine +
                          "（3）房间未定义，请使用revit提供的房间定义工具（RM）定义房间；", MsgBoxStyle.YesNo, "提示") = vbYes Then
                    Do While flag
                        Try
                            roomrefs = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New RoomSelectFilter,
                                                                                   "选择房间")
                        Catch ex As Exception
                            Return
                        End Try
                        If (roomrefs IsNot Nothing AndAlso roomrefs.Count <> 0) Then
                            flag = False
                        Else
                            If MsgBox("提取房间个数为0，是否继续选择：" + vbNewLine +
                                          "点击【是】返回选择房间界面；" + vbNewLine +
                                          "点击【否】退出布置反梁功能。" + vbNewLine +
                                          "视图中无法房间的原因有：" + vbNewLine +
                                          "（1）房间被隐藏，图元隐藏可以到构件显隐中进行显示房间，类型隐藏可以到vv视图可见性中显示房间；" + vbNewLine +
                                          "（2）视图剖切导致无法看到房间，请使用视图剖切工具选择门窗位置，或者使用revit的视图范围将剖切面设置在1200位置；" + vbNewLine +
                                          "（3）房间未定义，请使用revit提供的房间定义工具（RM）定义房间；", MsgBoxStyle.YesNo, "提示") = vbNo Then
                                Return
                            End If
                        End If
                    Loop
                Else
                    Return
                End If

            End If
            For Each roomref In roomrefs
                Dim e As Element = doc.GetElement(roomref.ElementId)
                ' Same filtering as the wall branch, against a different fixed category value;
                ' non-matching picks are dropped silently.
                If e.Category.Id.IntegerValue = -2000160 Then
                    rooms.Add(e)
                End If
            Next
        ElseIf BeamForm.m_bPickObject = "手动" Then
            BeamForm.WindowState = FormWindowState.Minimized
            ' The manual path creates the type and prompts for placement, then returns, skipping
            ' the snapshot, cleanup, cover test and result list.
            NewFLbyHand(doc)
            BeamForm.WindowState = FormWindowState.Normal
            Return
        End If
        Dim beams As New List(Of Element)
        If BeamForm.m_bPickObject = "按墙" Then
            ' Taken before creation, so m_listCustomBox describes only elements that existed
            ' before this run.
            GetOldBeams()

            ' The wall path runs inside one outer transaction. NewFLbyRoom starts its own per-room
            ' transactions and is therefore called with none open, since Revit does not allow a
            ' second transaction to start while one is active.
            Dim tran33 As New Transaction(doc, "CreateFL")
            tran33.Start()
            beams = NewFLbyWall(walls, doc, listAllFLs)
            tran33.Commit()
        ElseIf BeamForm.m_bPickObject = "按房间" Then
            GetOldBeams()
            beams = NewFLbyRoom(rooms, doc, listAllFLs)
        ElseIf BeamForm.m_bPickObject = "批量" Then
            ' Batch placement needs at least one level; with none it reports and stops.
            Dim levelList = RevitFloorClass.GetFloorLevels(doc)
            If levelList Is Nothing OrElse levelList.Count = 0 Then
                MsgBox("工程无标高！", MsgBoxStyle.OkOnly, "提示：")
                Return
            End If
            GetOldBeams()
            Dim tran33 As New Transaction(doc, "CreateFL")
            tran33.Start()
            ' The dialog receives the box snapshot, the form and the data storage. On OK its
            ' result list, beams, per-level data and deletion list replace Execute's own. On any
            ' other result beams stays empty, but the transaction still commits whatever the
            ' dialog changed.
            Dim newform As New AutoPLFLForm
            newform.canCover = canCover
            newform.Init(doc, m_app, levelList, m_listCustomBox, BeamForm, BeamForm.m_datastorage)
            If newform.ShowDialog() = Windows.Forms.DialogResult.OK Then
                listAllFLs = newform.resultList
                beams = newform.beams
                ' Runs inside tran33, which is needed because setRule writes to the data storage.
                setRule(newform.FLDatas)
                m_DelElemIds = newform.m_DelElemIds
            End If
            tran33.Commit()
        End If
        '删除反梁内部的墙体和梁
        Dim listCheckBeams As New List(Of Element)
        ' For every new beam, elements whose boxes meet the beam's bounding box are gathered;
        ' these are the elements that get unjoined below.
        For Each ele In beams
            Dim box = ele.BoundingBox(doc.GetElement(ele.OwnerViewId))
            Dim els = RevitIntersectClass.GetElementByBox(doc, box)
            listCheckBeams.AddRange(els)
        Next
        ' Unjoining and deleting share one transaction, and deletion comes after unjoining.
        Dim trs As New Transaction(doc, "取消连接")
        trs.Start()
        For Each ele In listCheckBeams
            RevitVersionClass.UnjoinGeometry(doc, ele, False)
        Next
        ' Holds ids queued by overlap checks when canCover is True, or the batch dialog's list.
        For i = 0 To m_DelElemIds.Count - 1
            Dim delteid = New ElementId(m_DelElemIds(i))
            doc.Delete(delteid)
        Next
        trs.Commit()
        '布置完反梁
        '判断遮盖
        Dim listAllIDs As List(Of ElementId) = New List(Of ElementId), listCoverElemIds As New List(Of Integer)
        ' Deleted beams stay in this list; doc.GetElement returns Nothing for them, which the loop
        ' below skips.
        For Each ele In beams
            listAllIDs.Add(ele.Id)
        Next

        ' Boxes and neighbour lookups both use the first usable 3D view from GetView3D. The
        ' library call fills ddd with one Collection of touching elements per beam, keyed by the
        ' beam's integer id as a string.
        Dim newboxList = RevitClass.CreateCustomBoxList(doc, listAllIDs, GetView3D())
        Dim ddd As Collection = Nothing
        GeometryClass.GetAllInterElems(newboxList, GetView3D(), doc, listAllIDs, ddd, False, False, False, False)
        ' Each new beam is compared with every element touching it, using the first solid of each.
        ' If their intersection exceeds 80% of the smaller volume, the smaller element is marked
        ' for deletion, and the neighbour when the volumes are equal. Example: beam 10, neighbour
        ' 4, intersection 3.5 > 0.8 × 4 = 3.2 marks the neighbour; beam 10, neighbour 12,
        ' intersection 9 > 8 marks the beam.
        For i = 0 To listAllIDs.Count - 1
            ' Once the current beam is marked, none of its remaining neighbours are tested.
            If listCoverElemIds.Contains(listAllIDs(i).IntegerValue) Then Continue For
            Dim curElem = doc.GetElement(listAllIDs(i))
            If curElem Is Nothing Then Continue For
            Dim aggerList = CType(ddd.Item(curElem.Id.IntegerValue.ToString),
                                  Collection)
            For Each aggerEle As Element In aggerList
                If aggerEle.Id.IntegerValue = curElem.Id.IntegerValue Then Continue For
                If listCoverElemIds.Contains(listAllIDs(i).IntegerValue) Then Continue For
                Dim solidList As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, curElem)
                Dim soild0 As Solid
                If solidList.Count <> 0 Then
                    soild0 = solidList(0)
                Else
                    Continue For
                End If
                Dim solidList1 As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, aggerEle)
                Dim soild1 As Solid
                If solidList1.Count <> 0 Then
                    soild1 = solidList1(0)
                Else
                    Continue For
                End If
                Dim solidResult As Solid = Nothing
                ' A failed Boolean operation leaves solidResult as Nothing, which is treated as no
                ' overlap.
                Try
                    solidResult = BooleanOperationsUtils.ExecuteBooleanOperation(soild1, soild0, BooleanOperationsType.Intersect)
                Catch ex As Exception

                End Try
                If solidResult IsNot Nothing AndAlso solidResult.Volume > Math.Min(soild0.Volume, soild1.Volume) * 0.8 Then

                    ' The larger solid survives; on a tie the neighbour, not the current beam, is
                    ' removed.
                    If soild0.Volume > soild1.Volume Then
                        If listCoverElemIds.Contains(aggerEle.Id.IntegerValue) Then Continue For
                        listCoverElemIds.Add(aggerEle.Id.IntegerValue)
                    ElseIf soild0.Volume = soild1.Volume Then
                        If listCoverElemIds.Contains(aggerEle.Id.IntegerValue) Then Continue For
                        listCoverElemIds.Add(aggerEle.Id.IntegerValue)
                    Else
                        If listCoverElemIds.Contains(curElem.Id.IntegerValue) Then Continue For
                        listCoverElemIds.Add(curElem.Id.IntegerValue)
                    End If
                End If
            Next
        Next
        '删掉遮盖的梁
        Dim tr8 As New Transaction(doc, "DeleteCover")
        ' Every marked element is deleted in a single transaction; marked ids can belong to any
        ' touching element, not only to new beams.
        tr8.Start()
        For Each iid In listCoverElemIds
            doc.Delete(New ElementId(iid))
        Next
        tr8.Commit()
        ' The result window opens modeless and only when at least one CheckResult was collected.
        If listAllFLs.Count <> 0 Then
            Dim resultform As New MisplacementForm
            resultform.InitTreeView(app.ActiveUIDocument, listAllFLs)
            resultform.Show(New PeltaTia.WindowsHandler())

        End If
    End Sub

    ''' <summary>
    ''' Serializes the batch dialog's per-entry data as "name,high*" pairs under a separate storage
    ''' key; an empty list writes an empty string. It must be called with a transaction open.
    ''' </summary>
    Private Sub setRule(fLDatas As List(Of AutoPLFLForm.FLData))
        Dim value = ""
        For Each fldata In fLDatas
            Dim onerule = fldata.name.ToString + "," + fldata.high.ToString
            value += onerule + "*"
        Next
        BeamForm.m_datastorage.SetPropertyValue("fl_autodata", value)
    End Sub

    ''' <summary>
    ''' Replaces both the id list and the box list on every call, with boxes computed against the
    ''' view returned by GetView3D.
    ''' </summary>
    Private Sub GetOldBeams()
        m_OldBeamIds = GetElementClass.GetElementIdList(1).ToList
        Dim view3D As View3D = GetView3D()
        m_listCustomBox = RevitClass.CreateCustomBoxList(doc, m_OldBeamIds, view3D)
    End Sub

    ''' <summary>
    ''' Returns the first View3D whose type id is not -1, or Nothing when the document has none that
    ''' qualify. Callers pass the result straight into box creation.
    ''' </summary>
    Private Function GetView3D() As View3D
        Dim view3D As View3D = Nothing
        Dim lstViewElems As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements()
        If lstViewElems.Count = 0 Then Return Nothing
        For Each itm As Element In lstViewElems
            Dim ele = CType(itm, View3D)
            If ele.GetTypeId().IntegerValue = -1 Then Continue For
            view3D = ele
            Exit For
        Next
        Return view3D
    End Function


    ''' <summary>
    ''' Builds or fetches the beam type from the selected rule's B and H, converted with
    ''' Unit.CovertToYC, and attaches the entity property in a committed transaction. It then hands
    ''' placement to Revit's interactive prompt; cancelling that prompt is ignored and any other
    ''' error is shown to the user.
    ''' </summary>
    Public Sub NewFLbyHand(doc As Document)
        Dim width As Double = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).B)
        Dim height As Double = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).H)
        Dim tran As New Transaction(doc, "Everything")
        Dim fs As FamilySymbol = Nothing
        Try
            tran.Start()
            fs = GeometryClass.NewBeamType(doc, "CX反梁", "FL", width, height, False)
            If fs Is Nothing Then Return
            RevitDBOClass.AddProperty(fs, RevitDBOClass.GetEntity("反梁", doc, Nothing, ""))
        Catch ex As Exception
            If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示：")
            Return
        Finally
            ' Commit sits in Finally, so the type is saved even on the early Return. The placement
            ' prompt below cannot run while a transaction is open.
            If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
        End Try
        Try
            ' Must run with no transaction open; the user places as many instances as they like
            ' until they exit the prompt.
            m_uiapp.ActiveUIDocument.PromptForFamilyInstancePlacement(fs)
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示：")
        End Try
    End Sub
    ''' <summary>
    ''' Expects the caller's transaction to be open. For each wall it reports unsuitable walls,
    ''' sizes and fetches the beam type, maps hosted openings onto the wall axis, raises and cuts
    ''' that axis, and places every piece that does not collide with the snapshot. Failures for a
    ''' wall or segment are appended to crs, and the placed beams are returned.
    ''' </summary>
    Private Function NewFLbyWall(walls As List(Of Element), doc As Document, ByRef crs As List(Of CheckResult)) As List(Of Element)
        Dim frmProg As New FormProgress
        frmProg.StartProgress("开始布置，请稍等...")
        Dim intwall = walls.Count
        Dim pgsVal = 0
        Dim result As New List(Of Element)
        For Each curWall As Wall In walls
            ' The percentage uses floating division, so the 3rd of 8 walls shows (2 + 1) / 8 × 100
            ' = 37.5.
            frmProg.SetProgressCPT("正在布置:构件ID:" + curWall.Id.IntegerValue.ToString + "构件名称:" + curWall.Name, (pgsVal + 1) / intwall * 100)
            pgsVal = 1 + pgsVal
            If curWall Is Nothing Then Continue For
            ' Walls for which AutoGLEx.isStructWall returns True get a failure record and no beam.
            If Not TypeOf curWall Is Wall OrElse AutoGLEx.isStructWall(curWall) Then
                Dim crFLFailed = New CheckResult()
                crFLFailed.FunctionName = "布置反梁"
                crFLFailed.ProcessingMode = "墙体非建筑墙，请检查墙体构件类型后重新布置。"
                crFLFailed.FailReason = "墙体非建筑墙"
                crFLFailed.ElemID = curWall.Id.ToString()

                crs.Add(crFLFailed)

                Continue For
            End If

            '获取轴线
            Dim axis As Curve = GeometryGraphy.GetLocationCurve(curWall)
            Dim wallLevel As Level = Nothing
            Dim top_level As Level = Nothing, height As Double = 0, top_offset As Double = 0
            ' Of the values filled here, only wallLevel is used afterwards, as the level of each
            ' placed beam.
            RevitClass.GetWallHeightParameter(doc, curWall, wallLevel, top_level, height, top_offset)
            Dim w As Double
            Dim h As Double
            ' B equal to -5555 takes the beam width from the wall, and H equal to -1 also takes
            ' the height from the wall width. Any other value is converted with Unit.CovertToYC.
            If BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).B = -5555 Then
                w = curWall.Width
            Else
                w = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).B)
            End If
            If BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).H = -1 Then
                h = curWall.Width
            Else
                h = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).H)
            End If
            Dim fs As FamilySymbol
            Try
                ' The type is named after the selected rule. A Nothing result closes the progress
                ' window and ends the whole run with the beams placed so far; an exception only
                ' records a failure and moves on to the next wall.
                fs = GeometryClass.NewBeamType(doc, "CX反梁", BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).Name, w, h, False)
                If fs Is Nothing Then
                    frmProg.EndProgress()
                    Return result
                End If
            Catch ex As Exception
                Dim crFLType = New CheckResult()
                crFLType.FunctionName = "布置反梁"
                crFLType.FailReason = "反梁类型创建失败：" + ex.Message
                crFLType.ProcessingMode = "该墙未布置反梁，请检查反梁规则后重新布置。"
                crFLType.ElemID = curWall.Id.ToString()
                crs.Add(crFLType)
                Continue For
            Finally

            End Try
            Dim offset As New XYZ(0, 0, 0)
            ' Doors and windows are found by the wall's bounding box, and only those whose host id
            ' matches this wall are kept.
            Dim box = curWall.BoundingBox(doc.GetElement(curWall.OwnerViewId))
            Dim listElementsInwall = RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Windows, box).ToList
            listElementsInwall.AddRange(RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Doors, box))
            Dim listbzquxian As New List(Of Curve)
            Dim listbzgaodu As New List(Of Double)
            For Each e In listElementsInwall
                Dim familyins As FamilyInstance
                familyins = e
                If familyins.Host Is Nothing OrElse Not familyins.Host.Id.ToString = curWall.Id.ToString Then Continue For
                Dim curve3 As Curve = Nothing
                Dim openingWidth As Double, openingBottomOffset As Double
                ' Supplies the opening's width and its bottom offset, both used to shape the span
                ' cut out of the beam.
                GeometryClass.GetOpeningData(familyins, openingWidth, openingBottomOffset)
                Dim openingLocation As XYZ = GeometryClass.GetOpeningLocation2(doc, familyins, axis, 0)
                ' On a straight axis the span is a line of the opening width centred on the
                ' opening location; width 3 at (10,0,0) along X gives (8.5,0,0) to (11.5,0,0).
                If TypeOf axis Is Line Then
                    Dim direction = CType(axis, Line).Direction
                    Dim newline = GeometryClass.CreateLine(openingLocation - direction * openingWidth / 2,
                                             openingLocation + direction * openingWidth / 2)
                    curve3 = newline
                ElseIf TypeOf axis Is Arc Then
                    Dim deirectionX As XYZ = New XYZ(1, 0, 0), directionY As XYZ = New XYZ(0, 1, 0)
                    Dim axisArc = CType(axis, Arc)
                    Dim newopeningLocation = New XYZ(openingLocation.X, openingLocation.Y, axisArc.Center.Z)
                    Dim vec1 = newopeningLocation - axisArc.Center
                    ' AngleTo returns 0 to π, so points below the centre are mapped to 2π − angle;
                    ' a point straight below the centre gets 3π/2 instead of π/2.
                    Dim angle = vec1.AngleTo(deirectionX)
                    If vec1.Y < 0 Then angle = Math.PI * 2 - angle
                    Dim deltAngle = openingWidth / 2 / axisArc.Radius
                    Dim newarc As Arc = Arc.Create(axisArc.Center, axisArc.Radius, angle - deltAngle, angle + deltAngle, deirectionX,
                                        directionY)
                    curve3 = newarc
                End If
                If curve3 IsNot Nothing Then
                    listbzquxian.Add(curve3)
                    ' Spans and bottom elevations are added in pairs, so index i in both lists
                    ' refers to the same opening; the elevation is the span start Z plus the
                    ' opening's bottom offset.
                    listbzgaodu.Add(curve3.GetEndPoint(0).Z + openingBottomOffset)
                End If
            Next
            If listbzquxian.Count <> listbzgaodu.Count Then Continue For
            Dim offsetOfBeam = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).Bottom)
            ' The beam curve is the wall axis lifted by the rule's Bottom plus h, so it sits at
            ' the beam's top; the test solid later extrudes h downward from it.
            Dim xyz1 As New XYZ(0, 0, offsetOfBeam + h)
            Dim transformofzglrerqy As Transform = Transform.CreateTranslation(xyz1)
            Dim curve4 = axis.CreateTransformed(transformofzglrerqy)
            Dim listbeamcurves As New List(Of Curve)
            listbeamcurves.Add(curve4)
            ' Equals 1 here, the count before any opening cuts.
            Dim ncount As Integer = listbeamcurves.Count
            For i = 0 To listbzquxian.Count - 1
                Dim bzqx = listbzquxian(i)
                Dim bzgd = listbzgaodu(i)
                ' Two vertical cutters stand at the span ends, running from 0.0001 above the span
                ' up to h − 0.0001 above the opening's bottom elevation. Example: span Z 0, bottom
                ' offset 0.5, h 0.6 gives cutters from 0.0001 to 1.0999; only beam curves crossed
                ' by both cutters are split.
                Dim xyz2 As New XYZ(0, 0, bzgd - bzqx.GetEndPoint(0).Z + (h - 0.0001))
                Dim Transform2 As Transform = Transform.CreateTranslation(xyz2)
                Dim newcurves = bzqx.CreateTransformed(Transform2)
                Dim line1 = GeometryClass.CreateLine(bzqx.GetEndPoint(0) + New XYZ(0, 0, 0.0001), newcurves.GetEndPoint(0))
                Dim line2 = GeometryClass.CreateLine(bzqx.GetEndPoint(1) + New XYZ(0, 0, 0.0001), newcurves.GetEndPoint(1))
                ' CutCurve keeps the piece before its first cutter and the piece after its second,
                ' so the cutters are passed in the beam curve's start-to-end order, and swapped
                ' when the span runs the other way.
                If (bzqx.GetEndPoint(0) - bzqx.GetEndPoint(1)).Normalize.IsAlmostEqualTo((curve4.GetEndPoint(0) - curve4.GetEndPoint(1)).Normalize) Then
                    CutCurve(line1, line2, listbeamcurves)
                Else
                    CutCurve(line2, line1, listbeamcurves)
                End If
            Next

            ' CutCurve removes one curve and adds back zero to two pieces, so the list shrinks
            ' only when a cut left no piece; that case is reported as a beam swallowed by an
            ' opening.
            If Not listbeamcurves.Contains(curve4) AndAlso ncount > listbeamcurves.Count Then
                Dim crFLIgnore = New CheckResult()
                crFLIgnore.FunctionName = "布置反梁"
                crFLIgnore.ElemID = curWall.Id.ToString()
                crFLIgnore.FailReason = "反梁遇门窗洞"
                crFLIgnore.ProcessingMode = "生成反梁长度小于等于门窗洞宽且生成位置被门窗洞占据，请核查模型进行调整后重新布置。"

                crs.Add(crFLIgnore)
            End If
            ' For each piece, a w × h solid is extruded downward along it and its box is matched
            ' against the snapshot. A candidate blocks the piece when its first solid overlaps
            ' more than a third of the test solid (test volume 9, overlap 3.5 > 3), unless
            ' canCover queues the candidate for deletion instead.
            For i As Integer = 0 To listbeamcurves.Count - 1
                Try
                    Dim colElementIds As New List(Of Element)
                    Dim tSolid As Solid = GeometryClass.CreateSolidFormCurve(doc, listbeamcurves(i), w, h, New XYZ(0, 0, -1))
                    Dim ElementBoxTmp As New BoundingBoxXYZ
                    GeometryClass.SetBoundingBoxByCurve(listbeamcurves(i), w, h, ElementBoxTmp, 1)
                    GetAllInterElems(m_listCustomBox, doc, ElementBoxTmp, colElementIds, False, False, False, False)
                    Dim flag As Boolean = True
                    For Each ele In colElementIds
                        Dim solidlist = GeometryClass.GetSolidFromInstance(doc, ele)
                        If solidlist Is Nothing OrElse solidlist.Count = 0 Then Continue For
                        Dim solid0 As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, ele)
                        If solid0 Is Nothing OrElse solid0.Count = 0 Then Continue For
                        Dim xsolid = solid0(0)
                        Dim solidresult As Solid = Nothing
                        solidresult = BooleanOperationsUtils.ExecuteBooleanOperation(xsolid, tSolid, BooleanOperationsType.Intersect)
                        If solidresult IsNot Nothing AndAlso solidresult.Volume > tSolid.Volume / 3 Then
                            If canCover Then
                                If Not m_DelElemIds.Contains(ele.Id.IntegerValue) Then m_DelElemIds.Add(ele.Id.IntegerValue)
                            Else
                                flag = False
                                Dim crFLConflict = New CheckResult()
                                crFLConflict.FunctionName = "布置反梁"
                                crFLConflict.FailReason = "重复布置反梁"
                                crFLConflict.ProcessingMode = "生成位置已布置反梁，不再布置新反梁，请核查调整模型后重新布置。"
                                crFLConflict.ElemID = curWall.Id.ToString()

                                crs.Add(crFLConflict)
                                ' Checking stops at the first blocking element, so each blocked
                                ' piece yields one conflict record.
                                Exit For
                            End If
                        End If
                    Next
                    If flag Then
                        ' Unlike NewFLbyRoom, this path does not append the new beam's box to
                        ' m_listCustomBox, so later walls in the run are tested only against the
                        ' pre-run snapshot.
                        Dim id As ElementId = GeometryClass.NewBeam(doc, fs, listbeamcurves(i), wallLevel)
                        Dim ele As Element = doc.GetElement(id)
                        result.Add(ele)
                    End If
                Catch ex As Exception
                    Dim crFLError = New CheckResult()
                    crFLError.FunctionName = "布置反梁"
                    crFLError.FailReason = "反梁布置失败：" + ex.Message
                    crFLError.ProcessingMode = "该段反梁未布置，请核查模型后重新布置。"
                    crFLError.ElemID = curWall.Id.ToString()
                    crs.Add(crFLError)
                End Try
            Next
        Next
        If frmProg IsNot Nothing Then
            frmProg.EndProgress()
        End If
        Return result
    End Function
    ''' <summary>
    ''' Opens one transaction per room and rolls it back when the room has no usable boundary.
    ''' Within a room, each boundary wall segment gets an axis trimmed to neighbouring walls, the
    ''' same opening cuts and overlap test as NewFLbyWall, and placement. The function returns all
    ''' placed beams and appends failures to crs.
    ''' </summary>
    Private Function NewFLbyRoom(rooms As List(Of Element), doc As Document,
                                 ByRef crs As List(Of CheckResult)) As List(Of Element)
        Dim tran As New Transaction(doc, "CreateFL")

        Dim result As New List(Of Element)

        ' An empty room list returns an empty result without showing a progress window.
        If rooms.Count <> 0 Then
            Dim frmProg As New FormProgress
            frmProg.StartProgress("开始布置，请稍等...")
            Dim intwall = rooms.Count
            Dim pgsVal = 0
            For Each r As Element In rooms
                Dim curRoom As Room = r
                tran.Start()
                frmProg.SetProgressCPT("正在布置:构件ID:" + curRoom.Id.IntegerValue.ToString + "构件名称:" + curRoom.Name,
                                       (pgsVal + 1) / intwall * 100)
                pgsVal = 1 + pgsVal
                ' Boundaries follow the document's room boundary location setting, with free
                ' boundary faces kept.
                Dim options = AreaVolumeSettings.GetAreaVolumeSettings(doc)
                Dim boundaryOpts = New SpatialElementBoundaryOptions()
                boundaryOpts.StoreFreeBoundaryFaces = True
                boundaryOpts.SpatialElementBoundaryLocation = options.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
                ' Get the boundaries
                Dim boundaryList As IList(Of IList(Of BoundarySegment)) = curRoom.GetBoundarySegments(boundaryOpts)

                Dim boundaries As List(Of BoundarySegmentEx)
                If boundaryList IsNot Nothing AndAlso boundaryList.Count <> 0 Then
                    ' The shared document field is set to this document before the merge call.
                    Decorate.m_activeDoc = doc
                    boundaries = Decorate.MergeBoundarySegments(boundaryList)
                    ' A Nothing merge result rolls back this room's transaction and skips the
                    ' room.
                    If boundaries Is Nothing Then
                        tran.RollBack()
                        Continue For
                    End If

                Else
                    tran.RollBack()
                    Continue For
                End If
                ' Neighbours wrap around the merged loop: with 4 segments, k = 0 gets previous 3
                ' and next 1, and k = 3 gets previous 2 and next 0. With two or fewer segments
                ' both neighbours stay empty objects, so no trimming to neighbours happens.
                For k = 0 To boundaries.Count - 1
                    Dim segment As BoundarySegmentEx = boundaries(k)
                    Dim segmentPrevious As New BoundarySegmentEx
                    Dim segmentNext As New BoundarySegmentEx
                    If boundaries.Count > 2 And k = 0 Then
                        segmentPrevious = boundaries(boundaries.Count - 1)
                    ElseIf boundaries.Count > 2 And k <> 0 Then
                        segmentPrevious = boundaries(k - 1)
                    End If
                    If boundaries.Count > 2 And k = boundaries.Count - 1 Then
                        segmentNext = boundaries(0)
                    ElseIf boundaries.Count > 2 And k <> boundaries.Count - 1 Then
                        segmentNext = boundaries(k + 1)
                    End If
                    Dim swallxingshi As String = RevitDBOClass.GetProperValue(segment.Element, doc, "构件类型")
                    ' Boundary elements that are not walls, or are structural walls, get a failure
                    ' record and no beam.
                    If Not TypeOf segment.Element Is Wall OrElse AutoGLEx.isStructWall(segment.Element) Then
                        Dim crFLFailed = New CheckResult()
                        crFLFailed.FunctionName = "布置反梁"
                        crFLFailed.ProcessingMode = "墙体非砌体墙，请检查墙体构件类型后重新布置。"
                        crFLFailed.FailReason = "墙体非砌体墙"
                        crFLFailed.ElemID = segment.Element.Id.ToString()

                        crs.Add(crFLFailed)

                        Continue For
                    End If
                    Dim oldnextwall As Boolean = False, oldprevouswall As Boolean = False
                    ' A neighbour counts for trimming only if it is a different, non-structural
                    ' wall with a real id.
                    If TypeOf segmentPrevious.Element Is Wall _
                        AndAlso segment.Element.Id.IntegerValue <> segmentPrevious.Element.Id.IntegerValue _
                        AndAlso segmentPrevious.Element.Id.IntegerValue <> -1 AndAlso Not AutoGLEx.isStructWall(segmentPrevious.Element) Then
                        oldprevouswall = True
                    End If
                    If TypeOf segmentNext.Element Is Wall _
                       AndAlso segment.Element.Id.IntegerValue <> segmentNext.Element.Id.IntegerValue _
                       AndAlso segmentNext.Element.Id.IntegerValue <> -1 AndAlso Not AutoGLEx.isStructWall(segmentNext.Element) Then
                        oldnextwall = True
                    End If


                    Dim curWall As Wall = segment.Element
                    Dim axis = RevitGeometryLib.GeometryGraphy.GetLocationCurve(curWall)
                    Dim axis2 As Curve = Nothing
                    If TypeOf axis Is Line Then
                        ' For a straight wall, the default ends come from the room boundary
                        ' segment moved by half the wall width, worked out in millimetres by
                        ' LayerObjectClass with the axis start as reference and then converted
                        ' back to feet with the axis end heights.
                        Dim wallWidth = curWall.Width
                        Dim wallHeight = RevitClass.GetWallHeight(doc, curWall)
                        Dim Point1 As XYZ = Nothing
                        Dim Point2 As XYZ = Nothing
                        Dim intersectResultArray0 As IntersectionResultArray = Nothing
                        Dim intersectResultArray1 As IntersectionResultArray = Nothing
                        Dim start As New PointDouble(segment.Curve.GetEndPoint(0).X * 304.8, segment.Curve.GetEndPoint(0).Y * 304.8)
                        Dim ende As New PointDouble(segment.Curve.GetEndPoint(1).X * 304.8, segment.Curve.GetEndPoint(1).Y * 304.8)
                        Dim obj = LayerObjectClass.ConstructGraphy(start, ende)
                        Dim start0 As New PointDouble(axis.GetEndPoint(0).X * 304.8, axis.GetEndPoint(0).Y * 304.8)
                        Dim tmpobj = LayerObjectClass.GetMoveObj(obj, Unit.CovertToMilliMeters(curWall.Width) / 2,
                                                                 start0)
                        Dim movestart As PointDouble = Nothing
                        Dim moveende As PointDouble = Nothing
                        tmpobj.GetBegEndPoint(movestart, moveende)
                        Dim newllin = GeometryClass.CreateLine(
                            New XYZ(movestart.X / 304.8, movestart.Y / 304.8, axis.GetEndPoint(0).Z),
                            New XYZ(moveende.X / 304.8, moveende.Y / 304.8, axis.GetEndPoint(1).Z))
                        If oldprevouswall Then
                            Dim curveprevious = GeometryGraphy.GetLocationCurve(segmentPrevious.Element)
                            ' When the previous neighbour qualifies, the axis end becomes the
                            ' first intersection with that wall's location curve, so two walls
                            ' meeting at a corner both end at their shared axis point. Without an
                            ' intersection it falls back to the shifted boundary end.
                            axis.Intersect(curveprevious, intersectResultArray0)
                            If intersectResultArray0 IsNot Nothing Then
                                Point1 = intersectResultArray0(0).XYZPoint
                            Else
                                Point1 = newllin.GetEndPoint(0)
                            End If
                        Else
                            Point1 = newllin.GetEndPoint(0)
                        End If

                        If oldnextwall Then

                            Dim curvenext = GeometryGraphy.GetLocationCurve(segmentNext.Element)
                            axis.Intersect(curvenext, intersectResultArray1)
                            If intersectResultArray1 IsNot Nothing Then
                                Point2 = intersectResultArray1(0).XYZPoint
                            Else
                                Point2 = newllin.GetEndPoint(1)
                            End If
                        Else

                            Point2 = newllin.GetEndPoint(1)
                        End If

                        ' Straight walls get the trimmed line, arced walls keep their full axis,
                        ' and any other curve leaves axis2 Nothing so the segment is skipped.
                        axis2 = GeometryClass.CreateLine(Point1, Point2)
                    ElseIf TypeOf axis Is Arc Then
                        axis2 = axis

                    End If
                    If axis2 Is Nothing Then
                        Continue For
                    End If
                    Dim wallLevel As Level = Nothing
                    Dim top_level As Level = Nothing, height As Double = 0, top_offset As Double = 0
                    RevitClass.GetWallHeightParameter(doc, curWall, wallLevel, top_level, height, top_offset)
                    Dim w As Double
                    Dim h As Double
                    If BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).B = -5555 Then
                        w = curWall.Width
                    Else
                        w = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).B)
                    End If
                    If BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).H = -1 Then
                        h = curWall.Width
                    Else
                        h = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).H)
                    End If
                    Dim fs As FamilySymbol
                    Try
                        fs = GeometryClass.NewBeamType(doc, "CX反梁", BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).Name, w, h, False)
                        RevitDBOClass.AddProperty(fs, RevitDBOClass.GetEntity("反梁", doc, Nothing, ""))
                        ' A Nothing type commits what this room has done so far, closes the
                        ' progress window and returns, so remaining segments and rooms are not
                        ' processed.
                        If fs Is Nothing Then
                            tran.Commit()
                            frmProg.EndProgress()
                            Return result
                        End If
                    Catch ex As Exception
                        Dim crFLType = New CheckResult()
                        crFLType.FunctionName = "布置反梁"
                        crFLType.FailReason = "反梁类型创建失败：" + ex.Message
                        crFLType.ProcessingMode = "该墙未布置反梁，请检查反梁规则后重新布置。"
                        crFLType.ElemID = curWall.Id.ToString()
                        crs.Add(crFLType)
                        Continue For
                    Finally

                    End Try
                    Dim offset As New XYZ(0, 0, 0)
                    ' Opening spans are mapped onto the wall's full axis, while the beam curve
                    ' comes from the trimmed axis2.
                    Dim box = curWall.BoundingBox(doc.GetElement(curWall.OwnerViewId))
                    Dim listElementsInwall = RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Windows, box).ToList
                    listElementsInwall.AddRange(RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Doors, box))
                    Dim listbzquxian As New List(Of Curve)
                    Dim listbzgaodu As New List(Of Double)
                    For Each e In listElementsInwall
                        Dim familyins As FamilyInstance
                        familyins = e
                        If familyins.Host Is Nothing OrElse Not familyins.Host.Id.ToString = curWall.Id.ToString Then Continue For
                        Dim curve3 As Curve = Nothing
                        Dim openingWidth As Double, openingBottomOffset As Double
                        GeometryClass.GetOpeningData(familyins, openingWidth, openingBottomOffset)
                        Dim openingLocation As XYZ = GeometryClass.GetOpeningLocation2(doc, familyins, axis, 0)
                        If TypeOf axis Is Line Then
                            Dim direction = CType(axis, Line).Direction
                            Dim newline = GeometryClass.CreateLine(openingLocation - direction * openingWidth / 2,
                                                     openingLocation + direction * openingWidth / 2)
                            curve3 = newline
                        ElseIf TypeOf axis Is Arc Then
                            Dim deirectionX As XYZ = New XYZ(1, 0, 0), directionY As XYZ = New XYZ(0, 1, 0)
                            Dim axisArc = CType(axis, Arc)
                            Dim newopeningLocation = New XYZ(openingLocation.X, openingLocation.Y, axisArc.Center.Z)
                            Dim vec1 = newopeningLocation - axisArc.Center
                            Dim angle = vec1.AngleTo(deirectionX)
                            If vec1.Y < 0 Then angle = Math.PI * 2 - angle
                            Dim deltAngle = openingWidth / 2 / axisArc.Radius
                            Dim newarc As Arc = Arc.Create(axisArc.Center, axisArc.Radius, angle - deltAngle, angle + deltAngle, deirectionX,
                                                directionY)
                            curve3 = newarc
                        End If
                        If curve3 IsNot Nothing Then
                            listbzquxian.Add(curve3)
                            listbzgaodu.Add(curve3.GetEndPoint(0).Z + openingBottomOffset)
                        End If
                    Next
                    If listbzquxian.Count <> listbzgaodu.Count Then Continue For
                    Dim offsetOfBeam = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).Bottom)
                    Dim xyz1 As New XYZ(0, 0, offsetOfBeam + h)
                    Dim transformofzglrerqy As Transform = Transform.CreateTranslation(xyz1)
                    ' Lifted by Bottom plus h exactly as in NewFLbyWall, but starting from the
                    ' trimmed axis.
                    Dim curve4 = axis2.CreateTransformed(transformofzglrerqy)
                    Dim listbeamcurves As New List(Of Curve)
                    listbeamcurves.Add(curve4)
                    Dim ncount As Integer = listbeamcurves.Count
                    For i = 0 To listbzquxian.Count - 1
                        Dim bzqx = listbzquxian(i)
                        Dim bzgd = listbzgaodu(i)
                        Dim xyz2 As New XYZ(0, 0, bzgd - bzqx.GetEndPoint(0).Z + (h - 0.0001))
                        Dim Transform2 As Transform = Transform.CreateTranslation(xyz2)
                        Dim newcurves = bzqx.CreateTransformed(Transform2)
                        Dim line1 = GeometryClass.CreateLine(bzqx.GetEndPoint(0) + New XYZ(0, 0, 0.0001), newcurves.GetEndPoint(0))
                        Dim line2 = GeometryClass.CreateLine(bzqx.GetEndPoint(1) + New XYZ(0, 0, 0.0001), newcurves.GetEndPoint(1))
                        If (bzqx.GetEndPoint(0) - bzqx.GetEndPoint(1)).Normalize.IsAlmostEqualTo((curve4.GetEndPoint(0) - curve4.GetEndPoint(1)).Normalize) Then
                            CutCurve(line1, line2, listbeamcurves)
                        Else
                            CutCurve(line2, line1, listbeamcurves)
                        End If
                    Next

                    If Not listbeamcurves.Contains(axis) AndAlso ncount > listbeamcurves.Count Then
                        Dim crFLIgnore = New CheckResult()
                        crFLIgnore.FunctionName = "布置反梁"
                        crFLIgnore.ElemID = curWall.Id.ToString()
                        crFLIgnore.FailReason = "反梁遇门窗洞"
                        crFLIgnore.ProcessingMode = "生成反梁长度小于等于门窗洞宽且生成位置被门窗洞占据，请核查模型进行调整后重新布置。"
                        crs.Add(crFLIgnore)
                    End If
                    ' The overlap rule here compares the intersection with a third of the existing
                    ' element's solid: existing volume 6, overlap 2.5 > 2, blocks the piece.
                    For i As Integer = 0 To listbeamcurves.Count - 1
                        Try
                            Dim colElementIds As New List(Of Element)
                            Dim tSolid As Solid = GeometryClass.CreateSolidFormCurve(doc, listbeamcurves(i), w, h, New XYZ(0, 0, -1))
                            Dim ElementBoxTmp As New BoundingBoxXYZ
                            GeometryClass.SetBoundingBoxByCurve(listbeamcurves(i), w, h, ElementBoxTmp, 1)
                            GetAllInterElems(m_listCustomBox, doc, ElementBoxTmp, colElementIds, False, False, False, False)
                            Dim flag As Boolean = True
                            For Each ele In colElementIds
                                If GeometryClass.GetSolidFromInstance(doc, ele) Is Nothing OrElse GeometryClass.GetSolidFromInstance(doc, ele).Count =
                                                                                     0 Then Continue For
                                Dim solid0 As Solid = GeometryClass.GetSolidFromInstance(doc, ele)(0)
                                Dim solidresult As Solid = Nothing
                                solidresult = BooleanOperationsUtils.ExecuteBooleanOperation(solid0, tSolid,
                                                                                             BooleanOperationsType.Intersect)
                                If solidresult IsNot Nothing AndAlso solidresult.Volume > solid0.Volume / 3 Then
                                    If canCover Then
                                        If Not m_DelElemIds.Contains(ele.Id.IntegerValue) Then m_DelElemIds.Add(ele.Id.IntegerValue)
                                    Else
                                        flag = False
                                        Dim crFLConflict = New CheckResult()
                                        crFLConflict.FunctionName = "布置反梁"
                                        crFLConflict.FailReason = "重复布置反梁"
                                        crFLConflict.ProcessingMode = "生成位置已布置反梁，不再布置新反梁，请核查调整模型后重新布置。"
                                        crFLConflict.ElemID = curWall.Id.ToString()
                                        crs.Add(crFLConflict)
                                        Exit For
                                    End If
                                End If
                            Next
                            If flag Then
                                Dim id As ElementId = GeometryClass.NewBeam(doc, fs, listbeamcurves(i), wallLevel)
                                Dim ele As Element = doc.GetElement(id)
                                result.Add(ele)
                                ' The new beam's box, rounded to 5 decimals like the snapshot, is
                                ' added to m_listCustomBox. A second segment on the same wall, for
                                ' example from a neighbouring picked room, is then tested against
                                ' this beam.
                                If ElementBoxTmp IsNot Nothing Then
                                    Dim custom = New CustomBox()
                                    custom.ID = id.IntegerValue
                                    custom.X1 = Math.Round(ElementBoxTmp.Min.X, 5)
                                    custom.X2 = Math.Round(ElementBoxTmp.Max.X, 5)
                                    custom.Y1 = Math.Round(ElementBoxTmp.Min.Y, 5)
                                    custom.Y2 = Math.Round(ElementBoxTmp.Max.Y, 5)
                                    custom.Z1 = Math.Round(ElementBoxTmp.Min.Z, 5)
                                    custom.Z2 = Math.Round(ElementBoxTmp.Max.Z, 5)
                                    m_listCustomBox.Add(custom)
                                End If
                            End If
                        Catch ex As Exception
                            Dim crFLError = New CheckResult()
                            crFLError.FunctionName = "布置反梁"
                            crFLError.FailReason = "反梁布置失败：" + ex.Message
                            crFLError.ProcessingMode = "该段反梁未布置，请核查模型后重新布置。"
                            crFLError.ElemID = curWall.Id.ToString()
                            crs.Add(crFLError)
                        End Try
                    Next
                Next
                ' Each room's work is committed separately, so a failure in a later room leaves
                ' earlier rooms in place.
                tran.Commit()

            Next
            If frmProg IsNot Nothing Then
                frmProg.EndProgress()

            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Adds to colInterElems, without clearing it, the elements whose CustomBox overlaps box1 after
    ''' a margin is added. An empty box list or a Nothing box1 returns with the list unchanged.
    ''' </summary>
    Public Sub GetAllInterElems(ByVal boxList As List(Of CustomBox), ByVal doc As Document,
                                ByVal box1 As BoundingBoxXYZ,
                                ByRef colInterElems As List(Of Element),
                                Optional ByVal IsLineDecorate As Boolean = False, Optional ByVal IsAreaDecorate As Boolean = False,
                                Optional ByVal IsBasics As Boolean = False,
                                Optional ByVal IsTP As Boolean = False)

        If boxList Is Nothing OrElse boxList.Count = 0 Then Return
        If box1 Is Nothing Then Return
        ' The default margin is 0.0328084 ft, which is 10 / 304.8, i.e. 10 mm on every side.
        ' Rounding to 5 decimals matches the rounding used when boxes are stored.
        Dim x1 = Math.Round(box1.Min.X - 0.03280839895013123, 5), x2 = Math.Round(box1.Max.X + 0.03280839895013123, 5) _
           , y1 = Math.Round(box1.Min.Y - 0.03280839895013123, 5), y2 = Math.Round(box1.Max.Y + 0.03280839895013123, 5),
            z1 = Math.Round(box1.Min.Z - 0.03280839895013123, 5), z2 = Math.Round(box1.Max.Z + 0.03280839895013123, 5)


        ' The flags are checked in order, so a later flag overrides an earlier one and IsTP wins
        ' over all. IsBasics drops the XY margin and keeps 10 mm on Z.
        If IsBasics Then
            x1 = Math.Round(box1.Min.X, 5)
            x2 = Math.Round(box1.Max.X, 5)
            y1 = Math.Round(box1.Min.Y, 5)
            y2 = Math.Round(box1.Max.Y, 5)
            z1 = Math.Round(box1.Min.Z - 0.03280839895013123, 5)
            z2 = Math.Round(box1.Max.Z + 0.03280839895013123, 5)
        End If
        If IsLineDecorate Then
            ' 1.6404 ft is 500 / 304.8, applied in X and Y while Z keeps 10 mm.
            x1 = Math.Round(box1.Min.X - 1.6404199475065617, 5)   '0.5m
            x2 = Math.Round(box1.Max.X + 1.6404199475065617, 5)
            y1 = Math.Round(box1.Min.Y - 1.6404199475065617, 5)
            y2 = Math.Round(box1.Max.Y + 1.6404199475065617, 5)
            z1 = Math.Round(box1.Min.Z - 0.03280839895013123, 5)
            z2 = Math.Round(box1.Max.Z + 0.03280839895013123, 5)
        End If
        If IsAreaDecorate Then
            x1 = Math.Round(box1.Min.X - 0.016404199475065617, 5)   '5mm
            x2 = Math.Round(box1.Max.X + 0.016404199475065617, 5)
            y1 = Math.Round(box1.Min.Y - 0.016404199475065617, 5)
            y2 = Math.Round(box1.Max.Y + 0.016404199475065617, 5)
            z1 = Math.Round(box1.Min.Z - 0.19685039370078738, 5)   '6cm
            z2 = Math.Round(box1.Max.Z + 0.19685039370078738, 5)
        End If
        If IsTP Then
            x1 = Math.Round(box1.Min.X - 0.016404199475065617, 5) '5mm
            x2 = Math.Round(box1.Max.X + 0.016404199475065617, 5)
            y1 = Math.Round(box1.Min.Y - 0.016404199475065617, 5)
            y2 = Math.Round(box1.Max.Y + 0.016404199475065617, 5)
            ' The Z margin is uneven here: 600 mm below and 60 mm above.
            z1 = Math.Round(box1.Min.Z - 1.9685039370078738, 5) '60cm
            z2 = Math.Round(box1.Max.Z + 0.19685039370078738, 5)
        End If
        ' A box passes only if it overlaps on all three axes. An axis overlaps when either stored
        ' end lies inside the range, the box spans the range, or an end lies within 0.001 of a
        ' range edge. With range 0 to 10, a box from 12 to 15 fails, −2 to 12 passes by spanning,
        ' and 10.0005 to 11 passes by tolerance.
        Dim listBoxes = From x In boxList
            Where ((x.X1 >= x1 And x.X1 <= x2) OrElse (x.X2 >= x1 And x.X2 <= x2) OrElse (x.X1 < x1 And x.X2 > x2) _
                  OrElse Math.Abs(x.X1 - x1) < 0.001 OrElse Math.Abs(x.X1 - x2) < 0.001 OrElse Math.Abs(x.X2 - x1) < 0.001 _
                  OrElse Math.Abs(x.X2 - x2) < 0.001) _
                 And ((x.Y1 >= y1 And x.Y1 <= y2) OrElse (x.Y2 >= y1 And x.Y2 <= y2) OrElse (x.Y1 < y1 And x.Y2 > y2) _
                   OrElse Math.Abs(x.Y1 - y1) < 0.001 OrElse Math.Abs(x.Y1 - y2) < 0.001 OrElse Math.Abs(x.Y2 - y1) < 0.001 _
                  OrElse Math.Abs(x.Y2 - y2) < 0.001) _
                 And ((x.Z1 >= z1 And x.Z1 <= z2) OrElse (x.Z2 >= z1 And x.Z2 <= z2) OrElse (x.Z1 < z1 And x.Z2 > z2) _
                  OrElse
                  Math.Abs(x.Z1 - z1) < 0.001 OrElse Math.Abs(x.Z1 - z2) < 0.001 OrElse Math.Abs(x.Z2 - z1) < 0.001 OrElse
                  Math.Abs(x.Z2 - z2) < 0.001)
            Select x
        For Each bx As CustomBox In listBoxes
            colInterElems.Add(doc.GetElement(New ElementId(bx.ID)))
        Next
    End Sub
    ''' <summary>
    ''' Splits the first curve in the list that both cutters intersect. That curve is replaced by a
    ''' piece from its start to the first cutter's hit and a piece from the second cutter's hit to
    ''' its end. At most one curve is changed per call, and a curve missed by either cutter is left
    ''' alone.
    ''' </summary>
    Private Sub CutCurve(line1 As Line, line2 As Line, ByRef curves As List(Of Curve))
        For Each crv In curves
            Dim ir1 As IntersectionResultArray = Nothing
            Dim ir2 As IntersectionResultArray = Nothing
            crv.Intersect(line1, ir1)
            crv.Intersect(line2, ir2)
            If ir1 Is Nothing Then Continue For
            If ir2 Is Nothing Then Continue For
            ' The method returns right after changing the list, because changing a List while For
            ' Each walks it throws on the next step.
            curves.Remove(crv)
            If TypeOf crv Is Line Then
                ' Example: a line from (0,0) to (10,0) with cutters at x = 3 and x = 5 becomes
                ' (0,0)–(3,0) and (5,0)–(10,0); this relies on the caller passing the cutters in
                ' curve order.
                Dim line11 = GeometryClass.CreateLine(crv.GetEndPoint(0), ir1(0).XYZPoint)
                Dim line12 = GeometryClass.CreateLine(ir2(0).XYZPoint, crv.GetEndPoint(1))
                If Not line11 Is Nothing OrElse Not line12 Is Nothing Then
                    If Not line11 Is Nothing Then curves.Add(line11)
                    If Not line12 Is Nothing Then curves.Add(line12)
                End If
                Return
            ElseIf TypeOf crv Is Arc Then
                Dim arc1 As Arc = TryCast(crv, Arc)
                Dim arc11, arc12 As Arc
                Dim p1 = CType(arc1, Curve).GetEndParameter(0)
                Dim p = CType(arc1, Curve).GetEndParameter(1)
                Dim a11 As Double = 0, a12 As Double = 0
                Dim v1 = CType(arc1, Curve).GetEndPoint(0) - arc1.Center
                Dim v2 = ir1(0).XYZPoint - arc1.Center
                Dim angle1 = v1.AngleTo(v2)
                If (v1.CrossProduct(v2)).AngleTo(arc1.XDirection.CrossProduct(arc1.YDirection)) > 0.1 Then
                    angle1 = Math.PI * 2 - angle1
                End If
                a11 = p1 + angle1
                arc11 = Arc.Create(arc1.Center, arc1.Radius, p1, p1 + angle1, arc1.XDirection, arc1.YDirection)
                v1 = ir2(0).XYZPoint - arc1.Center
                v2 = CType(arc1, Curve).GetEndPoint(1) - arc1.Center
                Dim angle2 = v1.AngleTo(v2)
                If (v1.CrossProduct(v2)).AngleTo(arc1.XDirection.CrossProduct(arc1.YDirection)) > 0.1 Then
                    angle2 = Math.PI * 2 - angle2
                End If
                a12 = p - angle2
                arc12 = Arc.Create(arc1.Center, arc1.Radius, p - angle2, p, arc1.XDirection, arc1.YDirection)
                If Not arc11 Is Nothing OrElse Not arc12 Is Nothing Then
                    If Not arc11 Is Nothing Then curves.Add(arc11)
                    If Not arc12 Is Nothing Then curves.Add(arc12)
                End If
                Return
            End If
        Next
    End Sub


    ''' <summary>
    ''' Name that Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "FL"
    End Function
End Class
