' Accepts every element offered to it and rejects every reference, so picks are limited to whole
' elements of any type; the constructor's argument is kept in _targetClass.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB

Public Class LinesLayoutElementFilter
    Implements ISelectionFilter
    Private _targetClass As String
    Sub New(elemType As String)
        _targetClass = elemType
    End Sub
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        Return True
    End Function

    Public Function AllowReference(ByVal reference As Reference, ByVal position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
