' Accepts either rooms or room tags during picking, judged by category id, so one pick can return
' a mix of both; elements without a category are rejected first.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Public Class RoomTagSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' 房间
    ''' </summary>
    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If elem.Category Is Nothing Then Return False
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Rooms Or elem.Category.Id.IntegerValue = BuiltInCategory.OST_RoomTags Then
            Return True
        End If
        Return False
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
