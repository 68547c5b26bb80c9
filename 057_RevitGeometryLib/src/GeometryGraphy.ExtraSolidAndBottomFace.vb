Imports Autodesk.Revit.DB

' The members of GeometryGraphy that 015 GarsaFen's slab-edge tools (CreateSlabEdgeHandler, SlabEdgeForm) call, written
' from those calls.
Partial Public Class GeometryGraphy
    ''' <summary>
    ''' The element's body: its largest solid, with face and edge references (what a slab edge is hosted on), or
    ''' Nothing when it has none.
    ''' </summary>
    Public Shared Function ExtraSolid(ByVal elem As Element) As Solid
        Return GetSolids(elem).OrderByDescending(Function(s) s.Volume).FirstOrDefault()
    End Function

    ''' <summary>
    ''' The bottom face of a floor, ceiling or roof: the largest of its body's faces that face down, or Nothing.
    ''' </summary>
    Public Shared Function GetHostObjectBottomFace(ByVal elem As Element) As Face
        Dim host As HostObject = TryCast(elem, HostObject)
        If host Is Nothing Then Return Nothing
        Return HostObjectUtils.GetBottomFaces(host).Select(Function(r) TryCast(elem.GetGeometryObjectFromReference(r), Face)).
            Where(Function(f) f IsNot Nothing).OrderByDescending(Function(f) f.Area).FirstOrDefault()
    End Function
End Class
