' Selection filter that admits only Group instances and accepts every reference.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class GroupSelectFilter
    Implements ISelectionFilter

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        '如果是其他的图元,直接返回 --不是组图元
        If elem.Category Is Nothing Then
            Return False
        End If

        Dim group As Group = TryCast(elem, Group)

        If Not group Is Nothing Then
            Return True
        End If

        Return False
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
