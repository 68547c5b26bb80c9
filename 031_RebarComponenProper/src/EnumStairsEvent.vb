''' <summary>
''' Four stair actions, numbered 0 to 3 from ViewShow to BatchArrange.
''' </summary>
Public Enum EnumStairsEvent
    ViewShow = 0
    PartPosition
    SingleArrange
    BatchArrange

End Enum
