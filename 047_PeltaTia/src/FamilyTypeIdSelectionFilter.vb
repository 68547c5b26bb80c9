' Revit selection filter that admits elements whose type id equals ElemTypeId and refuses every
' reference pick.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Public Class FamilyTypeIdSelectionFilter
    Implements ISelectionFilter

    ''' <summary>
    ''' Set this before picking starts; each AllowElement call reads it.
    ''' </summary>
    Public Property ElemTypeId As ElementId = Nothing

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        Return elem.GetTypeId = ElemTypeId
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
