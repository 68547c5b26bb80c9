' Limits picking to foundation slabs: a Floor object whose category is Structural Foundation
' passes, while ordinary floors and foundation elements that are not Floor objects are refused.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class RaftSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' 筏板
    ''' </summary>

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' A category-less element is turned away before its id is compared.
        If elem.Category Is Nothing Then Return False
        If TypeOf elem Is Floor AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            Return True
        End If
        Return False
    End Function


    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function

End Class
