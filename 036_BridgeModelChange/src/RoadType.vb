''' <summary>
''' Values are set explicitly, so reordering members keeps each number unchanged.
''' </summary>
Public Enum RoadType
    Line = 0
    Arc = 1
    Clothoid = 2
End Enum
