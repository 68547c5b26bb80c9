''' <summary>
''' Plain holder of seven public string fields, with no behaviour or validation.
''' </summary>
Public Class RebarProperty

    Public Name As String
    Public Caption As String
    Public [List] As String
    Public defVlaue As String
    Public check As String
    Public Type As String
    Public explain As String

End Class
