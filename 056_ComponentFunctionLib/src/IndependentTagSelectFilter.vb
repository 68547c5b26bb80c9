' Restricts picking to IndependentTag elements, checked by type only; AllowReference returns True,
' so any reference on an allowed tag is accepted.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class IndependentTagSelectFilter
    Implements ISelectionFilter

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If TypeOf elem Is IndependentTag Then
            Return True
        End If
        Return False
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
