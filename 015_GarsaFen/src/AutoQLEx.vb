' Handles a Revit external event that lays out ring beams (圈梁) along non-structural walls, or
' saves the form's rules when a save is requested. Execute collects walls, either picked by the
' user or taken from the levels chosen on BeamForm, and logs each structural wall as a check
' result. For each remaining wall it calls NewQL inside one transaction. NewQL applies the first
' enabled rule whose width range fits the wall and builds beams along curves from one of three
' layout modes. A second transaction then unjoins the new beams and deletes the existing elements
' that NewQL marked for removal, and the collected check results are shown last.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports System.IO
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.ApplicationServices
Imports System.Linq
Imports System.Windows
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports GraphicsMathLib

''' <summary>
''' Revit calls Execute on its API thread when the owning form raises the external event, so every
''' model change here runs inside a transaction this class opens.
''' </summary>
Public Class AutoQLEx
    Implements Autodesk.Revit.UI.IExternalEventHandler

    '定义相关变量
    Public BeamForm As AutoQLForm

    ''' <summary>
    ''' Execute reassigns doc, m_app and m_uiapp at the start of every run, so they only hold the
    ''' values from the latest event.
    ''' </summary>
    Public doc As Document

    Public m_app As Autodesk.Revit.ApplicationServices.Application

    Public m_uiapp As UIApplication

    ''' <summary>
    ''' Holds the IDs of beams created in the current run; it is cleared at the start of each
    ''' layout, and the Join step uses it both to unjoin the new beams and to keep them from being
    ''' deleted.
    ''' </summary>
    Private newBeams As New List(Of ElementId)
    '存储被开洞口切割后的墙体轮廓线
    Private m_SolvedOpenings As New List(Of Curve)

    ''' <summary>
    ''' Reset to False on each run and passed to ColumnAppCommon.QLRepetitiveArrangement; while it
    ''' stays False, a curve reported as already joined gets no new beam.
    ''' </summary>
    Public canCover As Boolean = False

    ''' <summary>
    ''' Integer element IDs that QLRepetitiveArrangement adds while walls are processed; Execute
    ''' deletes them after creation has committed, skipping any that are in newBeams.
    ''' </summary>
    Public m_DelElemIds As New List(Of Integer)

    ''' <summary>
    ''' Set from outside before the event is raised; when True, Execute only saves the rules and
    ''' clears the flag, with no layout done.
    ''' </summary>
    Public isSave As Boolean = False

    ''' <summary>
    ''' Dispatches on isSave; in layout mode it gathers walls, creates beams wall by wall, then runs
    ''' cleanup in a separate transaction so deletions see the committed beams.
    ''' </summary>
    Public Sub Execute(ByVal app As UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute

        doc = app.ActiveUIDocument.Document

        m_app = app.Application
        m_uiapp = app
        ' Save mode and layout mode are exclusive, so one event performs one or the other.
        If isSave Then
            BeamForm.SetRule()
            isSave = False
        Else
            ' Per-run state is cleared so that IDs from an earlier run are neither deleted nor
            ' protected again.
            newBeams.Clear()
            m_DelElemIds.Clear()
            canCover = False
            Dim isCw As Boolean = False
            isCw = BeamForm.isccwall
            Dim crs As New List(Of CheckResult)
            Dim eles As New List(Of Element)
            '获取墙
            If BeamForm.m_bPickObject Then
                Dim refer As IList(Of Reference) = Nothing
                ' The form is minimized so the model is visible during picking; every exit path
                ' below sets it back to Normal.
                BeamForm.WindowState = FormWindowState.Minimized
                ' PickObjects throws when the user cancels (Esc), so the handler restores the form
                ' and returns before any transaction starts.
                Try
                    refer = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New WallSelectFilter, "选择墙体")
                Catch ex As Exception
                    BeamForm.WindowState = FormWindowState.Normal
                    Exit Sub
                End Try
                For Each re As Reference In refer
                    Dim ele = doc.GetElement(re.ElementId)
                    ' Only wall-category elements are considered; a picked element of any other
                    ' category is dropped without a check result.
                    If ele.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                        ' Non-structural walls go on to layout, while each structural wall gets a
                        ' check result asking the user to check its component type.
                        If AutoGLEx.isStructWall(ele) = False Then
                            eles.Add(ele)
                            Continue For
                        Else
                            crs.Add(ColumnAppCommon.AddResult(ele.Id.ToString, "", "", "布置圈梁", "墙体非建筑墙", "墙体非建筑墙，请检查墙体构件类型后重新布置。"))
                        End If
                    End If
                Next
            Else
                ' Level mode gathers, for each selected level, every Wall-class element in the
                ' walls category whose level is that level, with the same structural filter as
                ' pick mode.
                For Each lev In BeamForm.m_selectLevels
                    Dim levelFilter As New ElementLevelFilter(lev.Id)
                    Dim collect As New FilteredElementCollector(doc)
                    collect.OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls)
                    collect.WherePasses(levelFilter)
                    Dim results As IList(Of Element) = collect.ToElements
                    For Each e In results
                        If AutoGLEx.isStructWall(e) = False Then
                            eles.Add(e)
                            Continue For
                        Else
                            crs.Add(ColumnAppCommon.AddResult(e.Id.ToString, "", "", "布置圈梁", "墙体非建筑墙", "墙体非建筑墙，请检查墙体构件类型后重新布置。"))
                        End If
                    Next
                Next
            End If
            Dim QLNameGJ As New List(Of String)
            Dim fpro As New FormProgress
            fpro.StartProgress("开始布置，请稍等...")
            Dim ppForm = 0
            ' All beam creation for all walls shares this single transaction, so it commits or is
            ' discarded as one unit.
            Dim tsB As New Transaction(doc, "CreateQL")
            tsB.Start()
            For Each curWall As Wall In eles
                ' The percentage uses floating division: with 4 walls the first pass reports
                ' (0+1)/4*100 = 25 and the last 100; with no walls the loop body never runs, so
                ' there is no division by zero.
                fpro.SetProgressCPT("正在布置:" + "构件ID:" + curWall.Id.IntegerValue.ToString + "构件名称:" + curWall.Name, (ppForm + 1) / eles.Count * 100)
                ppForm = ppForm + 1
                ' The shared rule list is read from AutoQLForm itself, while isCw comes from this
                ' form's isccwall flag and decides whether NewQL checks framing beams over the
                ' wall.
                NewQL(doc, curWall, AutoQLForm.m_BeamRuleList, isCw, QLNameGJ, crs)
            Next
            tsB.Commit()
            BeamForm.WindowState = FormWindowState.Normal
            ' Unjoining and deleting run only after the creation transaction has committed, so the
            ' new beams exist when their joins are removed.
            Dim ts As New Transaction(doc, "Join")
            ts.Start()
            For Each e As ElementId In newBeams
                Dim newB = doc.GetElement(e)
                RevitLibIxreVik.RevitVersionClass.UnjoinGeometry(doc, newB)
            Next
            ' IDs that QLRepetitiveArrangement marked are deleted here unless they belong to a
            ' beam created in this run.
            For i As Integer = 0 To m_DelElemIds.Count - 1
                Dim elemId = New ElementId(m_DelElemIds.Item(i))
                If newBeams.Contains(elemId) = False Then
                    doc.Delete(elemId)
                End If
            Next
            ts.Commit()
            ' The QLNameGJ list is handed to ColumnAppCommon.SetQLGJ after both transactions have
            ' committed.
            ColumnAppCommon.SetQLGJ(QLNameGJ)
            If fpro IsNot Nothing Then
                fpro.EndProgress()
            End If

            ' Every skipped wall, rejected rule and repeated-beam message gathered in crs is shown
            ' together after the progress form closes.
            ColumnAppCommon.ShowMisForm(crs, app)
        End If

    End Sub

    ''' <summary>
    ''' Applies the first rule that is enabled and whose width range fits the wall, collects the
    ''' wall's hosted door and window spans, and creates beams along the curves the chosen mode
    ''' produces; crs gathers the messages.
    ''' </summary>
    Private Sub NewQL(ByVal doc As Document, _
                      ByVal qlWall As Wall, _
                      ByVal rules As List(Of BeamQLRuleData), _
                      ByVal bWallHigh As Boolean, _
                      ByVal gjdy As List(Of String), _
                      ByRef crs As List(Of CheckResult))
        Dim wall_curve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(qlWall)
        '定义返回值
        Dim cr As New CheckResult
        '定义墙的信息
        Dim lBottomLevel As Level = Nothing
        Dim lTopLevel As Level = Nothing
        Dim dBottomOffset As Double = 0
        Dim dTopOffset As Double = 0
        ' Fills the bottom and top levels and offsets, which are passed to the GetListOfQL helpers
        ' and used as the level for each new beam.
        RevitClass.GetWallHeightParameter(doc, qlWall, lBottomLevel, lTopLevel, dBottomOffset, dTopOffset)
        Dim wall_width As Double = Unit.CovertToMilliMeters(qlWall.Width)
        Dim wall_height As Double = RevitClass.GetWallHeight(doc, qlWall)
        ' Walls are model elements with no owner view, so the view argument is Nothing and the box
        ' is the wall's model extent; it bounds the searches for framing and openings.
        Dim wallBox = qlWall.BoundingBox(doc.GetElement(qlWall.OwnerViewId))
        Dim typeStr As String
        ' When the flag is set, each framing element in the box whose component type is frame beam
        ' (框架梁) or secondary beam (次梁) is passed with the wall's height data to
        ' CalculateNetHeightOfWall.
        If bWallHigh Then
            Dim beams = RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_StructuralFraming, wallBox)
            For Each beam As Element In beams
                typeStr = RevitDBOClass.GetPropertyValue(beam, "构件类型", doc)
                If (typeStr = "框架梁" OrElse typeStr = "次梁") Then
                    If ColumnAppCommon.CalculateNetHeightOfWall(qlWall, beam, wall_curve, lBottomLevel, lTopLevel, dBottomOffset, dTopOffset, wall_height) = False Then Continue For
                End If
            Next
        End If

        ' Any exception ends the rule loop for this wall and is discarded, so Execute goes on with
        ' the next wall; beams already made stay in the open transaction.
        Try
            ' Rules are tried in list order, and the Exit For after a successful match means at
            ' most one rule is applied per wall.
            For i As Integer = 0 To rules.Count - 1
                Dim rule As BeamQLRuleData = rules(i)
                ' The 0.0001 added to both bounds shifts the range slightly, so a wall exactly at
                ' the minimum width fails the strict lower test and one exactly at the maximum
                ' passes the upper test.
                Dim min As Double = Unit.CovertToYC(rule.WallWidthMin) + 0.0001
                Dim max As Double = Unit.CovertToYC(rule.WallWidthMax) + 0.0001
                ' A rule applies when it is enabled and min < width <= max in the wall's own
                ' units; when this test fails on the last rule, the ElseIf below records that no
                ' rule fits.
                If rule.bCheck AndAlso qlWall.Width > min AndAlso qlWall.Width <= max Then
                    ' A positive WallHight at or above the wall height moves on to the next rule;
                    ' if this happens on the last rule, no check result is recorded, because the
                    ' ElseIf branch is not reached.
                    Dim WallHig = Unit.CovertToYC(rule.WallHight) + 0.0001
                    '计算rule.WallHight 用的是墙高 可以偏移 拉黄线 可能出现拉黄线就不满足条件了 如果跟墙一个高度 那么很大可能跟壁柱一起布置时候生成2根 如果拉均匀布置的话
                    If (WallHig > 0 AndAlso WallHig >= wall_height) Then Continue For

                    Dim OpenningCrvs As New List(Of Curve)()
                    Dim bottomZ As New List(Of Double)()

                    ' Doors and windows are both gathered from the wall's box; the next test keeps
                    ' only those hosted by this wall.
                    Dim Openings = RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Windows, wallBox).ToList()
                    Openings.AddRange(RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Doors, wallBox))
                    For Each opening As FamilyInstance In Openings
                        ' Host IDs are compared as strings; unhosted instances and instances in
                        ' another wall are skipped.
                        If opening.Host Is Nothing OrElse opening.Host.Id.ToString <> qlWall.Id.ToString Then Continue For

                        Dim solvedOpening As Curve = Nothing
                        Dim length As Double
                        Dim bottomoffset As Double
                        ' GetOpeningData gives the opening's width along the wall and its bottom
                        ' offset, and GetOpeningLocation2 places it on the wall curve.
                        ComponentFunctionLib.GeometryClass.GetOpeningData(opening, length, bottomoffset)
                        Dim lctn As XYZ = ComponentFunctionLib.GeometryClass.GetOpeningLocation2(doc, opening, wall_curve, 0)
                        ' For a straight wall the opening span is a segment of that width centred
                        ' on the location along the wall direction, e.g. a 1.0 wide opening at
                        ' (5,0,0) on a wall running +X gives (4.5,0,0)–(5.5,0,0).
                        If wall_curve.GetType = GetType(Line) Then
                            Dim normalized As XYZ = DirectCast(wall_curve, Line).Direction
                            Dim pt1 As XYZ = lctn - normalized * length / 2
                            Dim pt2 As XYZ = lctn + normalized * length / 2
                            Dim openLine As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt1, pt2)
                            solvedOpening = openLine
                        ElseIf wall_curve.GetType = GetType(Arc) Then
                            Dim x As New XYZ(1, 0, 0)
                            Dim y As New XYZ(0, 1, 0)
                            Dim a = DirectCast(wall_curve, Arc)
                            Dim p1 = New XYZ(lctn.X, lctn.Y, a.Center.Z)
                            Dim r = p1 - a.Center
                            ' AngleTo only returns 0..π, so a point below the centre (negative Y)
                            ' is mapped to 2π − angle to get the full 0..2π polar angle.
                            Dim angle As Double = r.AngleTo(x)
                            If r.Y < 0 Then
                                angle = 2 * Math.PI - angle
                            End If
                            ' Half the opening width divided by the radius gives the half-angle,
                            ' e.g. width 2 on radius 5 gives 0.2 rad, so the arc spans angle − 0.2
                            ' to angle + 0.2.
                            Dim sta As Double = length / 2 / a.Radius
                            Dim arcline As Arc = Arc.Create(a.Center, a.Radius, angle - sta, angle + sta, x, y)
                            solvedOpening = arcline
                        End If
                        ' Openings on walls that are neither lines nor arcs get no span;
                        ' OpenningCrvs and bottomZ stay index-aligned, holding one bottom
                        ' elevation per span.
                        If solvedOpening IsNot Nothing Then
                            OpenningCrvs.Add(solvedOpening)
                            bottomZ.Add(lctn.Z + bottomoffset)
                        End If
                    Next

                    Dim beamWidth As Double
                    ' A B value of −1 means the beam takes the wall's thickness as its width.
                    If rule.B = -1 Then
                        beamWidth = qlWall.Width
                    Else
                        beamWidth = Unit.CovertToYC(rule.B)
                    End If
                    Dim beamHeight As Double
                    ' A H value of −1 also takes the wall's thickness, so the beam becomes square
                    ' in section.
                    If rule.H = -1 Then
                        beamHeight = qlWall.Width
                    Else
                        beamHeight = Unit.CovertToYC(rule.H)
                    End If
                    '创建新的梁系统族类型
                    Dim qlBeamType = ComponentFunctionLib.GeometryClass.NewBeamType(doc, "CX圈梁", "QL", beamWidth, beamHeight, False)

                    '判断参数赋值
                    If qlBeamType Is Nothing Then
                        ' When no beam type can be made, the loop moves on to the next rule rather
                        ' than stopping, so a later rule may still apply.
                        Continue For
                    End If
                    ' The new type is tagged with the 圈梁 entity, which is the component type the
                    ' lintel and repeat checks in this class read back.
                    RevitDBOClass.AddProperty(qlBeamType, RevitDBOClass.GetEntity("圈梁", doc, Nothing, ""))
                    ' Starts at 0 and is passed to each GetListOfQL helper; the creation branches
                    ' compare it with each curve's start Z to pick how the beam is made.
                    Dim height As Double = 0
                    ' BottomH, converted with Unit.CovertToYC, is passed to the mode helpers as
                    ' minxyz and, in mode 3, sets the beam count.
                    Dim minxyz As Double = Unit.CovertToYC(rule.BottomH)

                    '添加不同模式下的圈梁 添加对应的参数
                    If rule.FS.Contains("方式1") Then
                        ' Which mode runs depends on which of 方式1, 方式2 or 方式3 the rule's FS string
                        ' contains, checked in that order; if none matches, the rule still counts
                        ' as matched and the loop exits with no beams.
                        Dim ListOfQL1 = ColumnAppCommon.GetListOfQL1(wall_curve, rule, wall_height, minxyz, height, lBottomLevel, dBottomOffset, OpenningCrvs, bottomZ, beamHeight)

                        For Each QLSpot In ListOfQL1
                            Dim QlCurve As Curve = DirectCast(QLSpot, Curve)
                            If QlCurve Is Nothing Then Continue For
                            Dim isJoined As Boolean = False

                            '墙上有圈梁 先删掉原来的圈梁
                            Dim solid1 As New BoundingBoxXYZ()
                            ' The box spans half the wall's width to each side of the curve and
                            ' reaches down by the beam height; it is the space
                            ' QLRepetitiveArrangement searches for existing beams.
                            ComponentFunctionLib.GeometryClass.SetBoundingBoxByCurve1(QlCurve, qlWall.Width / 2, -beamHeight, solid1, 0.8)
                            ' This call can set isJoined, add messages to crs, and add IDs to
                            ' m_DelElemIds for deletion in Execute.
                            ColumnAppCommon.QLRepetitiveArrangement(QlCurve, wall_curve, isJoined, solid1, qlWall, beamHeight, crs, m_DelElemIds, canCover)

                            ' An empty branch: when an existing beam overlaps and covering is off,
                            ' this curve gets no beam.
                            If isJoined AndAlso canCover = False Then


                            Else
                                Dim newQLId As ElementId = Nothing
                                '创建新的圈梁
                                If ComponentFunctionLib.GeometryMath.double_equals(height, QlCurve.GetEndPoint(0).Z) Then
                                    ' A curve whose start Z equals height gets a plain beam on the
                                    ' bottom level.
                                    newQLId = ComponentFunctionLib.GeometryClass.NewBeam(doc, qlBeamType, QlCurve, lBottomLevel)

                                    newBeams.Add(newQLId)
                                    Dim floorElem = RevitFloorClass.GetFloorLevel(doc, lBottomLevel)
                                Else
                                    ' A curve above height uses the opening-aware NewBeam
                                    ' overload; a curve below height gets no beam.
                                    If QlCurve.GetEndPoint(0).Z > height Then
                                        Dim isJoin As Boolean = False


                                        If isJoin = False Then
                                            ' DTL is in millimetres and 304.8 mm make one foot, so
                                            ' e.g. DTL 120 passes about 0.394 ft.
                                            newQLId = ComponentFunctionLib.GeometryClass.NewBeam(doc, OpenningCrvs, qlBeamType, QlCurve, QlCurve.GetEndPoint(0).Z, rule.DTL / 304.8, lBottomLevel)
                                            newBeams.Add(newQLId)
                                            Dim floorElem = RevitFloorClass.GetFloorLevel(doc, lBottomLevel)
                                        End If

                                    End If

                                End If
                            End If
                        Next
                    ElseIf rule.FS.Contains("方式2") Then

                        ' Mode 2 always uses the plain NewBeam overload and, unlike modes 1 and 3,
                        ' has no null check on the curves.
                        Dim ListOfQL2 = ColumnAppCommon.GetListOfQL2(wall_curve, rule, wall_height, minxyz, height, lBottomLevel, dBottomOffset, OpenningCrvs, bottomZ, beamHeight)

                        For Each QLSpot In ListOfQL2
                            Dim QlCurve As Curve = DirectCast(QLSpot, Curve)
                            Dim solid1 As New BoundingBoxXYZ()
                            ' The same search box as in mode 1 is built before the repeat check.
                            ComponentFunctionLib.GeometryClass.SetBoundingBoxByCurve1(QlCurve, qlWall.Width / 2, -beamHeight, solid1, 0.8)
                            Dim isJoined As Boolean = False
                            '墙上有圈梁 先删掉原来的圈梁
                            ColumnAppCommon.QLRepetitiveArrangement(QlCurve, wall_curve, isJoined, solid1, qlWall, beamHeight, crs, m_DelElemIds, canCover)
                            ' Empty branch: an overlapping beam with covering off means this curve
                            ' is skipped.
                            If isJoined AndAlso canCover = False Then

                            Else
                                Dim newQLId As ElementId
                                '创建新的圈梁
                                newQLId = ComponentFunctionLib.GeometryClass.NewBeam(doc, qlBeamType, QlCurve, lBottomLevel)
                                newBeams.Add(newQLId)
                                Dim floorElem = RevitFloorClass.GetFloorLevel(doc, lBottomLevel)


                            End If

                        Next
                    ElseIf rule.FS.Contains("方式3") Then
                        '将圈梁放置在顶部,起步和结束对齐顶部和底部

                        '计算圈梁个数
                        Dim num As Integer = ColumnAppCommon.CalculateNumberOfBeams(wall_height, minxyz)
                        ' DTL converted from millimetres to feet, computed once and reused for
                        ' every mode 3 beam.
                        Dim bimmHeight As Double = rule.DTL / 304.8
                        '循环布置首先创
                        For g As Integer = 0 To num
                            ' The loop runs from 0 to num inclusive, so mode 3 makes num + 1
                            ' passes; each one asks GetListOfQL3 for the curves of pass g, using
                            ' both the bottom and the top level data.
                            Dim ListOfQL3 = ColumnAppCommon.GetListOfQL3(wall_curve, g, num, minxyz, height, lBottomLevel, dBottomOffset, lTopLevel, dTopOffset, OpenningCrvs, bottomZ, beamHeight)

                            Dim j As Integer = 1
                            For Each QLSpot In ListOfQL3

                                Dim QlCurve As Curve = DirectCast(QLSpot, Curve)
                                If QlCurve Is Nothing Then Continue For

                                Dim solid1 As New BoundingBoxXYZ()
                                ComponentFunctionLib.GeometryClass.SetBoundingBoxByCurve1(QlCurve, qlWall.Width / 2, -beamHeight, solid1, 0.8)
                                Dim isJoined As Boolean = False
                                '墙上有圈梁 先删掉原来的圈梁
                                ColumnAppCommon.QLRepetitiveArrangement(QlCurve, wall_curve, isJoined, solid1, qlWall, beamHeight, crs, m_DelElemIds, canCover)
                                ' Here an overlap with covering off skips the curve explicitly
                                ' with Continue For.
                                If isJoined AndAlso canCover = False Then
                                    Continue For
                                Else
                                    Dim newQLId As ElementId = Nothing
                                    '创建新的圈梁
                                    If ComponentFunctionLib.GeometryMath.double_equals(height, QlCurve.GetEndPoint(0).Z) Then
                                        newQLId = ComponentFunctionLib.GeometryClass.NewBeam(doc, qlBeamType, QlCurve, lBottomLevel)
                                        newBeams.Add(newQLId)
                                        Dim floorElem = RevitFloorClass.GetFloorLevel(doc, lBottomLevel)

                                    Else
                                        ' As in mode 1, only curves above height get the
                                        ' opening-aware beam; lower ones are skipped.
                                        If QlCurve.GetEndPoint(0).Z > height Then

                                            Dim isJoin As Boolean = False

                                            If isJoin = False Then

                                                newQLId = ComponentFunctionLib.GeometryClass.NewBeam(doc, OpenningCrvs, qlBeamType, QlCurve, QlCurve.GetEndPoint(0).Z, bimmHeight, lBottomLevel)
                                                newBeams.Add(newQLId)
                                                Dim floorElem = RevitFloorClass.GetFloorLevel(doc, lBottomLevel)
                                            End If
                                        End If

                                    End If

                                End If

                                j = j + 1
                            Next

                        Next
                    End If
                    ' Stops after the first matching rule, even if it created nothing.
                    Exit For
                ElseIf rule Is rules(rules.Count - 1) Then
                    '添加返回值 如果没有全部满足条件 所布置的条件不满足 不布置圈梁 并且返回
                    cr = ColumnAppCommon.AddResult("", "", qlWall.Id.ToString, "布置圈梁", "墙尺寸不满足条件", "墙的厚度高度的值不满足设置条件未布置圈梁，请核实设置条件后重新布置。")
                    ' Reached only when the last rule in the list fails the enabled or width test.
                    crs.Add(cr)
                End If
            Next
        Catch ex As Exception
        Finally

        End Try
    End Sub
    '对墙顶标高高的圈梁去处
    Private Sub DeleteJoinElem_ForQL(ByVal doc As Document, _
                                     ByVal elemDatas As List(Of QLData), _
                                     ByVal typeName As String, _
                                     ByRef crs As List(Of CheckResult))
        ' Runs its own transaction, so it must be called when no other transaction is open on doc.
        Dim ts As New Transaction(doc, "Delete")
        ts.Start()
        For Each elemData In elemDatas
            Dim elemId = elemData.Id
            Dim elem = doc.GetElement(elemId)
            If elem Is Nothing Then Continue For
            '将要删除的元素 与要布置的构件之间的连接全部删掉
            Dim eleIds = JoinGeometryUtils.GetJoinedElements(doc, elem)
            ' A candidate with no joined elements has nothing to compare against and is left
            ' alone.
            If eleIds.Count = 0 Then Continue For
            Dim subColl As New Collection
            For Each eleId In eleIds
                ' Joined elements that are themselves in elemDatas are excluded, so candidates are
                ' never compared with each other.
                Dim bFind As Boolean = False
                For Each eleData As QLData In elemDatas
                    If eleId = eleData.Id Then
                        bFind = True
                        Exit For
                    End If
                Next
                If bFind Then Continue For
                subColl.Add(eleId)
            Next

            Dim beams As New Collection
            For Each beamId As ElementId In subColl
                Dim beam = doc.GetElement(beamId)
                Dim typeStr = RevitDBOClass.GetProperValue(beam, doc, "构件类型")
                ' Only elements whose component type contains 梁 (beam) are considered.
                If typeStr Is Nothing OrElse typeStr.Contains("梁") = False Then Continue For

                Dim elemCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(doc.GetElement(elemData.Id))
                Dim beamCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(beam)
                Dim cpt As New XYZ(elemCurve.GetEndPoint(1).X - elemCurve.GetEndPoint(0).X, elemCurve.GetEndPoint(1).Y - elemCurve.GetEndPoint(0).Y, 0)
                Dim beamcpt As New XYZ(beamCurve.GetEndPoint(1).X - beamCurve.GetEndPoint(0).X, beamCurve.GetEndPoint(1).Y - beamCurve.GetEndPoint(0).Y, 0)
                ' Only beams parallel in plan are kept; AngleTo ranges over 0..π, so a beam drawn
                ' in the opposite direction (angle π) is excluded along with crossing ones.
                If cpt.AngleTo(beamcpt) > 0.01 Then Continue For

                ' A lintel (过梁) counts only if a probe solid made at its curve's midpoint,
                ' pointing downward, intersects the candidate element.
                If typeStr = "过梁" Then
                    Dim beamcurve2 As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(beam)
                    Dim objpt As XYZ = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(beamcurve2)
                    Dim ptSolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormPt(doc, objpt, 0.1, 4.0, New XYZ(0, 0, -1))
                    Dim pts As IList(Of Element) = Nothing
                    RevitIntersectClass.GetElementByInteserct(doc, ptSolid, pts, Nothing)
                    Dim pts2 = From foundElem As Element In pts _
                     Where foundElem.Id = elem.Id _
                     Select foundElem
                    If pts2.ToList.Count = 0 Then Continue For
                End If

                beams.Add(beamId)
            Next
            ' With no matching beam or lintel, the candidate stays in place.
            If beams.Count = 0 Then Continue For
            ' For a candidate flagged as on an opening, any matching lintel or ring beam removes
            ' the candidate itself and records a repeat result.
            If elemData.bOnOpening Then
                For Each eleId As ElementId In beams
                    Dim ele = doc.GetElement(eleId)
                    Dim st = RevitLibIxreVik.RevitDBOClass.GetProperValue(ele, doc, "构件类型")
                    If st IsNot Nothing AndAlso (st = "过梁" Or st = "圈梁") Then
                        ComponentFunctionLib.GeometryClass.DeleteElement(doc, elemData.Id, True)
                        Dim cr As New CheckResult
                        cr.FunctionName = "布置"
                        cr.ElemID = ele.Id.ToString
                        cr.FailReason = "重复布置圈梁"
                        cr.ProcessingMode = "生成位置已布置圈梁，不再布置新圈梁，请核查模型进行调整后重新布置。"
                        crs.Add(cr)
                    End If
                Next
            Else
                For Each eleId As ElementId In beams
                    Dim ele = doc.GetElement(eleId)

                    Dim typeStr = RevitLibIxreVik.RevitDBOClass.GetProperValue(ele, doc, "构件类型")
                    ' Otherwise an existing ring beam removes the candidate, while a lintel is
                    ' checked against it and may be removed instead.
                    If typeStr IsNot Nothing AndAlso typeStr = "圈梁" Then
                        ComponentFunctionLib.GeometryClass.DeleteElement(doc, elemData.Id, True)
                        Dim cr As New CheckResult
                        cr.FunctionName = "布置"
                        cr.ElemID = ele.Id.ToString
                        cr.FailReason = "重复布置圈梁"
                        cr.ProcessingMode = "生成位置已布置圈梁，不再布置新圈梁，请核查模型进行调整后重新布置。"
                        crs.Add(cr)
                    ElseIf typeStr IsNot Nothing AndAlso typeStr = "过梁" Then
                        '如果是过梁的话 只有当要布置的圈梁的z大于过梁的才删掉
                        Dim fm = DirectCast(doc.GetElement(ele.GetTypeId()), FamilySymbol)
                        Dim pt As Parameter = RevitVersionClass.GetElemParameter(fm, "b")
                        Dim ht As Parameter = RevitVersionClass.GetElemParameter(fm, "h")
                        Dim w, h As Double
                        ' If the b or h parameter is missing, the size stays 0.
                        If pt IsNot Nothing AndAlso ht IsNot Nothing Then
                            w = pt.AsDouble
                            h = ht.AsDouble
                        End If
                        Dim qlElem As Element = doc.GetElement(elemData.Id)
                        Dim ffm = DirectCast(doc.GetElement(qlElem.GetTypeId()), FamilySymbol)
                        pt = RevitVersionClass.GetElemParameter(ffm, "b")
                        ht = RevitVersionClass.GetElemParameter(ffm, "h")
                        Dim ww, hh As Double
                        If pt IsNot Nothing AndAlso ht IsNot Nothing Then
                            ww = pt.AsDouble
                            hh = ht.AsDouble
                        End If
                        ' The lintel is deleted only when it is no wider than the ring beam, its Z
                        ' is not above the ring beam's, and its bottom is not below the ring
                        ' beam's bottom, e.g. ring Z 10, hh 0.66 (bottom 9.34) and lintel Z 9.8, h
                        ' 0.4 (bottom 9.4) deletes it, while h 0.6 (bottom 9.2) keeps it.
                        Dim eleh = RevitGeometryLib.GeometryGraphy.GetLocationCurve(ele).GetEndPoint(0).Z
                        Dim elemh = RevitGeometryLib.GeometryGraphy.GetLocationCurve(qlElem).GetEndPoint(0).Z
                        '必须正好在洞口位置
                        If w > ww + ComponentFunctionLib.GeometryMath.Precision Then
                            Continue For
                        End If
                        '必须在过梁的上边 
                        If eleh > elemh + ComponentFunctionLib.GeometryMath.Precision Then
                            Continue For
                        End If
                        '必须考虑 过梁的高度范围 有可能圈梁跟过梁 重合在一起 必须 保留下来 
                        If eleh - h < elemh - hh - ComponentFunctionLib.GeometryMath.Precision Then
                            Continue For
                        End If
                        ComponentFunctionLib.GeometryClass.DeleteElement(doc, eleId, True)
                    End If

                Next

            End If

        Next
        ' All deletions for every candidate commit together.
        ts.Commit()
    End Sub


    ''' <summary>
    ''' Revit uses this string as the handler's name.
    ''' </summary>
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "QL"
    End Function

    ''' <summary>
    ''' Pairs an element ID with a flag that decides which repeat rule DeleteJoinElem_ForQL applies:
    ''' lintel-or-ring-beam for True, or ring beam plus the lintel size and height test for False.
    ''' </summary>
    Public Structure QLData
        Dim Id As ElementId
        Dim bOnOpening As Boolean
    End Structure
End Class
