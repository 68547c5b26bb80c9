' Pairs a Revit curve with an element in two public fields.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB

Public Class BoundarySegmentEx
    Public Curve As Autodesk.Revit.DB.Curve
    Public Element As Autodesk.Revit.DB.Element
End Class
