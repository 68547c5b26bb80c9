''' <summary>
''' Holds a dimension style name and five dimension settings, each stored as a string.
''' </summary>
Public Class DimstyleClass
    Public DimstyleName As String
    Public DIMEXO As String
    Public DIMDLI As String
    Public DIMTIH As String
    Public DIMTXT As String
    Public DIMGAP As String
End Class
