Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices

' The members of GeometryGraphy that 069 CADIntoLibIxreVik (RevitCPUClass, RevitGeometryClass, RevitTransCadGraphy,
' the expansion-joint recognition) calls, written from those callers.
Partial Public Class GeometryGraphy
    ''' <summary>
    ''' The top face of the geometry: of the flat faces of its solids (and of its instances' solids) that face up, the
    ''' highest; the first flat face when none faces up. Nothing when it holds no flat face.
    ''' </summary>
    Public Shared Function GetPlanarFaceFromGeometryObject(ByVal geo As GeometryElement) As Face
        Dim first As PlanarFace = Nothing
        Dim top As PlanarFace = Nothing
        For Each solid As Solid In SolidsOf(geo)
            For Each face As Face In solid.Faces
                Dim pFace As PlanarFace = TryCast(face, PlanarFace)
                If pFace Is Nothing Then Continue For
                If first Is Nothing Then first = pFace
                If pFace.FaceNormal.Z > 0.000001 AndAlso (top Is Nothing OrElse pFace.Origin.Z > top.Origin.Z) Then top = pFace
            Next
        Next
        Return If(top, first)
    End Function

    ''' <summary>The slab's top face (the first of GetTopFaceFromInstance's); Nothing when it has none.</summary>
    Public Shared Function GetFloorTopPlanarFace(ByVal app As Application, ByVal elem As Element) As PlanarFace
        Dim faces As List(Of PlanarFace) = GetTopFaceFromInstance(Nothing, app, elem)
        If faces Is Nothing OrElse faces.Count = 0 Then Return Nothing
        Return faces(0)
    End Function

    ''' <summary>The solid of the largest volume in the geometry (and its instances); Nothing when there is none.</summary>
    Public Shared Sub GetMaxVolumeSolid(ByVal geo As GeometryElement, ByRef maxSolid As Solid)
        maxSolid = Nothing
        For Each solid As Solid In SolidsOf(geo)
            If solid.Volume > 0 AndAlso (maxSolid Is Nothing OrElse solid.Volume > maxSolid.Volume) Then maxSolid = solid
        Next
    End Sub

    ''' <summary>
    ''' The outer edge loop of the element's top face (topOrBottom 1) or bottom face (-1): the loop of the largest face
    ''' there. An empty array when the element has no such face.
    ''' </summary>
    Public Shared Function GetTopOrBottomEdgeArrFromInstance(ByVal doc As Document, ByVal app As Application, ByVal elem As Element, ByVal topOrBottom As Integer) As EdgeArray
        Dim faces As List(Of PlanarFace) = If(topOrBottom < 0, GetBottomFaceFromInstance(doc, app, elem), GetTopFaceFromInstance(doc, app, elem))
        If faces Is Nothing OrElse faces.Count = 0 Then Return New EdgeArray()
        Dim face As PlanarFace = faces.OrderByDescending(Function(f) f.Area).First()
        If face.EdgeLoops.Size = 0 Then Return New EdgeArray()
        Return face.EdgeLoops(0)
    End Function

    ''' <summary>The edge loops of the slab's top face (the largest there): its outline and its holes.</summary>
    Public Shared Function GetBoardEdgeArrayArray(ByVal doc As Document, ByVal app As Application, ByVal elem As Element) As EdgeArrayArray
        Dim faces As List(Of PlanarFace) = GetTopFaceFromInstance(doc, app, elem)
        If faces Is Nothing OrElse faces.Count = 0 Then Return New EdgeArrayArray()
        Return faces.OrderByDescending(Function(f) f.Area).First().EdgeLoops
    End Function

    Private Shared Function SolidsOf(ByVal geo As GeometryElement) As List(Of Solid)
        Dim list As New List(Of Solid)
        If geo Is Nothing Then Return list
        For Each obj As GeometryObject In geo
            If TypeOf obj Is Solid Then
                list.Add(DirectCast(obj, Solid))
            ElseIf TypeOf obj Is GeometryInstance Then
                list.AddRange(SolidsOf(DirectCast(obj, GeometryInstance).GetInstanceGeometry()))
            End If
        Next
        Return list
    End Function
End Class
