''' <summary>
''' Holds red, green and blue integer components, each defaulting to zero.
''' </summary>
Public Class RGBClassData
    Public R As Integer = 0
    Public G As Integer = 0
    Public B As Integer = 0
End Class
