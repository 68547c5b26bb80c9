''' <summary>
''' Holds a style name with text height, width and angle, all stored as strings.
''' </summary>
Public Class StyleClass
    Public StyleName As String
    Public TextHight As String
    Public TextWight As String
    Public Angle As String
End Class
