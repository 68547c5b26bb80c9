' Bundles a level's name, height, number and Revit Level in public fields.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Public Class LevelInfo


    Public Name As String

    Public Hight As Double

Public Number As String

' 标高
Public Level As Level
End Class
