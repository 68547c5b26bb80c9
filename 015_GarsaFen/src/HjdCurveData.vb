''' <summary>
''' Plain public-field record pairing a Revit curve with its source element and per-curve values;
''' only elemClassName is initialised, so the other reference fields stay Nothing until set.
''' </summary>
Public Class HjdCurveData
    Public Sub New()
    End Sub
    Public index As Integer
    Public elemId As Autodesk.Revit.DB.ElementId
    Public elemClassName As String = ""
    Public curve As Autodesk.Revit.DB.Curve
    Public AutoH As Double
    Public Zoffset As Double
    Public HJDTypeId As Autodesk.Revit.DB.ElementId
End Class
