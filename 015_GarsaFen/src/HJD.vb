' Lets the user draw detail lines in the active plan view and turns each drawn line into cut
' elements on the concrete walls, beams, slabs or foundation members it crosses. Execute sets up
' the shared document fields and opens a modeless HjdDrawForm. NewLines posts Revit's Detail Line
' command, and DrawDetailLine hooks a LineUpdater on m_LineIds just before that command runs.
' NewLinesEnded later unhooks everything and runs NewLBQHJD or NewDBHJD according to m_BZLX. It
' then deletes the drawn lines and lists any CheckResult entries in a MisplacementForm, so
' resultList and the m_TypeId fields must be set before it is called.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryMath
Imports ComponentFunctionLib.GeometryClass
Imports FuncIxreVik
Imports RevitLibIxreVik

''' <summary>
''' Manual transaction mode means the command gets no transaction from Revit, which is why every
''' model change below opens and commits its own Transaction.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class Hjd
    Implements IExternalCommand

    ''' <summary>
    ''' The command data is kept after Execute returns so that NewLinesEnded, which runs later, can
    ''' still reach the active UI document for the result form.
    ''' </summary>
    Private Shared m_revit As ExternalCommandData = Nothing
    Private Shared m_uiapp As UIApplication
    Private Shared m_app As Autodesk.Revit.ApplicationServices.Application
    ''' <summary>
    ''' Captured once in Execute; every later helper, updater and transaction in this class works on
    ''' this document.
    ''' </summary>
    Private Shared m_activeDoc As Document
    Private Shared m_externalEvent As ExternalEvent = Nothing
    ''' <summary>
    ''' A single binding on the Detail Line command is kept across calls; NewLinesEnded removes it
    ''' and sets this back to Nothing so the next NewLines creates a fresh one.
    ''' </summary>
    Private Shared m_commandBinding As AddInCommandBinding = Nothing
    Private Shared m_commandId As RevitCommandId
    ''' <summary>
    ''' Public and handed to the LineUpdater as the same list instance, so ids the updater records
    ''' end up here for NewLinesEnded to read. It is cleared only in NewLines.
    ''' </summary>
    Public Shared m_LineIds As New List(Of ElementId)
    ''' <summary>
    ''' Selects the placement routine in NewLinesEnded: 1 runs NewLBQHJD on walls, beams and slabs;
    ''' any other value runs NewDBHJD on rafts and foundation beams.
    ''' </summary>
    Private Shared m_BZLX As Integer = 1
    ''' <summary>
    ''' Receives one CheckResult for each drawn line that found no host of a required kind. It must
    ''' already hold a list, because the placement routines call Add and NewLinesEnded reads Count.
    ''' </summary>
    Private Shared resultList As List(Of CheckResult)
    ''' <summary>
    ''' By their use below, m_TypeId1 is the type placed on beams, m_TypeId2 on slabs and m_TypeId3
    ''' on walls. A value of Nothing or an id whose IntegerValue is -1 (the invalid id) switches
    ''' that host kind off.
    ''' </summary>
    Private Shared m_TypeId1 As ElementId = Nothing
    Private Shared m_TypeId2 As ElementId = Nothing
    Private Shared m_TypeId3 As ElementId = Nothing
    ''' <summary>
    ''' m_TypeId4 is placed on rafts and m_TypeId5 on foundation beams, and only NewDBHJD uses them;
    ''' the same Nothing or -1 rule turns either one off.
    ''' </summary>
    Private Shared m_TypeId4 As ElementId = Nothing
    Private Shared m_TypeId5 As ElementId = Nothing

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String,
      elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The first item of the returned tuple decides whether the command may run; when it is
        ' false the user gets a dialog and the command fails before touching the document.
        Dim t = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.建筑)
        If Not t.Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        ' Only one drawing form may be open at once; while m_Handler.m_Form is set, a second run
        ' of the command fails immediately.
        If m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If

        m_revit = commandData
        m_uiapp = commandData.Application
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' The storage helper is built inside its own committed transaction, so any document change
        ' its constructor makes is saved before the form uses it.
        Dim tr As New Transaction(m_activeDoc, "数据")
        tr.Start()
        Dim dataSaveStorage As New DataSaveInDataStorage(m_activeDoc)
        tr.Commit()

        Dim form = New HjdDrawForm
        form.dataSaveStorage = dataSaveStorage
        ' When GeometryClass.IsFromOpen reports true for the new form, the command ends
        ' successfully without initialising or registering it.
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        form.Init(m_activeDoc)
        ' Registering the form here is what makes the guard above reject later runs of the
        ' command.
        m_Handler.m_Form = form

        ' The form is shown modeless and owned by Revit's main window, so Execute returns at once
        ' while the form stays open over Revit.
        Dim iMainWindowHwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        form.Show(System.Windows.Forms.Control.FromHandle(iMainWindowHwnd))

        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Starts a drawing session. It clears the line list, prepares the external event and the
    ''' Detail Line command binding, then posts the command. It returns False without posting when
    ''' Revit refuses the command, and True otherwise.
    ''' </summary>
    Private Function NewLines() As Boolean
        m_LineIds.Clear()
        ' A new external event is created on every call, replacing whatever the previous session
        ' left; DrawDetailLine raises it and NewLinesEnded drops it.
        m_externalEvent = ExternalEvent.Create(New CommandEventHJD())
        m_commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.DetailLine)

        If Not m_uiapp.CanPostCommand(m_commandId) Then
            Return False
        End If

        ' The binding is created only when none exists, so a second NewLines before NewLinesEnded
        ' reuses the binding but attaches the handler again.
        If m_commandBinding Is Nothing Then
            m_commandBinding = m_uiapp.CreateAddInCommandBinding(m_commandId)
        End If
        ' The handler is attached before posting, so it is in place when Revit starts the posted
        ' command.
        AddHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
        m_uiapp.PostCommand(m_commandId)
        Return True
    End Function
    ''' <summary>
    ''' Runs just before Revit executes the Detail Line command. It raises the external event and
    ''' registers a LineUpdater triggered by every newly added element in the Lines category.
    ''' </summary>
    Private Shared Sub DrawDetailLine(ByVal sender As Object, ByVal args As Autodesk.Revit.UI.Events.BeforeExecutedEventArgs)
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Raise()
        End If

        ' The updater receives m_LineIds itself, not a copy made here, which is how lines drawn
        ' during the session become visible to NewLinesEnded.
        Dim DetailLineUpdater = New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RegisterUpdater(DetailLineUpdater)
        Dim Filter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Lines)
        UpdaterRegistry.AddTrigger(DetailLineUpdater.GetUpdaterId(), Filter, Element.GetChangeTypeElementAddition())
        DetailLineUpdater.m_bCloseLines = 0
    End Sub
    ''' <summary>
    ''' Ends a drawing session and builds the results. The steps run in this order: detach the
    ''' handler, remove the binding, unregister the updater, place the cut elements, delete the
    ''' drawn lines, and show failures. The updater is removed before any placement transaction
    ''' runs.
    ''' </summary>
    Public Shared Sub NewLinesEnded()
        If m_commandBinding IsNot Nothing Then
            RemoveHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
        End If
        ' The command binding is removed from the application only when the command id still
        ' reports one.
        If m_commandId.HasBinding Then
            m_uiapp.RemoveAddInCommandBinding(m_commandId)
        End If

        ' A new LineUpdater is built here only to obtain its updater id, which removal of the
        ' triggers and of the registration needs.
        Dim DetailLineUpdater = New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RemoveAllTriggers(DetailLineUpdater.GetUpdaterId())
        UpdaterRegistry.UnregisterUpdater(DetailLineUpdater.GetUpdaterId())

        m_commandBinding = Nothing
        m_externalEvent = Nothing

        Dim NewIds As List(Of ElementId) = Nothing
        ' With the default of 1, slab, wall and beam cuts are placed; any other value places
        ' foundation cuts instead.
        If m_BZLX = 1 Then
            NewIds = NewLBQHJD()
        Else
            NewIds = NewDBHJD()
        End If

        ' All drawn detail lines are deleted in one transaction once placement is done; ids whose
        ' element no longer exists are skipped, so deleted or duplicate ids do not fail the
        ' delete.
        Dim tr As New Transaction(m_activeDoc, "Delete")
        tr.Start()
        For Each elemid In m_LineIds
            Dim lineElem = m_activeDoc.GetElement(elemid)
            If lineElem IsNot Nothing Then
                m_activeDoc.Delete(elemid)
            End If
        Next
        tr.Commit()

        ' A result window opens only when at least one line missed a host; it is modeless and
        ' owned by Revit's main window like the drawing form.
        If resultList.Count <> 0 Then
            Dim form As New MisplacementForm
            form.InitTreeView(m_revit.Application.ActiveUIDocument, resultList)
            Dim iMainWindowHwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            form.Show(System.Windows.Forms.Control.FromHandle(iMainWindowHwnd))
        End If
    End Sub

    ''' <summary>
    ''' Places cuts for each drawn straight line on the walls, beams and slabs of the active view's
    ''' floor. Hosts of a "矩形" type family are cut at once by solid subtraction. All other hosts are
    ''' collected as HjdCurveData and then placed as face-hosted family instances in a second pass.
    ''' Returns Nothing when there are no lines, no floor level, no level above, or the search solid
    ''' fails.
    ''' </summary>
    Private Shared Function NewLBQHJD() As List(Of ElementId)
        If m_LineIds.Count = 0 Then
            Return Nothing
        End If

        Dim baseLevel As Level = Nothing
        Dim nextLevel As Level = Nothing
        ' The floor level is resolved from the active view's GenLevel. The next level up is needed
        ' because wall, slab and beam elevations are measured relative to it below.
        baseLevel = RevitFloorClass.GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        nextLevel = RevitFloorClass.GetNextFloorLevel(m_activeDoc, baseLevel)
        If baseLevel Is Nothing Then
            MsgBox("未设置楼层标高", , "提示：")
            Return Nothing
        End If
        ' A view on the top floor has no level above it, so placement stops here with a message.
        If nextLevel Is Nothing Then
            MsgBox("绘制后浇带出现异常， 所选平面属于最顶层。", , "提示：")
            Return Nothing
        End If

        ' Only drawn elements that are CurveElements contribute geometry; other ids in m_LineIds
        ' are ignored.
        Dim lineArray As New CurveArray
        For index As Integer = 0 To m_LineIds.Count - 1
            Dim tagElem As Element = m_activeDoc.GetElement(m_LineIds(index))
            Dim tag As CurveElement = TryCast(tagElem, CurveElement)
            If tag Is Nothing Then
                Continue For
            End If
            lineArray.Append(tag.GeometryCurve)
        Next

        ' Candidate hosts are limited to elements of these class names on the base level. Walls
        ' use two names, beams four and slabs one, and the intersection tests below only look
        ' inside these lists.
        Dim wallIds As New List(Of ElementId)
        Dim beamIds As New List(Of ElementId)
        Dim floorIds As New List(Of ElementId)
        wallIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, "砼内墙", baseLevel))
        wallIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, "砼外墙", baseLevel))
        beamIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, "框架梁", baseLevel))
        beamIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, "独立梁", baseLevel))
        beamIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, "次梁", baseLevel))
        beamIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, "连梁", baseLevel))
        floorIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, "现浇板", baseLevel))

        Dim DataList As New List(Of HjdCurveData)
        Dim D1 As Curve = Nothing
        ' The widest "总截宽" among the chosen types, in internal feet, sets the width of the search
        ' solid for every line.
        Dim MaxWidth As Double = getMaxWidth()
        Dim index12 As Integer = 0
        ' Arcs and other non-line curves are skipped before index12 is increased, so index12
        ' counts only the straight lines processed.
        For Each curve As Curve In lineArray
            Dim line As Line = TryCast(curve, Line)
            If line Is Nothing Then
                Continue For
            End If
            Dim baseLine As Line = line
            ' The line is moved 16.4 feet down and extruded 50 feet upward, so the search solid
            ' spans from 16.4 feet below to 33.6 feet above the drawn line's elevation and catches
            ' hosts across the storey.
            Dim movePoint = New XYZ(0, 0, -16.4)
            Dim curveMove As Transform = Transform.CreateTranslation(movePoint)
            Dim baseCurve As Curve = baseLine.CreateTransformed(curveMove)
            Dim cutSolid1 As Solid = CreateSolidFormCurve(m_activeDoc, baseCurve, MaxWidth, 50, New XYZ(0, 0, 1))
            If cutSolid1 Is Nothing Then
                MsgBox("绘制后浇带异常", , "提示：")
                Return Nothing
            End If
            Dim ElemList_Type1 As IList(Of Element) = Nothing
            Dim ElemList_Type2 As IList(Of Element) = Nothing
            Dim ElemList_Type3 As IList(Of Element) = Nothing
            ' The same solid is tested against each candidate list separately, giving walls, beams
            ' and slabs hit by this line.
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, cutSolid1, ElemList_Type1, wallIds)
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, cutSolid1, ElemList_Type2, beamIds)
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, cutSolid1, ElemList_Type3, floorIds)

            ' Each host kind that finds nothing adds its own CheckResult, so one line can add up
            ' to three entries, even for a kind whose type is not selected.
            If ElemList_Type1 Is Nothing OrElse ElemList_Type1.Count = 0 Then
                Dim ResultInfo As New CheckResult
                ResultInfo.FunctionName = "布置后浇带"
                ResultInfo.FailReason = "线未找到墙"
                ResultInfo.ProcessingMode = "在绘制线位置上未找到砼墙，请核查梁板墙楼层归属后重新布置。"
                resultList.Add(ResultInfo)
            End If
            If ElemList_Type2 Is Nothing OrElse ElemList_Type2.Count = 0 Then
                Dim ResultInfo As New CheckResult
                ResultInfo.FunctionName = "布置后浇带"
                ResultInfo.FailReason = "线未找到梁"
                ResultInfo.ProcessingMode = "在绘制线位置上未找到框架结构，请核查梁板墙楼层归属后重新布置。"
                resultList.Add(ResultInfo)
            End If
            If ElemList_Type3 Is Nothing OrElse ElemList_Type3.Count = 0 Then
                Dim ResultInfo As New CheckResult
                ResultInfo.FunctionName = "布置后浇带"
                ResultInfo.FailReason = "线未找到板"
                ResultInfo.ProcessingMode = "在绘制线位置上未找到板，请核查梁板墙楼层归属后重新布置。"
                resultList.Add(ResultInfo)
            End If

            ' Walls are processed first, then slabs and then beams, and only for kinds whose type
            ' id is set and valid.
            If m_TypeId3 IsNot Nothing AndAlso m_TypeId3.IntegerValue <> -1 Then
                Dim ElemType As ElementType = m_activeDoc.GetElement(m_TypeId3)
                ' A chosen type whose family name contains "矩形" is cut directly from the wall
                ' solids at the shifted line. Any other type is placed per wall face in the second
                ' pass.
                If Not ElemType.FamilyName.Contains("矩形") Then
                    For Each elem As Element In ElemList_Type1
                        Dim wall As Wall = TryCast(elem, Wall)
                        If wall Is Nothing Then
                            Continue For
                        End If

                        Dim baseConstraintOffsetParam As Parameter = Nothing
                        Dim walltopoffset As Parameter = Nothing
                        Dim baseLevelParam As Parameter = Nothing
                        baseConstraintOffsetParam = wall.Parameter(BuiltInParameter.WALL_BASE_OFFSET)
                        walltopoffset = wall.Parameter(BuiltInParameter.WALL_TOP_OFFSET)
                        baseLevelParam = wall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                        If baseConstraintOffsetParam Is Nothing OrElse walltopoffset Is Nothing OrElse baseLevelParam Is Nothing Then
                            Continue For
                        End If
                        Dim offsetBase As Double = baseConstraintOffsetParam.AsDouble
                        Dim levelbase As Level = TryCast(m_activeDoc.GetElement(baseLevelParam.AsElementId), Level)
                        ' Example: base level elevation 10, top offset -0.5 and base offset 0,
                        ' with the next level at 13, give DHBase = 10 - 0.5 + 0 - 13 = -3.5 feet.
                        Dim DHBase As Double = levelbase.Elevation + walltopoffset.AsDouble + offsetBase
                        DHBase = DHBase - nextLevel.Elevation
                        ' The drawn line is projected onto the wall's face plane and clipped to
                        ' the wall; a wall with no clipped segment gets no cut. Only the first
                        ' segment is used.
                        Dim elemcurveArray As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curve, elem)
                        If elemcurveArray.Size = 0 Then
                            Continue For
                        End If
                        D1 = elemcurveArray(0)
                        ' The wall type's function parameter picks how the cut is oriented; 0 is
                        ' WallFunction.Interior in the Revit API.
                        Dim wallFace As Integer = wall.WallType.Parameter(BuiltInParameter.FUNCTION_PARAM).AsInteger
                        Dim index1 As Integer = 0
                        Dim wallTypeId As ElementId = m_TypeId3

                        ' Interior walls get a new section type derived from the chosen one and
                        ' always use the start end of D1. Other walls keep the chosen type and use
                        ' the end of D1 nearer the drawn line's midpoint.
                        If wallFace = 0 Then
                            Dim hjbType = TryCast(m_activeDoc.GetElement(m_TypeId3), FamilySymbol)
                            Dim tstring As String = ""
                            tstring = RevitDBOClass.GetProperValue(hjbType, m_activeDoc, "截面类型")

                            Dim trans As New Transaction(m_activeDoc, "New HJD Type")
                            trans.Start()
                            Try
                                ' The chosen type's "截面类型" picks which NewHjdType helper builds
                                ' the replacement. Widths are converted from feet to millimetres
                                ' by multiplying by 304.8 and then rounded by CInt. When the text
                                ' matches no case, hjbType stays the chosen type and wallTypeId
                                ' keeps m_TypeId3.
                                Select Case tstring
                                    Case "矩形下沉"
                                        Dim wid As Integer = CInt(RevitVersionClass.GetElemParameter(hjbType, "总截宽").AsDouble * 304.8)
                                        hjbType = NewHjdType1(m_activeDoc, wid, True, 2)
                                    Case "阶梯下沉"
                                        Dim wid As Integer = CInt(RevitVersionClass.GetElemParameter(hjbType, "总截宽").AsDouble * 304.8)
                                        Dim h1 As String = RevitVersionClass.GetElemParameter(hjbType, "截高1_描述").AsString
                                        Dim w1 As Integer = CInt(RevitVersionClass.GetElemParameter(hjbType, "截宽1").AsDouble * 304.8)
                                        ConvertValue(h1)
                                        hjbType = NewHjdType3(m_activeDoc, wid, CInt(h1), w1, True, 2)
                                    Case "十字形下沉"
                                        Dim wid As Integer = CInt(RevitVersionClass.GetElemParameter(hjbType, "总截宽").AsDouble * 304.8)
                                        Dim h1 As String = RevitVersionClass.GetElemParameter(hjbType, "截高1_描述").AsString
                                        Dim h2 As String = RevitVersionClass.GetElemParameter(hjbType, "截高2_描述").AsString
                                        Dim w1 As Integer = CInt(RevitVersionClass.GetElemParameter(hjbType, "截宽1").AsDouble * 304.8)
                                        ConvertValue(h1)
                                        ConvertValue(h2)
                                        hjbType = NewHjdType5(m_activeDoc, wid, CInt(h1), CInt(h2), w1, True, 2)
                                End Select
                            Finally
                                ' The commit sits in Finally, so the type-creation transaction is
                                ' always closed even when building the type throws.
                                trans.Commit()
                            End Try
                            ' The new type is used for this wall only. m_TypeId3 keeps the chosen
                            ' wall type for every later wall and line in this run and for later
                            ' runs. getMaxWidth for this run has already been taken from it.
                            wallTypeId = hjbType.Id
                        Else
                            ' Example: with D1 from (0,0) to (10,0) and a drawn midpoint at (8,1),
                            ' end 1 is nearer, so index1 becomes 1 and the cut is placed at D1's
                            ' end point.
                            Dim midpt As XYZ = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(curve)
                            If midpt.DistanceTo(D1.GetEndPoint(1)) < midpt.DistanceTo(D1.GetEndPoint(0)) Then
                                index1 = 1
                            End If
                        End If
                        ' The placement line is a vertical segment through the wall solid at the
                        ' chosen end of D1; a wall that yields no segment gets no data entry.
                        Dim baseCurve1 As Curve = GetCurveOnWallSideFace(m_activeDoc, wall, D1, index1)
                        If baseCurve1 IsNot Nothing Then
                            Dim hData = New HjdCurveData()
                            hData.index = index12
                            hData.elemId = elem.Id
                            hData.elemClassName = "墙"
                            hData.curve = baseCurve1
                            ' The wall thickness becomes the cut's section depth through AutoWidth
                            ' in the placement pass.
                            hData.AutoH = wall.Width
                            hData.Zoffset = DHBase
                            hData.HJDTypeId = wallTypeId
                            DataList.Add(hData)
                        End If
                    Next
                Else
                    ' The immediate cut path passes the type's "总截宽" in millimetres, which
                    ' CreateHjdByInsertSolid divides back by 304.8, and 1 as the wall kind.
                    Dim tr As New Transaction(m_activeDoc, "New HJD")
                    tr.Start()
                    Dim hjdWidth As Double = RevitVersionClass.GetElemParameter(ElemType, "总截宽").AsDouble * 304.8
                    CreateHjdByInsertSolid(m_activeDoc, ElemType, baseCurve, hjdWidth, ElemList_Type1, 1)
                    tr.Commit()
                End If
            End If

            If m_TypeId2 IsNot Nothing AndAlso m_TypeId2.IntegerValue <> -1 Then
                Dim ElemType2 As ElementType = m_activeDoc.GetElement(m_TypeId2)
                ' Slabs use the same "矩形" split: other family types are placed on each slab face
                ' in the second pass, and rectangular ones are cut immediately with kind 3.
                If Not ElemType2.FamilyName.Contains("矩形") Then
                    For Each elem As Element In ElemList_Type3
                        ' Besides having been found by the line, a slab must carry "现浇板" in its
                        ' "构件类型" property and be a Floor to receive a cut.
                        Dim familyType As String() = {"现浇板"} '定义需要布置的构件类型集合
                        Dim propertyValue As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型") '用户自定义属性"构件类型"
                        If Not familyType.Contains(propertyValue) Then
                            Continue For
                        End If
                        Dim floor1 As Floor = TryCast(elem, Floor)
                        If floor1 Is Nothing Then
                            Continue For
                        End If
                        Dim baseConstraintParam As Parameter = Nothing
                        Dim baseConstraintOffsetParam As Parameter = Nothing
                        Dim thickness As Parameter = Nothing
                        baseConstraintParam = RevitVersionClass.GetElemParameter(floor1, "标高")
                        baseConstraintOffsetParam = RevitVersionClass.GetElemParameter(floor1, "自标高的高度偏移")
                        thickness = RevitVersionClass.GetElemParameter(floor1, "厚度")
                        If baseConstraintParam Is Nothing OrElse baseConstraintOffsetParam Is Nothing OrElse thickness Is Nothing Then
                            Continue For
                        End If
                        Dim levelbase As Level = TryCast(m_activeDoc.GetElement(baseConstraintParam.AsElementId), Level)
                        Dim height1 As Double = thickness.AsDouble
                        ' DHBase is computed for slabs but not stored; slab entries always carry a
                        ' Zoffset of 0.
                        Dim DHBase As Double = levelbase.Elevation + baseConstraintOffsetParam.AsDouble
                        DHBase = DHBase - nextLevel.Elevation
                        Dim elemcurveArray As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curve, floor1)
                        For Each elemcurve As Curve In elemcurveArray
                            Dim hData = New HjdCurveData()
                            hData.index = index12
                            hData.elemId = elem.Id
                            hData.elemClassName = "现浇板"
                            hData.curve = elemcurve
                            hData.AutoH = height1
                            ' Every clipped segment of the line inside the slab becomes its own
                            ' entry, so a line crossing a slab opening gives one cut per piece.
                            hData.Zoffset = 0
                            hData.HJDTypeId = m_TypeId2
                            DataList.Add(hData)
                        Next
                    Next
                Else
                    Dim tr As New Transaction(m_activeDoc, "New HJD")
                    tr.Start()
                    Dim hjdWidth As Double = RevitVersionClass.GetElemParameter(ElemType2, "总截宽").AsDouble * 304.8
                    CreateHjdByInsertSolid(m_activeDoc, ElemType2, baseCurve, hjdWidth, ElemList_Type3, 3)
                    tr.Commit()
                End If
            End If

            If m_TypeId1 IsNot Nothing AndAlso m_TypeId1.IntegerValue <> -1 Then
                Dim ElemType1 As ElementType = m_activeDoc.GetElement(m_TypeId1)
                ' Beams go through the same "矩形" split; the rectangular path cuts the beams the
                ' line found, with kind 2.
                If Not ElemType1.FamilyName.Contains("矩形") Then
                    ' A beam found by the line is kept only if it also intersects, or is
                    ' geometry-joined to, one of the slabs found by the line. Contains keeps each
                    ' beam once, and with no slabs found no beam gets a face cut.
                    Dim beamList As New List(Of Element)
                    For Each floorElem As Element In ElemList_Type3
                        Dim interElems As IList(Of Element) = Nothing
                        RevitClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFraming, floorElem, interElems)
                        For Each beamElem As Element In ElemList_Type2
                            For Each interElem As Element In interElems
                                If beamElem.Id = interElem.Id AndAlso Not beamList.Contains(beamElem) Then
                                    beamList.Add(beamElem)
                                End If
                            Next
                        Next
                        ' The joined-element check catches beams that touch a slab through a join
                        ' even when the intersection search does not return them.
                        Dim joinedIds As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(m_activeDoc, floorElem)
                        For Each beamElem As Element In ElemList_Type2
                            For Each joinedId As ElementId In joinedIds
                                If beamElem.Id = joinedId AndAlso Not beamList.Contains(beamElem) Then
                                    beamList.Add(beamElem)
                                End If
                            Next
                        Next
                    Next
                    ' Beams must carry one of the five listed "构件类型" values to receive a cut.
                    For Each elem As Element In beamList
                        Dim familyType As String() = {"框架梁", "圈梁", "次梁", "独立梁", "连梁"} '定义需要布置的构件类型集合
                        Dim propertyValue As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型") '用户自定义属性"构件类型"
                        If Not familyType.Contains(propertyValue) Then
                            Continue For
                        End If
                        Dim instance1 As FamilyInstance = TryCast(elem, FamilyInstance)
                        Dim tType As FamilySymbol = instance1.Symbol
                        Dim baseConstraintParam As Parameter = Nothing
                        Dim baseConstraintOffsetParam As Parameter = Nothing
                        Dim topConstraintOffsetParam As Parameter = Nothing
                        baseConstraintParam = RevitVersionClass.GetElemParameter(instance1, "参照标高")
                        baseConstraintOffsetParam = RevitVersionClass.GetElemParameter(instance1, "起点标高偏移")
                        topConstraintOffsetParam = RevitVersionClass.GetElemParameter(instance1, "终点标高偏移")
                        If baseConstraintParam Is Nothing OrElse baseConstraintOffsetParam Is Nothing OrElse topConstraintOffsetParam Is Nothing Then
                            Continue For
                        End If
                        Dim levelbase As Level = TryCast(m_activeDoc.GetElement(baseConstraintParam.AsElementId), Level)
                        Dim offsetbase As Double = baseConstraintOffsetParam.AsDouble
                        Dim offsetTop As Double = topConstraintOffsetParam.AsDouble
                        ' Sloped beams, whose start and end level offsets differ, are skipped,
                        ' since a single elevation is taken from the start offset.
                        If Not double_equals(offsetbase, offsetTop) Then
                            Continue For
                        End If
                        ' Example: reference level at 10 with a start and end offset of -0.2 and
                        ' the next level at 13 give DHBase = -3.2 feet.
                        Dim DHBase As Double = levelbase.Elevation + offsetbase
                        DHBase = DHBase - nextLevel.Elevation
                        ' Width and height start at 300 and are passed to GetBeamDimensionSize;
                        ' the resulting height is the depth AutoWidth will apply to the cut.
                        Dim beamWidth As Double = 300
                        Dim beamHeight As Double = 300
                        RevitGeometryLib.GeometryGraphy.GetBeamDimensionSize(m_activeDoc, instance1, beamWidth, beamHeight)

                        ' Only the first clipped segment of the line inside the beam is used.
                        Dim elemcurveArray As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curve, elem)
                        If elemcurveArray.Size = 0 Then
                            Continue For
                        End If
                        D1 = elemcurveArray(0)
                        If D1 IsNot Nothing Then
                            Dim hData = New HjdCurveData()
                            hData.index = index12
                            hData.elemId = elem.Id
                            hData.elemClassName = "梁"
                            hData.curve = D1
                            hData.AutoH = beamHeight
                            hData.Zoffset = DHBase
                            hData.HJDTypeId = m_TypeId1
                            DataList.Add(hData)
                        End If
                    Next
                Else
                    Dim tr As New Transaction(m_activeDoc, "New HJD")
                    tr.Start()
                    Dim hjdWidth As Double = RevitVersionClass.GetElemParameter(ElemType1, "总截宽").AsDouble * 304.8
                    CreateHjdByInsertSolid(m_activeDoc, ElemType1, baseCurve, hjdWidth, ElemList_Type2, 2)
                    tr.Commit()
                End If
            End If
            ' index12 goes up once per straight line, so every data entry records which drawn line
            ' produced it.
            index12 += 1
        Next

        ' newIds is not filled in this routine, so NewLinesEnded receives either an empty list or
        ' Nothing.
        Dim newIds As New List(Of ElementId)
        If DataList.Count = 0 Then
            newIds = Nothing
        End If
        ' Second pass: each collected entry gets its own transaction, so a failure on one host
        ' does not roll back cuts already placed on others.
        For Each hdata As HjdCurveData In DataList
            Dim tr As New Transaction(m_activeDoc, "New HJD")
            tr.Start()
            Dim line1 As Line = TryCast(hdata.curve, Line)
            If line1 Is Nothing Then
                Continue For
            End If
            Dim HJDType As FamilySymbol = TryCast(m_activeDoc.GetElement(hdata.HJDTypeId), FamilySymbol)
            ' A family symbol must be active before instances of it can be created, so it is
            ' activated inside the open transaction.
            If Not HJDType.IsActive Then
                HJDType.Activate()
            End If
            Dim newCutInstance As FamilyInstance = Nothing
            ' Slabs and beams host the cut on the first planar face GetUFaceFromInstance returns;
            ' with no such face, no instance is made.
            If hdata.elemClassName = "现浇板" Then
                Dim floor1 As Floor = m_activeDoc.GetElement(hdata.elemId)
                Dim flist As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, floor1)
                If flist.Count > 0 Then
                    newCutInstance = m_activeDoc.Create.NewFamilyInstance(flist(0), line1, HJDType)
                End If
            ElseIf hdata.elemClassName = "墙" Then
                Dim wall As Wall = m_activeDoc.GetElement(hdata.elemId)
                Dim face0 As Face = GeometryClass.GetWallSideFace(m_activeDoc, wall, 0)
                Dim face1 As Face = GeometryClass.GetWallSideFace(m_activeDoc, wall, 1)
                ' For walls, whichever side face the vertical placement segment overlaps hosts the
                ' cut, face 0 being tried first; with neither, no instance is created.
                If face0.Intersect(line1) = SetComparisonResult.Overlap Then
                    newCutInstance = m_activeDoc.Create.NewFamilyInstance(face0, line1, HJDType)
                ElseIf face1.Intersect(line1) = SetComparisonResult.Overlap Then
                    newCutInstance = m_activeDoc.Create.NewFamilyInstance(face1, line1, HJDType)
                End If
            ElseIf hdata.elemClassName = "梁" Then
                Dim instance As FamilyInstance = m_activeDoc.GetElement(hdata.elemId)
                Dim flist As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, instance)
                If flist.Count > 0 Then
                    newCutInstance = m_activeDoc.Create.NewFamilyInstance(flist(0), line1, HJDType)
                End If
            End If
            If newCutInstance IsNot Nothing Then
                ' The cut's section is sized from the host dimension stored earlier: wall
                ' thickness, slab thickness or beam height.
                AutoWidth(newCutInstance, HJDType, hdata.AutoH)

                ' The type's property entity is copied onto the new instance, and its "所属构件"
                ' property records the host element's integer id as text.
                Dim newentity As Entity = RevitDBOClass.GetPropertyEntity(HJDType)
                RevitDBOClass.AddProperty(newCutInstance, newentity)
                RevitDBOClass.SetPropertyValue(newCutInstance, "所属构件", hdata.elemId.IntegerValue.ToString, m_activeDoc)
            Else
                ' When no host face fits, the transaction is committed with no change and the loop
                ' moves to the next entry.
                tr.Commit()
                Continue For
            End If
            tr.Commit()
        Next
        Return newIds
    End Function
    ''' <summary>
    ''' Places cuts on foundation rafts and foundation beams for each drawn straight line, with
    ''' elevations measured from the first level GetFloorLevels returns. Unlike NewLBQHJD it returns
    ''' the ids of every instance it creates, or Nothing when there are no lines or the search solid
    ''' fails.
    ''' </summary>
    Private Shared Function NewDBHJD() As List(Of ElementId)
        If m_LineIds.Count = 0 Then
            Return Nothing
        End If
        Dim baseLevel As Level = Nothing
        Dim lineArray As New CurveArray
        For index As Integer = 0 To m_LineIds.Count - 1
            Dim tagElem As Element = m_activeDoc.GetElement(m_LineIds(index))
            Dim tag As CurveElement = TryCast(tagElem, CurveElement)
            If tag Is Nothing Then
                Continue For
            End If
            lineArray.Append(tag.GeometryCurve)
        Next

        Dim listLevels As IList(Of Level) = Nothing
        ' The first level in the list is taken as the reference level; a document where this list
        ' is empty fails on this line.
        listLevels = RevitFloorClass.GetFloorLevels(m_activeDoc)
        baseLevel = listLevels.Item(0)
        Dim DataList As New List(Of HjdCurveData)
        Dim index12 As Integer = 0
        For Each curve As Curve In lineArray
            Dim line As Line = TryCast(curve, Line)
            If line Is Nothing Then
                Continue For
            End If
            Dim baseLine As Line = line
            ' In a plan view whose top clip plane has a positive offset, the line is raised by
            ' that offset before the solid is built, so the downward search starts from the top of
            ' the view range.
            Dim viewPlan As ViewPlan = TryCast(m_activeDoc.ActiveView, ViewPlan)
            If viewPlan IsNot Nothing Then
                Dim viewRange As PlanViewRange = viewPlan.GetViewRange()
                Dim offset1 As Double = viewRange.GetOffset(PlanViewPlane.TopClipPlane)
                If offset1 > 0 Then
                    baseLine = TryCast(curve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, offset1))), Line)
                End If
            End If

            ' The search solid is a thin band, 0.08 feet wide, extruded 60 feet downward from the
            ' line.
            Dim cutSolid1 As Solid = CreateSolidFormCurve(m_activeDoc, baseLine, 0.08, 60, New XYZ(0, 0, -1))
            If cutSolid1 Is Nothing Then
                MsgBox("绘制后浇带异常", , "提示：")
                Return Nothing
            End If
            Dim ElemList_Type1 As IList(Of Element) = Nothing
            Dim ElemList_Type3 As IList(Of Element) = Nothing
            ' Structural framing family instances and floors are searched here from the whole
            ' document, not from level-limited lists as in NewLBQHJD.
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFraming, cutSolid1, ElemList_Type1, Nothing)
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(Floor), cutSolid1, ElemList_Type3)
            ' The count before this line's processing lets the check below tell whether this line
            ' added any entry at all.
            Dim indexX As Integer = DataList.Count
            ' Rafts come first: floors whose "构件类型" is "筏板基础" and have the three level and
            ' thickness parameters get one entry per clipped segment.
            If m_TypeId4 IsNot Nothing AndAlso m_TypeId4.IntegerValue <> -1 Then
                '筏板基础
                For Each elem As Element In ElemList_Type3
                    Dim familyType As String() = {"筏板基础"}
                    Dim propertyValue As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型")
                    If Not familyType.Contains(propertyValue) Then
                        Continue For
                    End If
                    Dim floor1 As Floor = TryCast(elem, Floor)
                    Dim baseConstraintParam As Parameter = Nothing
                    Dim baseConstraintOffsetParam As Parameter = Nothing
                    Dim thickness As Parameter = Nothing
                    baseConstraintParam = RevitVersionClass.GetElemParameter(floor1, "标高")
                    baseConstraintOffsetParam = RevitVersionClass.GetElemParameter(floor1, "自标高的高度偏移")
                    thickness = RevitVersionClass.GetElemParameter(floor1, "厚度")
                    If baseConstraintParam Is Nothing OrElse baseConstraintOffsetParam Is Nothing OrElse thickness Is Nothing Then
                        Continue For
                    End If
                    ' Example: raft thickness 2 with level elevation 0, offset -1 and reference
                    ' level 0 give AutoH = 2 and Zoffset = -1.
                    Dim height1 As Double = thickness.AsDouble
                    Dim levelbase As Level = TryCast(m_activeDoc.GetElement(baseConstraintParam.AsElementId), Level)
                    Dim DHBase As Double = levelbase.Elevation + baseConstraintOffsetParam.AsDouble
                    DHBase = DHBase - baseLevel.Elevation
                    Dim elemcurveArray As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curve, elem)
                    If elemcurveArray.Size = 0 Then
                        Continue For
                    End If
                    For Each elemcurve As Curve In elemcurveArray
                        Dim hData = New HjdCurveData()
                        hData.index = index12
                        hData.elemId = elem.Id
                        hData.elemClassName = "筏板基础"
                        hData.curve = elemcurve
                        hData.AutoH = height1
                        hData.Zoffset = DHBase
                        hData.HJDTypeId = m_TypeId4
                        DataList.Add(hData)
                    Next
                Next
            End If

            ' Foundation beams come next: framing instances whose "构件类型" is "基础梁" get one entry,
            ' from the first clipped segment only.
            If m_TypeId5 IsNot Nothing AndAlso m_TypeId5.IntegerValue <> -1 Then
                '基础梁
                For Each elem As Element In ElemList_Type1
                    Dim familyType As String() = {"基础梁"}
                    Dim propertyValue As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型")
                    If Not familyType.Contains(propertyValue) Then
                        Continue For
                    End If
                    Dim instance1 As FamilyInstance = TryCast(elem, FamilyInstance)
                    Dim tType As FamilySymbol = instance1.Symbol
                    Dim baseConstraintParam As Parameter = Nothing
                    Dim baseConstraintOffsetParam As Parameter = Nothing
                    Dim topConstraintOffsetParam As Parameter = Nothing
                    baseConstraintParam = RevitVersionClass.GetElemParameter(instance1, "参照标高")
                    baseConstraintOffsetParam = RevitVersionClass.GetElemParameter(instance1, "起点标高偏移")
                    topConstraintOffsetParam = RevitVersionClass.GetElemParameter(instance1, "终点标高偏移")
                    If baseConstraintParam Is Nothing OrElse baseConstraintOffsetParam Is Nothing OrElse topConstraintOffsetParam Is Nothing Then
                        Continue For
                    End If
                    Dim levelbase As Level = TryCast(m_activeDoc.GetElement(baseConstraintParam.AsElementId), Level)
                    Dim offsetbase As Double = baseConstraintOffsetParam.AsDouble
                    Dim offsetTop As Double = topConstraintOffsetParam.AsDouble
                    ' As with upper beams, sloped foundation beams whose start and end offsets
                    ' differ are skipped.
                    If Not double_equals(offsetbase, offsetTop) Then
                        Continue For
                    End If
                    Dim DHBase As Double = levelbase.Elevation + offsetbase
                    DHBase = DHBase - baseLevel.Elevation

                    Dim height1 As Parameter = Nothing
                    ' The cut depth comes from the beam type's "h" parameter; a type without it is
                    ' skipped.
                    height1 = RevitVersionClass.GetElemParameter(tType, "h")
                    If height1 Is Nothing Then
                        Continue For
                    End If
                    Dim h1 = height1.AsDouble
                    Dim elemcurveArray As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curve, elem)
                    If elemcurveArray.Size = 0 Then
                        Continue For
                    End If
                    ' Only the first clipped segment is used for a foundation beam.
                    Dim elemcurve As Curve = elemcurveArray(0)
                    Dim hData = New HjdCurveData()
                    hData.index = index12
                    hData.elemId = elem.Id
                    hData.elemClassName = "基础梁"
                    hData.curve = elemcurve
                    hData.AutoH = h1
                    hData.Zoffset = DHBase
                    hData.HJDTypeId = m_TypeId5
                    DataList.Add(hData)
                Next
            End If

            ' One CheckResult is added when the line produced no raft or foundation beam entry,
            ' even if foundation beams were the only kind selected.
            If indexX = DataList.Count Then
                Dim ResultInfo As New CheckResult
                ResultInfo.FunctionName = "布置后浇带"
                ResultInfo.FailReason = "线未找到筏板基础"
                ResultInfo.ProcessingMode = "在绘制线位置上未找到筏板基础。"
                resultList.Add(ResultInfo)
            End If
            index12 += 1
        Next
        Dim newIds As New List(Of ElementId)
        If DataList.Count = 0 Then
            newIds = Nothing
        End If
        ' Placement mirrors NewLBQHJD: one transaction per entry, and both host kinds are hosted
        ' on the first planar face found.
        For Each hdata As HjdCurveData In DataList
            Dim tr As New Transaction(m_activeDoc, "New HJD")
            tr.Start()
            Dim line1 As Line = TryCast(hdata.curve, Line)
            If line1 Is Nothing Then
                Continue For
            End If
            Dim HJDType As FamilySymbol = TryCast(m_activeDoc.GetElement(hdata.HJDTypeId), FamilySymbol)
            If Not HJDType.IsActive Then
                HJDType.Activate()
            End If
            Dim newCutInstance As FamilyInstance = Nothing
            If hdata.elemClassName = "筏板基础" Then
                Dim floor1 As Floor = m_activeDoc.GetElement(hdata.elemId)
                Dim flist As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, floor1)
                If flist.Count > 0 Then
                    newCutInstance = m_activeDoc.Create.NewFamilyInstance(flist(0), line1, HJDType)
                End If
            ElseIf hdata.elemClassName = "基础梁" Then
                Dim instance As FamilyInstance = m_activeDoc.GetElement(hdata.elemId)
                Dim flist As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, instance)
                If flist.Count > 0 Then
                    newCutInstance = m_activeDoc.Create.NewFamilyInstance(flist(0), line1, HJDType)
                End If
            End If
            If newCutInstance IsNot Nothing Then
                AutoWidth(newCutInstance, HJDType, hdata.AutoH)

                Dim newentity As Entity = RevitDBOClass.GetPropertyEntity(HJDType)
                RevitDBOClass.AddProperty(newCutInstance, newentity)
                RevitDBOClass.SetPropertyValue(newCutInstance, "所属构件", hdata.elemId.IntegerValue.ToString, m_activeDoc)
                ' Only instances that were actually created are added to the returned list.
                newIds.Add(newCutInstance.Id)
            Else
                tr.Commit()
                Continue For
            End If
            tr.Commit()
        Next
        Return newIds
    End Function
    ''' <summary>
    ''' Returns the largest "总截宽" among all five selected types, in internal feet. With no type
    ''' selected the result stays Double.MinValue.
    ''' </summary>
    Private Shared Function getMaxWidth() As Double
        Dim maxw As Double = Double.MinValue
        If m_TypeId1 IsNot Nothing AndAlso m_TypeId1.IntegerValue <> -1 Then
            maxw = Math.Max(maxw, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId1), "总截宽").AsDouble)
        End If
        If m_TypeId2 IsNot Nothing AndAlso m_TypeId2.IntegerValue <> -1 Then
            maxw = Math.Max(maxw, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId2), "总截宽").AsDouble)
        End If
        If m_TypeId3 IsNot Nothing AndAlso m_TypeId3.IntegerValue <> -1 Then
            maxw = Math.Max(maxw, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId3), "总截宽").AsDouble)
        End If
        If m_TypeId4 IsNot Nothing AndAlso m_TypeId4.IntegerValue <> -1 Then
            maxw = Math.Max(maxw, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId4), "总截宽").AsDouble)
        End If
        If m_TypeId5 IsNot Nothing AndAlso m_TypeId5.IntegerValue <> -1 Then
            maxw = Math.Max(maxw, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId5), "总截宽").AsDouble)
        End If

        Return maxw
    End Function
    ''' <summary>
    ''' Cuts each element in elems by subtracting a box along curve. k is the width in millimetres
    ''' and hjdLx is the host kind (1 wall, 2 beam, 3 slab). Each non-empty result becomes a named
    ''' DirectShape linked to its host; the hosts themselves are left unchanged.
    ''' </summary>
    Private Shared Sub CreateHjdByInsertSolid(doc As Document, type As Element, curve As Curve, k As Double, elems As IList(Of Element), hjdLx As Integer)
        '取中线新建一个实体
        Dim cutSolid1 As Solid = CreateSolidFormCurve(doc, curve, k / 304.8, 50, New XYZ(0, 0, 1))
        ' Only the first solid of each element is cut; elements without any solid are skipped.
        For Each elem As Element In elems
            Dim elemSolid As Solid
            Dim solidList As List(Of Solid) = GetSolidFromInstance(doc, elem)
            If solidList.Count = 0 Then
                Continue For
            Else
                elemSolid = solidList(0)
            End If
            Dim cutResultSolid As Solid = Nothing
            ' A failing Boolean operation is caught and leaves the result as Nothing, so that
            ' element is skipped without stopping the loop.
            Try
                cutResultSolid = BooleanOperationsUtils.ExecuteBooleanOperation(elemSolid, cutSolid1, BooleanOperationsType.Difference)
            Catch ex As Exception
            End Try
            If cutResultSolid IsNot Nothing AndAlso cutResultSolid.Volume > 0 Then
                Dim cutResultDS As DirectShape = RevitVersionClass.CreateDirectShape(doc)
                Dim resultGeomertyCol As New List(Of GeometryObject)
                resultGeomertyCol.Add(cutResultSolid)
                cutResultDS.AppendShape(resultGeomertyCol)
                ' The name joins a kind prefix with the width in whole millimetres, e.g. kind 1
                ' with k = 800 gives "Q-HJD*800"; any other hjdLx leaves the shape unnamed.
                Select Case hjdLx
                    Case 1
                        cutResultDS.SetName("Q-HJD" & "*" & CInt(k).ToString)
                    Case 2
                        cutResultDS.SetName("L-HJD" & "*" & CInt(k).ToString)
                    Case 3
                        cutResultDS.SetName("B-HJD" & "*" & CInt(k).ToString)
                End Select
                ' As with the family instances, the type's property entity is copied onto the
                ' shape, and "所属构件" stores the host id as text.
                Dim newentity As Entity = RevitDBOClass.GetPropertyEntity(type)
                RevitDBOClass.AddProperty(cutResultDS, newentity)
                RevitDBOClass.SetPropertyValue(cutResultDS, "所属构件", elem.Id.IntegerValue.ToString, doc)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the pieces of curve that lie within elem, placed on the plane of the element's first
    ''' planar face. It returns an empty array when the element has no such face.
    ''' </summary>
    Private Shared Function GetCurvesInElem_ForHJD(doc As Document, curve As Curve, elem As Element) As CurveArray
        Dim resultArray As New CurveArray
        Dim offset As Double = 0.03
        Dim faceList As List(Of PlanarFace) = GetUFaceFromInstance(doc, doc.Application, elem)
        If faceList.Count = 0 Then
            Return resultArray
        End If
        Dim face1 As PlanarFace = faceList.First
        ' The plane is built from the normal at the face's parameter midpoint (0.5, 0.5) and the
        ' face origin, and the drawn curve is projected onto it.
        Dim plane As Plane = RevitVersionClass.NewPlane(face1.ComputeNormal(New UV(0.5, 0.5)), face1.Origin)  '创建Plane对象
        Dim curve1 As Curve = CurveToPlane(curve, plane)
        ' The projected curve is dropped 0.03 feet before clipping against the element, and each
        ' clipped piece is raised by the same 0.03, so the results lie back at the projected
        ' height.
        curve1 = curve1.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -offset)))
        Dim Curvelist As CurveArray = GetCurvesInElem(doc, curve1, elem)
        For Each curve2 As Curve In Curvelist
            Dim OffsetCurve As Curve = curve2.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, offset)))
            resultArray.Append(OffsetCurve)
        Next
        Return resultArray
    End Function
    ''' <summary>
    ''' Sizes a placed cut from the host dimension width, in feet, according to the type's "截面类型".
    ''' Types whose section matches none of the cases are left untouched, and the function always
    ''' returns True.
    ''' </summary>
    Private Shared Function AutoWidth(hjd As Element, hjdType As FamilySymbol, width As Double) As Boolean
        Dim qType As String = RevitDBOClass.GetProperValue(hjdType, m_activeDoc, "截面类型")
        Select Case qType
            ' Rectangular sections only need their "厚度" parameter set to the host dimension.
            Case "矩形", "矩形下沉"
                Dim hParam As Parameter = RevitVersionClass.GetElemParameter(hjd, "厚度")
                hParam.Set(width)
            Case "阶梯形", "阶梯下沉"
                '判断h1是正数还是负数
                Dim h As String = RevitVersionClass.GetElemParameter(hjdType, "截高1_描述").AsString
                ConvertValue(h)
                Dim h1 As Integer = CInt(h)
                ' A negative value, produced by ConvertValue from text such as "1/3", makes "截高1"
                ' that fraction of the width: a width of 0.9 feet gives 0.3 feet.
                If h1 < 0 Then
                    '当H1为负数，表示H为宽度的-H1分之一
                    '截高1为总深度（宽度）的分量
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(width / (-h1))
                Else
                    ' A value without a slash is taken as millimetres and converted to feet; CInt
                    ' requires that text to be an integer.
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(h1 / 304.8)
                End If
                RevitVersionClass.GetElemParameter(hjd, "厚度").Set(width)
            Case "十字形", "十字形下沉"
                ' Cross sections set "截高1" and "截高2" by the same fraction-or-millimetre rule, and
                ' "截高3" takes whatever depth remains.
                Dim h2 As Double = 0.05
                Dim h22 As String = RevitVersionClass.GetElemParameter(hjdType, "截高1_描述").AsString
                ConvertValue(h22)
                Dim h222 As Integer = CInt(h22)
                If h222 < 0 Then
                    h2 = width / (-h222)
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(h2)
                Else
                    h2 = h222 / 304.8
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(h2)
                End If
                Dim h4 As Double = 0.05
                Dim h42 As String = RevitVersionClass.GetElemParameter(hjdType, "截高2_描述").AsString
                ConvertValue(h42)
                Dim h422 As Integer = CInt(h42)
                If h422 < 0 Then
                    h4 = width / (-h422)
                    RevitVersionClass.GetElemParameter(hjd, "截高2").Set(h4)
                Else
                    h4 = h422 / 304.8
                    RevitVersionClass.GetElemParameter(hjd, "截高2").Set(h4)
                End If

                ' Example: width 1.2 feet with both descriptions "1/6" gives h2 = h4 = 0.2, so h3
                ' = 1.2 - 0.4 - 0.4 = 0.4 feet.
                Dim h3 = width - h2 * 2 - h4 * 2
                RevitVersionClass.GetElemParameter(hjd, "截高3").Set(h3)
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Returns the vertical segment through the wall solid at one end of curve: the start for Index
    ''' 0, the end otherwise. It returns Nothing when the wall yields no solid list or the line
    ''' misses the solid.
    ''' </summary>
    Private Shared Function GetCurveOnWallSideFace(doc As Document, wall As Wall, curve As Curve, Optional Index As Integer = 0) As Curve
        ' The probe line runs 50 feet above and below the chosen end point, so any wall height
        ' within that range is crossed.
        Dim offset1 As New XYZ(0, 0, 50)
        Dim curve1 As Curve
        If Index = 0 Then
            curve1 = CreateLine(curve.GetEndPoint(0) - offset1, curve.GetEndPoint(0) + offset1)
        Else
            curve1 = CreateLine(curve.GetEndPoint(1) - offset1, curve.GetEndPoint(1) + offset1)
        End If
        Dim solidList As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(doc, wall)
        ' Only the wall's first solid is tested.
        If solidList Is Nothing Then
            Return Nothing
        End If
        Dim solid1 As Solid = solidList(0)
        Dim solidCurveIntersection As SolidCurveIntersection
        solidCurveIntersection = solid1.IntersectWithCurve(curve1, Nothing)
        If solidCurveIntersection.SegmentCount = 0 Then
            Return Nothing
        End If
        Dim outcv As Curve = Nothing
        ' One segment is returned as is. Several segments, such as a wall split by an opening, are
        ' merged into one curve from the first segment's start to the last segment's end.
        If solidCurveIntersection.SegmentCount = 1 Then
            outcv = solidCurveIntersection.ElementAt(0)
        Else
            Dim p1 As XYZ = solidCurveIntersection.ElementAt(0).GetEndPoint(0)
            Dim p2 As XYZ = solidCurveIntersection.ElementAt(solidCurveIntersection.SegmentCount - 1).GetEndPoint(1)
            Dim p3 As XYZ = solidCurveIntersection.ElementAt(0).GetEndPoint(1)
            If TypeOf curve1 Is Line Then
                outcv = ComponentFunctionLib.GeometryClass.CreateLine(p1, p2)
            ElseIf TypeOf curve1 Is Arc Then
                outcv = Arc.Create(p1, p2, p3)
            End If
        End If
        Return outcv
    End Function
    ''' <summary>
    ''' Rewrites a fraction description into a negative divisor and leaves any other text unchanged.
    ''' For example, "1/3" becomes "-3" and "200" stays "200".
    ''' </summary>
    Private Shared Sub ConvertValue(ByRef value As String)
        Dim nIndex As Integer = -1
        nIndex = value.LastIndexOf("/"c)
        If nIndex = -1 Then
            Exit Sub
        End If
        ' Only the text after the last slash is kept, so the numerator is dropped: "2/5" also
        ' becomes "-5".
        value = value.Substring(nIndex + 1)
        value = "-" & value
    End Sub
End Class
