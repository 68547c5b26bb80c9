''' <summary>
''' Two selection modes: picking a point (0) or a line (1).
''' </summary>
Public Enum SelectMode
    PickPoint = 0
    PickLine = 1
End Enum
