' Places beams along structural walls from an external event. The beams follow walls the user
' picks, run along the boundaries of picked rooms, or are handed as one beam type to Revit's
' interactive placement. Execute first saves the form's rule list, then collects elements and
' calls NewFLbyWall or NewFLbyRoom. Each of these derives one line per wall, raises it by a
' rule-driven height and splits it around openings with CutCurve. It then creates beams after an
' overlap test against existing elements found under the class name "暗梁". Problems are collected
' as CheckResult records and shown in a MisplacementForm. canCover and m_DelElemIds are shared:
' the builders queue overlapped beams, and Execute deletes them after unjoining the new beams.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports ComponentFunctionLib.CommandClassOP
Imports ComponentFunctionLib.XmlClass
Imports FuncIxreVik.StructBeamPlacement
Imports GraphicsMathLib
Imports NetExtension
Imports ComponentFunctionLib.GeometryClass
Imports RevitLibIxreVik
''' <summary>
''' Handler run by a Revit external event, so its work happens where transactions can be opened.
''' BeamForm must be assigned before the event is raised, because Execute reads the pick mode, the
''' rule list and the data storage from it.
''' </summary>
Public Class AutoALEx
    Implements IExternalEventHandler

    ''' <summary>
    ''' Supplies m_bPickObject (the mode string compared in Execute), m_BeamRuleList and
    ''' m_datastorage. It is also minimized during room picking.
    ''' </summary>
    Public BeamForm As AutoFLForm
    ''' <summary>
    ''' Reassigned at the start of each Execute from the active UI document; the builders receive
    ''' the document as a parameter as well.
    ''' </summary>
    Public doc As Document
    ''' <summary>
    ''' Passed to GeometryClass.GetCurveArrFromWallEx when the builders read a wall's opening
    ''' geometry.
    ''' </summary>
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    ''' <summary>
    ''' Used by NewALbyHand to start interactive placement on the active UI document.
    ''' </summary>
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' When True, an existing beam that overlaps a new one is queued for deletion and the new beam
    ''' is still created. When False, the new beam is skipped and reported. Execute resets it to
    ''' False on every run.
    ''' </summary>
    Public canCover As Boolean = False
    ''' <summary>
    ''' Integer ids of overlapped beams to delete. Entries are added only if not already present, so
    ''' each id is deleted once. Execute clears the list at the start and deletes the ids after
    ''' unjoining the new beams.
    ''' </summary>
    Public m_DelElemIds As New List(Of Integer)

    Public isSetRule As Boolean = False

    ''' <summary>
    ''' Runs in four stages. It stores the rules, gathers walls or rooms according to the pick mode,
    ''' builds beams inside a progress marquee, and finally unjoins and deletes inside one
    ''' transaction before showing any CheckResult records.
    ''' </summary>
    Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Me.doc = app.ActiveUIDocument.Document
        m_app = app.Application
        m_uiapp = app
        ' Clearing here keeps ids queued by an earlier run from being deleted again.
        m_DelElemIds.Clear()
        canCover = False
        ' Writing a property into the form's data storage changes the document, so it needs its
        ' own committed transaction before any picking starts.
        Dim ts As New Transaction(doc, "al_ts")
        ts.Start()
        Dim Report_str As String = ""
        ' Each rule becomes "B,H,Bottom" followed by "*". For example, two rules (200,400,0) and
        ' (250,500,100) give "200,400,0*250,500,100*", with a trailing asterisk.
        For Each rule As BeamFLRuleData In BeamForm.m_BeamRuleList
            Dim str As String = rule.B.ToString & "," & rule.H.ToString & "," & rule.Bottom.ToString
            Report_str = Report_str & str & "*"
        Next
        BeamForm.m_datastorage.SetPropertyValue("pub_al_rule", Report_str)
        ts.Commit()

        Dim checkResults As New List(Of CheckResult)
        Dim floors As New List(Of Element)
        Dim Rooms As New List(Of Element)
        ' Wall mode: PickObjects throws when the user cancels, and the Catch returns before
        ' anything is built. Note that the picked walls are collected in the list named floors.
        If BeamForm.m_bPickObject = "按墙" Then  '按墙提取并布置
            Dim refs As Collections.Generic.IList(Of Reference) = Nothing
            Try
                refs = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New WallSelectFilter, "选择墙")
            Catch ex As Exception
                Return
            End Try
            For Each iref As Reference In refs

                Dim wallElem As Element = doc.GetElement(iref.ElementId)
                ' The category test keeps only walls, whatever the selection filter allowed
                ' through.
                If wallElem.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                    floors.Add(wallElem)
                End If
            Next
        ElseIf BeamForm.m_bPickObject = "按房间" Then '按房间提取并布置
            Dim refs As Collections.Generic.IList(Of Reference) = Nothing
            ' A False result from CheckViewPlan ends the command before the view range is touched.
            If Not Decorate.CheckViewPlan(app, app.ActiveUIDocument.Document) Then Return
            ' The form is minimized before picking, and nothing in this method restores it.
            BeamForm.WindowState = FormWindowState.Minimized
            Dim vv = CType(doc.ActiveView, Autodesk.Revit.DB.ViewPlan)
            ' When the view's "门窗范围" property is not empty, it is read as four ";"-separated
            ' millimetre values. These set the cut, top, bottom and depth planes. For example,
            ' "1200;2300;0;0" puts the cut plane 1200/304.8 ≈ 3.94 ft above the view's level.
            Dim res As String = RevitDBOClass.GetPropertyValue(vv, "门窗范围", doc)
            If res <> "" Then
                Dim tsView As New Transaction(doc, "SetView")
                tsView.Start()
                ' Assigning a String piece to an Integer relies on VB implicit conversion. Text
                ' that is not numeric, or fewer than four pieces, throws here.
                Dim m1 As Integer = res.Split(";"c)(0)
                Dim m2 As Integer = res.Split(";"c)(1)
                Dim m3 As Integer = res.Split(";"c)(2)
                Dim m4 As Integer = res.Split(";"c)(3)
                ' All four planes are tied to the view's own GenLevel. Each offset is divided by
                ' 304.8 to turn millimetres into Revit's internal feet.
                Dim planviewRange As PlanViewRange = vv.GetViewRange()
                planviewRange.SetLevelId(PlanViewPlane.CutPlane, vv.GenLevel.Id)
                planviewRange.SetOffset(PlanViewPlane.CutPlane, m1 / 304.8)
                planviewRange.SetLevelId(PlanViewPlane.TopClipPlane, vv.GenLevel.Id)
                planviewRange.SetOffset(PlanViewPlane.TopClipPlane, m2 / 304.8)
                planviewRange.SetLevelId(PlanViewPlane.BottomClipPlane, vv.GenLevel.Id)
                planviewRange.SetOffset(PlanViewPlane.BottomClipPlane, m3 / 304.8)
                planviewRange.SetLevelId(PlanViewPlane.ViewDepthPlane, vv.GenLevel.Id)
                planviewRange.SetOffset(PlanViewPlane.ViewDepthPlane, m4 / 304.8)
                vv.SetViewRange(planviewRange)
                tsView.Commit()
            End If

            ' The view is checked again after the range change, before room picking starts.
            If Not Decorate.CheckViewPlan(app, app.ActiveUIDocument.Document) Then Return
            Try
                refs = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New RoomSelectFilter, "选择房间")
            Catch ex As Exception
                Return
            End Try

            ' An empty room selection leads to a Yes/No prompt. Yes re-enters picking, and the
            ' loop repeats until a non-empty selection arrives. No, or cancelling the pick, ends
            ' the command.
            If refs.Count = 0 Then
                Dim Chooseflag As Boolean = True
                If MsgBox("提取房间个数为0，是否继续选择：" & vbCrLf &
                          "点击【是】返回选择房间界；" & vbCrLf &
                          "点击【否】退出布置暗梁功。" & vbCrLf &
                          "视图中无法房间的原因有：" & vbCrLf &
                          "（1）房间被隐藏，图元隐藏可以到构件显隐中进行显示房间，类型隐藏可以到vv视图可见性中显示房间；" & vbCrLf &
                          "（2）视图剖切导致无法看到房间，请使用视图剖切工具选择门窗位置，或者使用revit的视图范围将剖切面设置在1200位置；" & vbCrLf &
                          "（3）房间未定义，请使用revit提供的房间定义工具（RM）定义房间；", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    ' Chooseflag turns False only once refs holds at least one reference.
                    While Chooseflag
                        Try
                            refs = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New RoomSelectFilter, "选择房间")
                        Catch ex As Exception
                            Return
                        End Try
                        If refs IsNot Nothing AndAlso refs.Count <> 0 Then
                            Chooseflag = False
                        Else
                            If MsgBox("提取房间个数为0，是否继续选择：" & vbCrLf &
                           "点击【是】返回选择房间界面；" & vbCrLf &
                           "点击【否】退出布置暗梁功能。" & vbCrLf &
                          "视图中无法房间的原因有：" & vbCrLf &
                          "（1）房间被隐藏，图元隐藏可以到构件显隐中进行显示房间，类型隐藏可以到vv视图可见性中显示房间；" & vbCrLf &
                          "（2）视图剖切导致无法看到房间，请使用视图剖切工具选择门窗位置，或者使用revit的视图范围将剖切面设置在1200位置；" & vbCrLf &
                          "（3）房间未定义，请使用revit提供的房间定义工具（RM）定义房间；", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                                Return
                            End If
                        End If
                    End While
                Else
                    Return
                End If
            End If

            ' Only elements whose category is Rooms are passed on, so NewFLbyRoom can cast each
            ' one to Room.
            For Each iref As Reference In refs
                Dim roomElem As Element = doc.GetElement(iref.ElementId)
                If roomElem.Category.Id.IntegerValue = BuiltInCategory.OST_Rooms Then
                    Rooms.Add(roomElem)
                End If
            Next
        ElseIf BeamForm.m_bPickObject = "手动" Then '手动布置
            '如果用户判断没有CX暗梁类型则新建一种CX暗梁类型。
            Call NewALbyHand(doc)
            Return
        End If
        ' The marquee wraps only the building call. It is ended before the transaction below
        ' starts.
        Dim MyProgressDlg As New FuncIxreVik.MarqueeProgressClass
        MyProgressDlg.StartProgress("布置中...")
        Dim Elems As New List(Of Element)
        If BeamForm.m_bPickObject = "按墙" Then
            Elems = NewFLbyWall(floors, doc, checkResults)
        ElseIf BeamForm.m_bPickObject = "按房间" Then
            Elems = NewFLbyRoom(Rooms, doc, checkResults)
        End If
        MyProgressDlg.EndProgress()
        ' The created beams are unjoined first, then queued overlapped beams are deleted. Both
        ' happen in one transaction, so a failure there affects both steps.
        Dim uni As New Transaction(doc, "取消连接")
        uni.Start()
        For Each elem As Element In Elems
            RevitVersionClass.UnjoinGeometry(doc, elem, False)
        Next
        For i = 0 To m_DelElemIds.Count - 1
            ' Ids were stored as integers, so each one is rebuilt with the ElementId(Integer)
            ' constructor before deletion.
            Dim del_id As New ElementId(m_DelElemIds(i))
            doc.Delete(del_id)
        Next
        uni.Commit()

        ' The result form opens only when at least one record exists. It is shown modeless, owned
        ' by Revit's main window, so the command ends while the form stays open.
        If checkResults.Count <> 0 Then
            Dim resultForm As New MisplacementForm
            resultForm.InitTreeView(app.ActiveUIDocument, checkResults)
            Dim hwnd As IntPtr = Process.GetCurrentProcess.MainWindowHandle
            resultForm.Show(Control.FromHandle(hwnd))
        End If

    End Sub
    ''' <summary>
    ''' Creates or reuses the beam type sized from the selected rule, then lets the user place
    ''' instances with Revit's own prompt. The rule index comes from AutoFLForm.m_SelectRule, not
    ''' from a parameter.
    ''' </summary>
    Private Sub NewALbyHand(ByVal doc As Document) '手动新建暗梁
        Dim bw As Double = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).B)
        Dim bh As Double = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).H)
        Dim ts As New Transaction(doc, "Everything")
        Dim beamsym As FamilySymbol = Nothing
        Try
            ts.Start()
            beamsym = NewBeamType(doc, "CX暗梁", "AL", bw, bh, False)
            ' Returning inside Try still runs Finally, so the transaction is committed even when
            ' no type was produced.
            If beamsym Is Nothing Then Return
            ' Attaches the "暗梁" entity to the type. NewFLbyRoom does the same, but NewFLbyWall
            ' does not.
            RevitDBOClass.AddProperty(beamsym, RevitDBOClass.GetEntity("暗梁", doc, Nothing, ""))
        Catch ex As Exception
        Finally
            ts.Commit()
        End Try
        Try
            ' PromptForFamilyInstancePlacement cannot run inside an open transaction, which is why
            ' it follows the commit. Exceptions, such as the one raised when the user cancels, are
            ' swallowed.
            m_uiapp.ActiveUIDocument.PromptForFamilyInstancePlacement(beamsym)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' For each room, merges its boundary segments and walks them in order. Each segment hosted by
    ''' a structural wall gets one beam line, trimmed at ends that meet non-structural walls,
    ''' raised, split around openings and checked for overlap. Non-structural hosts and failures are
    ''' added to crs.
    ''' </summary>
    Private Function NewFLbyRoom(ByVal rooms As List(Of Element), doc As Document, ByRef crs As List(Of CheckResult)) As List(Of Element) '创建暗梁
        Dim Elems As New List(Of Element)
        If rooms.Count = 0 Then
            Return Elems
        End If
        For Each r As Architecture.Room In rooms
            ' The boundary location follows the document's own area and volume setting for rooms,
            ' so segments lie wherever that setting puts room boundaries.
            Dim areaHostOpts As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(doc)
            Dim options As New SpatialElementBoundaryOptions
            options.StoreFreeBoundaryFaces = True
            options.SpatialElementBoundaryLocation = areaHostOpts.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
            ' GetBoundarySegments returns one list per boundary loop. A room with no loops is
            ' skipped.
            Dim listlist As Collections.Generic.IList(Of Collections.Generic.IList(Of BoundarySegment)) = r.GetBoundarySegments(options)
            Dim nn As New List(Of BoundarySegmentEx)
            If listlist IsNot Nothing AndAlso listlist.Count() <> 0 Then
                Decorate.m_activeDoc = doc
                ' MergeBoundarySegments turns the loops into one list of BoundarySegmentEx. A
                ' Nothing result skips the room.
                nn = Decorate.MergeBoundarySegments(listlist)
                If nn Is Nothing Then
                    Continue For
                End If
            Else
                Continue For
            End If
            ' Neighbours wrap around the list. With three segments, index 0 takes index 2 as
            ' previous, and index 2 takes index 0 as next. With two or fewer segments, li_1 and
            ' li_2 stay as fresh, empty BoundarySegmentEx objects.
            For index = 0 To nn.Count - 1
                Dim l As BoundarySegmentEx = nn(index)
                Dim li_1 As New BoundarySegmentEx  '获取前一条线
                Dim li_2 As New BoundarySegmentEx  '获取后一条线
                If nn.Count > 2 And index = 0 Then
                    li_1 = nn(nn.Count - 1)
                ElseIf nn.Count > 2 And index <> 0 Then
                    li_1 = nn(index - 1)
                End If
                If nn.Count > 2 And index = (nn.Count - 1) Then
                    li_2 = nn(0)
                ElseIf nn.Count > 2 And index <> (nn.Count - 1) Then
                    li_2 = nn(index + 1)
                End If
                ' A segment whose element is not a structural wall is recorded against that
                ' element and skipped. No beam is made for it.
                If Not (TypeOf l.Element Is Wall AndAlso AutoGLEx.isStructWall(l.Element)) Then
                    Dim cr1 As New CheckResult
                    cr1.FunctionName = "布置暗梁"
                    cr1.ProcessingMode = "墙体非结构墙，请检查墙体构件类型后重新布置。"
                    cr1.FailReason = "墙体非结构墙"
                    cr1.ElemID = l.Element.Id.ToString()
                    crs.Add(cr1)
                    Continue For
                Else
                    Dim LeftLine As Boolean = False
                    Dim RightLine As Boolean = False
                    ' LeftLine is set only when the previous segment is a different wall with a
                    ' valid id (not -1) that is not structural. In that case the beam's start is
                    ' moved to where this wall meets that wall.
                    If TypeOf li_1.Element Is Wall AndAlso l.Element.Id.IntegerValue <> li_1.Element.Id.IntegerValue AndAlso li_1.Element.Id.IntegerValue <> -1 Then
                        If Not AutoGLEx.isStructWall(li_1.Element) Then
                            LeftLine = True
                        End If

                    End If
                    ' RightLine applies the same test to the next segment and controls the beam's
                    ' end point.
                    If TypeOf li_2.Element Is Wall AndAlso l.Element.Id.IntegerValue <> li_2.Element.Id.IntegerValue AndAlso li_2.Element.Id.IntegerValue <> -1 Then
                        If Not AutoGLEx.isStructWall(li_2.Element) Then
                            RightLine = True
                        End If
                    End If

                    '去掉端头
                    Dim curWall As Wall = l.Element
                    Dim wc As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(curWall)
                    Dim wc_result As Curve = Nothing
                    ' For straight walls, the beam line starts as the boundary segment offset by
                    ' half the wall width. Arcs use the wall location curve unchanged. Any other
                    ' curve type leaves wc_result as Nothing, and the wall is skipped.
                    If wc.GetType = GetType(Autodesk.Revit.DB.Line) Then

                        Dim tw As Double = curWall.Width
                        Dim ceh As Double = RevitClass.GetWallHeight(doc, curWall)
                        Dim interpt1 As XYZ = Nothing
                        Dim interpt2 As XYZ = Nothing
                        Dim res1 As IntersectionResultArray = Nothing
                        Dim res2 As IntersectionResultArray = Nothing
                        ' Boundary ends are converted to millimetres (×304.8) in XY only for the
                        ' 2D helper. The results are divided back to feet, and the Z values of the
                        ' wall location ends are restored.
                        Dim jfsp1 = New CadLib.PointDouble(l.Curve.GetEndPoint(0).X * 304.8, l.Curve.GetEndPoint(0).Y * 304.8)
                        Dim jfep1 = New CadLib.PointDouble(l.Curve.GetEndPoint(1).X * 304.8, l.Curve.GetEndPoint(1).Y * 304.8)
                        Dim jfbif = GraphicsMathLib.LayerObjectClass.ConstructGraphy(jfsp1, jfep1) '基线
                        Dim rsp = New CadLib.PointDouble(wc.GetEndPoint(0).X * 304.8, wc.GetEndPoint(0).Y * 304.8)
                        ' The baseline is moved by half the wall width in millimetres, with the
                        ' wall location start point rsp passed as the reference point. A 200 mm
                        ' wall moves it 100 mm.
                        Dim resobj As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(jfbif, Unit.CovertToMilliMeters(curWall.Width) / 2.0, rsp)
                        Dim p1, p2 As CadLib.PointDouble
                        resobj.GetBegEndPoint(p1, p2)
                        Dim srcCurve As Curve = ComponentFunctionLib.GeometryClass.CreateLine(New XYZ(p1.X / 304.8, p1.Y / 304.8, wc.GetEndPoint(0).Z), New XYZ(p2.X / 304.8, p2.Y / 304.8, wc.GetEndPoint(1).Z))

                        If LeftLine Then
                            Dim adjCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(li_1.Element)
                            ' The intersection is taken between the wall location curve and the
                            ' neighbour's location curve. When there is none, the offset line's
                            ' own end is kept.
                            wc.Intersect(adjCurve, res1)
                            If res1 IsNot Nothing Then interpt1 = res1(0).XYZPoint Else interpt1 = srcCurve.GetEndPoint(0)
                        Else
                            interpt1 = srcCurve.GetEndPoint(0)
                        End If
                        If RightLine Then
                            Dim adjCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(li_2.Element)
                            wc.Intersect(adjCurve, res2)
                            If res2 IsNot Nothing Then interpt2 = res2(0).XYZPoint Else interpt2 = srcCurve.GetEndPoint(1)
                        Else
                            interpt2 = srcCurve.GetEndPoint(1)
                        End If
                        ' The result runs from the chosen start point to the chosen end point, so
                        ' the start trim and end trim are independent.
                        wc_result = ComponentFunctionLib.GeometryClass.CreateLine(interpt1, interpt2)
                    ElseIf wc.GetType = GetType(Autodesk.Revit.DB.Arc) Then
                        wc_result = wc
                    End If

                    If wc_result Is Nothing Then Continue For


                    Dim form_level As Level = Nothing
                    Dim to_level As Level = Nothing
                    Dim form_offset As Double = 0
                    Dim to_offset As Double = 0
                    ' Fills the base and top levels and offsets by reference. to_level and
                    ' to_offset are needed below when the rule's Bottom is zero.
                    RevitClass.GetWallHeightParameter(doc, curWall, form_level, to_level, form_offset, to_offset)
                    ' Beams are hosted on the level returned for the wall's base level, not on the
                    ' wall's top constraint.
                    Dim toTopLevel As Level = RevitFloorClass.GetNextFloorLevel(doc, form_level)
                    Dim w As Double
                    Dim h As Double
                    ' The rule values B and H are converted with Unit.CovertToYC. When B equals
                    ' -5555 or H equals -1, the wall's Width is used instead.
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

                    ' The type is created or fetched in its own transaction, committed in Finally
                    ' on every path, including the early returns.
                    Dim ts As New Transaction(doc, "Everything")
                    Dim beamsym As FamilySymbol = Nothing
                    Try
                        ts.Start()
                        If AutoFLForm.m_AddWallName Then
                            beamsym = NewBeamTypeAddWallName(doc, "CX暗梁", curWall.Name, "AL", w, h, False) '创建暗梁族构件
                        Else
                            beamsym = NewBeamType(doc, "CX暗梁", "AL", w, h, False) '创建暗梁族类型
                        End If
                        ' Return Elems ends the whole method, not just this wall, so any later
                        ' segments and rooms are not processed.
                        If beamsym Is Nothing Then
                            Return Elems
                        End If
                        RevitDBOClass.AddProperty(beamsym, RevitDBOClass.GetEntity("暗梁", doc, Nothing, ""))
                    Catch ex As Exception
                        If beamsym Is Nothing Then Return Elems
                    Finally
                        ts.Commit()
                    End Try
                    ' A zero vector is passed to GetOpeningDLines along with the wall's curve
                    ' arrays. The two opening lists returned must pair up by index.
                    Dim vec As New XYZ(0, 0, 0)
                    Dim crv As CurveArrArray = GeometryClass.GetCurveArrFromWallEx(doc, m_app, curWall)
                    Dim BottomCurves As New List(Of Curve)
                    Dim bottomZ As New List(Of Double)
                    BottomCurves = GeometryClass.GetOpeningDLines(doc, curWall, crv, vec, False)
                    bottomZ = GeometryClass.GetOpeningZMaxs(curWall, crv)
                    ' A count mismatch between opening lines and opening top heights skips this
                    ' wall without a CheckResult.
                    If BottomCurves.Count <> bottomZ.Count Then Continue For
                    Dim deltaz As Double = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).Bottom) '与墙的相对高度
                    ' A zero Bottom lifts the line to the wall's top constraint. For example, a
                    ' top level at 10 ft with to_offset 0 and a line starting at Z 0 gives deltaz
                    ' = 10 ft.
                    If deltaz = 0 Then deltaz = to_level.Elevation + to_offset - wc_result.GetEndPoint(0).Z
                    Dim mov As New XYZ(0, 0, deltaz) ''输入移动的向量
                    Dim t As Transform = Transform.CreateTranslation(mov)
                    Dim CurvesA As New List(Of Curve)
                    Dim charpline As Curve = wc_result.CreateTransformed(t)
                    CurvesA.Add(charpline) '沿着墙的定位线创建框线
                    ' first_num is always 1 here, so the check after the loop detects an empty
                    ' CurvesA.
                    Dim first_num As Integer = CurvesA.Count
                    For i = 0 To BottomCurves.Count - 1
                        Dim cur As Curve = BottomCurves(i)
                        Dim z As Double = bottomZ(i)
                        ' Each opening line gets two vertical cutters, one at each end. Each runs
                        ' from 0.0001 ft above the opening line up to h − 0.0001 ft above the
                        ' opening's top. For example, an opening line at Z 0 with top 7 and h 1.5
                        ' gives a lift of 8.4999.
                        Dim offsetVec As New XYZ(0, 0, z - cur.GetEndPoint(0).Z + (h - 0.0001))
                        Dim tts As Transform = Transform.CreateTranslation(offsetVec)
                        Dim new_cur As Curve = cur.CreateTransformed(tts)
                        Dim cut1 As Curve = GeometryClass.CreateLine(cur.GetEndPoint(0) + New XYZ(0, 0, 0.0001), new_cur.GetEndPoint(0))
                        Dim cut2 As Curve = GeometryClass.CreateLine(cur.GetEndPoint(1) + New XYZ(0, 0, 0.0001), new_cur.GetEndPoint(1))
                        ' CutCurve keeps the piece from a curve's start to line1 and from line2 to
                        ' its end. So the cutter at the end nearer the beam's start must go first.
                        ' When the opening line runs the other way, the cutters are swapped.
                        If (cur.GetEndPoint(0) - cur.GetEndPoint(1)).Normalize.IsAlmostEqualTo((charpline.GetEndPoint(0) - charpline.GetEndPoint(1)).Normalize) Then
                            CutCurve(cut1, cut2, CurvesA)
                        Else
                            CutCurve(cut2, cut1, CurvesA)
                        End If
                    Next
                    ' Reached when openings removed the only curve and left nothing, meaning no
                    ' beam segment remains for this wall.
                    If CurvesA.Contains(wc_result) = False AndAlso first_num > CurvesA.Count Then
                        Dim cr2 As New CheckResult
                        cr2.FunctionName = "布置暗梁"
                        cr2.ElemID = curWall.Id.ToString
                        cr2.FailReason = "暗梁遇门窗洞"
                        cr2.ProcessingMode = "生成暗梁长度小于等于门窗洞宽且生成位置被门窗洞占据，请核查模型进行调整后重新布置。"
                        crs.Add(cr2)
                    End If
                    ' The same Transaction object is started again after its earlier commit. Each
                    ' split piece is tested and created inside it.
                    Try
                        ts.Start()
                        For kk = 0 To CurvesA.Count - 1
                            ' Existing ids are queried again for each piece, rather than once per
                            ' wall.
                            Dim oldBeamIds As ICollection(Of ElementId) = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, "暗梁")
                            ' The candidate beam is modelled as a solid built from the piece, w, h
                            ' and a downward direction, so it can be intersected with existing
                            ' beams.
                            Dim newBeamSolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormCurve(doc, CurvesA(kk), w, h, New XYZ(0, 0, -1))
                            Dim isinstanced As Boolean = True
                            For Each id As ElementId In oldBeamIds
                                Dim oldbeam As Element = doc.GetElement(id)
                                If GeometryClass.GetSolidFromInstance(doc, oldbeam) Is Nothing OrElse GeometryClass.GetSolidFromInstance(doc, oldbeam).Count = 0 Then
                                Else
                                    Dim oldbeamSolidList As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(doc, oldbeam)
                                    If oldbeamSolidList Is Nothing OrElse oldbeamSolidList.Count = 0 Then
                                        Continue For
                                    End If
                                    Dim oldbeamSolid As Solid = oldbeamSolidList(0)
                                    Dim intersectfaces As Solid = Nothing
                                    intersectfaces = BooleanOperationsUtils.ExecuteBooleanOperation(oldbeamSolid, newBeamSolid, BooleanOperationsType.Intersect)
                                    If intersectfaces Is Nothing Then Continue For
                                    ' An existing beam blocks or is replaced only when the overlap
                                    ' exceeds one third of the new solid. For example, a 0.9 ft³
                                    ' candidate needs more than 0.3 ft³ of shared volume.
                                    If intersectfaces.Volume > newBeamSolid.Volume / 3 Then
                                        If canCover = True Then
                                            If Not m_DelElemIds.Contains(oldbeam.Id.IntegerValue) Then m_DelElemIds.Add(oldbeam.Id.IntegerValue)
                                        Else
                                            isinstanced = False
                                            Dim cr3 As New CheckResult
                                            cr3.FunctionName = "布置暗梁"
                                            cr3.FailReason = "重复布置暗梁"
                                            cr3.ProcessingMode = "生成位置已布置暗梁，不再布置新暗梁，请核查调整模型后重新布置。"
                                            cr3.ElemID = curWall.Id.ToString
                                            crs.Add(cr3)
                                            ' The first blocking overlap ends the scan, so one
                                            ' CheckResult is written per skipped piece.
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                            If isinstanced = True Then
                                ' NewBeam places the instance of beamsym along the piece on
                                ' toTopLevel. The created element is collected for the later
                                ' unjoin.
                                Dim e As ElementId = NewBeam(doc, beamsym, CurvesA(kk), toTopLevel)
                                Dim elem As Element = doc.GetElement(e)
                                Elems.Add(elem)
                            End If
                        Next
                    Catch ex As Exception
                        ' Any exception stops the remaining pieces of this wall. The message is
                        ' used both as the reason and as the handling text, and Finally still
                        ' commits the beams already created.
                        Dim cr4 As New CheckResult
                        cr4.FunctionName = "布置暗梁"
                        cr4.FailReason = ex.Message
                        cr4.ProcessingMode = ex.Message
                        cr4.ElemID = curWall.Id.ToString
                        crs.Add(cr4)
                    Finally
                        ts.Commit()
                    End Try
                End If
            Next
        Next

        ' Returns beams from every processed room. After an early return, it holds only those
        ' created so far.
        Return Elems
    End Function

    ''' <summary>
    ''' Same pipeline as NewFLbyRoom, but driven by picked walls. It uses the wall location curve
    ''' directly, with no boundary offset or end trimming, and adds no "暗梁" entity to the type.
    ''' </summary>
    Private Function NewFLbyWall(ByVal walls As List(Of Element), doc As Document, ByRef crs As List(Of CheckResult)) As List(Of Element) '创建暗梁
        Dim Elems As New List(Of Element)
        For Each e As Element In walls
            Dim curWall As Wall = e
            If curWall Is Nothing Then
                Continue For
            End If
            ' A wall that is not structural is recorded and skipped.
            If Not (TypeOf curWall Is Wall AndAlso AutoGLEx.isStructWall(curWall)) Then
                Dim cr1 As New CheckResult
                cr1.FunctionName = "布置暗梁"
                cr1.ProcessingMode = "墙体为非结构墙，请检查墙体构件类型后重新布置。"
                cr1.FailReason = "墙体结构墙"
                cr1.ElemID = curWall.Id.ToString()
                crs.Add(cr1)
                Continue For
            End If
            Dim wc As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(curWall)

            Dim form_level As Level = Nothing
            Dim to_level As Level = Nothing
            Dim form_offset As Double = 0
            Dim to_offset As Double = 0
            RevitClass.GetWallHeightParameter(doc, curWall, form_level, to_level, form_offset, to_offset)
            ' The beam's hosting level comes from the wall's base level, as in the room variant.
            Dim toTopLevel As Level = RevitFloorClass.GetNextFloorLevel(doc, form_level)
            Dim w As Double
            Dim h As Double
            ' Beam size comes from the selected rule, with the same -5555 and -1 fallbacks to the
            ' wall Width as in NewFLbyRoom.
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
            Dim ts As New Transaction(doc, "Everything")
            Dim beamsym As FamilySymbol
            Try
                ts.Start()
                If AutoFLForm.m_AddWallName Then
                    beamsym = NewBeamTypeAddWallName(doc, "CX暗梁", curWall.Name, "AL", w, h, False)
                Else
                    beamsym = NewBeamType(doc, "CX暗梁", "AL", w, h, False) '创建暗梁族类型
                End If
                If beamsym Is Nothing Then
                    Return Elems
                End If
            Catch ex As Exception
                ' Any failure while creating the type ends the whole method, keeping only the
                ' beams already made for earlier walls.
                Return Elems
            Finally
                ts.Commit()
            End Try
            Dim vec As New XYZ(0, 0, 0)
            Dim crv As CurveArrArray = GeometryClass.GetCurveArrFromWallEx(doc, m_app, curWall)
            Dim BottomCurves As New List(Of Curve)
            Dim bottomZ As New List(Of Double)
            BottomCurves = GeometryClass.GetOpeningDLines(doc, curWall, crv, vec, False)
            bottomZ = GeometryClass.GetOpeningZMaxs(curWall, crv)
            ' Walls whose opening lines and top heights do not pair up are skipped silently.
            If BottomCurves.Count <> bottomZ.Count Then Continue For

            Dim deltaz As Double = Unit.CovertToYC(BeamForm.m_BeamRuleList(AutoFLForm.m_SelectRule).Bottom) '与墙的相对高度
            ' With a zero Bottom, the location curve is lifted from its start Z to the wall's top
            ' constraint (top level elevation plus to_offset).
            If deltaz = 0 Then deltaz = to_level.Elevation + to_offset - wc.GetEndPoint(0).Z
            Dim mov As New XYZ(0, 0, deltaz) ''输入移动的向量
            Dim t As Transform = Transform.CreateTranslation(mov)
            ' wc is replaced by the raised copy. The direction test and the Contains check below
            ' therefore compare against the raised curve.
            wc = wc.CreateTransformed(t)
            Dim CurvesA As New List(Of Curve)
            CurvesA.Add(wc) '沿着墙的定位线创建框线
            Dim first_num As Integer = CurvesA.Count
            For i = 0 To BottomCurves.Count - 1
                Dim cur As Curve = BottomCurves(i)
                Dim z As Double = bottomZ(i)
                Dim offsetVec As New XYZ(0, 0, z - cur.GetEndPoint(0).Z + (h - 0.0001))
                Dim tts As Transform = Transform.CreateTranslation(offsetVec)
                Dim new_cur As Curve = cur.CreateTransformed(tts)
                Dim cut1 As Curve = GeometryClass.CreateLine(cur.GetEndPoint(0) + New XYZ(0, 0, 0.0001), new_cur.GetEndPoint(0))
                Dim cut2 As Curve = GeometryClass.CreateLine(cur.GetEndPoint(1) + New XYZ(0, 0, 0.0001), new_cur.GetEndPoint(1))

                ' The cutter order follows the opening line's direction relative to the raised
                ' wall curve, so CutCurve receives the cutter nearer the curve's start first.
                If (cur.GetEndPoint(0) - cur.GetEndPoint(1)).Normalize.IsAlmostEqualTo((wc.GetEndPoint(0) - wc.GetEndPoint(1)).Normalize) Then
                    CutCurve(cut1, cut2, CurvesA)
                Else
                    CutCurve(cut2, cut1, CurvesA)
                End If
            Next
            ' Reports a wall whose only curve was entirely removed by openings, leaving CurvesA
            ' empty.
            If CurvesA.Contains(wc) = False AndAlso first_num > CurvesA.Count Then
                Dim cr2 As New CheckResult
                cr2.FunctionName = "布置暗梁"
                cr2.ElemID = curWall.Id.ToString
                cr2.FailReason = "暗梁遇门窗洞"
                cr2.ProcessingMode = "生成反梁长度小于等于门窗洞宽且生成位置被门窗洞占据，请核查模型进行调整后重新布置。"
                crs.Add(cr2)
            End If
            Try
                ts.Start()
                ' Each remaining piece goes through the one-third overlap test before a beam is
                ' placed.
                For kk = 0 To CurvesA.Count - 1
                    Dim oldBeamIds As ICollection(Of ElementId) = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, "暗梁")
                    Dim newBeamSolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormCurve(doc, CurvesA(kk), w, h, New XYZ(0, 0, -1))
                    Dim isinstanced As Boolean = True
                    For Each id As ElementId In oldBeamIds
                        Dim oldbeam As Element = doc.GetElement(id)
                        Dim oldbeamSolidList As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(doc, oldbeam)
                        If oldbeamSolidList Is Nothing OrElse oldbeamSolidList.Count = 0 Then
                            Continue For
                        End If
                        Dim oldbeamSolid As Solid = oldbeamSolidList(0)
                        Dim intersectfaces As Solid = Nothing
                        intersectfaces = BooleanOperationsUtils.ExecuteBooleanOperation(oldbeamSolid, newBeamSolid, BooleanOperationsType.Intersect)
                        If intersectfaces Is Nothing Then Continue For
                        ' Overlaps above one third of the candidate's volume either queue the old
                        ' beam for deletion (when canCover is True) or skip the piece with a
                        ' CheckResult.
                        If intersectfaces.Volume > newBeamSolid.Volume / 3 Then
                            If canCover = True Then
                                If Not m_DelElemIds.Contains(oldbeam.Id.IntegerValue) Then m_DelElemIds.Add(oldbeam.Id.IntegerValue)
                            Else
                                isinstanced = False
                                Dim cr3 As New CheckResult
                                cr3.FunctionName = "布置暗梁"
                                cr3.FailReason = "重复布置暗梁"
                                cr3.ProcessingMode = "生成位置已布置暗梁，不再布置新暗梁，请核查调整模型后重新布置。"
                                cr3.ElemID = curWall.Id.ToString
                                crs.Add(cr3)
                                Exit For
                            End If
                        End If
                    Next
                    If isinstanced = True Then
                        ' Each created beam is returned so Execute can unjoin its geometry.
                        Dim elementID As ElementId = NewBeam(doc, beamsym, CurvesA(kk), toTopLevel)
                        Dim elem As Element = doc.GetElement(elementID)
                        Elems.Add(elem)
                    End If
                Next
            Catch ex As Exception
                ' An exception ends this wall's pieces, and the wall is reported with the
                ' exception message. Finally commits whatever was created before the failure.
                Dim cr4 As New CheckResult
                cr4.FunctionName = "布置暗梁"
                cr4.FailReason = ex.Message
                cr4.ProcessingMode = ex.Message
                cr4.ElemID = curWall.Id.ToString
                crs.Add(cr4)
            Finally
                ts.Commit()
            End Try
        Next
        Return Elems
    End Function
    ''' <summary>
    ''' Splits the first curve in the list that both cutters intersect, replacing it with two
    ''' pieces. One runs from the curve's start to line1's hit, the other from line2's hit to the
    ''' curve's end. For example, a line from x=0 to x=10 cut at x=3 and x=5 becomes 0–3 and 5–10.
    ''' Curves hit by only one cutter are left unchanged.
    ''' </summary>
    Private Sub CutCurve(line1 As Line, line2 As Line, ByRef curves As List(Of Curve))
        For Each c As Curve In curves
            Dim res1 As IntersectionResultArray = Nothing
            Dim res2 As IntersectionResultArray = Nothing
            c.Intersect(line1, res1)
            c.Intersect(line2, res2)
            If res1 IsNot Nothing AndAlso res2 IsNot Nothing Then
                ' The curve is removed while the For Each is running. Every branch after this
                ' exits the Sub, so enumeration does not continue over the changed list.
                curves.Remove(c)
                If c.GetType = GetType(Autodesk.Revit.DB.Line) Then
                    Dim cur1 As Line = GeometryClass.CreateLine(c.GetEndPoint(0), res1(0).XYZPoint)
                    Dim cur2 As Line = GeometryClass.CreateLine(res2(0).XYZPoint, c.GetEndPoint(1))
                    ' Each piece is added only when CreateLine returned an object, so either piece
                    ' can be dropped.
                    If cur1 IsNot Nothing OrElse cur2 IsNot Nothing Then
                        If cur1 IsNot Nothing Then
                            curves.Add(cur1)
                        End If
                        If cur2 IsNot Nothing Then
                            curves.Add(cur2)
                        End If
                    End If
                    Exit Sub
                ElseIf c.GetType = GetType(Autodesk.Revit.DB.Arc) Then
                    ' For arcs, the start and end angles are measured between center-to-point
                    ' vectors. When the cross product of those vectors points away from the arc
                    ' normal (XDirection × YDirection) by more than 0.1 rad, the reflex angle 2π −
                    ' angle is used. For example, AngleTo gives π/2, but the opposing normal makes
                    ' it 3π/2.
                    Dim arc22 As Arc = TryCast(c, Arc)
                    Dim st As Double = arc22.GetEndParameter(0)
                    Dim et As Double = arc22.GetEndParameter(1)
                    Dim stsa As Double = 0
                    Dim enda As Double = 0
                    Dim stVec As XYZ = arc22.GetEndPoint(0) - arc22.Center
                    Dim ptVec As XYZ = res1.Item(0).XYZPoint - arc22.Center
                    Dim stAngle As Double = stVec.AngleTo(ptVec)
                    If stVec.CrossProduct(ptVec).AngleTo(arc22.XDirection.CrossProduct(arc22.YDirection)) > 0.1 Then
                        stAngle = 2 * Math.PI - stAngle
                    End If
                    stsa = st + stAngle
                    ' The first arc covers parameters st to st + stAngle, on the same center,
                    ' radius and axes as the original arc.
                    Dim arc23 As Arc = Arc.Create(arc22.Center, arc22.Radius, st, st + stAngle, arc22.XDirection, arc22.YDirection)
                    ' The second angle runs from line2's hit to the arc's end point. It is
                    ' subtracted from et, so arc24 covers et − enAngle to et.
                    stVec = res2.Item(0).XYZPoint - arc22.Center
                    ptVec = arc22.GetEndPoint(1) - arc22.Center
                    Dim enAngle As Double = stVec.AngleTo(ptVec)
                    If stVec.CrossProduct(ptVec).AngleTo(arc22.XDirection.CrossProduct(arc22.YDirection)) > 0.1 Then
                        enAngle = 2 * Math.PI - enAngle
                    End If
                    enda = et - enAngle
                    Dim arc24 As Arc = Arc.Create(arc22.Center, arc22.Radius, et - enAngle, et, arc22.XDirection, arc22.YDirection)
                    ' Both arc pieces are added when present, and the method then returns after
                    ' this single split.
                    If arc23 IsNot Nothing OrElse arc24 IsNot Nothing Then
                        If arc23 IsNot Nothing Then
                            curves.Add(arc23)
                        End If
                        If arc24 IsNot Nothing Then
                            curves.Add(arc24)
                        End If
                    End If
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "AL"
    End Function
End Class
