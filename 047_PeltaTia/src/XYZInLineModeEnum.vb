''' <summary>
''' Where a point lies against a segment; WithinInclude is 0 and the default.
''' </summary>
Public Enum XYZInLineModeEnum
    ''' <summary>
    ''' 点在线段之内
    ''' </summary>
    WithinInclude
    OuterInclude
    NnInclude
End Enum
