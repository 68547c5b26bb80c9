' Places window-sill beams (窗台) under wall openings as a Revit external event handler. Execute
' gathers windows and wall rectangular openings, either from a user pick or from the levels chosen
' on the form. Inside one transaction it sends each window to NewCT, each wall opening to
' NewCTbyOpening and each entry of a third wall list to NewCTbyWall. Each of these takes the first
' enabled rule whose width range fits, builds a line or arc along the host wall, and rejects the
' spot when it falls outside masonry, meets a floor or repeats a parallel framing member;
' otherwise NewBeamCheckWall creates the beam on a curve trimmed by CurveIsOn. Class fields carry
' state between these steps, and a second transaction unjoins the new beams and deletes queued
' members before the collected failures are shown.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.GeometryMath

''' <summary>
''' 窗台
''' </summary>
''' <remarks></remarks>
Public Class AutoCTEx
    Implements Autodesk.Revit.UI.IExternalEventHandler
    ''' <summary>
    ''' Owning form: it supplies the pick or level mode, the selected levels and the rule save
    ''' action, and it is minimized while the user picks.
    ''' </summary>
    Public BeamForm As AutoCTForm
    ''' <summary>
    ''' Set at the start of every Execute; CurveIsOn takes no document parameter and reads this
    ''' field and m_app, so it only works during a run.
    ''' </summary>
    Public doc As Document
    Public m_app As Application
    ''' <summary>
    ''' Ids of beams created in the current run; cleared at each Execute, then used after the
    ''' creation transaction to unjoin those beams and to keep them out of the cover deletion.
    ''' </summary>
    Public m_NewElemIds As New List(Of ElementId)
    ''' <summary>
    ''' Ids of existing framing whose class names are listed in GeometryClass; they are the
    ''' candidate set for the downward check after an arc beam is created. Execute appends to this
    ''' list and does not clear it.
    ''' </summary>
    Public OldBeamIds As New List(Of ElementId)
    ''' <summary>
    ''' Host walls of processed windows and openings, each wall added at most once.
    ''' </summary>
    Public m_HostWalls As New List(Of Wall)
    ''' <summary>
    ''' When True, a parallel framing member found at the sill position is queued in m_DelElemIds
    ''' and placement goes on; when False, the member is reported and placement stops. Execute
    ''' resets it to False before gathering openings.
    ''' </summary>
    Public canCover As Boolean = False

    ''' <summary>
    ''' Integer ids of existing members to delete after creation; List(Of Integer).Contains compares
    ''' values, so an id is queued only once, and each entry is turned back into an ElementId in the
    ''' Join transaction.
    ''' </summary>
    Public m_DelElemIds As New List(Of Integer)

    ''' <summary>
    ''' When the caller sets this, the next Execute only calls BeamForm.SetRule, clears the flag and
    ''' returns, so saving rules goes through the same event as placement.
    ''' </summary>
    Public isSave As Boolean = False

    ''' <summary>
    ''' Order matters here: state lists are reset, openings are gathered, existing framing ids are
    ''' collected before any new beam exists, all beams are created in one transaction, and only
    ''' after it commits are new beams unjoined and queued members deleted in a second transaction.
    ''' </summary>
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        m_app = app.Application
        ' Save request: no placement takes place in this call.
        If isSave = True Then
            BeamForm.SetRule()
            isSave = False
            Exit Sub
        End If
        ' dRes holds windows, dRes1 straight- and arc-wall rectangular openings, dRes2 walls; the
        ' loops below cast each list to FamilyInstance, Opening and Wall, so only elements of
        ' those kinds may go in.
        Dim dRes As New List(Of Element)
        Dim dRes1 As New List(Of Element)
        Dim dRes2 As New List(Of Element)
        ' Reset per run so ids from an earlier run are not unjoined or deleted again.
        m_NewElemIds.Clear()
        m_DelElemIds.Clear()
        canCover = False
        If BeamForm.m_bPickObject = True Then '拾取图元
            ' Minimized so the Revit view can be reached during the pick; the form is restored on
            ' both the cancel path and the success path.
            BeamForm.WindowState = FormWindowState.Minimized
            Dim pickWindows As IList(Of Reference) = Nothing
            Try
                ' PickObjects throws when the user cancels the pick, which ends the run before any
                ' transaction is opened.
                pickWindows = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, _
                           New OpeningSelectFilter1, "选择窗洞")
            Catch ee As Exception
                BeamForm.WindowState = FormWindowState.Normal
                Exit Sub
            End Try
            BeamForm.WindowState = FormWindowState.Normal
            ' Picked elements are sorted by category: windows go to dRes and both wall opening
            ' categories go to dRes1; anything else that passed OpeningSelectFilter1 is dropped.
            For Each refer As Reference In pickWindows
                Dim elem As Element = doc.GetElement(refer.ElementId)
                '获取窗洞
                If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                    dRes.Add(elem)
                End If
                '获取墙洞
                If elem.Category.Id.IntegerValue = BuiltInCategory.OST_SWallRectOpening OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_ArcWallRectOpening Then
                    dRes1.Add(elem)
                End If
            Next
        Else '按楼层筛选图元
            ' Level mode: for each selected level, windows, straight-wall openings and arc-wall
            ' openings whose level is that level are appended, so a level listed twice would add
            ' its elements twice.
            For Each rLevel As Level In BeamForm.m_selectLevels
                '获取楼层中的所有的窗
                Dim filterS As ElementLevelFilter = New ElementLevelFilter(rLevel.Id)
                ' Windows are limited to FamilyInstance so the cast in the NewCT loop holds.
                Dim rFilerWin As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Windows)
                rFilerWin.WherePasses(filterS)
                Dim eleFs As IList(Of Element) = rFilerWin.ToElements
                For Each elemen As Element In eleFs
                    dRes.Add(elemen)
                Next
                '获取楼层中的所有的墙洞
                Dim rFilerWin1 = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_SWallRectOpening)
                rFilerWin1.WherePasses(filterS)
                Dim eleFs1 As IList(Of Element) = rFilerWin1.ToElements
                For Each elemen As Element In eleFs1
                    dRes1.Add(elemen)
                Next
                '获取楼层中的所有的弧形墙洞
                Dim rFilerWin2 = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_ArcWallRectOpening)
                rFilerWin2.WherePasses(filterS)
                Dim eleFs2 As IList(Of Element) = rFilerWin2.ToElements
                For Each elemen As Element In eleFs2
                    dRes1.Add(elemen)
                Next
            Next
        End If
        ' Nothing to place: the user is told and the run stops before any transaction or progress
        ' bar is opened.
        If dRes.Count = 0 AndAlso dRes1.Count = 0 AndAlso dRes2.Count = 0 Then
            MsgBox("未获取到窗洞数据。", vbOKOnly, "提示：")
            Exit Sub
        End If
        '加载进度条
        Dim bar As New FormProgress
        ' Progress bar opened here must be closed by EndProgress on both the success and the
        ' exception path below.
        bar.StartProgress("开始布置，请稍等...")

        '获取所有的结构_框架梁
        For Each beamName As String In GeometryClass.m_BeamClassNames
            ' Collected before creation, so the list holds only members that already existed when
            ' placement began.
            Me.OldBeamIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, beamName))
        Next
        For Each beamName As String In GeometryClass.m_BeamClassNames2
            Me.OldBeamIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, beamName))
        Next
        Dim checkResults As New List(Of ComponentFunctionLib.CheckResult)
        Dim gjpass As New List(Of String)

        Dim gjDY As New List(Of String)
        Dim sI As Integer = 0
        ' Total used for the percentage: with 4 elements the bar shows (0+1)/4·100 = 25, then 50,
        ' 75 and 100.
        Dim sCount As Integer = dRes.Count + dRes1.Count + dRes2.Count
        ' One transaction wraps every creation, so an exception rolls back all beams placed so far
        ' in this run.
        Dim jTrans As New Autodesk.Revit.DB.Transaction(doc, "NewBeam")
        jTrans.Start()
        Try
        For Each doorK As FamilyInstance In dRes
            bar.SetProgressCPT("正在布置:构件ID:" & doorK.Id.IntegerValue.ToString & _
                               "构件名称:" & doorK.Name, (sI + 1) / sCount * 100)
            sI = sI + 1
            ' Placement problems are recorded in checkResults and do not throw, so one failing
            ' window does not stop the others.
            NewCT(doc, doorK, GarsaFen.AutoCTForm.m_BeamRuleList, gjDY, gjpass, checkResults)
        Next
        For Each doorK As Opening In dRes1
            bar.SetProgressCPT("正在布置:构件ID:" & doorK.Id.IntegerValue.ToString & _
                               "构件名称:" & doorK.Name, (sI + 1) / sCount * 100)
            sI = sI + 1
            NewCTbyOpening(doc, doorK, GarsaFen.AutoCTForm.m_BeamRuleList, gjDY, gjpass, checkResults)
        Next
        For Each doorK As Wall In dRes2
            bar.SetProgressCPT("正在布置:构件ID:" & doorK.Id.IntegerValue.ToString & _
                               "构件名称:" & doorK.Name, (sI + 1) / sCount * 100)
            sI = sI + 1
            NewCTbyWall(doc, doorK, GarsaFen.AutoCTForm.m_BeamRuleList, gjpass, checkResults)
        Next

        ' Commit happens only when every element was processed without an exception.
        jTrans.Commit()
        Catch ex As Exception
            ' Roll back only while the transaction is still open, then close the progress bar
            ' before rethrowing so the bar is not left running.
            If jTrans.GetStatus() = TransactionStatus.Started Then
                jTrans.RollBack()
            End If
            bar.EndProgress()
            Throw
        End Try

        For Each iStr As String In gjpass
            Dim sArr As String() = Split(iStr, "_")
            Dim idx As Integer = CInt(sArr(0))
            Dim gjIndex As Integer = CInt(sArr(1))
            Dim bRule As BeamCTRuleData = GarsaFen.AutoCTForm.m_BeamRuleList(gjIndex)
        Next

        ' Runs only after the first transaction committed, so the new beams exist in the document
        ' when they are unjoined or compared against the delete list.
        Dim oriGJ As New Transaction(doc, "Join")
        oriGJ.Start()
        '取消新梁的连接
        For Each newW As ElementId In m_NewElemIds
            Dim el As Element = doc.GetElement(newW)
            ' Each beam created in this run is passed to UnjoinGeometry.
            RevitLibIxreVik.RevitVersionClass.UnjoinGeometry(doc, el)
        Next
        '删除需要被覆盖的梁
        For i As Integer = 0 To m_DelElemIds.Count - 1
            Dim gjElemId As New ElementId(m_DelElemIds(i))
            If Not m_NewElemIds.Contains(gjElemId) Then
                doc.Delete(gjElemId)
            End If
        Next
        oriGJ.Commit()
        ' The bar closes only after both transactions so its lifetime covers the whole placement.
        If bar IsNot Nothing Then
            bar.EndProgress()
        End If

        '布置不成功的窗洞
        If checkResults.Count <> 0 Then
            Dim buZhiForm As New ComponentFunctionLib.MisplacementForm()
            buZhiForm.InitTreeView(app.ActiveUIDocument, checkResults)
            Dim la As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            buZhiForm.Show(Control.FromHandle(la))
        End If
    End Sub

    ''' <summary>
    ''' Places one sill under a wall-hosted window: the host wall is checked once per type, the
    ''' window's location point and width W1 give the sill's centre and length, and the rules are
    ''' scanned in order until one matches W1. Failures are added to list as CheckResult entries;
    ''' the created beam id goes to m_NewElemIds.
    ''' </summary>
    Private Sub NewCT(ByVal doc As Document, _
                      ByVal opening As FamilyInstance, _
                      ByVal rules As List(Of BeamCTRuleData), _
                      ByRef passWalls As List(Of String), _
                      ByRef gjDy As List(Of String), _
                      ByRef list As List(Of ComponentFunctionLib.CheckResult))
        Dim dwall As Wall = Nothing
        ' Only windows hosted by a wall are handled; any other host returns without a report.
        If TypeOf opening.Host Is Wall Then
            dwall = CType(opening.Host, Wall)
        End If
        If dwall Is Nothing Then
            Exit Sub
        End If
        '记录布置失败窗洞
        Dim eCheckRS As New ComponentFunctionLib.CheckResult
        '筛选墙
        If passWalls.Contains(dwall.GetTypeId.ToString) = False Then
            '如果不是砌体墙，返回提示
            If AutoGLEx.isStructWall(dwall) Then
                ' passWalls caches wall type ids already found to be masonry, so isStructWall runs
                ' once per type; a structural host is reported here and ends this window.
                eCheckRS.FunctionName = "布置窗台"
                eCheckRS.ElemID = opening.Id.ToString
                eCheckRS.RoomID = dwall.Id.ToString
                eCheckRS.FailReason = "墙体非砌体墙"
                eCheckRS.ProcessingMode = "窗洞依附墙体非砌体墙，请检查墙体构件类型后重新布置。"
                list.Add(eCheckRS)
                Exit Sub
            Else
                passWalls.Add(dwall.GetTypeId.ToString)
            End If
        End If
        ' Host wall is recorded once, even when several windows share it.
        If m_HostWalls.Contains(dwall) = False Then
            m_HostWalls.Add(dwall)
        End If
        Dim dLev As Level = Nothing
        ' Base level comes from the wall's base constraint; dLev stays Nothing when the parameter
        ' is absent and is passed on as the beam's level.
        If dwall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT) IsNot Nothing Then
            Dim levelId As ElementId = dwall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
            dLev = CType(doc.GetElement(levelId), Level)
        End If
        Dim oriLoc As XYZ
        ' The window centre is needed to place the sill; a window without a point location is
        ' skipped without a report.
        If opening.Location.GetType = GetType(LocationPoint) Then
            oriLoc = RevitGeometryLib.GeometryGraphy.GetLocationPoint(opening)
        Else
            Exit Sub
        End If
        Dim W1, H1 As Double
        ' W1 and H1 are filled by reference; only W1, the opening width, drives the rule match.
        GeometryClass.GetOpeningData(opening, W1, H1)
        For i As Integer = 0 To rules.Count - 1
            Dim iRule As BeamCTRuleData = rules(i)
            ' Range bounds in internal units, each raised by 0.0001 so a width equal to the
            ' maximum still matches and one equal to the minimum does not: with bounds 1.0 and
            ' 2.0, W1 = 2.0 matches and W1 = 1.0 does not.
            Dim OMin As Double = GraphicsMathLib.Unit.CovertToYC(iRule.OpeningMin) + 0.0001
            Dim OMax As Double = GraphicsMathLib.Unit.CovertToYC(iRule.OpeningMax) + 0.0001
            ' The first enabled rule in range wins; the Exit For at the end of this branch stops
            ' the scan after one sill.
            If iRule.bCheck AndAlso W1 > OMin AndAlso W1 <= OMax Then
                Dim cArr As String() = {"框架梁", "次梁", "连梁", "圈梁", "窗台"}
                Dim B, H As Double
                ' Rule sizes are in millimetres and 304.8 mm per foot turns them into Revit feet,
                ' e.g. 200 mm gives about 0.656 ft; a negative size means the host wall width is
                ' used instead.
                B = iRule.B / 304.8
                H = iRule.H / 304.8
                If B < 0 Then
                    B = dwall.Width
                End If
                If H < 0 Then
                    H = dwall.Width
                End If
                Dim axis As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(dwall)
                Dim Widths As Double = dwall.Width
                Dim oldCurve As Curve = Nothing
                ' Straight wall: the sill runs along the wall direction, centred on the window and
                ' W1 long; centre (10,0,0), direction +X and W1 = 3 give a line from x = 8.5 to x
                ' = 11.5.
                If axis.GetType Is GetType(Line) Then
                    Dim startPt, endPt As XYZ
                    Dim dir As XYZ = CType(axis, Line).Direction
                    startPt = oriLoc - dir * W1 / 2
                    endPt = oriLoc + dir * W1 / 2
                    '创建线
                    Dim dline As Line = GeometryClass.CreateLine(startPt, endPt)
                    oldCurve = dline
                    Dim oriBox As New BoundingBoxXYZ
                    ' This box around the sill line, half the wall width to each side, is shared
                    ' by the wall, floor and framing searches that follow.
                    GeometryClass.SetBoundingBoxByCurve1(oldCurve, dwall.Width / 2, -H * 0.2, oriBox, 1)

                    '增加判断墙宽是否能打梁
                    Dim wallList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, oriBox)
                    ' At least one non-structural wall must lie in the box; otherwise the sill
                    ' would sit outside masonry, the window is reported, and Exit For leaves the
                    ' rule loop so no other rule is tried.
                    Dim canSet As Boolean = False
                    For Each elem As Element In wallList
                        '非砌体墙不处理
                        If TypeOf elem Is Wall AndAlso AutoGLEx.isStructWall(CType(elem, Wall)) = False Then
                            canSet = True
                            Exit For
                        End If
                    Next
                    If canSet = False Then
                        eCheckRS.FunctionName = "布置窗台"
                        eCheckRS.ElemID = opening.Id.ToString
                        eCheckRS.RoomID = dwall.Id.ToString
                        eCheckRS.FailReason = "超出墙范围"
                        eCheckRS.ProcessingMode = "生成位置超出砌体墙范围，不布置窗台。"
                        list.Add(eCheckRS)
                        Exit For
                    End If
                    '判断如果布范围内 有大于或等于目标楼板的 则不布
                    Dim floorList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Floors, oriBox)

                    ' Any floor in the box blocks the sill; only the first floor's id is reported.
                    If floorList IsNot Nothing AndAlso floorList.Count <> 0 Then
                        eCheckRS.FunctionName = "布置窗台"
                        eCheckRS.ElemID = floorList(0).Id.ToString
                        eCheckRS.RoomID = dwall.Id.ToString
                        eCheckRS.FailReason = "窗台遇到板"
                        eCheckRS.ProcessingMode = "生成位置已布楼板，不再布置窗台。"
                        list.Add(eCheckRS)
                        Exit For
                    End If

                    ' Existing framing in the box counts as a duplicate only when its plan line,
                    ' compared with the wall axis, gives Equal, Disjoint or Subset, and when it is
                    ' parallel or antiparallel to the sill line.
                    Dim jiataiList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_StructuralFraming, oriBox)
                    Dim createJiatai = False
                    For Each jiatai As Element In jiataiList
                        Dim tempCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(jiatai)
                        ' The member's end points are moved to the axis height so the Intersect
                        ' test compares plan positions only.
                        Dim lin1 As Line = GeometryClass.CreateLine(New XYZ(tempCurve.GetEndPoint(0).X, tempCurve.GetEndPoint(0).Y, axis.GetEndPoint(0).Z), New XYZ(tempCurve.GetEndPoint(1).X, tempCurve.GetEndPoint(1).Y, axis.GetEndPoint(0).Z))
                        Dim result1 As SetComparisonResult = lin1.Intersect(axis)
                        If result1 = SetComparisonResult.Equal OrElse result1 = SetComparisonResult.Disjoint OrElse result1 = SetComparisonResult.Subset Then
                        Else
                            Continue For
                        End If
                        Dim v1 As XYZ = tempCurve.GetEndPoint(0) - tempCurve.GetEndPoint(1)
                        Dim v2 As XYZ = oldCurve.GetEndPoint(0) - oldCurve.GetEndPoint(1)
                        ' AngleTo returns 0 to π; the member is skipped unless the angle is within
                        ' 0.001 rad of 0 or of π.
                        If Math.Abs(v1.AngleTo(v2) - Math.PI) > 0.001 AndAlso Math.Abs(v1.AngleTo(v2)) >= 0.001 Then
                            Continue For
                        End If
                        ' With cover allowed the member is queued once for deletion and the search
                        ' goes on; otherwise the first duplicate is reported and the loop ends.
                        If canCover Then
                            '可覆盖
                            If m_DelElemIds.Contains(jiatai.Id.IntegerValue) = False Then
                                m_DelElemIds.Add(jiatai.Id.IntegerValue)
                            End If
                        Else
                            eCheckRS.FunctionName = "布置窗台"
                            eCheckRS.ElemID = jiatai.Id.ToString
                            eCheckRS.RoomID = dwall.Id.ToString
                            eCheckRS.FailReason = "重复布置窗台"
                            eCheckRS.ProcessingMode = "生成位置已布置梁，不再布置新窗台，请核查模型进行调整后重新布置。"
                            list.Add(eCheckRS)
                            createJiatai = True
                            Exit For
                        End If
                    Next
                    ' Exit Sub and not Exit For: after a reported duplicate no other rule is tried
                    ' for this window.
                    If createJiatai = True AndAlso canCover = False Then
                        Exit Sub
                    End If
                ElseIf axis.GetType Is GetType(Arc) Then
                    Dim rctV1 = New XYZ(1, 0, 0)
                    Dim rctV2 = New XYZ(0, 1, 0)
                    Dim darc As Arc = CType(axis, Arc)
                    Dim offLo = New XYZ(oriLoc.X, oriLoc.Y, darc.Center.Z)
                    Dim nV1 = offLo - darc.Center
                    ' Angle of the window from +X, mirrored when Y is negative to cover 0 to 2π: a
                    ' point straight below the centre gives π/2, which becomes 3π/2.
                    Dim angleEnd = nV1.AngleTo(rctV1)
                    If nV1.Y < 0 Then
                        angleEnd = 2 * Math.PI - angleEnd
                    End If
                    ' Half the span as an angle, arc length over radius: W1 = 3 and radius 10 give
                    ' 0.15 rad on each side of angleEnd.
                    Dim offAng = W1 / 2 / darc.Radius

                    ' Centre is lifted to the window's Z so the arc lies at the window's height,
                    ' not the wall axis height.
                    Dim npt = New XYZ(darc.Center.X, darc.Center.Y, oriLoc.Z)
                    Dim darc1 = Arc.Create(npt, darc.Radius, angleEnd - offAng, angleEnd + offAng, rctV1, rctV2)
                    oldCurve = darc1
                End If
                ' Rule DTL turned from millimetres to feet; NewBeamCheckWall passes it to
                ' ExtendCurve together with the curve.
                Dim hOffset As Double = iRule.DTL / 304.8

                '创建族
                Dim beamType As FamilySymbol = GeometryClass.NewBeamType(doc, "CX窗台", "CT", B, H, False)
                If beamType Is Nothing Then
                    Continue For
                End If
                ' The type carries the 窗台 property entity; arc beams copy it to the instance
                ' below, and the duplicate checks read 构件类型 from such entities.
                RevitLibIxreVik.RevitDBOClass.AddProperty(beamType, RevitLibIxreVik.RevitDBOClass.GetEntity("窗台", doc, Nothing, ""))
                ' Height comes from the start of the sill curve; a Nothing id ends the rule loop
                ' without a report.
                Dim newID As ElementId = NewBeamCheckWall(doc, beamType, oldCurve, oldCurve.GetEndPoint(0).Z, hOffset, dLev, dwall)
                If newID Is Nothing Then
                    Exit For
                End If
                m_NewElemIds.Add(newID)
                ' Arc beams only: the type's entity is copied to the instance, then a solid built
                ' from a shortened copy of the new beam's curve with a downward vector is tested
                ' against OldBeamIds.
                If oldCurve.GetType = GetType(Arc) Then '弧线
                    Dim beam As Element = doc.GetElement(newID)
                    Dim gjEntity As Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(beamType)
                    RevitLibIxreVik.RevitDBOClass.AddProperty(beam, gjEntity)
                    Dim lastLine As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(doc.GetElement(newID))
                    Dim oriLine = GeometryMath.ExtendCurve(lastLine, -lastLine.Length / 3, 2, -9999)
                    Dim dSolids As Solid = GeometryClass.CreateSolidFormCurve(doc, oriLine, 0.5, 2.5, New XYZ(0, 0, -1))
                    Dim eles As IList(Of Element) = Nothing
                    ' eles is filled by reference; an earlier member whose 构件类型 is 窗台 makes the
                    ' new beam be deleted and reported.
                    RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, dSolids, eles, OldBeamIds)
                    If eles.Count <> 0 Then
                        '垂直方向 排除所有窗台
                        For Each elem As Element In eles
                            Dim gjName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                            If gjName = "窗台" Then
                                eCheckRS.FunctionName = "布置窗台"
                                eCheckRS.ElemID = elem.Id.ToString
                                eCheckRS.RoomID = dwall.Id.ToString
                                eCheckRS.FailReason = "生成位置已布置窗台"
                                eCheckRS.ProcessingMode = "生成位置已布置窗台，不再布置新窗台；请核查调整模型后重新布置。"
                                list.Add(eCheckRS)
                                doc.Delete(newID)
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' A sill was handled for this window, so no later rule is tried.
                Exit For
            Else
                ' Reported only when the last rule fails to match; a window that matched an
                ' earlier rule has already left the loop.
                If i = rules.Count - 1 Then
                    eCheckRS.FunctionName = "布置窗台"
                    eCheckRS.ElemID = opening.Id.ToString
                    eCheckRS.RoomID = dwall.Id.ToString
                    eCheckRS.FailReason = "洞口宽尺寸不满足条件"
                    eCheckRS.ProcessingMode = "窗洞口尺寸不满足规则设置条件，请核实规则条件后重新布置。"
                    list.Add(eCheckRS)
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Places a sill along a whole wall: the wall's own location curve is the sill, its length
    ''' drives the rule match, and the width of a matching neighbour wall found by GetHostWall sets
    ''' the section width. Results and failures go to the same lists as the window path.
    ''' </summary>
    Private Sub NewCTbyWall(ByVal doc As Document, _
                      ByVal wall As Wall, _
                      ByVal rules As List(Of BeamCTRuleData), _
                      ByRef gjDy As List(Of String), _
                      ByRef list As List(Of ComponentFunctionLib.CheckResult))
        If wall Is Nothing Then
            Exit Sub
        End If
        Dim eCheckRS As New ComponentFunctionLib.CheckResult
        Dim dLev As Level = Nothing
        ' Base level from the wall's base constraint, Nothing when the parameter is absent.
        If wall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT) IsNot Nothing Then
            Dim levelId As ElementId = wall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
            dLev = CType(doc.GetElement(levelId), Level)
        End If
        Dim axis As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall)

        ' A parallel straight wall or concentric arc wall near this wall is required; without one
        ' the wall is reported as not masonry.
        Dim hostWall As Wall = GetHostWall(doc, wall, axis)
        If hostWall Is Nothing Then
            eCheckRS.FunctionName = "布置窗台"
            eCheckRS.ElemID = wall.Id.ToString
            eCheckRS.RoomID = wall.Id.ToString
            eCheckRS.FailReason = "墙体非砌体墙"
            eCheckRS.ProcessingMode = "门窗洞依附墙体非砌体墙，请检查墙体构件类型后重新布置。"
            list.Add(eCheckRS)
            Exit Sub
        End If

        ' Wall length takes the place of the opening width in the rule match.
        Dim W1 As Double = hostWall.Width
        Dim wallL As Double = axis.Length
        For i As Integer = 0 To rules.Count - 1
            Dim iRule As BeamCTRuleData = rules(i)
            Dim OMin As Double = GraphicsMathLib.Unit.CovertToYC(iRule.OpeningMin) + 0.0001
            Dim OMax As Double = GraphicsMathLib.Unit.CovertToYC(iRule.OpeningMax) + 0.0001
            ' Same tolerance rule as for windows: length must exceed the minimum plus 0.0001 and
            ' not exceed the maximum plus 0.0001.
            If iRule.bCheck AndAlso wallL > OMin AndAlso wallL <= OMax Then
                Dim B As Double = iRule.B / 304.8
                Dim H As Double = iRule.H / 304.8
                Dim cArr As String() = {"框架梁", "次梁", "连梁", "圈梁", "窗台"}
                If B < 0 Then
                    B = hostWall.Width
                End If
                If H < 0 Then
                    H = hostWall.Width
                End If

                Dim oldCurve As Curve = Nothing
                Dim oriLoc As XYZ = Nothing
                If axis.GetType Is GetType(Line) Then
                    Dim line As Curve = CType(axis, Line)
                    Dim dir As XYZ = CType(axis, Line).Direction
                    ' The line is rebuilt from its midpoint and length, so it keeps the axis end
                    ' points and direction.
                    oriLoc = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(line)
                    Dim dline As Line = GeometryClass.CreateLine(oriLoc - dir * line.Length / 2, oriLoc + dir * line.Length / 2)
                    '创建线
                    oldCurve = dline

                    Dim oriBox As New BoundingBoxXYZ
                    ' The search box is built from the line set 0.001 ft below its own start
                    ' height by CurveVerticalToZ, with the host wall's half width.
                    GeometryClass.SetBoundingBoxByCurve1(GeometryMath.CurveVerticalToZ(oldCurve, oldCurve.GetEndPoint(0).Z - 0.001), hostWall.Width / 2, -H, oriBox, 1)

                    '增加判断墙宽是否能打梁
                    Dim wallList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, oriBox)
                    Dim canSet As Boolean = False
                    For Each elem As Element In wallList
                        ' canSet becomes True when the box holds any wall and the wall being
                        ' processed is not structural.
                        If AutoGLEx.isStructWall(wall) = False Then
                            canSet = True
                            Exit For
                        End If
                    Next
                    If canSet = False Then
                        eCheckRS.FunctionName = "布置窗台"
                        eCheckRS.ElemID = wall.Id.ToString
                        eCheckRS.RoomID = wall.Id.ToString
                        eCheckRS.FailReason = "超出墙范围"
                        eCheckRS.ProcessingMode = "生成位置超出砌体墙范围，不布置窗台。"
                        list.Add(eCheckRS)
                        Exit For
                    End If
                    ' Same duplicate rule as for windows, but failures here are labelled 过梁.
                    Dim jiataiList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_StructuralFraming, oriBox)
                    Dim createJiatai = False
                    For Each jiatai As Element In jiataiList
                        Dim tempCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(jiatai)
                        Dim lin1 As Curve = GeometryClass.CreateLine(New XYZ(tempCurve.GetEndPoint(0).X, tempCurve.GetEndPoint(0).Y, axis.GetEndPoint(0).Z), New XYZ(tempCurve.GetEndPoint(1).X, tempCurve.GetEndPoint(1).Y, axis.GetEndPoint(0).Z))
                        Dim result1 As SetComparisonResult = lin1.Intersect(axis)
                        If result1 = SetComparisonResult.Equal OrElse result1 = SetComparisonResult.Disjoint OrElse result1 = SetComparisonResult.Subset Then
                        Else
                            Continue For
                        End If
                        Dim v1 As XYZ = tempCurve.GetEndPoint(0) - tempCurve.GetEndPoint(1)
                        Dim v2 As XYZ = oldCurve.GetEndPoint(0) - oldCurve.GetEndPoint(1)
                        If Math.Abs(v1.AngleTo(v2) - Math.PI) > 0.001 AndAlso Math.Abs(v1.AngleTo(v2)) >= 0.001 Then
                            Continue For
                        End If

                        If canCover Then
                            '可覆盖
                            If m_DelElemIds.Contains(jiatai.Id.IntegerValue) = False Then
                                m_DelElemIds.Add(jiatai.Id.IntegerValue)
                            End If
                        Else
                            eCheckRS.FunctionName = "布置过梁"
                            eCheckRS.ElemID = jiatai.Id.ToString
                            eCheckRS.RoomID = wall.Id.ToString
                            eCheckRS.FailReason = "重复布置过梁"
                            eCheckRS.ProcessingMode = "生成位置已布置梁，不再布置新过梁，请核查模型进行调整后重新布置。"
                            list.Add(eCheckRS)
                            createJiatai = True
                            Exit For
                        End If

                    Next
                    ' A reported duplicate ends this wall without trying other rules.
                    If createJiatai = True AndAlso canCover = False Then
                        Exit Sub
                    End If
                ElseIf axis.GetType Is GetType(Arc) Then
                    ' Arc wall: the wall's own arc is used unchanged as the sill curve.
                    Dim darc As Arc = CType(axis, Arc)
                    oldCurve = darc

                End If
                Dim hOffset As Double = iRule.DTL / 304.8
                '创建族
                Dim beamType As FamilySymbol = GeometryClass.NewBeamType(doc, "CX窗台", "CT", hostWall.Width, H, False)
                If beamType Is Nothing Then
                    Continue For
                End If
                RevitLibIxreVik.RevitDBOClass.AddProperty(beamType, RevitLibIxreVik.RevitDBOClass.GetEntity("窗台", doc, Nothing, ""))
                ' Beam level and trimming wall are the processed wall, not the host wall.
                Dim newID As ElementId = NewBeamCheckWall(doc, beamType, oldCurve, oldCurve.GetEndPoint(0).Z, hOffset, dLev, wall)
                If newID Is Nothing Then
                    Exit For
                End If
                m_NewElemIds.Add(newID)

                ' Arc beams get the same property copy and downward 窗台 check as in NewCT.
                If oldCurve.GetType = GetType(Arc) Then '弧线
                    Dim beam As Element = doc.GetElement(newID)
                    Dim gjEntity As Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(beamType)
                    RevitLibIxreVik.RevitDBOClass.AddProperty(beam, gjEntity)
                    Dim lastLine As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(doc.GetElement(newID))
                    Dim oriLine = GeometryMath.ExtendCurve(lastLine, -lastLine.Length / 3, 2, -9999)
                    Dim dSolids As Solid = GeometryClass.CreateSolidFormCurve(doc, oriLine, 0.5, 2.5, New XYZ(0, 0, -1))
                    Dim eles As IList(Of Element) = Nothing
                    RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, dSolids, eles, OldBeamIds)
                    If eles.Count <> 0 Then
                        '垂直方向 排除所有窗台
                        For Each elem As Element In eles
                            Dim gjName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                            If gjName = "窗台" Then
                                eCheckRS.FunctionName = "布置窗台"
                                eCheckRS.ElemID = elem.Id.ToString
                                eCheckRS.RoomID = wall.Id.ToString
                                eCheckRS.FailReason = "生成位置已布置窗台"
                                eCheckRS.ProcessingMode = "生成位置已布置窗台，不再布置新窗台；请核查调整模型后重新布置。"
                                list.Add(eCheckRS)
                                doc.Delete(newID)
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' One rule per wall: leave the scan once a sill was handled.
                Exit For
            Else
                ' Reported only when the last rule also fails to match the wall length.
                If i = rules.Count - 1 Then
                    eCheckRS.FunctionName = "布置窗台"
                    eCheckRS.ElemID = wall.Id.ToString
                    eCheckRS.RoomID = wall.Id.ToString
                    eCheckRS.FailReason = "幕墙宽尺寸不满足条件"
                    eCheckRS.ProcessingMode = "幕墙尺寸不满足规则设置条件，请核实规则条件后重新布置。"
                    list.Add(eCheckRS)

                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches the walls inside the given wall's bounding box and returns the first non-structural
    ''' match whose location is a parallel straight line or an arc with nearly the same plan centre;
    ''' returns Nothing when none qualifies.
    ''' </summary>
    Private Function GetHostWall(doc As Document, wall As Wall, wallCurve As Curve) As Wall
        ' OwnerViewId is invalid for model walls, so the view becomes Nothing and BoundingBox
        ' gives the model extents.
        Dim wallBox As BoundingBoxXYZ = wall.BoundingBox(CType(doc.GetElement(wall.OwnerViewId), View))
        Dim wallList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, wallBox)
        For Each item As Wall In wallList
            ' isStructWall is asked about the given wall, so every candidate passes or none does.
            If AutoGLEx.isStructWall(wall) = False Then
                Dim itemCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(item)
                If wallCurve.GetType() Is GetType(Line) AndAlso itemCurve.GetType() Is GetType(Line) Then
                    Dim v1 As XYZ = wallCurve.GetEndPoint(0) - wallCurve.GetEndPoint(1)
                    Dim v2 As XYZ = itemCurve.GetEndPoint(0) - itemCurve.GetEndPoint(1)
                    ' v3 = |angle − π|: parallel lines give v3 near π, antiparallel near 0; any
                    ' other angle skips the candidate.
                    Dim v3 As Double = Math.Abs(v1.AngleTo(v2) - Math.PI)
                    If Math.Abs(Math.PI - v3) > 0.001 AndAlso Math.Abs(v3) > 0.001 Then
                        Continue For
                    End If
                    Return item
                ElseIf wallCurve.GetType() Is GetType(Arc) AndAlso itemCurve.GetType() Is GetType(Arc) Then
                    ' Both arcs are flattened to Z 0 so only plan centres are compared; centres
                    ' within 0.033 ft count as the same circle.
                    Dim wa As Arc = CType(GeometryMath.CurveVerticalToZ(wallCurve, 0), Arc)
                    Dim ia As Arc = CType(GeometryMath.CurveVerticalToZ(itemCurve, 0), Arc)
                    If wa.Center.DistanceTo(ia.Center) < 0.033 Then Return item
                    Continue For
                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Places a sill under a rectangular wall opening: the opening's plan edges give its two ends
    ''' and its length, and the rest follows NewCT with the same rule scan, checks and beam
    ''' creation.
    ''' </summary>
    Private Sub NewCTbyOpening(ByVal doc As Document, _
                      ByVal opening As Opening, _
                      ByVal rules As List(Of BeamCTRuleData), _
                      ByRef passWalls As List(Of String), _
                      ByRef gjDy As List(Of String), _
                      ByRef list As List(Of ComponentFunctionLib.CheckResult))
        Dim dwall As Wall = Nothing
        ' Only openings hosted by a wall are handled; others return without a report.
        If TypeOf opening.Host Is Wall Then
            dwall = CType(opening.Host, Wall)
        End If
        If dwall Is Nothing Then
            Exit Sub
        End If
        '记录布置失败门洞
        Dim eCheckRS As New ComponentFunctionLib.CheckResult
        '筛选墙
        If passWalls.Contains(dwall.GetTypeId.ToString) = False Then
            '如果不是砌体墙，返回提示
            If AutoGLEx.isStructWall(dwall) Then
                eCheckRS.FunctionName = "布置窗台"
                eCheckRS.ElemID = opening.Id.ToString
                eCheckRS.RoomID = dwall.Id.ToString
                eCheckRS.FailReason = "墙体非砌体墙"
                eCheckRS.ProcessingMode = "门窗洞依附墙体非砌体墙，请检查墙体构件类型后重新布置。"
                list.Add(eCheckRS)
                Exit Sub
            Else
                passWalls.Add(dwall.GetTypeId.ToString)
            End If
        End If
        If m_HostWalls.Contains(dwall) = False Then
            m_HostWalls.Add(dwall)
        End If
        Dim dLev As Level = Nothing
        ' Base level from the host wall's base constraint, Nothing when absent.
        If dwall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT) IsNot Nothing Then
            Dim levelId As ElementId = dwall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
            dLev = CType(doc.GetElement(levelId), Level)
        End If
        Dim axis As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(dwall)
        '获取设置门洞线
        Dim Widths As Double = dwall.Width
        ' Exactly four plan edges are expected; any other count, or no edges, skips the opening
        ' without a report.
        Dim pmEdge As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(doc, m_app, opening, -1)
        If pmEdge Is Nothing OrElse pmEdge.Size <> 4 Then
            Exit Sub
        End If
        Dim CrooveS As New List(Of Curve)
        Dim DownEdges As New List(Of Curve)
        ' Edges as long as the wall is thick, within 0.01 ft, cross the wall and mark the opening
        ' ends; the other two run along the wall faces.
        For i As Integer = 0 To pmEdge.Size - 1
            If Math.Abs(pmEdge(i).AsCurve.Length - dwall.Width) < 0.01 Then
                CrooveS.Add(pmEdge(i).AsCurve)
            Else
                DownEdges.Add(pmEdge(i).AsCurve)
            End If
        Next
        ' Anything other than two crossing and two face edges skips the opening.
        If CrooveS.Count <> 2 OrElse DownEdges.Count <> 2 Then
            Exit Sub
        End If
        '获取梁长度
        Dim beamLength As Double = (DownEdges(0).Length + DownEdges(1).Length) / 2
        For i As Integer = 0 To rules.Count - 1
            Dim iRule As BeamCTRuleData = rules(i)
            Dim OMin As Double = GraphicsMathLib.Unit.CovertToYC(iRule.OpeningMin) + 0.0001
            Dim OMax As Double = GraphicsMathLib.Unit.CovertToYC(iRule.OpeningMax) + 0.0001
            ' Same rule match as for windows, with beamLength in place of the window width.
            If iRule.bCheck AndAlso beamLength > OMin AndAlso beamLength <= OMax Then
                Dim B As Double = iRule.B / 304.8
                Dim H As Double = iRule.H / 304.8
                Dim cArr As String() = {"框架梁", "次梁", "连梁", "圈梁", "窗台"}
                If B < 0 Then
                    B = dwall.Width
                End If
                If H < 0 Then
                    H = dwall.Width
                End If

                ' Midpoints of the crossing edges lie on the wall centre line at the opening ends
                ' and become the sill's end points.
                Dim startCenterPt As XYZ = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(CrooveS(0))
                Dim endCenterPt As XYZ = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(CrooveS(1))
                Dim oldCurve As Curve = Nothing
                Dim oriLoc As XYZ = Nothing
                If axis.GetType Is GetType(Line) Then
                    ' Straight wall: the line between those midpoints is redrawn along the wall
                    ' direction through its own midpoint with the same length.
                    Dim oldcurve1 As Curve = GeometryClass.CreateLine(startCenterPt, endCenterPt)
                    Dim dir As XYZ = CType(axis, Line).Direction
                    oriLoc = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(oldcurve1)
                    Dim dline As Line = GeometryClass.CreateLine(oriLoc - dir * oldcurve1.Length / 2, oriLoc + dir * oldcurve1.Length / 2)
                    '创建线
                    oldCurve = dline
                    Dim oriBox As New BoundingBoxXYZ
                    ' The box uses the full H as its third argument, where NewCT passes -H·0.2.
                    GeometryClass.SetBoundingBoxByCurve1(oldCurve, dwall.Width / 2, -H, oriBox, 1)

                    '增加判断墙宽是否能打梁
                    Dim wallList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, oriBox)
                    Dim canSet As Boolean = False
                    For Each elem As Element In wallList
                        '非砌体墙不处理
                        If TypeOf elem Is Wall AndAlso AutoGLEx.isStructWall(CType(elem, Wall)) = False Then
                            canSet = True
                            Exit For
                        End If
                    Next
                    If canSet = False Then
                        eCheckRS.FunctionName = "布置窗台"
                        eCheckRS.ElemID = opening.Id.ToString
                        eCheckRS.RoomID = dwall.Id.ToString
                        eCheckRS.FailReason = "超出墙范围"
                        eCheckRS.ProcessingMode = "生成位置超出砌体墙范围，不布置窗台。"
                        list.Add(eCheckRS)
                        Exit For
                    End If
                    ' Same duplicate rule as for windows, with failures labelled 过梁.
                    Dim jiataiList As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_StructuralFraming, oriBox)
                    Dim createJiatai = False
                    For Each jiatai As Element In jiataiList
                        Dim tempCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(jiatai)
                        Dim lin1 As Curve = GeometryClass.CreateLine(New XYZ(tempCurve.GetEndPoint(0).X, tempCurve.GetEndPoint(0).Y, axis.GetEndPoint(0).Z), New XYZ(tempCurve.GetEndPoint(1).X, tempCurve.GetEndPoint(1).Y, axis.GetEndPoint(0).Z))
                        Dim result1 As SetComparisonResult = lin1.Intersect(axis)
                        If result1 = SetComparisonResult.Equal OrElse result1 = SetComparisonResult.Disjoint OrElse result1 = SetComparisonResult.Subset Then
                        Else
                            Continue For
                        End If
                        Dim v1 As XYZ = tempCurve.GetEndPoint(0) - tempCurve.GetEndPoint(1)
                        Dim v2 As XYZ = oldCurve.GetEndPoint(0) - oldCurve.GetEndPoint(1)
                        If Math.Abs(v1.AngleTo(v2) - Math.PI) > 0.001 AndAlso Math.Abs(v1.AngleTo(v2)) >= 0.001 Then
                            Continue For
                        End If
                        If canCover Then
                            '可覆盖
                            If m_DelElemIds.Contains(jiatai.Id.IntegerValue) = False Then
                                m_DelElemIds.Add(jiatai.Id.IntegerValue)
                            End If
                        Else
                            eCheckRS.FunctionName = "布置过梁"
                            eCheckRS.ElemID = jiatai.Id.ToString
                            eCheckRS.RoomID = dwall.Id.ToString
                            eCheckRS.FailReason = "重复布置过梁"
                            eCheckRS.ProcessingMode = "生成位置已布置梁，不再布置新过梁，请核查模型进行调整后重新布置。"
                            list.Add(eCheckRS)
                            createJiatai = True
                            Exit For
                        End If

                    Next
                    ' A reported duplicate ends this opening without trying other rules.
                    If createJiatai = True AndAlso canCover = False Then
                        Exit Sub
                    End If
                ElseIf axis.GetType Is GetType(Arc) Then
                    Dim darc As Arc = CType(axis, Arc)
                    ' Arc centre is lifted to the height of the opening's end points.
                    Dim npt = New XYZ(darc.Center.X, darc.Center.Y, startCenterPt.Z)
                    Dim darc1 As Arc = GeometryClass.CreateArc(npt, darc.Radius, startCenterPt, endCenterPt, 1)

                    ' CreateArc is tried with sense 1 and then -1; the arc whose length matches
                    ' beamLength within 0.01 ft is taken and its midpoint becomes oriLoc.
                    If Math.Abs(CType(GeometryClass.CreateArc(npt, darc.Radius, startCenterPt, endCenterPt, 1), Curve).Length - beamLength) < 0.01 Then
                        darc1 = GeometryClass.CreateArc(npt, darc.Radius, startCenterPt, endCenterPt, 1)
                        oriLoc = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(darc1)
                    ElseIf Math.Abs(CType(GeometryClass.CreateArc(npt, darc.Radius, startCenterPt, endCenterPt, -1), Curve).Length - beamLength) < 0.01 Then
                        darc1 = GeometryClass.CreateArc(npt, darc.Radius, startCenterPt, endCenterPt, -1)
                        oriLoc = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(darc1)
                    End If

                    Dim rctV1 = New XYZ(1, 0, 0)
                    Dim rctV2 = New XYZ(0, 1, 0)

                    Dim offLo = New XYZ(oriLoc.X, oriLoc.Y, darc.Center.Z)
                    Dim nV1 = offLo - darc.Center
                    ' Same angle from +X as in NewCT, mirrored below the centre to cover 0 to 2π.
                    Dim angleEnd = nV1.AngleTo(rctV1)
                    If nV1.Y < 0 Then
                        angleEnd = 2 * Math.PI - angleEnd
                    End If
                    ' Half span angle from beamLength, e.g. 3.01 on radius 10 gives 0.1505 rad
                    ' each side.
                    Dim offAng = beamLength / 2 / darc.Radius

                    oldCurve = Arc.Create(npt, darc.Radius, angleEnd - offAng, angleEnd + offAng, rctV1, rctV2)
                End If
                Dim hOffset As Double = iRule.DTL / 304.8
                '创建族
                Dim beamType As FamilySymbol = GeometryClass.NewBeamType(doc, "CX窗台", "CT", B, H, False)
                If beamType Is Nothing Then
                    Continue For
                End If
                RevitLibIxreVik.RevitDBOClass.AddProperty(beamType, RevitLibIxreVik.RevitDBOClass.GetEntity("窗台", doc, Nothing, ""))
                ' Beam is placed at the start height of the sill curve and trimmed to the host
                ' wall.
                Dim newID As ElementId = NewBeamCheckWall(doc, beamType, oldCurve, oldCurve.GetEndPoint(0).Z, hOffset, dLev, dwall)
                If newID Is Nothing Then
                    Exit For
                End If
                m_NewElemIds.Add(newID)
                ' Arc beams get the property copy and the downward 窗台 check as in NewCT.
                If oldCurve.GetType = GetType(Arc) Then '弧线
                    Dim beam As Element = doc.GetElement(newID)
                    Dim gjEntity As Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(beamType)
                    RevitLibIxreVik.RevitDBOClass.AddProperty(beam, gjEntity)
                    Dim lastLine As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(doc.GetElement(newID))
                    Dim oriLine = GeometryMath.ExtendCurve(lastLine, -lastLine.Length / 3, 2, -9999)
                    Dim dSolids As Solid = GeometryClass.CreateSolidFormCurve(doc, oriLine, 0.5, 2.5, New XYZ(0, 0, -1))
                    Dim eles As IList(Of Element) = Nothing
                    RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, dSolids, eles, OldBeamIds)
                    If eles.Count <> 0 Then
                        '垂直方向 排除所有窗台
                        For Each elem As Element In eles
                            Dim gjName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                            If gjName = "窗台" Then
                                eCheckRS.FunctionName = "布置窗台"
                                eCheckRS.ElemID = elem.Id.ToString
                                eCheckRS.RoomID = dwall.Id.ToString
                                eCheckRS.FailReason = "生成位置已布置窗台"
                                eCheckRS.ProcessingMode = "生成位置已布置窗台，不再布置新窗台；请核查调整模型后重新布置。"
                                list.Add(eCheckRS)
                                doc.Delete(newID)
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' A sill was handled for this opening, so no later rule is tried.
                Exit For
            Else
                ' Reported only when the last rule also fails to match the opening length.
                If i = rules.Count - 1 Then
                    eCheckRS.FunctionName = "布置窗台"
                    eCheckRS.ElemID = opening.Id.ToString
                    eCheckRS.RoomID = dwall.Id.ToString
                    eCheckRS.FailReason = "洞口宽尺寸不满足条件"
                    eCheckRS.ProcessingMode = "门窗洞口尺寸不满足规则设置条件，请核实规则条件后重新布置。"
                    list.Add(eCheckRS)
                End If

            End If
        Next

    End Sub

    '删除所有的合并构件
    Private Sub DeleteJoinElem_ForCT(doc As Document, elemIds As List(Of ElementId))
        ' Removes listed members that are covered by a joined sill or ring beam; it opens its own
        ' transaction, so it must run while no other transaction is open.
        Dim dTrans As New Transaction(doc, "Delete")
        dTrans.Start()
        For Each elemId As ElementId In elemIds
            Dim elem As Element = Nothing
            elem = doc.GetElement(elemId)
            ' Ids that no longer resolve to an element are skipped.
            If elem Is Nothing Then
                Continue For
            End If
            ' Only members with geometry joins can have a covering partner.
            Dim joins As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(doc, elem)
            If joins.Count = 0 Then
                Continue For
            End If
            Dim dElems As New Collection
            ' Joined elements that are themselves in elemIds are not treated as partners.
            For Each join As ElementId In joins
                If elemIds.Contains(join) Then
                    Continue For
                Else
                    dElems.Add(join)
                End If
            Next
            Dim days As New Collection
            For Each _ElemId As ElementId In dElems
                Dim elem1 As Element = doc.GetElement(_ElemId)
                ' Only partners whose 构件类型 contains 窗台 go on.
                Dim gjname As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem1, doc, "构件类型")
                If gjname Is Nothing OrElse gjname.Contains("窗台") = False Then
                    Continue For
                End If
                Dim eObjectCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(doc.GetElement(elemId))
                Dim oriCurve1 As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem1)
                ' Plan directions without Z; an angle over 0.01 rad drops the pair, so reversed
                ' members, at about π, are dropped too.
                Dim v1 As XYZ = New XYZ(eObjectCurve.GetEndPoint(1).X - eObjectCurve.GetEndPoint(0).X, eObjectCurve.GetEndPoint(1).Y - eObjectCurve.GetEndPoint(0).Y, 0)
                Dim v2 As XYZ = New XYZ(oriCurve1.GetEndPoint(1).X - oriCurve1.GetEndPoint(0).X, oriCurve1.GetEndPoint(1).Y - oriCurve1.GetEndPoint(0).Y, 0)

                If (v1.AngleTo(v2)) > 0.01 Then
                    Continue For
                End If
                days.Add(_ElemId)
            Next
            For Each elemId1 As ElementId In days
                Dim elem2 As Element = doc.GetElement(elemId1)
                Dim gjname As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem2, doc, "构件类型")
                ' A partner named exactly 窗台 makes the listed element be deleted.
                If gjname IsNot Nothing AndAlso gjname = "窗台" Then
                    GeometryClass.DeleteElement(doc, elemId, True)
                ElseIf gjname IsNot Nothing AndAlso gjname = "圈梁" Then
                    '圈梁 判断是否是完全在窗台之上的
                    Dim _w As Parameter
                    Dim _h As Parameter
                    Dim elem3 As Element = doc.GetElement(elemId)
                    Dim fs As FamilySymbol = CType(doc.GetElement(elem3.GetTypeId), FamilySymbol)
                    ' Width and height are read from the type parameters b and h; a member whose
                    ' type lacks either is skipped.
                    _w = RevitLibIxreVik.RevitVersionClass.GetElemParameter(fs, "b")
                    _h = RevitLibIxreVik.RevitVersionClass.GetElemParameter(fs, "h")

                    Dim Width1 As Double
                    Dim height1 As Double
                    If _w IsNot Nothing AndAlso _h IsNot Nothing Then
                        Width1 = _w.AsDouble
                        height1 = _h.AsDouble
                    Else
                        Continue For
                    End If
                    Dim width2 As Double
                    Dim height2 As Double
                    Dim fs1 As FamilySymbol = CType(doc.GetElement(elem2.GetTypeId), FamilySymbol)
                    _w = RevitLibIxreVik.RevitVersionClass.GetElemParameter(fs1, "b")
                    _h = RevitLibIxreVik.RevitVersionClass.GetElemParameter(fs1, "h")
                    If _w IsNot Nothing AndAlso _h IsNot Nothing Then
                        width2 = _w.AsDouble
                        height2 = _h.AsDouble
                    Else
                        Continue For
                    End If

                    ' Each member's height is the Z of its location curve start.
                    Dim dB1 As Double = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem3).GetEndPoint(0).Z
                    Dim dB2 As Double = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem2).GetEndPoint(0).Z
                    ' Delete only when the listed member is no wider than the partner, not higher,
                    ' and its Z minus height is not below the partner's, each within Precision:
                    ' partner Z 10, h 1 and listed Z 9.8, h 0.5 give 9.3 ≥ 9.0, so it is deleted.
                    If Width1 > width2 + GeometryMath.Precision Then
                        Continue For
                    ElseIf dB1 > dB2 + GeometryMath.Precision Then
                        Continue For
                    ElseIf dB1 - height1 < dB2 - height2 - GeometryMath.Precision Then
                        Continue For
                    End If
                    GeometryClass.DeleteElement(doc, elemId, True)
                End If

            Next
        Next
        ' One commit covers all deletions of this call.
        dTrans.Commit()
    End Sub

    ''' <summary>
    ''' Creates one beam on dCurve after ExtendCurve and a trim to the wall by CurveIsOn. Returns
    ''' its id, or Nothing when no type is given, the trim gives no curve, or creation returns Nothing.
    ''' </summary>
    Private Function NewBeamCheckWall(doc As Document, beamType As FamilySymbol, dCurve As Curve, Z As Double, dtl As Double, level As Level, wall As Wall) As ElementId
        If beamType Is Nothing Then
            Return Nothing
        End If
        Dim beam As FamilyInstance = Nothing
        Dim bCurve As Curve = GeometryMath.ExtendCurve(dCurve, dtl, 2, Z)
        bCurve = CurveIsOn(wall, bCurve)
        If bCurve Is Nothing Then
            Return Nothing
        End If
        Dim beamStructType As StructuralType = StructuralType.Beam

        ' A family symbol must be active before NewFamilyInstance may use it.
        If beamType.IsActive = False Then
            beamType.Activate()
        End If

        ' Created as a structural beam on the trimmed curve, with the wall's base level.
        beam = doc.Create.NewFamilyInstance(bCurve, beamType, level, beamStructType)


        If beam IsNot Nothing Then
            '设置梁属性
            Dim p1 As Parameter = beam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
            If p1 IsNot Nothing Then
                ' Reference level is set to the given level only when Revit chose another one.
                If p1.AsElementId <> level.Id Then
                    p1.Set(level.Id)
                End If
            End If
            ' Justification codes and zero offsets are set so the beam lies on the curve as
            ' passed.
            beam.Parameter(BuiltInParameter.YZ_JUSTIFICATION).Set(0) 'yz轴对正
            beam.Parameter(BuiltInParameter.Y_JUSTIFICATION).Set(2) 'y轴对正
            beam.Parameter(BuiltInParameter.Y_OFFSET_VALUE).Set(0) 'y轴偏移值
            beam.Parameter(BuiltInParameter.Z_JUSTIFICATION).Set(0) 'z轴对正
            beam.Parameter(BuiltInParameter.Z_OFFSET_VALUE).Set(0) 'z轴偏移值
            Return beam.Id
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Cuts a sill curve to the part lying on the wall's plan graphic. CadLib works in millimetres,
    ''' so coordinates are multiplied by 304.8 on the way in and divided on the way out. Curves that
    ''' are neither arcs nor lines are returned unchanged.
    ''' </summary>
    Private Function CurveIsOn(ByVal wall As Wall, ByVal c As Curve) As Curve

        ' Wall plan graphic from the doc and m_app fields, so Execute must have set them.
        Dim gball As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, wall)
        Dim p1 As New CadLib.PointDouble
        Dim p2 As New CadLib.PointDouble

        If TypeOf c Is Arc Then
            Dim darc1 As Arc = CType(c, Arc)
            ' Arc centre and radius go to millimetres: radius 10 ft becomes 3048 mm.
            Dim cC As New CadLib.PointDouble(darc1.Center.X * 304.8, darc1.Center.Y * 304.8)
            Dim rr As Double = darc1.Radius * 304.8
            Dim a1 As Double = 0
            Dim a2 As Double = 0
            ' TransAngle fills a1 and a2 by reference with the arc's start and end angles for the
            ' CadLib arc.
            RevitCXConversionLib.TransformGraphy.TransAngle(darc1, a1, a2)
            Dim d1arc As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(cC, rr, a1, a2)
            Dim sobj As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(gball, d1arc)
            ' No common part with the wall: the arc is kept as it was.
            If sobj Is Nothing Then
                Return c
            End If
            ' A shorter common part means the arc sticks out of the wall; it is rebuilt between
            ' the common part's end points at the arc's Z.
            If sobj.CalcLen <> d1arc.CalcLen Then
                sobj.GetBegEndPoint(p1, p2)
                Dim xyz1 As XYZ = New XYZ(p1.X / 304.8, p1.Y / 304.8, darc1.Center.Z)
                Dim xyz2 As XYZ = New XYZ(p2.X / 304.8, p2.Y / 304.8, darc1.Center.Z)
                '获取弧线
                Dim resultArc As Curve = GeometryClass.CreateArc(darc1.Center, darc1.Radius, xyz1, xyz2, 1)
                Return resultArc
            End If
            Return c
        ElseIf TypeOf c Is Line Then
            Dim dline As Line = CType(c, Line)
            Dim Pointst As New CadLib.PointDouble(dline.GetEndPoint(0).X * 304.8, dline.GetEndPoint(0).Y * 304.8)
            Dim Pointed As New CadLib.PointDouble(dline.GetEndPoint(1).X * 304.8, dline.GetEndPoint(1).Y * 304.8)
            Dim bg As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(Pointst, Pointed)
            ' p1 and p2 are the wall graphic's start and end; when both sill ends lie on that
            ' segment the line is used as is.
            gball.GetBegEndPoint(p1, p2)
            If GraphicsMathLib.ComponentMath.IsOnSect(Pointst, p1, p2) AndAlso GraphicsMathLib.ComponentMath.IsOnSect(Pointed, p1, p2) Then
                '都在立面范围内，那么直接放样
                Return c
            End If

            Dim sobj As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(bg, gball)

            ' More than 1 mm lost to the wall: the line is cut to the common part, then each end
            ' that fell outside may be pushed out into a neighbouring wall; 3000 mm cut to 2800
            ' gives a 200 mm search radius, about 0.656 ft.
            If bg.CalcLen - sobj.CalcLen > 1 Then
                Dim sP1 As New CadLib.PointDouble
                Dim sP2 As New CadLib.PointDouble
                Dim beginP As XYZ = New XYZ()
                Dim endP As XYZ = New XYZ()
                sobj.GetBegEndPoint(sP1, sP2)
                ' Orients the common part so beginP is its end nearer the original start.
                If GraphicsMathLib.ComponentMath.CalcDistance(sP1, Pointst) > GraphicsMathLib.ComponentMath.CalcDistance(sP2, Pointst) Then
                    beginP = New XYZ(sP2.X / 304.8, sP2.Y / 304.8, dline.GetEndPoint(0).Z)
                    endP = New XYZ(sP1.X / 304.8, sP1.Y / 304.8, dline.GetEndPoint(0).Z)
                Else
                    endP = New XYZ(sP2.X / 304.8, sP2.Y / 304.8, dline.GetEndPoint(0).Z)
                    beginP = New XYZ(sP1.X / 304.8, sP1.Y / 304.8, dline.GetEndPoint(0).Z)
                End If

                Dim filter1 As BoundingBoxContainsPointFilter = Nothing

                If GraphicsMathLib.ComponentMath.IsOnSect(Pointst, p1, p2) = False Then
                    ' Box filter around an original end that fell outside the wall, with the lost
                    ' length as tolerance, finds walls near that end.
                    filter1 = New BoundingBoxContainsPointFilter(c.GetEndPoint(0), (bg.CalcLen - sobj.CalcLen) / 304.8)
                End If
                Dim filter2 As BoundingBoxContainsPointFilter = Nothing
                If GraphicsMathLib.ComponentMath.IsOnSect(Pointed, p1, p2) = False Then
                    filter2 = New BoundingBoxContainsPointFilter(c.GetEndPoint(1), (bg.CalcLen - sobj.CalcLen) / 304.8)
                End If

                If filter1 IsNot Nothing Then
                    Dim doorslist As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Wall)).WherePasses(filter1).ToElements()

                    For Each door As Element In doorslist
                        ' The host wall itself is not a neighbour.
                        If door.Id.IntegerValue = wall.Id.IntegerValue Then
                            Continue For
                        End If
                        Dim dw As Double = 0
                        If TypeOf door Is Wall Then
                            dw = CType(door, Wall).Width * 304.8
                        End If
                        ' Walls thinner than 50.1 mm, or elements without a width, are skipped.
                        If dw < 50.1 Then
                            Continue For
                        End If
                        Dim gb As CadLib.GraphicsBlock = Nothing
                        Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, door, gb)
                        ' A neighbour without a plan graphic stops the trim and returns Nothing,
                        ' so NewBeamCheckWall creates no beam.
                        If gb Is Nothing Then
                            Return Nothing
                        End If
                        '获取墙面积
                        Dim rgb As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetAreaObj(gb, CInt(dw / 2))
                        If rgb Is Nothing Then
                            Continue For
                        End If
                        Dim elpList As Collection = New Collection
                        Dim iRes As Integer = GraphicsMathLib.ComponentMath.LineArea(bg, rgb, elpList)
                        ' LineArea result 1 restores the original start; result 2 returns two
                        ' crossing points in elpList, 1-based as x1, y1, x2, y2, and beginP moves
                        ' to whichever lies farther from the line's end than the current beginP.
                        If iRes = 1 Then
                            beginP = c.GetEndPoint(0)
                        ElseIf iRes = 2 Then
                            '两个
                            Dim p11 As XYZ = New XYZ(CDbl(elpList(1)) / 304.8, CDbl(elpList(2)) / 304.8, c.GetEndPoint(0).Z)
                            Dim p22 As XYZ = New XYZ(CDbl(elpList(3)) / 304.8, CDbl(elpList(4)) / 304.8, c.GetEndPoint(0).Z)
                            If p11.DistanceTo(c.GetEndPoint(1)) > beginP.DistanceTo(c.GetEndPoint(1)) Then
                                beginP = p11
                            End If
                            If p22.DistanceTo(c.GetEndPoint(1)) > beginP.DistanceTo(c.GetEndPoint(1)) Then
                                beginP = p22

                            End If
                        End If
                    Next
                End If
                If filter2 IsNot Nothing Then
                    Dim doorslist As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Wall)).WherePasses(filter2).ToElements()

                    ' Same search at the line's end, moving endP away from the start.
                    For Each door As Element In doorslist
                        If door.Id.IntegerValue = wall.Id.IntegerValue Then
                            Continue For
                        End If
                        Dim dw As Double = 0
                        If TypeOf door Is Wall Then
                            dw = CType(door, Wall).Width * 304.8
                        End If
                        If dw < 50.1 Then
                            Continue For
                        End If
                        Dim gb As CadLib.GraphicsBlock = Nothing
                        Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, door, gb)
                        If gb Is Nothing Then
                            Return Nothing
                        End If
                        '获取墙面积
                        Dim rgb As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetAreaObj(gb, CInt(dw / 2))
                        If rgb Is Nothing Then
                            Continue For
                        End If
                        Dim elpList As Collection = New Collection
                        Dim iRes As Integer = GraphicsMathLib.ComponentMath.LineArea(bg, rgb, elpList)
                        ' Result 1 restores the original end; result 2 moves endP to the crossing
                        ' point farthest from the line's start.
                        If iRes = 1 Then
                            endP = c.GetEndPoint(1)
                        ElseIf iRes = 2 Then
                            '两个
                            Dim p11 As XYZ = New XYZ(CDbl(elpList(1)) / 304.8, CDbl(elpList(2)) / 304.8, c.GetEndPoint(0).Z)
                            Dim p22 As XYZ = New XYZ(CDbl(elpList(3)) / 304.8, CDbl(elpList(4)) / 304.8, c.GetEndPoint(0).Z)
                            If p11.DistanceTo(c.GetEndPoint(0)) > endP.DistanceTo(c.GetEndPoint(0)) Then
                                endP = p11
                            End If
                            If p22.DistanceTo(c.GetEndPoint(0)) > endP.DistanceTo(c.GetEndPoint(0)) Then
                                endP = p22

                            End If
                        End If
                    Next
                End If

                ' Final sill runs from the adjusted start to the adjusted end.
                Dim dLine1 As Line = GeometryClass.CreateLine(beginP, endP)
                Return dLine1
            Else
                ' Loss of 1 mm or less: the line becomes the common part itself, each end keeping
                ' its original Z.
                sobj.GetBegEndPoint(p1, p2)
                Dim lineP1 As XYZ = New XYZ(p1.X / 304.8, p1.Y / 304.8, dline.GetEndPoint(0).Z)
                Dim lineP2 As XYZ = New XYZ(p2.X / 304.8, p2.Y / 304.8, dline.GetEndPoint(1).Z)
                Dim resultLine As Curve = GeometryClass.CreateLine(lineP1, lineP2)
                Return resultLine
            End If
        Else
            ' Other curve types are passed through unchanged.
            Return c
        End If

    End Function

#Region "返回程序名称"

    ''' <summary>
    ''' Name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "CT"
    End Function

#End Region
End Class
