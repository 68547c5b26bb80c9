' Mutable container for three public Double values, x, y and z, each starting at zero.
Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports RevitLibIxreVik
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Events

Public Class axisData
    Public x As Double
    Public y As Double
    Public z As Double
End Class
