' Restricts interactive Revit picking to ImportInstance elements, the instances of imported or
' linked CAD files, while every reference the picker offers is accepted.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class ImportCadSelectFilter
    Implements ISelectionFilter
    Private insertCount As Integer = 0

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        Return TypeOf elem Is ImportInstance
    End Function

    ''' <summary>
    ''' Returns True for every reference, so only AllowElement narrows what can be picked.
    ''' </summary>
    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function

End Class
