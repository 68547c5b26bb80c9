' Stores an arc's origin point, radius, and start and end angles.
Imports CadLib

Public Structure ArcShape

    '圆弧的起始角度与终止角度均以第一、四象限为准
    Public OriginPt As PointDouble
    Public Radius As Double
    Public StartAngle As Double
    Public EndAngle As Double

End Structure
