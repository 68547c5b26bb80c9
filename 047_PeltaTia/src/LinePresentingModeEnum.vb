''' <summary>
''' Three line orientations; Level is value zero, so it is the default.
''' </summary>
Public Enum LinePresentingModeEnum
    Level
    Vertical
    Bias
End Enum
