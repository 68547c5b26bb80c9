' Limits interactive Revit picking to elements whose class name equals pipeType and whose category
' equals category; both fields must be set before use, and references always pass.
Imports Autodesk.Revit.DB

Public Class SelectFilterPipe
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter

    Public pipeType As String
    Public category As BuiltInCategory

    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        Dim strTemp As String = ((elem.GetType()).ToString())
        ' Keeps the text after the last dot, e.g. Autodesk.Revit.DB.Plumbing.Pipe becomes Pipe.
        strTemp = strTemp.Substring(strTemp.LastIndexOf("."c) + 1)
        Return strTemp = pipeType AndAlso elem.Category.Id.IntegerValue = CInt(category)
    End Function

    Public Function AllowReference(reference As Autodesk.Revit.DB.Reference, position As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return True
    End Function

End Class
