' Limits picking to floors in the Floors category: an element must be a Floor object and carry
' OST_Floors, so a Floor placed in another category, such as structural foundation, is refused.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class FloorSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' 楼板
    ''' </summary>
    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If elem.Category Is Nothing Then Return False
        If TypeOf elem Is Floor AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_Floors Then
            Return True
        End If
        Return False
    End Function


    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
