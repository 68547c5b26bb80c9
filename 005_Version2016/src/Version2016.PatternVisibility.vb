Imports Autodesk.Revit.DB

' The members of the 2016+ version layer that 030's RevitVersionClass.SetProjectionFillPatternVisible and
' SetSurfaceBackgroundPatternVisible hand on to (for 055 PlaneDrawLib's 图层管理: a scheme's overrides), written
' from their callers.
Partial Public Class Version2016
    ''' <summary>Shows or hides the surface (foreground) fill pattern in the overrides.</summary>
    Public Shared Sub SetProjectionFillPatternVisible(ByRef o As OverrideGraphicSettings, b As Boolean)
        o.SetProjectionFillPatternVisible(b)
    End Sub

    ''' <summary>Shows or hides the surface background pattern in the overrides.</summary>
    Public Shared Sub SetSurfaceBackgroundPatternVisible(ByRef o As OverrideGraphicSettings, b As Boolean)
        o.SetSurfaceBackgroundPatternVisible(b)
    End Sub
End Class
