' Selection filter that admits only Floor elements, tested by type rather than by category; every
' reference is accepted.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class FloorSelectFilter
    Implements ISelectionFilter
    Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        '如果是其他的图元,直接返回 --不是楼板图元
        If TypeOf elem Is Floor Then
            Return True
        End If

        Return False
    End Function
    Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
