' Restricts interactive picking to structural framing: AllowElement admits only elements whose
' category id equals OST_StructuralFraming, and AllowReference accepts every reference.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class BeamSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' 梁
    ''' </summary>

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Elements without a category are rejected before the id is read.
        If elem.Category Is Nothing Then Return False
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
            Return True
        End If
        Return False
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
