Imports Autodesk.Revit.DB

' The member of RevitClass that 061 ElteNex (its storey and regional 3D views) calls; the first commit lacks it.
Partial Public Class RevitClass
    ''' <summary>
    ''' Hides the elements in the view, inside the caller's transaction. The callers pass only elements that can
    ''' be hidden in that view.
    ''' </summary>
    Public Shared Sub HideElements(ByVal doc As Document, ByVal view As View, ByVal elemIds As ICollection(Of ElementId))
        If elemIds Is Nothing OrElse elemIds.Count = 0 Then Return
        view.HideElements(elemIds)
    End Sub
End Class
