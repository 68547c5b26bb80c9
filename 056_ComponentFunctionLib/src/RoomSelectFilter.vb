' Restricts picking to Room elements by type alone, so room tags and other elements are refused;
' AllowReference passes every reference.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Public Class RoomSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' 房间
    ''' </summary>

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If TypeOf elem Is Room Then
            Return True
        End If
        Return False
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
