' Revit selection filter that admits only whole elements whose category id is in CategoryList;
' reference picks are always refused.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class BuiltInCategorySelectionFilter
    Implements ISelectionFilter

    Public Property CategoryList As New List(Of BuiltInCategory)

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If elem Is Nothing OrElse elem.Category Is Nothing Then Return False
        ' Compares each enum value with the category's integer id, so an empty CategoryList
        ' rejects every element.
        Return CategoryList.Any(Function(x) x = elem.Category.Id.IntegerValue)
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
