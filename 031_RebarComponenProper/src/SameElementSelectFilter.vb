' Limits a Revit selection prompt to the single element whose integer id the constructor received.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB

Public Class SameElementSelectFilter
    Implements ISelectionFilter
    Dim id As Integer = -1
    Public Sub New(id As Integer)
        Me.id = id
    End Sub

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If id = elem.Id.IntegerValue Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every reference passes here, so only the id match in AllowElement narrows what can be
    ''' picked.
    ''' </summary>
    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
