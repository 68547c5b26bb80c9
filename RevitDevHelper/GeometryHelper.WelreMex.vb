' Geometry helpers that 040 WelreMex calls (support placement, CAD-text boxes): written from those calls.
Public Class GeometryHelper
    ''' <summary>The foot of the point on the plane.</summary>
    Public Shared Function GetProjectPoint(plane As Plane, point As XYZ) As XYZ
        Dim d As Double = (point - plane.Origin).DotProduct(plane.Normal)
        Return point - plane.Normal * d
    End Function

    ''' <summary>Every face of the element's solids (also those inside its instance geometry).</summary>
    Public Shared Function GetFacesFromInstance(doc As Document, elem As Element) As List(Of Face)
        Dim faces As New List(Of Face)
        Dim geo As GeometryElement = elem.Geometry(New Options())
        If geo IsNot Nothing Then AddFaces(geo, faces)
        Return faces
    End Function

    Private Shared Sub AddFaces(geo As GeometryElement, faces As List(Of Face))
        For Each g As GeometryObject In geo
            If TypeOf g Is Solid Then
                For Each f As Face In CType(g, Solid).Faces
                    faces.Add(f)
                Next
            ElseIf TypeOf g Is GeometryInstance Then
                AddFaces(CType(g, GeometryInstance).GetInstanceGeometry(), faces)
            End If
        Next
    End Sub

    ''' <summary>The lowest and highest corners of the box that holds all the points.</summary>
    Public Shared Function GetBoxFromPoints(points As IEnumerable(Of XYZ)) As (XYZ, XYZ)
        Return (New XYZ(points.Min(Function(p) p.X), points.Min(Function(p) p.Y), points.Min(Function(p) p.Z)),
                New XYZ(points.Max(Function(p) p.X), points.Max(Function(p) p.Y), points.Max(Function(p) p.Z)))
    End Function
End Class
