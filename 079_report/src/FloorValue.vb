''' <summary>
''' Pairs a typed string value with the floor range it covers.
''' </summary>
Public Structure FloorValue
    Dim type As String
    Dim layerfrom As Integer
    Dim layerto As Integer
    Dim value As String
End Structure
