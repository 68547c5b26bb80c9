Imports Autodesk.Revit.DB

' The member of the 2016+ version layer that 030's RevitVersionClass hands on to for 015 GarsaFen's foundation group
' (BaseDraw reads a footing family's length parameters), written from that caller.
Partial Public Class Version2016
    ''' <summary>Whether the parameter's values are of the unit kind named ("UT_Length" ...).</summary>
    Public Function IsDefinitionUnitType(ByVal UnitType As String, ByVal p As Parameter) As Boolean
        Return p.Definition.UnitType.ToString() = UnitType
    End Function
End Class
