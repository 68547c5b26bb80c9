Imports Autodesk.Revit.DB

' The members of GeometryGraphy that 019 RebarFunc calls (NewElementBaseInfo.Solid, CxToolClass's outline seen from
' above), written from those calls.
Partial Public Class GeometryGraphy
    ''' <summary>
    ''' The element's body as one solid: its solids with a volume united, or Nothing when it has none.
    ''' </summary>
    Public Shared Function GetSolid(ByVal elem As Element) As Solid
        Dim result As Solid = Nothing
        For Each s As Solid In GetSolids(elem)
            If result Is Nothing Then
                result = s
            Else
                result = BooleanOperationsUtils.ExecuteBooleanOperation(result, s, BooleanOperationsType.Union)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' All the flat faces of the element's solids that face up or down (their normal not horizontal), in the order
    ''' the solids give them.
    ''' </summary>
    Public Shared Function GetElementAllUpDownFaces(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                                    ByVal elem As Element) As List(Of PlanarFace)
        Dim result As New List(Of PlanarFace)
        For Each s As Solid In GetSolids(elem)
            For Each face As Face In s.Faces
                Dim pFace As PlanarFace = TryCast(face, PlanarFace)
                If pFace Is Nothing Then Continue For
                If Math.Abs(pFace.FaceNormal.Z) > 0.000001 Then result.Add(pFace)
            Next
        Next
        Return result
    End Function
End Class
