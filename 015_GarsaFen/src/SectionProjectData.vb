' Plain holder pairing a Revit element and its id with four strings and a color, without behavior.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper

Public Class SectionProjectData
    Public elem As Autodesk.Revit.DB.Element = Nothing
    Public elemid As ElementId = Nothing
    Public lx As String = ""
    Public lc As String = ""
    Public sx As String = ""
    Public bz As String = ""
    ''' <summary>
    ''' Drawing.Color is a structure, so Nothing gives its default value, not a null reference.
    ''' </summary>
    Public color As Drawing.Color = Nothing

End Class
