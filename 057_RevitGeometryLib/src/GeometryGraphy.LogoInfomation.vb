Imports Autodesk.Revit.DB

' The member of GeometryGraphy that 068 LogoInfomation calls, written from its calls.
Partial Public Class GeometryGraphy
    ''' <summary>
    ''' The element's solids with a volume (also those inside its instances), with face references.
    ''' </summary>
    Public Shared Function GetSolids(ByVal elem As Element) As Solid()
        Dim result As New List(Of Solid)
        If elem Is Nothing Then Return result.ToArray()
        Dim opt As New Options() With {.ComputeReferences = True}
        CollectSolids(elem.Geometry(opt), result)
        Return result.ToArray()
    End Function

    Private Shared Sub CollectSolids(ByVal geo As GeometryElement, ByVal result As List(Of Solid))
        If geo Is Nothing Then Return
        For Each obj As GeometryObject In geo
            If TypeOf obj Is Solid AndAlso CType(obj, Solid).Volume > 0 Then
                result.Add(CType(obj, Solid))
            ElseIf TypeOf obj Is GeometryInstance Then
                CollectSolids(CType(obj, GeometryInstance).GetInstanceGeometry(), result)
            End If
        Next
    End Sub
End Class
