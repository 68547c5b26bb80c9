' Places structural columns at wall junctions in the active document. GetWallCurves reads two
' walls' location curves, levels the second to the first and, when bMyc is set, lets GetWallCurve
' extend each by merging with a neighbouring wall of equal width. twoCurveOnPt sorts a junction
' point against two lines into the L, T or cross keys that GetMycParamet uses to size, orient and
' register a column type. CreateCloumn looks for existing columns in a box from
' checkColumnByPoint, adjusts the top through getColumnUpset and creates the column. The methods
' share m_activeDoc, the flags bMyc and bCover, the id lists m_NewElemIds and m_DelElemIds, and
' the per-shape type lists.
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports RevitGeometryLib
Imports ComponentFunctionLib
Imports GraphicsMathLib

Partial Public Class AutoColEx
    Implements IExternalEventHandler

#Region "根据输入box横切墙面，选择最近的墙面的中心线，修正墙面，然后再进行布置"
    ''' <summary>
    ''' Extends curve1 and curve2 in place by merging each with one other wall found near it. A
    ''' candidate must not be wall1 or wall2, must have the same width as the wall it extends, and
    ''' its start Z must lie within 1.64 of that curve's start Z. The first merge that
    ''' MergeTwoCurve1 accepts replaces the curve and ends that search, so each curve is merged at
    ''' most once.
    ''' </summary>
    Private Sub GetWallCurve(ByVal wallBox As BoundingBoxXYZ, ByVal wall1 As Wall, ByVal wall2 As Wall,
                        ByRef curve1 As Curve, ByRef curve2 As Curve)
        Dim newbox As BoundingBoxXYZ
        Dim interElems As List(Of Element)
        If wallBox IsNot Nothing Then
            interElems = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_Walls, wallBox).ToList
            ' The box always catches wall1 itself, so fewer than two hits means there is no
            ' neighbour to merge with.
            If interElems IsNot Nothing AndAlso interElems.Count >= 2 Then
                For Each elem In interElems
                    If elem.GetType = GetType(Wall) Then
                        Dim twall As Wall = elem
                        If twall.Id.ToString = wall1.Id.ToString OrElse twall.Id.ToString = wall2.Id.ToString Then
                            Continue For
                        ElseIf twall.Width = wall1.Width Then
                            Dim tcurve As Curve = GeometryGraphy.GetLocationCurve(twall)
                            ' Only start-point Z values are compared, and the candidate is
                            ' flattened to curve1's Z before merging so both curves lie at one
                            ' height.
                            Dim tz As Double = Math.Abs(curve1.GetEndPoint(0).Z - tcurve.GetEndPoint(0).Z)
                            If tz < 1.64 Then
                                tcurve = GeometryMath.CurveVerticalToZ(tcurve, curve1.GetEndPoint(0).Z)
                                Dim newcurve As Curve = GeometryMath.MergeTwoCurve1(curve1, tcurve)
                                If newcurve IsNot Nothing Then
                                    curve1 = newcurve
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
        ' wall2 gets its own search box, built the same way as the one GetWallCurves builds for
        ' wall1.
        newbox = wall2.get_BoundingBox(m_activeDoc.GetElement(wall2.OwnerViewId))
        newbox.Max = New XYZ(newbox.Max.X + 0.0032808398950131233, newbox.Max.Y + 0.0032808398950131233, newbox.Max.Z - (newbox.Max.Z - newbox.Min.Z) / 10)
        ' Max.Z has already been lowered on the previous line, so the raise here is a tenth of the
        ' reduced height. For example, Min.Z 0 and Max.Z 10 give Max.Z 9 and then Min.Z 0.9.
        newbox.Min = New XYZ(newbox.Min.X - 0.0032808398950131233, newbox.Min.Y - 0.0032808398950131233, newbox.Min.Z + (newbox.Max.Z - newbox.Min.Z) / 10)
        If newbox IsNot Nothing Then
            interElems = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_Walls, newbox).ToList
            If interElems IsNot Nothing AndAlso interElems.Count >= 2 Then
                For Each elem In interElems
                    If elem.GetType = GetType(Wall) Then
                        Dim twall As Wall = elem
                        If twall.Id.ToString = wall1.Id.ToString OrElse twall.Id.ToString = wall2.Id.ToString Then
                            Continue For
                        ElseIf twall.Width = wall2.Width Then
                            Dim tcurve As Curve = GeometryGraphy.GetLocationCurve(twall)
                            Dim tz As Double = Math.Abs(curve2.GetEndPoint(0).Z - tcurve.GetEndPoint(0).Z)
                            If tz < 1.64 Then
                                tcurve = GeometryMath.CurveVerticalToZ(tcurve, curve2.GetEndPoint(0).Z)
                                Dim newcurve As Curve = GeometryMath.MergeTwoCurve1(curve2, tcurve)
                                If newcurve IsNot Nothing Then
                                    curve2 = newcurve
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
#End Region

#Region "获取两面墙相交时的墙中心线"
    ''' <summary>
    ''' 获取到两个墙面的中心线，高度以wall1为准，获取了位于墙面两端的原始墙面中心线，然后与现有墙面的端头线进行比对
    ''' </summary>
    ''' <param name="wall1">墙1，获取中心线后修改，并且在其顶部放构造柱</param>
    ''' <param name="wall2">墙2，获取中心线后修改</param>
    ''' <param name="m_activeDoc">当前文档</param>
    ''' <param name="curve1">墙1的与wall2相连的中心线</param>
    ''' <param name="curve2">墙2的与wall1相连的中心线</param>
    ''' <remarks></remarks>
    Public Sub GetWallCurves(ByVal wall1 As Wall, ByVal wall2 As Wall, ByVal m_activeDoc As Document,
                          ByRef curve1 As Curve, ByRef curve2 As Curve)
        '**2020.12.8修改01，提前这个操作，以免误中
        curve1 = GeometryGraphy.GetLocationCurve(wall1)
        ' Both curves are read fresh before any adjustment, so earlier values in the ByRef
        ' arguments are discarded.
        curve2 = GeometryGraphy.GetLocationCurve(wall2)
        '根据标高修改中心线高程
        Dim distance As Double = Math.Abs(curve1.GetEndPoint(0).Z - curve2.GetEndPoint(0).Z)
        ' Only a height gap between 0.0001 and 5.904 is closed by moving curve2 to curve1's start
        ' Z. Larger gaps are left as they are, and if CurveVerticalToZ returns Nothing the
        ' original curve2 is kept.
        If distance > 0.0001 AndAlso distance < 5.904 Then
            Dim newCurve As Curve = GeometryMath.CurveVerticalToZ(curve2, curve1.GetEndPoint(0).Z)
            If newCurve IsNot Nothing Then
                curve2 = newCurve
            End If
        End If
        ' Neighbour merging runs only when bMyc is set. Its box is wall1's bounding box in its
        ' owner view, widened in X and Y by a small fixed margin and trimmed at top and bottom.
        If bMyc = True Then
            Dim originBox As BoundingBoxXYZ = wall1.get_BoundingBox(m_activeDoc.GetElement(wall1.OwnerViewId))
            originBox.Max = New XYZ(originBox.Max.X + 0.0032808398950131233, originBox.Max.Y + 0.0032808398950131233, originBox.Max.Z - (originBox.Max.Z - originBox.Min.Z) / 10)
            originBox.Min = New XYZ(originBox.Min.X - 0.0032808398950131233, originBox.Min.Y - 0.0032808398950131233, originBox.Min.Z + (originBox.Max.Z - originBox.Min.Z) / 10)
            GetWallCurve(originBox, wall1, wall2, curve1, curve2)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Creates one column of columnType at IntersectP rotated by A, taking levels and offsets from
    ''' wall1. Existing columns inside a box of size b by h decide the outcome: with bCover they are
    ''' queued for deletion and a new column is still placed. Without it nothing is placed. Returns
    ''' the new column's id or Nothing.
    ''' </summary>
    Private Function CreateCloumn(b As Double, h As Double, A As Double, wall1 As Wall, IntersectP As XYZ,
                                   ByVal columnType As FamilySymbol, ruleindex As Integer, ByRef gjDy As List(Of String), ByRef cr As CheckResult) As ElementId
        Dim UpLevel As Level = Nothing
        Dim DownLevel As Level = Nothing
        Dim UpOffset As Double = 0
        Dim DownOffset As Double = 0
        RevitLibIxreVik.RevitClass.GetWallHeightParameter(m_activeDoc, wall1, UpLevel, DownLevel, UpOffset, DownOffset)
        ' The width is reduced by 0.001, so a column touching the box edge exactly is less likely
        ' to count as a duplicate.
        Dim box As BoundingBoxXYZ = checkColumnByPoint(b - 0.001, h, IntersectP, UpLevel, DownLevel, UpOffset, DownOffset)
        Dim elems As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_StructuralColumns, box)
        ' The arguments go in the order UpLevel, DownLevel, UpOffset, DownOffset, and the last one
        ' is ByRef. Any top found by getColumnUpset therefore comes back in DownOffset before
        ' NewColumn reads it.
        getColumnUpset(box, UpLevel, DownLevel, UpOffset, DownOffset)
        If elems IsNot Nothing AndAlso elems.Count > 0 Then
            If bCover Then
                For Each elem As Element In elems
                    ' Ids are de-duplicated because the same old column can fall inside several
                    ' junction boxes.
                    If m_DelElemIds.Contains(elem.Id.IntegerValue) = False Then
                        m_DelElemIds.Add(elem.Id.IntegerValue)
                    End If
                Next
                Dim instance As ElementId = ComponentFunctionLib.GeometryClass.NewColumn(m_activeDoc, columnType, IntersectP, A, UpLevel, DownLevel, UpOffset, DownOffset, False)
                If instance IsNot Nothing Then
                    m_NewElemIds.Add(instance.IntegerValue)
                End If
                Return instance
            Else
                ' Only the first column found is examined. If it was not created in this run, the
                ' failure reason is recorded. If it was, the junction is skipped without a reason.
                For Each elem As Element In elems
                    If m_NewElemIds.Contains(elem.Id.IntegerValue) = False Then
                        cr.FailReason = "重复布置构造柱"
                        Return Nothing
                    Else
                        Return Nothing
                    End If
                Next
            End If
        Else
            Dim instance As ElementId = ComponentFunctionLib.GeometryClass.NewColumn(m_activeDoc, columnType, IntersectP, A, UpLevel, DownLevel, UpOffset, DownOffset, False)
            If instance IsNot Nothing Then
                Dim UpFloorLevel As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, UpLevel)

                ' The key has the form typeId_ruleindex_typeId and is added once per type and rule
                ' pair, however many columns use it.
                Dim str As String = columnType.Id.ToString + "_" + ruleindex.ToString + "_" + columnType.Id.ToString
                If gjDy.Contains(str) = False Then
                    gjDy.Add(str)
                End If

                m_NewElemIds.Add(instance.IntegerValue)
            End If
            Return instance
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills b, h and A for a column at IntersectP according to the junction shape xz. The values
    ''' are derived only when columnType is Nothing on entry. A Rule.B or Rule.H of -1 keeps the
    ''' wall-derived size; any other value is converted with Unit.CovertToYC and overrides it. A new
    ''' type is then always created from b and h, given the three toothed-edge parameters, and added
    ''' to the list for its shape.
    ''' </summary>
    Private Sub GetMycParamet(Rule As ColumnRuleData, xz As String, wall1 As Wall, wall2 As Wall, IntersectP As XYZ, ByRef columnType As FamilySymbol, ByRef b As Double, ByRef h As Double, ByRef A As Double)
        Dim curve1 As Curve = GeometryGraphy.GetLocationCurve(wall1)
        Dim curve2 As Curve = GeometryGraphy.GetLocationCurve(wall2)

        If xz = "T型" Then
            If columnType Is Nothing Then
                ' If IntersectP is farther than twice wall1's width plus 0.1 from both ends of
                ' wall1's curve, wall1 is the through wall. h then takes wall1's width and the
                ' column faces along wall2; otherwise the roles are swapped.
                If IntersectP.DistanceTo(curve1.GetEndPoint(0)) > wall1.Width * 2 + 0.1 AndAlso IntersectP.DistanceTo(curve1.GetEndPoint(1)) > wall1.Width * 2 + 0.1 Then
                    h = wall1.Width
                    b = wall2.Width
                    ' Both branches build a line that runs from the end nearer IntersectP to the
                    ' far end, so the direction points away from the junction. A is the
                    ' counter-clockwise angle about +Z from -Y to that direction; a branch running
                    ' toward +X gives π/2.
                    If curve2.GetEndPoint(0).DistanceTo(IntersectP) > curve2.GetEndPoint(1).DistanceTo(IntersectP) Then
                        Dim line2 As Line = Line.CreateBound(curve2.GetEndPoint(1), curve2.GetEndPoint(0))
                        A = (New XYZ(0, -1, 0)).AngleOnPlaneTo(line2.Direction, New XYZ(0, 0, 1))
                    Else
                        Dim line2 As Line = Line.CreateBound(curve2.GetEndPoint(0), curve2.GetEndPoint(1))
                        A = (New XYZ(0, -1, 0)).AngleOnPlaneTo(line2.Direction, New XYZ(0, 0, 1))
                    End If
                Else
                    h = wall2.Width
                    b = wall1.Width
                    If curve1.GetEndPoint(0).DistanceTo(IntersectP) > curve1.GetEndPoint(1).DistanceTo(IntersectP) Then
                        Dim line1 As Line = Line.CreateBound(curve1.GetEndPoint(1), curve1.GetEndPoint(0))
                        A = (New XYZ(0, -1, 0)).AngleOnPlaneTo(line1.Direction, New XYZ(0, 0, 1))
                    Else
                        Dim line1 As Line = Line.CreateBound(curve1.GetEndPoint(0), curve1.GetEndPoint(1))
                        A = (New XYZ(0, -1, 0)).AngleOnPlaneTo(line1.Direction, New XYZ(0, 0, 1))
                    End If
                End If
                If Rule.B <> -1 Then
                    b = Unit.CovertToYC(Rule.B)
                End If
                If Rule.H <> -1 Then
                    h = Unit.CovertToYC(Rule.H)
                End If
            End If
        ElseIf xz = "十字型" Then
            ' For a cross junction A is left as passed in; only the sizes are set.
            If columnType Is Nothing Then
                If Rule.B = -1 Then
                    b = wall1.Width
                Else
                    b = Unit.CovertToYC(Rule.B)
                End If
                If Rule.H = -1 Then
                    h = wall2.Width
                Else
                    h = Unit.CovertToYC(Rule.H)
                End If
            End If
        ElseIf xz = "L型" Then
            '内外角
            If columnType Is Nothing Then
                Dim line1 As Line = Nothing
                Dim line2 As Line = Nothing
                ' Each line is oriented to point away from the junction, as in the T case.
                If curve1.GetEndPoint(0).DistanceTo(IntersectP) > curve1.GetEndPoint(1).DistanceTo(IntersectP) Then
                    line1 = Line.CreateBound(curve1.GetEndPoint(1), curve1.GetEndPoint(0))
                Else
                    line1 = Line.CreateBound(curve1.GetEndPoint(0), curve1.GetEndPoint(1))
                End If
                If curve2.GetEndPoint(0).DistanceTo(IntersectP) > curve2.GetEndPoint(1).DistanceTo(IntersectP) Then
                    line2 = Line.CreateBound(curve2.GetEndPoint(1), curve2.GetEndPoint(0))
                Else
                    line2 = Line.CreateBound(curve2.GetEndPoint(0), curve2.GetEndPoint(1))
                End If
                Dim angle12 As Double = line1.Direction.AngleOnPlaneTo(line2.Direction, New XYZ(0, 0, 1))
                Dim angle21 As Double = line2.Direction.AngleOnPlaneTo(line1.Direction, New XYZ(0, 0, 1))
                ' When turning from line1 to line2 counter-clockwise is about 90° (within 0.017
                ' rad), the column takes b from wall1 and its angle from line1. Otherwise the
                ' widths swap and the angle comes from line2.
                If Math.Abs(angle12 - Math.PI / 2) < 0.017 Then
                    b = wall1.Width
                    h = wall2.Width
                    A = (New XYZ(0, -1, 0)).AngleOnPlaneTo(line1.Direction, New XYZ(0, 0, 1))
                Else
                    b = wall2.Width
                    h = wall1.Width
                    A = (New XYZ(0, -1, 0)).AngleOnPlaneTo(line2.Direction, New XYZ(0, 0, 1))
                End If
                If Rule.B <> -1 Then
                    b = Unit.CovertToYC(Rule.B)
                End If
                If Rule.H <> -1 Then
                    h = Unit.CovertToYC(Rule.H)
                End If
            End If
        End If
        ' The type name is built from the shape key, and b and h set its section.
        columnType = ComponentFunctionLib.GeometryClass.NewGzz_YType(m_activeDoc, "CX-构造柱-" + xz, b, h)

        ' The three toothed-edge values are stored in millimetres and divided by 304.8 to give the
        ' document's internal feet.
        Dim p1 As Parameter = RevitVersionClass.GetElemParameter(columnType, "马牙槎宽度")
        p1.Set(mycKD / 304.8)
        Dim p2 As Parameter = RevitVersionClass.GetElemParameter(columnType, "马牙槎间距")
        p2.Set(mycJJ / 304.8)
        Dim p3 As Parameter = RevitVersionClass.GetElemParameter(columnType, "马牙槎高度")
        p3.Set(mycGD / 304.8)
        Select Case xz
            Case "L型"
                m_myc_l.Add(columnType)
            Case "T型"
                m_myc_t.Add(columnType)
            Case "十字型"
                m_myc_s.Add(columnType)
        End Select
    End Sub

    ''' <summary>
    ''' Classifies coverPt against two straight curves. It counts the curves whose both ends lie
    ''' more than 1.5 × distance from the point: 0 gives L型, 1 gives T型, 2 gives 十字型. For example,
    ''' with distance 0.8 and a point at one end of curve1 but mid-span on curve2, only curve2
    ''' counts, giving T型.
    ''' </summary>
    Private Function twoCurveOnPt(coverPt As XYZ, ByRef curve1 As Curve, ByRef curve2 As Curve, distance As Double) As String
        Dim i As Integer = 0
        Dim xz As String = ""
        ' Any curve that is not a Line, such as an arc, yields an empty string, which matches no
        ' shape branch in GetMycParamet.
        If curve1.GetType.Name <> "Line" OrElse curve2.GetType.Name <> "Line" Then Return xz
        If coverPt.DistanceTo(curve1.GetEndPoint(0)) > distance * 1.5 AndAlso coverPt.DistanceTo(curve1.GetEndPoint(1)) > distance * 1.5 Then i += 1
        If coverPt.DistanceTo(curve2.GetEndPoint(0)) > distance * 1.5 AndAlso coverPt.DistanceTo(curve2.GetEndPoint(1)) > distance * 1.5 Then i += 1
        Select Case i
            Case 0
                xz = "L型"
            Case 1
                xz = "T型"
            Case 2
                xz = "十字型"
        End Select
        Return xz
    End Function

#Region "获取构造柱边界盒"
    ''' <summary>
    ''' 获取构造柱边界盒
    ''' </summary>
    ''' <param name="b">构造柱宽度</param>
    ''' <param name="h">构造柱高度</param>
    ''' <param name="origin">构造柱原点</param>
    ''' <param name="level1">构造柱底标高</param>
    ''' <param name="level2">顶部标高</param>
    ''' <param name="offset1">底标高偏移</param>
    ''' <param name="offset2">顶标高偏移</param>
    ''' <returns>返回边界盒</returns>
    Private Function checkColumnByPoint(ByVal b As Double, ByVal h As Double, ByVal origin As XYZ,
                                        ByVal level1 As Level, ByVal level2 As Level,
                                        Optional ByVal offset1 As Double = 0,
                                        Optional ByVal offset2 As Double = 0) As BoundingBoxXYZ
        '获取边界盒
        Dim height As Double = 0.0
        ' Without a top level the height is just the offset difference and the base level is
        ' reused for the top. Otherwise the height is the level-to-level span less 0.06.
        If level2 Is Nothing Then
            height = offset2 - offset1
            level2 = level1
        Else
            height = level2.Elevation + offset2 - (level1.Elevation + offset1) - 0.06
        End If
        ' The box line lies along X only, centred on origin, so the box ignores any column
        ' rotation. Its base sits 1.64 above the column's bottom.
        Dim point1 As New XYZ(origin.X + h / 2, origin.Y, level1.Elevation + offset1 + 1.64)
        Dim point2 As New XYZ(origin.X - h / 2, origin.Y, level1.Elevation + offset1 + 1.64)
        '修改边界盒
        Dim boxLine As Line = Line.CreateBound(point1, point2)
        Dim box As New BoundingBoxXYZ
        ' The height is cut by the same 1.64 only when at least 0.5 would remain. For example,
        ' levels at 0 and 10 give 9.94, which is trimmed to 8.3.
        If height - 1.64 > 0.5 Then
            height = height - 1.64
        End If
        ' SetBoundingBoxByCurve fills the box from the line, width b and height, and its corners
        ' may come back unordered. The following lines put the smaller value of each axis into Min
        ' so the box can build a valid Outline.
        GeometryClass.SetBoundingBoxByCurve(boxLine, b, height, box, 1)
        Dim maxx As Double = Math.Max(box.Max.X, box.Min.X)
        Dim maxy As Double = Math.Max(box.Max.Y, box.Min.Y)
        Dim maxz As Double = Math.Max(box.Max.Z, box.Min.Z)
        Dim minx As Double = Math.Min(box.Max.X, box.Min.X)
        Dim miny As Double = Math.Min(box.Max.Y, box.Min.Y)
        Dim minz As Double = Math.Min(box.Max.Z, box.Min.Z)
        box.Max = New XYZ(maxx, maxy, maxz)
        box.Min = New XYZ(minx, miny, minz)
        Return box
    End Function

    ''' <summary>
    ''' Looks for a lower ceiling inside box and writes it to LevelUpOffset as an offset from
    ''' UpLevel. The highest beam underside between the bottom and top elevations wins. Floors are
    ''' checked only when no beam qualifies. When both levels are the same level, the base offset is
    ''' subtracted too. If nothing qualifies, LevelUpOffset is unchanged.
    ''' </summary>
    Private Sub getColumnUpset(box As BoundingBoxXYZ, DownLevel As Level, UpLevel As Level, LevelDownOffset As Double, ByRef LevelUpOffset As Double)
        ' A missing top level falls back to the bottom level, which makes the same-level branches
        ' below apply.
        If UpLevel Is Nothing Then
            UpLevel = DownLevel
        End If
        Dim boxfilter As New BoundingBoxIntersectsFilter(New Outline(box.Min, box.Max))
        Dim floorfilter As FilteredElementCollector = New FilteredElementCollector(m_activeDoc).OfClass(GetType(Floor)).WherePasses(boxfilter)
        Dim beamfilter As FilteredElementCollector = New FilteredElementCollector(m_activeDoc).OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(boxfilter)
        Dim beamElems As IList(Of Element) = beamfilter.ToElements
        Dim floorElems As IList(Of Element) = floorfilter.ToElements
        Dim maxTop As Double = Double.MinValue
        If beamElems IsNot Nothing Then
            For Each beamElem As Element In beamElems
                Dim beamCurve As Curve = GeometryGraphy.GetLocationCurve(beamElem)
                If beamCurve IsNot Nothing Then
                    Dim ol As Double = 0.0
                    Dim br As Double = 0.0
                    GeometryGraphy.GetBeamDimensionSize(m_activeDoc, beamElem, ol, br)
                    ' The beam's underside is its start-point Z minus br. For example, with levels
                    ' at 0 and 10, zero offsets and a beam at Z 10 with br 2, the underside 8
                    ' qualifies and the offset becomes 8 − 10 = −2.
                    If beamCurve.GetEndPoint(0).Z - br > DownLevel.ProjectElevation + LevelDownOffset AndAlso
                        beamCurve.GetEndPoint(0).Z - br < UpLevel.ProjectElevation + LevelUpOffset Then
                        If DownLevel.Id.ToString = UpLevel.Id.ToString Then
                            maxTop = Math.Max(maxTop, beamCurve.GetEndPoint(0).Z - br - UpLevel.ProjectElevation - LevelDownOffset)
                        Else
                            maxTop = Math.Max(maxTop, beamCurve.GetEndPoint(0).Z - br - UpLevel.ProjectElevation)
                        End If
                    End If
                End If
            Next
        End If
        If maxTop <> Double.MinValue Then
            LevelUpOffset = maxTop
        Else
            If floorElems IsNot Nothing Then
                For Each elem As Element In floorElems
                    ' The active view's box is preferred, with the model box used when the view
                    ' has none. Floors with no box at all are skipped.
                    Dim floorBox As BoundingBoxXYZ = elem.get_BoundingBox(m_activeDoc.ActiveView)
                    If floorBox Is Nothing Then
                        floorBox = elem.get_BoundingBox(Nothing)
                    End If
                    If floorBox Is Nothing Then Continue For
                    Dim bottom As Double = floorBox.Min.Z
                    If bottom > DownLevel.ProjectElevation + LevelDownOffset AndAlso
                        bottom < UpLevel.ProjectElevation + LevelUpOffset Then
                        ' Floor undersides closer than 0.19685 above the column base are ignored,
                        ' so a floor at the base is not taken as its ceiling.
                        If bottom - (DownLevel.ProjectElevation + LevelDownOffset) < 0.19685039370078738 Then Continue For
                        If DownLevel.Id.ToString = UpLevel.Id.ToString Then
                            maxTop = Math.Max(maxTop, bottom - UpLevel.ProjectElevation - LevelDownOffset)
                        Else
                            maxTop = Math.Max(maxTop, bottom - UpLevel.ProjectElevation)
                        End If
                    End If
                Next
            End If
            If maxTop <> Double.MinValue Then
                LevelUpOffset = maxTop
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取构造柱边界盒
    ''' </summary>
    ''' <param name="b">构造柱宽度</param>
    ''' <param name="h">构造柱高度</param>
    ''' <param name="origin">构造柱原点</param>
    ''' <param name="LevelDown">构造柱底标高</param>
    ''' <param name="LevelUp">顶部标高</param>
    ''' <returns>返回边界盒</returns>
    Private Function checkColumnAndWallByPoint(ByVal b As Double, ByVal h As Double, ByVal origin As XYZ,
                                        LevelDown As Level, LevelUp As Level, ByRef walls As List(Of Element), ByRef columns As List(Of Element),
                                        DownOffSet As Double, TopOffSet As Double) As BoundingBoxXYZ
        '获取边界盒
        Dim height As Double = 0.0
        ' The height is computed the same way as in checkColumnByPoint, but the base is raised
        ' only 0.03 and the height is not trimmed.
        If LevelUp Is Nothing Then
            height = TopOffSet - DownOffSet
            LevelUp = LevelDown
        Else
            height = LevelUp.Elevation + TopOffSet - (LevelDown.Elevation + DownOffSet) - 0.06
        End If
        Dim point1 As New XYZ(origin.X + h / 2, origin.Y, LevelDown.Elevation + DownOffSet + 0.03)
        Dim point2 As New XYZ(origin.X - h / 2, origin.Y, LevelDown.Elevation + DownOffSet + 0.03)
        '修改边界盒
        Dim boxLine As Line = Line.CreateBound(point1, point2)
        Dim box As New BoundingBoxXYZ
        ' Shrinking the width to 80% of b keeps walls that only touch the column's sides out of
        ' the results.
        GeometryClass.SetBoundingBoxByCurve(boxLine, b * 0.8, height, box, 1)
        ' Both ByRef lists are replaced, not appended to, so the caller gets only the elements
        ' found in this box.
        columns = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_StructuralColumns, box).ToList
        walls = RevitIntersectClass.GetElementByBoxAndType(m_activeDoc, GetType(Wall), box).ToList

        Return box
    End Function

#End Region

End Class
