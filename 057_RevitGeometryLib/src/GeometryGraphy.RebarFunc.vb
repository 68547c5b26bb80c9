Imports Autodesk.Revit.DB

' The member of GeometryGraphy that 019 RebarFunc calls (NewElementBaseInfo.Solid), written from its call.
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
End Class
