Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' Lets only rebar (Rebar elements) be picked; the clash adjustment picks the bar to change with it.
''' </summary>
Public Class RebarSelectFilter
    Implements ISelectionFilter

    Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        Return TypeOf elem Is Rebar
    End Function

    Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

''' <summary>
''' Lets only elements placed along a line (a location curve) be picked: the clash adjustment takes the two
''' points of the bend from the picked element's location line.
''' </summary>
Public Class CurveSelectFilter
    Implements ISelectionFilter

    Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        Return TypeOf elem.Location Is LocationCurve
    End Function

    Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
