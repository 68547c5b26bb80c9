' Admits Floor objects whose category is either Floors or Structural Foundation, covering what
' FloorSelectFilter and RaftSelectFilter accept separately; every reference passes.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Public Class FloorSelectFilter2
    Implements ISelectionFilter
    ''' <summary>
    ''' 楼板和筏板
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If elem.Category Is Nothing Then Return False
        ' Non-Floor elements are rejected before the category test, so a foundation element that
        ' is not a Floor never gets through.
        If TypeOf elem Is Floor = False Then Return False
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Floors Or elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            Return True
        End If
        Return False
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
