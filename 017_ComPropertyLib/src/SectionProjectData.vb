' Holds a Revit element, its id, four text values and a color as public fields, with no behavior.
Imports Autodesk.Revit.DB

Public Class SectionProjectData
    Public elem As Element = Nothing
    Public elemid As ElementId = Nothing
    Public lx As String = ""
    Public lc As String = ""
    Public sx As String = ""
    Public bz As String = ""
    ''' <summary>
    ''' Nothing assigned to this structure yields its default value, Color.Empty.
    ''' </summary>
    Public color As System.Drawing.Color = Nothing

End Class
