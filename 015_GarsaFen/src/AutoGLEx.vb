Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports System.IO
Imports System.Runtime.InteropServices

Imports RevitLibIxreVik
Imports RevitDevHelper
Imports System.Collections.ObjectModel

Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports NPOI.ss.Util

Imports Autodesk.Revit.UI.Events
Imports NPOI.HSSF.UserModel
Imports System.Collections.Concurrent
Imports GraphicsMathLib
Imports Autodesk.Windows
Imports WelreMex

Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList
Imports System.ComponentModel
Imports RevitCXConversionLib
Imports Autodesk.Revit.DB.Plumbing

Imports RevitGeometryLib
Public Class AutoGLEx
    Implements IExternalEventHandler

    Public BeamForm As AutoGLForm
    Public doc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_NewElemIds As New List(Of ElementId) '生成过梁id
    Public OldBeamIds As New List(Of ElementId) '已有梁id

    Public canCover As Boolean = False '是否可覆盖
    Public m_DelElemIds As New List(Of Integer) '删除的梁id
    Public isSave As Boolean = False

    Sub New()

    End Sub
    ''' <summary>
    ''' Runs on Revit's API thread when the form raises its external event. BeamForm must be
    ''' assigned before the event is raised. Each run resets the new-id list, the delete queue and
    ''' canCover, so results from an earlier run never carry over.
    ''' </summary>
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        m_app = app.Application
        ' The same handler also saves rules from the form. A save request only stores the rules
        ' and returns without touching the model.
        If isSave Then
            BeamForm.SetRule()

            isSave = False
            Return
        End If

        Dim openlist3 As New List(Of Element)
        Dim openlist4 As New List(Of Element)
        Dim openlist5 As New List(Of Element)
        m_NewElemIds.Clear()
        m_DelElemIds.Clear()
        canCover = False

        If BeamForm.m_bPickObject Then
            Dim openings As IList(Of Reference) = Nothing
            ' The form is minimized so the user can pick in the model view, then restored whether
            ' picking finishes or is cancelled.
            BeamForm.WindowState = FormWindowState.Minimized

            Try
                ' PickObjects throws when the user cancels, which ends the run with nothing
                ' changed.
                openings = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New OpeningSelectFilter(), "选择门窗洞")
            Catch ex As Exception
                BeamForm.WindowState = FormWindowState.Normal
                Return
            End Try
            BeamForm.WindowState = FormWindowState.Normal
            For Each re As Reference In openings
                Dim elem As Element = doc.GetElement(re.ElementId)
                ' Doors and windows go to the FamilyInstance path. Rectangular wall openings go to
                ' the Opening path. Other picked categories are dropped.
                If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                    openlist3.Add(elem)
                End If
                If elem.Category.Id.IntegerValue = BuiltInCategory.OST_ArcWallRectOpening OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_SWallRectOpening Then
                    openlist4.Add(elem)
                End If
            Next
        Else
            ' Only elements on the levels chosen in the form are collected, per level, through an
            ' ElementLevelFilter.
            For Each lev As Level In BeamForm.m_selectLevels
                Dim eleFilter As New ElementLevelFilter(lev.Id)
                Dim open2 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Doors)
                open2.WherePasses(eleFilter)
                Dim openElems1 As IList(Of Element) = open2.ToElements
                For Each openelem As Element In openElems1
                    openlist3.Add(openelem)
                Next

                Dim open1 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Windows)
                open1.WherePasses(eleFilter)
                Dim openElems2 As IList(Of Element) = open1.ToElements
                For Each openelem As Element In openElems2
                    openlist3.Add(openelem)
                Next
                Dim open3 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_ArcWallRectOpening)
                open3.WherePasses(eleFilter)
                Dim openElems3 As IList(Of Element) = open3.ToElements
                For Each openelem As Element In openElems3
                    openlist4.Add(openelem)
                Next


                Dim open4 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_SWallRectOpening)
                open4.WherePasses(eleFilter)
                Dim openElems4 As IList(Of Element) = open4.ToElements
                For Each openelem As Element In openElems4
                    openlist4.Add(openelem)
                Next
            Next

        End If

        ' Nothing to place ends the run before any transaction is opened.
        If openlist3.Count = 0 AndAlso openlist4.Count = 0 AndAlso openlist5.Count = 0 Then
            MsgBox("未获取到门窗洞数据。", MsgBoxStyle.OkOnly, "提示：")

            Return
        End If

        For Each beamName As String In GeometryClass.m_BeamClassNames

            ' Ids of existing beams, found by class name, are used later to limit the overlap
            ' search on curved walls.
            OldBeamIds.AddRange(GetRevitElementClass.GetElementIdByClassName(doc, beamName))
        Next
        For Each beamName As String In GeometryClass.m_BeamClassNames2

            OldBeamIds.AddRange(GetRevitElementClass.GetElementIdByClassName(doc, beamName))
        Next


        Dim NewWallIds As New List(Of Element)
        Dim trans As New Transaction(doc, "NewBeam")
        Dim gResult As New List(Of GLResult)
        Dim problemElemIds As New List(Of CheckResult)

        Dim GjFamilys As New List(Of String)
        Dim passWalls As New List(Of String)
        Dim fpl As New FormProgress()
        fpl.StartProgress("开始布置，请稍等...")
        Dim Iindex = 0
        Dim Itotal = openlist3.Count + openlist4.Count
        trans.Start()
        Try
        For Each OpenInstant As FamilyInstance In openlist3
            ' Progress is the 1-based position over the door, window and opening count. For
            ' example, the 3rd of 10 shows 30.
            fpl.SetProgressCPT("正在布置:构件ID:" & OpenInstant.Id.IntegerValue.ToString & "构件名称:" & OpenInstant.Name, (Iindex + 1) / Itotal * 100)
            Iindex = 1 + Iindex
            CreateGL(doc, OpenInstant, Nothing, AutoGLForm.m_BeamRuleList, GjFamilys, passWalls, problemElemIds)
        Next
        For Each Opening1 As Opening In openlist4
            fpl.SetProgressCPT("正在布置:构件ID:" & Opening1.Id.IntegerValue.ToString & "构件名称:" & Opening1.Name, (Iindex + 1) / Itotal * 100)
            Iindex = 1 + Iindex
            NewGLbyOpening(doc, Opening1, AutoGLForm.m_BeamRuleList, GjFamilys, passWalls, problemElemIds)
        Next
        For Each wall1 As Wall In openlist5
            fpl.SetProgressCPT("正在布置:构件ID:" & wall1.Id.IntegerValue.ToString & "构件名称:" & wall1.Name, (Iindex + 1) / Itotal * 100)
            Iindex = 1 + Iindex
            NewGLbyWall(doc, wall1, AutoGLForm.m_BeamRuleList, GjFamilys, problemElemIds)
        Next
        trans.Commit()
        Finally
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.RollBack()
            End If
            If Not fpl Is Nothing Then
                fpl.EndProgress()
            End If
        End Try

        ' Unjoining and deleting happen in a second transaction, after every beam is placed. Every
        ' overlap search during placement therefore still sees the old beams it is comparing
        ' against.
        trans.Start()
        For Each elid As ElementId In m_NewElemIds
            RevitVersionClass.UnjoinGeometry(doc, doc.GetElement(elid))
        Next
        For i As Integer = 0 To m_DelElemIds.Count - 1
            Dim myBeamId As ElementId = New ElementId(m_DelElemIds(i))
            ' Beams placed earlier in this run can later be found as overlapping beams by another
            ' opening's search and queued here. Skipping ids in m_NewElemIds keeps this run's own
            ' beams from being deleted.
            If Not m_NewElemIds.Contains(myBeamId) Then
                doc.Delete(myBeamId)
            End If
        Next
        trans.Commit()
        If problemElemIds.Count <> 0 Then
            Dim fq As New MisplacementForm
            fq.InitTreeView(app.ActiveUIDocument, problemElemIds)
            Dim hwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            fq.Show(System.Windows.Forms.Control.FromHandle(hwnd))
        End If
    End Sub
    Private Function IsHaveOld(ByVal doc As Document, ByVal V3D As View3D, ByVal opening As FamilyInstance) As Boolean
        Dim obb As BoundingBoxXYZ = opening.get_BoundingBox(V3D)
        Dim outlineobb As BoundingBoxXYZ = obb
        ' outlineobb refers to the same BoundingBoxXYZ object as obb, so the outline built from
        ' obb is already raised by 0.328 ft (about 100 mm).
        outlineobb.Min += New XYZ(0, 0, 0.328)
        outlineobb.Max += New XYZ(0, 0, 0.328)
        Dim BBFilter01 As New BoundingBoxIntersectsFilter(New Outline(obb.Min, obb.Max))
        Dim olds As ICollection(Of Element) = (New FilteredElementCollector(doc, (V3D.Id))).WherePasses(BBFilter01).ToElements
        Dim lines2 As List(Of Element) = New List(Of Element)
        For Each ele As Element In olds
            Dim elemType As String = RevitDBOClass.GetProperValue(ele, doc, "构件类型")
            If elemType = "过梁" OrElse elemType = "圈梁" Then
                lines2.Add(ele)
            End If
        Next
        For Each line2 As Element In lines2
            Dim c3lin As Curve = GeometryGraphy.GetLocationCurve(line2)
            Dim pt2 As XYZ = GeometryGraphy.GetLocationPoint(opening)
            pt2 = New XYZ(pt2.X, pt2.Y, (c3lin.GetEndPoint(0).Z + c3lin.GetEndPoint(1).Z) / 2)
            ' An existing lintel or ring beam counts when its curve passes over the opening's
            ' location point in plan, tested at the beam's own mid-height.
            If GeometryMath.PtOnCurve_2D(pt2, c3lin) Then
                Return True
            End If
        Next


        Return False
    End Function

    Public Sub CreateGL(ByVal doc As Document, ByVal opening As FamilyInstance, ByVal oCPt As XYZ, rules As List(Of BeamGLRuleData), ByRef gjDy As List(Of String), ByRef passWalls As List(Of String), Optional ByRef list As List(Of CheckResult) = Nothing)
        Dim hostWall As Wall = Nothing
        If TypeOf opening.Host Is Wall Then
            hostWall = opening.Host
        End If
        If hostWall Is Nothing Then Return
        Dim pp As New CheckResult
        ' Lintels are only placed in non-structural walls. A structural host is reported and the
        ' opening is skipped.
        If isStructWall(hostWall) Then
            pp.FunctionName = "布置过梁"
            pp.ElemID = opening.Id.ToString()
            pp.RoomID = hostWall.Id.ToString()
            pp.FailReason = "墙体非建筑墙"
            pp.ProcessingMode = "门窗洞依附墙体非建筑墙，请检查墙体构件类型后重新布置。"
            list.Add(pp)
            Return
        End If

        Dim Lev1 As Level = Nothing
        If hostWall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT) IsNot Nothing Then
            Dim levID As ElementId
            levID = hostWall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()
            Lev1 = CType(doc.GetElement(levID), Level)
        End If
        Dim wallcurve As Curve = GeometryGraphy.GetLocationCurve(hostWall)
        Dim d1 As Double = hostWall.Width
        Dim openingWidth As Double
        Dim openingHeight As Double
        GeometryClass.GetOpeningData(opening, openingWidth, openingHeight)
        For i As Integer = 0 To rules.Count - 1
            Dim rule As BeamGLRuleData = rules(i)
            ' Each rule accepts widths in the range (OpeningMin, OpeningMax], with both bounds
            ' shifted up by 0.0001 ft to absorb rounding. For example, with rules 0–900 and
            ' 900–1500, a 900 opening matches the first rule.
            Dim min As Double = GraphicsMathLib.Unit.CovertToYC(rule.OpeningMin) + 0.0001
            Dim max As Double = GraphicsMathLib.Unit.CovertToYC(rule.OpeningMax) + 0.0001
            ' Rules are tried in list order and the first checked rule that matches wins, because
            ' every outcome inside this block leaves the loop.
            If rule.bCheck AndAlso openingWidth > min AndAlso openingWidth <= max Then
                Dim maxH As Double = rule.H / 304.8
                Dim maxDtl As Double = rule.DTL / 304.8
                If oCPt Is Nothing Then
                    oCPt = GeometryClass.GetOpeningLocation2(doc, opening, wallcurve, openingHeight)
                End If
                Dim z1 As Double = oCPt.Z
                Dim Topz As Double = oCPt.Z
                Dim bDownFloor As Boolean = False
                Dim sCurve As Curve = Nothing
                If wallcurve.GetType() Is GetType(Line) Then
                    Dim dir As XYZ = CType(wallcurve, Line).Direction
                    ' The beam curve is centred on the opening and as long as its width. For
                    ' example, a 3 ft opening gives ends 1.5 ft either side of the centre.
                    Dim tempLine As Line = GeometryClass.CreateLine(oCPt - dir * openingWidth / 2, oCPt + dir * openingWidth / 2)
                    sCurve = tempLine

                    Dim offsetCurveBox As New BoundingBoxXYZ()
                    If AutoGLForm.m_bDownFloor Then
                        ' The search box must reach high enough to catch slabs the beam may be
                        ' stretched to. For example, maxH 200 mm with m_JL 300 gives 505 mm, and
                        ' BL mode with m_BL 0.5 gives 300 mm.
                        Dim curTopOff As Double = maxH + (AutoGLForm.m_JL + 5) / 304.8
                        If AutoGLForm.m_BLorJL = "BL" Then
                            curTopOff = maxH + maxH * AutoGLForm.m_BL
                        End If
                        GeometryClass.SetBoundingBoxByCurve(sCurve, hostWall.Width / 2, curTopOff, offsetCurveBox, 1)
                    Else
                        ' Without down-floor mode, the box only needs to find the wall and
                        ' overlapping beams just above the opening, so 20% of the beam height is
                        ' enough.
                        GeometryClass.SetBoundingBoxByCurve(sCurve, hostWall.Width / 2, maxH * 0.2, offsetCurveBox, 1)
                    End If

                    Dim walls As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, offsetCurveBox)
                    Dim bFind1 As Boolean = False
                    For Each w As Element In walls
                        ' The box must contain at least one non-structural wall for the beam to
                        ' sit on. Otherwise the opening is reported as out of wall range.
                        If Not isStructWall(w) Then
                            bFind1 = True
                            Exit For
                        End If
                    Next
                    If Not bFind1 Then

                        pp.FunctionName = "布置过梁"
                        pp.ElemID = opening.Id.ToString()
                        pp.RoomID = hostWall.Id.ToString()
                        pp.FailReason = "超出墙范围"
                        pp.ProcessingMode = "生成位置超出墙范围，不布置过梁。"
                        list.Add(pp)
                        Exit For
                    End If
                    Dim floorElemIds As IList(Of ElementId) = RevitLibIxreVik.RevitIntersectClass.GetElementIdByBoxAndCategory(doc, BuiltInCategory.OST_Floors, offsetCurveBox)
                    ' Without down-floor mode, any slab crossing the beam's own volume (half the
                    ' wall width by maxH) cancels the beam.
                    If Not AutoGLForm.m_bDownFloor Then
                        Dim outlineObb As Solid = GeometryClass.CreateSolidFormCurve(doc, sCurve, hostWall.Width / 2, maxH, New XYZ(0, 0, 1))
                        Dim softElems As IList(Of Element) = Nothing
                        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, outlineObb, softElems, floorElemIds)
                        If Not softElems Is Nothing AndAlso softElems.Count <> 0 Then

                            pp.FunctionName = "布置过梁"
                            pp.ElemID = softElems(0).Id.ToString()
                            pp.RoomID = hostWall.Id.ToString()
                            pp.FailReason = "过梁遇到板"
                            pp.ProcessingMode = "生成位置已布楼板，不再布置过梁。"
                            list.Add(pp)
                            Exit For
                        End If
                    Else
                        Dim foundSlab As Boolean = False
                        For Each elemId1 As ElementId In floorElemIds
                            Dim ele21 As Element = doc.GetElement(elemId1)
                            ' For model elements OwnerViewId is invalid, GetElement returns
                            ' Nothing, and get_BoundingBox(Nothing) yields the model-space box. A
                            ' slab with no box is skipped.
                            Dim bb21 As BoundingBoxXYZ = ele21.get_BoundingBox(doc.GetElement(ele21.OwnerViewId))
                            If bb21 Is Nothing Then
                                Continue For
                            End If
                            ' 0.0032808398950131233 ft is 1 mm. A slab whose underside is within 1
                            ' mm of the opening top, or below it, blocks the beam completely and
                            ' ends this opening.
                            If bb21.Min.Z - oCPt.Z <= 0.0032808398950131233 Then

                                pp.FunctionName = "布置过梁"
                                pp.ElemID = elemId1.IntegerValue.ToString()
                                pp.RoomID = hostWall.Id.ToString()
                                pp.FailReason = "过梁遇到板"
                                pp.ProcessingMode = "生成位置已布楼板，不再布置过梁。"
                                list.Add(pp)
                                foundSlab = True
                                Exit For
                            Else


                                ' In JL mode the allowed gap is m_JL millimetres. In BL mode it is
                                ' m_BL times the beam height. "过梁顶" measures the gap from the beam
                                ' top (opening top + maxH), otherwise from the opening top. JL
                                ' mode reads m_BeamLocation and BL mode reads m_BeamLocation1.
                                If AutoGLForm.m_BLorJL = "JL" Then
                                    If AutoGLForm.m_BeamLocation = "过梁顶" Then
                                        If bb21.Min.Z - (oCPt.Z + maxH) < AutoGLForm.m_JL / 304.8 AndAlso bb21.Min.Z - oCPt.Z > 0.0032808398950131233 Then
                                            bDownFloor = True
                                            ' Topz keeps the highest qualifying underside, so with
                                            ' several slabs in range the beam reaches the highest
                                            ' one.
                                            Topz = Math.Max(Topz, bb21.Min.Z)
                                        End If
                                    Else
                                        If bb21.Min.Z - (oCPt.Z) < AutoGLForm.m_JL / 304.8 AndAlso bb21.Min.Z - oCPt.Z > 0.0032808398950131233 Then
                                            bDownFloor = True
                                            Topz = Math.Max(Topz, bb21.Min.Z)
                                        End If
                                    End If

                                Else
                                    '百分比
                                    If AutoGLForm.m_BeamLocation1 = "过梁顶" Then
                                        If bb21.Min.Z - (oCPt.Z + maxH) < AutoGLForm.m_BL * maxH AndAlso bb21.Min.Z - oCPt.Z > 0.0032808398950131233 Then
                                            bDownFloor = True
                                            Topz = Math.Max(Topz, bb21.Min.Z)
                                        End If
                                    Else
                                        If bb21.Min.Z - (oCPt.Z) < AutoGLForm.m_BL * maxH AndAlso bb21.Min.Z - oCPt.Z > 0.0032808398950131233 Then
                                            bDownFloor = True
                                            Topz = Math.Max(Topz, bb21.Min.Z)
                                        End If
                                    End If
                                End If

                            End If
                        Next
                        If foundSlab Then
                            Return
                        End If
                    End If

                    '除墙外其他过梁
                    Dim selectElems1 As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_StructuralFraming, offsetCurveBox)
                    If Not AutoGLForm.m_bDownFloor Then
                        Dim foundGL As Boolean = False
                        For Each elem As Element In selectElems1
                            '验证梁和墙的范围
                            Dim curve1 As Curve = GeometryGraphy.GetLocationCurve(elem)
                            ' The existing beam's ends are dropped to the wall curve's start
                            ' elevation, so Intersect compares the two curves in plan regardless
                            ' of beam height.
                            Dim c1 As Curve = GeometryClass.CreateLine(New XYZ(curve1.GetEndPoint(0).X, curve1.GetEndPoint(0).Y, wallcurve.GetEndPoint(0).Z), New XYZ(curve1.GetEndPoint(1).X, curve1.GetEndPoint(1).Y, wallcurve.GetEndPoint(0).Z))
                            ' Only beams whose flattened curve compares as Equal, Subset or
                            ' Disjoint to the wall curve go on to the parallel test. All other
                            ' results are skipped.
                            If c1.Intersect(wallcurve) <> SetComparisonResult.Equal AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Disjoint AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Subset Then Continue For
                            Dim dir1 As XYZ = curve1.GetEndPoint(0) - curve1.GetEndPoint(1)
                            Dim dir2 As XYZ = sCurve.GetEndPoint(0) - sCurve.GetEndPoint(1)
                            ' A beam counts as a duplicate only when it is parallel or
                            ' anti-parallel to the new beam curve, within 0.001 rad of 0 or π.
                            If Math.Abs(dir1.AngleTo(dir2) - Math.PI) > 0.001 AndAlso Math.Abs(dir1.AngleTo(dir2)) >= 0.001 Then Continue For
                            ' With canCover, clashing beams are queued for deletion after
                            ' placement and the new beam is still placed. Without it, the first
                            ' clash is reported and the opening is abandoned.
                            If canCover Then
                                If Not m_DelElemIds.Contains(elem.Id.IntegerValue) Then
                                    m_DelElemIds.Add(elem.Id.IntegerValue)
                                End If
                            Else

                                pp.FunctionName = "布置过梁"
                                pp.ElemID = elem.Id.ToString()
                                pp.RoomID = hostWall.Id.ToString()
                                pp.FailReason = "重复布置过梁"
                                pp.ProcessingMode = "生成位置已布置梁，不再布置新过梁，请核查模型进行调整后重新布置。"
                                list.Add(pp)
                                foundGL = True
                                Exit For
                            End If

                        Next
                        If foundGL AndAlso Not canCover Then
                            Return
                        End If
                    Else
                        Dim foundGL As Boolean = False
                        For Each elem As Element In selectElems1
                            '验证梁和墙的范围
                            Dim curve1 As Curve = GeometryGraphy.GetLocationCurve(elem)
                            Dim c1 As Curve = GeometryClass.CreateLine(New XYZ(curve1.GetEndPoint(0).X, curve1.GetEndPoint(0).Y, wallcurve.GetEndPoint(0).Z), New XYZ(curve1.GetEndPoint(1).X, curve1.GetEndPoint(1).Y, wallcurve.GetEndPoint(0).Z))
                            If c1.Intersect(wallcurve) <> SetComparisonResult.Equal AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Disjoint AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Subset Then Continue For
                            Dim dir1 As XYZ = curve1.GetEndPoint(0) - curve1.GetEndPoint(1)
                            Dim dir2 As XYZ = sCurve.GetEndPoint(0) - sCurve.GetEndPoint(1)
                            If Math.Abs(dir1.AngleTo(dir2) - Math.PI) > 0.001 AndAlso Math.Abs(dir1.AngleTo(dir2)) >= 0.001 Then Continue For

                            Dim solidlist As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, elem)

                            If solidlist IsNot Nothing AndAlso solidlist.Count > 0 Then

                                Dim oldBeamSolid As Solid = solidlist(0)
                                ' Solid.GetBoundingBox is local to its Transform. Adding the
                                ' origin's Z converts Min.Z to model elevation, assuming the
                                ' transform is an unrotated translation.
                                Dim oldTopZ As Double = oldBeamSolid.GetBoundingBox.Min.Z + oldBeamSolid.GetBoundingBox.Transform.Origin.Z
                                ' An existing beam at or below the opening top (within 1 mm) is
                                ' treated as a duplicate. Higher beams within the gap are instead
                                ' treated like slabs and may raise Topz.
                                If oldTopZ - oCPt.Z <= 0.0032808398950131233 Then
                                    If canCover Then
                                        If Not m_DelElemIds.Contains(elem.Id.IntegerValue) Then
                                            m_DelElemIds.Add(elem.Id.IntegerValue)
                                        End If
                                    Else

                                        pp.FunctionName = "布置过梁"
                                        pp.ElemID = elem.Id.ToString()
                                        pp.RoomID = hostWall.Id.ToString()
                                        pp.FailReason = "重复布置过梁"
                                        pp.ProcessingMode = "生成位置已布置梁，不再布置新过梁，请核查模型进行调整后重新布置。"
                                        list.Add(pp)
                                        foundGL = True
                                        Exit For
                                    End If

                                Else

                                    If AutoGLForm.m_BLorJL = "JL" Then
                                        If AutoGLForm.m_BeamLocation = "过梁顶" Then
                                            If oldTopZ - (oCPt.Z + maxH) < AutoGLForm.m_JL / 304.8 AndAlso oldTopZ - oCPt.Z > 0.0032808398950131233 Then
                                                bDownFloor = True
                                                Topz = Math.Max(Topz, oldTopZ)
                                            End If
                                        Else
                                            If oldTopZ - (oCPt.Z) < AutoGLForm.m_JL / 304.8 AndAlso oldTopZ - oCPt.Z > 0.0032808398950131233 Then
                                                bDownFloor = True
                                                Topz = Math.Max(Topz, oldTopZ)
                                            End If
                                        End If

                                    Else
                                        '百分比
                                        If AutoGLForm.m_BeamLocation1 = "过梁顶" Then
                                            If oldTopZ - (oCPt.Z + maxH) < AutoGLForm.m_BL * maxH AndAlso oldTopZ - oCPt.Z > 0.0032808398950131233 Then
                                                bDownFloor = True
                                                Topz = Math.Max(Topz, oldTopZ)
                                            End If
                                        Else
                                            If oldTopZ - (oCPt.Z) < AutoGLForm.m_BL * maxH AndAlso oldTopZ - oCPt.Z > 0.0032808398950131233 Then
                                                bDownFloor = True
                                                Topz = Math.Max(Topz, oldTopZ)
                                            End If
                                        End If
                                    End If


                                End If
                            End If

                        Next
                        If foundGL AndAlso Not canCover Then
                            Return
                        End If
                    End If
                ElseIf wallcurve.GetType() Is GetType(Arc) Then
                    Dim normal As XYZ = New XYZ(1, 0, 0)
                    Dim normal2 As XYZ = New XYZ(0, 1, 0)
                    Dim wallArc As Arc = CType(wallcurve, Arc)
                    Dim centralPt As XYZ = New XYZ(oCPt.X, oCPt.Y, wallArc.Center.Z)
                    Dim dir As XYZ = centralPt - wallArc.Center
                    Dim angTo As Double = dir.AngleTo(normal)
                    ' AngleTo returns 0..π, so directions below the X axis are mapped to π..2π to
                    ' give a full polar angle from +X.
                    If dir.Y < 0 Then
                        angTo = Math.PI * 2 - angTo
                    End If
                    ' Half the opening width divided by the radius gives the half-angle of an arc
                    ' of the same length. For example, a 1.2 m opening on a 6 m radius spans ±0.1
                    ' rad around the centre angle.
                    Dim ang As Double = openingWidth / 2 / wallArc.Radius
                    Dim newarc As Arc = Arc.Create(wallArc.Center, wallArc.Radius, angTo - ang, angTo + ang, normal, normal2)
                    sCurve = newarc
                End If
                ' When a slab or beam qualified, the beam is stretched to meet it. For example,
                ' with the opening top at 2100, a slab underside at 2400, maxH 200 and m_JL 150
                ' measured from the beam top: 2400 − 2300 = 100 < 150, so the height becomes 300
                ' and the top sits at 2400.
                If AutoGLForm.m_bDownFloor AndAlso bDownFloor Then
                    maxH = Topz - oCPt.Z
                End If
                ' The beam type is sized to the host wall's width and the final height, so a
                ' stretched beam gets its own taller type.
                Dim beamType As FamilySymbol = GeometryClass.NewBeamType(doc, "CX过梁", "GL", hostWall.Width, maxH, False)
                ' If no type can be made, the next rule is tried, and no failure is recorded for
                ' this.
                If beamType Is Nothing Then Continue For
                RevitDBOClass.AddProperty(beamType, RevitDBOClass.GetEntity("过梁", doc, Nothing, ""))

                Dim newBeamId As ElementId
                If AutoGLForm.m_bDownFloor AndAlso bDownFloor Then
                    newBeamId = NewBeam(doc, beamType, sCurve, Topz, maxDtl, Lev1, hostWall)
                Else
                    newBeamId = NewBeam(doc, beamType, sCurve, z1 + maxH, maxDtl, Lev1, hostWall)
                End If

                If Not newBeamId Is Nothing Then
                    m_NewElemIds.Add(newBeamId)
                End If

                Exit For
            End If
            ' A failure is only recorded when the last rule is reached without a match. Every
            ' successful or rejected match exits the loop before this check, so each opening gets
            ' at most one width record.
            If i = rules.Count - 1 Then
                pp.FunctionName = "布置过梁"
                pp.ElemID = opening.Id.ToString()
                pp.RoomID = hostWall.Id.ToString()
                pp.FailReason = "洞口宽不满足条件"
                pp.ProcessingMode = "门窗洞口尺寸不满足规则设置条件，请核实规则条件后重新布置。"
                list.Add(pp)
            End If
        Next


    End Sub

    Private Sub NewGLbyOpening(ByVal doc As Document, ByVal opening As Opening, rules As List(Of BeamGLRuleData), ByRef gjDy As List(Of String), ByRef passWalls As List(Of String), ByRef list2 As List(Of CheckResult))

        Dim hostWall As Wall = Nothing
        If TypeOf opening.Host Is Wall Then
            hostWall = opening.Host
        End If
        If hostWall Is Nothing Then Return

        Dim pp As New CheckResult
        If isStructWall(hostWall) Then
            pp.FunctionName = "布置过梁"
            pp.ElemID = opening.Id.ToString()
            pp.RoomID = hostWall.Id.ToString()
            pp.FailReason = "墙体非建筑墙"
            pp.ProcessingMode = "门窗洞依附墙体非建筑墙，请检查墙体构件类型后重新布置。"
            list2.Add(pp)
            Return
        End If
        Dim Lev1 As Level = Nothing
        If hostWall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT) IsNot Nothing Then
            Dim levID As ElementId
            levID = hostWall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()
            Lev1 = CType(doc.GetElement(levID), Level)
        End If
        Dim wallcurve As Curve = GeometryGraphy.GetLocationCurve(hostWall)
        Dim pwCurve As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(doc, m_app, opening, 1)
        ' Only a four-edged outline can be split into two cross-wall edges and two along-wall
        ' edges. Any other shape is silently skipped.
        If pwCurve Is Nothing OrElse pwCurve.Size <> 4 Then Return

        Dim pfaceArr As New List(Of Curve)
        Dim pfaceArr1 As New List(Of Curve)
        For i As Integer = 0 To pwCurve.Size - 1
            ' Edges matching the wall thickness within 0.01 ft (about 3 mm) run across the wall.
            ' The other two run along the wall and give the opening width.
            If Math.Abs(pwCurve(i).AsCurve.Length - hostWall.Width) < 0.01 Then
                pfaceArr.Add(pwCurve(i).AsCurve)
            Else
                pfaceArr1.Add(pwCurve(i).AsCurve)
            End If
        Next
        If pfaceArr.Count <> 2 OrElse pfaceArr1.Count <> 2 Then Return
        ' The width is the mean of the two along-wall edges. For example, edges of 3.0 and 3.0
        ' with a wall width of 0.66 give d1 = 3.0.
        Dim d1 As Double = (pfaceArr1(0).Length + pfaceArr1(1).Length) / 2
        For i As Integer = 0 To rules.Count - 1
            Dim rule As BeamGLRuleData = rules(i)
            Dim min As Double = GraphicsMathLib.Unit.CovertToYC(rule.OpeningMin) + 0.0001
            Dim max As Double = GraphicsMathLib.Unit.CovertToYC(rule.OpeningMax) + 0.0001
            If rule.bCheck AndAlso d1 > min AndAlso d1 <= max Then
                ' The midpoints of the two cross-wall edges mark the opening's two sides, so their
                ' midpoint is the opening centre.
                Dim oldStartPt = GeometryGraphy.GetCenterPtForCurve(pfaceArr(0))
                Dim oldEndPt = GeometryGraphy.GetCenterPtForCurve(pfaceArr(1))
                Dim sCurve As Curve = Nothing
                Dim oldCPt As XYZ = Nothing
                If wallcurve.GetType() Is GetType(Line) Then
                    Dim line1 = GeometryClass.CreateLine(oldStartPt, oldEndPt)
                    Dim d2 As XYZ = CType(wallcurve, Line).Direction
                    oldCPt = GeometryGraphy.GetCenterPtForCurve(line1)
                    Dim tempLine As Line = GeometryClass.CreateLine(oldCPt - d2 * line1.Length / 2, oldCPt + d2 * line1.Length / 2)
                    sCurve = tempLine
                ElseIf wallcurve.GetType() Is GetType(Arc) Then
                    Dim wallArc As Arc = CType(wallcurve, Arc)
                    Dim pt As XYZ = New XYZ(wallArc.Center.X, wallArc.Center.Y, oldStartPt.Z)

                    Dim arc0 As Arc = GeometryClass.CreateArc(pt, wallArc.Radius, oldStartPt, oldEndPt, 1)
                    ' Both arc directions between the same two points are tried. The one whose
                    ' length matches the opening width within 0.01 ft is the real opening arc.
                    If Math.Abs(GeometryClass.CreateArc(pt, wallArc.Radius, oldStartPt, oldEndPt, 1).Length - d1) < 0.01 Then
                        arc0 = GeometryClass.CreateArc(pt, wallArc.Radius, oldStartPt, oldEndPt, 1)
                        oldCPt = GeometryGraphy.GetCenterPtForCurve(arc0)
                    ElseIf Math.Abs(GeometryClass.CreateArc(pt, wallArc.Radius, oldStartPt, oldEndPt, -1).Length - d1) < 0.01 Then
                        arc0 = GeometryClass.CreateArc(pt, wallArc.Radius, oldStartPt, oldEndPt, -1)
                        oldCPt = GeometryGraphy.GetCenterPtForCurve(arc0)
                    End If
                    Dim normal As XYZ = New XYZ(1, 0, 0)
                    Dim normal2 As XYZ = New XYZ(0, 1, 0)

                    Dim centralPt As XYZ = New XYZ(oldCPt.X, oldCPt.Y, wallArc.Center.Z)
                    Dim dir As XYZ = centralPt - wallArc.Center
                    Dim angTo As Double = dir.AngleTo(normal)
                    If dir.Y < 0 Then
                        angTo = Math.PI * 2 - angTo
                    End If
                    Dim ang As Double = d1 / 2 / wallArc.Radius

                    Dim newarc As Arc = Arc.Create(pt, wallArc.Radius, angTo - ang, angTo + ang, normal, normal2)
                    sCurve = newarc
                End If
                ' The beam is placed at the opening's outline elevation plus the beam height.
                Dim ostartZ = oldCPt.Z '开启标高
                Dim maxH As Double = rule.H / 304.8
                Dim maxDtl As Double = rule.DTL / 304.8
                Dim Topz As Double = oldCPt.Z
                Dim bDownFloor As Boolean = False
                If wallcurve.GetType() Is GetType(Line) Then
                    Dim dir As XYZ = CType(wallcurve, Line).Direction
                    Dim tempLine As Line = GeometryClass.CreateLine(oldCPt - dir * d1 / 2, oldCPt + dir * d1 / 2)
                    sCurve = tempLine

                    Dim offsetCurveBox As New BoundingBoxXYZ()
                    If AutoGLForm.m_bDownFloor Then
                        Dim curTopOff As Double = maxH + (AutoGLForm.m_JL + 5) / 304.8
                        If AutoGLForm.m_BLorJL = "BL" Then
                            curTopOff = maxH + maxH * AutoGLForm.m_BL
                        End If
                        GeometryClass.SetBoundingBoxByCurve(sCurve, hostWall.Width / 2, curTopOff, offsetCurveBox, 1)
                    Else
                        GeometryClass.SetBoundingBoxByCurve(sCurve, hostWall.Width / 2, maxH * 0.2, offsetCurveBox, 1)
                    End If

                    Dim walls As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, offsetCurveBox)
                    Dim bFind1 As Boolean = False
                    For Each w As Element In walls
                        If Not isStructWall(w) Then
                            bFind1 = True
                            Exit For
                        End If
                    Next
                    If Not bFind1 Then

                        pp.FunctionName = "布置过梁"
                        pp.ElemID = opening.Id.ToString()
                        pp.RoomID = hostWall.Id.ToString()
                        pp.FailReason = "超出墙范围"
                        pp.ProcessingMode = "生成位置超出砌体墙范围，不布置过梁。"
                        list2.Add(pp)
                        Exit For
                    End If
                    Dim floorElemIds As IList(Of ElementId) = RevitLibIxreVik.RevitIntersectClass.GetElementIdByBoxAndCategory(doc, BuiltInCategory.OST_Floors, offsetCurveBox)
                    If Not AutoGLForm.m_bDownFloor Then
                        Dim outlineObb As Solid = GeometryClass.CreateSolidFormCurve(doc, sCurve, hostWall.Width / 2, maxH, New XYZ(0, 0, 1))
                        Dim softElems As IList(Of Element) = Nothing
                        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, outlineObb, softElems, floorElemIds)
                        If Not softElems Is Nothing AndAlso softElems.Count <> 0 Then

                            pp.FunctionName = "布置过梁"
                            pp.ElemID = softElems(0).Id.ToString()
                            pp.RoomID = hostWall.Id.ToString()
                            pp.FailReason = "过梁遇到板"
                            pp.ProcessingMode = "生成位置已布楼板，不再布置过梁。"
                            list2.Add(pp)
                            Exit For
                        End If
                    Else
                        Dim foundSlab As Boolean = False
                        For Each elemId1 As ElementId In floorElemIds
                            Dim ele21 As Element = doc.GetElement(elemId1)
                            Dim bb21 As BoundingBoxXYZ = ele21.get_BoundingBox(doc.GetElement(ele21.OwnerViewId))
                            If bb21 Is Nothing Then
                                Continue For
                            End If
                            If bb21.Min.Z - oldCPt.Z <= 0.0032808398950131233 Then
                                If canCover Then
                                    If Not m_DelElemIds.Contains(ele21.Id.IntegerValue) Then
                                        m_DelElemIds.Add(ele21.Id.IntegerValue)
                                    End If
                                Else

                                    pp.FunctionName = "布置过梁"
                                    pp.ElemID = elemId1.IntegerValue.ToString()
                                    pp.RoomID = hostWall.Id.ToString()
                                    pp.FailReason = "过梁遇到板"
                                    pp.ProcessingMode = "生成位置已布楼板，不再布置过梁。"
                                    list2.Add(pp)
                                    foundSlab = True
                                    Exit For
                                End If
                            Else
                                If AutoGLForm.m_BLorJL = "JL" Then
                                    If AutoGLForm.m_BeamLocation = "过梁顶" Then
                                        If bb21.Min.Z - (oldCPt.Z + maxH) < AutoGLForm.m_JL / 304.8 AndAlso bb21.Min.Z - oldCPt.Z > 0.0032808398950131233 Then
                                            bDownFloor = True
                                            Topz = Math.Max(Topz, bb21.Min.Z)
                                        End If
                                    Else
                                        If bb21.Min.Z - (oldCPt.Z) < AutoGLForm.m_JL / 304.8 AndAlso bb21.Min.Z - oldCPt.Z > 0.0032808398950131233 Then
                                            bDownFloor = True
                                            Topz = Math.Max(Topz, bb21.Min.Z)
                                        End If
                                    End If

                                Else
                                    '百分比
                                    If AutoGLForm.m_BeamLocation1 = "过梁顶" Then
                                        If bb21.Min.Z - (oldCPt.Z + maxH) < AutoGLForm.m_BL * maxH AndAlso bb21.Min.Z - oldCPt.Z > 0.0032808398950131233 Then
                                            bDownFloor = True
                                            Topz = Math.Max(Topz, bb21.Min.Z)
                                        End If
                                    Else
                                        If bb21.Min.Z - (oldCPt.Z) < AutoGLForm.m_BL * maxH AndAlso bb21.Min.Z - oldCPt.Z > 0.0032808398950131233 Then
                                            bDownFloor = True
                                            Topz = Math.Max(Topz, bb21.Min.Z)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        If foundSlab AndAlso Not canCover Then
                            Return
                        End If
                    End If
                    '除墙外其他过梁
                    Dim selectElems1 As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_StructuralFraming, offsetCurveBox)
                    If Not AutoGLForm.m_bDownFloor Then
                        Dim foundGL As Boolean = False
                        For Each elem As Element In selectElems1
                            '验证梁和墙的范围
                            Dim curve1 As Curve = GeometryGraphy.GetLocationCurve(elem)
                            Dim c1 As Curve = GeometryClass.CreateLine(New XYZ(curve1.GetEndPoint(0).X, curve1.GetEndPoint(0).Y, wallcurve.GetEndPoint(0).Z), New XYZ(curve1.GetEndPoint(1).X, curve1.GetEndPoint(1).Y, wallcurve.GetEndPoint(0).Z))
                            If c1.Intersect(wallcurve) <> SetComparisonResult.Equal AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Disjoint AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Subset Then Continue For
                            Dim dir1 As XYZ = curve1.GetEndPoint(0) - curve1.GetEndPoint(1)
                            Dim dir2 As XYZ = sCurve.GetEndPoint(0) - sCurve.GetEndPoint(1)
                            If Math.Abs(dir1.AngleTo(dir2) - Math.PI) > 0.001 AndAlso Math.Abs(dir1.AngleTo(dir2)) >= 0.001 Then Continue For
                            If canCover Then
                                If Not m_DelElemIds.Contains(elem.Id.IntegerValue) Then
                                    m_DelElemIds.Add(elem.Id.IntegerValue)
                                End If
                            Else

                                pp.FunctionName = "布置过梁"
                                pp.ElemID = elem.Id.ToString()
                                pp.RoomID = hostWall.Id.ToString()
                                pp.FailReason = "重复布置过梁"
                                pp.ProcessingMode = "生成位置已布置梁，不再布置新过梁，请核查模型进行调整后重新布置。"
                                list2.Add(pp)
                                foundGL = True
                                Exit For
                            End If

                        Next
                        If foundGL AndAlso Not canCover Then
                            Return
                        End If
                    Else
                        Dim foundGL As Boolean = False
                        For Each elem As Element In selectElems1
                            '验证梁和墙的范围
                            Dim curve1 As Curve = GeometryGraphy.GetLocationCurve(elem)
                            Dim c1 As Curve = GeometryClass.CreateLine(New XYZ(curve1.GetEndPoint(0).X, curve1.GetEndPoint(0).Y, wallcurve.GetEndPoint(0).Z), New XYZ(curve1.GetEndPoint(1).X, curve1.GetEndPoint(1).Y, wallcurve.GetEndPoint(0).Z))
                            If c1.Intersect(wallcurve) <> SetComparisonResult.Equal AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Disjoint AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Subset Then Continue For
                            Dim dir1 As XYZ = curve1.GetEndPoint(0) - curve1.GetEndPoint(1)
                            Dim dir2 As XYZ = sCurve.GetEndPoint(0) - sCurve.GetEndPoint(1)
                            If Math.Abs(dir1.AngleTo(dir2) - Math.PI) > 0.001 AndAlso Math.Abs(dir1.AngleTo(dir2)) >= 0.001 Then Continue For

                            Dim solidlist As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, elem)

                            If solidlist IsNot Nothing AndAlso solidlist.Count > 0 Then

                                Dim oldBeamSolid As Solid = solidlist(0)
                                Dim oldTopZ As Double = oldBeamSolid.GetBoundingBox.Min.Z + oldBeamSolid.GetBoundingBox.Transform.Origin.Z
                                If oldTopZ - oldCPt.Z <= 0.0032808398950131233 Then
                                    If canCover Then
                                        If Not m_DelElemIds.Contains(elem.Id.IntegerValue) Then
                                            m_DelElemIds.Add(elem.Id.IntegerValue)
                                        End If
                                    Else

                                        pp.FunctionName = "布置过梁"
                                        pp.ElemID = elem.Id.ToString()
                                        pp.RoomID = hostWall.Id.ToString()
                                        pp.FailReason = "重复布置过梁"
                                        pp.ProcessingMode = "生成位置已布置梁，不再布置新过梁，请核查模型进行调整后重新布置。"
                                        list2.Add(pp)
                                        foundGL = True
                                        Exit For
                                    End If

                                Else

                                    If AutoGLForm.m_BLorJL = "JL" Then
                                        If AutoGLForm.m_BeamLocation = "过梁顶" Then
                                            If oldTopZ - (oldCPt.Z + maxH) < AutoGLForm.m_JL / 304.8 AndAlso oldTopZ - oldCPt.Z > 0.0032808398950131233 Then
                                                bDownFloor = True
                                                Topz = Math.Max(Topz, oldTopZ)
                                            End If
                                        Else
                                            If oldTopZ - (oldCPt.Z) < AutoGLForm.m_JL / 304.8 AndAlso oldTopZ - oldCPt.Z > 0.0032808398950131233 Then
                                                bDownFloor = True
                                                Topz = Math.Max(Topz, oldTopZ)
                                            End If
                                        End If

                                    Else
                                        '百分比
                                        If AutoGLForm.m_BeamLocation1 = "过梁顶" Then
                                            If oldTopZ - (oldCPt.Z + maxH) < AutoGLForm.m_BL * maxH AndAlso oldTopZ - oldCPt.Z > 0.0032808398950131233 Then
                                                bDownFloor = True
                                                Topz = Math.Max(Topz, oldTopZ)
                                            End If
                                        Else
                                            If oldTopZ - (oldCPt.Z) < AutoGLForm.m_BL * maxH AndAlso oldTopZ - oldCPt.Z > 0.0032808398950131233 Then
                                                bDownFloor = True
                                                Topz = Math.Max(Topz, oldTopZ)
                                            End If
                                        End If
                                    End If

                                End If
                            End If

                        Next
                        If foundGL AndAlso Not canCover Then
                            Return
                        End If
                    End If

                ElseIf wallcurve.GetType() Is GetType(Arc) Then
                    Dim normal As XYZ = New XYZ(1, 0, 0)
                    Dim normal2 As XYZ = New XYZ(0, 1, 0)
                    Dim wallArc As Arc = CType(wallcurve, Arc)
                    Dim centralPt As XYZ = New XYZ(oldCPt.X, oldCPt.Y, wallArc.Center.Z)
                    Dim dir As XYZ = centralPt - wallArc.Center
                    Dim angTo As Double = dir.AngleTo(normal)
                    If dir.Y < 0 Then
                        angTo = Math.PI * 2 - angTo
                    End If
                    Dim ang As Double = d1 / 2 / wallArc.Radius
                    Dim newarc As Arc = Arc.Create(wallArc.Center, wallArc.Radius, angTo - ang, angTo + ang, normal, normal2)
                    sCurve = newarc
                End If
                If AutoGLForm.m_bDownFloor AndAlso bDownFloor Then
                    maxH = Topz - oldCPt.Z
                End If
                Dim beamType As FamilySymbol = GeometryClass.NewBeamType(doc, "CX过梁", "GL", hostWall.Width, maxH, False)
                If beamType Is Nothing Then Continue For
                RevitDBOClass.AddProperty(beamType, RevitDBOClass.GetEntity("过梁", doc, Nothing, ""))

                Dim newBeamId As ElementId
                If AutoGLForm.m_bDownFloor AndAlso bDownFloor Then
                    newBeamId = NewBeam(doc, beamType, sCurve, Topz, maxDtl, Lev1, hostWall)
                Else
                    newBeamId = NewBeam(doc, beamType, sCurve, ostartZ + maxH, maxDtl, Lev1, hostWall)
                End If
                If Not newBeamId Is Nothing Then
                    m_NewElemIds.Add(newBeamId)
                End If

                Exit For
            End If
            If i = rules.Count - 1 Then
                pp.FunctionName = "布置过梁"
                pp.ElemID = opening.Id.ToString()
                pp.RoomID = hostWall.Id.ToString()
                pp.FailReason = "洞口宽不满足条件"
                pp.ProcessingMode = "门窗洞口尺寸不满足规则设置条件，请核实规则条件后重新布置。"
                list2.Add(pp)
            End If
        Next
    End Sub
    Private Sub NewGLbyWall(ByVal doc As Document, ByVal wall As Wall, rules As List(Of BeamGLRuleData), ByRef gjDy As List(Of String), ByRef list2 As List(Of CheckResult))
        If wall Is Nothing Then Return
        Dim pp As New CheckResult

        Dim Lev1 As Level = Nothing
        ' The wall's top is computed as level elevation + unconnected height + base offset, and
        ' the beam runs along the whole wall at that height.
        Dim d5 As Double = wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
        Dim d6 As Double = wall.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
        '所在楼层标高
        If wall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT) IsNot Nothing Then
            Dim levID As ElementId
            levID = wall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()
            Lev1 = CType(doc.GetElement(levID), Level)
        End If
        Dim wallcurve As Curve = GeometryGraphy.GetLocationCurve(wall)
        Dim hostwall As Wall = GetHostWall(doc, wall, wallcurve)
        If hostwall Is Nothing Then
            pp.FunctionName = "布置过梁"
            pp.ElemID = wall.Id.ToString()
            pp.RoomID = wall.Id.ToString()
            pp.FailReason = "墙体非建筑墙"
            pp.ProcessingMode = "门窗洞依附墙体非建筑墙，请检查墙体构件类型后重新布置。"
            list2.Add(pp)
            Return
        End If
        Dim d1 As Double = hostwall.Width
        Dim d2 As Double
        ' Here the wall length, not an opening width, is what the rules are matched against.
        d2 = wallcurve.Length
        For i As Integer = 0 To rules.Count - 1
            Dim rule As BeamGLRuleData = rules(i)
            Dim min As Double = GraphicsMathLib.Unit.CovertToYC(rule.OpeningMin) + 0.0001
            Dim max As Double = GraphicsMathLib.Unit.CovertToYC(rule.OpeningMax) + 0.0001
            If rule.bCheck AndAlso d2 > min AndAlso d2 <= max Then
                Dim sCurve As Curve = wallcurve
                Dim d3 As Double = Lev1.Elevation + d5 + d6
                Dim maxH As Double = rule.H / 304.8
                Dim maxDtl As Double = rule.DTL / 304.8
                If sCurve.GetType() Is GetType(Line) Then
                    Dim offsetCurveBox As New BoundingBoxXYZ()
                    Dim crossWall As Curve = GeometryMath.CurveVerticalToZ(sCurve, d3)
                    GeometryClass.SetBoundingBoxByCurve(crossWall, wall.Width / 2, maxH, offsetCurveBox, 1)

                    Dim beamElems As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_StructuralFraming, offsetCurveBox)
                    Dim foundGL As Boolean = False
                    Dim walls As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, offsetCurveBox)
                    Dim bFind1 As Boolean = False
                    For Each w As Element In walls
                        Dim wallType As String = RevitDBOClass.GetPropertyValue(w, "构件类型", doc)
                        If Not isStructWall(wall) Then
                            bFind1 = True
                            Exit For
                        End If
                    Next
                    If Not bFind1 Then
                        pp.FunctionName = "布置过梁"
                        pp.ElemID = wall.Id.ToString()
                        pp.RoomID = wall.Id.ToString()
                        pp.FailReason = "超出墙范围"
                        pp.ProcessingMode = "生成位置超出砌体墙范围，不布置过梁。"
                        list2.Add(pp)
                        Exit For
                    End If
                    For Each GLelem As Element In beamElems
                        Dim curve1 As Curve = GeometryGraphy.GetLocationCurve(GLelem)
                        Dim c1 As Curve = GeometryClass.CreateLine(New XYZ(curve1.GetEndPoint(0).X, curve1.GetEndPoint(0).Y, wallcurve.GetEndPoint(0).Z), New XYZ(curve1.GetEndPoint(1).X, curve1.GetEndPoint(1).Y, wallcurve.GetEndPoint(0).Z))
                        If c1.Intersect(wallcurve) <> SetComparisonResult.Equal AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Disjoint AndAlso c1.Intersect(wallcurve) <> SetComparisonResult.Subset Then Continue For
                        Dim dir1 As XYZ = curve1.GetEndPoint(0) - curve1.GetEndPoint(1)
                        Dim dir2 As XYZ = sCurve.GetEndPoint(0) - sCurve.GetEndPoint(1)
                        If Math.Abs(dir1.AngleTo(dir2) - Math.PI) > 0.001 AndAlso Math.Abs(dir1.AngleTo(dir2)) >= 0.001 Then Continue For
                        Dim oldType = RevitDBOClass.GetPropertyValue(GLelem, "构件类型", doc)
                        If canCover Then
                            If Not m_DelElemIds.Contains(GLelem.Id.IntegerValue) Then
                                m_DelElemIds.Add(GLelem.Id.IntegerValue)
                            End If
                        Else

                            pp.FunctionName = "布置过梁"
                            pp.ElemID = GLelem.Id.ToString()
                            pp.RoomID = wall.Id.ToString()
                            pp.FailReason = "重复布置过梁"
                            pp.ProcessingMode = "生成位置已布置梁，不再布置新过梁，请核查模型进行调整后重新布置。"
                            list2.Add(pp)
                            foundGL = True
                            Exit For
                        End If

                    Next
                    If foundGL AndAlso Not canCover Then
                        Return
                    End If
                End If
                Dim beamType As FamilySymbol = GeometryClass.NewBeamType(doc, "CX过梁", "GL", hostwall.Width, maxH, False)
                If beamType Is Nothing Then Continue For
                RevitDBOClass.AddProperty(beamType, RevitDBOClass.GetEntity("过梁", doc, Nothing, ""))

                Dim newBeamId As ElementId = NewBeam(doc, beamType, sCurve, d3 + maxH, maxDtl, Lev1, wall)
                If Not newBeamId Is Nothing Then
                    m_NewElemIds.Add(newBeamId)
                    If sCurve.GetType() Is GetType(Arc) Then
                        Dim ggg As Element = doc.GetElement(newBeamId)
                        Dim pentity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitDBOClass.GetPropertyEntity(beamType)
                        ' The beam instance receives the same stored properties as its type, so
                        ' "构件类型" reads as lintel on the instance too.
                        RevitDBOClass.AddProperty(ggg, pentity) '完成梁的构件属性附加
                        Dim yscurve As Curve = GeometryGraphy.GetLocationCurve(doc.GetElement(newBeamId))
                        ' A negative extension of a third of the length shortens the curve, so
                        ' only its middle part is probed and beams meeting at the ends are not
                        ' caught.
                        Dim myCurve As Curve = GeometryMath.ExtendCurve(yscurve, -yscurve.Length / 3, 2, -9999)
                        Dim outlineObb As Solid = GeometryClass.CreateSolidFormCurve(doc, myCurve, 0.5, 2.5, New XYZ(0, 0, -1))
                        Dim nearElems As IList(Of Element) = Nothing
                        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, outlineObb, nearElems, OldBeamIds)
                        ' On curved walls the new beam is deleted again if a lintel ("过梁") already
                        ' sits under its middle part. The search is limited to OldBeamIds.
                        If nearElems.Count <> 0 Then
                            For Each ele2 As Element In nearElems
                                Dim elemtype As String = RevitDBOClass.GetPropertyValue(ele2, "构件类型", doc)
                                If elemtype = "过梁" Then
                                    pp.FunctionName = "布置过梁"
                                    pp.ElemID = ele2.Id.ToString()
                                    pp.RoomID = wall.Id.ToString()
                                    pp.FailReason = "重复布置过梁"
                                    pp.ProcessingMode = "生成位置已布置过梁，不再布置新过梁，请核查模型进行调整后重新布置。"
                                    list2.Add(pp)
                                    doc.Delete(newBeamId)
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                End If
                Exit For
            End If
            If i = rules.Count - 1 Then
                pp.FunctionName = "布置过梁"
                pp.ElemID = wall.Id.ToString()
                pp.RoomID = wall.Id.ToString()
                pp.FailReason = "洞口宽不满足条件"
                pp.ProcessingMode = "门窗洞口尺寸不满足规则设置条件，请核实规则条件后重新布置。"
                list2.Add(pp)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds a wall in the given wall's box that is parallel (straight walls) or concentric within
    ''' 0.033 ft, about 10 mm (curved walls). Both arcs are flattened to Z 0 first so height does
    ''' not affect the centre distance.
    ''' </summary>
    Private Function GetHostWall(ByVal doc As Document, ByVal wall As Wall, ByVal wallCurve As Curve) As Wall
        Dim obb As BoundingBoxXYZ = wall.get_BoundingBox(doc.GetElement(wall.OwnerViewId))
        Dim walls As IList(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, obb)
        For Each wallElem As Wall In walls
            If Not isStructWall(wall) Then
                Dim curve1 As Curve = GeometryGraphy.GetLocationCurve(wallElem)
                Dim dir1, dir2 As XYZ
                '圆弧的情况只是临时处理
                If wallCurve.GetType() Is GetType(Line) AndAlso curve1.GetType() Is GetType(Line) Then
                    dir1 = wallCurve.GetEndPoint(0) - wallCurve.GetEndPoint(1)
                    dir2 = curve1.GetEndPoint(0) - curve1.GetEndPoint(1)
                    ' cha is near 0 for anti-parallel and near π for parallel curves. Anything
                    ' else is not a candidate host.
                    Dim cha As Double = Math.Abs(dir1.AngleTo(dir2) - Math.PI)
                    If Math.Abs(Math.PI - cha) > 0.001 _
                        AndAlso Math.Abs(cha) > 0.001 Then
                        Continue For
                    End If
                    Return wallElem
                ElseIf wallCurve.GetType() Is GetType(Arc) AndAlso curve1.GetType() Is GetType(Arc) Then
                    Dim arc0 As Arc = CType(GeometryMath.CurveVerticalToZ(wallCurve, 0), Arc)
                    Dim arc1 As Arc = CType(GeometryMath.CurveVerticalToZ(curve1, 0), Arc)
                    If arc0.Center.DistanceTo(arc1.Center) < 0.033 Then
                        Return wallElem
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own "Delete" transaction, so it must be called while no other transaction is open
    ''' on doc.
    ''' </summary>
    Private Sub InspectElem_ForGL(ByVal doc As Document, ByVal elemIds As List(Of ElementId))
        Dim trans3 As New Transaction(doc, "Delete")

        trans3.Start()
        For Each Id As ElementId In elemIds
            Dim ele3 As Element = Nothing
            ele3 = doc.GetElement(Id)

            If ele3 Is Nothing Then
                Continue For
            End If
            Dim ycurve As Curve = GeometryGraphy.GetLocationCurve(ele3)
            ' The probe covers the middle third of each new beam, extending 0.5 ft sideways and
            ' 2.5 ft downward.
            Dim myCurve As Curve = GeometryMath.ExtendCurve(ycurve, -ycurve.Length / 3, 2, -9999)
            Dim outlineObb As Solid = GeometryClass.CreateSolidFormCurve(doc, myCurve, 0.5, 2.5, New XYZ(0, 0, -1))
            Dim nearElems As IList(Of Element) = Nothing
            RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, outlineObb, nearElems, Nothing)
            If nearElems Is Nothing OrElse nearElems.Count = 0 Then
                Continue For
            End If

            Dim newBeamIds As New Collection
            For Each ele2 As Element In nearElems
                ' Other new beams from the same batch are ignored, so new beams never remove each
                ' other.
                If elemIds.Contains(ele2.Id) Then
                    Continue For
                End If
                newBeamIds.Add(ele2.Id)
            Next
            Dim newBeamIds2 As New Collection
            For Each ele2Id As ElementId In newBeamIds
                Dim ele2 As Element = doc.GetElement(ele2Id)
                Dim elemtype As String = RevitDBOClass.GetProperValue(ele2, doc, "构件类型")
                If elemtype Is Nothing OrElse Not elemtype.Contains("梁") Then
                    Continue For
                End If
                Dim ycurve1 As Curve = GeometryGraphy.GetLocationCurve(doc.GetElement(Id))
                Dim ycurve2 As Curve = GeometryGraphy.GetLocationCurve(ele2)
                Dim dir1 As New XYZ(ycurve1.GetEndPoint(1).X - ycurve1.GetEndPoint(0).X, ycurve1.GetEndPoint(1).Y - ycurve1.GetEndPoint(0).Y, 0)
                Dim dir2 As New XYZ(ycurve2.GetEndPoint(1).X - ycurve2.GetEndPoint(0).X, ycurve2.GetEndPoint(1).Y - ycurve2.GetEndPoint(0).Y, 0)
                ' The direction vectors are flattened, and AngleTo is direction-sensitive. Beams
                ' drawn in the opposite direction (angle near π) are not treated as parallel.
                If dir1.AngleTo(dir2) > 0.01 Then
                    Continue For
                End If
                newBeamIds2.Add(ele2Id)
            Next
            For Each elemId2 As ElementId In newBeamIds2
                Dim ele2 As Element = doc.GetElement(elemId2)
                Dim elemtype As String = RevitDBOClass.GetProperValue(ele2, doc, "构件类型")
                ' A parallel lintel below the new one makes the new beam redundant, so it is
                ' removed.
                If elemtype IsNot Nothing AndAlso elemtype = "过梁" Then
                    GeometryClass.DeleteElement(doc, Id, True)
                ElseIf elemtype IsNot Nothing AndAlso elemtype = "圈梁" Then
                    Dim nGl As Element = doc.GetElement(Id)
                    Dim fs = CType(doc.GetElement(nGl.GetTypeId()), FamilySymbol)
                    Dim b1 = RevitVersionClass.GetElemParameter(fs, "b")
                    Dim h1 = RevitVersionClass.GetElemParameter(fs, "h")
                    Dim b1_GL, b1_QL, h1_GL, h1_QL As Double
                    If b1 IsNot Nothing AndAlso h1 IsNot Nothing Then
                        b1_GL = b1.AsDouble
                        h1_GL = h1.AsDouble
                    End If

                    Dim fs2 = CType(doc.GetElement(ele2.GetTypeId()), FamilySymbol)
                    b1 = RevitVersionClass.GetElemParameter(fs2, "b")
                    h1 = RevitVersionClass.GetElemParameter(fs2, "h")
                    If b1 IsNot Nothing AndAlso h1 IsNot Nothing Then
                        b1_QL = b1.AsDouble
                        h1_QL = h1.AsDouble
                    End If

                    Dim OldBeamZ As Double = GeometryGraphy.GetLocationCurve(nGl).GetEndPoint(0).Z
                    Dim NewBeamZ As Double = GeometryGraphy.GetLocationCurve(ele2).GetEndPoint(0).Z
                    ' Against a ring beam, the new lintel is removed only when it fits inside the
                    ' ring beam's section: no wider, top not higher, bottom not lower. For
                    ' example, a lintel b 200, h 200 with top 3000 inside a ring beam b 240, h 300
                    ' with top 3000 is removed. Missing b or h parameters leave the value at 0.
                    If b1_GL > b1_QL + GeometryMath.Precision Then
                        Continue For
                    ElseIf OldBeamZ > NewBeamZ + GeometryMath.Precision Then
                        Continue For
                    ElseIf OldBeamZ - h1_GL < NewBeamZ - h1_QL - GeometryMath.Precision Then
                        Continue For
                    Else
                        GeometryClass.DeleteElement(doc, Id, True)
                    End If
                End If
            Next
        Next
        trans3.Commit()
    End Sub
    ''' <summary>
    ''' Trims or extends the beam curve to the wall's own plan outline. The CadLib geometry works in
    ''' millimetres, hence the ×304.8 and /304.8 conversions.
    ''' </summary>
    Private Function CurveIsOn(ByVal wall As Wall, c As Curve) As Curve
        Dim se As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, wall)
        Dim p0 As New CadLib.PointDouble
        Dim p1 As New CadLib.PointDouble
        If TypeOf c Is Arc Then
            Dim cArc As Arc = CType(c, Arc)
            Dim pt As New CadLib.PointDouble(cArc.Center.X * 304.8, cArc.Center.Y * 304.8)
            Dim rr As Double = cArc.Radius * 304.8
            Dim startAng As Double = 0.0
            Dim endAng As Double = 0.0
            TransformGraphy.TransAngle(cArc, startAng, endAng)
            Dim arc1 As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy1(pt, rr, startAng, endAng)
            Dim ontv As CadLib.GraphicsBlock = LayerObjectClass.GetCrossPartObj(se, arc1)
            If ontv Is Nothing Then
                Return c
            End If

            ' An arc only partly inside the wall is rebuilt between the ends of the inside part at
            ' the arc's centre elevation.
            If Not ontv.CalcLen.Equals(arc1.CalcLen) Then
                ontv.GetBegEndPoint(p0, p1)
                Dim startPt As New XYZ(p0.X / 304.8, p0.Y / 304.8, cArc.Center.Z)
                Dim endPt As New XYZ(p1.X / 304.8, p1.Y / 304.8, cArc.Center.Z)
                Dim nArc As Curve = GeometryClass.CreateArc(cArc.Center, cArc.Radius, startPt, endPt, 1)
                Return nArc
            Else
                Return c
            End If

        ElseIf TypeOf c Is Line Then
            Dim l As Line = CType(c, Line)
            Dim pt As New CadLib.PointDouble(l.GetEndPoint(0).X * 304.8, l.GetEndPoint(0).Y * 304.8)
            Dim pt1 As New CadLib.PointDouble(l.GetEndPoint(1).X * 304.8, l.GetEndPoint(1).Y * 304.8)
            Dim se1 As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(pt, pt1)
            se.GetBegEndPoint(p0, p1)
            ' A straight curve with both ends on the wall segment is returned unchanged.
            If Not ComponentMath.IsOnSect(pt, p0, p1) OrElse Not ComponentMath.IsOnSect(pt1, p0, p1) Then
                Dim pcircle As CadLib.GraphicsBlock = LayerObjectClass.GetCrossPartObj(se1, se)
                ' An overshoot of more than 1 mm means the extended ends reach past this wall, so
                ' neighbouring walls are checked to see whether an end can rest on them. Smaller
                ' differences just use the inside part.
                If se1.CalcLen - pcircle.CalcLen > 1 Then
                    Dim startP As New CadLib.PointDouble
                    Dim endP As New CadLib.PointDouble
                    Dim startP1 As New XYZ
                    Dim endP1 As New XYZ
                    pcircle.GetBegEndPoint(startP, endP)
                    ' The inside part's ends are ordered so that startP1 is the one nearer the
                    ' original start point.
                    If ComponentMath.CalcDistance(startP, pt) > ComponentMath.CalcDistance(endP, pt) Then
                        startP1 = New XYZ(endP.X / 304.8, endP.Y / 304.8, l.GetEndPoint(0).Z)
                        endP1 = New XYZ(startP.X / 304.8, startP.Y / 304.8, l.GetEndPoint(0).Z)
                    Else
                        endP1 = New XYZ(endP.X / 304.8, endP.Y / 304.8, l.GetEndPoint(0).Z)
                        startP1 = New XYZ(startP.X / 304.8, startP.Y / 304.8, l.GetEndPoint(0).Z)
                    End If
                    Dim oFilter As BoundingBoxContainsPointFilter = Nothing
                    Dim oFilter1 As BoundingBoxContainsPointFilter = Nothing
                    ' The search tolerance equals the overshoot length. For example, a 3400 mm
                    ' curve with 3000 mm inside gives 400 mm, converted to feet.
                    If Not ComponentMath.IsOnSect(pt, p0, p1) Then
                        oFilter = New BoundingBoxContainsPointFilter(c.GetEndPoint(0), (se1.CalcLen - pcircle.CalcLen) / 304.8)
                    End If
                    If Not ComponentMath.IsOnSect(pt1, p0, p1) Then
                        oFilter1 = New BoundingBoxContainsPointFilter(c.GetEndPoint(1), (se1.CalcLen - pcircle.CalcLen) / 304.8)
                    End If
                    If oFilter IsNot Nothing Then
                        Dim eColl As ICollection(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Wall)).WherePasses(oFilter).ToElements()
                        For Each e As Element In eColl
                            If e.Id.IntegerValue = wall.Id.IntegerValue Then
                                Continue For
                            End If
                            Dim width As Double = 0.0
                            If TypeOf e Is Wall Then
                                width = CType(e, Wall).Width * 304.8
                            End If
                            ' Walls thinner than about 50 mm are ignored as supports.
                            If width < 50.1 Then
                                Continue For
                            End If
                            Dim se2 As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, e, se2)
                            If se2 Is Nothing Then
                                Continue For
                            End If
                            ' The neighbour's location graphic is widened by half its width, so
                            ' the test runs against its full thickness.
                            Dim rect As CadLib.GraphicsBlock = LayerObjectClass.GetAreaObj(se2, CInt(width / 2))
                            If rect Is Nothing Then
                                Continue For
                            End If
                            Dim ptcoll As New Collection
                            Dim lineArea As Integer = ComponentMath.LineArea(se1, rect, ptcoll)
                            ' Result 1 restores the original end point. Result 2 moves the end to
                            ' whichever crossing point lies farther from the opposite end.
                            If lineArea = 1 Then
                                startP1 = c.GetEndPoint(0)
                            ElseIf lineArea = 2 Then

                                ' The VB Collection is 1-based: items 1 and 2 are the first
                                ' point's x,y, and items 3 and 4 are the second point's, all in
                                ' millimetres.
                                Dim p01 As New XYZ(CDbl(ptcoll(1)) / 304.8, CDbl(ptcoll(2)) / 304.8, c.GetEndPoint(0).Z)
                                Dim p11 As New XYZ(CDbl(ptcoll(3)) / 304.8, CDbl(ptcoll(4)) / 304.8, c.GetEndPoint(0).Z)
                                If p01.DistanceTo(c.GetEndPoint(1)) > startP1.DistanceTo(c.GetEndPoint(1)) Then
                                    startP1 = p01
                                End If
                                If p11.DistanceTo(c.GetEndPoint(1)) > startP1.DistanceTo(c.GetEndPoint(1)) Then
                                    startP1 = p11
                                End If
                            End If

                        Next
                    End If
                    If oFilter1 IsNot Nothing Then
                        Dim eColl As ICollection(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Wall)).WherePasses(oFilter1).ToElements()
                        For Each e As Element In eColl
                            If e.Id.IntegerValue = wall.Id.IntegerValue Then
                                Continue For
                            End If
                            Dim width As Double = 0.0
                            If TypeOf e Is Wall Then
                                width = CType(e, Wall).Width * 304.8
                            End If
                            If width < 50.1 Then
                                Continue For
                            End If
                            Dim se2 As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, e, se2)
                            If se2 Is Nothing Then
                                Continue For
                            End If
                            Dim rect As CadLib.GraphicsBlock = LayerObjectClass.GetAreaObj(se2, CInt(width / 2))
                            If rect Is Nothing Then
                                Continue For
                            End If
                            Dim ptcoll As New Collection
                            Dim lineArea As Integer = ComponentMath.LineArea(se1, rect, ptcoll)
                            If lineArea = 1 Then
                                endP1 = c.GetEndPoint(1)
                            ElseIf lineArea = 2 Then

                                Dim p01 As New XYZ(CDbl(ptcoll(1)) / 304.8, CDbl(ptcoll(2)) / 304.8, c.GetEndPoint(0).Z)
                                Dim p11 As New XYZ(CDbl(ptcoll(3)) / 304.8, CDbl(ptcoll(4)) / 304.8, c.GetEndPoint(0).Z)
                                If p01.DistanceTo(c.GetEndPoint(0)) > endP1.DistanceTo(c.GetEndPoint(0)) Then
                                    endP1 = p01
                                End If
                                If p11.DistanceTo(c.GetEndPoint(0)) > endP1.DistanceTo(c.GetEndPoint(0)) Then
                                    endP1 = p11
                                End If
                            End If

                        Next
                    End If
                    Dim newLine As Line = GeometryClass.CreateLine(startP1, endP1)
                    Return newLine
                Else
                    ' With an overshoot of 1 mm or less, the inside part is used directly.
                    pcircle.GetBegEndPoint(p0, p1)
                    Dim nstartPt As New XYZ(p0.X / 304.8, p0.Y / 304.8, l.GetEndPoint(0).Z)
                    Dim nEndPt As New XYZ(p1.X / 304.8, p1.Y / 304.8, l.GetEndPoint(1).Z)
                    Dim nl As Line = GeometryClass.CreateLine(nstartPt, nEndPt)
                    Return nl
                End If
            Else
                Return c
            End If
        End If

        Return c
    End Function
    ''' <summary>
    ''' Places a structural-framing beam along dCurve at elevation Z, extended by dtl at the ends
    ''' and clipped to the wall. Returns Nothing when no type is given or no instance results.
    ''' </summary>
    Private Function NewBeam(ByVal doc As Document, ByVal beamType As FamilySymbol, ByVal dCurve As Curve, ByVal Z As Double, ByVal dtl As Double, ByVal level As Level, ByVal wall As Wall) As ElementId
        If beamType Is Nothing Then Return Nothing
        Dim beamInst As FamilyInstance = Nothing
        Dim maxCurve As Curve = GeometryMath.ExtendCurve(dCurve, dtl, 2, Z)
        maxCurve = CurveIsOn(wall, maxCurve)
        Dim sType As StructuralType = StructuralType.Beam
        ' A family symbol must be active before instances of it can be created.
        If beamType.IsActive = False Then
            beamType.Activate()
        End If
        beamInst = doc.Create.NewFamilyInstance(maxCurve, beamType, level, sType)
        If beamInst IsNot Nothing Then
            ' The reference level is forced to the wall's base level in case creation assigned a
            ' different one.
            Dim lev As Parameter = beamInst.get_Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
            If lev IsNot Nothing Then
                If lev.AsElementId <> level.Id Then
                    lev.Set(level.Id)
                End If
            End If
            ' These integers are Revit's justification enum values. The Y offset is zeroed, so the
            ' beam stays on the curve in plan.
            beamInst.get_Parameter(BuiltInParameter.START_Y_JUSTIFICATION).Set(0)
            beamInst.get_Parameter(BuiltInParameter.START_Z_JUSTIFICATION).Set(2)
            beamInst.get_Parameter(BuiltInParameter.END_Y_JUSTIFICATION).Set(0)
            beamInst.get_Parameter(BuiltInParameter.END_Z_JUSTIFICATION).Set(0)
            beamInst.get_Parameter(BuiltInParameter.Y_OFFSET_VALUE).Set(0)

            Return beamInst.Id
        Else
            Return Nothing
        End If

    End Function


    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "GL"
    End Function
    ''' <summary>
    ''' A wall counts as structural when its "结构" parameter reads "是".
    ''' </summary>
    Public Shared Function isStructWall(wall As Wall) As Boolean
        Dim jg As String = wall.LookupParameter("结构").AsValueString
        If jg = "是" Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
