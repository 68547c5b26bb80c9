Imports Autodesk.Revit.DB

' Members of GeometryClass that its other files call and the tree lacks, written from those callers.
Partial Public Class GeometryClass
    ''' <summary>The elements of the document whose class has the name (NameOf(Level) gives the levels).</summary>
    Public Shared Function GetElementsByType(ByVal doc As Document, ByVal typeName As String) As List(Of Element)
        Return New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements().Where(Function(e) e.GetType().Name = typeName).ToList()
    End Function

    ''' <summary>
    ''' The loops of the floor's top faces, one EdgeArrayArray per face (its outline and the outlines of its holes).
    ''' </summary>
    Public Shared Function GetFloorFace(ByVal elem As Element, ByVal app As Autodesk.Revit.ApplicationServices.Application) As List(Of EdgeArrayArray)
        Dim result As New List(Of EdgeArrayArray)
        Dim opt As Options = app.Create.NewGeometryOptions()
        Dim geom As GeometryElement = elem.Geometry(opt)
        If geom Is Nothing Then Return result
        For Each obj As GeometryObject In geom
            Dim s As Solid = TryCast(obj, Solid)
            If s Is Nothing Then Continue For
            For Each f As Face In s.Faces
                Dim pf As PlanarFace = TryCast(f, PlanarFace)
                If pf IsNot Nothing AndAlso pf.FaceNormal.Z > 0.000001 Then result.Add(pf.EdgeLoops)
            Next
        Next
        Return result
    End Function
End Class
