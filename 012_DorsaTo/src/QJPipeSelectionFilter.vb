' Limits picks to cable trays: AllowElement accepts only a CableTray or a type derived from it,
' and AllowReference rejects every reference.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Electrical

Public Class QJPipeSelectionFilter
    Implements ISelectionFilter
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If TypeOf elem Is CableTray Then  '仅选择桥架对象
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AllowReference(ByVal refer As Reference, ByVal point As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
