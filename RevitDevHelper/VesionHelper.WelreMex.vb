' What 040 WelreMex calls on VesionHelper: the calls whose form differs between host versions, in one place.
Imports System.Runtime.CompilerServices

Partial Public Class VesionHelper
    ''' <summary>Hides or shows a category in the view.</summary>
    Public Shared Sub SetCategoryHiddenEx(view As Autodesk.Revit.DB.View, category As BuiltInCategory, hide As Boolean)
        view.SetVisibility(Autodesk.Revit.DB.Category.GetCategory(view.Document, category), Not hide)
    End Sub
End Class

''' <summary>The override settings' fill calls, in the form of every host version.</summary>
Public Module OverrideGraphicSettingsEx
    <Extension>
    Public Function SetProjectionFillPatternIdEx(settings As OverrideGraphicSettings, doc As Document, patternId As ElementId) As OverrideGraphicSettings
        Return settings.SetProjectionFillPatternId(patternId)
    End Function

    <Extension>
    Public Function SetCutFillPatternIdEx(settings As OverrideGraphicSettings, doc As Document, patternId As ElementId) As OverrideGraphicSettings
        Return settings.SetCutFillPatternId(patternId)
    End Function

    <Extension>
    Public Function SetProjectionFillColorEx(settings As OverrideGraphicSettings, doc As Document, color As Autodesk.Revit.DB.Color) As OverrideGraphicSettings
        Return settings.SetProjectionFillColor(color)
    End Function

    <Extension>
    Public Function SetCutFillColorEx(settings As OverrideGraphicSettings, doc As Document, color As Autodesk.Revit.DB.Color) As OverrideGraphicSettings
        Return settings.SetCutFillColor(color)
    End Function
End Module
