Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB

''' <summary>
''' What 012 DorsaTo's 开洞 (OpenHoleClass) asks of an element besides: the faces of its body.
''' </summary>
Partial Public Module ExtensionClass
    ''' <summary>
    ''' The faces of the element's solids, in the order the solids give them; empty when it has no body.
    ''' </summary>
    <Extension>
    Public Function GetFaceByElement(ByVal elem As Element, ByVal opts As Options) As List(Of Face)
        Dim faces As New List(Of Face)
        Dim geo = elem.Geometry(opts)
        If geo Is Nothing Then Return faces
        For Each g As GeometryObject In geo
            Dim solid = TryCast(g, Solid)
            If solid Is Nothing Then Continue For
            For Each f As Face In solid.Faces
                faces.Add(f)
            Next
        Next
        Return faces
    End Function
End Module
