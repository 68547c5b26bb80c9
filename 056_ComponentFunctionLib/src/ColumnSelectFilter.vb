' Restricts picking to columns, accepting elements in either the architectural or the structural
' column category; every reference on such a picked element passes AllowReference.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class ColumnSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' 柱
    ''' </summary>
    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Category-less elements are refused here so the id comparison below never reads from
        ' Nothing.
        If elem.Category Is Nothing Then Return False
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Columns Or elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns Then
            Return True
        End If
        Return False
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
