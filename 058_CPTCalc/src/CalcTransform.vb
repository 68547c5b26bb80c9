' Converts Revit element geometry (solids, faces, edge loops and curves) into 2D CadLib graphic
' blocks, scaling Revit's internal feet to millimetres with the factor 304.8. One path runs
' element, then its merged solid, then the planar face facing the element's direction, then a 2D
' block. Another chains a face's outer edges into (angle, length) pairs and lays them out as a
' flat polyline. The TransformFaceToAreaGraphy overloads turn edge loops into area blocks and use
' full containment to separate outer boundaries from holes. The class keeps no state of its own,
' and the transaction-based RotateElement is the only member that changes the model.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports Graphics2DLib
Imports RevitCXConversionLib
Imports CptLib
Imports MTJClass
Imports Gat

''' <summary>
''' Holds no fields; each method works only on its arguments and on calls into the geometry
''' libraries, so calls can be made in any order.
''' </summary>
Public Class CalcTransform


    '通过direction与拉伸侧面的Solid求出侧面面，然后转换成Graphyblock
    Public Function TransSideAreaGraphy(ByVal elem As Element, ByVal location As Curve) As CadLib.GraphicsBlock
        ' The element's own LocationCurve is preferred; the location argument is used only when
        ' the element has none. With neither there is no direction to match, so the method returns
        ' Nothing before any geometry is read.
        Dim line As Curve = Nothing
        If Not (elem.Location Is Nothing) AndAlso TypeOf elem.Location Is LocationCurve Then
            line = DirectCast(elem.Location, LocationCurve).Curve
        ElseIf Not (location Is Nothing) Then
            line = location
        End If
        If line Is Nothing Then
            Return Nothing
        End If

        ' The start-to-end vector is left unnormalised because only its angle matters in
        ' GetSolidAppointFace. For a wall from (0,0,0) to (10,0,0) it is (10,0,0), which selects
        ' faces whose normal is +X or -X, the end faces of the run.
        Dim vstart As XYZ = line.GetEndPoint(0)
        Dim vend As XYZ = line.GetEndPoint(1)

        ' get the direction of the line
        Dim direction As XYZ = New XYZ(vend.X - vstart.X, vend.Y - vstart.Y, vend.Z - vstart.Z)


        ' Solids are read at Fine detail and merged into one before the face search, so faces
        ' shared between separate solids do not appear twice.
        Dim sds As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If sds Is Nothing Then
            Return Nothing
        End If

        Dim sd As Solid = Intersect.GetUnionSolid(sds)
        ' Only the first matching planar face is used. Which of two opposite end faces this is
        ' depends on the solid's face order.
        Dim face As Face = GetSolidAppointFace(sd, direction)

        If face Is Nothing Then
            Return Nothing
        End If

        ' The face's 3D edges are flattened into a CadLib block by CalcGeometry3D; a Nothing from
        ' there passes straight back to the caller.
        Dim cadGraphy As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(face)
        Return cadGraphy
    End Function

    '得到orient的法线平行的solid的面
    Public Function GetSolidAppointFace(ByVal solid As Solid, ByVal normal As XYZ) As Face
        ' A missing solid, for example when the union step produced none, gives Nothing instead of
        ' an exception.
        If solid Is Nothing Then Return Nothing

        ' Faces are visited in the solid's own order, and the loop returns as soon as one matches.
        Dim iter As FaceArrayIterator = solid.Faces.ForwardIterator()
        While iter.MoveNext()
            If TypeOf iter.Current Is PlanarFace Then
                Dim fc As PlanarFace = TryCast(iter.Current, PlanarFace)
                ' A planar face has the same normal everywhere, so sampling at UV (0.5, 0.5)
                ' stands for the whole face.
                Dim vNormal As XYZ = fc.ComputeNormal(New UV(0.5, 0.5))
                ' AngleTo gives radians in 0..π, so both parallel (near 0) and anti-parallel (near
                ' π) normals pass within PRECISION. For normal (1,0,0) and a face normal (-1,0,0)
                ' the angle is π and the second test accepts it.
                If Math.Abs(normal.AngleTo(vNormal)) < PRECISION OrElse Math.Abs(normal.AngleTo(vNormal) - Math.PI) < PRECISION Then
                    Return fc
                End If
            End If
        End While

        ' Reached when no planar face lines up with the given direction, including solids that
        ' have only curved faces.
        Return Nothing
    End Function

    '将精确到x轴的侧面Solid给伸展的UnionCurve转换为Graphy并返回起始线
    Public Shared Function TransSideFaceToPlan(ByVal face As Face, ByRef firstCurve As Curve) As CadLib.GraphicsBlock
        ' Only the first edge loop is unfolded, so inner loops of the face do not reach the
        ' result.
        Dim eArr As EdgeArray = face.EdgeLoops(0)
        Dim curveCol As New Collection
        For Each edg As Edge In eArr
            curveCol.Add(edg.AsCurve)
        Next
        ' An edge counts as horizontal when its two endpoints differ in Z by less than PRECISION;
        ' only such edges can become the starting curve.
        Dim zHCurveCol As New Collection
        If curveCol.Count > 0 Then
            For Each c As Curve In curveCol
                Dim p1 As XYZ = c.GetEndPoint(0)
                Dim p2 As XYZ = c.GetEndPoint(1)
                If Math.Abs(p1.Z - p2.Z) < PRECISION Then
                    zHCurveCol.Add(c)
                End If
            Next
        End If
        ' The horizontal edge with the lowest start Z becomes firstCurve, and ties keep the
        ' earlier edge. On an upright side face this is the bottom edge. When no edge is
        ' horizontal, firstCurve keeps whatever the caller passed in, and a caller value of
        ' Nothing ends the method at the next check.
        If zHCurveCol.Count > 0 Then
            If zHCurveCol.Count = 1 Then
                firstCurve = zHCurveCol(1)
            Else
                firstCurve = zHCurveCol(1)
                Dim minZ As Double = DirectCast(zHCurveCol(1), Curve).GetEndPoint(0).Z
                For Each c As Curve In zHCurveCol
                    If c.GetEndPoint(0).Z < minZ Then
                        firstCurve = c
                        minZ = c.GetEndPoint(0).Z
                    End If
                Next
            End If
        End If
        If firstCurve Is Nothing Then Return Nothing

        ' OrderEdgeLine returns the edges as a connected chain that starts with firstCurve, so
        ' consecutive entries share an endpoint.
        Dim orderCurveCol As Collection = OrderEdgeLine(curveCol, firstCurve)


        ' subLineList holds two entries per ordered edge: its angle to the first edge in degrees,
        ' then its length in millimetres. Entries 1 and 2 describe the first edge itself, whose
        ' angle is 0.
        Dim subLineList As New Collection
        If orderCurveCol.Count > 0 Then
            Dim firstLine As Curve = orderCurveCol(1)
            Dim fp1 As XYZ = firstLine.GetEndPoint(0)
            Dim fp2 As XYZ = firstLine.GetEndPoint(1)
            ' fn is the first edge's stored start-to-end direction. Every edge angle is measured
            ' against it.
            Dim fn As New XYZ(fp2.X - fp1.X, fp2.Y - fp1.Y, fp2.Z - fp1.Z)


            For index As Integer = 1 To orderCurveCol.Count
                Dim p1 As XYZ = DirectCast(orderCurveCol(index), Curve).GetEndPoint(0)
                Dim p2 As XYZ = DirectCast(orderCurveCol(index), Curve).GetEndPoint(1)
                ' Each edge's own stored start-to-end direction is used, whichever way round it
                ' sits in the chain.
                Dim nextLineNormal As New XYZ(p2.X - p1.X, p2.Y - p1.Y, p2.Z - p1.Z)
                ' AngleTo only returns 0 to 180 degrees, so edges that fall in Z are moved into
                ' the 180 to 360 range. A falling edge at 30 degrees to fn is stored as 330, and
                ' one at 100 degrees as 260.
                If Math.Abs(p2.Z - p1.Z) > PRECISION AndAlso p2.Z < p1.Z AndAlso fn.AngleTo(nextLineNormal) * 180.0 / Math.PI <= 90 Then
                    Dim subAngle As Double = fn.AngleTo(nextLineNormal) * 180.0 / Math.PI
                    subLineList.Add(360 - subAngle)
                ElseIf Math.Abs(p2.Z - p1.Z) > PRECISION AndAlso p2.Z < p1.Z AndAlso fn.AngleTo(nextLineNormal) * 180.0 / Math.PI > 90 Then
                    Dim subAngle As Double = fn.AngleTo(nextLineNormal) * 180.0 / Math.PI
                    subLineList.Add(360 - subAngle)
                Else
                    ' Edges that rise in Z or stay level keep AngleTo's 0 to 180 degree value
                    ' unchanged.
                    subLineList.Add(fn.AngleTo(nextLineNormal) * 180.0 / Math.PI)
                End If
                ' Revit lengths are in feet, so multiplying by 304.8 gives millimetres; a 10 ft
                ' edge is stored as 3048.
                subLineList.Add(DirectCast(orderCurveCol(index), Curve).Length * 304.8)
            Next
        End If

        If subLineList.Count = 0 Then Return Nothing

        ' The layout starts at (100, 0) and the first edge is drawn along +X with its own length.
        ' A 3048 mm first edge puts the second vertex at (3148, 0).
        Dim extendEndPt As New CadLib.PointDouble(100, 0)
        Dim extendDistance As Double = subLineList(2)
        Dim extendEndPot As New CadLib.PointDouble(100 + extendDistance, 0)
        ' Index 3 is the angle of the second ordered edge. Each loop pass consumes one (angle,
        ' length) pair and then moves on by two.
        Dim sublineIndex As Integer = 3
        Dim pointDblArr(1) As CadLib.PointDouble
        pointDblArr(0) = extendEndPt
        pointDblArr(1) = extendEndPot

        Dim lastPoint As CadLib.PointDouble = extendEndPot

        ' The loop stops before the last edge's pair. With four edges the list has 8 entries:
        ' pairs at 3 and 5 (edges 2 and 3) are placed, and the fourth edge is replaced by the
        ' closing segment back to (100, 0).
        While sublineIndex <= subLineList.Count - 2
            ' Each new vertex comes from the previous vertex, the stored angle and the stored
            ' length through ComponentMath.GetPointByLineAngDis, so any error in one edge carries
            ' forward to every later vertex.
            Dim pc As CadLib.PointDouble = ComponentMath.GetPointByLineAngDis(lastPoint, subLineList(sublineIndex), subLineList(sublineIndex + 1))
            ' The array grows by one slot per vertex, and ReDim Preserve keeps the points already
            ' placed.
            ReDim Preserve pointDblArr(pointDblArr.Length)
            pointDblArr(pointDblArr.Length - 1) = pc
            lastPoint = pc
            sublineIndex += 2
        End While
        ' Appending the start point again closes the outline, because the last edge was never laid
        ' out.
        ReDim Preserve pointDblArr(pointDblArr.Length)
        pointDblArr(pointDblArr.Length - 1) = extendEndPt

        ' ConstructGraphy builds a single polyline block from the vertex list in order.
        Dim polyLineBlock As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(pointDblArr)

        Return polyLineBlock

    End Function

    '将Face的边集罗列的Linearc集合S，从curve开始排序含curve，排序好的集合R，然后剔除初始curve所在线的集合
    Public Shared Function OrderEdgeLine(ByVal curveCol As Collection, ByVal firstCurve As Curve) As Collection
        ' A null or empty collection comes back as it was, without sorting.
        If curveCol Is Nothing OrElse curveCol.Count = 0 Then Return curveCol

        Dim sortedCurve As New Collection
        ' The chain walks away from one end of the first curve. When its ends share X (vertical in
        ' plan) the end with the larger Y is used, otherwise the end with the larger X. For
        ' (0,0,0) to (5,0,0) the walk starts at (5,0,0).
        Dim firstEndPoint1 As XYZ = firstCurve.GetEndPoint(0)
        Dim firstEndPoint2 As XYZ = firstCurve.GetEndPoint(1)

        Dim startPoint As XYZ = Nothing
        If Math.Abs(firstEndPoint1.X - firstEndPoint2.X) < PRECISION Then
            If firstEndPoint1.Y > firstEndPoint2.Y Then
                startPoint = firstEndPoint1
            Else
                startPoint = firstEndPoint2
            End If
        ElseIf Math.Abs(firstEndPoint1.Y - firstEndPoint2.Y) < PRECISION Then
            If firstEndPoint1.X > firstEndPoint2.X Then
                startPoint = firstEndPoint1
            Else
                startPoint = firstEndPoint2
            End If
        Else
            If firstEndPoint1.X > firstEndPoint2.X Then
                startPoint = firstEndPoint1
            Else
                startPoint = firstEndPoint2
            End If
        End If
        If startPoint Is Nothing Then Return curveCol

        ' firstCurve is always the first item, even when it is not one of curveCol's members.
        sortedCurve.Add(firstCurve)

        Dim removedCurveCol As New Collection

        ' Every curve whose ends match firstCurve's ends in either orientation, with all six
        ' coordinates within PRECISION, is left out of the search. Duplicates of the first curve
        ' therefore cannot be chained again.
        For Each c1 As Curve In curveCol
            Dim point1 As XYZ = c1.GetEndPoint(0)
            Dim point2 As XYZ = c1.GetEndPoint(1)
            If (Math.Abs(firstEndPoint1.X - point1.X) < PRECISION AndAlso Math.Abs(firstEndPoint1.Y - point1.Y) < PRECISION AndAlso Math.Abs(firstEndPoint1.Z - point1.Z) < PRECISION AndAlso
                Math.Abs(firstEndPoint2.X - point2.X) < PRECISION AndAlso Math.Abs(firstEndPoint2.Y - point2.Y) < PRECISION AndAlso Math.Abs(firstEndPoint2.Z - point2.Z) < PRECISION) OrElse
               (Math.Abs(firstEndPoint2.X - point1.X) < PRECISION AndAlso Math.Abs(firstEndPoint2.Y - point1.Y) < PRECISION AndAlso Math.Abs(firstEndPoint2.Z - point1.Z) < PRECISION AndAlso
                Math.Abs(firstEndPoint1.X - point2.X) < PRECISION AndAlso Math.Abs(firstEndPoint1.Y - point2.Y) < PRECISION AndAlso Math.Abs(firstEndPoint1.Z - point2.Z) < PRECISION) Then
                Continue For
            End If
            removedCurveCol.Add(c1)
        Next

        ' Each outer pass scans all remaining curves once. Curves stay in removedCurveCol after
        ' they are used, so the scan is repeated at most Count times or until sortedCurve reaches
        ' curveCol's size.
        For i As Integer = 1 To removedCurveCol.Count
            For j As Integer = 1 To removedCurveCol.Count
                Dim p1 As XYZ = DirectCast(removedCurveCol(j), Curve).GetEndPoint(0)
                Dim p2 As XYZ = DirectCast(removedCurveCol(j), Curve).GetEndPoint(1)

                ' A degenerate curve with both ends at the current point would leave the walk in
                ' place, so it is skipped.
                If (Math.Abs(startPoint.X - p1.X) < PRECISION AndAlso Math.Abs(startPoint.Y - p1.Y) < PRECISION AndAlso Math.Abs(startPoint.Z - p1.Z) < PRECISION AndAlso
                    Math.Abs(startPoint.X - p2.X) < PRECISION AndAlso Math.Abs(startPoint.Y - p2.Y) < PRECISION AndAlso Math.Abs(startPoint.Z - p2.Z) < PRECISION) Then
                    Continue For
                End If

                ' A curve that starts at the current point moves the walk to its end, and one that
                ' ends there moves it to its start. For a square whose first edge is (0,0) to
                ' (5,0), the walk goes from (5,0) to (5,5) along the right edge.
                If Math.Abs(startPoint.X - p1.X) < PRECISION AndAlso Math.Abs(startPoint.Y - p1.Y) < PRECISION AndAlso Math.Abs(startPoint.Z - p1.Z) < PRECISION Then
                    sortedCurve.Add(removedCurveCol(j))
                    startPoint = p2
                ElseIf Math.Abs(startPoint.X - p2.X) < PRECISION AndAlso Math.Abs(startPoint.Y - p2.Y) < PRECISION AndAlso Math.Abs(startPoint.Z - p2.Z) < PRECISION Then
                    sortedCurve.Add(removedCurveCol(j))
                    startPoint = p1
                Else
                    Continue For
                End If
            Next
            ' Stops once the chain holds as many curves as the input. Open or broken loops instead
            ' run until the pass limit.
            If curveCol.Count = sortedCurve.Count Then
                Exit For
            End If
        Next

        Return sortedCurve
    End Function

    ''' <summary>
    ''' Copies the solids into a 1-based VB Collection. Null or empty input gives an empty
    ''' collection rather than Nothing, so callers can read Count directly.
    ''' </summary>
    Public Shared Function TransformSolidArrayToCollection(ByVal solids As Solid()) As Collection
        Dim solidCol As New Collection
        If solids Is Nothing OrElse solids.Length = 0 Then
            Return solidCol
        End If

        For Each so As Solid In solids
            solidCol.Add(so)
        Next

        Return solidCol
    End Function

    ''' <summary>
    ''' Returns at most one item: the edge's curve when it is a Line or an Arc. Any other curve
    ''' type, or a null edge, gives an empty collection.
    ''' </summary>
    Public Shared Function TransformEdgeToLineArcCollection(ByVal edge As Edge) As Collection
        Dim objCol As New Collection
        If edge Is Nothing Then Return objCol

        Dim cur As Curve = edge.AsCurve
        If TypeOf cur Is Line Then
            Dim l As Line = CType(cur, Line)
            objCol.Add(l)
        ElseIf TypeOf cur Is Arc Then
            Dim a As Arc = CType(cur, Arc)
            objCol.Add(a)
        End If

        Return objCol
    End Function

    ''' <summary>
    ''' Splits an area block into single-segment blocks. A null block or any type other than
    ''' polyline or union returns Nothing instead of an empty array.
    ''' </summary>
    Public Shared Function TransAreaobjToLineObj(ByVal areaObj As CadLib.GraphicsBlock) As CadLib.GraphicsBlock()
        Dim lineObjArr() As CadLib.GraphicsBlock = Nothing
        If areaObj Is Nothing Then Return lineObjArr

        If TypeOf areaObj Is CadLib.PolylineBlock Then
            Dim pline As CadLib.PolylineBlock = DirectCast(areaObj, CadLib.PolylineBlock)
            For i As Integer = 0 To pline.ps.Length - 2
                Dim lineObj As CadLib.GraphicsBlock

                ' Each segment joins consecutive points, except the last pass, which joins
                ' ps(Length-2) back to ps(0). With five points where ps(4) repeats ps(0), the
                ' segments are 0-1, 1-2, 2-3 and 3-0.
                If i < pline.ps.Length - 2 Then
                    lineObj = LayerObjectClass.ConstructGraphy(pline.ps(i), pline.ps(i + 1))
                Else
                    lineObj = LayerObjectClass.ConstructGraphy(pline.ps(i), pline.ps(0))
                End If
                ' The array starts at Nothing and grows by one slot per segment, so an area with a
                ' single point yields Nothing.
                If lineObjArr Is Nothing Then
                    ReDim lineObjArr(0)
                Else
                    ReDim Preserve lineObjArr(lineObjArr.Length)
                End If
                lineObjArr(lineObjArr.Length - 1) = lineObj
            Next
        ElseIf TypeOf areaObj Is CadLib.UnionBlock Then
            Dim unionObj As CadLib.UnionBlock = DirectCast(areaObj, CadLib.UnionBlock)
            ' Union members are copied as they are, without being split into their own segments.
            For Each b As CadLib.GraphicsBlock In unionObj.data
                If lineObjArr Is Nothing Then
                    ReDim lineObjArr(0)
                Else
                    ReDim Preserve lineObjArr(lineObjArr.Length)
                End If
                lineObjArr(lineObjArr.Length - 1) = b
            Next
        End If
        Return lineObjArr
    End Function

    Public Shared Sub TransAngle(ByVal rvtArc As Arc, ByRef sAng As Double, ByRef eAng As Double)
        ' Revit arcs run counterclockwise about their normal. When the normal points down
        ' (negative Z), end point 1 is where the arc starts counterclockwise as seen from above,
        ' so that end is used as the start.
        Dim nz As Double = rvtArc.Normal.Z
        ' the first point of Arc
        Dim p1 As New CadLib.PointDouble()

        Dim pFirst As XYZ = Nothing
        If nz < 0 Then
            ' get the second end point
            pFirst = rvtArc.GetEndPoint(1)
        Else
            ' get the first end point
            pFirst = rvtArc.GetEndPoint(0)
        End If

        ' Points are scaled from feet to millimetres and Z is dropped, so the angles are measured
        ' in the XY plane.
        p1 = New CadLib.PointDouble(pFirst.X * 304.8, pFirst.Y * 304.8)

        ' the center of Arc
        Dim p2 As New CadLib.PointDouble(rvtArc.Center.X * 304.8, rvtArc.Center.Y * 304.8)

        ' sAng is the angle of the line from the start point to the centre, as computed by
        ' GetLineAngle, in degrees, as the 360 adjustments below imply.
        sAng = GetLineAngle(p1, p2)
        ' A Revit arc's end parameters are angles in radians, so their difference is the sweep,
        ' converted by Unit.CovertToJD before it is added to sAng.
        Dim aveAng As Double = Unit.CovertToJD(Math.Abs(rvtArc.GetEndParameter(0) - rvtArc.GetEndParameter(1)))
        eAng = sAng + aveAng
        ' Negative angles are moved up one full turn while the sweep is kept. For example sAng =
        ' -30 with a 90 sweep gives eAng = 60, and both become 330 and 420.
        If sAng < 0 OrElse eAng < 0 Then
            sAng = sAng + 360
            eAng = eAng + 360
        End If
    End Sub

    Public Sub RotateElement(ByVal doc As Document, ByVal elem As Element)
        ' Elements without a location cannot be rotated, so the method leaves without opening a
        ' transaction.
        Dim l As Location = elem.Location
        If l Is Nothing Then Return
        Dim locationCurve As Curve
        Dim angle As Double = 0.0

        ' axis of rotation passes through original location point
        Dim axis As Line = Nothing
        If TypeOf l Is LocationCurve Then
            locationCurve = CType(l, LocationCurve).Curve

            ' assuming this curve is a straight line connecting two points,
            ' find the angle and direction to face
            Dim start As XYZ = locationCurve.GetEndPoint(0)
            Dim [end] As XYZ = locationCurve.GetEndPoint(1)
            Dim lineDriection As XYZ = XYZ.Zero
            ' The direction is taken toward the larger Y, so its angle to +X lies in 0..π, and
            ' rotating by minus that angle brings the line onto +X. A line from (0,0) to (1,1)
            ' gives 45 degrees and is turned by -45. A line lying along -X gives π and is turned
            ' by -180.
            If start.Y > [end].Y Then
                lineDriection = start.Subtract([end])
            Else
                lineDriection = [end].Subtract(start)
            End If
            angle = XYZ.BasisX.AngleTo(lineDriection)

            ' axis is located at the midpoint
            Dim locationPoint As XYZ = New XYZ((start.X + [end].X) / 2, (start.Y + [end].Y) / 2, (start.Z + [end].Z) / 2)
            ' The axis is vertical and passes through the midpoint. Its 10 ft length only has to
            ' be nonzero, because the rotation uses the axis direction only.
            axis = Line.CreateBound(locationPoint, New XYZ(locationPoint.X, locationPoint.Y, locationPoint.Z + 10))

        ElseIf TypeOf l Is LocationPoint Then
            Dim locationPoint As LocationPoint = CType(l, LocationPoint)

            ' then rotation happens around this point
            angle = locationPoint.Rotation
            Dim originPt As XYZ = locationPoint.Point
            axis = Line.CreateBound(originPt, New XYZ(originPt.X, originPt.Y, originPt.Z + 10))
        End If


        ' The method opens its own transaction, so it must not be called while another transaction
        ' is open on doc. A failure rolls back and returns silently, and the caller gets no
        ' signal.
        Dim transRot As New Transaction(doc, "RotateElement")
        transRot.Start()
        Try
            ElementTransformUtils.RotateElement(doc, elem.Id, axis, -angle)
        Catch ex As Exception
            transRot.RollBack()
            Return
        End Try

        transRot.Commit()
    End Sub


    '得到几何图形成员元素实例的几何整体外边界（平面4边形的多边形构成的整体smartRange）
    Public Shared Function GetInstanceGeometry(ByVal doc As Document, ByVal elem As Element) As CurveArray
        ' Uses instance geometry, which is already in model coordinates. For every upward planar
        ' face (normal Z within PRECISION of 1), rangeArr is replaced, so the last such face
        ' visited supplies the result. Geometry that is not a GeometryInstance is skipped, and an
        ' element with none gives an empty array.
        Dim opt As Options = GetGeometryOption()
        Dim geom As GeometryElement = elem.Geometry(opt)
        Dim rangeArr As New CurveArray

        For Each geoObj As GeometryObject In geom
            Dim geoInst As GeometryInstance = TryCast(geoObj, GeometryInstance)
            If geoInst Is Nothing Then Continue For

            For Each instObj As GeometryObject In geoInst.GetInstanceGeometry()
                Dim solid As Solid = TryCast(instObj, Solid)
                If solid Is Nothing OrElse solid.Faces.Size <= 0 Then Continue For

                For Each f As Face In solid.Faces
                    If TypeOf f Is PlanarFace AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                        rangeArr = CalcGeometry3D.GetFaceEdgesToCurveArray(f)
                    End If
                Next
            Next
        Next
        Return rangeArr
    End Function

    Public Shared Function GetInstanceGeometryByFamily(ByVal doc As Document, ByVal elem As Element) As CurveArray
        Dim opt As Options = GetGeometryOption()
        ' Geometry is read from the element's type, not the instance. The symbol geometry is in
        ' family coordinates, so each curve is moved by the instance transform. The cast requires
        ' elem to be a FamilyInstance.
        Dim geom As GeometryElement = elem.Document.GetElement(elem.GetTypeId()).Geometry(opt)
        Dim rangeArr As New CurveArray

        For Each geoObj As GeometryObject In geom
            Dim geoInst As GeometryInstance = TryCast(geoObj, GeometryInstance)
            If geoInst Is Nothing Then Continue For

            For Each instObj As GeometryObject In geoInst.GetSymbolGeometry()
                Dim solid As Solid = TryCast(instObj, Solid)
                If solid Is Nothing OrElse solid.Faces.Size <= 0 Then Continue For

                For Each f As Face In solid.Faces
                    ' Unlike GetInstanceGeometry, the edges of every upward planar face are
                    ' appended, so several top faces give one combined array.
                    If TypeOf f Is PlanarFace AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                        Dim curveArr As CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(f)
                        For Each c As Curve In curveArr
                            rangeArr.Append(c.CreateTransformed(DirectCast(elem, FamilyInstance).GetTransform()))
                        Next

                    End If
                Next
            Next
        Next
        Return rangeArr
    End Function

    Public Shared Function GetInstanceGeometryByFamily(ByVal doc As Document, ByVal elem As Element, ByVal direction As String, ByVal positive As Boolean, ByRef faceArea As Double) As CurveArray
        Dim opt As Options = GetGeometryOption()
        Dim geom As GeometryElement = elem.Document.GetElement(elem.GetTypeId()).Geometry(opt)
        ' Faces are searched on the union of the type's solids, in family coordinates, and the
        ' results are moved by the instance transform below.
        Dim sds As Solid() = CalcGeometry3D.GetSolids(elem.Document.GetElement(elem.GetTypeId()), False, ViewDetailLevel.Fine)
        Dim sd As Solid = Intersect.GetUnionSolid(sds)
        ' A union solid without faces returns Nothing, while an unknown direction code returns an
        ' empty array.
        If sd.Faces.Size <= 0 Then Return Nothing

        Dim rangeArr As New CurveArray
        For Each sdf As Face In sd.Faces
            If TypeOf sdf Is PlanarFace Then
                Dim curveArr As CurveArray
                ' Direction codes choose the axis: "le" X, "wi" or "wid" Y, "he" or "hei" Z.
                ' positive picks the face whose normal is +axis, otherwise the one whose normal is
                ' -axis, each within PRECISION of a unit value.
                Select Case direction
                    Case "le"
                        If positive Then
                            If Math.Abs(sdf.ComputeNormal(New UV(0.5, 0.5)).X - 1) < PRECISION Then
                                curveArr = CalcGeometry3D.GetFaceEdgesToCurveArray(sdf)
                                ' Area is converted from square feet to square millimetres: 1 sq
                                ' ft gives 92,903.04 mm². When several faces match, faceArea holds
                                ' the last one, while rangeArr gathers the edges of all of them.
                                faceArea = sdf.Area * 304.8 * 304.8
                            Else
                                Continue For
                            End If
                        Else
                            If Math.Abs(sdf.ComputeNormal(New UV(0.5, 0.5)).X + 1) < PRECISION Then
                                curveArr = CalcGeometry3D.GetFaceEdgesToCurveArray(sdf)
                                faceArea = sdf.Area * 304.8 * 304.8
                            Else
                                Continue For
                            End If
                        End If
                    Case "wi", "wid"
                        If positive Then
                            If Math.Abs(sdf.ComputeNormal(New UV(0.5, 0.5)).Y - 1) < PRECISION Then
                                curveArr = CalcGeometry3D.GetFaceEdgesToCurveArray(sdf)
                                faceArea = sdf.Area * 304.8 * 304.8
                            Else
                                Continue For
                            End If
                        Else
                            If Math.Abs(sdf.ComputeNormal(New UV(0.5, 0.5)).Y + 1) < PRECISION Then
                                curveArr = CalcGeometry3D.GetFaceEdgesToCurveArray(sdf)
                                faceArea = sdf.Area * 304.8 * 304.8
                            Else
                                Continue For
                            End If
                        End If
                    Case "he", "hei"
                        If positive Then
                            If Math.Abs(sdf.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                                curveArr = CalcGeometry3D.GetFaceEdgesToCurveArray(sdf)
                                faceArea = sdf.Area * 304.8 * 304.8
                            Else
                                Continue For
                            End If
                        Else
                            If Math.Abs(sdf.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                                curveArr = CalcGeometry3D.GetFaceEdgesToCurveArray(sdf)
                                faceArea = sdf.Area * 304.8 * 304.8
                            Else
                                Continue For
                            End If
                        End If
                    Case Else
                        Continue For
                End Select


                ' Edges of the matched face are moved from family coordinates into the model
                ' through the instance transform.
                If Not curveArr Is Nothing AndAlso curveArr.Size > 0 Then
                    For Each c1 As Curve In curveArr
                        rangeArr.Append(c1.CreateTransformed(DirectCast(elem, FamilyInstance).GetTransform()))
                    Next
                End If
            End If
        Next
        Return rangeArr
    End Function

#Region "setting and transfering"
    Public Shared Function GetGeometryOption() As Options
        Dim opt As New Options()
        ' Fine detail with references computed, the same settings the geometry readers in this
        ' class rely on.
        opt.DetailLevel = ViewDetailLevel.Fine
        opt.ComputeReferences = True
        Return opt
    End Function

    'Active point=untransforming point * nirmal of this point surface  e.x. translate point(0,0,0)->(1,0,0)
    Public Function TransformPoint(ByVal point As XYZ, ByVal transform As Transform) As XYZ
        ' apply the transformation to the point
        Dim origin As XYZ = transform.Origin
        ' Computes origin + x·BasisX + y·BasisY + z·BasisZ, the full affine mapping of the
        ' transform. With BasisX (0,1,0), BasisY (-1,0,0) and a zero origin, the point (2,0,0)
        ' maps to (0,2,0).
        Dim basisX As XYZ = transform.BasisX
        Dim basisY As XYZ = transform.BasisY
        Dim basisZ As XYZ = transform.BasisZ

        ' translate the point
        Dim x2 As Double = basisX.X * point.X + basisY.X * point.Y + basisZ.X * point.Z + origin.X
        Dim y2 As Double = basisX.Y * point.X + basisY.Y * point.Y + basisZ.Y * point.Z + origin.Y
        Dim z2 As Double = basisX.Z * point.X + basisY.Z * point.Y + basisZ.Z * point.Z + origin.Z

        Return (New XYZ(x2, y2, z2))
    End Function

    '得到face的滞后于transform的点
    Public Function TransformPoint(ByVal point As XYZ, ByVal transform As Transform, ByVal faceNormal As XYZ) As XYZ
        ' apply the transformation to the point
        Dim origin As XYZ = transform.Origin
        ' Applies the same affine mapping as the two-argument overload.
        Dim basisX As XYZ = transform.BasisX
        Dim basisY As XYZ = transform.BasisY
        Dim basisZ As XYZ = transform.BasisZ

        ' translate the point
        Dim x2 As Double = basisX.X * point.X + basisY.X * point.Y + basisZ.X * point.Z + origin.X
        Dim y2 As Double = basisX.Y * point.X + basisY.Y * point.Y + basisZ.Y * point.Z + origin.Y
        Dim z2 As Double = basisX.Z * point.X + basisY.Z * point.Y + basisZ.Z * point.Z + origin.Z

        Return (New XYZ(x2, y2, z2))
    End Function

    '0<=extendAngle<=360,extendDistance>=0,通过uv的arc.evaluate与extendPointOrigin求uv上的defaultlocationpoint
    Public Function ExtendPoint() As XYZ
        ' Rotates the unit X direction about Z by extendAngle degrees and scales it by
        ' extendDistance. With both set to 0 the direction stays (1,0,0).
        Dim normalLine As Line = Line.CreateBound(XYZ.Zero, XYZ.BasisX)      '默认向量
        Dim extendAngle As Double = 0
        Dim transf As Transform = Transform.CreateRotation(XYZ.BasisZ, extendAngle * Math.PI / 180)
        Dim direct As XYZ = DirectCast(normalLine.CreateTransformed(transf), Line).Direction.Normalize()
        Dim extendDistance As Double = 0
        Dim point As XYZ = Nothing + direct * extendDistance

        Return (point)
    End Function

    Public Function ExtendPoint(ByVal normal As XYZ) As XYZ
        Dim normalLine As Line = Line.CreateBound(XYZ.Zero, XYZ.BasisX)      '默认向量
        Dim extendAngle As Double = 0
        ' Same as the parameterless overload, except the rotation turns about the supplied normal
        ' instead of Z.
        Dim transf As Transform = Transform.CreateRotation(normal, extendAngle * Math.PI / 180)
        Dim direct As XYZ = DirectCast(normalLine.CreateTransformed(transf), Line).Direction.Normalize()
        Dim extendDistance As Double = 0
        Dim point As XYZ = Nothing + direct * extendDistance

        Return (point)
    End Function

#End Region

#Region "transform face to graphy"


    ''' <summary>
    ''' 将Face转换为GraphicsWithhole，同时计算Face内的孔洞
    ''' </summary>
    ''' <param name="f">Face</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TransformFaceToAreaGraphy(ByVal f As Face) As GraphicsWithHole
        ' Only planar faces are converted, and any other face type returns Nothing.
        If f Is Nothing OrElse Not TypeOf f Is PlanarFace Then
            Return Nothing
        End If

        Dim areaArr() As CadLib.GraphicsBlock = Nothing
        ' Each edge loop becomes one closed area block through Graphics2D.GetGraphyByObjCol. Loops
        ' that give no curves or no block are dropped.
        For Each ear As EdgeArray In f.EdgeLoops
            Dim objCol As Collection = TransformEdgeArrayToLineArcCollection(ear)
            If objCol Is Nothing OrElse objCol.Count = 0 Then Continue For

            Dim areagraphy As CadLib.GraphicsBlock = Nothing
            Graphics2D.GetGraphyByObjCol(objCol, areagraphy)
            If areagraphy Is Nothing Then Continue For

            If areaArr Is Nothing Then
                ReDim areaArr(0)
            Else
                ReDim Preserve areaArr(areaArr.Length)
            End If
            areaArr(areaArr.Length - 1) = areagraphy
        Next

        If areaArr Is Nothing Then Return Nothing

        ' A single loop is an area without holes.
        If areaArr.Length = 1 Then
            Dim g As New GraphicsWithHole
            g.areaObj = areaArr(0)
            Return g
        Else
            ' A loop that lies fully inside another loop is dropped; otherwise every loop it fully
            ' contains becomes a hole. The first surviving loop is returned. An outer rectangle
            ' with two window rectangles returns the rectangle with two holes.
            For i As Integer = 0 To areaArr.Length - 1
                Dim a As CadLib.GraphicsBlock = areaArr(i)
                Dim agh1 As New GraphicsWithHole
                agh1.areaObj = a
                '获得面内孔洞集合
                For j As Integer = 0 To areaArr.Length - 1
                    If i <> j Then
                        Dim a2 As CadLib.GraphicsBlock = areaArr(j)
                        If LayerObjectClass.IsFullContain(a2, a) Then
                            '去掉被包含实体
                            agh1.areaObj = Nothing
                            ' Clears the holes gathered so far before the candidate is abandoned.
                            ReDim agh1.holeObjs(0)
                            Exit For
                        ElseIf LayerObjectClass.IsFullContain(a, a2) Then
                            agh1.AddHole(a2)
                        End If
                    End If
                Next
                If Not agh1.areaObj Is Nothing Then
                    Return agh1
                End If
            Next
        End If

        ' Reached only when every loop lies inside some other loop.
        Return Nothing
    End Function

    ''' <summary>
    ''' Same hole logic as the Face overload, but each CurveArray counts as one loop. Only Line, Arc
    ''' and HermiteSpline curves are kept.
    ''' </summary>
    Public Shared Function TransformCurveArrayToAreaGraphy(ByVal curveArr As List(Of CurveArray)) As GraphicsWithHole
        If curveArr Is Nothing Then Return Nothing

        Dim areaArr() As CadLib.GraphicsBlock = Nothing
        For Each cArr As CurveArray In curveArr
            Dim objCol As New Collection
            For Each c As Curve In cArr
                If TypeOf c Is Line Then
                    objCol.Add(CType(c, Line))
                ElseIf TypeOf c Is Autodesk.Revit.DB.Arc Then
                    objCol.Add(CType(c, Arc))
                ElseIf TypeOf c Is HermiteSpline Then
                    objCol.Add(CType(c, HermiteSpline))
                End If
            Next
            Dim areagraphy As CadLib.GraphicsBlock = Nothing
            Graphics2D.GetGraphyByObjCol(objCol, areagraphy)
            If areagraphy Is Nothing Then Continue For

            If areaArr Is Nothing Then
                ReDim areaArr(0)
            Else
                ReDim Preserve areaArr(areaArr.Length)
            End If
            areaArr(areaArr.Length - 1) = areagraphy
        Next

        If areaArr Is Nothing Then Return Nothing

        If areaArr.Length = 1 Then
            Dim g As New GraphicsWithHole
            g.areaObj = areaArr(0)
            Return g
        Else
            For i As Integer = 0 To areaArr.Length - 1
                Dim a As CadLib.GraphicsBlock = areaArr(i)
                Dim agh1 As New GraphicsWithHole
                agh1.areaObj = a
                '获得面内孔洞集合
                For j As Integer = 0 To areaArr.Length - 1
                    If i <> j Then
                        Dim a2 As CadLib.GraphicsBlock = areaArr(j)
                        If LayerObjectClass.IsFullContain(a2, a) Then
                            '去掉被包含实体
                            agh1.areaObj = Nothing
                            ReDim agh1.holeObjs(0)
                            Exit For
                        ElseIf LayerObjectClass.IsFullContain(a, a2) Then
                            agh1.AddHole(a2)
                        End If
                    End If
                Next
                If Not agh1.areaObj Is Nothing Then
                    Return agh1
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' 将Face按坐标系转换为GraphicsWithhole，同时计算Face内的孔洞
    ''' </summary>
    ''' <param name="f">Face</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TransformFaceToAreaGraphy(ByVal f As Face, ByVal axisInfo As AxisInformation) As GraphicsWithHole
        If f Is Nothing OrElse Not TypeOf f Is PlanarFace Then
            Return Nothing
        End If


        Dim areaArr() As CadLib.GraphicsBlock = Nothing
        For Each ear As EdgeArray In f.EdgeLoops
            ' Each loop is projected through the AxisInformation frame instead of being flattened
            ' onto XY, so faces that are not horizontal keep their true shape.
            Dim areagraphy As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(ear, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
            If areagraphy Is Nothing Then Continue For

            If areaArr Is Nothing Then
                ReDim areaArr(0)
            Else
                ReDim Preserve areaArr(areaArr.Length)
            End If
            areaArr(areaArr.Length - 1) = areagraphy
        Next

        ' The containment pass below matches the unprojected overload, so only the projection
        ' differs.
        If areaArr Is Nothing Then Return Nothing

        If areaArr.Length = 1 Then
            Dim g As New GraphicsWithHole
            g.areaObj = areaArr(0)
            Return g
        Else
            For i As Integer = 0 To areaArr.Length - 1
                Dim a As CadLib.GraphicsBlock = areaArr(i)
                Dim agh1 As New GraphicsWithHole
                agh1.areaObj = a
                '获得面内孔洞集合
                For j As Integer = 0 To areaArr.Length - 1
                    If i <> j Then
                        Dim a2 As CadLib.GraphicsBlock = areaArr(j)
                        If LayerObjectClass.IsFullContain(a2, a) Then
                            '去掉被包含实体
                            agh1.areaObj = Nothing
                            ReDim agh1.holeObjs(0)
                            Exit For
                        ElseIf LayerObjectClass.IsFullContain(a, a2) Then
                            agh1.AddHole(a2)
                        End If
                    End If
                Next
                If Not agh1.areaObj Is Nothing Then
                    Return agh1
                End If
            Next
        End If

        Return Nothing
    End Function

    Public Shared Function TransformFaceToAreaGraphy(ByVal f As RuledFace) As CadLib.GraphicsBlock
        If f Is Nothing OrElse Not TypeOf f Is RuledFace Then
            Return Nothing
        End If

        ' A ruled face is converted as one block from all of its edges, with no loop separation
        ' and no hole detection.
        Dim objCol As Collection = CalcGeometry3D.GetFaceEdgesToLineArc(f)
        If objCol Is Nothing OrElse objCol.Count = 0 Then Return Nothing

        Dim areaObj As CadLib.GraphicsBlock = Nothing
        Graphics2D.GetGraphyByObjCol(objCol, areaObj)

        Return areaObj
    End Function

    ''' <summary>
    ''' Unlike the function overloads, every loop not inside another is returned along with its
    ''' holes. A single loop replaces objs, but with several loops the results are appended to
    ''' whatever the caller passed, so pass Nothing for a fresh list.
    ''' </summary>
    Public Shared Sub TransformFaceToAreaGraphy(ByVal f As Face, ByRef objs() As GraphicsWithHole)
        If f Is Nothing OrElse Not TypeOf f Is PlanarFace Then
            Return
        End If

        Dim areaArr() As CadLib.GraphicsBlock = Nothing
        For Each ear As EdgeArray In f.EdgeLoops
            Dim objCol As Collection = TransformEdgeArrayToLineArcCollection(ear)
            If objCol Is Nothing OrElse objCol.Count = 0 Then Continue For

            Dim areagraphy As CadLib.GraphicsBlock = Nothing
            Graphics2D.GetGraphyByObjCol(objCol, areagraphy)
            If areagraphy Is Nothing Then Continue For

            If areaArr Is Nothing Then
                ReDim areaArr(0)
            Else
                ReDim Preserve areaArr(areaArr.Length)
            End If
            areaArr(areaArr.Length - 1) = areagraphy
        Next

        If areaArr Is Nothing Then Return

        If areaArr.Length = 1 Then
            ReDim objs(0)
            Dim g As New GraphicsWithHole
            g.areaObj = areaArr(0)
            objs(0) = g
            Return
        Else
            For i As Integer = 0 To areaArr.Length - 1
                Dim a As CadLib.GraphicsBlock = areaArr(i)
                Dim agh1 As New GraphicsWithHole
                agh1.areaObj = a
                '获得面内孔洞集合
                For j As Integer = 0 To areaArr.Length - 1
                    If i <> j Then
                        Dim a2 As CadLib.GraphicsBlock = areaArr(j)
                        If LayerObjectClass.IsFullContain(a2, a) Then
                            '去掉被包含实体
                            agh1.areaObj = Nothing
                            ReDim agh1.holeObjs(0)
                            Exit For
                        ElseIf LayerObjectClass.IsFullContain(a, a2) Then
                            agh1.AddHole(a2)
                        End If
                    End If
                Next
                If Not agh1.areaObj Is Nothing Then
                    ' objs grows by one slot for each surviving outer loop, and ReDim Preserve
                    ' keeps earlier entries.
                    If objs Is Nothing Then
                        ReDim objs(0)
                    Else
                        ReDim Preserve objs(objs.Length)
                    End If
                    objs(objs.Length - 1) = agh1
                End If
            Next
        End If

        Return
    End Sub


    ''' <summary>
    ''' The projected form of the collecting overload above, with the same rule of appending to the
    ''' caller's objs in the multi-loop case.
    ''' </summary>
    Public Shared Sub TransformFaceToAreaGraphy(ByVal f As Face, ByVal axisInfo As AxisInformation, ByRef objs() As GraphicsWithHole)
        If f Is Nothing OrElse Not TypeOf f Is PlanarFace Then
            Return
        End If

        Dim areaArr() As CadLib.GraphicsBlock = Nothing
        For Each ear As EdgeArray In f.EdgeLoops
            ' Each loop is projected through the AxisInformation frame before the containment
            ' test.
            Dim areagraphy As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(ear, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)


            If areagraphy Is Nothing Then Continue For

            If areaArr Is Nothing Then
                ReDim areaArr(0)
            Else
                ReDim Preserve areaArr(areaArr.Length)
            End If
            areaArr(areaArr.Length - 1) = areagraphy
        Next

        If areaArr Is Nothing Then Return

        If areaArr.Length = 1 Then
            ReDim objs(0)
            Dim g As New GraphicsWithHole
            g.areaObj = areaArr(0)
            objs(0) = g
            Return
        Else
            For i As Integer = 0 To areaArr.Length - 1
                Dim a As CadLib.GraphicsBlock = areaArr(i)
                Dim agh1 As New GraphicsWithHole
                agh1.areaObj = a
                '获得面内孔洞集合
                For j As Integer = 0 To areaArr.Length - 1
                    If i <> j Then
                        Dim a2 As CadLib.GraphicsBlock = areaArr(j)
                        If LayerObjectClass.IsFullContain(a2, a) Then
                            '去掉被包含实体
                            agh1.areaObj = Nothing
                            ReDim agh1.holeObjs(0)
                            Exit For
                        ElseIf LayerObjectClass.IsFullContain(a, a2) Then
                            agh1.AddHole(a2)
                        End If
                    End If
                Next
                If Not agh1.areaObj Is Nothing Then
                    If objs Is Nothing Then
                        ReDim objs(0)
                    Else
                        ReDim Preserve objs(objs.Length)
                    End If
                    objs(objs.Length - 1) = agh1
                End If
            Next
        End If

        Return
    End Sub

    '不计算孔洞
    Public Shared Sub TransformFaceToAreaGraphy(ByVal f As Collection, ByVal axisInfo As AxisInformation, ByRef objs() As GraphicsWithHole)
        ' The whole collection is projected in one call and no holes are worked out. objs is
        ' always replaced with one entry, whose areaObj may be Nothing when the projection gives
        ' nothing.
        If f Is Nothing Then
            Return
        End If


        Dim areaObj As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy2(f, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)

        ReDim objs(0)
        Dim agh1 As New GraphicsWithHole
        agh1.areaObj = areaObj
        objs(0) = agh1

        Return
    End Sub

    ''' <summary>
    ''' One block is made per loop, with no containment test. Null input returns Nothing, and
    ''' otherwise the list may be empty when no loop converts.
    ''' </summary>
    Public Shared Function TransformFaceToAreaGraphy(ByVal edgeArrArr As EdgeArrayArray) As List(Of CadLib.GraphicsBlock)
        If edgeArrArr Is Nothing Then Return Nothing

        Dim graphyList As New List(Of CadLib.GraphicsBlock)

        For Each ear As EdgeArray In edgeArrArr
            If ear Is Nothing Then Continue For

            Dim objCol As New Collection
            ' Only Line, Arc and HermiteSpline edges reach the converter; edges of other curve
            ' types are dropped from the loop.
            For Each ed As Edge In ear
                Dim c As Curve = ed.AsCurve
                If TypeOf c Is Line Then
                    objCol.Add(CType(c, Line))
                ElseIf TypeOf c Is Arc Then
                    objCol.Add(CType(c, Arc))
                ElseIf TypeOf c Is HermiteSpline Then
                    objCol.Add(CType(c, HermiteSpline))
                End If
            Next

            Dim areagraphy As CadLib.GraphicsBlock = Nothing
            Graphics2D.GetGraphyByObjCol(objCol, areagraphy)
            If Not areagraphy Is Nothing Then
                graphyList.Add(areagraphy)
            End If
        Next


        Return graphyList
    End Function

    ''' <summary>
    ''' Makes one block from the whole array. An array with no Line, Arc or HermiteSpline curves
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function TransformFaceToAreaGraphy(ByVal curveArr As CurveArray) As CadLib.GraphicsBlock
        If curveArr Is Nothing Then Return Nothing

        Dim objCol As New Collection
        For Each c As Curve In curveArr
            If TypeOf c Is Line Then
                objCol.Add(CType(c, Line))
            ElseIf TypeOf c Is Arc Then
                objCol.Add(CType(c, Arc))
            ElseIf TypeOf c Is HermiteSpline Then
                objCol.Add(CType(c, HermiteSpline))
            End If
        Next

        If objCol Is Nothing OrElse objCol.Count = 0 Then Return Nothing

        Dim areagraphy As CadLib.GraphicsBlock = Nothing
        Graphics2D.GetGraphyByObjCol(objCol, areagraphy)

        Return areagraphy
    End Function

    Public Shared Function TransformFaceToAreaGraphy(ByVal edgeArr As EdgeArray) As CadLib.GraphicsBlock
        '由edge转换为polyline和arcblock
        If edgeArr Is Nothing Then Return Nothing

        ' Straight parts and arcs are gathered in separate arrays and combined into one block at
        ' the end. Either array may still be Nothing then.
        Dim polyline() As CadLib.PolyLineBlock = Nothing
        Dim arcBlock() As CadLib.ArcBlock = Nothing

        For Each ed As Edge In edgeArr
            If TypeOf ed.AsCurve Is Line Then
                'line
                Dim line As Line = DirectCast(ed.AsCurve, Line)
                Dim blockBorder(1) As CadLib.PointDouble
                ' Endpoints are converted to millimetres and Z is dropped, so the loop is
                ' projected onto the XY plane.
                blockBorder(0).X = Unit.CovertToMilliMeters(line.GetEndPoint(0).X)
                blockBorder(0).Y = Unit.CovertToMilliMeters(line.GetEndPoint(0).Y)
                blockBorder(1).X = Unit.CovertToMilliMeters(line.GetEndPoint(1).X)
                blockBorder(1).Y = Unit.CovertToMilliMeters(line.GetEndPoint(1).Y)
                If polyline Is Nothing Then
                    ReDim polyline(0)
                Else
                    ReDim Preserve polyline(polyline.Length)
                End If
                polyline(polyline.Length - 1) = LayerObjectClass.ConstructGraphy(blockBorder(0), blockBorder(1))
            ElseIf TypeOf ed.AsCurve Is Arc Then
                'arc
                Dim curve As Arc = DirectCast(ed.AsCurve, Arc)
                ' Centre and radius are scaled to millimetres, and TransAngle supplies the
                ' counterclockwise start and end angles in degrees.
                Dim areaArc As New CadLib.ArcBlock
                Dim centerPt As CadLib.PointDouble
                centerPt.X = Unit.CovertToMilliMeters(curve.Center.X)
                centerPt.Y = Unit.CovertToMilliMeters(curve.Center.Y)
                Dim radius As Double = Unit.CovertToMilliMeters(curve.Radius)
                Dim sAng As Double = 0
                Dim eAng As Double = 0
                TransAngle(curve, sAng, eAng)        '°
                If arcBlock Is Nothing Then
                    ReDim arcBlock(0)
                Else
                    ReDim Preserve arcBlock(arcBlock.Length)
                End If
                arcBlock(arcBlock.Length - 1) = LayerObjectClass.ConstructGraphy1(centerPt, radius, sAng, eAng)
            ElseIf TypeOf ed.AsCurve Is HermiteSpline Then
                ' The spline is tessellated, and its interior points are tested against the chord
                ' from p1 to p2. When all lie on it, or there are three points or fewer, a
                ' straight segment is used.
                Dim hermiteSpline As HermiteSpline = DirectCast(ed.AsCurve, HermiteSpline)
                Dim p1 As New CadLib.PointDouble(hermiteSpline.GetEndPoint(0).X * 304.8, hermiteSpline.GetEndPoint(0).Y * 304.8)
                Dim p2 As New CadLib.PointDouble(hermiteSpline.GetEndPoint(1).X * 304.8, hermiteSpline.GetEndPoint(1).Y * 304.8)
                Dim reschardL As IList(Of XYZ) = hermiteSpline.Tessellate()
                Dim p3 As New CadLib.PointDouble
                Dim isAllOnLine As Boolean = True
                If Not reschardL Is Nothing AndAlso reschardL.Count > 3 Then
                    For index As Integer = 1 To reschardL.Count - 2
                        p3 = New CadLib.PointDouble(reschardL(index).X * 304.8, reschardL(index).Y * 304.8)
                        If Not ComponentMath.IsOnLine(p3, p1, p2) Then
                            isAllOnLine = False
                            Exit For
                        End If
                    Next
                End If
                If isAllOnLine Then
                    If polyline Is Nothing Then
                        ReDim polyline(0)
                    Else
                        ReDim Preserve polyline(polyline.Length)
                    End If
                    polyline(polyline.Length - 1) = LayerObjectClass.ConstructGraphy(p1, p2)
                Else
                    ' Otherwise an arc is fitted through p1, p2 and p3, where p3 is the first
                    ' tessellated point found off the chord.
                    Dim radius As Double = ComponentMath.CalRadius(p1, p2, p3)
                    Dim centerPt As CadLib.PointDouble = ComponentMath.CalOriginPt(p1, p2, radius, p3)
                    Dim sAng As Double = ComponentMath.GetLineAngle(p1, centerPt)
                    Dim eAng As Double = ComponentMath.GetLineAngle(p2, centerPt)
                    Dim tp As Double = ComponentMath.GetLineAngle(p3, centerPt)
                    ' Equal start and end angles give Nothing for the whole loop, not only for
                    ' this edge.
                    If Math.Abs(sAng - eAng) < PRECISION Then Return Nothing

                    ' The angles are ordered so the arc runs counterclockwise through p3. sAng
                    ' 350, eAng 10, tp 0 gives 350 to 370. sAng 90, eAng 0, tp 45 swaps to 0 to
                    ' 90. sAng 0, eAng 90, tp 200 becomes 90 to 360.
                    If sAng > eAng Then
                        If tp > eAng AndAlso tp < sAng Then
                            Dim tpAng As Double = sAng
                            sAng = eAng
                            eAng = tpAng
                        Else
                            eAng = eAng + 360
                        End If

                    Else
                        If tp > eAng OrElse tp < sAng Then
                            Dim tpAng As Double = sAng
                            sAng = eAng
                            eAng = tpAng + 360
                        End If
                    End If

                    ' A final guard ensures the end angle is not below the start, which keeps
                    ' every sweep positive.
                    If eAng < sAng Then
                        eAng = eAng + 360
                    End If

                    If arcBlock Is Nothing Then
                        ReDim arcBlock(0)
                    Else
                        ReDim Preserve arcBlock(arcBlock.Length)
                    End If
                    arcBlock(arcBlock.Length - 1) = LayerObjectClass.ConstructGraphy(centerPt, radius, sAng, eAng)

                End If
            End If
        Next

        ' Both arrays go to ConstructGraphy as they are, Nothing included.
        Dim areaObj As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(polyline, arcBlock)
        Return areaObj
    End Function


#End Region
End Class
