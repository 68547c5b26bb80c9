''' <summary>
''' Distinguishes flat curves from vertical curves, with implicit values 0 and 1.
''' </summary>
Public Enum CurveTypeEnum
    FlatCurve
    VerticalCurve
End Enum
