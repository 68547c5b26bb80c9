' Extracts the edge loops of a slab-like element's underside as curves and repackages them into
' nested VB collections. GetBoardEdgeColl calls GetBoardEdgeArray first and, when that yields no
' loops, falls back to BaseGraphy.GetBoardTopEdgeArray; it then keeps only the Line and Arc curves
' of every loop after the first. GetBoardEdgeArray tries a host-object bottom face, then downward
' planar faces of the element geometry, then ruled faces, stopping at the first source that yields
' loops.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Plumbing
Imports cptgkbclass
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports BaseControlLib

Partial Public Class MTJClass : Inherits BasicClass


    ''' <summary>
    ''' Returns one CurveArray per edge loop, each curve made by Edge.AsCurve in loop order; returns
    ''' an empty CurveArrArray when no source produces any loop.
    ''' </summary>
    Public Shared Function GetBoardEdgeArray(ByVal doc As Document, ByVal app As Application, ByVal elem As Element) As CurveArrArray
        Dim edgarray As New EdgeArrayArray()
        Dim curvearray As New CurveArrArray()

        '取得板的边界
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling _
                    OrElse TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
            ' For floors, ceilings and footprint or extrusion roofs the bottom face from
            ' CalcGeometry3D is tried first; when it has loops the method returns here and the
            ' geometry search below is skipped.
            Dim hostface As Face = CalcGeometry3D.GetHostObjectBottomFace(elem)
            If hostface IsNot Nothing Then
                edgarray = hostface.EdgeLoops
            End If

            If edgarray IsNot Nothing AndAlso edgarray.Size > 0 Then
                For Each edgs As EdgeArray In edgarray
                    Dim curvearr As New CurveArray()
                    For i As Integer = 0 To edgs.Size - 1
                        Dim edg As Edge = edgs.Item(i)
                        curvearr.Append(edg.AsCurve)
                    Next
                    curvearray.Append(curvearr)
                Next
                Return curvearray
            End If
        End If

        ' ComputeReferences is enabled so the faces and edges read from the geometry carry Revit
        ' references.
        Dim opt As New Options()
        opt.ComputeReferences = True
        Dim geoele As GeometryElement = elem.Geometry(opt)
        For Each gobj As GeometryObject In geoele

            If TypeOf gobj Is Solid Then
                Dim solid As Solid = TryCast(gobj, Solid)
                If solid IsNot Nothing AndAlso solid.Faces.Size > 0 Then

                    For Each face As Face In solid.Faces
                        If TypeOf face Is PlanarFace Then
                            Dim pFace As PlanarFace = TryCast(face, PlanarFace)

                            ' The normal is sampled at UV (0.5, 0.5); a negative Z means the face
                            ' points downward, so only underside faces contribute loops. A sloped
                            ' underside with normal (0, 0.6, -0.8) qualifies, while a vertical
                            ' side face with Z = 0 does not.
                            Dim normal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
                            If normal.Z < 0 Then
                                For Each edgearray As EdgeArray In face.EdgeLoops
                                    If edgearray IsNot Nothing Then
                                        edgarray.Append(edgearray)
                                    End If
                                Next
                            End If
                        End If
                        ' Checked after every face, so the search stops at the first downward
                        ' planar face that gives loops and jumps past the instance branch straight
                        ' to next_step.
                        If (edgarray IsNot Nothing And edgarray.Size > 0) Then
                            GoTo next_step
                        End If
                    Next

                End If
            ElseIf TypeOf gobj Is GeometryInstance Then
                Dim gi As GeometryInstance = TryCast(gobj, GeometryInstance)
                Dim geoins As GeometryElement = gi.GetInstanceGeometry()
                For Each gobj2 As GeometryObject In geoins
                    If TypeOf gobj2 Is Solid Then
                        Dim solid1 As Solid = TryCast(gobj2, Solid)
                        If solid1 IsNot Nothing AndAlso solid1.Faces.Size > 0 Then

                            For Each face In solid1.Faces
                                If TypeOf face Is PlanarFace Then
                                    Dim pFace As PlanarFace = TryCast(face, PlanarFace)

                                    Dim normal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
                                    If normal.Z < 0 Then
                                        For Each edgearray As EdgeArray In face.EdgeLoops
                                            If edgearray IsNot Nothing Then
                                                edgarray.Append(edgearray)
                                            End If
                                        Next
                                    End If
                                End If
                                ' This jump only moves on to the next object in the instance
                                ' geometry; since loops already exist, each later solid can still
                                ' add loops, but only from its first face and only if that face is
                                ' planar and downward.
                                If (edgarray IsNot Nothing And edgarray.Size > 0) Then
                                    GoTo next_step2
                                End If
                            Next
                        End If
                    End If
next_step2:
                Next
                ' Only the first GeometryInstance is examined; the outer scan ends after it
                ' whether or not loops were found.
                Exit For
            End If
        Next

next_step:
        ' Fallback when no downward planar face was found: collect the loops of ruled faces,
        ' stopping at the first face that yields loops; the scan ends at the first geometry object
        ' that is not a Solid.
        If edgarray Is Nothing OrElse edgarray.Size = 0 Then
            For Each gobj As GeometryObject In geoele
                If TypeOf gobj Is Solid Then
                    Dim solid As Solid = TryCast(gobj, Solid)
                    For Each face As Face In solid.Faces
                        If TypeOf face Is RuledFace Then
                            Dim cface As RuledFace = TryCast(face, RuledFace)
                            For Each edgearray As EdgeArray In cface.EdgeLoops
                                If edgearray IsNot Nothing Then
                                    edgarray.Append(edgearray)
                                End If
                            Next
                        End If
                        If (edgarray IsNot Nothing And edgarray.Size > 0) Then
                            GoTo next_step1
                        End If
                    Next
                Else
                    Exit For
                End If
            Next
        End If

next_step1:
        ' Each collected loop becomes its own CurveArray, keeping the same order as the
        ' EdgeArrayArray.
        If edgarray IsNot Nothing Then
            For Each edgs As EdgeArray In edgarray
                Dim curvearr As New CurveArray()
                For i As Integer = 0 To edgs.Size - 1
                    Dim edg As Edge = edgs.Item(i)
                    curvearr.Append(edg.AsCurve)
                Next
                curvearray.Append(curvearr)
            Next
        End If
        Return curvearray
    End Function

    Public Shared Function GetBoardEdgeColl(ByVal doc As Document, ByVal app As Application, ByVal elm As Element) As Collection
        Dim element_edge_coll As New Collection()
        Dim curvearray As CurveArrArray = GetBoardEdgeArray(doc, app, elm)
        If curvearray Is Nothing OrElse curvearray.Size = 0 Then
            ' When the bottom-edge search finds nothing, the top-edge loops from BaseGraphy are
            ' used instead.
            curvearray = BaseGraphy.GetBoardTopEdgeArray(doc, app, elm)
        End If
        If curvearray IsNot Nothing Then
            If curvearray.Size > 1 Then
                ' Starts at index 1, so the loop at index 0 is skipped; with three loops the
                ' result holds two collections, and with a single loop the result is empty.
                For j As Integer = 1 To curvearray.Size - 1
                    Dim curv_coll_temp As New Collection()
                    Dim curvearr As CurveArray = curvearray.Item(j)
                    ' Only Line and Arc curves are kept; any other curve type is dropped without
                    ' notice, so an inner collection can end up empty.
                    For Each curv As Curve In curvearr
                        If TypeOf curv Is Line Then
                            curv_coll_temp.Add(TryCast(curv, Line))
                        ElseIf TypeOf curv Is Arc Then
                            curv_coll_temp.Add(TryCast(curv, Arc))
                        End If
                    Next
                    element_edge_coll.Add(curv_coll_temp)
                Next
            End If
        End If
        ' The result is a Collection of Collections, one per kept loop, each holding that loop's
        ' lines and arcs.
        Return element_edge_coll
    End Function

End Class
