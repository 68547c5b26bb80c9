' Picks pipes and plumbing fixtures for bathroom work and rejects every reference.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Plumbing

Public Class BathroomPipeSelectionFilter
    Implements ISelectionFilter
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' A pipe passes by type; any other element passes only when its category id equals
        ' OST_PlumbingFixtures, and a null Category short-circuits to False instead of throwing.
        If TypeOf elem Is Pipe OrElse (elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_PlumbingFixtures = True) Then
            '选择管道或卫浴装置对象
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AllowReference(ByVal refer As Reference, ByVal point As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
