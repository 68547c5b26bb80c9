' Plain record of a level's name and elevation, used to sort levels for display.
Imports Autodesk.Revit.DB

Public Class LevelInfo
    Public Name As String
    Public Hight As Double
    Public Number As String
    Public Level As Level
End Class
