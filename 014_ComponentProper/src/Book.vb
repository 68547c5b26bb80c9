''' <summary>
''' Holds a book's identifier, price, genre and author, defaulting to zero or Nothing.
''' </summary>
Public Class Book
    Private Id As Integer = 0
    Private Price As Double = 0.0
    Private Genre As String = Nothing
    Private Author As String = Nothing
End Class
