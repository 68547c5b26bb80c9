' Revit selection filter that limits picks to plumbing Pipe elements; references such as faces or
' edges are never allowed.
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI.Selection

Public Class GDPipeSelectionFilter
    Implements ISelectionFilter

    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements ISelectionFilter.AllowElement
        ' TypeOf also admits subclasses of Pipe, and a Nothing element fails the test.
        If TypeOf elem Is Pipe Then
            Return True
        End If
        Return False
    End Function


    Public Function AllowReference(refer As Autodesk.Revit.DB.Reference, point As Autodesk.Revit.DB.XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
