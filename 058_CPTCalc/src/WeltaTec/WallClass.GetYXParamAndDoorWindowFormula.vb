' Provides WallClass helpers that measure elements crossing or hosted in a wall and turn their
' sizes into formula text. GetYXParam intersects each crossing element's solids with the wall
' solid. For each vertical planar or cylindrical face bounded by four edges, it records the plan
' line or arc plus its lowest and highest horizontal-edge elevations in millimetres.
' IsCalcSingleLB and MoveDoorWindowObjToWallLocation work against the current wall graphic
' CurGraphy, and MCDisRect derives an opening's area and perimeter from its boundary curves or
' curtain-grid cells. The ReturnDoorWindowFormula and ReturnHoleFormula overloads group sizes that
' agree within 1 unit and join string-table fragments with each group's count. The overloads
' without the condition-and-yxDoors combination zero merged entries in the caller's arrays, while
' the four-argument ReturnHoleFormula tracks used indices instead.
Imports CPTCalc
Imports CadLib.CommonModule
Imports WeltaTec.PubModule
Imports Autodesk.Revit.DB

Namespace Global.WeltaTec
Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Class-level whole-number height; the LevelLineGraphy objects built in GetYXParam carry their
    ''' own upheight and downheight and do not write this field.
    ''' </summary>
    Private upheight As Integer

#Region "建模计算"
    ''' <summary>
    ''' Returns Nothing when colCrossYX is Nothing or empty, and an empty collection when the wall
    ''' graphic of curEle cannot be built. Otherwise it returns a collection of LevelLineGraphy, one
    ''' per qualifying face, each holding the plan graphic, the bottom and top heights in mm and the
    ''' crossing element.
    ''' </summary>
    Private Function GetYXParam(ByVal curEle As Element, ByVal curSolid As Solid, ByVal colCrossYX As Collection) As Collection

        If colCrossYX Is Nothing Then Return Nothing
        If colCrossYX.Count = 0 Then Return Nothing


        Dim colReturn As New Collection

        If BaseGraphy.GetWallGraphy(curEle) Is Nothing Then
            Return colReturn
        End If

        For Each elem As Element In colCrossYX

            Dim Geos() As Solid = CalcGeometry3D.GetSolids(elem, False)
            ' Crossing elements without solid geometry add nothing.
            If Geos Is Nothing OrElse Geos.Length = 0 Then Continue For

            For Each item As Solid In Geos

                Dim curSecondSolid As Solid = Intersect.GetIntersectSolid(curSolid, item)
                ' When the intersection is missing or below PRECISION in volume, the whole solid
                ' of the crossing element is used instead, so an element that only touches the
                ' wall still contributes its own faces.
                If curSecondSolid Is Nothing OrElse curSecondSolid.Volume < PRECISION Then
                    curSecondSolid = item
                End If

                For Each face_ As Face In curSecondSolid.Faces

                    If TypeOf face_ Is PlanarFace Then
                        ' A normal with |Z| below 0.1 marks a vertical face, such as a side of an
                        ' extruded element; the normal is sampled at UV (0.5, 0.5).
                        If Math.Abs(face_.ComputeNormal(New UV(0.5, 0.5)).Z) < 0.1 Then

                            '获取拉伸面的线
                            Dim minA As Double = Double.MaxValue, maxA As Double = Double.MinValue, curve3 As CadLib.GraphicsBlock = Nothing
                            Dim lineCount As Integer = 0

                            For Each edgeArr As EdgeArray In face_.EdgeLoops
                                For Each edge2 As Edge In edgeArr
                                    If TypeOf edge2.AsCurve Is Line Then
                                        Dim Line1 As Line = edge2.AsCurve
                                        lineCount += 1
                                        If Math.Abs(Line1.Direction.Z) < 0.1 Then
                                            ' Z is in feet and 304.8 converts it to mm. For
                                            ' example, horizontal edges at Z = 0 and Z = 9.8425 ft
                                            ' give minA = 0 and maxA ≈ 3000 mm.
                                            Dim dA As Double = Line1.GetEndPoint(0).Z * 304.8
                                            If minA > dA Then
                                                minA = dA
                                            End If
                                            If maxA < dA Then
                                                maxA = dA
                                            End If
                                            ' Only the first horizontal edge builds the plan
                                            ' graphic, with its endpoints dropped to XY and
                                            ' converted to mm; the opposite edge of a rectangular
                                            ' face lies over it in plan.
                                            If curve3 Is Nothing Then
                                                Dim Pts(1) As CadLib.PointDouble
                                                Pts(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(Line1.GetEndPoint(0).X)
                                                Pts(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(Line1.GetEndPoint(0).Y)
                                                Pts(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(Line1.GetEndPoint(1).X)
                                                Pts(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(Line1.GetEndPoint(1).Y)
                                                curve3 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(Pts(0), Pts(1))
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                            ' Only faces with exactly four straight edges are kept, and each such
                            ' face of a solid adds its own entry. A box-shaped element therefore
                            ' yields one entry per vertical side.
                            If lineCount = 4 AndAlso curve3 IsNot Nothing Then
                                Dim ll As New LevelLineGraphy
                                ll.downheight = minA
                                ll.upheight = maxA
                                ll.elem = elem
                                ll.lineGraphy = curve3
                                colReturn.Add(ll)

                            End If
                        End If
                    ElseIf TypeOf face_ Is CylindricalFace Then

                        '获取拉伸面的线
                        Dim minA As Double = Double.MaxValue, maxA As Double = Double.MinValue, arc1 As CadLib.GraphicsBlock = Nothing
                        Dim lineCount As Integer = 0

                        For Each edgeArr As EdgeArray In face_.EdgeLoops
                            For Each edge1 As Edge In edgeArr
                                ' Unlike the planar branch, every edge is counted here, not only
                                ' arcs. A typical accepted face has two horizontal arcs and two
                                ' vertical lines.
                                lineCount += 1
                                If TypeOf edge1.AsCurve Is Arc Then
                                    Dim arcCurve As Arc = edge1.AsCurve
                                    ' This passes only when |Normal.Z| is within 1e-5 of 1, that is,
                                    ' for arcs lying flat in a horizontal plane.
                                    If Not Math.Abs(arcCurve.Normal.Z) < 1 - 0.00001 Then
                                        Dim dA As Double = arcCurve.GetEndPoint(0).Z * 304.8
                                        If minA > dA Then
                                            minA = dA
                                        End If
                                        If maxA < dA Then
                                            maxA = dA
                                        End If
                                        If arc1 Is Nothing Then
                                            arc1 = New CadLib.ArcBlock
                                            Dim pt As New CadLib.PointDouble
                                            pt.X = GraphicsMathLib.Unit.CovertToMilliMeters(arcCurve.Center.X)
                                            pt.Y = GraphicsMathLib.Unit.CovertToMilliMeters(arcCurve.Center.Y)
                                            Dim r1 As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arcCurve.Radius)

                                            Dim StartAngle1 As Double = 0.0, EndAngle1 As Double = 0.0
                                            ' TransAngle fills the start and end angles by
                                            ' reference from the Revit arc.
                                            RevitCXConversionLib.TransformGraphy.TransAngle(arcCurve, StartAngle1, EndAngle1)

                                            ' This replaces the ArcBlock created just above with
                                            ' the constructed arc graphic.
                                            arc1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pt, r1, StartAngle1, EndAngle1)
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        If lineCount = 4 AndAlso arc1 IsNot Nothing Then
                            Dim ll As New LevelLineGraphy
                            ll.downheight = minA
                            ll.upheight = maxA
                            ll.elem = elem
                            ll.lineGraphy = arc1
                            colReturn.Add(ll)

                        End If
                    End If

                Next


            Next

        Next

        Return colReturn

    End Function

    ''' <summary>
    ''' 判断是否为计算单立保
    ''' </summary>
    ''' <param name="graphy"></param>
    ''' <param name="WQM"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsCalcSingleLB(ByVal graphy As CadLib.GraphicsBlock, ByVal WQM As Collection, ByVal topHeight As Double,
                                    ByVal downheight As Double) As Boolean
        ' Returns True as soon as any element in WQM overlaps the given height range, runs
        ' parallel to CurGraphy and has a wall graphic that overlaps graphy. It returns False on
        ' Nothing or empty input, or when no element passes all three tests.
        If WQM Is Nothing OrElse WQM.Count = 0 OrElse graphy Is Nothing Then Return False

        For Each wqm_ As Element In WQM
            Dim wallUH As Double = 0.0, wallDH As Double = 0.0
            ' Fills wallUH and wallDH by reference with the element's absolute top and bottom
            ' heights.
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wqm_, wallUH, wallDH)

            ' The Integer assignments round to the nearest whole value, with .5 going to the even
            ' value. For both the wall range and the given range, the top height is passed first.
            Dim startWD As Integer = wallUH, endWD As Integer = wallDH, upH As Integer = topHeight, dowH As Integer = downheight
            Dim limitValue As Integer = 0

            If BaseGraphy.IsCross(startWD, endWD, upH, dowH, limitValue) Then

                ' The element's component line must be parallel to the current wall graphic before
                ' the plan overlap is tested.
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wqm_), CurGraphy) Then

                    Dim MCGraphy As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(wqm_)
                    If GraphicsMathLib.OverlayClass.IsOverGraphy(graphy, MCGraphy) Then
                        Return True
                    End If

                End If

            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' True only for Revit Wall instances, which include curtain walls.
    ''' </summary>
    Private Function IsRevitWallType(ByVal elem As Element) As Boolean
        If TypeOf elem Is Wall Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function IsStaightWall(ByVal colFace As Collection) As Boolean
        ' Nothing or an empty face collection counts as straight, and a single cylindrical face
        ' makes the wall curved.
        If colFace Is Nothing OrElse colFace.Count = 0 Then Return True

        For Each item As Face In colFace
            If TypeOf item Is CylindricalFace Then Return False
        Next

        Return True
    End Function


    ''' <summary>
    ''' Builds the outline of mcdElem as seen on hostWall, returns it through curveArrArr, sums its
    ''' 2D areas into area and adds its perimeters to len. The result is True when there is nothing
    ''' to measure, and otherwise only when at least one graphic yields an area.
    ''' </summary>
    Private Function MCDisRect(ByVal mcdElem As Element, ByVal hostWall As Element, ByRef area As Double, ByRef len As Double, Optional ByRef curveArrArr As CurveArrArray = Nothing) As Boolean


        Dim loop0 As Collection = Nothing
        If TypeOf mcdElem Is Opening Then
            If TypeOf hostWall Is Wall Then
                ' An Opening in a Wall takes its boundary with the wall width; every other case
                ' uses the appointed line/arc boundary.
                loop0 = CalcGeometry3D.GetOpeningBoundary(mcdElem, DirectCast(hostWall, Wall).Width)
            Else
                loop0 = CalcGeometry3D.GetAppointLineArc(m_app, mcdElem, True)
            End If

        Else
            loop0 = CalcGeometry3D.GetAppointLineArc(m_app, mcdElem, True)
        End If

        CalcGeometry3D.FilterLineArc(loop0, hostWall)

        Dim col As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(loop0)
        ' curveArrArr is always replaced here, so any value the caller passed in is discarded.
        curveArrArr = New CurveArrArray

        ' With no boundary curves, only a curtain wall can still give an outline, taken from its
        ' grid cells.
        If loop0 Is Nothing OrElse loop0.Count = 0 Then
            If TypeOf mcdElem Is Wall Then

                Dim mcdWallStyle As WallType = m_doc.GetElement(mcdElem.GetTypeId)
                If mcdWallStyle.Kind = WallKind.Curtain Then
                    Dim curtainCells As List(Of CurtainCell) = DirectCast(mcdElem, Wall).CurtainGrid.GetCurtainCells
                    If curtainCells IsNot Nothing AndAlso curtainCells.Count > 0 Then
                        For Each item As CurtainCell In curtainCells
                            '是矩形幕墙时,可能会有nothing空指出
                            Try
                                For Each item1 As CurveArray In item.CurveLoops
                                    curveArrArr.Append(item1)
                                Next
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If


            End If
        Else

            ' Otherwise the closed door/window curve set becomes one CurveArray loop.
            If col IsNot Nothing AndAlso col.Count > 0 Then
                Dim arr As New CurveArray
                For Each item As Autodesk.Revit.DB.Curve In col
                    arr.Append(item)
                Next
                curveArrArr.Append(arr)
            End If

        End If



        ' area is reset but len is not, so perimeters add onto whatever value the caller passed.
        area = 0.0
        Dim listGraphy As List(Of CadLib.GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy1(curveArrArr)

        ' With no 2D graphics, this returns True while area stays 0.
        If listGraphy Is Nothing OrElse listGraphy.Count = 0 Then Return True

        Dim headArea As Double = 0.0, headLen As Double = 0.0, headWidth As Double = 0.0
        Dim gotArea As Boolean = False
        For Each graphy1 As CadLib.GraphicsBlock In listGraphy
            If graphy1 Is Nothing Then Continue For
            ' gotArea becomes True if any graphic yields an area; the areas and lengths are summed
            ' over all graphics.
            If BaseGraphy.CalcArea(graphy1, headLen, headWidth, headArea) Then
                gotArea = True
            End If
            len += graphy1.CalcLen()
            area += headArea
        Next

        Return gotArea
    End Function


    '''<summary>
    ''' 把门窗移动到墙中线的位置
    ''' </summary>
    ''' <param name="doorWindowObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MoveDoorWindowObjToWallLocation(ByVal doorWindowObj As CadLib.GraphicsBlock) As CadLib.GraphicsBlock

        ' Takes the start point of CurGraphy, measures its distance to the line through the
        ' door/window endpoints and passes that distance and point to GetMoveObj to get the
        ' shifted graphic.
        Dim wtPt As New CadLib.PointDouble
        Dim wtEndPt As New CadLib.PointDouble
        CurGraphy.GetBegEndPoint(wtPt, wtEndPt)
        Dim pt1 As New CadLib.PointDouble
        Dim pt2 As New CadLib.PointDouble
        doorWindowObj.GetBegEndPoint(pt1, pt2)
        Dim dist As Double = GraphicsMathLib.ComponentMath.GetPtToLine(pt1, pt2, wtPt)
        Return GraphicsMathLib.LayerObjectClass.GetMoveObj(doorWindowObj, dist, wtPt)

    End Function

    ''' <summary>
    ''' Groups width/height pairs that match within 1 unit and emits one term per group. For
    ''' example, widths {900, 900, 1500} and heights {2100, 2100, 1800} give a counted term for 0.9
    ''' and 2.1 with count 2, then a single term for 1.5 and 1.8.
    ''' </summary>
    Private Function ReturnDoorWindowFormula(ByVal doorWidths() As Double, ByVal doorHeights() As Double) As String
        If doorWidths Is Nothing OrElse doorWidths.Length = 0 Then Return ""


        Dim strFormula As String = ""

        If strFormula Is Nothing Then
            Return ""
        End If

        Dim number As Integer = 1
        For i As Integer = 0 To doorWidths.Length - 1
            ' doorHeights must be at least as long as doorWidths, because it is indexed with the
            ' same i.
            Dim doorW As Double = doorWidths(i), doorH As Double = doorHeights(i)
            For j As Integer = i + 1 To doorWidths.Length - 1
                ' A later entry j merges into i only when entry i has a non-zero width and height
                ' and both of j's values are within 1 of i's.
                If Not doorWidths(i) = 0 And Not doorHeights(i) = 0 AndAlso Math.Abs(doorW - doorWidths(j)) < 1 And Math.Abs(doorH - doorHeights(j)) < 1 Then
                    number += 1
                    ' Merged entries are zeroed in the caller's own arrays, so those arrays come
                    ' back changed and later entries skip them via the doorW = 0 test.
                    doorWidths(j) = 0
                    doorHeights(j) = 0
                End If
            Next

            ' Single items use only the dimensions and the 4908 suffix; groups add the 6744 prefix
            ' and the count between the 6750 and 6758 fragments.
            If number = 1 Then

                If Not doorW = 0 Then
                    strFormula += CTDbl(doorW / 1000) + StringResources.StringTable.GetString(6730) + CTDbl(doorH / 1000) + StringResources.StringTable.GetString(4908)
                End If
            Else
                If Not doorW = 0 Then
                    strFormula += StringResources.StringTable.GetString(6744) + CTDbl(doorW / 1000) + StringResources.StringTable.GetString(6730) + CTDbl(doorH / 1000) + StringResources.StringTable.GetString(6750) & number & StringResources.StringTable.GetString(6758)
                End If

            End If


            ' The count restarts for each entry so groups do not carry over.
            number = 1
        Next

        Return strFormula

    End Function

    ''' <summary>
    ''' Same grouping as the two-array overload for width/height pairs, followed by a second pass
    ''' over single values in yxDoors. It returns an empty string only when both inputs are Nothing
    ''' or empty.
    ''' </summary>
    Private Function ReturnDoorWindowFormula(ByVal doorWidths() As Double, ByVal doorHeights() As Double, ByVal yxDoors() As Double) As String
        If (doorWidths Is Nothing OrElse doorWidths.Length = 0) AndAlso (yxDoors Is Nothing OrElse yxDoors.Length = 0) Then Return ""


        Dim strFormula As String = ""

        If strFormula Is Nothing Then
            Return ""
        End If

        Dim number As Integer = 1

        If doorWidths IsNot Nothing AndAlso doorWidths.Length <> 0 Then

            For i As Integer = 0 To doorWidths.Length - 1
                Dim doorW As Double = doorWidths(i), doorH As Double = doorHeights(i)
                For j As Integer = i + 1 To doorWidths.Length - 1
                    If Not doorWidths(i) = 0 And Not doorHeights(i) = 0 AndAlso Math.Abs(doorW - doorWidths(j)) < 1 And Math.Abs(doorH - doorHeights(j)) < 1 Then
                        number += 1
                        doorWidths(j) = 0
                        doorHeights(j) = 0
                    End If
                Next

                If number = 1 Then

                    If Not doorW = 0 Then

                        strFormula += CTDbl(doorW / 1000) + StringResources.StringTable.GetString(6730) + CTDbl(doorH / 1000) + StringResources.StringTable.GetString(4908)
                    End If
                Else
                    If Not doorW = 0 Then
                        strFormula += StringResources.StringTable.GetString(6744) + CTDbl(doorW / 1000) + StringResources.StringTable.GetString(6730) + CTDbl(doorH / 1000) + StringResources.StringTable.GetString(6750) & number & StringResources.StringTable.GetString(6758)

                    End If

                End If

                number = 1
            Next


        End If

        ' yxDoors entries are grouped on their own, with equality within 1, and matches are zeroed
        ' in the caller's array.
        If yxDoors IsNot Nothing AndAlso yxDoors.Length <> 0 Then


            number = 1
            For i As Integer = 0 To yxDoors.Length - 1
                Dim doorW As Double = yxDoors(i)
                ' Zero entries are skipped, including those zeroed by an earlier match.
                If doorW = 0 Then Continue For
                For j As Integer = i + 1 To yxDoors.Length - 1
                    If yxDoors(j) <> 0 AndAlso Math.Abs(doorW - yxDoors(j)) < 1 Then
                        number += 1
                        yxDoors(j) = 0
                    End If
                Next

                If number = 1 Then

                    ' The value is divided by 1,000,000, so 1,500,000 is written as 1.5.
                    strFormula += CTDbl(doorW / 1000 / 1000) + StringResources.StringTable.GetString(4908)
                Else
                    strFormula += StringResources.StringTable.GetString(6744) + CTDbl(doorW / 1000 / 1000) + StringResources.StringTable.GetString(6730) & number & StringResources.StringTable.GetString(36746)


                End If

                number = 1
            Next


        End If

        Return strFormula

    End Function

    ''' <summary>
    ''' Like ReturnDoorWindowFormula, except that entries whose width × height is at most condition
    ''' are dropped and zeroed. With condition = 500000, a 600 × 800 entry (480000) is left out.
    ''' </summary>
    Private Function ReturnHoleFormula(ByVal doorWidths() As Double, ByVal doorHeights() As Double, ByVal condition As Double) As String
        If doorWidths Is Nothing OrElse doorWidths.Length = 0 Then Return ""

        Dim strFormula As String = ""
        If strFormula Is Nothing Then
            Return ""
        End If

        Dim number As Integer = 1
        For i As Integer = 0 To doorWidths.Length - 1
            Dim doorW As Double = doorWidths(i), doorH As Double = doorHeights(i)

            ' Dropped entries are zeroed in the caller's arrays, so they also cannot be merged
            ' into later entries.
            If doorW * doorH <= condition Then
                doorWidths(i) = 0
                doorHeights(i) = 0
                Continue For
            End If

            For j As Integer = i + 1 To doorWidths.Length - 1
                If Not doorWidths(i) = 0 And Not doorHeights(i) = 0 AndAlso Math.Abs(doorW - doorWidths(j)) < 1 And Math.Abs(doorH - doorHeights(j)) < 1 Then
                    number += 1
                    doorWidths(j) = 0
                    doorHeights(j) = 0
                End If
            Next

            If number = 1 Then

                If Not doorW = 0 Then
                    strFormula += CTDbl(doorW / 1000) + StringResources.StringTable.GetString(6730) + CTDbl(doorH / 1000) + StringResources.StringTable.GetString(4908)
                End If
            Else
                If Not doorW = 0 Then
                    strFormula += StringResources.StringTable.GetString(6744) + CTDbl(doorW / 1000) + StringResources.StringTable.GetString(6730) + CTDbl(doorH / 1000) + StringResources.StringTable.GetString(6750) & number & StringResources.StringTable.GetString(6758)
                End If

            End If


            number = 1
        Next

        Return strFormula

    End Function

    ''' <summary>
    ''' Combines the condition filter with yxDoors values. Used indices are kept in listOld instead
    ''' of zeroing, so the caller's arrays stay unchanged.
    ''' </summary>
    Private Function ReturnHoleFormula(ByVal doorWidths() As Double, ByVal doorHeights() As Double, ByVal yxDoors() As Double, ByVal condition As Double) As String

        If (doorWidths Is Nothing OrElse doorWidths.Length = 0) AndAlso (yxDoors Is Nothing OrElse yxDoors.Length = 0) Then Return ""

        Dim strFormula As String = ""
        If strFormula Is Nothing Then
            Return ""
        End If

        Dim number As Integer = 1
        ' listOld holds indices already emitted, merged or filtered out, so each index is handled
        ' once per pass.
        Dim listOld As New List(Of Integer)

        If doorWidths IsNot Nothing AndAlso doorWidths.Length <> 0 Then

            For i As Integer = 0 To doorWidths.Length - 1

                If listOld.Contains(i) Then Continue For

                Dim doorW As Double = doorWidths(i), doorH As Double = doorHeights(i)

                If doorW * doorH <= condition Then
                    listOld.Add(i)
                    Continue For
                End If

                For j As Integer = i + 1 To doorWidths.Length - 1
                    If listOld.Contains(j) Then Continue For
                    ' Later entries are not tested against condition here; a match within 1 of an
                    ' accepted entry is merged into its count.
                    If Not doorWidths(i) = 0 And Not doorHeights(i) = 0 AndAlso Math.Abs(doorW - doorWidths(j)) < 1 And Math.Abs(doorH - doorHeights(j)) < 1 Then
                        number += 1
                        listOld.Add(j)
                    End If
                Next

                If number = 1 Then
                    If Not doorW = 0 Then
                        strFormula += CTDbl(doorW / 1000) + StringResources.StringTable.GetString(6730) + CTDbl(doorH / 1000) + StringResources.StringTable.GetString(4908)
                    End If
                Else
                    If Not doorW = 0 Then
                        strFormula += StringResources.StringTable.GetString(6744) + CTDbl(doorW / 1000) + StringResources.StringTable.GetString(6730) + CTDbl(doorH / 1000) + StringResources.StringTable.GetString(6750) & number & StringResources.StringTable.GetString(6758)

                    End If

                End If
                listOld.Add(i)
                number = 1
            Next

        End If

        ' Index tracking restarts because yxDoors is indexed separately from the width/height
        ' arrays.
        listOld = New List(Of Integer)

        If yxDoors IsNot Nothing AndAlso yxDoors.Length <> 0 Then


            number = 1
            For i As Integer = 0 To yxDoors.Length - 1
                If listOld.Contains(i) Then Continue For
                Dim doorW As Double = yxDoors(i)
                ' yxDoors values are compared with condition directly. With a non-negative
                ' condition, zero values are dropped here before the zero check below.
                If doorW <= condition Then
                    listOld.Add(i)
                    Continue For
                End If
                If doorW = 0 Then Continue For
                For j As Integer = i + 1 To yxDoors.Length - 1
                    If listOld.Contains(j) Then Continue For
                    If yxDoors(j) <= condition Then
                        listOld.Add(j)
                        Continue For
                    End If
                    If yxDoors(j) <> 0 AndAlso Math.Abs(doorW - yxDoors(j)) < 1 Then
                        number += 1
                        listOld.Add(j)
                    End If
                Next

                If number = 1 Then

                    strFormula += CTDbl(doorW / 1000 / 1000) + StringResources.StringTable.GetString(4908)
                Else
                    ' Grouped single values use the 6730 fragment before the count and end with
                    ' the 36746 fragment instead of 6758.
                    strFormula += StringResources.StringTable.GetString(6744) + CTDbl(doorW / 1000 / 1000) + StringResources.StringTable.GetString(6730) & number & StringResources.StringTable.GetString(36746)


                End If

                listOld.Add(i)
                number = 1
            Next


        End If

        Return strFormula

    End Function

#End Region

End Class
End Namespace
