''' <summary>
''' Declares an empty class with no members or behavior.
''' </summary>
Public Class TileDelete
End Class
