' Carries out follow-up actions for a Revit inspection tool as an external-event handler, so the
' work runs on Revit's API thread when the event is raised. Before raising it, callers fill the
' public fields: doc, selectElems, the mode flag m_iselem, the action key m_fs, m_levelName,
' m_AdjustList and the inspection form ir. Execute then either just selects the elements or
' dispatches on m_fs to one of three actions: building a sectioned 3D view, locating an element in
' a level plan, or applying corrections. The correction path groups element ids from the
' inspection grid by check item and routes them to window sill lowering, beam creation over
' openings (rules from GetRule, geometry trimmed by CurveIsOn, placed by NewBeam) or column
' processing. Each routine that changes the model opens and commits its own Transaction.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Application = Autodesk.Revit.ApplicationServices.Application
Imports System.Data.OleDb
Imports System.IO
Imports ComponentFunctionLib
Imports System.Reflection
Imports GraphicsMathLib
Imports RevitLibIxreVik
Imports SqlDB
Imports SqlDbOperating
Imports System.Data.SqlClient
Imports RevitGeometryLib
Imports DevExpress.XtraEditors
Imports Graphics2DLib
Imports RevitCXConversionLib
Imports GarsaFen

Public Class CenterElemClass
    Implements IExternalEventHandler

    ''' <summary>
    ''' Ids to select or frame. DW and SetSelect read index 0, so the list must be non-empty before
    ''' those run; QYSW unions the boxes of every entry.
    ''' </summary>
    Public selectElems As New List(Of ElementId)
    ''' <summary>
    ''' Document used by DW's lookups, MoveOpening, CreateGLByElemIds, GetRule, CurveIsOn and
    ''' WallOnColumn. Execute does not refresh it, so the caller must set it. QYSW uses
    ''' m_uiapp.ActiveUIDocument.Document instead.
    ''' </summary>
    Public doc As Document
    ''' <summary>
    ''' True makes Execute dispatch on m_fs; False makes it only replace the current selection with
    ''' selectElems.
    ''' </summary>
    Public m_iselem As Boolean = True
    Public m_createView As Boolean = True
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' Action key compared with three literal strings in Execute. Any other value makes Execute do
    ''' nothing while m_iselem is True.
    ''' </summary>
    Public m_fs As String = ""

    ''' <summary>
    ''' DW activates the first ViewPlan whose generating level has exactly this name. If no plan
    ''' matches, the active view is left as it is.
    ''' </summary>
    Public m_levelName As String = ""
    ''' <summary>
    ''' Check-item keys that AdjustElems walks in list order. Only the four literal keys it tests
    ''' trigger work; other keys are scanned and then ignored.
    ''' </summary>
    Public m_AdjustList As New List(Of String)

    ''' <summary>
    ''' Inspection form whose GridView1 rows supply the "检查项" and "族类型id" columns that AdjustElems
    ''' reads.
    ''' </summary>
    Public ir As InspectResult
    ''' <summary>
    ''' Filled by GetRule on each call.
    ''' </summary>
    Dim m_familyGL As Family = Nothing
    ''' <summary>
    ''' Captured at the start of each Execute; SetSelect and QYSW use it for selection.
    ''' </summary>
    Dim m_uidoc As UIDocument

    ''' <summary>
    ''' Entry point Revit calls on its API thread. It stores the UIApplication first because DW,
    ''' QYSW and CurveIsOn read m_uiapp.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        m_uidoc = app.ActiveUIDocument
        m_uiapp = app
        If m_iselem Then

            If m_fs = "区域施工" Then
                QYSW()
            ElseIf m_fs = "定位" Then
                DW()
            ElseIf m_fs = "校核" Then
                AdjustElems()
            End If

        Else
            ' Selection-only mode: no transaction is opened and nothing in the model changes.
            Call RevitVersionClass.SetSelectElemIds(m_uidoc, selectElems)
        End If
    End Sub

    ''' <summary>
    ''' Frames the first element by passing it to GeometryClass.CenterInView with 0 as the last
    ''' argument (DW passes 5), or else replaces the selection. Like DW, it needs selectElems to be
    ''' non-empty.
    ''' </summary>
    Private Sub SetSelect()
        If m_iselem Then
            Call GeometryClass.CenterInView(m_uidoc, doc.GetElement(selectElems(0)), 0)
        Else
            Call RevitVersionClass.SetSelectElemIds(m_uidoc, selectElems)
        End If

    End Sub

    ''' <summary>
    ''' Switches to the plan of level m_levelName, centres the first selected element, then narrows
    ''' that plan's view range to a band just under the element's top so the element is cut at its
    ''' upper face.
    ''' </summary>
    Private Sub DW()
        Dim collector As Autodesk.Revit.DB.FilteredElementCollector = New FilteredElementCollector(doc)
        collector.OfClass(GetType(ViewPlan))
        Dim viewPlanList As IList(Of Element) = collector.ToElements()
        Dim targetView As View = Nothing
        If Not viewPlanList Is Nothing AndAlso viewPlanList.Count > 0 Then
            ' Plans without a generating level are skipped, so they can never match the level
            ' name.
            For Each tpView As ViewPlan In viewPlanList
                If Not tpView Is Nothing AndAlso Not tpView.GenLevel Is Nothing Then
                    If tpView.GenLevel.Name = m_levelName Then
                        targetView = tpView
                        Exit For
                    End If
                End If
            Next
        End If

        ' A stale id gives Nothing here. That skips the centring and view-range block, but the
        ' empty transaction is still started and committed.
        Dim ele As Element = doc.GetElement(selectElems(0))
        If Not targetView Is Nothing Then
            ' Revit does not allow changing the active view while a transaction is open, so this
            ' switch comes before tr.Start.
            m_uiapp.ActiveUIDocument.ActiveView = targetView
        End If
        Dim tr As New Transaction(m_uiapp.ActiveUIDocument.Document, "定位视图")
        tr.Start()
        If Not ele Is Nothing Then
            Call GeometryClass.CenterInView(m_uiapp.ActiveUIDocument, ele, 5)

            Dim strPropertyName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(ele, "区域类型", doc)
            ' Reads doc.ActiveView, not targetView. If no plan matched, the range is applied to
            ' whatever plan is active, and a non-plan active view skips this block.
            Dim pViewPlan As ViewPlan = TryCast(doc.ActiveView, ViewPlan)
            If Not pViewPlan Is Nothing Then
                Dim Level1 As Level = doc.GetElement(pViewPlan.GenLevel.Id)
                Dim IsFloor As Double = RevitFloorClass.GetFloorLevelHeight(doc, Level1)
                Dim BgCutPlan As PlanViewRange = pViewPlan.GetViewRange()
                ' Passing the owner view works for view-specific elements. For model elements
                ' OwnerViewId is invalid, GetElement gives Nothing, and get_BoundingBox(Nothing)
                ' returns the model-space box.
                Dim bb = ele.get_BoundingBox(doc.GetElement(ele.OwnerViewId))
                ' Every plane is referenced to the plan's own level, so each offset is the
                ' element's top minus that level's elevation. 1/304.8 ft is 1 mm. Example: level
                ' at 0 and element top at 3000 mm give a cut at 3000, top at 3001, and bottom and
                ' view depth at 2000. This keeps Revit's required order of top ≥ cut ≥ bottom ≥
                ' depth.
                BgCutPlan.SetLevelId(PlanViewPlane.CutPlane, pViewPlan.GenLevel.Id)
                BgCutPlan.SetOffset(PlanViewPlane.CutPlane, bb.Max.Z - pViewPlan.GenLevel.Elevation)
                BgCutPlan.SetLevelId(PlanViewPlane.TopClipPlane, pViewPlan.GenLevel.Id)
                BgCutPlan.SetOffset(PlanViewPlane.TopClipPlane, bb.Max.Z - pViewPlan.GenLevel.Elevation + 1 / 304.8)
                BgCutPlan.SetLevelId(PlanViewPlane.BottomClipPlane, pViewPlan.GenLevel.Id)
                BgCutPlan.SetOffset(PlanViewPlane.BottomClipPlane, bb.Max.Z - pViewPlan.GenLevel.Elevation - 1000 / 304.8)
                BgCutPlan.SetLevelId(PlanViewPlane.ViewDepthPlane, pViewPlan.GenLevel.Id)
                BgCutPlan.SetOffset(PlanViewPlane.ViewDepthPlane, bb.Max.Z - pViewPlan.GenLevel.Elevation - 1000 / 304.8)
                pViewPlan.SetViewRange(BgCutPlan)

            End If

        End If
        tr.Commit()

    End Sub

    ''' <summary>
    ''' Creates a 3D view through Part3DViewClass.Create3DView, crops it with a section box
    ''' enclosing all selected elements, shades it with edges, then selects those elements and makes
    ''' the view active.
    ''' </summary>
    Private Sub QYSW()
        Dim newView As View3D = Part3DViewClass.Create3DView(m_uiapp.ActiveUIDocument.Document _
                                              , "2D全原视图", True)
        ' If the view cannot be created, the method stops before any transaction, and selection
        ' and active view stay unchanged.
        If newView Is Nothing Then
            Return
        End If
        Dim newBox As BoundingBoxXYZ = New BoundingBoxXYZ()
        Dim elems As List(Of ElementId) = New List(Of ElementId)()
        Dim isfirst As Boolean = True
        ' Boxes are measured in the new view. The first one seeds the union and each later one is
        ' merged in through GeometryClass.GetNewBoundingBox. With an empty selection the section
        ' box is a default BoundingBoxXYZ.
        For i As Integer = 0 To selectElems.Count - 1
            Dim id As ElementId = selectElems(i)
            Dim ele As Element = m_uiapp.ActiveUIDocument.Document.GetElement(id)
            Dim box As BoundingBoxXYZ = ele.get_BoundingBox(newView)
            elems.Add(id)
            If i = 0 Then
                newBox = box
            Else
                newBox = GeometryClass.GetNewBoundingBox(newBox, box)
            End If
        Next

        Dim hideElems As List(Of ElementId) = New List(Of ElementId)()
        Dim tr As Transaction = New Transaction(m_uiapp.ActiveUIDocument.Document, "2D全原视图")
        tr.Start()
        If hideElems.Count <> 0 Then
            RevitClass.HideElements(m_uiapp.ActiveUIDocument.Document, newView, hideElems)
        End If

        ' Turns the view's section box on before it is sized, so SetSectionBox crops the view to
        ' the union just built.
        newView.get_Parameter(BuiltInParameter.VIEWER_MODEL_CLIP_BOX_ACTIVE).[Set](1)
        newView.SetSectionBox(newBox)
        newView.DisplayStyle = DisplayStyle.ShadingWithEdges
        tr.Commit()

        ' Selection and view activation run after Commit, because the active view cannot change
        ' while the transaction is open.
        Call RevitVersionClass.SetSelectElemIds(m_uidoc, selectElems)
        m_uiapp.ActiveUIDocument.ActiveView = newView
    End Sub


    ''' <summary>
    ''' Handles one key of m_AdjustList at a time. It scans every grid row, keeps the distinct
    ''' "族类型id" values whose "检查项" text equals the key, and hands them to the matching routine.
    ''' Example: key "GL绘制" with rows carrying ids 101, 101 and 205 gives [101, 205], which goes to
    ''' CreateGLByElemIds. Each routine commits its own transaction, so one key's changes are
    ''' already in the model when the next key is processed.
    ''' </summary>
    Private Sub AdjustElems()
        For Each key As String In m_AdjustList
            Dim intList As New List(Of Integer)
            For i = 0 To ir.GridView1.DataRowCount - 1
                If Not ir.GridView1.GetDataRow(i)("检查项") Is Nothing Then
                    If ir.GridView1.GetDataRow(i)("检查项").ToString = key Then
                        ' Relies on VB's implicit string-to-Integer conversion, so this column
                        ' must hold integer text.
                        Dim ElemId As Integer = ir.GridView1.GetDataRow(i)("族类型id").ToString
                        If Not intList.Contains(ElemId) Then
                            intList.Add(ElemId)
                        End If
                    End If
                End If
            Next
            ' A key with no matching rows is skipped without opening a transaction.
            If intList.Count = 0 Then Continue For
            If key = "GL绘制" Then

                Call CreateGLByElemIds(intList)
            ElseIf key = "开洞移动" Then

                Call MoveOpening(intList)

            ElseIf key = "墙上柱校核" Then

                Call WallOnColumn(intList, "墙上柱")
            ElseIf key = "墙上构造柱校核" Then

                Call WallOnColumn(intList, "墙上构造柱")
            End If
        Next
    End Sub


    ''' <summary>
    ''' Lowers windows so their tops do not rise above the bottom of nearby elements whose "区域类型" is
    ''' in RegionTypes. Each window's sill height drops by the gap found, and every window is
    ''' handled inside one transaction.
    ''' </summary>
    Private Sub MoveOpening(ElemIds As List(Of Integer))
        Dim RegionTypes() As String = {"卫生间", "厨房", "电梯间", "开水间", "垃圾道"}
        Dim tr As New Transaction(doc, "墙和柱分隔缝处理")
        tr.Start()
        For Each eleid As Integer In ElemIds
            Dim doorEle As Element = doc.GetElement(New ElementId(eleid))
            ' Only elements in the Windows category are processed; every other id in the list is
            ' ignored.
            If doorEle.Category Is Nothing OrElse doorEle.Category.Id.IntegerValue <> BuiltInCategory.OST_Windows Then Continue For

            Dim box As BoundingBoxXYZ = doorEle.get_BoundingBox(doc.GetElement(doorEle.OwnerViewId))
            If box Is Nothing Then Continue For
            ' Shrinking the box by 0.01 ft at top and bottom keeps elements that only touch the
            ' window's top or bottom face out of the intersection search.
            box.Max = New XYZ(box.Max.X, box.Max.Y, box.Max.Z - 0.01)
            box.Min = New XYZ(box.Min.X, box.Min.Y, box.Min.Z + 0.01)

            Dim intersectEles As IList(Of Element) = RevitIntersectClass.GetElementByBox(doc, box)
            Dim levelId As ElementId = doorEle.get_Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM).AsElementId
            Dim levelHeight As Double = CType(doc.GetElement(levelId), Level).Elevation
            ' The search starts at the window's shrunk top and only ever moves down, so the sill
            ' is never raised.
            Dim maxZ As Double = box.Max.Z

            For Each inse As Element In intersectEles
                Dim strPropertyName As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(inse, doc, "区域类型")

                If RegionTypes.Contains(strPropertyName) Then
                    Dim tp As BoundingBoxXYZ = inse.get_BoundingBox(doc.GetElement(inse.OwnerViewId))
                    If tp Is Nothing Then Continue For
                    tp.Min = New XYZ(tp.Min.X, tp.Min.Y, tp.Min.Z)
                    ' Takes the lowest bottom among the matching region elements. Example: shrunk
                    ' window top at 2400 mm and a matching element bottom at 2200 mm give m_offset
                    ' = −200 mm, so the sill drops by 200 mm.
                    If tp.Min.Z < maxZ Then
                        maxZ = tp.Min.Z
                    End If
                End If
            Next
            Dim m_offset = maxZ - box.Max.Z
            ' No matching element lower than the window top leaves the offset at exactly 0, and
            ' the window is left untouched.
            If m_offset = 0 Then Continue For
            Dim movebase As Double = doorEle.get_Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM).AsDouble + m_offset
            doorEle.get_Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM).[Set](movebase)

        Next
        tr.Commit()
    End Sub

    ''' <summary>
    ''' Loads the rules first, because GetRule may open its own family-loading transaction and must
    ''' not run inside this one. With no rules nothing is created. Each opening gets new lists, so
    ''' the accepted-wall-type cache in CreateGL does not carry over from one opening to the next.
    ''' </summary>
    Private Sub CreateGLByElemIds(ElemIds As List(Of Integer))
        Dim GjRules As List(Of BeamGLRuleData) = GetRule()
        If GjRules.Count <= 0 Then Return
        Dim tr As Transaction = New Transaction(doc, "门窗顶绘制过梁")
        tr.Start()
        For Each id As Integer In ElemIds
            Dim opening As Element = doc.GetElement(New ElementId(id))
            Dim inst As FamilyInstance = opening

            Dim gjUps As New List(Of String)
            Dim gjPasss As New List(Of String)
            ' Passing Nothing as the centre point makes CreateGL compute it from the opening.
            CreateGL(doc, inst, Nothing, GjRules, gjUps, gjPasss)

        Next
        tr.Commit()
    End Sub

    ''' <summary>
    ''' Places at most one beam over an opening hosted in a wall, sized by the first matching rule.
    ''' Several checks can abandon it: the wall's region type, the absence of a qualifying wall in
    ''' the search box, blocking floors, and blocking parallel framing. passWalls caches wall type
    ''' ids whose "区域类型" has already passed the check.
    ''' </summary>
    Public Sub CreateGL(ByVal doc As Document, ByVal opening As FamilyInstance, oCPt As XYZ, rules As List(Of BeamGLRuleData), ByRef gjDy As List(Of String), ByRef passWalls As List(Of String))
        Dim hostWall As Wall = TryCast(opening.Host, Wall)

        If hostWall Is Nothing Then
            Return
        End If

        Dim cresult As CheckResult = New CheckResult()
        Dim wallLevel As Level = Nothing

        ' Once a wall type id is in passWalls, later calls sharing that list skip the "卫生间"/"厨房"
        ' property test for walls of the same type.
        If Not passWalls.Contains(hostWall.GetTypeId().ToString()) Then
            Dim strPropertyName As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(hostWall, doc, "区域类型")
            If strPropertyName Is Nothing OrElse (strPropertyName <> "卫生间" AndAlso strPropertyName <> "厨房") Then
                Return
            End If

            passWalls.Add(hostWall.GetTypeId().ToString())
        End If


        ' wallLevel stays Nothing when the wall has no base-constraint parameter, and it is passed
        ' unchanged to NewBeam.
        If hostWall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT) IsNot Nothing Then
            Dim levelId As ElementId = hostWall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()
            wallLevel = CType(doc.GetElement(levelId), Level)
        End If

        Dim wallCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(hostWall)
        Dim wallWidth As Double = hostWall.Width

        Dim openingHeight As Double
        Dim openingwidth As Double
        GeometryClass.GetOpeningData(opening, openingwidth, openingHeight)

        Dim walltypes As String() = {"卫生间", "厨房", "电梯间", "开水间", "避让量"}

        ' Only the first enabled rule whose range holds the width is used; the loop exits after
        ' NewBeam. It moves on to a later rule only when no beam type can be made.
        For i As Integer = 0 To rules.Count - 1
            Dim oruld As BeamGLRuleData = rules(i)
            ' Both converted bounds get the same 0.0001 shift, so a width exactly equal to a
            ' rule's OpeningMax falls inside that rule and not the next. With the default rules a
            ' 1200 mm opening uses H = 120, not 150.
            Dim ValueMin As Double = Unit.CovertToYC(oruld.OpeningMin) + 0.0001
            Dim ValueMax As Double = Unit.CovertToYC(oruld.OpeningMax) + 0.0001
            If oruld.bCheck AndAlso openingwidth > ValueMin AndAlso openingwidth <= ValueMax Then

                ' H and DTL are millimetres converted to feet. For example, H = 120 gives
                ' 120/304.8 ≈ 0.394 ft.
                Dim openingHeight2 As Double = oruld.H / 304.8
                Dim dtl As Double = oruld.DTL / 304.8
                ' The opening's centre point is worked out once and reused. Its Z is the base from
                ' which the beam top is measured.
                If oCPt Is Nothing Then oCPt = GeometryClass.GetOpeningLocation2(doc, opening, wallCurve, openingHeight)
                Dim beamZMin As Double = oCPt.Z
                Dim beamZMax As Double = oCPt.Z
                Dim bIschangeHeight As Boolean = False

                Dim beamCurve As Curve = Nothing

                If wallCurve.[GetType]() = GetType(Line) Then
                    Dim wallline As Line = TryCast(wallCurve, Line)

                    Dim dvWall As XYZ = wallline.Direction
                    ' Beam line centred on the opening along the wall direction. A 1000 mm opening
                    ' gives 500 mm on each side of oCPt.
                    Dim linebeam As Line = GeometryClass.CreateLine(oCPt - dvWall * openingwidth / 2, oCPt + dvWall * openingwidth / 2)
                    beamCurve = linebeam

                    Dim newBox As New BoundingBoxXYZ

                    ' The search box hugs the beam line, padded by half the wall width and by 20%
                    ' of the beam height. The wall, floor and framing searches below all use this
                    ' box.
                    Call GeometryClass.SetBoundingBoxByCurve(beamCurve, hostWall.Width / 2, openingHeight2 * 0.2, newBox, 1)

                    Dim collid As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, newBox)
                    Dim bWallInBox As Boolean = False
                    For Each coll As Element In collid
                        Dim cpro As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(coll, "区域类型", doc)
                        If cpro = "厨房" OrElse cpro = "卫生间" Then
                            bWallInBox = True
                            Exit For
                        End If
                    Next
                    ' The beam is created only if a wall in the box has region type "厨房" or "卫生间";
                    ' otherwise the whole method returns.
                    If bWallInBox = False Then
                        Return
                    End If

                    Dim floorColl As IList(Of ElementId) = RevitIntersectClass.GetElementIdByBoxAndCategory(doc, BuiltInCategory.OST_Floors, newBox)
                    ' When AutoGLForm.m_bDownFloor is False, the beam cross-section is swept
                    ' upward by its height. Any floor in the box that intersects that solid
                    ' cancels the beam.
                    If AutoGLForm.m_bDownFloor = False Then
                        Dim sld As Solid = GeometryClass.CreateSolidFormCurve(doc, beamCurve, hostWall.Width / 2, openingHeight2, New XYZ(0, 0, 1))
                        Dim listEles1 As IList(Of Element) = Nothing
                        RevitIntersectClass.GetElementByInteserct(doc, sld, listEles1, floorColl)

                        If listEles1 IsNot Nothing AndAlso listEles1.Count <> 0 Then Return
                    Else

                        Dim bInterSolid As Boolean = False
                        For Each flid As ElementId In floorColl
                            Dim floorele As Element = doc.GetElement(flid)
                            Dim tpbox As BoundingBoxXYZ = floorele.get_BoundingBox(doc.GetElement(floorele.OwnerViewId))
                            If Not tpbox Is Nothing Then
                                ' Otherwise floors whose underside is no more than 1 mm above oCPt
                                ' cancel the beam. A floor whose underside is higher but within
                                ' m_BL × H raises the beam top to that underside instead. Example:
                                ' H = 120 mm, m_BL = 2, oCPt at 2100 mm and floor underside at
                                ' 2300 mm. The default test gives 2300 − 2100 = 200 < 240; under
                                ' "板外侧" the test gives 2300 − 2220 = 80 < 240. Either way beamZMax
                                ' becomes 2300.
                                If tpbox.Min.Z - oCPt.Z <= 1 / 304.8 Then
                                    bInterSolid = True
                                    Exit For
                                Else
                                    If AutoGLForm.m_BeamLocation1 = "板外侧" Then
                                        If tpbox.Min.Z - (oCPt.Z + openingHeight2) < AutoGLForm.m_BL * openingHeight2 AndAlso tpbox.Min.Z - oCPt.Z > 1 / 304.8 Then
                                            bIschangeHeight = True
                                            beamZMax = Math.Max(beamZMax, tpbox.Min.Z)
                                        End If
                                    Else
                                        If tpbox.Min.Z - oCPt.Z < AutoGLForm.m_BL * openingHeight2 AndAlso tpbox.Min.Z - oCPt.Z > 1 / 304.8 Then
                                            bIschangeHeight = True
                                            beamZMax = Math.Max(beamZMax, tpbox.Min.Z)
                                        End If
                                    End If

                                End If
                            End If
                        Next
                        If bInterSolid Then Return
                    End If

                    Dim StairsColl As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_StructuralFraming, newBox)
                    If AutoGLForm.m_bDownFloor = False Then
                        Dim bInterLine As Boolean = False
                        For Each stair As Element In StairsColl
                            Dim stairCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(stair)
                            ' Each framing member's location curve is dropped to the wall curve's
                            ' elevation so the two can be compared in plan.
                            Dim stairNewCure As Curve = GeometryClass.CreateLine(New XYZ(stairCurve.GetEndPoint(0).X, stairCurve.GetEndPoint(0).Y, wallCurve.GetEndPoint(0).Z), New XYZ(stairCurve.GetEndPoint(1).X, stairCurve.GetEndPoint(1).Y, wallCurve.GetEndPoint(0).Z))

                            If stairNewCure.Intersect(wallCurve) = SetComparisonResult.Equal OrElse stairNewCure.Intersect(wallCurve) = SetComparisonResult.Disjoint OrElse stairNewCure.Intersect(wallCurve) = SetComparisonResult.Subset Then
                                Dim Vector1 As XYZ = stairCurve.GetEndPoint(0) - stairCurve.GetEndPoint(1)
                                Dim Vector2 As XYZ = beamCurve.GetEndPoint(0) - beamCurve.GetEndPoint(1)


                                ' Only members running parallel or antiparallel to the beam,
                                ' within 0.001 rad, are considered. In this mode such a member
                                ' blocks the beam when its region type is one of walltypes.
                                If Math.Abs(Vector1.AngleTo(Vector2) - Math.PI) <= 0.001 OrElse Math.Abs(Vector1.AngleTo(Vector2)) < 0.001 Then
                                    Dim elePropertyName As String = RevitDBOClass.GetPropertyValue(stair, "区域类型", doc)
                                    If walltypes.Contains(elePropertyName) Then
                                        bInterLine = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        If bInterLine Then Return
                    Else
                        Dim bInterLine As Boolean = False
                        For Each stair As Element In StairsColl
                            Dim stairCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(stair)
                            Dim stairNewCure As Curve = GeometryClass.CreateLine(New XYZ(stairCurve.GetEndPoint(0).X, stairCurve.GetEndPoint(0).Y, wallCurve.GetEndPoint(0).Z), New XYZ(stairCurve.GetEndPoint(1).X, stairCurve.GetEndPoint(1).Y, wallCurve.GetEndPoint(0).Z))
                            If stairNewCure.Intersect(wallCurve) = SetComparisonResult.Equal OrElse stairNewCure.Intersect(wallCurve) = SetComparisonResult.Disjoint OrElse stairNewCure.Intersect(wallCurve) = SetComparisonResult.Subset Then
                                Dim Vector1 As XYZ = stairCurve.GetEndPoint(0) - stairCurve.GetEndPoint(1)
                                Dim Vector2 As XYZ = beamCurve.GetEndPoint(0) - beamCurve.GetEndPoint(1)
                                If Math.Abs(Vector1.AngleTo(Vector2) - Math.PI) <= 0.001 OrElse Math.Abs(Vector1.AngleTo(Vector2)) < 0.001 Then
                                    Dim elePropertyName As String = RevitDBOClass.GetPropertyValue(stair, "区域类型", doc)
                                    Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, stair)
                                    If Not solids Is Nothing AndAlso solids.Count > 0 Then
                                        Dim sld As Solid = solids(0)
                                        Dim ztp As Double = sld.GetBoundingBox.Min.Z + sld.GetBoundingBox.Transform.Origin.Z

                                        ' In floor-following mode, a parallel member blocks the
                                        ' beam only when its solid's lowest point is no more than
                                        ' 1 mm above oCPt.
                                        If ztp - oCPt.Z <= 1 / 304.8 Then
                                            bInterLine = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        If bInterLine Then Return
                    End If
                ElseIf wallCurve.GetType() = GetType(Arc) Then
                    Dim hostVectorXYZ As New XYZ(1, 0, 0)
                    Dim tranVectorXYZ As New XYZ(0, 1, 0)
                    Dim wallArc As Arc = CType(wallCurve, Arc)
                    Dim cePoint As New XYZ(oCPt.X, oCPt.Y, wallArc.Center.Z)
                    Dim center As XYZ = cePoint - wallArc.Center
                    Dim angle As Double = center.AngleTo(hostVectorXYZ)
                    ' AngleTo returns 0 to π, so points below the centre are mirrored to give an
                    ' angle in [0, 2π) measured from the X axis.
                    If center.Y < 0 Then
                        angle = Math.PI * 2 - angle
                    End If
                    Dim angle2 As Double = openingwidth / 2 / wallArc.Radius
                    Dim beamArc As Arc = Autodesk.Revit.DB.Arc.Create(wallArc.Center, wallArc.Radius, angle - angle2, angle + angle2, hostVectorXYZ, tranVectorXYZ)
                    beamCurve = beamArc
                End If

                ' Only in floor-following mode with a raised top does the beam depth stretch from
                ' oCPt up to the floor underside.
                If AutoGLForm.m_bDownFloor = False Then
                ElseIf bIschangeHeight Then
                    openingHeight2 = beamZMax - oCPt.Z

                End If

                ' The beam type's section is the wall width by openingHeight2. If no type results,
                ' the next rule is tried.
                Dim neWallBeamType As FamilySymbol = GeometryClass.NewBeamType(doc, "过梁", "", hostWall.Width, openingHeight2, False)

                If neWallBeamType Is Nothing Then
                    Continue For
                End If
                RevitDBOClass.AddProperty(neWallBeamType, RevitDBOClass.GetEntity("避让量", doc, Nothing, ""))
                Dim newoperId As ElementId
                ' Both branches pass the beam's top elevation. In the raised case beamZMax equals
                ' oCPt.Z plus the stretched openingHeight2, so the two expressions agree.
                If AutoGLForm.m_bDownFloor AndAlso bIschangeHeight Then
                    newoperId = NewBeam(doc, neWallBeamType, beamCurve, beamZMax, dtl, wallLevel, hostWall)
                Else
                    newoperId = NewBeam(doc, neWallBeamType, beamCurve, beamZMin + openingHeight2, dtl, wallLevel, hostWall)
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Extends the curve through GeometryMath.ExtendCurve, passing dtl, 2 and the top elevation Z.
    ''' It then trims or extends the result against the host wall with CurveIsOn and places a
    ''' structural beam on beamLevel. It returns Nothing when the type or the trimmed curve is
    ''' missing.
    ''' </summary>
    Private Function NewBeam(ByVal doc As Document, ByVal beamType As FamilySymbol, ByVal dCurve As Curve, ByVal Z As Double, ByVal dtl As Double, ByVal beamLevel As Level, hostWall As Wall) As ElementId
        If beamType Is Nothing Then
            Return Nothing
        End If
        Dim retBeama As FamilyInstance = Nothing

        Dim RetunElev As Curve = GeometryMath.ExtendCurve(dCurve, dtl, 2, Z)

        RetunElev = CurveIsOn(hostWall, RetunElev)
        If RetunElev Is Nothing Then
            Return Nothing
        End If


        Dim stru As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Beam
        ' Revit requires a FamilySymbol to be active before an instance of it can be placed.
        If Not beamType.IsActive Then
            beamType.Activate()
        End If


        retBeama = doc.Create.NewFamilyInstance(RetunElev, beamType, beamLevel, stru)
        If Not retBeama Is Nothing Then
            Dim para As Parameter = retBeama.get_Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
            If Not para Is Nothing AndAlso para.AsElementId() <> beamLevel.Id Then
                para.[Set](beamLevel.Id)
            End If

            ' With Z justification 0 (top in Revit's ZJustification), the curve's elevation is the
            ' beam top, which matches the Z that CreateGL passes. Extensions are zeroed so the
            ' beam spans exactly the trimmed curve.
            retBeama.get_Parameter(BuiltInParameter.Z_JUSTIFICATION).[Set](0)
            retBeama.get_Parameter(BuiltInParameter.Y_JUSTIFICATION).[Set](2)
            retBeama.get_Parameter(BuiltInParameter.START_EXTENSION).[Set](0)
            retBeama.get_Parameter(BuiltInParameter.END_EXTENSION).[Set](0)
            retBeama.get_Parameter(BuiltInParameter.YZ_JUSTIFICATION).[Set](0)
            Return retBeama.Id
        Else
            Return Nothing
        End If
    End Function



    ''' <summary>
    ''' Fits a beam curve to the host wall in 2D millimetre coordinates, taken from the wall's
    ''' location graphic. An arc is cut to its overlap with the wall. A line that leaves the wall is
    ''' cut to the overlap, and each end that was off the wall may then be pushed into a thick
    ''' adjoining wall. Curves that need no change come back as they are.
    ''' </summary>
    Private Function CurveIsOn(hostWall As Wall, c As Curve) As Curve


        Dim oldgraphy As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_uiapp.Application, hostWall)
        Dim olddpoint As New CadLib.PointDouble

        Dim olddpoint2 As New CadLib.PointDouble

        If TypeOf c Is Arc Then

            Dim cArc As Arc = CType(c, Arc)
            ' CadLib geometry works in millimetres, so feet are multiplied by 304.8 here and
            ' divided back when points return to XYZ.
            Dim dpArcCenter As New CadLib.PointDouble(cArc.Center.X * 304.8, cArc.Center.Y * 304.8)
            Dim dbRarc As Double = cArc.Radius * 304.8

            Dim dBegAngle As Double = 0
            Dim dEndAngle As Double = 0
            RevitCXConversionLib.TransformGraphy.TransAngle(cArc, dBegAngle, dEndAngle)
            Dim curveArc As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy1(dpArcCenter, dbRarc, dBegAngle, dEndAngle)
            Dim testCrossCurves As CadLib.GraphicsBlock = LayerObjectClass.GetCrossPartObj(oldgraphy, curveArc)
            ' An arc with no overlap at all, or one whose overlap has its full length, is returned
            ' unchanged.
            If testCrossCurves Is Nothing Then Return c
            If testCrossCurves.CalcLen.Equals(curveArc.CalcLen) = False Then
                testCrossCurves.GetBegEndPoint(olddpoint, olddpoint2)
                Dim bp As New XYZ(olddpoint.X / 304.8, olddpoint.Y / 304.8, cArc.Center.Z)
                Dim ep As New XYZ(olddpoint2.X / 304.8, olddpoint2.Y / 304.8, cArc.Center.Z)

                Dim newArc As Arc = GeometryClass.CreateArc(cArc.Center, cArc.Radius, bp, ep, 1)
                Return newArc
            Else
                Return c
            End If

        ElseIf TypeOf c Is Line Then
            Dim ln As Line = CType(c, Line)


            Dim lineP1 As New CadLib.PointDouble(CType(ln, Curve).GetEndPoint(0).X * 304.8, CType(ln, Curve).GetEndPoint(0).Y * 304.8)
            Dim lineP2 As New CadLib.PointDouble(CType(ln, Curve).GetEndPoint(1).X * 304.8, CType(ln, Curve).GetEndPoint(1).Y * 304.8)
            Dim lineCurve As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(lineP1, lineP2)

            oldgraphy.GetBegEndPoint(olddpoint, olddpoint2)
            ' If both line ends lie on the wall's location segment, the line is returned unchanged
            ' at the last Else.
            Dim bIswallLine As Boolean = ComponentMath.IsOnSect(lineP1, olddpoint, olddpoint2)
            Dim bIswallLine2 As Boolean = ComponentMath.IsOnSect(lineP2, olddpoint, olddpoint2)
            If bIswallLine = False OrElse bIswallLine2 = False Then
                Dim SPCurve As CadLib.GraphicsBlock = LayerObjectClass.GetCrossPartObj(lineCurve, oldgraphy)
                ' Trimming happens only when the line overhangs the wall by more than 1 mm in
                ' total. Example: a 1500 mm line with 1200 mm on the wall overhangs by 300 mm.
                ' nwBegPoint is set to the overlap end nearer the line's start.
                If lineCurve.CalcLen - SPCurve.CalcLen > 1 Then
                    Dim bp As New CadLib.PointDouble()
                    Dim ep As New CadLib.PointDouble()
                    Dim nwBegPoint As XYZ = New XYZ()
                    Dim nwEndPoint As XYZ = New XYZ()
                    SPCurve.GetBegEndPoint(bp, ep)
                    If ComponentMath.CalcDistance(bp, lineP1) > ComponentMath.CalcDistance(ep, lineP1) Then

                        nwBegPoint = New XYZ(ep.X / 304.8, ep.Y / 304.8, CType(ln, Curve).GetEndPoint(0).Z)
                        nwEndPoint = New XYZ(bp.X / 304.8, bp.Y / 304.8, ln.GetEndPoint(0).Z)
                    Else

                        nwEndPoint = New XYZ(ep.X / 304.8, ep.Y / 304.8, ln.GetEndPoint(0).Z)
                        nwBegPoint = New XYZ(bp.X / 304.8, bp.Y / 304.8, ln.GetEndPoint(0).Z)
                    End If

                    Dim bbfilter As BoundingBoxContainsPointFilter
                    Dim bbfilter2 As BoundingBoxContainsPointFilter
                    ' The search tolerance around each off-wall end is the whole overhang in feet,
                    ' so the same distance is used at both ends.
                    If bIswallLine = False Then bbfilter = New BoundingBoxContainsPointFilter(CType(c, Curve).GetEndPoint(0), (lineCurve.CalcLen - SPCurve.CalcLen) / 304.8)

                    If bIswallLine2 = False Then bbfilter2 = New BoundingBoxContainsPointFilter(CType(c, Curve).GetEndPoint(1), (lineCurve.CalcLen - SPCurve.CalcLen) / 304.8)

                    If Not bbfilter Is Nothing Then
                        Dim coll As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Wall)).WherePasses(bbfilter).ToElements()
                        For Each eles As Element In coll
                            If eles.Id.IntegerValue = hostWall.Id.IntegerValue Then
                                Continue For
                            End If
                            Dim w As Double = 0
                            If TypeOf eles Is Wall Then
                                w = CType(eles, Wall).Width * 304.8
                            End If
                            ' The host wall and walls thinner than 50.1 mm never influence the end
                            ' point.
                            If w < 50.1 Then Continue For
                            Dim aNewBlocks As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_uiapp.Application, eles, aNewBlocks)
                            If aNewBlocks Is Nothing Then
                                ' If the location graphic of an adjoining wall cannot be built,
                                ' the whole curve is rejected and NewBeam places no beam.
                                Return Nothing
                            End If
                            Dim areaCurveObj As CadLib.GraphicsBlock = LayerObjectClass.GetAreaObj(aNewBlocks, CInt(w / 2))
                            If areaCurveObj Is Nothing Then Continue For
                            Dim col As New Collection

                            Dim testvalue As Integer = ComponentMath.LineArea(lineCurve, areaCurveObj, col)

                            ' A LineArea result of 1 restores the original start point. A result
                            ' of 2 moves the start to whichever crossing point lies farthest from
                            ' the line's end, reaching as deep into the adjoining wall's
                            ' half-width band as it can.
                            If testvalue = 1 Then
                                nwBegPoint = CType(c, Curve).GetEndPoint(0)
                            ElseIf testvalue = 2 Then
                                Dim bp1 As New XYZ(CDbl(col(1)) / 304.8, CDbl(col(2)) / 304.8, CType(c, Curve).GetEndPoint(0).Z)
                                Dim ep1 As New XYZ(CDbl(col(3)) / 304.8, CDbl(col(4)) / 304.8, CType(c, Curve).GetEndPoint(0).Z)
                                If bp1.DistanceTo(CType(c, Curve).GetEndPoint(1)) > nwBegPoint.DistanceTo(CType(c, Curve).GetEndPoint(1)) Then
                                    nwBegPoint = bp1
                                End If
                                If ep1.DistanceTo(CType(c, Curve).GetEndPoint(1)) > nwBegPoint.DistanceTo(CType(c, Curve).GetEndPoint(1)) Then
                                    nwBegPoint = ep1
                                End If
                            End If

                        Next

                    End If

                    If Not bbfilter2 Is Nothing Then
                        Dim coll As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Wall)).WherePasses(bbfilter2).ToElements()
                        For Each eles As Element In coll
                            If eles.Id.IntegerValue = hostWall.Id.IntegerValue Then
                                Continue For
                            End If
                            Dim w As Double = 0
                            If TypeOf eles Is Wall Then
                                w = CType(eles, Wall).Width * 304.8
                            End If
                            If w < 50.1 Then Continue For
                            Dim aNewBlocks As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_uiapp.Application, eles, aNewBlocks)
                            If aNewBlocks Is Nothing Then
                                Return Nothing
                            End If
                            Dim areaCurveObj As CadLib.GraphicsBlock = LayerObjectClass.GetAreaObj(aNewBlocks, CInt(w / 2))
                            If areaCurveObj Is Nothing Then Continue For
                            Dim col As New Collection

                            Dim testvalue As Integer = ComponentMath.LineArea(lineCurve, areaCurveObj, col)

                            ' This mirrors the start-point logic: the end point is restored or
                            ' moved to the crossing point farthest from the line's start.
                            If testvalue = 1 Then
                                nwEndPoint = CType(c, Curve).GetEndPoint(1)
                            ElseIf testvalue = 2 Then
                                Dim bp1 As New XYZ(CDbl(col(1)) / 304.8, CDbl(col(2)) / 304.8, CType(c, Curve).GetEndPoint(0).Z)
                                Dim ep1 As New XYZ(CDbl(col(3)) / 304.8, CDbl(col(4)) / 304.8, CType(c, Curve).GetEndPoint(0).Z)
                                If bp1.DistanceTo(CType(c, Curve).GetEndPoint(0)) > nwEndPoint.DistanceTo(CType(c, Curve).GetEndPoint(0)) Then
                                    nwEndPoint = bp1
                                End If
                                If ep1.DistanceTo(CType(c, Curve).GetEndPoint(0)) > nwEndPoint.DistanceTo(CType(c, Curve).GetEndPoint(0)) Then
                                    nwEndPoint = ep1
                                End If
                            End If

                        Next

                    End If

                    Dim nline As Line = GeometryClass.CreateLine(
                   nwBegPoint, nwEndPoint)
                    Return nline
                Else
                    ' An overhang of 1 mm or less simply snaps the line to the overlap's
                    ' endpoints, each keeping its original end's Z.
                    SPCurve.GetBegEndPoint(olddpoint, olddpoint2)

                    Dim newstartPoint As New XYZ(olddpoint.X / 304.8, olddpoint.Y / 304.8, CType(ln, Curve).GetEndPoint(0).Z)
                    Dim newendPoint As New XYZ(olddpoint2.X / 304.8, olddpoint2.Y / 304.8, CType(ln, Curve).GetEndPoint(1).Z)
                    Dim newLine As Line = GeometryClass.CreateLine(
                      newstartPoint, newendPoint)
                    Return newLine
                End If
            Else
                Return c
            End If

        End If

        Return c

    End Function


    ''' <summary>
    ''' Makes sure the family named "过梁" is in the document, loading its .rfa from a folder next to
    ''' the executing assembly chosen by Revit's version number. It then reads the beam rules from
    ''' the Rule_beamGL table. Because loading opens its own transaction, this must be called with
    ''' no transaction open.
    ''' </summary>
    Private Function GetRule() As List(Of BeamGLRuleData)
        Dim dgbGjRules As New List(Of BeamGLRuleData)
        Dim collecter As FilteredElementCollector = Nothing
        Dim m_Doc As Document = doc
        Dim t_eles As IList(Of Element) = Nothing
        m_familyGL = Nothing
        collecter = New FilteredElementCollector(m_Doc)
        collecter.OfClass(GetType(Family))
        t_eles = collecter.ToElements()
        If Not t_eles Is Nothing AndAlso t_eles.Count <> 0 Then
            For Each eleobj As Element In t_eles
                Dim newFamily As Family = TryCast(eleobj, Family)
                If newFamily.Name = "过梁" Then
                    m_familyGL = newFamily
                    Exit For
                End If
            Next
        End If
        If m_familyGL Is Nothing Then
            Dim jiazhuangpath As String = Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "\中建路劲技术插件2015\构件库\" + doc.Application.VersionNumber + "\过梁.rfa"
            ' Dir returns an empty string when the file does not exist. In that case the user is
            ' told and an empty list comes back, so CreateGLByElemIds creates nothing.
            If Dir(jiazhuangpath, FileAttribute.Normal) = "" Then
                MsgBox("缺少过梁族文件，请确认", MsgBoxStyle.OkOnly, "")
                Return dgbGjRules
            End If
            Dim trloadFamily As New Transaction(doc, "加载过梁")
            trloadFamily.Start()
            doc.LoadFamily(jiazhuangpath, m_familyGL)
            trloadFamily.Commit()

        End If


        Dim datarows As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' Sorting by OpeningMin makes CreateGL's first-match search meet the smallest width range
        ' first.
        Dim sql As String = "Select * from Rule_beamGL Order By OpeningMin"
        Dim isResult As Boolean = g_db.QueryInterfacePara(sql, datarows, "QueryGlRule")
        ' A failed query returns the empty list, and the defaults below are not applied in that
        ' case.
        If Not isResult Then
            Return dgbGjRules
        End If
        For Each dr As DataRow In datarows.Tables(0).Rows

            Dim oGjRule As New BeamGLRuleData
            oGjRule.bCheck = True
            oGjRule.OpeningMin = dr("OpeningMin")
            oGjRule.OpeningMax = dr("OpeningMax")
            oGjRule.H = dr("H")
            oGjRule.DTL = dr("DTL")
            oGjRule.BeamFamily = m_familyGL
            oGjRule.pjType = dr("类型")
            oGjRule.gjUp = dr("上构件")
            oGjRule.gjDown = dr("下构件")
            oGjRule.fbGj = dr("附加过梁")
            oGjRule.guJ = dr("骨筋")
            oGjRule.gjType = dr("过梁类型")
            dgbGjRules.Add(oGjRule)
        Next
        ' The three default ranges apply only when the query succeeds with no rows: 0–1200 mm
        ' gives H 120, 1200–2100 gives H 150 and 2100–5000 gives H 180, each with DTL 250.
        If dgbGjRules Is Nothing OrElse dgbGjRules.Count = 0 Then
            dgbGjRules = New List(Of BeamGLRuleData)
            Dim oGjRule1 As New BeamGLRuleData
            Dim oGjRule2 As New BeamGLRuleData
            Dim oGjRule3 As New BeamGLRuleData
            oGjRule1.bCheck = True
            oGjRule1.OpeningMin = 0
            oGjRule1.OpeningMax = 1200
            oGjRule1.H = 120
            oGjRule1.DTL = 250
            oGjRule1.BeamFamily = m_familyGL

            oGjRule2.bCheck = True
            oGjRule2.OpeningMin = 1200
            oGjRule2.OpeningMax = 2100
            oGjRule2.H = 150
            oGjRule2.DTL = 250
            oGjRule2.BeamFamily = m_familyGL

            oGjRule3.bCheck = True
            oGjRule3.OpeningMin = 2100
            oGjRule3.OpeningMax = 5000
            oGjRule3.H = 180
            oGjRule3.DTL = 250
            oGjRule3.BeamFamily = m_familyGL


            dgbGjRules.Add(oGjRule1)
            dgbGjRules.Add(oGjRule2)
            dgbGjRules.Add(oGjRule3)
        End If
        Return dgbGjRules
    End Function


    ''' <summary>
    ''' Collects architectural and structural columns near both ends of each listed element's
    ''' location curve. Duplicates are removed across all elements, and each column then goes
    ''' through BeamToColumnClass.GetBeams and BeamToBeam with a 100 mm tolerance and typeStr.
    ''' Everything runs in one transaction.
    ''' </summary>
    Private Sub WallOnColumn(ElemIds As List(Of Integer), typeStr As String)
        Dim tr As New Transaction(doc, "墙上柱校核")
        tr.Start()
        Dim DelIds As New List(Of Integer)
        For Each eleid As Integer In ElemIds
            Dim doorEle As Element = doc.GetElement(New ElementId(eleid))
            Dim wallCurve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(doorEle)
            If wallCurve Is Nothing Then Continue For
            ' Curves of 200 mm (about 0.656 ft) or less, and elements without a location curve,
            ' are skipped.
            If wallCurve.Length <= 200 / 304.8 Then
                Continue For
            End If

            Dim newOffset As Double = 100 / 304.8

            ' ExtendCurve is called with +100 mm and −100 mm. Each end's search box covers the
            ' segment between the two results' matching end points, padded by 100 mm.
            Dim newWallCurve As Curve = GeometryMath.ExtendCurve(wallCurve, newOffset, 2, -9999)
            Dim newWallCurve2 As Curve = GeometryMath.ExtendCurve(wallCurve, -newOffset, 2, -9999)

            Dim bstartPoint As New BoundingBoxXYZ
            Dim bEndPoint As New BoundingBoxXYZ
            GeometryClass.SetBoundingBoxByCurve(
                                GeometryClass.CreateLine(
                                newWallCurve.GetEndPoint(0),
                                newWallCurve2.GetEndPoint(0)), 100 / 304.8, 100 / 304.8, bstartPoint, 1)
            GeometryClass.SetBoundingBoxByCurve(
                                 GeometryClass.CreateLine(
                                newWallCurve.GetEndPoint(1), newWallCurve2.GetEndPoint(1)), 100 / 304.8, 100 / 304.8, bEndPoint, 1)
            Dim bboxFilter = New BoundingBoxIntersectsFilter(New Outline(bstartPoint.Min, bstartPoint.Max))
            Dim bboxinsidefilter = New BoundingBoxIsInsideFilter(New Outline(bstartPoint.Min, bstartPoint.Max))

            ' A column is caught if its bounding box either crosses the end box or lies wholly
            ' inside it.
            Dim orFilter As New LogicalOrFilter(bboxFilter, bboxinsidefilter)


            Dim bbboxFilter = New BoundingBoxIntersectsFilter(New Outline(bEndPoint.Min, bEndPoint.Max))
            Dim bbboxinsidefilter = New BoundingBoxIsInsideFilter(New Outline(bEndPoint.Min, bEndPoint.Max))

            Dim orbFilter As New LogicalOrFilter(bbboxFilter, bbboxinsidefilter)
            Dim ListElems As List(Of Element) = CType(New FilteredElementCollector(doc) _
                           .OfClass(GetType(FamilyInstance)) _
                           .OfCategory(BuiltInCategory.OST_StructuralColumns) _
                           .WherePasses(orFilter).ToElements(), List(Of Element))
            Dim ListElems1 As List(Of Element) = CType(New FilteredElementCollector(doc) _
                           .OfClass(GetType(FamilyInstance)) _
                           .OfCategory(BuiltInCategory.OST_Columns) _
                           .WherePasses(orFilter).ToElements(), List(Of Element))
            ListElems.AddRange(ListElems1)

            Dim ListElems2 As List(Of Element) = CType(New FilteredElementCollector(doc) _
                        .OfClass(GetType(FamilyInstance)) _
                        .OfCategory(BuiltInCategory.OST_StructuralColumns) _
                        .WherePasses(orbFilter).ToElements(), List(Of Element))
            Dim ListElems3 As List(Of Element) = CType(New FilteredElementCollector(doc) _
                           .OfClass(GetType(FamilyInstance)) _
                           .OfCategory(BuiltInCategory.OST_Columns) _
                           .WherePasses(orbFilter).ToElements(), List(Of Element))
            ListElems2.AddRange(ListElems3)

            ' Ids go into DelIds only once, so a column shared by two elements is processed a
            ' single time.
            For Each eles As Element In ListElems
                If Not DelIds.Contains(eles.Id.IntegerValue) Then
                    DelIds.Add(eles.Id.IntegerValue)
                End If
            Next
            For Each ele As Element In ListElems2
                If Not DelIds.Contains(ele.Id.IntegerValue) Then
                    DelIds.Add(ele.Id.IntegerValue)
                End If
            Next
        Next
        For Each id As Integer In DelIds
            Dim colu As Element = doc.GetElement(New ElementId(id))
            Dim cols = BeamToColumnClass.GetBeams(doc, colu, Nothing, 100 / 304.8, typeStr)
            Call BeamToColumnClass.BeamToBeam(doc, cols, colu, 100 / 304.8, New List(Of CheckResult))
        Next
        tr.Commit()
    End Sub


    ''' <summary>
    ''' Revit uses this to identify the handler; an empty name is returned.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return ""
    End Function
End Class
