''' <summary>
''' Holds a layer's name, colour, line type, pen width, RGB values, object width and flag.
''' </summary>
Public Class LayerClass
    Public layerName As String
    Public color As String
    Public ltypeName As String
    Public penWidth As String
    Public R As Integer
    Public G As Integer
    Public B As Integer
    Public objWidth As Integer
    Public flag As Integer = 0
End Class
