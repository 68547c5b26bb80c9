''' <summary>
''' Holds a line type's name, its item count and its length.
''' </summary>
Public Class LtypeClase
    Public ltypeName As String
    Public itemCount As Integer
    Public length As Double
End Class
