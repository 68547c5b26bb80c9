''' <summary>
''' Takes a text value and Revit FormatOptions and returns a Double.
''' </summary>
Public Class UnitConversion
    Public Function ToDecimalFeet(ByVal value As String,
                                 ByVal format As Autodesk.Revit.DB.FormatOptions) As Double
        Return 0.0
    End Function
End Class
