''' <summary>
''' Four curve kinds; with no explicit values, Line through Other are 0 to 3.
''' </summary>
Public Enum CxCurveTypeEnum
    Line
    Curve
    LineAndCurve
    Other
End Enum
