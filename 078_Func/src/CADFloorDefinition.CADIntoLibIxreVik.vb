' RebarChange.CADFloorDefinition: a floor of the model as the drawing conversions hold it (069 RevitTransCadGraphy
' copies each Revit floor into one; the table conversions hand the list on). The tree lacks it; written from that
' caller, with the members it sets.
Namespace Global.RebarChange
    Partial Public Class CADFloorDefinition
        ''' <summary>The level's element id, as its integer value.</summary>
        Public mElementId As Integer
        ''' <summary>The floor's elevation (m).</summary>
        Public mElevation As Double
        Public mName As String
        ''' <summary>The floor number.</summary>
        Public Number As String
    End Class
End Namespace
