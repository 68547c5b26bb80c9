' Finds the edge loops of an element's downward (bottom) or upward (top) face and returns them as
' curves. For floors, ceilings, footprint roofs and extrusion roofs, each array function first
' asks CalcGeometry3D for the host face. When that gives no loops, it searches the element's
' geometry for planar faces by normal direction, and then falls back to ruled faces of top-level
' solids. Edges are turned into curves loop by loop, keeping their order. The two collection
' functions call the matching array function and keep only the first loop's lines, arcs and
' Hermite splines.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Imports AcUI = Autodesk.Revit.UI
Imports DBDOC = Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis

Partial Public Class BaseGraphy


    ''' <summary>
    ''' Returns one CurveArray per loop, or an empty CurveArrArray (never Nothing) when no search
    ''' finds loops. Example for a plain slab solid whose faces have normal Z of 1, 0 and -1: the
    ''' top face fails the Z &lt; 0 test, the side face fails because |Z| is under PRECISION, and
    ''' the bottom face's loops are taken, after which the face and solid loops end.
    ''' </summary>
    Public Shared Function GetBoardEdgeArray1(doc As Document,
                                              app As Application,
                                             elem As Element) As CurveArrArray
        Dim resFace As Face = Nothing

        ' This starts as an empty array, not Nothing. For the four host types the check below
        ' returns only when the host bottom face gave loops; otherwise the solid search runs.
        Dim edgeLoop As EdgeArrayArray = New EdgeArrayArray()
        ' Filled either by the early host-face return or by the final conversion, so callers get
        ' this object even when it is empty.
        Dim returnEdgeArray As CurveArrArray = New CurveArrArray()
        If TypeOf elem Is DBDOC.Floor OrElse
                TypeOf elem Is DBDOC.Ceiling OrElse
                TypeOf elem Is Autodesk.Revit.DB.FootPrintRoof OrElse
                TypeOf elem Is Autodesk.Revit.DB.ExtrusionRoof Then

            ' A host face that is Nothing, or that has no loops, leaves edgeLoop empty, so control
            ' drops into the geometry search below instead of returning.
            resFace = CalcGeometry3D.GetHostObjectBottomFace(elem)

            If Not (resFace Is Nothing) Then
                edgeLoop = resFace.EdgeLoops
            End If

            If edgeLoop.Size > 0 Then
                For Each crvLoop As EdgeArray In edgeLoop
                    Dim returnCurveArr As CurveArray = New CurveArray()
                    ' Each edge becomes a curve in loop order, so the result keeps the face's loop
                    ' and edge order.
                    For i As Integer = 0 To crvLoop.Size - 1
                        Dim curEdge As Edge = crvLoop(i)
                        returnCurveArr.Append(curEdge.AsCurve())
                    Next
                    returnEdgeArray.Append(returnCurveArr)
                Next
                Return returnEdgeArray
            End If
        End If


        ' ComputeReferences asks Revit to attach references to the returned geometry; the search
        ' itself only reads faces and edges.
        Dim opt As Options = New Options() With
            {
            .ComputeReferences = True
            }
        Dim ele As Autodesk.Revit.DB.GeometryElement = elem.get_Geometry(opt)

        For Each geoObj As GeometryObject In ele
            If TypeOf geoObj Is Solid Then
                Dim geoSolid As Solid = CType(geoObj, Solid)
                If Not geoSolid Is Nothing AndAlso geoSolid.Faces.Size > 0 Then
                    For Each f As Face In geoSolid.Faces
                        If TypeOf f Is PlanarFace Then
                            Dim pFace As PlanarFace = CType(f, PlanarFace)
                            ' A planar face has one normal, so the value at UV (0.5, 0.5) stands
                            ' for the whole face. Faces with |Z| under PRECISION are vertical and
                            ' are skipped, and of the rest only those pointing down are used.
                            If Not (Math.Abs(pFace.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION) Then

                                If (pFace.ComputeNormal(New UV(0.5, 0.5)).Z < 0) Then

                                    For Each crvLoop As EdgeArray In pFace.EdgeLoops
                                        If Not crvLoop Is Nothing Then
                                            edgeLoop.Append(crvLoop)
                                        End If
                                    Next
                                End If
                            End If
                        End If


                        ' This check runs after every face, including non-planar ones, so only the
                        ' loops of the first downward face found in the solid are kept.
                        If Not edgeLoop Is Nothing And edgeLoop.Size > 0 Then
                            Exit For
                        End If
                    Next
                    ' The search stops at the first solid that gives downward loops. Solids with no
                    ' faces are passed over.
                    If edgeLoop.Size > 0 Then
                        Exit For
                    End If
                End If
            ElseIf TypeOf geoObj Is GeometryInstance Then
                Dim geoIns As GeometryInstance = CType(geoObj, GeometryInstance)
                Dim geoInsElem As GeometryElement = geoIns.GetInstanceGeometry()
                For Each insGeoObj As GeometryObject In geoInsElem
                    If TypeOf insGeoObj Is Solid Then
                        Dim insSolid As Solid = CType(insGeoObj, Solid)
                        If Not insSolid Is Nothing AndAlso insSolid.Faces.Size > 0 Then
                            For Each f As Face In insSolid.Faces
                                If TypeOf f Is PlanarFace Then
                                    Dim pFace As PlanarFace = CType(f, PlanarFace)
                                    ' The same downward test as for top-level solids, joined into
                                    ' one condition.
                                    If Not (Math.Abs(pFace.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION) AndAlso
                                        pFace.ComputeNormal(New UV(0.5, 0.5)).Z < 0 Then


                                        For Each crvLoop As EdgeArray In pFace.EdgeLoops
                                            If Not crvLoop Is Nothing Then
                                                edgeLoop.Append(crvLoop)
                                            End If

                                        Next
                                    End If
                                End If
                                ' Once one solid of the instance gave loops, each later solid of
                                ' the instance still has its first face tested before this exit,
                                ' so a downward first face there adds its loops too.
                                If Not edgeLoop Is Nothing And edgeLoop.Size > 0 Then
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
                ' This exit is unconditional: the search ends after the first GeometryInstance
                ' whether or not it gave loops, and later geometry objects are not examined.
                Exit For

            Else
                ' Any other geometry object is passed over unless loops were already found.
                If edgeLoop.Size > 0 Then
                    Exit For
                End If
            End If
        Next

        ' Fallback when no downward planar face was found. Ruled faces of top-level solids are
        ' taken whatever their direction, and instance geometry is not searched here.
        If (edgeLoop Is Nothing) OrElse (edgeLoop.Size = 0) Then

            For Each geoObj As GeometryObject In ele

                If TypeOf geoObj Is Solid Then
                    Dim geoSolid As Solid = CType(geoObj, Solid)


                    For Each f As Face In geoSolid.Faces
                        If TypeOf f Is RuledFace Then
                            Dim rFace As RuledFace = CType(f, RuledFace)

                            For Each crvLoop As EdgeArray In rFace.EdgeLoops
                                If Not crvLoop Is Nothing Then
                                    edgeLoop.Append(crvLoop)
                                End If
                            Next
                        End If
                        ' The outer loop has no matching exit. After the first ruled face gives
                        ' loops, each later solid still adds the loops of its first face when that
                        ' face is ruled.
                        If Not edgeLoop Is Nothing And edgeLoop.Size > 0 Then
                            Exit For
                        End If

                    Next


                End If
            Next

        End If


        ' Shared conversion for the solid and fallback results. If every search failed, edgeLoop
        ' is empty and the array is returned with no entries.
        If Not edgeLoop Is Nothing Then
            For Each crvLoop As EdgeArray In edgeLoop
                Dim returnCurveArr As CurveArray = New CurveArray()
                For i As Integer = 0 To crvLoop.Size - 1
                    Dim curEdge As Edge = crvLoop(i)
                    returnCurveArr.Append(curEdge.AsCurve())
                Next
                returnEdgeArray.Append(returnCurveArr)
            Next
        End If
        Return returnEdgeArray
    End Function


    ''' <summary>
    ''' Wraps GetBoardEdgeArray1 for callers that want a VB Collection. The result is an empty
    ''' Collection when there are no loops. Otherwise it holds one item, at index 1 since VB
    ''' Collections are one-based, which is itself a Collection of the first loop's curves.
    ''' </summary>
    Public Shared Function GetBoardEdgeColl1(doc As Document,
                                             app As Application,
                                            elm As Element) As Collection
        Dim cl1 = New Collection()


        Dim curveLoops = GetBoardEdgeArray1(doc, app, elm)
        Dim lineCollection As Collection
        If (Not (curveLoops Is Nothing)) And (curveLoops.Size > 0) Then

            lineCollection = New Collection()
            ' Only the first loop is used, and any further loops are ignored.
            Dim firstCurveArr As CurveArray = curveLoops.Item(0)
            For Each lineModel As Curve In firstCurveArr
                ' Curves of any other type are dropped, so the collection can hold fewer items
                ' than the loop has edges. Example: a loop of four lines and one ellipse gives
                ' four items.
                If TypeOf lineModel Is Autodesk.Revit.DB.Line Then
                    lineCollection.Add(CType(lineModel, Autodesk.Revit.DB.Line))
                ElseIf TypeOf lineModel Is Autodesk.Revit.DB.Arc Then
                    lineCollection.Add(CType(lineModel, Autodesk.Revit.DB.Arc))

                ElseIf TypeOf lineModel Is Autodesk.Revit.DB.HermiteSpline Then
                    lineCollection.Add(CType(lineModel, Autodesk.Revit.DB.HermiteSpline))
                End If

            Next

            cl1.Add(lineCollection)
        End If
        ' Assigning to the function name sets the return value, and cl1 is returned even when
        ' empty.
        GetBoardEdgeColl1 = cl1

    End Function

    ''' <summary>
    ''' Upward counterpart of GetBoardEdgeArray1, with these differences: the geometry options come
    ''' from app.Create, and faces are chosen by normal Z above PRECISION. Also, the instance branch
    ''' has no unconditional exit, so the search can go on past a GeometryInstance that gave no
    ''' loops.
    ''' </summary>
    Public Shared Function GetBoardTopEdgeArray(doc As Document,
                                                app As Application,
                                             elem As Element) As CurveArrArray
        Dim resFace As Face = Nothing

        Dim edgeLoop1 As EdgeArrayArray = New EdgeArrayArray()
        Dim returnEdgeArray As CurveArrArray = New CurveArrArray()

        If TypeOf elem Is DBDOC.Floor OrElse
                TypeOf elem Is DBDOC.Ceiling OrElse
                TypeOf elem Is Autodesk.Revit.DB.FootPrintRoof OrElse
                TypeOf elem Is Autodesk.Revit.DB.ExtrusionRoof Then
            resFace = CalcGeometry3D.GetHostObjectTopFace(elem)

            If Not (resFace Is Nothing) Then
                edgeLoop1 = resFace.EdgeLoops
            End If

            ' Same as the bottom search: the four host types return at this point only when the
            ' host top face gave loops.
            If edgeLoop1.Size > 0 Then
                For Each crvLoop1 As EdgeArray In edgeLoop1
                    Dim returnCurveArr As CurveArray = New CurveArray()
                    For i As Integer = 0 To crvLoop1.Size - 1
                        Dim curEdge1 As Edge = crvLoop1(i)
                        returnCurveArr.Append(curEdge1.AsCurve())
                    Next
                    returnEdgeArray.Append(returnCurveArr)
                Next
                Return returnEdgeArray
            End If
        End If


        ' The options object comes from the application's creation API, so app must not be Nothing
        ' here, unlike in the bottom search.
        Dim opt As Options = app.Create.NewGeometryOptions()

        opt.ComputeReferences = True

        Dim ele As Autodesk.Revit.DB.GeometryElement = elem.get_Geometry(opt)

        For Each geoObj1 As GeometryObject In ele
            If TypeOf geoObj1 Is Solid Then
                Dim solid1 As Solid = CType(geoObj1, Solid)

                For Each f1 As Face In solid1.Faces
                    If TypeOf f1 Is PlanarFace Then
                        Dim face1 As PlanarFace = CType(f1, PlanarFace)

                        For Each crvLoop1 As EdgeArray In face1.EdgeLoops
                            ' Any face whose normal Z is above PRECISION counts as a top face.
                            If Not crvLoop1 Is Nothing And face1.ComputeNormal(New UV(0.5, 0.5)).Z > PRECISION Then
                                edgeLoop1.Append(crvLoop1)
                            End If
                        Next

                    End If
                    ' As in the bottom search, this check follows every face, so within a solid
                    ' only the first face giving upward loops contributes.
                    If Not edgeLoop1 Is Nothing And edgeLoop1.Size > 0 Then
                        Exit For
                    End If
                Next
            ElseIf TypeOf geoObj1 Is GeometryInstance Then
                Dim geoIns As GeometryInstance = CType(geoObj1, GeometryInstance)
                Dim geoInsElem As GeometryElement = geoIns.GetInstanceGeometry()
                For Each insGeoObj As GeometryObject In geoInsElem
                    If TypeOf insGeoObj Is Solid Then
                        Dim insSolid As Solid = CType(insGeoObj, Solid)
                        For Each f1 As Face In insSolid.Faces
                            If TypeOf f1 Is PlanarFace Then
                                Dim face1 As PlanarFace = CType(f1, PlanarFace)

                                For Each crvLoop1 As EdgeArray In face1.EdgeLoops
                                    ' The same upward test applied to each solid of the instance
                                    ' geometry. All loops of one face share its normal, so the
                                    ' test gives the same answer for every loop of a face.
                                    If Not crvLoop1 Is Nothing And face1.ComputeNormal(New UV(0.5, 0.5)).Z > PRECISION Then
                                        edgeLoop1.Append(crvLoop1)
                                    End If
                                Next
                            End If
                            ' After loops are found, each later solid in the instance still has
                            ' its first face tested before this exit, so an upward first face
                            ' there adds its loops too.
                            If Not edgeLoop1 Is Nothing And edgeLoop1.Size > 0 Then
                                Exit For
                            End If

                        Next

                    End If
                Next

            End If

            ' This check closes the outer loop for both solids and instances. The search ends at
            ' the first geometry object that gave upward loops, while an object with no matching
            ' face lets it go on.
            If Not edgeLoop1 Is Nothing And edgeLoop1.Size > 0 Then
                Exit For
            End If

        Next
        ' The same fallback as in the bottom search: ruled faces of top-level solids, in any
        ' direction.
        If (edgeLoop1 Is Nothing) OrElse (edgeLoop1.Size = 0) Then

            For Each geoObj1 As GeometryObject In ele

                If TypeOf geoObj1 Is Solid Then
                    Dim geoSolid As Solid = CType(geoObj1, Solid)


                    For Each f As Face In geoSolid.Faces
                        If TypeOf f Is RuledFace Then
                            Dim rFace As RuledFace = CType(f, RuledFace)

                            For Each crvLoop As EdgeArray In rFace.EdgeLoops
                                If Not crvLoop Is Nothing Then
                                    edgeLoop1.Append(crvLoop)
                                End If
                            Next
                        End If

                        If Not edgeLoop1 Is Nothing And edgeLoop1.Size > 0 Then
                            Exit For
                        End If

                    Next


                End If
            Next
        End If

        ' Converts whichever loops were found. When nothing matched, an empty CurveArrArray is
        ' returned.
        If Not edgeLoop1 Is Nothing Then
            For Each crvLoop1 As EdgeArray In edgeLoop1
                Dim returnCurveArr As CurveArray = New CurveArray()
                For i As Integer = 0 To crvLoop1.Size - 1
                    Dim curEdge1 As Edge = crvLoop1(i)
                    returnCurveArr.Append(curEdge1.AsCurve())
                Next
                returnEdgeArray.Append(returnCurveArr)
            Next
        End If
        Return returnEdgeArray
    End Function

    ''' <summary>
    ''' Top-face counterpart of GetBoardEdgeColl1, with the same shape of result: either empty, or
    ''' one inner Collection holding the first loop's lines, arcs and Hermite splines.
    ''' </summary>
    Public Shared Function GetBoardTopEdgeCol(doc As Document, app As Application,
        elm As Element) As Collection
        Dim cl1 = New Collection()


        Dim curveLoops = GetBoardTopEdgeArray(doc, app, elm)
        Dim lineCollection As Collection
        If (Not (curveLoops Is Nothing)) And (curveLoops.Size > 0) Then

            lineCollection = New Collection()
            ' Only the first loop is read, and any further loops are ignored.
            Dim firstCurveArr As CurveArray = curveLoops.Item(0)
            For Each lineModel As Curve In firstCurveArr
                ' Curves other than lines, arcs and Hermite splines are left out, so the inner
                ' collection can be shorter than the loop.
                If TypeOf lineModel Is Autodesk.Revit.DB.Line Then
                    lineCollection.Add(CType(lineModel, Autodesk.Revit.DB.Line))
                ElseIf TypeOf lineModel Is Autodesk.Revit.DB.Arc Then
                    lineCollection.Add(CType(lineModel, Autodesk.Revit.DB.Arc))

                ElseIf TypeOf lineModel Is Autodesk.Revit.DB.HermiteSpline Then
                    lineCollection.Add(CType(lineModel, Autodesk.Revit.DB.HermiteSpline))
                End If

            Next

            cl1.Add(lineCollection)
        End If
        GetBoardTopEdgeCol = cl1

    End Function
End Class
