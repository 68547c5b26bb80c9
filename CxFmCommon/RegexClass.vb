Imports System.Text.RegularExpressions

''' <summary>
''' Reads the numbers the modelling module writes. A floor number is the storey's number (…, -2, -1, 1, 2, …); a
''' mezzanine's number is its storey's number followed by two digits of its own: 201 is the first mezzanine of
''' storey 2, -102 the second of storey -1.
''' </summary>
Public Class RegexClass
    Private Shared ReadOnly m_InterFloor As New Regex("^(-?[1-9]\d*)\d{2}$")

    ''' <summary>
    ''' The number of the storey that a mezzanine's number belongs to; 0 for the number of a storey.
    ''' </summary>
    Public Shared Function GetParentFloorNum(ByVal floorNum As Integer) As Integer
        Dim m As Match = m_InterFloor.Match(floorNum.ToString(Globalization.CultureInfo.InvariantCulture))
        If Not m.Success Then Return 0
        Return Integer.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
