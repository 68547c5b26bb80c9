' Creates decoration elements in the active Revit document from existing model geometry: scaffold
' walls along each level's outer wall outline, building-area detail lines grouped in each level's
' plan view, finish walls around picked columns, and detail lines around picked slabs, plus
' helpers that copy slab shape points onto a roof or floor. The level-based routines gather walls,
' other listed element classes and room separation lines, pass them to
' GeometryClass.GetOutWallCurves, and report each level's failure as a CheckResult in the caller's
' list instead of throwing. They share class state: m_activeDoc, the chosen type m_TypeId, the
' class id m_classId, and m_LineIds, which is cleared and refilled for each level or floor before
' a grouping routine receives it. Creation is committed in its own transaction before the
' follow-up overlap, location and duplicate checks run in later transactions.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports System.Runtime.InteropServices
Partial Public Class Decorate

    ''' <summary>
    ''' Returns only the scaffold walls that pass the overlap check. When crs is omitted a new list
    ''' is made; it gets one entry per level with no source elements or no closed outline, and one
    ''' per duplicate wall that was deleted. If m_TypeId does not resolve to a WallType, an empty
    ''' list is returned and the model is not touched.
    ''' </summary>
    Public Shared Function NewJSJ(levels As List(Of Level),
                                      Optional ByRef crs As List(Of ComponentFunctionLib.CheckResult) = Nothing) As List(Of Element)
        Dim newElems As New List(Of Element)
        If crs Is Nothing Then
            crs = New List(Of ComponentFunctionLib.CheckResult)
        End If
        Dim trans As New Transaction(m_activeDoc, "New Decorate")
        Dim RVType = TryCast(m_activeDoc.GetElement(m_TypeId), WallType)
        If RVType Is Nothing Then
            Return newElems
        End If
        Dim index As Integer = 0
        For Each RVLevel As Level In levels
            ' The level height is the default wall height when neither type parameter gives a
            ' number.
            Dim height As Double = RevitFloorClass.GetFloorLevelHeight(m_activeDoc, RVLevel)
            Dim elemIds As New List(Of ElementId)
            For Each name As String In m_WallClassNames3
                elemIds.AddRange(RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, name, RVLevel))
            Next
            Dim levelfilter As New ElementLevelFilter(RVLevel.Id)
            ' Room separation lines on this level are added to the wall set so they can help close
            ' the outline.
            Dim editIds As List(Of ElementId) = CType((New FilteredElementCollector(m_activeDoc)).OfClass(GetType(CurveElement)).OfCategory(BuiltInCategory.OST_RoomSeparationLines).WherePasses(levelfilter).ToElementIds(), List(Of ElementId))
            elemIds.AddRange(editIds)
            If elemIds.Count = 0 Then
                Dim cr As New CheckResult()
                cr.ElemID = RVLevel.Id.ToString()
                cr.FunctionName = "布置脚手架"
                cr.FailReason = "未找到组成闭合区间构件"
                cr.ProcessingMode = "在楼层中未找到墙，栏板和房间分隔线构件，请核查模型进行调整后重新布置。"
                crs.Add(cr)
                Continue For
            End If
            Dim CurveDatas As New List(Of CustomCurveData)
            GeometryClass.GetOutWallCurves(m_activeDoc, elemIds, False, CurveDatas, RVLevel.Elevation)
            Dim height2 As Double = height
            Dim ScaHigh1 As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(RVType, "底高度", m_activeDoc)
            Dim ScaHigh2 As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(RVType, "顶高度", m_activeDoc)
            ' Each parameter is either one of two level-following keywords or a millimetre number,
            ' divided by 304.8 to get feet. With both numbers, height2 becomes top minus bottom:
            ' height 10, bottom 300 and top 3000 give 10 - 0.984 + 9.843 - 10 = 8.858 ft (2700
            ' mm). With only a top value it equals that value; with only a bottom value it is the
            ' level height less the bottom.
            If ScaHigh1 <> "同层底" AndAlso ScaHigh1 <> "随层底" Then
                height2 = height - ScaHigh1 / 304.8
            End If
            If ScaHigh2 <> "同层高" AndAlso ScaHigh2 <> "随层高" Then
                height2 = height2 + ScaHigh2 / 304.8 - height
            End If
            ' An empty CurveDatas means GetOutWallCurves found no closed outline for the level.
            If CurveDatas.Count = 0 Then
                Dim cr As New CheckResult()
                cr.ElemID = RVLevel.Id.ToString()
                cr.FunctionName = "布置脚手架"
                cr.FailReason = "未找到闭合区间"
                cr.ProcessingMode = "在楼层中砌体墙，砼墙，幕墙和栏板的中心线以及房间分隔线未形成一个闭合区间，请核查调整模型后重新布置。"
                crs.Add(cr)
                Continue For
            End If
            For Each CurveData As CustomCurveData In CurveDatas
                Dim structType As StructuralType = StructuralType.Beam
                ' Each wall is committed on its own, so the overlap check sees it and it can be
                ' deleted in a separate transaction.
                trans.Start()
                ' The wall is created with height height2, zero offset, flipped and structural.
                ' The base offset set below lifts it by the bottom value, so with both numbers it
                ' spans from bottom to top above the level.
                Dim wallWithType = Wall.Create(m_activeDoc, CurveData.Curve, RVType.Id, RVLevel.Id, height2, 0, True, True)
                If wallWithType IsNot Nothing Then
                    ' Storing the wall id on the curve data lets InspectDWallLocation work from
                    ' CurveDatas after the loop.
                    CurveData.DecorateWallId = wallWithType.Id
                    Dim Intersec As IList(Of Autodesk.Revit.DB.Element) = Nothing
                    wallWithType.LookupParameter("始端延伸").[Set](0)
                    If ScaHigh1 <> "同层底" AndAlso ScaHigh1 <> "随层底" Then
                        wallWithType.LookupParameter("底部偏移").[Set](ScaHigh1 / 304.8)
                    End If
                End If
                trans.Commit()
                If wallWithType.IsValidObject Then
                    ' A hit from CheckCoverByType for the named scaffold type means a scaffold
                    ' already covers this position. The new wall is then deleted, and the
                    ' CheckResult points at the existing element instead of being added to the
                    ' returned list.
                    Dim RepeatElem As Autodesk.Revit.DB.Element = ComponentFunctionLib.GeometryClass.CheckCoverByType(m_activeDoc, wallWithType, "外墙脚手架")
                    If RepeatElem IsNot Nothing Then
                        Dim cr As New ComponentFunctionLib.CheckResult
                        cr.ElemID = RepeatElem.Id.ToString
                        cr.FunctionName = "布置脚手架"
                        cr.FailReason = "重复布置脚手架"
                        cr.ProcessingMode = "生成位置已布置脚手架，不再生成新脚手架，请核查模型进行调整后重新布置。"
                        trans.Start()
                        m_activeDoc.Delete(wallWithType.Id)
                        trans.Commit()
                        crs.Add(cr)
                    Else
                        newElems.Add(wallWithType)
                    End If
                End If
            Next
            trans.Start()
            ' Runs once per level over all of that level's curve data, including curves whose wall
            ' was just deleted.
            InspectDWallLocation(CurveDatas)
            trans.Commit()
            index += 1
        Next
        trans.Start()
        ' The duplicate check covers walls from every level and runs last, in one transaction.
        InspectRepeat(newElems, True)
        trans.Commit()
        Return newElems
    End Function
    ''' <summary>
    ''' For each level, draws the outer outline as detail curves in that level's plan view and
    ''' passes them to NewGroup3. crs collects levels that have no boundary elements and levels
    ''' where NewGroup3 reports a failure. A level with no matching plan view is skipped without an
    ''' entry.
    ''' </summary>
    Public Shared Sub NewBuildingAreaLines(levels As List(Of Level),
                                      Optional ByRef crs As List(Of ComponentFunctionLib.CheckResult) = Nothing)
        If crs Is Nothing Then
            crs = New List(Of ComponentFunctionLib.CheckResult)
        End If
        Dim ViewPs = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(m_activeDoc)
        For Each RVLevel As Level In levels
            ' m_LineIds is shared state; clearing it keeps only this level's detail curves for
            ' NewGroup3.
            m_LineIds.Clear()
            ' CRforSK is passed into NewGroup3. It reaches crs only in the no-elements case or
            ' when NewGroup3 leaves a FailReason in it.
            Dim CRforSK As New CheckResult()
            Dim elemIds As New List(Of ElementId)
            For Each name As String In m_WallClassNames1
                elemIds.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, name, RVLevel))
            Next
            elemIds.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(m_activeDoc, "栏板", RVLevel))
            Dim levelfilter As New ElementLevelFilter(RVLevel.Id)
            Dim EditIds As List(Of ElementId) = CType((New FilteredElementCollector(m_activeDoc)).OfClass(GetType(CurveElement)).OfCategory(BuiltInCategory.OST_RoomSeparationLines).WherePasses(levelfilter).ToElementIds(), List(Of ElementId))
            elemIds.AddRange(EditIds)
            If elemIds.Count = 0 Then
                CRforSK.FunctionName = "布置建筑面积"
                CRforSK.FailReason = "未找到组成建筑面积边界构件"
                CRforSK.ProcessingMode = "楼层中未找到组成建筑面积边界的墙，栏板和房间分隔线构件，请核查模型和构件楼层归属后重新布置。"
                CRforSK.ElemID = RVLevel.Id.ToString()
                crs.Add(CRforSK)
                Continue For
            End If
            Dim RVViewP As ViewPlan = Nothing
            ' If several plan views share this level, the last one in ViewPs is used.
            For Each m In ViewPs
                If m.GenLevel.Id = RVLevel.Id Then
                    RVViewP = m
                End If
            Next
            If RVViewP Is Nothing Then
                Continue For
            End If
            Dim CurveDatas As New List(Of CustomCurveData)
            GeometryClass.GetOutWallCurves(m_activeDoc, elemIds, False, CurveDatas, RVLevel.Elevation)
            Dim trans As New Transaction(m_activeDoc, "New Decorate")
            trans.Start()
            ' The detail curves are committed in one transaction before NewGroup3 runs in a second
            ' one.
            For Each C In CurveDatas
                Dim linedetail = m_activeDoc.Create.NewDetailCurve(RVViewP, C.Curve)
                m_LineIds.Add(linedetail.Id)
            Next
            trans.Commit()
            trans.Start()
            NewGroup3(m_LineIds, m_TypeId, RVViewP, Nothing, CRforSK)
            trans.Commit()
            ' In VB a string compared with Nothing equals the empty string, so both tests ask
            ' whether NewGroup3 set any FailReason. Whatever it set is replaced by the
            ' closed-region message.
            If CRforSK.FailReason <> Nothing AndAlso CRforSK.FailReason <> "" Then
                CRforSK.FunctionName = "布置建筑面积"
                CRforSK.FailReason = "未找到闭合区间"
                CRforSK.ProcessingMode = "未找到由砌体墙，砼墙，幕墙和栏板的中心线以及房间分隔线组成的一个闭合区间，请核查模型进行调整后重新布置。"
                CRforSK.ElemID = RVLevel.Id.ToString()
                crs.Add(CRforSK)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Asks the user to pick columns and removes finish walls of the current kind already touching
    ''' each one. It then creates one decoration wall per plan edge through NewDecorateWall and
    ''' copies the wall type's property entity onto each. Cancelling the pick returns an empty list.
    ''' </summary>
    Public Shared Function NewZMForColumn() As List(Of Autodesk.Revit.DB.Element)
        Dim trans As New Transaction(m_activeDoc, "New Decorate")
        Dim newelems As New List(Of Autodesk.Revit.DB.Element)
        Dim refs As IList(Of Reference) = Nothing
        Dim Columns As New List(Of Autodesk.Revit.DB.Element)
        ' PickObjects throws when the user cancels, which ends the command with nothing created.
        Try
            refs = m_uidoc.Selection.PickObjects(ObjectType.Element, New ColumnSelectFilter(), "选择柱子")
        Catch ex As Exception
            Return newelems
        End Try
        For Each r As Reference In refs
            Dim col As Autodesk.Revit.DB.Element = m_activeDoc.GetElement(r.ElementId)
            Columns.Add(col)
        Next
        If Columns.Count <> 0 Then
            trans.Start()
            For Each col As Autodesk.Revit.DB.Element In Columns
                Dim bimvno As Autodesk.Revit.DB.BoundingBoxXYZ = col.BoundingBox(m_activeDoc.ActiveView)
                ' The box grows by 0.01 ft in X and Y only, so walls against the column faces are
                ' caught while Z keeps the column's extent.
                bimvno.Min = (New XYZ(bimvno.Min.X - 0.01, bimvno.Min.Y - 0.01, bimvno.Min.Z))
                bimvno.Max = (New XYZ(bimvno.Max.X + 0.01, bimvno.Max.Y + 0.01, bimvno.Max.Z))
                Dim fil2 As New BoundingBoxIntersectsFilter(New Outline(bimvno.Min, bimvno.Max))
                Dim fil3 As New BoundingBoxIsInsideFilter(New Outline(bimvno.Min, bimvno.Max))
                ' Matches walls whose boxes either cross the widened box or lie inside it.
                Dim fil4 As New LogicalOrFilter(fil2, fil3)
                Dim filt2 As FilteredElementCollector = (New FilteredElementCollector(m_activeDoc)).OfClass(GetType(Autodesk.Revit.DB.Wall)).WherePasses(fil4)
                Dim ic As ICollection(Of ElementId) = filt2.ToElementIds()
                If ic.Count <> 0 Then
                    Dim dwalls As New List(Of Autodesk.Revit.DB.Element)
                    Dim clist As IList(Of Autodesk.Revit.DB.Element) = Nothing
                    ' A wall is a removal candidate only if GetElementByInteserct returns it and
                    ' it is also in the box-filtered set.
                    RevitClass.GetElementByInteserct(m_activeDoc, GetType(Autodesk.Revit.DB.Wall), col, clist)
                    For Each co As Autodesk.Revit.DB.Element In clist
                        If ic.Contains(co.Id) Then
                            dwalls.Add(co)
                        End If
                    Next
                    If dwalls IsNot Nothing Then
                        For Each dwa As Autodesk.Revit.DB.Element In dwalls
                            Dim decoratename As String = ""
                            ' m_classId picks the name to match. For any other class id the name
                            ' stays empty, so only walls whose property value is also empty would
                            ' be deleted.
                            Select Case m_classId
                                Case dlzmClassid
                                    decoratename = "独立柱面"
                                Case zbwClassid
                                    decoratename = "柱保温"
                            End Select
                            Dim LType As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(dwa, m_activeDoc, "构件类型")
                            If LType IsNot Nothing AndAlso LType = decoratename Then
                                m_activeDoc.Delete(dwa.Id)
                            End If
                        Next
                    End If
                End If
                ' A column with no edges still loses its old finish walls, because deletion
                ' happens first.
                Dim pmedgearr = ComponentFunctionLib.GeometryClass.GetPmEdgeArrFromInstance(m_activeDoc, m_app, col, -1)
                If pmedgearr.Size = 0 Then
                    Continue For
                End If
                For Each edge As Autodesk.Revit.DB.Edge In pmedgearr
                    Dim cur As Autodesk.Revit.DB.Curve = edge.AsCurve()
                    Dim newelem As Autodesk.Revit.DB.Element = NewDecorateWall(cur, m_TypeId, Nothing, col)
                    If newelem IsNot Nothing Then
                        Dim wt = m_activeDoc.GetElement(m_TypeId)
                        ' Each new wall gets the property entity of the chosen wall type.
                        Dim en = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(wt)
                        RevitLibIxreVik.RevitDBOClass.AddProperty(newelem, en)
                        newelems.Add(newelem)
                    End If
                Next
            Next
            trans.Commit()
        End If
        ' InspectRepeat runs even when no walls were created, over an empty list in that case.
        trans.Start()
        InspectRepeat(newelems, True)
        trans.Commit()
        Return newelems
    End Function
    ''' <summary>
    ''' Asks the user to pick slabs and keeps those whose type property equals the literal slab
    ''' type. Each kept slab's edges become detail curves in the active view, which NewGroup1 or
    ''' NewGroup2 then groups, depending on m_classId.
    ''' </summary>
    Public Shared Sub NewLinesForFloor()
        Dim refs As IList(Of Reference) = Nothing
        Dim Floors As New List(Of Autodesk.Revit.DB.Element)
        Try
            refs = m_uidoc.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter(), "选择板")
        Catch ex As Exception
            Exit Sub
        End Try
        For Each r As Reference In refs
            Dim floor As Autodesk.Revit.DB.Element = m_activeDoc.GetElement(r.ElementId)
            Dim LType As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(floor, m_activeDoc, "构件类型")
            If LType = "现浇板" Then
                Floors.Add(floor)
            End If
        Next
        If Floors.Count <> 0 Then
            ' The loop variable is typed Floor, so each kept element is cast to Floor.
            For Each floor As Autodesk.Revit.DB.Floor In Floors
                ' The shared id list is cleared so each floor's grouping sees only its own curves.
                m_LineIds.Clear()
                Dim Trans As New Transaction(m_activeDoc, "New Decorate")
                Trans.Start()
                Dim pmedgearr As Autodesk.Revit.DB.EdgeArray = ComponentFunctionLib.GeometryClass.GetPmEdgeArrFromInstance(m_activeDoc, m_app, floor, -1)
                If pmedgearr.Size <> 0 Then
                    For Each edge As Autodesk.Revit.DB.Edge In pmedgearr
                        Dim detail As Autodesk.Revit.DB.DetailCurve = m_activeDoc.Create.NewDetailCurve(m_activeDoc.ActiveView, edge.AsCurve())
                        m_LineIds.Add(detail.Id)
                    Next
                End If
                Trans.Commit()
                Trans.Start()
                ' For class ids outside both Case lists, the detail curves stay in the view
                ' ungrouped.
                Select Case m_classId
                    Case tpClassid, ldmClassid, wmClassid
                        NewGroup2(m_LineIds, m_TypeId, m_activeDoc.ActiveView, floor)
                    Case tjxClassid, nqmClassid, qqClassid, wqmClassid, lczsClassid, dlzmClassid
                        NewGroup1(m_LineIds, m_TypeId, m_activeDoc.ActiveView, floor)
                End Select
                Trans.Commit()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies the floor's shape onto the roof's slab shape editor, lifted by the roof's offset
    ''' parameter. If the floor has no shape vertices, one point is drawn per edge start from
    ''' GetPmEdgeArrFromInstance with argument 1. Otherwise both ends of every floor crease are
    ''' drawn, joined by a split line.
    ''' </summary>
    Private Shared Sub RoofMatchingToFloor(ByVal roof As Autodesk.Revit.DB.FootPrintRoof, ByVal floor As Autodesk.Revit.DB.Floor)
        If floor.SlabShapeEditor Is Nothing OrElse floor.SlabShapeEditor.SlabShapeVertices.Size = 0 Then
            If roof IsNot Nothing Then
                Dim carr As New Autodesk.Revit.DB.CurveArray
                Dim pmedgearr As Autodesk.Revit.DB.EdgeArray = ComponentFunctionLib.GeometryClass.GetPmEdgeArrFromInstance(m_activeDoc, m_app, floor, 1)
                If pmedgearr Is Nothing OrElse pmedgearr.Size = 0 Then Return
                carr = ComponentFunctionLib.GeometryClass.EdgeArrToCurveArr(pmedgearr)
                For Each cur As Autodesk.Revit.DB.Curve In carr
                    ' Only start points are drawn; in a closed loop each corner starts exactly one
                    ' curve, so each corner gets one point.
                    Dim p As XYZ = cur.GetEndPoint(0) + New XYZ(0, 0, roof.LookupParameter("板底高度偏移").AsDouble())
                    roof.SlabShapeEditor.DrawPoint(p)
                Next
            End If
        Else
            For Each crea As SlabShapeCrease In floor.SlabShapeEditor.SlabShapeCreases
                Dim point1 As Autodesk.Revit.DB.SlabShapeVertex = roof.SlabShapeEditor.DrawPoint(crea.Curve.GetEndPoint(0) + New XYZ(0, 0, roof.LookupParameter("板底高度偏移").AsDouble()))
                Dim point2 As Autodesk.Revit.DB.SlabShapeVertex = roof.SlabShapeEditor.DrawPoint(crea.Curve.GetEndPoint(1) + New XYZ(0, 0, roof.LookupParameter("板底高度偏移").AsDouble()))
                roof.SlabShapeEditor.DrawSplitLine(point1, point2)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Does the same copy as RoofMatchingToFloor onto a floor, with points lifted by half of
    ''' tpFloor's offset parameter: an offset of 0.5 ft places them 0.25 ft up. Regenerate brings
    ''' the document up to date before the slab shape editor is used.
    ''' </summary>
    Private Shared Sub FloorMatchingToFloor(ByVal tpFloor As Autodesk.Revit.DB.Floor, ByVal floor As Autodesk.Revit.DB.Floor)
        If floor.SlabShapeEditor Is Nothing OrElse floor.SlabShapeEditor.SlabShapeVertices.Size = 0 Then
            If tpFloor IsNot Nothing Then
                Dim carr As New Autodesk.Revit.DB.CurveArray
                Dim pmedgearr As Autodesk.Revit.DB.EdgeArray = ComponentFunctionLib.GeometryClass.GetPmEdgeArrFromInstance(m_activeDoc, m_app, floor, 1)
                If pmedgearr Is Nothing OrElse pmedgearr.Size = 0 Then Return
                carr = ComponentFunctionLib.GeometryClass.EdgeArrToCurveArr(pmedgearr)
                tpFloor.Document.Regenerate()
                For Each cur As Autodesk.Revit.DB.Curve In carr
                    Dim p As XYZ = cur.GetEndPoint(0) + New XYZ(0, 0, tpFloor.LookupParameter("自标高高度偏移").AsDouble / 2)
                    tpFloor.SlabShapeEditor.DrawPoint(p)
                Next
            End If
        Else
            tpFloor.Document.Regenerate()
            For Each crea As SlabShapeCrease In floor.SlabShapeEditor.SlabShapeCreases
                Dim point1 As Autodesk.Revit.DB.SlabShapeVertex = tpFloor.SlabShapeEditor.DrawPoint(crea.Curve.GetEndPoint(0) + New XYZ(0, 0, tpFloor.LookupParameter("自标高高度偏移").AsDouble / 2))
                Dim point2 As Autodesk.Revit.DB.SlabShapeVertex = tpFloor.SlabShapeEditor.DrawPoint(crea.Curve.GetEndPoint(1) + New XYZ(0, 0, tpFloor.LookupParameter("自标高高度偏移").AsDouble / 2))
                tpFloor.SlabShapeEditor.DrawSplitLine(point1, point2)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws one shape point per curve start in CurveArr, lifted by the roof's offset parameter,
    ''' after regenerating the document; no split lines are drawn.
    ''' </summary>
    Public Shared Sub RoofMatchingToCurveArr(ByVal roof As Autodesk.Revit.DB.FootPrintRoof, ByVal CurveArr As Autodesk.Revit.DB.CurveArray)
        roof.Document.Regenerate()
        For Each cur As Autodesk.Revit.DB.Curve In CurveArr
            Dim p As XYZ = cur.GetEndPoint(0) + New XYZ(0, 0, roof.LookupParameter("板底高度偏移").AsDouble())
            roof.SlabShapeEditor.DrawPoint(p)
        Next
    End Sub
End Class
