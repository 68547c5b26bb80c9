' NotRebarSelectFilter: the pick filter that VerticalJointForm and ChangeLengthEvent hand to PickObjects when the
' members that host the bars are picked, written from those calls: everything but rebar can be picked.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' Lets every element but rebar be picked: the bars to change are then found from the picked hosts.
''' </summary>
Public Class NotRebarSelectFilter
    Implements ISelectionFilter

    Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        Return Not TypeOf elem Is Rebar
    End Function

    Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
