Public Enum UndergroundDiaphragmWallEnum
    ShowWall
    HideWall
    ShowCenter
End Enum

''' <summary>
''' An unset variable of this type holds ShapeL (zero), not None, which is numbered 5.
''' </summary>
Public Enum EnumWallPoleShape
    ShapeL 'L型2根
    ShapeT '丁字形桩
    Shape10 '十字形桩
    Shape1 '一字形桩
    ShapeSingleWall '一字形连续墙
    None
End Enum
