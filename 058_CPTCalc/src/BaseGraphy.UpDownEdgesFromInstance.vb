' Extracts horizontal boundary curves and edges from Revit element geometry so they can be drawn
' as 2D plan graphics. GetUEdgeFromInstance returns one flat Collection of curves taken from the
' first usable upward-facing loop. It has separate paths for floors, ceilings and roofs, for
' groups (detail lines plus one family member, by recursion), and a ruled-face fallback;
' GetUpGraphy passes that Collection to Graphics2DLib to build a CadLib.GraphicsBlock.
' GetAllDEdgeFromInstance instead keeps every downward-facing loop as its own Collection of
' curves. GetTopDownFaceEdges keeps the raw EdgeArrays of both up- and down-facing planar faces,
' one Collection per face. All three readers build Options with ComputeReferences, read geometry
' from the element or, when bFromSymbol is set, from its FamilyInstance symbol, then walk
' top-level solids and the solids inside GeometryInstance objects.
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CptLib.Create
Imports CptLib.UnitCalc
Imports TransForm


Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取元素的所有边
    ''' </summary>
    Public Shared Function GetUEdgeFromInstance(doc As Document,
                                                app As Application,
                                                elm As Element,
                                                Optional bFromSymbol As Boolean = False) As Collection
        ' Flat result: Line, Arc and, in the floor path, HermiteSpline objects in loop order, with
        ' no grouping by loop.
        Dim tads As New Collection
        ' Floors, ceilings and these two roof kinds skip the solid scan entirely and use the top
        ' face that CalcGeometry3D resolves for the host object.
        If TypeOf elm Is Floor OrElse
            TypeOf elm Is Ceiling OrElse
            TypeOf elm Is FootPrintRoof OrElse
            TypeOf elm Is ExtrusionRoof Then
            ' GetEdgesAsCurveLoops gives one CurveLoop per boundary of that face, so outer
            ' boundaries and openings all end up mixed in tads.
            Dim vEdges As List(Of CurveLoop) = CalcGeometry3D.GetHostObjectTopFace(elm).GetEdgesAsCurveLoops
            If vEdges IsNot Nothing AndAlso vEdges.Count > 0 Then
                For Each eDL As CurveLoop In vEdges
                    For Each cd As Curve In eDL
                        ' Only Line, Arc and HermiteSpline are kept here; any other curve type in
                        ' the loop is dropped without notice.
                        If TypeOf cd Is Line Then
                            tads.Add(CType(cd, Line))
                        ElseIf TypeOf cd Is Arc Then
                            tads.Add(CType(cd, Arc))
                        ElseIf TypeOf cd Is HermiteSpline Then
                            tads.Add(CType(cd, HermiteSpline))
                        End If
                    Next
                Next
            End If
            ' This path returns even when tads is empty, so these host types never reach the solid
            ' or ruled-face searches below.
            Return tads
        End If

        Dim [option] As Options = app.Create.NewGeometryOptions
        ' ComputeReferences makes Revit attach references to the returned faces and edges, at some
        ' extra cost in geometry computation.
        [option].ComputeReferences = True

        Dim geom As GeometryElement
        If bFromSymbol Then
            ' With bFromSymbol the element must be a FamilyInstance, otherwise TryCast yields
            ' Nothing and .Symbol throws; symbol geometry is in the family's own coordinates, not
            ' placed in the model.
            geom = (TryCast(elm, FamilyInstance)).Symbol.Geometry([option])
        Else
            geom = elm.Geometry([option])
        End If

        ' The Group branch below belongs to this If, so it runs only when the element returned no
        ' geometry at all.
        If geom IsNot Nothing Then
            For Each gobe As GeometryObject In geom
                If TypeOf gobe Is Solid Then
                    Dim oSolid = CType(gobe, Solid)
                    ' Faces are walked with a ForwardIterator; the first upward face that yields
                    ' any line or arc ends the whole method.
                    Dim fedges = oSolid.Faces.ForwardIterator
                    While fedges.MoveNext
                        Dim planFace As PlanarFace = TryCast(fedges.Current, PlanarFace)
                        ' A planar face has the same normal everywhere, so sampling at UV(0.5,
                        ' 0.5) is enough; Z within 0.0001 of 1 means the face points straight up,
                        ' e.g. normal (0,0,1) passes, (0,0,-1) gives |−2| and fails.
                        If planFace IsNot Nothing AndAlso Abs(planFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < 0.0001 Then
                            Dim eArrIt = planFace.EdgeLoops.ForwardIterator
                            While eArrIt.MoveNext()
                                If (TypeOf eArrIt.Current Is EdgeArray) Then
                                    Dim oArr = CType(eArrIt.Current, EdgeArray)
                                    If oArr IsNot Nothing Then
                                        For Each eg As Edge In oArr
                                            ' Unlike the floor path, only Line and Arc edges are
                                            ' kept here; spline edges are skipped.
                                            Dim c = CType(eg, Edge).AsCurve
                                            If TypeOf c Is Line Then
                                                tads.Add(CType(c, Line))
                                            ElseIf TypeOf c Is Arc Then
                                                tads.Add(CType(c, Arc))
                                            End If
                                        Next
                                    End If
                                End If

                                ' Count is converted to Boolean, so any non-zero count returns
                                ' right after the first loop that added a curve; later loops of
                                ' the same face, such as openings, are not collected.
                                If tads.Count Then
                                    Return tads
                                End If
                            End While
                        End If
                    End While
                ElseIf TypeOf gobe Is GeometryInstance Then
                    ' GetInstanceGeometry returns the nested family geometry already transformed
                    ' to where the instance sits in the model.
                    Dim geo As GeometryElement = CType(gobe, GeometryInstance).GetInstanceGeometry
                    For Each gobey As GeometryObject In geo
                        If TypeOf gobey Is Solid Then
                            Dim oSolid As Solid = CType(gobey, Solid)
                            Dim fedges = oSolid.Faces.ForwardIterator
                            While fedges.MoveNext
                                Dim vXYZ As New XYZ(0, 0, -1)
                                Dim planFace As PlanarFace = TryCast(fedges.Current, PlanarFace)
                                ' Same up-facing test as for top-level solids, applied to solids
                                ' nested in the instance.
                                If planFace IsNot Nothing AndAlso Abs(planFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < 0.0001 Then
                                    Dim eArrIt = planFace.EdgeLoops.ForwardIterator
                                    While eArrIt.MoveNext()
                                        If (TypeOf eArrIt.Current Is EdgeArray) Then
                                            Dim oArr As EdgeArray = CType(eArrIt.Current, EdgeArray)
                                            If oArr IsNot Nothing Then
                                                For Each eg As Edge In oArr
                                                    Dim c = CType(eg, Edge).AsCurve
                                                    If TypeOf c Is Line Then
                                                        tads.Add(CType(c, Line))
                                                    ElseIf TypeOf c Is Arc Then
                                                        tads.Add(CType(c, Arc))
                                                    End If
                                                Next
                                            End If
                                        End If

                                        ' Same early return as above: one loop from the first
                                        ' qualifying nested face is the whole result.
                                        If tads.Count Then
                                            Return tads
                                        End If
                                    End While
                                End If
                            End While
                        End If
                    Next
                End If
            Next
        ElseIf TypeOf elm Is Group Then
            ' For a group, detail-line members give their location curves directly and one
            ' FamilyInstance member supplies its geometry through a recursive call.
            Dim ffes As List(Of ElementId) = CType(elm, Group).GetMemberIds
            For Each ffd In ffes
                ' GetElement is called again for each test; the assignment below relies on
                ' implicit narrowing from Element to DetailLine, which needs Option Strict Off.
                If TypeOf (doc.GetElement(ffd)) Is DetailLine Then
                    Dim mdl As DetailLine = doc.GetElement(ffd)
                    ' The location curve is the detail line's own drawn curve, so only Line and
                    ' Arc shapes pass on to tads.
                    If TypeOf mdl.Location Is LocationCurve Then
                        Dim dcv As Curve = CType(mdl.Location, LocationCurve).Curve
                        If TypeOf dcv Is Line Then
                            tads.Add(CType(dcv, Line))
                        ElseIf TypeOf dcv Is Arc Then
                            tads.Add(CType(dcv, Arc))
                        End If
                    End If
                ElseIf TypeOf doc.GetElement(ffd) Is FamilyInstance Then
                    ' The group itself, not the member, is passed to GetHjdElemInGroup, so every
                    ' FamilyInstance member gets the same element back and the Id comparison picks
                    ' out a single match.
                    Dim bem As Element = GetHjdElemInGroup(doc, elm)
                    ' The HJD member's edges are added once, when the loop reaches that member.
                    If bem IsNot Nothing AndAlso bem.Id.IntegerValue = ffd.IntegerValue Then
                        ' The recursive call uses the default bFromSymbol = False, so the member's
                        ' placed geometry is read and it may itself take the floor, solid or
                        ' ruled-face path.
                        Dim bemEdges As Collection = GetUEdgeFromInstance(doc, app, bem)
                        If bemEdges IsNot Nothing Then
                            For Each bc As Object In bemEdges
                                tads.Add(bc)
                            Next
                        End If
                    End If
                End If
            Next

            ' Detail-line curves and the member's edges are returned together; when nothing was
            ' found, control falls to the ruled-face search, which does nothing because geom is
            ' Nothing here.
            If tads.Count Then
                Return tads
            End If
        End If

        ' Fallback when no upward planar face produced a curve: ruled faces, such as those of
        ' extruded or swept shapes, are tried on top-level solids only, not on instance geometry.
        If geom IsNot Nothing Then
            For Each gobe As GeometryObject In geom
                If TypeOf gobe Is Solid Then
                    Dim fedges = CType(gobe, Solid).Faces.ForwardIterator
                    While fedges.MoveNext
                        Dim rFace As RuledFace = TryCast(fedges.Current, RuledFace)
                        If rFace IsNot Nothing Then
                            Dim eArrIt = rFace.EdgeLoops.ForwardIterator
                            While eArrIt.MoveNext()
                                If (TypeOf eArrIt.Current Is EdgeArray) Then
                                    Dim oArr As EdgeArray = CType(eArrIt.Current, EdgeArray)
                                    If oArr IsNot Nothing Then
                                        For Each eg As Edge In oArr
                                            Dim c = CType(eg, Edge).AsCurve
                                            If TypeOf c Is Line Then
                                                tads.Add(CType(c, Line))
                                            ElseIf TypeOf c Is Arc Then
                                                tads.Add(CType(c, Arc))
                                            End If
                                        Next
                                    End If
                                End If
                                ' As above, the first ruled-face loop that gives any line or arc
                                ' is returned alone.
                                If tads.Count Then
                                    Return tads
                                End If
                            End While
                        End If
                    End While
                End If
            Next
        End If
        ' Callers must handle Nothing here, whereas the floor path returns an empty Collection
        ' instead.
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取图形
    ''' </summary>
    Public Shared Function GetUpGraphy(doc As Document, app As Application, elm As Element) As CadLib.GraphicsBlock
        ' blHj starts as Nothing and is returned after the call, so the result is whatever
        ' Graphics2DLib leaves in that variable; the edge collection it receives may itself be
        ' Nothing.
        Dim blHj As CadLib.GraphicsBlock = Nothing
        Graphics2DLib.Graphics2D.GetGraphyByObjCol(GetUEdgeFromInstance(doc, app, elm), blHj)
        Return blHj
    End Function

    Public Shared Function GetAllDEdgeFromInstance(doc As Document,
                                                   app As Application,
                                                   elm As Element,
                                                   Optional bFromSymbol As Boolean = False) As Collection
        ' Result is a Collection of Collections: one inner Collection of curves per boundary loop
        ' of every downward-facing planar face, across all solids.
        Dim retd As New Collection
        Dim [option] As Options = app.Create.NewGeometryOptions
        [option].ComputeReferences = True

        Dim geom As GeometryElement
        If bFromSymbol Then
            geom = (TryCast(elm, FamilyInstance)).Symbol.Geometry([option])
        Else
            geom = elm.Geometry([option])
        End If

        ' Unlike GetUEdgeFromInstance there is no early return, so bottom loops from every solid,
        ' including those inside instances, are gathered.
        For Each gobe As GeometryObject In geom
            If TypeOf gobe Is Solid Then
                Dim oSolid = CType(gobe, Solid)
                ' Revit geometry often includes empty solids with no faces or zero volume;
                ' skipping them avoids adding meaningless loops.
                If oSolid Is Nothing OrElse oSolid.Volume <= 0 OrElse oSolid.Faces.Size = 0 Then
                    Continue For
                End If

                For Each f As Face In oSolid.Faces
                    ' Z within PRECISION of −1 selects faces pointing straight down, e.g. normal
                    ' (0,0,−1) gives |−1+1| = 0 and passes, while (0,0,1) gives 2 and fails.
                    If TypeOf f Is PlanarFace AndAlso Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        Dim eGs As List(Of CurveLoop) = f.GetEdgesAsCurveLoops
                        If eGs Is Nothing OrElse eGs.Count = 0 Then
                            Continue For
                        End If
                        For Each l As CurveLoop In eGs
                            ' A fresh Collection per loop keeps each outline separate, so an outer
                            ' boundary and an opening stay distinguishable.
                            Dim tads As New Collection
                            For Each mfds As Curve In l
                                If TypeOf mfds Is Line Then
                                    tads.Add(CType(mfds, Line))
                                ElseIf TypeOf mfds Is Arc Then
                                    tads.Add(CType(mfds, Arc))
                                ElseIf TypeOf mfds Is HermiteSpline Then
                                    ' A spline edge is replaced by the straight chord between its
                                    ' endpoints; Line.CreateBound needs those points farther apart
                                    ' than Revit's short-curve tolerance.
                                    Dim star = CType(mfds, HermiteSpline).GetEndPoint(0)
                                    Dim endd = CType(mfds, HermiteSpline).GetEndPoint(1)
                                    Dim l2 As Line = Line.CreateBound(star, endd)
                                    tads.Add(l2)
                                End If
                            Next
                            ' Loops whose curves are all of other types are still added, as empty
                            ' inner Collections.
                            retd.Add(tads)
                        Next
                    End If
                Next
            ElseIf TypeOf gobe Is GeometryInstance Then
                Dim geo As GeometryElement = CType(gobe, GeometryInstance).GetInstanceGeometry
                For Each gobey As GeometryObject In geo
                    If TypeOf gobey Is Solid Then
                        Dim oSolid As Solid = CType(gobey, Solid)
                        If oSolid Is Nothing OrElse oSolid.Volume <= 0 OrElse oSolid.Faces.Size = 0 Then
                            Continue For
                        End If

                        For Each f As Face In oSolid.Faces
                            ' Same downward-facing test for solids nested in a GeometryInstance,
                            ' whose curves are already in model coordinates.
                            If TypeOf f Is PlanarFace AndAlso Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                                Dim eGs As List(Of CurveLoop) = f.GetEdgesAsCurveLoops
                                If eGs Is Nothing OrElse eGs.Count = 0 Then
                                    Continue For
                                End If
                                For Each l As CurveLoop In eGs
                                    Dim tads As New Collection
                                    For Each mfds As Curve In l
                                        If TypeOf mfds Is Line Then
                                            tads.Add(CType(mfds, Line))
                                        ElseIf TypeOf mfds Is Arc Then
                                            tads.Add(CType(mfds, Arc))
                                        ElseIf TypeOf mfds Is HermiteSpline Then
                                            Dim star = CType(mfds, HermiteSpline).GetEndPoint(0)
                                            Dim endd = CType(mfds, HermiteSpline).GetEndPoint(1)
                                            Dim l2 As Line = Line.CreateBound(star, endd)
                                            tads.Add(l2)
                                        End If
                                    Next
                                    retd.Add(tads)
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' Never Nothing; an element without bottom faces gives an empty Collection.
        Return retd
    End Function

    Public Shared Function GetTopDownFaceEdges(ByVal doc As Document,
                                               ByVal app As Application,
                                               ByVal elm As Element,
                                               Optional bFromSymbol As Boolean = False) As Collection
        ' Result shape: one Collection per qualifying face, each holding that face's EdgeArray
        ' loops, not converted curves.
        Dim tacwCol As New Collection
        Dim [option] As Options = app.Create.NewGeometryOptions
        [option].ComputeReferences = True

        Dim geom As GeometryElement
        If bFromSymbol Then
            geom = (TryCast(elm, FamilyInstance)).Symbol.Geometry([option])
        Else
            geom = elm.Geometry([option])
        End If

        For Each gobe As GeometryObject In geom
            If TypeOf gobe Is Solid Then
                Dim fedges = CType(gobe, Solid).Faces.ForwardIterator
                While fedges.MoveNext
                    ' Non-planar faces are skipped here; only planar faces can satisfy the
                    ' horizontal-normal test below.
                    If fedges.Current Is Nothing OrElse Not TypeOf fedges.Current Is PlanarFace Then
                        Continue While
                    Else
                        Dim planFace As PlanarFace = TryCast(fedges.Current, PlanarFace)
                        ' Accepts both orientations: normal Z within PRECISION of 1 (top faces) or
                        ' of −1 (bottom faces), so side faces with Z near 0 fail both tests.
                        If Abs(planFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(planFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                            Dim nCol As New Collection
                            Dim eArrIt = planFace.EdgeLoops.ForwardIterator
                            While eArrIt.MoveNext()
                                If (TypeOf eArrIt.Current Is EdgeArray) Then
                                    Dim oArr = CType(eArrIt.Current, EdgeArray)
                                    If oArr IsNot Nothing Then
                                        ' The EdgeArray is stored as is, so callers get Edge
                                        ' objects and must call AsCurve themselves.
                                        nCol.Add(oArr)
                                    End If
                                End If
                            End While
                            ' Faces with no EdgeArray loops add nothing, so every inner Collection
                            ' has at least one loop.
                            If nCol.Count > 0 Then
                                tacwCol.Add(nCol)
                            End If
                        End If
                    End If
                End While
            ElseIf TypeOf gobe Is GeometryInstance Then
                Dim geo As GeometryElement = CType(gobe, GeometryInstance).GetInstanceGeometry
                For Each gobey As GeometryObject In geo
                    If TypeOf gobey Is Solid Then
                        Dim oSolid As Solid = CType(gobey, Solid)
                        Dim fedges = oSolid.Faces.ForwardIterator
                        While fedges.MoveNext
                            If fedges.Current Is Nothing OrElse Not TypeOf fedges.Current Is PlanarFace Then
                                Continue While
                            Else
                                Dim planFace As PlanarFace = TryCast(fedges.Current, PlanarFace)
                                ' Nested instance solids get the same top-or-bottom test; their
                                ' faces come from the transformed instance geometry.
                                If Abs(planFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(planFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                                    Dim nCol As New Collection
                                    Dim eArrIt = planFace.EdgeLoops.ForwardIterator
                                    While eArrIt.MoveNext()
                                        If (TypeOf eArrIt.Current Is EdgeArray) Then
                                            Dim oArr = CType(eArrIt.Current, EdgeArray)
                                            If oArr IsNot Nothing Then
                                                nCol.Add(oArr)
                                            End If
                                        End If
                                    End While
                                    If nCol.Count > 0 Then
                                        tacwCol.Add(nCol)
                                    End If
                                End If
                            End If
                        End While
                    End If
                Next
            End If
        Next

        ' Ruled faces are consulted only when no horizontal planar face was found anywhere, and
        ' then only on top-level solids.
        If tacwCol Is Nothing OrElse tacwCol.Count = 0 Then
            For Each gobe As GeometryObject In geom
                If TypeOf gobe Is Solid Then
                    Dim fedges = CType(gobe, Solid).Faces.ForwardIterator
                    While fedges.MoveNext
                        If fedges.Current Is Nothing Then
                            ' A Nothing face ends the scan of this solid's remaining faces rather
                            ' than skipping just one.
                            Exit While
                        End If
                        Dim rFace As RuledFace = Nothing
                        ' The TypeOf test before TryCast leaves rFace as Nothing for every
                        ' non-ruled face, so those faces add nothing.
                        If TypeOf fedges.Current Is RuledFace Then rFace = TryCast(fedges.Current, RuledFace)
                        If rFace IsNot Nothing Then
                            Dim eArrIt = rFace.EdgeLoops.ForwardIterator

                            Dim ncol As New Collection
                            While eArrIt.MoveNext()
                                If (TypeOf eArrIt.Current Is EdgeArray) Then
                                    Dim oArr As EdgeArray = CType(eArrIt.Current, EdgeArray)
                                    If oArr IsNot Nothing Then
                                        ncol.Add(oArr)
                                    End If
                                End If
                            End While
                            If ncol.Count > 0 Then
                                ' Each ruled face with loops becomes its own entry, matching the
                                ' per-face shape of the planar results.
                                tacwCol.Add(ncol)
                            End If
                        End If
                    End While
                End If
            Next
        End If
        ' Never Nothing; an element with neither horizontal planar faces nor ruled faces yields an
        ' empty Collection.
        Return tacwCol
    End Function

End Class
