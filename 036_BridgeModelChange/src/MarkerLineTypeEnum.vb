''' <summary>
''' No explicit values, so SolidLine is 0 and DashedLine is 1.
''' </summary>
Public Enum MarkerLineTypeEnum
    SolidLine     '实线标志线
    DashedLine    '虚线标志线
End Enum
