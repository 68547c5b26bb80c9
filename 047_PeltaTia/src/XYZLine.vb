' Bundles a Revit Line, an XYZ point and an Element, each starting as Nothing.
Imports Autodesk.Revit.DB

Public Class XYZLine
    Public Property LineModel As Line = Nothing
    Public Property SamePoint As XYZ = Nothing
    Public Property Elem As Element = Nothing
End Class
