' Splits the faces of an element's solid into template and brush collections and sums their areas,
' converting Revit's square-foot face areas to square millimetres with the 304.8 factor squared.
' All four methods share one ByRef signature. Each creates any output collection passed as
' Nothing, then visits every face of s once. Planar faces are classified by the normal and sample
' point evaluated at parameter (0.5, 0.5), compared within the class's PRECISION tolerance, and
' non-planar faces go to both sets. The methods differ in how they recognise end faces: from an
' axis curve, not at all, or from the host walls of curEle. Area totals are added onto the
' caller's values, so the caller must zero them before each call.
Imports Autodesk.Revit.DB

Partial Public Class QFGGirderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Axis-based variant. End faces are faces the axis meets or that lie near its endpoints, whose
    ''' normals run along a line axis or are horizontal for an arc axis; they go to dtFaces and
    ''' dtArea. Bottom faces count as both template and brush, and lowestFaces collects those at the
    ''' lowest bottom level. When isCt is set, upward faces are brush only and feed topestFaces.
    ''' sideFace and sideArea take the first end face found.
    ''' </summary>
    Public Sub GetTempleteBrushLengthAndFace(elem As Element, s As Solid, ByRef colTempliteFace As Collection, ByRef colBrushFace As Collection, ByRef dtFaces As Collection,
                         ByRef topestFaces As Collection, ByRef lowestFaces As Collection, ByRef sideFace As Face, ByRef sideArea As Double,
                         ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double, Optional isCt As Boolean = False)

        ' The outputs are created before the Nothing check on s, so the caller gets non-Nothing
        ' collections back even when no solid is given.
        If colTempliteFace Is Nothing Then
            colTempliteFace = New Collection()
        End If
        If colBrushFace Is Nothing Then
            colBrushFace = New Collection()
        End If
        If dtFaces Is Nothing Then
            dtFaces = New Collection()
        End If
        If lowestFaces Is Nothing Then
            lowestFaces = New Collection()
        End If
        If topestFaces Is Nothing Then
            topestFaces = New Collection()
        End If

        If s Is Nothing Then
            Exit Sub
        End If

        ' The axis comes from the element's location curve. Otherwise it is a line between the
        ' sample points of the smallest and second-smallest planar faces, so that path needs at
        ' least two planar faces.
        Dim orgVec As Curve = Nothing
        If TypeOf elem.Location Is LocationCurve Then
            orgVec = DirectCast(elem.Location, LocationCurve).Curve
        Else
            Dim fl As PlanarFace = Nothing
            Dim flChild As PlanarFace = Nothing
            For Each f As Face In s.Faces
                If TypeOf f Is PlanarFace Then
                    ' fl keeps the smallest area seen and flChild the second smallest, because a
                    ' smaller face pushes the old minimum down into flChild. Example with areas 5,
                    ' 2, 3: fl becomes 5; then fl becomes 2 and flChild 5; then 3 replaces
                    ' flChild, leaving 2 and 3. A face equal in area to fl can become flChild.
                    If fl Is Nothing Then
                        fl = f
                    ElseIf fl.Area > f.Area Then
                        flChild = fl
                        fl = f
                    Else
                        If flChild Is Nothing Then
                            flChild = f
                        Else
                            If flChild.Area > f.Area Then
                                flChild = f
                            End If
                        End If
                    End If
                End If
            Next
            Dim startP As XYZ = fl.Evaluate(New UV(0.5, 0.5))
            Dim endP As XYZ = flChild.Evaluate(New UV(0.5, 0.5))
            orgVec = Line.CreateBound(startP, endP)
        End If

        ' The axis endpoints are used below to catch end faces that the axis itself does not
        ' cross.
        Dim p0 As XYZ = orgVec.GetEndPoint(0)
        Dim p1 As XYZ = orgVec.GetEndPoint(1)

        ' Integer bounds act as sentinels that any real elevation replaces. The pre-pass fixes
        ' minLevel at the lowest sample height among downward faces. In the main loop, every
        ' bottom face at that level therefore passes the equality test and joins lowestFaces,
        ' while the replacement branch never fires.
        Dim maxLevel As Double = Integer.MinValue
        Dim minLevel As Double = Integer.MaxValue
        For Each f1 As Face In s.Faces
            If TypeOf f1 Is PlanarFace Then
                Dim dNormal As XYZ = (DirectCast(f1, PlanarFace)).ComputeNormal(New UV(0.5, 0.5))
                Dim p As XYZ = f1.Evaluate(New UV(0.5, 0.5))
                If Math.Abs(dNormal.Z + 1.0) < PRECISION Then
                    If Math.Abs(p.Z - minLevel) < PRECISION Then

                    ElseIf p.Z < minLevel Then
                        minLevel = p.Z
                    End If
                End If
            End If
        Next

        For Each f As Face In s.Faces
            If TypeOf f Is PlanarFace Then
                Dim normal As XYZ = (DirectCast(f, PlanarFace)).ComputeNormal(New UV(0.5, 0.5))
                ' Upward faces are handled here only when isCt is set; otherwise they fall through
                ' to the axis and slope tests below.
                If isCt AndAlso Math.Abs(normal.Z - 1.0) < PRECISION Then
                    Dim pFace As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    ' Top faces add to brush area but never join the template set. Squaring 304.8
                    ' converts square feet to square millimetres, so a 1 ft² face adds 92903.04.
                    brushArea += f.Area * 304.8 * 304.8
                    ' topestFaces keeps every top face at the highest sample height found so far.
                    ' A face at an equal height within PRECISION is appended, a higher one starts
                    ' the collection over, and a lower one is ignored.
                    If Math.Abs(pFace.Z - maxLevel) < PRECISION Then
                        topestFaces.Add(f)
                    Else
                        If pFace.Z > maxLevel Then
                            maxLevel = pFace.Z
                            ' Reassigning the ByRef parameter gives the caller a new collection,
                            ' so any other reference to the collection that was passed in stops
                            ' seeing updates.
                            topestFaces = New Collection()
                            topestFaces.Add(f)
                        End If
                    End If
                    Continue For
                ElseIf Math.Abs(normal.Z + 1.0) < PRECISION Then
                    ' Downward faces count toward both the brush and the template totals.
                    Dim pFace As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Math.Abs(normal.Z + 1.0) < PRECISION Then
                        If Math.Abs(pFace.Z - minLevel) < PRECISION Then
                            lowestFaces.Add(f)
                        ElseIf pFace.Z < minLevel Then
                            minLevel = pFace.Z
                            lowestFaces = New Collection()
                            lowestFaces.Add(f)
                        End If
                    End If
                    Continue For
                Else
                    ' A face is an end-face candidate if the axis crosses it or either axis
                    ' endpoint lies less than 2 from it by CalcPointToFaceDistance. Every other
                    ' face goes straight to the slope test.
                    If CalcGeometry3D.IsCurveFaceIntersect(orgVec, f) OrElse CalcGeometry3D.CalcPointToFaceDistance(DirectCast(f, PlanarFace), p0) < 2 OrElse
                        CalcGeometry3D.CalcPointToFaceDistance(DirectCast(f, PlanarFace), p1) < 2 Then
                        If TypeOf orgVec Is Line Then
                            ' A normal parallel or antiparallel to a line axis marks an end face.
                            ' The face is added to both collections, but its area goes only into
                            ' dtArea, not into brushArea or templeteArea.
                            If Math.Abs(normal.AngleTo(DirectCast(orgVec, Line).Direction)) < PRECISION OrElse Math.Abs(normal.AngleTo(DirectCast(orgVec, Line).Direction) - Math.PI) < PRECISION Then
                                ' Only the first end face found sets sideFace and sideArea, and a
                                ' sideFace passed in as non-Nothing is kept.
                                If sideFace Is Nothing Then
                                    sideFace = f
                                    sideArea = f.Area * 304.8 * 304.8
                                End If
                                dtFaces.Add(f)
                                colBrushFace.Add(f)
                                colTempliteFace.Add(f)
                                dtArea += f.Area * 304.8 * 304.8
                                Continue For
                            ElseIf Math.Abs(normal.AngleTo(DirectCast(orgVec, Line).Direction) - Math.PI / 2) < PRECISION Then

                            Else
                                ' Candidate faces at any other angle to the axis are skipped and
                                ' counted in no collection or area.
                                Continue For
                            End If
                        ElseIf TypeOf orgVec Is Arc AndAlso Math.Abs(normal.Z) < PRECISION Then
                            If sideFace Is Nothing Then
                                sideFace = f
                                sideArea = f.Area * 304.8 * 304.8
                            End If
                            dtFaces.Add(f)
                            colBrushFace.Add(f)
                            colTempliteFace.Add(f)
                            dtArea += f.Area * 304.8 * 304.8
                            Continue For
                        End If
                    End If
                End If
                ' Faces whose normal is more than 60 degrees from +Z count as template faces, and
                ' flatter ones are brush only. Example: a face tilted 45 degrees has its normal 45
                ' degrees from +Z and is brush only, while a vertical face at 90 degrees is both.
                If normal.AngleTo(XYZ.BasisZ) > Math.PI / 3.0 Then
                    'direction relative
                    colTempliteFace.Add(f)
                    templeteArea += f.Area * 304.8 * 304.8
                End If
                colBrushFace.Add(f)
                brushArea += f.Area * 304.8 * 304.8
            Else
                ' A curved face has no single normal to test, so it goes to both sets and both
                ' totals.
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next

    End Sub
    ''' <summary>
    ''' Works like GetTempleteBrushLengthAndFace except for downward faces. Every downward face adds
    ''' to brush area, but only those whose sample point lies above the lowest bottom level go into
    ''' lowestFaces and the template set and area. In this method, lowestFaces therefore holds the
    ''' raised bottom faces, not the lowest ones.
    ''' </summary>
    Public Sub GetFLTempleteBrushLengthAndFace(elem As Element, s As Solid, ByRef colTempliteFace As Collection, ByRef colBrushFace As Collection, ByRef dtFaces As Collection,
                         ByRef topestFaces As Collection, ByRef lowestFaces As Collection, ByRef sideFace As Face, ByRef sideArea As Double,
                         ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double, Optional isCt As Boolean = False)

        If colTempliteFace Is Nothing Then
            colTempliteFace = New Collection()
        End If
        If colBrushFace Is Nothing Then
            colBrushFace = New Collection()
        End If
        If dtFaces Is Nothing Then
            dtFaces = New Collection()
        End If
        If lowestFaces Is Nothing Then
            lowestFaces = New Collection()
        End If
        If topestFaces Is Nothing Then
            topestFaces = New Collection()
        End If

        If s Is Nothing Then
            Exit Sub
        End If


        Dim orgVec As Curve = Nothing
        If TypeOf elem.Location Is LocationCurve Then
            orgVec = DirectCast(elem.Location, LocationCurve).Curve
        Else
            Dim fl As PlanarFace = Nothing
            Dim flChild As PlanarFace = Nothing
            For Each f As Face In s.Faces
                If TypeOf f Is PlanarFace Then
                    If fl Is Nothing Then
                        fl = f
                    ElseIf fl.Area > f.Area Then
                        flChild = fl
                        fl = f
                    Else
                        If flChild Is Nothing Then
                            flChild = f
                        Else
                            If flChild.Area > f.Area Then
                                flChild = f
                            End If
                        End If
                    End If
                End If
            Next
            Dim startP As XYZ = fl.Evaluate(New UV(0.5, 0.5))
            Dim endP As XYZ = flChild.Evaluate(New UV(0.5, 0.5))
            orgVec = Line.CreateBound(startP, endP)
        End If

        Dim p0 As XYZ = orgVec.GetEndPoint(0)
        Dim p1 As XYZ = orgVec.GetEndPoint(1)

        Dim maxLevel As Double = Integer.MinValue
        Dim minLevel As Double = Integer.MaxValue

        For Each f1 As Face In s.Faces
            If TypeOf f1 Is PlanarFace Then
                Dim dNormal As XYZ = (DirectCast(f1, PlanarFace)).ComputeNormal(New UV(0.5, 0.5))
                Dim p As XYZ = f1.Evaluate(New UV(0.5, 0.5))
                If Math.Abs(dNormal.Z + 1.0) < PRECISION Then
                    If Math.Abs(p.Z - minLevel) < PRECISION Then

                    ElseIf p.Z < minLevel Then
                        minLevel = p.Z
                    End If
                End If
            End If
        Next

        For Each f As Face In s.Faces
            If TypeOf f Is PlanarFace Then
                Dim normal As XYZ = (DirectCast(f, PlanarFace)).ComputeNormal(New UV(0.5, 0.5))
                If isCt AndAlso Math.Abs(normal.Z - 1.0) < PRECISION Then
                    Dim pFace As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8

                    If Math.Abs(pFace.Z - maxLevel) < PRECISION Then
                        topestFaces.Add(f)
                    Else
                        If pFace.Z > maxLevel Then
                            maxLevel = pFace.Z
                            topestFaces = New Collection()
                            topestFaces.Add(f)
                        End If
                    End If
                    Continue For

                ElseIf Math.Abs(normal.Z + 1.0) < PRECISION Then
                    Dim pFace As XYZ = f.Evaluate(New UV(0.5, 0.5))


                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8

                    If Math.Abs(normal.Z + 1.0) < PRECISION Then
                        ' Example: bottom faces at Z 0 and Z 1.5 give minLevel 0. The Z 0 face
                        ' matches this test and is brush only, while the Z 1.5 face goes into
                        ' lowestFaces and the template set. Because of the pre-pass, no bottom
                        ' face lies below minLevel.
                        If Math.Abs(pFace.Z - minLevel) < PRECISION Then

                        ElseIf pFace.Z > minLevel Then
                            lowestFaces.Add(f)
                            colTempliteFace.Add(f)
                            templeteArea += f.Area * 304.8 * 304.8
                        End If
                    End If
                    Continue For
                Else
                    ' From here on, the end-face and slope handling is the same as in
                    ' GetTempleteBrushLengthAndFace.
                    If CalcGeometry3D.IsCurveFaceIntersect(orgVec, f) OrElse CalcGeometry3D.CalcPointToFaceDistance(DirectCast(f, PlanarFace), p0) < 2 OrElse
                        CalcGeometry3D.CalcPointToFaceDistance(DirectCast(f, PlanarFace), p1) < 2 Then
                        If TypeOf orgVec Is Line Then
                            If Math.Abs(normal.AngleTo(DirectCast(orgVec, Line).Direction)) < PRECISION OrElse Math.Abs(normal.AngleTo(DirectCast(orgVec, Line).Direction) - Math.PI) < PRECISION Then
                                If sideFace Is Nothing Then
                                    sideFace = f
                                    sideArea = f.Area * 304.8 * 304.8
                                End If
                                dtFaces.Add(f)
                                colBrushFace.Add(f)
                                colTempliteFace.Add(f)
                                dtArea += f.Area * 304.8 * 304.8
                                Continue For
                            ElseIf Math.Abs(normal.AngleTo(DirectCast(orgVec, Line).Direction) - Math.PI / 2) < PRECISION Then

                            Else
                                Continue For
                            End If
                        ElseIf TypeOf orgVec Is Arc AndAlso Math.Abs(normal.Z) < PRECISION Then
                            If sideFace Is Nothing Then
                                sideFace = f
                                sideArea = f.Area * 304.8 * 304.8
                            End If
                            dtFaces.Add(f)
                            colBrushFace.Add(f)
                            colTempliteFace.Add(f)
                            dtArea += f.Area * 304.8 * 304.8
                            Continue For
                        End If
                    End If
                End If
                If normal.AngleTo(XYZ.BasisZ) > Math.PI / 3.0 Then
                    'direction relative
                    colTempliteFace.Add(f)
                    templeteArea += f.Area * 304.8 * 304.8
                End If
                colBrushFace.Add(f)
                brushArea += f.Area * 304.8 * 304.8
            Else
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next

    End Sub
    ''' <summary>
    ''' Normal-only variant. It derives no axis and never writes dtFaces, sideFace, sideArea or
    ''' dtArea, and elem is not read. Downward faces go to both sets and to lowestFaces, and upward
    ''' faces under isCt go to brush and topestFaces. Every other face, planar or not, goes to both
    ''' sets whatever its slope. s is read without a Nothing check, so it must be a solid.
    ''' </summary>
    Public Sub GetTempleteBrushLengthAndFace1(elem As Element, s As Solid, ByRef colTempliteFace As Collection, ByRef colBrushFace As Collection, ByRef dtFaces As Collection,
                         ByRef topestFaces As Collection, ByRef lowestFaces As Collection, ByRef sideFace As Face, ByRef sideArea As Double,
                         ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double, Optional isCt As Boolean = False)

        If colTempliteFace Is Nothing Then
            colTempliteFace = New Collection()
        End If
        If colBrushFace Is Nothing Then
            colBrushFace = New Collection()
        End If
        If dtFaces Is Nothing Then
            dtFaces = New Collection()
        End If
        If lowestFaces Is Nothing Then
            lowestFaces = New Collection()
        End If
        If topestFaces Is Nothing Then
            topestFaces = New Collection()
        End If


        ' With no pre-pass, minLevel starts at the sentinel and falls as lower bottom faces are
        ' met. The replacement branch below is what keeps lowestFaces to the lowest level.
        Dim maxLevel As Double = Integer.MinValue
        Dim minLevel As Double = Integer.MaxValue

        For Each f As Face In s.Faces
            If TypeOf f Is PlanarFace Then
                Dim normal As XYZ = (DirectCast(f, PlanarFace)).ComputeNormal(New UV(0.5, 0.5))
                If isCt AndAlso Math.Abs(normal.Z - 1.0) < PRECISION Then
                    Dim pFace As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8

                    If Math.Abs(pFace.Z - maxLevel) < PRECISION Then
                        topestFaces.Add(f)
                    Else
                        If pFace.Z > maxLevel Then
                            maxLevel = pFace.Z
                            topestFaces = New Collection()
                            topestFaces.Add(f)
                        End If
                    End If
                    Continue For

                ElseIf Math.Abs(normal.Z + 1.0) < PRECISION Then
                    Dim pFace As XYZ = f.Evaluate(New UV(0.5, 0.5))


                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8

                    ' Example: bottom faces at Z 2, then 0, then 0. The first fills lowestFaces,
                    ' the second replaces it with a new collection, and the third is appended,
                    ' ending with the two faces at Z 0.
                    If Math.Abs(pFace.Z - minLevel) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf pFace.Z < minLevel Then
                        minLevel = pFace.Z
                        lowestFaces = New Collection()
                        lowestFaces.Add(f)
                    End If

                    Continue For
                End If
                ' Any other planar face counts as both brush and template, including upward faces
                ' when isCt is off.
                colBrushFace.Add(f)
                colTempliteFace.Add(f)
                brushArea += f.Area * 304.8 * 304.8
                templeteArea += f.Area * 304.8 * 304.8
            Else
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next

    End Sub
    ''' <summary>
    ''' Host-wall variant. It reads the host walls of curEle, which must be a WallSweep, and matches
    ''' each side face to the wall whose probe point lies nearest the face. Top and bottom faces are
    ''' handled as in GetTempleteBrushLengthAndFace1. elem, sideFace and sideArea are not used.
    ''' </summary>
    Public Sub GetTempleteBrushLengthAndFace2(elem As Element, s As Solid, ByRef colTempliteFace As Collection, ByRef colBrushFace As Collection, ByRef dtFaces As Collection,
                         ByRef topestFaces As Collection, ByRef lowestFaces As Collection, ByRef sideFace As Face, ByRef sideArea As Double,
                         ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double, Optional isCt As Boolean = False)

        If colTempliteFace Is Nothing Then
            colTempliteFace = New Collection()
        End If
        If colBrushFace Is Nothing Then
            colBrushFace = New Collection()
        End If
        If dtFaces Is Nothing Then
            dtFaces = New Collection()
        End If
        If lowestFaces Is Nothing Then
            lowestFaces = New Collection()
        End If
        If topestFaces Is Nothing Then
            topestFaces = New Collection()
        End If


        ' curEle is read from the instance rather than from the elem argument. Each host id must
        ' resolve through PubModule.m_doc to an element with a LocationCurve.
        Dim wallIds As List(Of ElementId) = (DirectCast(curEle, WallSweep)).GetHostIds()
        Dim colWalls As New Collection

        For Each wallId As ElementId In wallIds
            Dim wallCurve As Curve = (DirectCast(PubModule.m_doc.GetElement(wallId).Location, LocationCurve)).Curve
            Dim wiTmp As New WallInfo
            Dim p0 As XYZ = wallCurve.GetEndPoint(0)
            Dim p1 As XYZ = wallCurve.GetEndPoint(1)
            ' Each wall is reduced to the midpoint and chord p0 - p1 of its curve, so for an arc
            ' wall the direction is the chord, not a tangent. isArc is recorded but not read in
            ' this method.
            wiTmp.orgin = (p0 + p1) / 2
            wiTmp.direction = p0 - p1
            If TypeOf wallCurve Is Line Then
                wiTmp.isArc = False
            Else
                wiTmp.isArc = True
            End If
            colWalls.Add(wiTmp)
        Next

        ' As in the third variant, minLevel drops as bottom faces are met. With no Continue For,
        ' the ElseIf chain alone keeps top, bottom and side faces apart.
        Dim maxLevel As Double = Integer.MinValue
        Dim minLevel As Double = Integer.MaxValue

        For Each f As Face In s.Faces
            If TypeOf f Is PlanarFace Then
                Dim pf As PlanarFace = DirectCast(f, PlanarFace)
                Dim normal As XYZ = (DirectCast(f, PlanarFace)).ComputeNormal(New UV(0.5, 0.5))
                If isCt AndAlso Math.Abs(normal.Z - 1.0) < PRECISION Then
                    Dim pFace As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8

                    If Math.Abs(pFace.Z - maxLevel) < PRECISION Then
                        topestFaces.Add(f)
                    Else
                        If pFace.Z > maxLevel Then
                            maxLevel = pFace.Z
                            topestFaces = New Collection()
                            topestFaces.Add(f)
                        End If
                    End If
                ElseIf Math.Abs(normal.Z + 1.0) < PRECISION Then
                    Dim pFace As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8

                    If Math.Abs(pFace.Z - minLevel) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf pFace.Z < minLevel Then
                        minLevel = pFace.Z
                        lowestFaces = New Collection()
                        lowestFaces.Add(f)
                    End If
                Else
                    ' At least one host wall is needed, since wiTmp is used without a check
                    ' afterwards. A tie keeps the earlier wall, because only a strictly smaller
                    ' distance replaces it.
                    Dim wiTmp As WallInfo = Nothing
                    Dim minDist As Double = Integer.MaxValue
                    For Each wi As WallInfo In colWalls
                        ' The probe point is the wall midpoint moved up by the Z of the face
                        ' origin, and its distance is measured to the face.
                        Dim tmpDist As Double = CalcGeometry3D.CalcPointToFaceDistance(pf, wi.orgin + XYZ.BasisZ * pf.Origin.Z)
                        If wiTmp Is Nothing Then
                            wiTmp = wi
                            minDist = tmpDist
                        ElseIf minDist > tmpDist Then
                            wiTmp = wi
                            minDist = tmpDist
                        End If
                    Next
                    ' A normal perpendicular to the wall chord marks a face along the wall, which
                    ' adds to both collections and both area totals.
                    If Math.Abs(normal.AngleTo(wiTmp.direction) - Math.PI / 2) < PRECISION Then
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        brushArea += f.Area * 304.8 * 304.8
                        templeteArea += f.Area * 304.8 * 304.8
                    ElseIf Math.Abs(normal.AngleTo(wiTmp.direction)) < PRECISION OrElse Math.Abs(normal.AngleTo(wiTmp.direction) - Math.PI) < PRECISION Then
                        ' A normal along the chord marks an end face. It joins brush, template and
                        ' dtFaces, but its area goes only to dtArea. Side faces at any other angle
                        ' to the chord are skipped entirely.
                        colBrushFace.Add(f)
                        colTempliteFace.Add(f)
                        dtFaces.Add(f)
                        dtArea += f.Area * 304.8 * 304.8
                    End If
                End If
            Else
                ' Non-planar faces count as both brush and template, as in the other variants.
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8
            End If
        Next
    End Sub
End Class
