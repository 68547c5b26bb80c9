Imports Autodesk.Revit.DB

' The member of GeometryGraphy that 069 CADIntoLibIxreVik's expansion-joint supplement (SupplementRecogniFrm's line updater)
' calls; written from that caller, as 058 CalcGeometry3D.GetHostObjectTopListFace reads a host's top faces.
Partial Public Class GeometryGraphy
    ''' <summary>
    ''' Every top face of a slab, ceiling or roof (HostObjectUtils.GetTopFaces); an empty list for other elements.
    ''' </summary>
    Public Shared Function GetHostObjectAllTopFace(ByVal elem As Element) As List(Of Face)
        Dim faces As New List(Of Face)
        Dim host As HostObject = TryCast(elem, HostObject)
        If host Is Nothing OrElse Not (TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is RoofBase) Then Return faces
        For Each refer As Reference In HostObjectUtils.GetTopFaces(host)
            Dim face As Face = TryCast(elem.GetGeometryObjectFromReference(refer), Face)
            If face IsNot Nothing Then faces.Add(face)
        Next
        Return faces
    End Function
End Class
