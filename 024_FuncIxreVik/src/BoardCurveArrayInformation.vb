' Groups a Revit CurveArray, a CadLib GraphicsBlock and a Double in public mutable fields, with no
' logic or validation of its own.
Imports Autodesk.Revit.DB
Public Class BoardCurveArrayInformation
    Public BoardCurveArray As Autodesk.Revit.DB.CurveArray
    Public BoardAreaGraphy As CadLib.GraphicsBlock
    Public BoardArea As Double
End Class
