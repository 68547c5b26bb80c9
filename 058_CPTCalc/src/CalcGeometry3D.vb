' Geometry helpers for Revit elements: finding an end section face of a straight or arc-shaped
' linear element, collecting edge curves of horizontal planar faces from family instances, and
' building solids by extrusion or by blending a bottom profile into a top profile. The blend
' builders share one pattern: curves become CurveLoops, rounded to three decimals in the
' array-based variants, and go to GeometryCreationUtilities.CreateBlendGeometry with the bottom
' loop first. Exceptions from the creation calls are swallowed, so callers must expect Nothing.
' CreateGeometries walks an element's solids and feeds two face profiles per solid to
' ConstructBlendSolidByCurveArray, which grows a shared ByRef array. Host-object methods turn
' bottom face references of floors, ceilings and roofs back into Face objects.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Partial Public Class CalcGeometry3D

    ''' <summary>
    ''' Returns the planar face whose normal runs along the element's location curve at its start,
    ''' i.e. a cross-section face; Nothing for elements without a LocationCurve, for curves that are
    ''' neither Line nor Arc, or when no face matches within PRECISION.
    ''' </summary>
    Public Shared Function GetLinearElementSectionFace(ByVal elem As Element) As Face
        If elem.Location Is Nothing OrElse Not TypeOf elem.Location Is LocationCurve Then
            Return Nothing
        End If
        ' The solid comes from ExtraSolid and is iterated without a null check, so that helper
        ' must return a solid for every element with a LocationCurve.
        Dim solid As Solid = ExtraSolid(elem)
        Dim curve As Curve = CType(elem.Location, LocationCurve).Curve
        Dim resultFace As Face = Nothing
        If TypeOf curve Is Line Then
            Dim lineCurve As Line = CType(curve, Line)
            Dim dir As XYZ = lineCurve.Direction
            For Each face As Face In solid.Faces
                If TypeOf face Is PlanarFace Then
                    Dim planar As PlanarFace = face
                    Dim normal As XYZ = planar.ComputeNormal(New UV(0.5, 0.5))
                    ' AngleTo yields a value in [0, π], so testing both near 0 and near π accepts
                    ' normals pointing either way along the line; for a straight member that picks
                    ' one of the two end faces, whichever comes first in solid.Faces.
                    If dir.AngleTo(normal) < PRECISION OrElse Math.Abs(dir.AngleTo(normal) - Math.PI) < PRECISION Then
                        resultFace = face
                        Exit For
                    End If
                End If
            Next face
        ElseIf TypeOf curve Is Arc Then
            Dim arcCurve As Arc = CType(curve, Arc)
            Dim startPnt As XYZ = arcCurve.GetEndPoint(0)
            Dim endPnt As XYZ = arcCurve.GetEndPoint(1)
            Dim centerPnt As XYZ = arcCurve.Center
            ' The tangent at the arc start is found by rotating the start-to-centre radius by 90°
            ' in the arc plane. Example: start (1,0,0), end (0,1,0), centre (0,0,0) gives vZero
            ' (-1,0,0), vOne (0,-1,0), cross product (0,0,1), and rotating (-1,0,0) about Z by π/2
            ' gives dir (0,-1,0), the tangent at (1,0,0).
            Dim radiusLine As Line = Line.CreateBound(startPnt, centerPnt)
            Dim vZero As XYZ = centerPnt.Subtract(startPnt)
            Dim vOne As XYZ = centerPnt.Subtract(endPnt)
            ' The cross product of the two centre-pointing vectors is the arc plane normal; it is
            ' zero for a half circle, where start, centre and end are collinear, hence the Z
            ' fallback below.
            Dim vFlip As XYZ = vZero.CrossProduct(vOne)
            If vFlip.IsZeroLength = True Then
                '则认为起点、中心点，终点要么在一条直线上，要么在重合
                vFlip = New XYZ(0, 0, 1)
            End If
            Dim roateTransform As Transform = Transform.CreateRotationAtPoint(vFlip, Math.PI / 2, centerPnt)
            Dim createLine As Line = radiusLine.CreateTransformed(roateTransform)
            Dim dir As XYZ = createLine.Direction
            For Each face As Face In solid.Faces
                If TypeOf face Is PlanarFace Then
                    Dim planar As PlanarFace = face
                    ' Faces whose normal has a dot product with vZero below PRECISION pass this
                    ' filter, which includes every face perpendicular to the radius; the angle
                    ' test after it then requires the normal to lie along the tangent.
                    If vZero.DotProduct(planar.ComputeNormal(New UV(0.5, 0.5))) < PRECISION Then
                        Dim normal As XYZ = planar.ComputeNormal(New UV(0.5, 0.5))
                        If dir.AngleTo(normal) < PRECISION OrElse Math.Abs(dir.AngleTo(normal) - Math.PI) < PRECISION Then
                            resultFace = face
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        Return resultFace
    End Function

    ''' <summary>
    ''' Collects edges of planar faces whose normal at the face's mid parameter points along +Z,
    ''' using instance geometry, which is already placed in model coordinates. Each match replaces
    ''' BottomCA, so the result holds the edges of the last such face met, or an empty array when
    ''' none is found.
    ''' </summary>
    Public Function GetInstanceGeometry(ByVal elem As Element) As CurveArray

        Dim options As Options = GetGeometryOption()

        Dim geomElems As GeometryElement = elem.Geometry(options)
        Dim BottomCA As New CurveArray
        For Each geomObj As GeometryObject In geomElems
            ' Only GeometryInstance objects are searched; solids lying directly in the element's
            ' geometry are ignored here.
            Dim geomIns As GeometryInstance = TryCast(geomObj, GeometryInstance)
            If geomIns IsNot Nothing Then
                Dim symbolGeomElem As GeometryElement = geomIns.GetInstanceGeometry()
                For Each symbolGeomObj As GeometryObject In symbolGeomElem
                    Dim solid As Solid = TryCast(symbolGeomObj, Solid)
                    If solid IsNot Nothing AndAlso solid.Faces.Size > 0 Then
                        For Each face As Face In solid.Faces
                            If TypeOf face Is PlanarFace Then
                                Dim planar As PlanarFace = CType(face, PlanarFace)
                                Dim normal As XYZ = planar.ComputeNormal(New UV(0.5, 0.5))
                                ' Normal.Z within PRECISION of 1 means a horizontal face facing
                                ' upward; downward faces have Z near -1 and are skipped.
                                If Math.Abs(normal.Z - 1) < PRECISION Then
                                    BottomCA = GetFaceEdgesToCurveArray(face)
                                End If
                            End If
                        Next
                    End If
                Next symbolGeomObj
            End If
        Next geomObj
        Return BottomCA
    End Function

    ''' <summary>
    ''' Same face search as GetInstanceGeometry, but on the symbol geometry in family coordinates,
    ''' with every matching face's edges appended rather than replaced. The doc argument is not
    ''' read.
    ''' </summary>
    Public Function GetInstanceGeometryByFamily(ByVal doc As Document, ByVal elem As Element) As CurveArray

        Dim options As Options = GetGeometryOption()
        Dim geomElems As GeometryElement = elem.Geometry(options)
        Dim BottomCA As New CurveArray
        For Each geomObj As GeometryObject In geomElems
            Dim geomIns As GeometryInstance = TryCast(geomObj, GeometryInstance)
            If geomIns IsNot Nothing Then
                Dim symbolGeomElem As GeometryElement = geomIns.GetSymbolGeometry()
                For Each symbolGeomObj As GeometryObject In symbolGeomElem
                    Dim solid As Solid = TryCast(symbolGeomObj, Solid)
                    If solid IsNot Nothing AndAlso solid.Faces.Size > 0 Then
                        For Each face As Face In solid.Faces
                            If TypeOf face Is PlanarFace Then
                                Dim planar As PlanarFace = CType(face, PlanarFace)
                                Dim normal As XYZ = planar.ComputeNormal(New UV(0.5, 0.5))
                                If Math.Abs(normal.Z - 1) < PRECISION Then
                                    Dim faceBottomCA As CurveArray = GetFaceEdgesToCurveArray(face)
                                    For Each faceBottomCc As Curve In faceBottomCA
                                        ' Symbol geometry is not placed, so each edge is moved
                                        ' into model space by the instance transform; the CType
                                        ' requires elem to be a FamilyInstance once any matching
                                        ' face is found, otherwise it throws.
                                        BottomCA.Append(faceBottomCc.CreateTransformed(CType(elem, FamilyInstance).GetTransform()))
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next symbolGeomObj
            End If
        Next geomObj
        Return BottomCA
    End Function

    ''' <summary>
    ''' Fine detail gives the fullest geometry, and ComputeReferences makes the returned faces and
    ''' edges carry references.
    ''' </summary>
    Public Function GetGeometryOption() As Options
        Dim options As New Options
        options.DetailLevel = ViewDetailLevel.Fine
        options.ComputeReferences = True
        Return options
    End Function

    '创建异形拉伸实体
    Public Shared Function CreateUltraHeightExtrusionSolid(ByVal f As Face, ByVal moveDist As Double, ByVal vec As XYZ, ByVal h As Double) As Solid
        ' Extrudes only the first loop returned by the face, so any further loops (such as
        ' openings) are not part of the solid. The translation is vec scaled by moveDist, so a
        ' non-unit vec also scales the offset. Any exception from the extrusion leaves the result
        ' Nothing.
        If f Is Nothing Then Return Nothing
        Dim edgeloops As List(Of CurveLoop) = f.GetEdgesAsCurveLoops
        Dim solid As Solid = Nothing
        If Not edgeloops Is Nothing AndAlso edgeloops.Count > 0 Then
            Dim edgeloop As CurveLoop = edgeloops(0)
            Try
                If Not edgeloop Is Nothing Then
                    ' The loop is moved by vec scaled by moveDist. For example, vec (0,0,1)
                    ' with moveDist 2 lifts the loop by 2 along Z before extruding by h along vec.
                    Dim translate As Transform = Transform.CreateTranslation(New XYZ(vec.X * moveDist, vec.Y * moveDist, vec.Z * moveDist))
                    edgeloop.Transform(translate)
                    Dim edgeloops2 As New List(Of CurveLoop)
                    edgeloops2.Add(edgeloop)
                    ' The extrusion runs from the moved loop along vec for distance h.
                    solid = GeometryCreationUtilities.CreateExtrusionGeometry(edgeloops2, vec, h)
                End If
            Catch ex As Exception

            End Try
        End If
        Return solid
    End Function


    ''' <summary>
    ''' Returns an array of blended solids, one per source solid whose two profiles blend
    ''' successfully, or Nothing when none does; doc and app are not read. Default Options are used
    ''' here, not GetGeometryOption.
    ''' </summary>
    Public Shared Function CreateGeometries(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As Solid()
        Dim solids() As Solid = Nothing
        Dim geomOptions As New Options With {.ComputeReferences = True}
        Dim geomElems As GeometryElement = elem.Geometry(geomOptions)
        If geomElems Is Nothing Then Return solids

        '默认沿Z轴的方向构建实体
        Dim direction As XYZDirection = XYZDirection.Z

        ' Solids lying directly in the element and solids one level inside a GeometryInstance are
        ' handled alike; instance geometry is already in model coordinates.
        For Each geomObject As GeometryObject In geomElems
            If TypeOf geomObject Is Solid Then
                Dim firFaceEdgeList As CurveArray = Nothing
                Dim firFace As Face = Nothing

                Dim secFaceEdgeList As CurveArray = Nothing
                Dim secFace As Face = Nothing
                Dim solid As Solid = CType(geomObject, Solid)
                If solid Is Nothing OrElse solid.Faces.Size = 0 Then Continue For
                ' Both calls use the same direction and last flag and differ only in the second
                ' argument; their outputs arrive through the ByRef list and face parameters.
                Call GetFaceCurveArray(solid, True, direction, True, firFaceEdgeList, firFace)
                Call GetFaceCurveArray(solid, False, direction, True, secFaceEdgeList, secFace)
                ' The second profile is passed as the bottom and the first as the top, matching
                ' the parameter order of ConstructBlendSolidByCurveArray.
                Call CalcGeometry3D.ConstructBlendSolidByCurveArray(secFaceEdgeList, firFaceEdgeList, solids)
            ElseIf TypeOf geomObject Is GeometryInstance Then
                Dim geomInst As GeometryInstance = CType(geomObject, GeometryInstance)
                Dim geomElemInst As GeometryElement = geomInst.GetInstanceGeometry()
                For Each geomObjectInst As GeometryObject In geomElemInst
                    If Not TypeOf geomObjectInst Is Solid Then Continue For
                    Dim firFaceEdgeList As CurveArray = Nothing
                    Dim firFace As Face = Nothing

                    Dim secFaceEdgeList As CurveArray = Nothing
                    Dim secFace As Face = Nothing
                    Dim solid As Solid = CType(geomObjectInst, Solid)
                    If solid Is Nothing OrElse solid.Faces.Size = 0 Then Continue For

                    Call GetFaceCurveArray(solid, True, direction, True, firFaceEdgeList, firFace)
                    Call GetFaceCurveArray(solid, False, direction, True, secFaceEdgeList, secFace)
                    Call CalcGeometry3D.ConstructBlendSolidByCurveArray(secFaceEdgeList, firFaceEdgeList, solids)
                Next
            End If
        Next
        Return solids
    End Function

    ''' <summary>
    ''' Builds a blend solid from two edge arrays and appends it to solids, which grows by one slot
    ''' per success. Nothing happens when either array is Nothing or empty, when either loop ends up
    ''' open, or when the blend throws.
    ''' </summary>
    Public Shared Sub ConstructBlendSolidByCurveArray(ByVal curveBottom As CurveArray, _
                                            ByVal curveTop As CurveArray, ByRef solids() As Solid)
        If curveBottom Is Nothing OrElse curveBottom.Size = 0 OrElse curveTop Is Nothing OrElse curveTop.Size = 0 Then Exit Sub
        '创建放样体需要一定要注意2个顶面与2个底面的匹配,计数从2个面相同的方向开始,并且起点要闭合
        '起点采用最大面的第一根线的起点
        Dim curveLoop1 As New CurveLoop '最上面的面
        Dim bFirstTop As Boolean = True
        If Not curveTop Is Nothing Then
            For Each curve As Curve In curveTop
                Dim curvePnt0 As XYZ = curve.GetEndPoint(0)
                ' Rounding to three decimals snaps endpoints of neighbouring curves that differ by
                ' tiny amounts onto the same value, e.g. 1.00049 and 0.99951 both become 1.0, so
                ' consecutive curves meet exactly when appended. The loop building sits outside
                ' the Try, so an Append exception reaches the caller.
                Dim xs As Double = Math.Round(curvePnt0.X, 3)
                Dim ys As Double = Math.Round(curvePnt0.Y, 3)
                Dim zs As Double = Math.Round(curvePnt0.Z, 3)

                Dim curvePntn As XYZ = curve.GetEndPoint(1)
                Dim xe As Double = Math.Round(curvePntn.X, 3)
                Dim ye As Double = Math.Round(curvePntn.Y, 3)
                Dim ze As Double = Math.Round(curvePntn.Z, 3)

                ' The midpoint at normalized parameter 0.5 is the third point needed to rebuild an
                ' arc through rounded coordinates.
                Dim curvePntm As XYZ = curve.Evaluate(0.5, True)
                Dim xm As Double = Math.Round(curvePntm.X, 3)
                Dim ym As Double = Math.Round(curvePntm.Y, 3)
                Dim zm As Double = Math.Round(curvePntm.Z, 3)

                ' Curves other than Arc and Line are dropped, which leaves a gap that the IsOpen
                ' check below then rejects.
                If TypeOf curve Is Arc Then
                    curveLoop1.Append(Arc.Create(New XYZ(xs, ys, zs), New XYZ(xe, ye, ze), New XYZ(xm, ym, zm)))
                ElseIf TypeOf curve Is Line Then
                    curveLoop1.Append(Line.CreateBound(New XYZ(xs, ys, zs), New XYZ(xe, ye, ze)))
                End If
                ' Set after any curve is visited, including dropped types, so it only records that
                ' the array was non-empty.
                bFirstTop = False
            Next
        End If
        Dim curveLoop2 As New CurveLoop '最下面的面
        Dim bFirstBottom As Boolean = True
        If Not curveBottom Is Nothing Then
            For Each curve As Curve In curveBottom
                Dim curvePnt0 As XYZ = curve.GetEndPoint(0)
                Dim xs As Double = Math.Round(curvePnt0.X, 3)
                Dim ys As Double = Math.Round(curvePnt0.Y, 3)
                Dim zs As Double = Math.Round(curvePnt0.Z, 3)

                Dim curvePntn As XYZ = curve.GetEndPoint(1)
                Dim xe As Double = Math.Round(curvePntn.X, 3)
                Dim ye As Double = Math.Round(curvePntn.Y, 3)
                Dim ze As Double = Math.Round(curvePntn.Z, 3)

                Dim curvePntm As XYZ = curve.Evaluate(0.5, True)
                Dim xm As Double = Math.Round(curvePntm.X, 3)
                Dim ym As Double = Math.Round(curvePntm.Y, 3)
                Dim zm As Double = Math.Round(curvePntm.Z, 3)

                If TypeOf curve Is Arc Then
                    curveLoop2.Append(Arc.Create(New XYZ(xs, ys, zs), New XYZ(xe, ye, ze), New XYZ(xm, ym, zm)))
                ElseIf TypeOf curve Is Line Then
                    curveLoop2.Append(Line.CreateBound(New XYZ(xs, ys, zs), New XYZ(xe, ye, ze)))
                End If
                bFirstBottom = False
            Next
        End If

        Dim solid As Solid = Nothing
        If Not bFirstTop AndAlso Not bFirstBottom AndAlso Not curveLoop2.IsOpen AndAlso Not curveLoop1.IsOpen Then
            Try
                ' Bottom loop first, top loop second; the Nothing vertex pairs lets the API choose
                ' how the two loops are matched.
                solid = GeometryCreationUtilities.CreateBlendGeometry(curveLoop2, curveLoop1, Nothing)
            Catch ex As Exception
            End Try
            If Not solid Is Nothing Then
                If solids Is Nothing Then
                    ReDim solids(0)
                Else
                    ' ReDim Preserve with the current Length as upper bound adds one slot: a
                    ' length of 2 becomes ReDim solids(2), length 3, and the new solid goes to
                    ' index 2.
                    ReDim Preserve solids(solids.Length)
                End If
                solids(solids.Length - 1) = solid
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blends the element's bottom profile into its top profile, both obtained from
    ''' GetTopCurveArray and GetBottomCurveArray and appended unchanged, without the rounding the
    ''' array-based variants apply.
    ''' </summary>
    Public Shared Function CreateGeometry(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As Solid
        Dim topFace As Face = Nothing
        Dim topCurveArray As CurveArray = GetTopCurveArray(doc, app, elem, True, topFace)
        Dim curveLoop1 As New CurveLoop
        If Not topCurveArray Is Nothing Then
            For Each topCurve As Curve In topCurveArray
                curveLoop1.Append(topCurve)
            Next
        End If

        Dim bottomFace As Face = Nothing
        ' A Nothing array leaves its loop empty, and the blend below is still attempted.
        Dim bottomCurveArray As CurveArray = GetBottomCurveArray(doc, app, elem, True, bottomFace)
        Dim curveLoop2 As New CurveLoop
        If Not bottomCurveArray Is Nothing Then
            For Each bottomCurve As Curve In bottomCurveArray
                curveLoop2.Append(bottomCurve)
            Next
        End If
        Dim upDirection As New XYZ(0, 0, 1)

        If Not topFace Is Nothing AndAlso Not bottomFace Is Nothing Then
            Dim moveDist As Double = CalcGeometry3D.CalcFaceToFaceDistance(CType(bottomFace, PlanarFace), CType(topFace, PlanarFace))
        End If

        Dim curveLoops As New List(Of CurveLoop)
        curveLoops.Add(curveLoop2)
        curveLoops.Add(curveLoop1)

        Dim solid As Solid = Nothing
        Try
            ' Any exception from the blend is swallowed and Nothing is returned.
            solid = GeometryCreationUtilities.CreateBlendGeometry(curveLoop2, curveLoop1, Nothing)
        Catch ex As Exception

        End Try
        Return solid
    End Function

    ''' <summary>
    ''' Note the parameter order: top first, then bottom, unlike ConstructBlendSolidByCurveArray.
    ''' Curves are rounded as there, but there is no open-loop check and a failed blend simply
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function CreateGeometry(ByVal curveTop As CurveArray, _
                                          ByVal curveBottom As CurveArray) As Solid
        '创建放样体需要一定要注意2个顶面与2个底面的匹配,计数从2个面相同的方向开始,并且起点要闭合
        '起点采用最大面的第一根线的起点
        Dim curveLoop1 As New CurveLoop '最上面的面
        If Not curveTop Is Nothing Then
            For Each curve As Curve In curveTop
                Dim curvePnt0 As XYZ = curve.GetEndPoint(0)
                Dim xs As Double = Math.Round(curvePnt0.X, 3)
                Dim ys As Double = Math.Round(curvePnt0.Y, 3)
                Dim zs As Double = Math.Round(curvePnt0.Z, 3)

                Dim curvePntn As XYZ = curve.GetEndPoint(1)
                Dim xe As Double = Math.Round(curvePntn.X, 3)
                Dim ye As Double = Math.Round(curvePntn.Y, 3)
                Dim ze As Double = Math.Round(curvePntn.Z, 3)

                Dim curvePntm As XYZ = curve.Evaluate(0.5, True)
                Dim xm As Double = Math.Round(curvePntm.X, 3)
                Dim ym As Double = Math.Round(curvePntm.Y, 3)
                Dim zm As Double = Math.Round(curvePntm.Z, 3)

                If TypeOf curve Is Arc Then
                    curveLoop1.Append(Arc.Create(New XYZ(xs, ys, zs), New XYZ(xe, ye, ze), New XYZ(xm, ym, zm)))
                ElseIf TypeOf curve Is Line Then
                    curveLoop1.Append(Line.CreateBound(New XYZ(xs, ys, zs), New XYZ(xe, ye, ze)))
                End If
            Next
        End If
        Dim curveLoop2 As New CurveLoop '最下面的面
        If Not curveBottom Is Nothing Then
            For Each curve As Curve In curveBottom
                Dim curvePnt0 As XYZ = curve.GetEndPoint(0)
                Dim xs As Double = Math.Round(curvePnt0.X, 3)
                Dim ys As Double = Math.Round(curvePnt0.Y, 3)
                Dim zs As Double = Math.Round(curvePnt0.Z, 3)

                Dim curvePntn As XYZ = curve.GetEndPoint(1)
                Dim xe As Double = Math.Round(curvePntn.X, 3)
                Dim ye As Double = Math.Round(curvePntn.Y, 3)
                Dim ze As Double = Math.Round(curvePntn.Z, 3)

                Dim curvePntm As XYZ = curve.Evaluate(0.5, True)
                Dim xm As Double = Math.Round(curvePntm.X, 3)
                Dim ym As Double = Math.Round(curvePntm.Y, 3)
                Dim zm As Double = Math.Round(curvePntm.Z, 3)

                If TypeOf curve Is Arc Then
                    curveLoop2.Append(Arc.Create(New XYZ(xs, ys, zs), New XYZ(xe, ye, ze), New XYZ(xm, ym, zm)))
                ElseIf TypeOf curve Is Line Then
                    curveLoop2.Append(Line.CreateBound(New XYZ(xs, ys, zs), New XYZ(xe, ye, ze)))
                End If
            Next
        End If

        Dim solid As Solid = Nothing
        Try
            ' The bottom loop is passed first, so curveBottom is the start profile of the blend.
            solid = GeometryCreationUtilities.CreateBlendGeometry(curveLoop2, curveLoop1, Nothing)
        Catch ex As Exception

        End Try
        Return solid
    End Function
    ''' <summary>
    ''' 根据给定的构件，找出他的承载构件中数最大的底面
    ''' </summary>
    ''' <param name="elem">承载板类构件，可能是楼板、天花板/屋顶</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHostObjectBottomFace(ByVal elem As Element) As Face
        ' On equal areas the earlier face is kept, because the replacement test is a strict
        ' less-than.
        Dim planarFace As Face = Nothing
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse _
        TypeOf elem Is ExtrusionRoof Then
            ' Only these four host types are cast to HostObject; any other element goes to
            ' GetBottomFace with False instead.
            Dim bottomFaces As List(Of Reference) = HostObjectUtils.GetBottomFaces(CType(elem, HostObject))
            If bottomFaces IsNot Nothing AndAlso bottomFaces.Count > 0 Then
                For Each bottomRef As Reference In bottomFaces
                    Dim planar As Face = CType(elem.GetGeometryObjectFromReference(bottomRef), Face)
                    If Not planar Is Nothing Then
                        If planarFace Is Nothing Then
                            planarFace = planar
                        ElseIf planarFace.Area < planar.Area Then
                            planarFace = planar
                        End If
                    End If
                Next bottomRef
            End If
        Else
            planarFace = CalcGeometry3D.GetBottomFace(elem, False)
        End If
        Return planarFace
    End Function

    ''' <summary>
    ''' Returns every resolved bottom face of a floor, ceiling or footprint or extrusion roof in the
    ''' order of the references; other element types give an empty list, not Nothing, and there is
    ''' no fallback search as in GetHostObjectBottomFace.
    ''' </summary>
    Public Shared Function GetHostObjectBottomListFace(ByVal elem As Element) As List(Of Face)
        Dim planarFaceCollection As New List(Of Face)
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse _
        TypeOf elem Is ExtrusionRoof Then
            Dim bottomFaces As List(Of Reference) = HostObjectUtils.GetBottomFaces(CType(elem, HostObject))
            If bottomFaces IsNot Nothing AndAlso bottomFaces.Count > 0 Then
                For Each bottomRef As Reference In bottomFaces
                    ' A reference that resolves to Nothing is skipped, so the list can be shorter
                    ' than the reference list.
                    Dim planar As Face = CType(elem.GetGeometryObjectFromReference(bottomRef), Face)
                    If Not planar Is Nothing Then
                        planarFaceCollection.Add(planar)
                    End If
                Next bottomRef
            End If
        End If
        Return planarFaceCollection
    End Function

End Class
