Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB

''' <summary>
''' Extensions of the Revit types that the callers import as RevitExtension.ExtensionClass (068's dimensioning of
''' parts), written from those callers.
''' </summary>
Public Module ExtensionClass
    ''' <summary>
    ''' The solids of a part and the elements it was divided from.
    ''' </summary>
    <Extension>
    Public Function GetSolidInPartList(ByVal part As Part) As PartSolidData
        If part Is Nothing Then Return Nothing
        Dim data As New PartSolidData With {.OwnerIds = part.GetSourceElementIds().ToList()}
        Dim geo = part.Geometry(New Options())
        If geo IsNot Nothing Then
            For Each g As GeometryObject In geo
                If TypeOf g Is Solid Then data.Solids.Add(CType(g, Solid))
            Next
        End If
        Return data
    End Function
End Module

''' <summary>What GetSolidInPartList gives: the part's solids and the ids of its source elements.</summary>
Public Class PartSolidData
    Public Solids As New List(Of Solid)
    Public OwnerIds As List(Of ElementId)
End Class
