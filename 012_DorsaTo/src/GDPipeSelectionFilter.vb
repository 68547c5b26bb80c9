' Restricts picking to pipes: AllowElement accepts an element only when it is a Pipe or derives
' from Pipe, and AllowReference rejects every reference, so sub-element picks are refused.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Plumbing

Public Class GDPipeSelectionFilter
    Implements ISelectionFilter
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If TypeOf elem Is Pipe Then  '仅选择管道对象
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AllowReference(ByVal refer As Reference, ByVal point As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
