Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices

' The members of GeometryGraphy that 024 FuncIxreVik and 044 ElevationLib call (written from their callers).
Partial Public Class GeometryGraphy
    ''' <summary>
    ''' The top faces of the element's solids, as GetBottomFaceFromInstance finds the bottom: of the flat faces
    ''' within 45° of horizontal, those highest (equal heights kept together); a lone such face only when it faces
    ''' up. Nothing when the element has no geometry.
    ''' </summary>
    Public Shared Function GetTopFaceFromInstance(ByVal doc As Document, ByVal app As Application, ByVal elem As Element) As List(Of PlanarFace)
        Dim geo As GeometryElement = elem.Geometry(New Options())
        If geo Is Nothing Then Return Nothing
        Dim candidates As New List(Of PlanarFace)
        For Each obj As GeometryObject In geo
            Dim solid As Solid = TryCast(obj, Solid)
            If solid Is Nothing Then Continue For
            For Each face As Face In solid.Faces
                Dim pFace As PlanarFace = TryCast(face, PlanarFace)
                If pFace Is Nothing Then Continue For
                Dim angle As Double = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                If angle > Math.PI / 2 Then angle = Math.PI - angle
                If angle < Math.PI / 4 Then candidates.Add(pFace)
            Next
        Next
        Dim result As New List(Of PlanarFace)
        If candidates.Count = 1 Then
            If candidates(0).ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) < Math.PI / 4 Then result.Add(candidates(0))
            Return result
        End If
        Dim maxZ As Double = 0
        For Each face As PlanarFace In candidates
            Dim z As Double = face.Evaluate(New UV(0.5, 0.5)).Z
            If result.Count = 0 OrElse z > maxZ AndAlso Not double_equals(z, maxZ) Then
                maxZ = z
                result.Clear()
                result.Add(face)
            ElseIf double_equals(z, maxZ) Then
                result.Add(face)
            End If
        Next
        Return result
    End Function

    ''' <summary>Geometry options for reading solids: with references, at the fine detail level.</summary>
    Public Shared Function CreateSolidOptions() As Options
        Dim opt As New Options()
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Fine
        Return opt
    End Function

    ''' <summary>The same options, made by the application.</summary>
    Public Shared Function CreateSolidOptions(ByVal app As Application) As Options
        Dim opt As Options = app.Create.NewGeometryOptions()
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Fine
        Return opt
    End Function
End Class
