' Groups an element, a floor and a family instance into one record.
Imports Autodesk.Revit.DB
Public Class DrivePipeClassData
    Public Property OriginElement As Element
    Public Property floor As Floor
    Public Property DrivePipeData As FamilyInstance

End Class
