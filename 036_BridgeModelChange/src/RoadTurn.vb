''' <summary>
''' Turn direction as a signed value: Right is +1, Left is -1, None is 0.
''' </summary>
Public Enum RoadTurn
    None = 0
    Right = 1
    Left = -1
End Enum
