' Places structural columns against both edges of each wide enough door or window opening in a
' wall, as one placement rule of the AutoColEx external event handler. rule2 walks one wall's
' opening curves and computes a point half a column width outside each end. At each point it looks
' for structural columns already there, then either marks them for replacement or reports a
' duplicate before creating the new column. It works through state shared across the partial
' class: the active document, the lists of new and to-be-deleted element ids, the bCover and bMyc
' switches, and the m_dkjq void symbol. Results go back through gjDy (placed type/rule keys) and
' crs (check reports).
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Application = Autodesk.Revit.ApplicationServices.Application
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.IFC
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Events
Imports System.Windows.Forms.Integration
Imports System.Windows
Imports System.Windows.Forms
Imports RevitCXConversionLib
Imports GraphicsMathLib
Imports ComponentFunctionLib
Imports RevitLibIxreVik


Partial Public Class AutoColEx
    Implements IExternalEventHandler

    ''' <summary>
    ''' oCurves holds the opening segments along the wall's location line, and restrict1 is the
    ''' minimum opening length that gets columns. columnB and columnH are the column section sizes,
    ''' the levels and offsets bound its height, and new reports are appended to crs.
    ''' </summary>
    Private Sub rule2(ByVal bCheckOpening As Boolean, Wall As Wall, wLocation As Curve, oCurves As List(Of Curve), restrict1 As Double, _
                   columnB As Double, columnH As Double, level_down As Level, level_up As Level, _
                   level_downOffset As Double, level_upOffset As Double, columnType As FamilySymbol, _
                   ruleindex As Integer, gjDy As List(Of String), crs As List(Of CheckResult))
        ' bCheckOpening is passed ByVal, so setting it True only affects this call; the caller
        ' must pass True when oCurves is already filled.
        If Not bCheckOpening Then
            GetWallOpeningCurve(Wall, wLocation, oCurves, False)
            bCheckOpening = True
        End If
        ' An empty or missing list of openings means no columns and no reports for this wall.
        If oCurves IsNot Nothing AndAlso oCurves.Count <> 0 Then
            ' The wall's location curve must be straight, because assigning any other curve type
            ' to a Line throws an invalid cast.
            Dim curve_wall As Line = wLocation

            For Each curve_door As Line In oCurves
                Dim vector_wall As XYZ = curve_wall.Direction
                ' Only openings strictly longer than restrict1 get columns; an opening exactly
                ' equal to it falls to the failure report at the end.
                If curve_door.Length > restrict1 Then
                    '获得直线的角度
                    Dim angle_space As Double = m_XAxis.AngleTo(vector_wall)
                    If vector_wall.Y < 0 Then angle_space = -angle_space

                    ' Each point is shifted half a column width outward along the wall so the
                    ' column's face sits on the opening edge. For example, an opening from x=0 to
                    ' x=3 on a +X wall with columnB=0.8 puts the points at x=-0.4 and x=3.4.
                    Dim insertPt0 As XYZ = curve_door.GetEndPoint(0) - vector_wall * columnB / 2
                    Dim insertPt1 As XYZ = curve_door.GetEndPoint(1) + vector_wall * columnB / 2
                    Dim cr0 As CheckResult = New CheckResult
                    Dim boundbox0 As BoundingBoxXYZ = checkColumnByPoint(columnB, columnH, insertPt0, _
                                                    level_down, level_up, level_downOffset, level_upOffset)
                    ' This box is grown by 0.03 in X and Y and is used to find the doors and
                    ' windows beside this column position.
                    Dim boundbox2 As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(New XYZ(boundbox0.Min.X - 0.03, boundbox0.Min.Y - 0.03, boundbox0.Min.Z), New XYZ(boundbox0.Max.X + 0.03, boundbox0.Max.Y + 0.03, boundbox0.Max.Z)))
                    ' The box is shrunk by 20% of the column size on each side, so a column that
                    ' only touches the new position's edge is not counted as a clash. Width is
                    ' applied to X and height to Y whatever the wall's rotation.
                    Dim boundbox3 As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(New XYZ(boundbox0.Min.X + columnB * 0.2, boundbox0.Min.Y + columnH * 0.2, boundbox0.Min.Z), New XYZ(boundbox0.Max.X - columnB * 0.2, boundbox0.Max.Y - columnH * 0.2, boundbox0.Max.Z))) '因为柱子会布置在门窗的外侧
                    Dim filter As FilteredElementCollector = _
                        New FilteredElementCollector(m_activeDoc). _
                        OfCategory(BuiltInCategory.OST_StructuralColumns).WherePasses(boundbox3)
                    ' The collector runs here against boundbox3, before getColumnUpset adjusts
                    ' boundbox0.
                    Dim elementCols As IList(Of Element) = filter.ToElements
                    Dim openingHosted As FamilyInstance = Nothing
                    ' When bMyc is set, the first door or window near the start point that is
                    ' hosted by this wall gets a void family instance sized to the opening. That
                    ' instance later cuts the new columns on both sides.
                    If bMyc Then
                        Dim dklist As FilteredElementCollector = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_Windows).WherePasses(boundbox2)
                        Dim mklist As FilteredElementCollector = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_Doors).WherePasses(boundbox2)
                        Dim ele_dks As List(Of Element) = dklist.ToElements().ToList()
                        ele_dks.AddRange(mklist.ToElements())
                        For Each dk As Element In ele_dks
                            Dim dkz As FamilyInstance = dk
                            ' Host ids are compared as strings, so openings hosted by other walls
                            ' are skipped.
                            If dkz.Host.Id.ToString() <> Wall.Id.ToString() Then
                                Continue For
                            Else
                                ' Without a void symbol no instance is created, and openingHosted
                                ' stays Nothing.
                                If m_dkjq Is Nothing Then
                                    Continue For
                                Else
                                    Dim kdw As Double = 0
                                    Dim kdh As Double = 0
                                    GeometryClass.GetOpeningData(dkz, kdw, kdh)
                                    Dim d_jq_pt As XYZ = CType(dk.Location, LocationPoint).Point
                                    ' The void is placed at the opening's location point, hosted
                                    ' by the same wall, on the opening's level. Its width and
                                    ' height parameters are then set from GetOpeningData.
                                    openingHosted = m_activeDoc.Create.NewFamilyInstance(d_jq_pt, m_dkjq, Wall, m_activeDoc.GetElement(dk.LevelId), StructuralType.NonStructural)
                                    RevitVersionClass.GetElemParameter(openingHosted, "空心宽度").Set(kdw)
                                    RevitVersionClass.GetElemParameter(openingHosted, "空心高度").Set(kdh)
                                    ' Only one void instance is made per opening curve.
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    getColumnUpset(boundbox0, level_down, level_up, level_downOffset, level_upOffset)
                    ' In cover mode, clashing columns are only queued in m_DelElemIds (without
                    ' duplicates), and a new column is always attempted.
                    If bCover Then
                        For Each elc As Element In elementCols
                            If Not m_DelElemIds.Contains(elc.Id.IntegerValue) Then m_DelElemIds.Add(elc.Id.IntegerValue)
                        Next
                        Dim newcol_id0 As ElementId = GeometryClass.NewColumn(m_activeDoc, columnType, insertPt0, angle_space, level_down, level_up, level_downOffset, level_upOffset, False)
                        If newcol_id0 IsNot Nothing Then
                            ' The void cut is added only when a column was actually created and a
                            ' void instance exists.
                            If openingHosted IsNot Nothing Then
                                InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(newcol_id0), openingHosted)
                            End If
                            m_NewElemIds.Add(newcol_id0.IntegerValue)
                            Dim dxel As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, level_down)
                            ' Key format is type id, rule index, type id. For example, type 12345
                            ' under rule 2 gives "12345_2_12345", and it is added to gjDy at most
                            ' once.
                            Dim syxs As String = columnType.Id.ToString & "_" & ruleindex.ToString & "_" & columnType.Id.ToString
                            If Not gjDy.Contains(syxs) Then gjDy.Add(syxs)
                        End If
                    Else
                        ' Without cover mode, a clash is reported only if some found column was
                        ' not created during this run. If every found column is in m_NewElemIds,
                        ' nothing is placed and nothing is reported.
                        If elementCols IsNot Nothing AndAlso elementCols.Count > 0 Then
                            For Each elc As Element In elementCols
                                ' Exit For keeps this to at most one duplicate report per column
                                ' position.
                                If Not m_NewElemIds.Contains(elc.Id.IntegerValue) Then
                                    cr0.FailReason = "重复布置构造柱"
                                    cr0.ProcessingMode = "门窗洞侧已布置柱，不再布置新构造柱，请核查调整模型后重新布置。"
                                    cr0.FunctionName = "布置构造柱"
                                    cr0.ElemID = Wall.Id.ToString
                                    crs.Add(cr0)
                                    Exit For
                                End If
                            Next
                            ''新获得的位置的数据和原来数据重复，那么就不布置柱子
                        Else
                            Dim newcol_id0 As ElementId = GeometryClass.NewColumn(m_activeDoc, columnType, insertPt0, angle_space, level_down, level_up, level_downOffset, level_upOffset, False)
                            If newcol_id0 IsNot Nothing Then
                                If openingHosted IsNot Nothing Then
                                    InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(newcol_id0), openingHosted)
                                End If
                                m_NewElemIds.Add(newcol_id0.IntegerValue)
                                Dim dxel As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, level_down)
                                Dim syxs As String = columnType.Id.ToString & "_" & ruleindex.ToString & "_" & columnType.Id.ToString
                                If Not gjDy.Contains(syxs) Then gjDy.Add(syxs)
                            End If
                        End If
                    End If


                    ' The end side repeats the start side's logic. Here, though, the box is
                    ' adjusted by getColumnUpset first and searched at full size through
                    ' RevitIntersectClass, without the 20% shrink.
                    Dim cr1 As CheckResult = New CheckResult
                    Dim boundbox1 As BoundingBoxXYZ = checkColumnByPoint(columnB, columnH, insertPt1, _
                    level_down, level_up, level_downOffset, level_upOffset)
                    getColumnUpset(boundbox1, level_down, level_up, level_downOffset, level_upOffset)
                    Dim elementCols1 As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_StructuralColumns, boundbox1)
                    If bCover Then
                        For Each elc As Element In elementCols1
                            If Not m_DelElemIds.Contains(elc.Id.IntegerValue) Then m_DelElemIds.Add(elc.Id.IntegerValue)
                        Next
                        Dim newcolId As ElementId = GeometryClass.NewColumn(m_activeDoc, columnType, insertPt1, angle_space, level_down, level_up, level_downOffset, level_upOffset, False)
                        If newcolId IsNot Nothing Then
                            ' The void instance found near the start point is reused for the end
                            ' column.
                            If openingHosted IsNot Nothing Then
                                InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(newcolId), openingHosted)
                            End If
                            m_NewElemIds.Add(newcolId.IntegerValue)
                            Dim dxel As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, level_down)
                            Dim syxs As String = columnType.Id.ToString & "_" & ruleindex.ToString & "_" & columnType.Id.ToString
                            If Not gjDy.Contains(syxs) Then gjDy.Add(syxs)
                        End If
                    Else
                        ' The same rule as the start side applies: only columns not created in
                        ' this run block placement and produce a report.
                        If elementCols1 IsNot Nothing AndAlso elementCols1.Count > 0 Then
                            For Each elc As Element In elementCols1
                                If Not m_NewElemIds.Contains(elc.Id.IntegerValue) Then
                                    cr1.FailReason = "重复布置构造柱"
                                    cr1.ProcessingMode = "门窗洞侧已布置柱，不再布置新构造柱，请核查调整模型后重新布置。"
                                    cr1.FunctionName = "布置构造柱"
                                    cr1.ElemID = Wall.Id.ToString
                                    crs.Add(cr1)
                                    Exit For
                                End If
                            Next
                            ''新获得的位置的数据和原来数据重复，那么就不布置柱子
                        Else
                            Dim newcolId As ElementId = GeometryClass.NewColumn(m_activeDoc, columnType, insertPt1, angle_space, level_down, level_up, level_downOffset, level_upOffset, False)
                            If newcolId IsNot Nothing Then
                                If openingHosted IsNot Nothing Then
                                    InstanceVoidCutUtils.AddInstanceVoidCut(m_activeDoc, m_activeDoc.GetElement(newcolId), openingHosted)
                                End If
                                m_NewElemIds.Add(newcolId.IntegerValue)
                                Dim dxel As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, level_down)
                                Dim syxs As String = columnType.Id.ToString & "_" & ruleindex.ToString & "_" & columnType.Id.ToString
                                If Not gjDy.Contains(syxs) Then gjDy.Add(syxs)
                            End If
                        End If
                    End If
                Else
                    ' Openings no longer than restrict1 each add one report carrying the wall id,
                    ' and no column is placed for them.
                    Dim cr As CheckResult = New CheckResult
                    cr.FunctionName = "布置构造柱"
                    cr.FailReason = "洞口宽不满足条件"
                    cr.ProcessingMode = "门窗洞口宽度尺寸小于等于/小于xm，请核实门窗洞宽尺寸和设置条件后重新布置。"
                    cr.ElemID = Wall.Id.ToString
                    crs.Add(cr)
                End If
            Next
        End If
    End Sub
End Class
