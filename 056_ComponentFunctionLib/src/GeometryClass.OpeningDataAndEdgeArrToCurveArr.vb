' Turns wall face edge loops into curve loops and derives opening data from them: bottom lines,
' top heights and placement points of wall openings, plus the structural material names of wall
' types in use. GetOpeningDLines, GetOpeningZMaxs and GetOpeningLocation all skip entry 0 of a
' loop list and read openings from entry 1 onward. The EdgeArr conversions build such lists. The
' plain versions copy edges to curves in order, and the Ex versions also pass the curves through
' GeometryMath.GetCloseCurveArr. GetOpeningLocation2 and GetOpeningLocation place an opening from
' its bounding box or from its matching edge loop. GetOpeningData supplies width and height from
' the opening's type parameters.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RevitDevHelper
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports System.Collections
Imports System.Linq

Partial Public Class GeometryClass


    ''' <summary>
    ''' 获取洞口底边线
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="wall"></param>
    ''' <param name="edgeAA"></param>
    ''' <param name="offset"></param>
    ''' <param name="bSorting">是否按照从小到大的顺序排列,与墙相同的方向</param>
    ''' <returns></returns>
    Public Shared Function GetOpeningDLines(doc As Document, wall As Wall, edgeAA As CurveArrArray, offset As XYZ, Optional bSorting As Boolean = True) As List(Of Curve)
        Dim dLines As New List(Of Curve)
        ' Entry 0 is never read as an opening, so a list with one entry has no openings. An empty
        ' list also ends with an empty result, because the loop below then runs zero times.
        If edgeAA Is Nothing OrElse edgeAA.Size = 1 Then
            Return dLines
        End If
        ' The wall's location curve decides both how each bottom edge is rebuilt and how the
        ' results are sorted. Only Line and Arc are handled, and for any other type no curves are
        ' returned.
        Dim wallLine As Curve = GeometryGraphy.GetLocationCurve(wall)
        For i = 1 To edgeAA.Size - 1
            Dim curveArr As CurveArray = edgeAA.Item(i)
            Dim dLine As Curve = Nothing
            ' A two-curve loop is treated as a hole split into two halves, and its bottom is
            ' rebuilt from both curves rather than picked from them.
            If curveArr.Size = 2 Then
                Dim dL0 = curveArr.Item(0)
                Dim dL1 = curveArr.Item(1)
                Dim edP0 As XYZ
                Dim edP1 As XYZ
                '以下根据圆柱体孔洞的形状修改
                Dim pp0 As XYZ = dL0.GetEndPoint(0)
                Dim pp1 As XYZ = dL0.GetEndPoint(1)
                ' ComputeDerivatives(0.5, True).Origin is the point halfway through each curve's
                ' normalized parameter range. When dL0 is horizontal, its ends drop to the lower
                ' of the two midpoints: for dL0 from (0,0,1) to (2,0,1), with midpoints at Z 2 and
                ' Z 0, this gives edP0 = (0,0,0) and edP1 = (2,0,0).
                If Math.Abs(pp0.Z - pp1.Z) < 0.0001 Then
                    Dim dir1 = dL0.ComputeDerivatives(0.5, True).Origin
                    Dim dir2 = dL1.ComputeDerivatives(0.5, True).Origin
                    Dim ZMinTemp = Math.Min(dir1.Z, dir2.Z)
                    Dim pOriginal = New XYZ(0, 0, ZMinTemp - pp0.Z)
                    edP0 = pp0 + pOriginal
                    edP1 = pp1 + pOriginal
                Else
                    ' Otherwise the two midpoints become the ends, both moved by the shift that
                    ' takes dL0's midpoint to dL0's lower end. With dL0 from Z 0 to Z 2 and
                    ' midpoints at (-1,0,1) and (1,0,1), the ends land at (-1,0,0) and (1,0,0).
                    Dim dir1 = dL0.ComputeDerivatives(0.5, True).Origin
                    Dim dir2 = dL1.ComputeDerivatives(0.5, True).Origin
                    Dim ZMinTemp = Math.Min(pp0.Z, pp1.Z)
                    Dim pOriginal = New XYZ(0, 0, ZMinTemp - dir1.Z)
                    edP0 = dir1 + pOriginal
                    edP1 = dir2 + pOriginal
                End If

                ' The rebuilt bottom follows the wall's curve type: a straight segment for a
                ' straight wall and an arc for a curved one.
                If wallLine.GetType() = GetType(Line) Then
                    Dim line As Line = CreateLine(edP0, edP1)
                    dLine = line
                ElseIf wallLine.GetType() = GetType(Arc) Then
                    '弧形墙洞口底线与原线同圆心
                    Dim wAc = TryCast(wallLine, Arc)
                    ' The centre is lifted to edP0's height so the angles below are measured in
                    ' that plane; edP1's height is not used for the centre.
                    Dim oC As New XYZ(wAc.Center.X, wAc.Center.Y, edP0.Z)
                    Dim dv1 = edP0 - oC
                    Dim dv2 = edP1 - oC
                    ' AngleTo only returns 0 to pi; flipping on a clockwise turn from the arc's X
                    ' direction gives a full 0 to 2*pi angle in the arc's own axes.
                    Dim ag1 = wAc.XDirection.AngleTo(dv1)
                    If wAc.XDirection.CrossProduct(dv1).Z < 0 Then
                        ag1 = Math.PI * 2 - ag1
                    End If
                    Dim ag2 = wAc.XDirection.AngleTo(dv2)
                    If wAc.XDirection.CrossProduct(dv2).Z < 0 Then
                        ag2 = Math.PI * 2 - ag2
                    End If
                    ' dz is the Z of the arc's normal, which is +1 or -1 for an arc in a
                    ' horizontal plane. It flips the angles' sign when the arc's axes turn
                    ' clockwise seen from above.
                    Dim dz = wAc.XDirection.CrossProduct(wAc.YDirection).Z

                    ag1 *= dz
                    ag2 *= dz
                    ' After this swap ag1 is the smaller angle, so Arc.Create receives an
                    ' increasing range.
                    If (ag1 > ag2) Then
                        Dim ag = ag1
                        ag1 = ag2
                        ag2 = ag
                    End If
                    ' A span over pi means the short way between the ends crosses angle 0, so ag2
                    ' is taken back one turn and the pair is swapped. For example, ag1 = 0.1 and
                    ' ag2 = 6.1 become ag1 ≈ -0.18 and ag2 = 0.1, an arc of about 0.28 rad instead
                    ' of 6.0.
                    If (ag2 - ag1 > Math.PI) Then
                        ag2 -= Math.PI * 2
                        Dim ag = ag1
                        ag1 = ag2
                        ag2 = ag
                    End If
                    ' The bottom arc uses the wall's radius and axes, not the distance from edP0
                    ' to the centre.
                    Dim arc = Autodesk.Revit.DB.Arc.Create(oC, wAc.Radius, ag1, ag2, wAc.XDirection, wAc.YDirection)
                    dLine = arc
                End If
            ElseIf curveArr.Size = 3 Then '三角形的底边
                Dim iColor As Integer = -1
                Dim ZMinTemp As Double = 99999
                For Each aLine As Curve In curveArr
                    iColor += 1
                    ' This is a running minimum of the lower ends of the curves seen so far.
                    ZMinTemp = Math.Min(ZMinTemp, Math.Min(aLine.GetEndPoint(0).Z, aLine.GetEndPoint(1).Z))
                    ' A curve counts as horizontal when its end heights are equal by
                    ' GeometryMath.double_equals. Later candidates are compared against dLine,
                    ' which may already have been lowered, and only a strictly lower start
                    ' replaces it.
                    If GeometryMath.double_equals(aLine.GetEndPoint(0).Z, aLine.GetEndPoint(1).Z) Then '底边
                        If dLine Is Nothing Then
                            dLine = aLine
                        Else
                            If aLine.GetEndPoint(0).Z < dLine.GetEndPoint(0).Z Then
                                dLine = aLine
                            End If
                        End If
                    End If
                    If Not dLine Is Nothing Then
                        ' The chosen bottom edge is moved to the height of ZMinTemp, so after the
                        ' loop it sits at the loop's lowest height.
                        If (Not GeometryMath.double_equals(dLine.GetEndPoint(0).Z, ZMinTemp)) Then
                            dLine = CreateLine(New XYZ(dLine.GetEndPoint(0).X, dLine.GetEndPoint(0).Y, ZMinTemp), New XYZ(dLine.GetEndPoint(1).X, dLine.GetEndPoint(1).Y, ZMinTemp))
                        End If
                    End If
                Next
            Else
                ' For loops of one curve, or of four or more, the horizontal curve with the lowest
                ' start height is kept unchanged. Ties keep the first one found, and a loop with
                ' no horizontal curve yields no bottom.
                Dim iColor As Integer = -1
                For Each aLine As Curve In curveArr
                    iColor += 1
                    If GeometryMath.double_equals(aLine.GetEndPoint(0).Z, aLine.GetEndPoint(1).Z) Then '底边
                        If dLine Is Nothing Then
                            dLine = aLine
                        Else
                            If aLine.GetEndPoint(0).Z < dLine.GetEndPoint(0).Z Then
                                dLine = aLine
                            End If
                        End If
                    End If
                Next
            End If

            ' Openings with no bottom curve are skipped, so the result can have fewer entries than
            ' there are openings, and its entries need not line up with GetOpeningZMaxs.
            If dLine Is Nothing Then Continue For

            ' Only Line bottoms are kept on a straight wall and only Arc bottoms on a curved one;
            ' a bottom of the other kind is dropped here.
            If wallLine.GetType() = GetType(Line) Then
                Dim wLine As Line = TryCast(wallLine, Line)
                Dim line As Line = TryCast(dLine, Line)
                Dim Dir0 = wLine.Direction
                If line IsNot Nothing Then
                    ' offset is applied to straight bottoms. A bottom whose direction is more than
                    ' 0.0001 rad off the wall direction is rebuilt end for end, so an antiparallel
                    ' bottom comes out running the same way as the wall.
                    line = line.CreateTransformed(Transform.CreateTranslation(offset))
                    Dim dir1 = line.Direction
                    If Dir0.AngleTo(dir1) < 0.0001 Then
                        dLines.Add(line)
                    Else
                        Dim revLine As Line = Nothing
                        revLine = CreateLine(line.GetEndPoint(1), line.GetEndPoint(0))
                        dLines.Add(revLine)
                    End If


                End If
            ElseIf wallLine.GetType() = GetType(Arc) Then
                Dim wAc = TryCast(wallLine, Arc)
                '弧形墙洞口底线与原线同圆心
                Dim dAc As Arc = TryCast(dLine, Arc)
                If dAc IsNot Nothing Then
                    Dim e0 = dAc.GetEndParameter(0)
                    Dim e1 = dAc.GetEndParameter(1)
                    ' The arc is rebuilt on the bottom arc's centre with the wall's radius and
                    ' axes, keeping the bottom arc's end parameters.
                    Dim arc = Autodesk.Revit.DB.Arc.Create(dAc.Center, wAc.Radius, e0, e1, wAc.XDirection, wAc.YDirection)
                    dLines.Add(arc)
                End If
            End If
        Next


        '排序
        Dim dLinesSorted As New List(Of Curve)
        ' This is an insertion sort along the wall. Straight bottoms are keyed by squared plan
        ' distance from the wall's start point to each bottom's start point, and arcs by their
        ' start parameter.
        If bSorting = True Then
            If wallLine.GetType().Name = "Line" Then
                Dim wLine As Line = TryCast(wallLine, Line)
                For Each line As Line In dLines
                    Dim len0 = (wallLine.GetEndPoint(0).X - line.GetEndPoint(0).X) * (wallLine.GetEndPoint(0).X - line.GetEndPoint(0).X) +
                    (wallLine.GetEndPoint(0).Y - line.GetEndPoint(0).Y) * (wallLine.GetEndPoint(0).Y - line.GetEndPoint(0).Y)
                    If dLinesSorted.Count = 0 Then
                        dLinesSorted.Add(line)
                    Else
                        ' Scanning down to 0 leaves index at the smallest j whose key is greater
                        ' than the new key. The new item therefore goes before the first larger
                        ' key and after any equal ones: keys [1, 4, 9] and a new 5 give index 2
                        ' and [1, 4, 5, 9].
                        Dim index As Integer = -1
                        For j = dLinesSorted.Count - 1 To 0 Step -1
                            Dim len1 = (wallLine.GetEndPoint(0).X - dLinesSorted(j).GetEndPoint(0).X) * (wallLine.GetEndPoint(0).X - dLinesSorted(j).GetEndPoint(0).X) +
                            (wallLine.GetEndPoint(0).Y - dLinesSorted(j).GetEndPoint(0).Y) * (wallLine.GetEndPoint(0).Y - dLinesSorted(j).GetEndPoint(0).Y)
                            If len0 < len1 Then
                                index = j
                            End If
                        Next
                        If index <> -1 Then '插入
                            dLinesSorted.Insert(index, line)
                        Else
                            dLinesSorted.Add(line)
                        End If
                    End If
                Next
            ElseIf wallLine.GetType().Name = "Arc" Then
                Dim wAc = TryCast(wallLine, Arc)
                Dim ep0 = wAc.GetEndParameter(0)
                Dim ep1 = wAc.GetEndParameter(1)

                For Each dAc As Arc In dLines
                    ' Arc keys are start parameters; for arcs built by Arc.Create above, these are
                    ' the start angles passed in.
                    Dim len0 = dAc.GetEndParameter(0)
                    If dLinesSorted.Count = 0 Then
                        dLinesSorted.Add(dAc)
                    Else
                        Dim index As Integer = -1
                        For j = dLinesSorted.Count - 1 To 0 Step -1
                            Dim len1 = dLinesSorted(j).GetEndParameter(0)
                            If len0 < len1 Then
                                index = j
                            End If
                        Next
                        If index <> -1 Then '插入
                            dLinesSorted.Insert(index, dAc)
                        Else
                            dLinesSorted.Add(dAc)
                        End If
                    End If
                Next
            End If
        End If
        ' With sorting off, or with nothing to sort, the unsorted dLines list itself is returned.
        If dLinesSorted.Count = 0 Then
            dLinesSorted = dLines
        End If
        Return dLinesSorted
    End Function


    ''' <summary>
    ''' 获取洞口最高点
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <param name="edgeAA"></param>
    ''' <returns></returns>
    Public Shared Function GetOpeningZMaxs(wall As Wall, edgeAA As CurveArrArray) As List(Of Double)
        ' There is one entry per loop past entry 0, in loop order, and no loop is skipped. An
        ' empty loop contributes the value -9999.9.
        Dim ZMaxs As New List(Of Double)
        If edgeAA Is Nothing OrElse edgeAA.Size = 1 Then
            Return ZMaxs
        End If
        For i = 1 To edgeAA.Size - 1
            Dim curveArr As CurveArray = edgeAA.Item(i)
            Dim ZMax As Double = -9999.9
            For Each dLine As Curve In curveArr
                ' A ZMax below -9999 means no curve has been read yet, so the first curve seeds it
                ' with its higher end.
                If ZMax < -9999 Then
                    If dLine.GetEndPoint(1).Z > dLine.GetEndPoint(0).Z Then
                        ZMax = dLine.GetEndPoint(1).Z
                    Else
                        ZMax = dLine.GetEndPoint(0).Z
                    End If
                End If
                If dLine.GetType() = GetType(Line) Then
                    If dLine.GetEndPoint(1).Z > dLine.GetEndPoint(0).Z Then
                        ZMax = Math.Max(ZMax, dLine.GetEndPoint(1).Z)
                    Else
                        ZMax = Math.Max(ZMax, dLine.GetEndPoint(0).Z)
                    End If
                Else
                    If dLine.GetEndPoint(1).Z > dLine.GetEndPoint(0).Z Then
                        ZMax = Math.Max(ZMax, dLine.GetEndPoint(1).Z)
                    Else
                        ZMax = Math.Max(ZMax, dLine.GetEndPoint(0).Z)
                    End If
                    ' For curves other than lines the middle point is checked too, since an arc
                    ' can rise above both its ends. A half circle with ends at Z 1 and its middle
                    ' at Z 2 gives 2; no other points of the curve are sampled.
                    Dim pp = dLine.ComputeDerivatives(0.5, True).Origin
                    ZMax = Math.Max(ZMax, pp.Z)
                End If
            Next
            ZMaxs.Add(ZMax)
        Next
        Return ZMaxs
    End Function
    ''' <summary>
    ''' 根据洞口的中心点将洞口的实际几何中心点投影到墙的中心线上，并合理计算标高
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="opening"></param>
    ''' <param name="wallCurve"></param>
    ''' <param name="OH">洞口的OffsetHeight</param>
    ''' <returns></returns>
    Public Shared Function GetOpeningLocation2(doc As Document, opening As FamilyInstance, wallCurve As Curve, OH As Double) As XYZ
        Dim oLevel As Level = doc.GetElement(opening.LevelId)
        Dim oDetH As Double = opening.Parameter(CType(-1001361, BuiltInParameter)).AsDouble
        ' oD is computed once and used as the Z of every point built below.
        Dim oD As Double = oDetH + oLevel.Elevation + OH '多层墙在不同层洞口标高
        ' The bounding box is taken in the active view, so the result depends on that view. Its
        ' plan corners are flattened to oD and joined into a diagonal, whose centre from
        ' GetCenterPtForCurve is the opening's plan centre.
        Dim max As New XYZ(opening.BoundingBox(doc.ActiveView).Max.X, opening.BoundingBox(doc.ActiveView).Max.Y, oD)
        Dim min As New XYZ(opening.BoundingBox(doc.ActiveView).Min.X, opening.BoundingBox(doc.ActiveView).Min.Y, oD)
        Dim lGeo As Curve = Autodesk.Revit.DB.Line.CreateBound(max, min)
        Dim oVGeo As XYZ = GeometryGraphy.GetCenterPtForCurve(lGeo)
        Dim oCGeo As New XYZ
        If wallCurve.GetType() = GetType(Line) Then
            ' On a straight wall, a centre already on the wall curve in plan is kept. Otherwise
            ' PtToLineXYZ projects it onto the wall curve at the curve's start height, and the
            ' result is then set to height oD.
            If GeometryMath.PtOnCurve_2D(oVGeo, wallCurve) Then
                oCGeo = oVGeo
            Else
                Dim p1 As New XYZ(oVGeo.X, oVGeo.Y, wallCurve.GetEndPoint(0).Z)
                Dim p2 As XYZ = GeometryMath.PtToLineXYZ(p1, wallCurve)
                oCGeo = New XYZ(p2.X, p2.Y, oD)
            End If
        ElseIf wallCurve.GetType() = GetType(Arc) Then
            ' Arc walls get the unprojected centre, and any other curve type returns the zero
            ' point.
            oCGeo = oVGeo
        End If
        Return oCGeo
    End Function

    ''' <summary>
    ''' 弃用！会受到洞口形状、大小的影响
    ''' 根据洞口的中心点将洞口的实际几何中心点投影到墙的中心线上，并合理计算标高
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="opening"></param>
    ''' <returns></returns>
    Public Shared Function GetOpeningLocation(doc As Document, opening As FamilyInstance) As XYZ
        Dim wall As Wall = opening.Host
        Dim oLen As Double, oHei As Double
        GetOpeningData(opening, oLen, oHei)
        Dim oPt As XYZ = TryCast(opening.Location, LocationPoint).Point
        Dim curveArr As CurveArray = Nothing
        ' Loop 0 is skipped. The loop kept is one with an edge passing through the opening's
        ' location point in plan, choosing the edge whose centre height is nearest the point's
        ' height.
        Dim edgeAA As CurveArrArray = GetCurveArrFromWallEx(doc, doc.Application, wall)
        Dim i As Integer = 0
        Dim ZMin As Double = 9999
        For Each curveArrTemp As CurveArray In edgeAA
            If i = 0 Then '最外边墙边线
                i += 1
                Continue For
            End If
            For Each curveTemp As Curve In curveArrTemp
                If curveTemp.Length < 0.00263 Then '长度小于1mm
                    Continue For
                End If
                Dim ep0 As XYZ = curveTemp.GetEndPoint(0)
                Dim ep1 As XYZ = curveTemp.GetEndPoint(1)
                Dim od As XYZ = GeometryGraphy.GetCenterPtForCurve(curveTemp)
                Dim v As XYZ = ep1 - ep0
                ' Edges within 0.01 rad of +Z or -Z are skipped, since they have no plan extent to
                ' test the point against.
                Dim ag = v.AngleTo(New XYZ(0, 0, 1))
                If ag < 0.01 OrElse Math.Abs(ag - Math.PI) < 0.01 Then '平行
                    Continue For
                End If

                ' Each edge is flattened to the chord between its ends at Z 0, so curved edges are
                ' tested by their chord, with a tolerance of 0.001 from the flattened point.
                Dim line1 As Curve = Line.CreateBound(New XYZ(ep0.X, ep0.Y, 0), New XYZ(ep1.X, ep1.Y, 0))
                Dim oPtTemp As New XYZ(oPt.X, oPt.Y, 0)
                If line1.Distance(oPtTemp) < 0.001 Then
                    ' Only a strictly smaller height difference wins, so ties keep the loop found
                    ' first.
                    If ZMin > Math.Abs(od.Z - oPt.Z) Then
                        ZMin = Math.Abs(od.Z - oPt.Z)
                        curveArr = curveArrTemp
                    End If
                End If
            Next
        Next

        Dim tPt As XYZ

        ' With no matching loop, the location point is returned unchanged. Otherwise the loop
        ' centre from GetCenterPtForCurveArr is used in plan, at the location point's height.
        If curveArr Is Nothing Then
            tPt = oPt
        Else
            tPt = GeometryMath.GetCenterPtForCurveArr(curveArr)
            tPt = New XYZ(tPt.X, tPt.Y, oPt.Z)
        End If
        Return tPt
    End Function


    ''' <summary>
    ''' 弃用！不准确，不同形状的墙差别很大，暂时只能用于异形墙中
    ''' 根据洞口放置的方向，计算出大概的放置点
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetDPtFromInstance(doc As Document, elem As Element) As XYZ
        Dim iFace As Face = Nothing
        Dim iFace_Z As Double = 9999
        Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application
        Dim geoOptions As Autodesk.Revit.DB.Options = app.Create.NewGeometryOptions()
        geoOptions.ComputeReferences = True
        Dim geo As GeometryElement = elem.Geometry(geoOptions)
        ' The face kept is the one whose point at UV (0.5, 0.5) is lowest, starting from a bound
        ' of 9999. UV (0.5, 0.5) is a raw face parameter.
        If geo IsNot Nothing AndAlso geo.Count > 0 Then
            Dim bContainSolid As Boolean = False
            For Each geoObject As GeometryObject In geo  ' 三维实体[solid]
                If TypeOf (geoObject) Is Solid Then
                    Dim solid As Solid = TryCast(geoObject, Solid)
                    Dim faceIter As FaceArrayIterator = solid.Faces.ForwardIterator()
                    While (faceIter.MoveNext())
                        Dim geoFace As Face = TryCast(faceIter.Current, Face)
                        If geoFace Is Nothing Then Continue While
                        bContainSolid = True
                        Dim zTemp As Double = geoFace.Evaluate(New UV(0.5, 0.5)).Z
                        If zTemp < iFace_Z Then
                            iFace = geoFace
                            iFace_Z = geoFace.Evaluate(New UV(0.5, 0.5)).Z
                        End If
                    End While
                End If
            Next
            ' Only when no top-level solid yielded a face are the instance's symbol geometries
            ' searched. They are transformed by the instance transform so their heights are in
            ' model coordinates.
            If bContainSolid = False Then
                For Each geoObject As GeometryObject In geo  ' 三维实体[solid]
                    If TypeOf (geoObject) Is GeometryInstance Then
                        Dim geoIns As GeometryInstance = TryCast(geoObject, GeometryInstance)
                        Dim geoElem As GeometryElement = geoIns.Symbol.Geometry(geoOptions)
                        If geoElem IsNot Nothing Then

                            geoElem = geoElem.GetTransformed(geoIns.Transform)

                            For Each geoObjField As GeometryObject In geoElem
                                If TypeOf (geoObjField) Is Solid Then
                                    Dim solid As Solid = TryCast(geoObjField, Solid)
                                    Dim faceIter As FaceArrayIterator = solid.Faces.ForwardIterator()
                                    While (faceIter.MoveNext())
                                        Dim geoFace As Face = TryCast(faceIter.Current, Face)
                                        If geoFace Is Nothing Then Continue While
                                        Dim zTemp As Double = geoFace.Evaluate(New UV(0.5, 0.5)).Z
                                        If zTemp < iFace_Z Then
                                            iFace = geoFace
                                            iFace_Z = geoFace.Evaluate(New UV(0.5, 0.5)).Z
                                        End If
                                    End While
                                End If
                            Next
                        End If
                    End If
                Next
            End If


        End If

        ' The result is the lowest edge endpoint of the chosen face. With no face, or no endpoint
        ' below 9999, it is (0, 0, 9999).
        Dim minPoint As New XYZ(0, 0, 9999)
        If iFace IsNot Nothing Then
            For Each curveArr As EdgeArray In iFace.EdgeLoops
                For Each edge As Edge In curveArr
                    Dim p0 As XYZ = edge.AsCurve.GetEndPoint(0)
                    Dim p1 As XYZ = edge.AsCurve.GetEndPoint(1)
                    Dim mP As XYZ = p0
                    If p1.Z < p0.Z Then
                        mP = p1
                    End If
                    If mP.Z < minPoint.Z Then
                        minPoint = mP
                    End If
                Next
            Next
        End If
        Return minPoint
    End Function

    ''' <summary>
    ''' 由GetCurveArrFromWall修改为异形墙及非异形墙皆可用
    ''' </summary>
    ''' <param name="edgeArr"></param>
    ''' <returns></returns>
    Public Shared Function EdgeArrToCurveArr(edgeArr As EdgeArray) As CurveArray
        ' Keeps the edges' order and the direction AsCurve gives each one; no chaining is done.
        Dim curveArr As New CurveArray
        For Each edge As Edge In edgeArr
            curveArr.Append(edge.AsCurve)
        Next
        Return curveArr
    End Function

    ''' <summary>
    ''' 由GetCurveArrFromWall修改为异形墙及非异形墙皆可用
    '''获取墙体边线(一个闭合轮廓, 第一个最长，其他均为其内部的洞口)
    ''' </summary>
    ''' <param name="edges"></param>
    ''' <returns></returns>
    Public Shared Function EdgeArrToCurveArrEx(edges As EdgeArray) As CurveArray
        Dim crvAryFcWall As CurveArray = EdgeArrToCurveArr(edges)

        ' Only the first array GetCloseCurveArr builds is returned, or Nothing when it builds
        ' none; any further arrays are dropped.
        Dim curveArrArr = GeometryMath.GetCloseCurveArr(crvAryFcWall, True)
        If curveArrArr.Size = 0 Then
            Return Nothing
        End If
        Return curveArrArr(0)
    End Function

    Public Shared Function EdgeArrToCurveArrEx(curves As CurveArray) As CurveArray
        ' Same as the EdgeArray overload, but takes curves directly and skips the edge conversion.
        Dim curveArrArr = GeometryMath.GetCloseCurveArr(curves, True)
        If curveArrArr.Size = 0 Then
            Return Nothing
        End If
        Return curveArrArr(0)
    End Function

    ''' <summary>
    ''' 由GetCurveArrFromWall修改为异形墙及非异形墙皆可用
    ''' </summary>
    ''' <param name="edgeArrArr"></param>
    ''' <returns></returns>
    Public Shared Function EdgeArrArrToCurveArrArr(edgeArrArr As EdgeArrayArray) As CurveArrArray
        ' Builds one curve array per edge loop, in the same order, so loop 0 stays first for the
        ' opening functions above.
        Dim arr As New CurveArrArray
        For Each edgeArr As EdgeArray In edgeArrArr
            ' 遍历所有边缘数组
            Dim cur = EdgeArrToCurveArr(edgeArr)
            arr.Append(cur)
        Next
        Return arr
    End Function


    ''' <summary>
    ''' 由GetCurveArrFromWall修改为异形墙及非异形墙皆可用
    '''获取墙体边线(一个闭合轮廓, 第一个最长，其他均为其内部的洞口)
    ''' </summary>
    ''' <param name="edgeArrArr"></param>
    ''' <returns></returns>
    Public Shared Function EdgeArrArrToCurveArrArrEx(edgeArrArr As EdgeArrayArray) As CurveArrArray
        Dim arr As New CurveArrArray
        For Each edgeArr As EdgeArray In edgeArrArr
            ' 遍历所有边缘数组
            Dim cur = EdgeArrToCurveArrEx(edgeArr)
            arr.Append(cur)
        Next
        Return arr
    End Function
    ''' <summary>
    ''' 获取开口长度和高度
    ''' </summary>
    ''' <param name="opening"></param>
    ''' <param name="oL"></param>
    ''' <param name="oH"></param>
    Public Shared Sub GetOpeningData(opening As FamilyInstance, ByRef oL As Double, ByRef oH As Double)
        Dim fS As FamilySymbol = opening.Symbol
        ' oL and oH keep the caller's values when the type lacks 宽度 or 高度. If oH is then zero, the
        ' width is used as the height: width 2, no height and oH passed in as 0 give oH = 2.
        If RevitVersionClass.GetElemParameter(fS, "宽度") IsNot Nothing Then
            oL = RevitVersionClass.GetElemParameter(fS, "宽度").AsDouble
        End If
        If RevitVersionClass.GetElemParameter(fS, "高度") IsNot Nothing Then
            oH = RevitVersionClass.GetElemParameter(fS, "高度").AsDouble
        End If
        If GeometryMath.double_equals(oH, 0) Then
            oH = oL
        End If
    End Sub

    ''' <summary>
    ''' 获取墙类中材质的名字(非表格及系统内置的墙体)
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetWallMaterials(doc As Document) As List(Of String)

        Dim ws = (New FilteredElementCollector(doc)).OfClass(GetType(Wall)).ToElements()
        Dim wallTypes = (New FilteredElementCollector(doc)).OfClass(GetType(WallType))
        Dim ListWallMateriasTemp As IList(Of Element) = wallTypes.ToElements()
        ' Nothing, not an empty list, is returned when the document has no wall types.
        If ListWallMateriasTemp Is Nothing OrElse ListWallMateriasTemp.Count = 0 Then
            Return Nothing
        Else
            Dim listWalls As New List(Of Element)
            For Each wallType In ListWallMateriasTemp
                ' Only wall types used by at least one wall in the document count, and each type
                ' is checked against every wall's type id.
                Dim tn = (From n In ws Where n.Parameter(BuiltInParameter.ELEM_TYPE_PARAM).AsElementId = wallType.Id
                          Select n).ToList()
                If tn.Count = 0 Then
                    Continue For
                End If
                listWalls.Add(wallType)
            Next
            ' Names in this list are left out of the result by exact match.
            Dim dicMaterSre As New List(Of String)
            dicMaterSre.Add("CX踢脚线")
            dicMaterSre.Add("CX内墙面")
            dicMaterSre.Add("CX外墙面")
            dicMaterSre.Add("CX墙裙")
            dicMaterSre.Add("CX外墙防水")
            dicMaterSre.Add("CX砼墙保温")
            dicMaterSre.Add("CX砖墙保温")
            dicMaterSre.Add("CX电梯井壁")
            dicMaterSre.Add("CX天棚")
            dicMaterSre.Add("CX楼地面")
            dicMaterSre.Add("CX梁保温")
            dicMaterSre.Add("CX梁侧装饰")
            dicMaterSre.Add("CX独立柱面")
            dicMaterSre.Add("CX柱保温")
            dicMaterSre.Add("CX底板防水")
            dicMaterSre.Add("CX上口防水")
            dicMaterSre.Add("CX侧壁防水")
            Dim terms As New List(Of String)
            For Each Item In listWalls
                Dim p = RevitVersionClass.GetElemParameter(Item, "结构材质")
                If p Is Nothing Then Continue For
                Dim v As String = p.AsValueString()
                ' Types whose 结构材质 value is missing or equals <按类别> are skipped. Each remaining
                ' name is added once, in order of first appearance.
                If v Is Nothing OrElse v = "<按类别>" Then
                    Continue For
                End If
                If dicMaterSre.Contains(v) Then Continue For
                If terms.Contains(v) Then Continue For
                terms.Add(v)
            Next

            Return terms
        End If
    End Function

End Class
