''' <summary>
''' Holds an integer floor range, from one layer to another.
''' </summary>
Structure floorFromTo
    Dim layerfrom As Integer
    Dim layerto As Integer
End Structure
