Imports Autodesk.Revit.DB

''' <summary>
''' Element list and intersection helpers.
''' </summary>
Partial Public Class RevitIntersectClass
    ''' <summary>
    ''' Whether the list holds an element with the same Id (another object for the same element counts).
    ''' </summary>
    Public Shared Function IsListContainElem(listElems As IList(Of Element), elem As Element) As Boolean
        If listElems Is Nothing OrElse elem Is Nothing Then Return False
        For Each e As Element In listElems
            If e IsNot Nothing AndAlso e.Id.IntegerValue = elem.Id.IntegerValue Then Return True
        Next
        Return False
    End Function
End Class
