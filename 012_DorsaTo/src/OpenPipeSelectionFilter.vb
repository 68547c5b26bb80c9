' Accepts an element only when its runtime type is one of the types the caller puts in TypeList;
' every reference is rejected.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Plumbing

Public Class OpenPipeSelectionFilter
    Implements ISelectionFilter
    Public TypeList As New List(Of Type)
    ''' <summary>
    ''' Matching uses exact type equality rather than TypeOf, so a subclass of a listed type fails,
    ''' and an empty TypeList lets nothing be picked.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        For Each t As Type In TypeList
            If elem.[GetType] = t Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function AllowReference(ByVal refer As Reference, ByVal point As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
