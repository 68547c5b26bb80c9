' Lets a pick accept floors and slab edges by their API type alone, with no category test, so a
' Floor in any category passes; AllowReference accepts everything.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class FloorAndSlabedgeSelectFilter
    Implements ISelectionFilter

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If TypeOf elem Is Floor OrElse TypeOf elem Is Autodesk.Revit.DB.SlabEdge Then
            Return True
        End If
        Return False
    End Function


    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
