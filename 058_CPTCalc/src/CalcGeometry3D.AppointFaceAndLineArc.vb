' Helpers for a Revit element's geometry. They collect faces and curves from its geometry,
' recursing into geometry instances, and pick top, bottom, largest or cutting faces. For openings,
' boundary curves are filtered by wall thickness, chained into a closed loop by RetriveCloseCurve,
' and oriented end to start by OrderCurveByPoint. The ordered loop then feeds IsRectangle,
' GetWindowWidthHeight (millimetres, from feet times 304.8) and CalcExtrusionArea3D. VB Collection
' indexing is 1-based throughout, so item 1 is always the first curve.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Partial Public Class CalcGeometry3D

    ''' <summary>
    ''' Copies the solid's faces into a new FaceArray, so a Nothing solid or one with no faces
    ''' yields an empty array rather than Nothing.
    ''' </summary>
    Public Shared Function GetSolidFaces(ByVal s As Solid) As FaceArray
        Dim faces As New FaceArray
        If s Is Nothing OrElse s.Faces.Size = 0 Then Return faces

        For Each f As Face In s.Faces
            faces.Append(f)
        Next

        Return faces
    End Function

    ''' <summary>
    ''' Compares each face's Origin.Z and keeps, by strict comparison, the highest and lowest faces;
    ''' on ties the first face met wins. When the face array is Nothing or empty, both ByRef outputs
    ''' are left exactly as the caller passed them.
    ''' </summary>
    Public Shared Sub GetTopestLowestFace(ByVal elem As Element,
                                          ByRef topestFace As Autodesk.Revit.DB.Face, ByRef lowestFace As Autodesk.Revit.DB.Face)
        Dim faceArr As FaceArray = GetAllTopBottomPlanarFaces(elem)
        If faceArr Is Nothing OrElse faceArr.Size = 0 Then
            Return
        End If

        ' Integer bounds widened to Double act as sentinels, so the first face always replaces
        ' both minZ and maxZ.
        Dim minZ As Double = Integer.MaxValue
        Dim maxZ As Double = Integer.MinValue
        For Each face As PlanarFace In faceArr
            If face.Origin.Z > maxZ Then
                maxZ = face.Origin.Z
                topestFace = face
            End If

            If face.Origin.Z < minZ Then
                minZ = face.Origin.Z
                lowestFace = face
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear scan for the largest Area. Because the comparison is strict, the earliest of equally
    ''' large faces is returned; Nothing or empty input returns Nothing.
    ''' </summary>
    Public Shared Function GetMaxAreaFace(faceArr As FaceArray) As Face
        Dim maxAreaFace As Face = Nothing
        If faceArr Is Nothing OrElse faceArr.Size = 0 Then Return maxAreaFace


        For Each face As Face In faceArr
            If maxAreaFace Is Nothing Then
                maxAreaFace = face
            Else
                If maxAreaFace.Area < face.Area Then
                    maxAreaFace = face
                End If
            End If
        Next
        Return maxAreaFace
    End Function

    ''' <summary>
    ''' Builds the geometry with non-visible objects and references included, then collects faces
    ''' only from solids whose volume is near zero, at any nesting depth.
    ''' </summary>
    Public Shared Function GetAppointFace(ByVal app As Application, ByVal elm As Element) As FaceArray
        ' ComputeReferences makes the returned faces carry references usable elsewhere in the API;
        ' IncludeNonVisibleObjects lets hidden solids contribute.
        Dim opt As New Options()
        opt.IncludeNonVisibleObjects = True
        opt.ComputeReferences = True
        Dim geoElem As GeometryElement = elm.Geometry(opt)
        Dim faceArr As New FaceArray()
        GetAppointFaceFromGeometryObject(geoElem, faceArr)
        GetAppointFace = faceArr
    End Function

    ''' <summary>
    ''' Recursion follows each GeometryInstance into its instance geometry, so faces from nested
    ''' family geometry land in the same shared faceArr.
    ''' </summary>
    Public Shared Sub GetAppointFaceFromGeometryObject(geoElem As GeometryElement, ByRef faceArr As FaceArray)
        For Each geomObj As GeometryObject In geoElem
            If TypeOf geomObj Is Solid Then
                GetEmptySolidFace(geomObj, faceArr)
            ElseIf TypeOf geomObj Is GeometryInstance Then
                GetAppointFaceFromGeometryObject((TryCast(geomObj, GeometryInstance).GetInstanceGeometry()), faceArr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends all faces of a solid only when the absolute value of its volume is within PRECISION
    ''' of zero; solids with real volume add nothing.
    ''' </summary>
    Public Shared Sub GetEmptySolidFace(ByVal geometryObj As GeometryObject, ByRef faceArr As FaceArray)
        Dim solid As Solid = geometryObj
        If Math.Abs(solid.Volume) > PRECISION Then
            Return
        End If

        For Each face As Face In solid.Faces
            faceArr.Append(face)
        Next
    End Sub

    ''' <summary>
    ''' Collects the edge curves of an Opening's solid, dropping edges whose length matches the
    ''' given width within PRECISION. For example, with width 0.5, an edge of length 0.5 is skipped
    ''' and one of 2.0 is kept. Elements that are not Opening return an empty Collection.
    ''' </summary>
    Public Shared Function GetOpeningBoundary(ByVal hole As Element,
                                              ByVal width As Double) As Collection
        Dim openingBoundary As New Collection

        If TypeOf hole Is Opening Then
            Dim edgeArr As EdgeArray = GetSolid(hole, ViewDetailLevel.Medium).Edges
            If edgeArr IsNot Nothing AndAlso edgeArr.Size > 0 Then
                For Each edge As Edge In edgeArr
                    Dim curve As Curve = edge.AsCurve

                    If Math.Abs(curve.Length - width) < PRECISION Then
                        Continue For
                    Else
                        openingBoundary.Add(item:=curve)
                    End If
                Next
            End If
        End If

        Return openingBoundary
    End Function

    ''' <summary>
    ''' Finds planar faces that face exactly one other planar face head-on or in the same direction,
    ''' with every other face perpendicular to them. Each such face is added to colCuttingFace,
    ''' which is replaced with a new Collection on every call.
    ''' </summary>
    Public Shared Function GetNonLinearCuttingFace(ByVal doc As Document,
                                                   ByVal app As Application,
                                                   ByVal elem As Element,
                                                   ByRef colCuttingFace As Collection) As Face
        Dim solidFaces As FaceArray = GetSolidsFaces(GetSolids(elem, False, ViewDetailLevel.Fine))

        colCuttingFace = New Collection
        ' colCuttingFace keeps every match and the return value is the last one.
        Dim allParallel As Boolean = True
        Dim objCuttingFace As Face = Nothing

        For Each face1 As Face In solidFaces
            Dim OverlapCount As Integer = 0
            allParallel = True

            If TypeOf face1 Is PlanarFace Then
                Dim normalV1 As XYZ = DirectCast(face1, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
                For Each face2 As Face In solidFaces
                    If TypeOf face2 Is PlanarFace Then
                        Dim normalV2 As XYZ = DirectCast(face2, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
                        Dim dist As Double = CalcFaceToFaceDistance(DirectCast(face1, PlanarFace), DirectCast(face2, PlanarFace))
                        ' A pair is ignored only when the faces are closer than 1 and their
                        ' normals match; every other pair is classified by the angle between
                        ' normals.
                        If Not (dist < 1) OrElse Not normalV1.IsAlmostEqualTo(normalV2) Then
                            ' An angle of 0 or pi counts as parallel and increments OverlapCount.
                            ' An angle of pi/2 is accepted silently. Any other angle marks face1
                            ' as not qualifying and stops the inner scan early.
                            If Math.Abs(normalV1.AngleTo(normalV2) - Math.PI) < PRECISION OrElse
                               Math.Abs(normalV1.AngleTo(normalV2) - 0) < PRECISION Then
                                OverlapCount += 1
                            ElseIf Math.Abs(normalV1.AngleTo(normalV2) - Math.PI / 2) < PRECISION Then
                            Else
                                allParallel = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                ' For a box-shaped solid, the four sides are perpendicular to a given face, so
                ' that face qualifies when exactly one of the remaining faces counts as parallel
                ' to it.
                If OverlapCount = 1 Then
                    If allParallel Then
                        colCuttingFace.Add(face1)
                        objCuttingFace = face1
                    End If
                End If
            End If

        Next
        Return objCuttingFace
    End Function

    ''' <summary>
    ''' Collects curves from the element's geometry at any instance depth. With StyleIdIsNull left
    ''' True, only curves without a positive graphics style id are kept.
    ''' </summary>
    Public Shared Function GetAppointLineArc(ByVal app As Application, ByVal elm As Element,
                                             Optional StyleIdIsNull As Boolean = True) As Collection
        Dim opt As New Options()
        opt.IncludeNonVisibleObjects = True
        opt.ComputeReferences = True
        Dim geoElem As GeometryElement = elm.Geometry(opt)
        Dim colLineArc As New Collection
        GetAppointLineArcFromGeometryObject(geoElem, colLineArc, StyleIdIsNull)
        GetAppointLineArc = colLineArc
    End Function

    ''' <summary>
    ''' Mirrors GetAppointFaceFromGeometryObject but gathers Curve objects into colLineArc; solids
    ''' and other geometry objects are passed over.
    ''' </summary>
    Public Shared Sub GetAppointLineArcFromGeometryObject(geoElem As GeometryElement, ByRef colLineArc As Collection, ByVal StyleIdIsNull As Boolean)
        For Each geomObj As GeometryObject In geoElem
            If TypeOf geomObj Is Curve Then
                GetLineArc(geomObj, True, colLineArc, StyleIdIsNull)
            ElseIf TypeOf geomObj Is GeometryInstance Then
                GetAppointLineArcFromGeometryObject((TryCast(geomObj, GeometryInstance).GetInstanceGeometry()), colLineArc, StyleIdIsNull)
            End If
        Next
    End Sub

    Public Shared Sub GetLineArc(ByVal geometryObj As GeometryObject, ByVal isLine As Boolean,
                                 ByRef colLineArc As Collection, ByVal StyleIdIsNull As Boolean)
        Dim styleId As ElementId = geometryObj.GraphicsStyleId
        ' The skip applies only when filtering is requested and the style id is both present and
        ' positive. An id of zero or below, or a Nothing id, still lets the curve through.
        If StyleIdIsNull AndAlso styleId IsNot Nothing AndAlso styleId.IntegerValue > 0 Then
            Return
        End If
        If isLine Then
            colLineArc.Add(item:=DirectCast(geometryObj, Curve))
        Else
            colLineArc.Add(item:=DirectCast(geometryObj, Curve))
        End If
    End Sub

    ''' <summary>
    ''' Applies only to Wall elements. It replaces the caller's collection with one that drops
    ''' curves whose length is within 5 mm of the wall width; other elements leave the collection
    ''' untouched.
    ''' </summary>
    Public Shared Sub FilterLineArc(ByRef colLineArc As Collection, ByVal wall As Element)
        If colLineArc Is Nothing OrElse colLineArc.Count = 0 Then
            Return
        End If

        If TypeOf wall Is Wall Then
            Dim width As Double = CType(wall, Wall).Width
            Dim filterArr As New Collection
            For Each curve As Curve In colLineArc
                ' Lengths are in feet, so the difference is scaled by 304.8 to millimetres. For a
                ' 200 mm wall (0.656 ft), a 0.66 ft curve differs by about 1.2 mm and is dropped.
                If Math.Abs(curve.Length - width) * 304.8 < 5 Then
                    ' 过滤掉太短的线段,它们一般为洞
                    Continue For
                Else
                    filterArr.Add(item:=curve)
                End If
            Next
            colLineArc = filterArr
        End If
    End Sub

    ''' <summary>
    ''' Walks a chain from item 1: each pass finds the next curve sharing an endpoint with the
    ''' current one. It stops when a collected curve touches curP, the end of item 1 facing away
    ''' from the first neighbour found. Item 1 is then appended last. For input A(0,0)-(1,0),
    ''' C(1,1)-(0,1), B(1,0)-(1,1), D(0,1)-(0,0), the result is B, C, D, A.
    ''' </summary>
    Public Shared Function RetriveCloseCurve(ByVal colLineArc As Collection) As Collection
        Dim closeCurve As New Collection
        If colLineArc.Count = 0 Then
            Return closeCurve
        End If

        Dim curve1 As Curve = colLineArc.Item(1)
        Dim StartP As XYZ = curve1.GetEndPoint(0)
        Dim EndP As XYZ = curve1.GetEndPoint(1)
        Dim curP As XYZ = Nothing
        ' At most Count-1 passes, one per curve still to be linked, because item 1 is already the
        ' starting curve.
        For j As Integer = 1 To colLineArc.Count - 1
            For i As Integer = 2 To colLineArc.Count
                Dim curve2 As Curve = colLineArc.Item(i)
                Dim StartP2 As XYZ = curve2.GetEndPoint(0)
                Dim EndP2 As XYZ = curve2.GetEndPoint(1)
                ' A candidate whose two ends both coincide with the current curve's ends is the
                ' current curve itself or a duplicate of it, so it is never treated as the next
                ' link.
                If (StartP.IsAlmostEqualTo(StartP2) OrElse StartP.IsAlmostEqualTo(EndP2)) AndAlso
                   (EndP.IsAlmostEqualTo(StartP2) OrElse EndP.IsAlmostEqualTo(EndP2)) Then
                    Continue For
                ElseIf StartP.IsAlmostEqualTo(StartP2) OrElse StartP.IsAlmostEqualTo(EndP2) OrElse
                        EndP.IsAlmostEqualTo(StartP2) OrElse EndP.IsAlmostEqualTo(EndP2) Then
                    Dim bFound As Boolean = False
                    ' Only the first match sets curP; later links move StartP and EndP forward,
                    ' but the closing target stays fixed at the start curve's far end.
                    If StartP.IsAlmostEqualTo(StartP2) OrElse StartP.IsAlmostEqualTo(EndP2) Then
                        bFound = True
                        If curP Is Nothing Then
                            curP = EndP
                        End If
                    ElseIf EndP.IsAlmostEqualTo(StartP2) OrElse EndP.IsAlmostEqualTo(EndP2) Then
                        bFound = True
                        If curP Is Nothing Then
                            curP = StartP
                        End If
                    End If

                    If bFound Then
                        Dim bHasCured As Boolean = False
                        ' Rejecting curves already collected stops the walk from stepping back
                        ' onto the previous link, which also shares an endpoint with the current
                        ' curve.
                        For Each curve3 As Curve In closeCurve
                            Dim StartP3 As XYZ = curve3.GetEndPoint(0)
                            Dim EndP3 As XYZ = curve3.GetEndPoint(1)

                            If (StartP2.IsAlmostEqualTo(StartP3) OrElse StartP2.IsAlmostEqualTo(EndP3)) AndAlso
                               (EndP2.IsAlmostEqualTo(StartP3) OrElse EndP2.IsAlmostEqualTo(EndP3)) Then
                                bHasCured = True
                                Exit For
                            End If
                        Next
                        If bHasCured = False Then
                            closeCurve.Add(item:=colLineArc.Item(i))
                            StartP = StartP2
                            EndP = EndP2
                            Exit For
                        End If

                    End If
                End If
            Next
            ' Once any collected curve reaches curP, the loop has come back to the start curve and
            ' the passes end.
            If closeCurve.Count > 0 Then
                Dim bExtFoundCloseCurve As Boolean = False
                For Each curve As Curve In closeCurve
                    Dim StartP2 As XYZ = curve.GetEndPoint(0)
                    Dim EndP2 As XYZ = curve.GetEndPoint(1)
                    If curP.IsAlmostEqualTo(StartP2) OrElse curP.IsAlmostEqualTo(EndP2) Then
                        bExtFoundCloseCurve = True
                        Exit For
                    End If
                Next
                If bExtFoundCloseCurve Then
                    Exit For
                End If
            End If
        Next

        ' Adding the start curve last puts it at the end of the chain, next to the curve that
        ' closed the loop.
        closeCurve.Add(item:=curve1)
        Return closeCurve
    End Function

    ''' <summary>
    ''' Bridges the first gap between cyclically adjacent curves with a new Line, then rechains and
    ''' orients the result. The input collection itself is not modified; changes go into the
    ''' tempCurves copy.
    ''' </summary>
    Public Shared Function AdjustCloseCurve(ByVal closeArr As Collection) As Collection
        If closeArr Is Nothing OrElse closeArr.Count = 0 Then
            Return New Collection
        End If

        Dim tempCurves As New Collection
        For Each curve As Curve In closeArr
            tempCurves.Add(item:=curve)
        Next

        ' Pairs wrap around, so the last curve is compared with the first.
        For i As Integer = 1 To closeArr.Count
            Dim j As Integer = i + 1
            If j > closeArr.Count Then
                j = 1
            End If

            Dim curve1 As Curve = closeArr.Item(i)
            Dim curve2 As Curve = closeArr.Item(j)
            Dim startP1 As XYZ = curve1.GetEndPoint(0)
            Dim endP1 As XYZ = curve1.GetEndPoint(1)
            Dim startP2 As XYZ = curve2.GetEndPoint(0)
            Dim endP2 As XYZ = curve2.GetEndPoint(1)

            ' A gap means the two neighbours share no endpoint at all. For [A(0,0)-(1,0),
            ' B(1,0)-(1,1), C(0,1)-(1,1)], only the pair C, A qualifies.
            If Not startP1.IsAlmostEqualTo(startP2) AndAlso
               Not startP1.IsAlmostEqualTo(endP2) AndAlso
               Not endP1.IsAlmostEqualTo(startP2) AndAlso
               Not endP1.IsAlmostEqualTo(endP2) Then
                ' 我们的目的是找到这两个线段的外端点,连接起来
                Dim farP1 As XYZ = Nothing, farP2 As XYZ = Nothing
                For Each curve As Curve In closeArr
                    Dim startP3 As XYZ = curve.GetEndPoint(0)
                    Dim endP3 As XYZ = curve.GetEndPoint(1)
                    ' The test excludes curve1 itself, since only the same curve or a duplicate
                    ' contains both of curve1's endpoints. Whichever other curve touches one end
                    ' makes the opposite end the free one.
                    If (Not startP1.IsAlmostEqualTo(startP3) AndAlso
                        Not startP1.IsAlmostEqualTo(endP3)) OrElse
                       (Not endP1.IsAlmostEqualTo(startP3) AndAlso
                        Not endP1.IsAlmostEqualTo(endP3)) Then
                        If startP1.IsAlmostEqualTo(startP3) OrElse
                           startP1.IsAlmostEqualTo(endP3) Then
                            ' 这个线段连接了第i 段,那么第i段的另外一个端点是外端点,即farP
                            farP1 = endP1
                        ElseIf endP1.IsAlmostEqualTo(startP3) OrElse
                               endP1.IsAlmostEqualTo(endP3) Then
                            farP1 = startP1
                        End If
                    End If
                Next

                For Each curve As Curve In closeArr
                    Dim startP3 As XYZ = curve.GetEndPoint(0)
                    Dim endP3 As XYZ = curve.GetEndPoint(1)
                    If (Not startP2.IsAlmostEqualTo(startP3) AndAlso
                        Not startP2.IsAlmostEqualTo(endP3)) OrElse
                       (Not endP2.IsAlmostEqualTo(startP3) AndAlso
                        Not endP2.IsAlmostEqualTo(endP3)) Then
                        If startP2.IsAlmostEqualTo(startP3) OrElse
                           startP2.IsAlmostEqualTo(endP3) Then
                            farP2 = endP2
                        ElseIf endP2.IsAlmostEqualTo(startP3) OrElse
                               endP2.IsAlmostEqualTo(endP3) Then
                            farP2 = startP2
                        End If
                    End If
                Next

                ' In the example, C's free end (0,1) and A's free end (0,0) give a new Line from
                ' (0,1) to (0,0). Only the first gap found is bridged.
                tempCurves.Add(item:=Line.CreateBound(farP1, farP2))
                Exit For
            End If
        Next

        ' Rechaining restores a walkable loop that includes the bridge, and ordering then makes
        ' each curve run from the previous curve's end.
        Dim resultCurve As Collection = RetriveCloseCurve(tempCurves)
        OrderCurveByPoint(resultCurve)

        Return resultCurve
    End Function

    ''' <summary>
    ''' Rebuilds the loop so each curve starts where the previous one ends, keeping item 1 as given,
    ''' and replaces the caller's collection with the result.
    ''' </summary>
    Public Shared Sub OrderCurveByPoint(ByRef orderedCloseCurve As Collection)
        If orderedCloseCurve Is Nothing OrElse orderedCloseCurve.Count = 0 Then
            Return
        End If

        ' p1 and p2 always hold the start and end of the curve most recently placed; only a match
        ' at p2 extends the chain.
        Dim curve1 As Curve = orderedCloseCurve(1)
        Dim p1 As XYZ = curve1.GetEndPoint(0)
        Dim p2 As XYZ = curve1.GetEndPoint(1)

        Dim resultColl As New Collection
        resultColl.Add(curve1)
        ' One pass per remaining curve; each pass appends at most one curve and then restarts the
        ' scan from item 2.
        For j = 2 To orderedCloseCurve.Count
            For i = 2 To orderedCloseCurve.Count
                Dim curve2 As Curve = orderedCloseCurve(i)
                Dim p3 As XYZ = curve2.GetEndPoint(0)
                Dim p4 As XYZ = curve2.GetEndPoint(1)

                ' Curves whose both ends coincide with the current curve are skipped, so the
                ' current curve cannot be appended again.
                If (p1.IsAlmostEqualTo(p3) OrElse p1.IsAlmostEqualTo(p4)) AndAlso
                   (p2.IsAlmostEqualTo(p3) OrElse p2.IsAlmostEqualTo(p4)) Then
                    Continue For
                ElseIf p2.IsAlmostEqualTo(p4) OrElse p2.IsAlmostEqualTo(p3) Then
                    ' A curve met at its end is reversed. Lines are rebuilt with swapped ends, and
                    ' arcs are rebuilt with swapped ends through the midpoint of curve2. Any other
                    ' curve is replaced by a straight Line between its swapped ends.
                    If Not p2.IsAlmostEqualTo(p3) Then
                        If TypeOf curve2 Is Line Then
                            resultColl.Add(Line.CreateBound(p4, p3))
                        ElseIf TypeOf curve2 Is Arc Then
                            Dim midP As XYZ = curve2.Evaluate(0.5, True)
                            resultColl.Add(Arc.Create(p4, p3, midP))
                        Else
                            resultColl.Add(Line.CreateBound(p4, p3))
                        End If
                        p1 = p4
                        p2 = p3
                        Exit For
                    Else
                        If TypeOf curve2 Is Arc Then
                            resultColl.Add(curve2)
                        Else
                            resultColl.Add(Line.CreateBound(p3, p4))
                        End If
                        p1 = p3
                        p2 = p4
                        Exit For
                    End If
                End If
            Next
        Next

        orderedCloseCurve = resultColl
    End Sub

    ''' <summary>
    ''' True only for exactly four Lines where every cyclically adjacent pair meets within 1 degree
    ''' of a right angle. A count-4 loop failing the angle test reaches the end of the function,
    ''' which in VB returns the default False.
    ''' </summary>
    Public Shared Function IsRectangle(ByVal adjustedCloseCurve As Collection) As Boolean
        If adjustedCloseCurve Is Nothing OrElse adjustedCloseCurve.Count = 0 Then
            Return False
        End If

        If adjustedCloseCurve.Count = 4 Then

            Dim bParallel As Boolean = True
            For i As Integer = 1 To adjustedCloseCurve.Count
                Dim curve1 As Curve = adjustedCloseCurve(i)
                Dim curve2 As Curve
                If i + 1 <= adjustedCloseCurve.Count Then
                    curve2 = adjustedCloseCurve(i + 1)
                Else
                    curve2 = adjustedCloseCurve(1)
                End If

                If TypeOf curve1 Is Line AndAlso TypeOf curve2 Is Line Then
                    Dim v1 As XYZ = DirectCast(curve1, Line).Direction
                    Dim v2 As XYZ = DirectCast(curve2, Line).Direction
                    ' AngleTo gives radians between 0 and pi, converted here to degrees; for
                    ' directions (1,0,0) and (0,1,0) this is 90.
                    Dim angle As Double = v1.AngleTo(v2) * 180 / Math.PI

                    If Math.Abs(angle - 90) < 1 OrElse Math.Abs(angle - 270) < 1 Then
                    Else
                        bParallel = False
                    End If
                Else
                    Return False
                End If
            Next

            If bParallel Then
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Works only on loops that IsRectangle accepts, otherwise width and height stay as passed. The
    ''' first curve counts as horizontal when its ends differ in Z by under 0.0001 ft, giving the
    ''' width, and the second curve gives the height. Both are converted to millimetres, so a 3 ft
    ''' curve gives 914.4.
    ''' </summary>
    Public Shared Sub GetWindowWidthHeight(ByVal adjustedCloseCurve As Collection,
                                           ByRef width As Double, ByRef height As Double)
        If IsRectangle(adjustedCloseCurve) Then
            Dim curve1 As Curve = adjustedCloseCurve.Item(1)
            Dim curve2 As Curve = adjustedCloseCurve.Item(2)
            Dim p1 As XYZ = curve1.GetEndPoint(0)
            Dim p2 As XYZ = curve1.GetEndPoint(1)

            If Math.Abs(p1.Z - p2.Z) < 0.0001 Then
                width = curve1.Length * 304.8
                height = curve2.Length * 304.8
            Else
                width = curve2.Length * 304.8
                height = curve1.Length * 304.8
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the loop's enclosed area as extrusion volume divided by extrusion depth. A 2 by 3
    ''' profile extruded 0.5 gives volume 3 and area 6, in the squared length units of the curves.
    ''' Fewer than three curves return 0.
    ''' </summary>
    Public Shared Function CalcExtrusionArea3D(ByVal closeCurve As Collection, ByVal width As Double) As Double
        Dim area As Double = 0

        If closeCurve Is Nothing OrElse closeCurve.Count < 3 Then
            Return 0
        End If

        Dim curveArr As New List(Of CurveLoop)
        Dim curveLoop As New CurveLoop
        Dim line1 As Curve = closeCurve(1)
        Dim line2 As Curve = closeCurve(2)
        ' The normal comes from the chord vectors of the first two curves, so those two must not
        ' be parallel for the extrusion direction to be defined.
        Dim vector1 As XYZ = line1.GetEndPoint(0) - line1.GetEndPoint(1)
        Dim vector2 As XYZ = line2.GetEndPoint(0) - line2.GetEndPoint(1)
        Dim normalVector As XYZ = vector1.CrossProduct(vector2)
        ' CurveLoop.Append expects each curve to start where the previous one ends, which is the
        ' order OrderCurveByPoint produces.
        For Each curve As Curve In closeCurve
            curveLoop.Append(curve)
        Next
        curveArr.Add(curveLoop)
        area = GeometryCreationUtilities.CreateExtrusionGeometry(curveArr, normalVector, width).Volume / width

        Return area
    End Function

End Class
