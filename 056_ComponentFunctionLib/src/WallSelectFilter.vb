' Restricts picking to the Walls category: any element whose category id is OST_Walls passes,
' whether or not it is a Wall object, and references are never filtered.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class WallSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' 墙
    ''' </summary>
    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If elem.Category Is Nothing Then Return False
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
            Return True
        End If
        Return False
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
