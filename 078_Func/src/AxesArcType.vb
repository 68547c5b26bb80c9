' Stores an arc's origin, radius, start and end angles, and an AxesNum label.
Imports CadLib

Public Structure AxesArcType

    Public Ori As PointDouble
    Public Radius As Double
    Public StartAng As Double
    Public EndAng As Double
    Public AxesNum As String

End Structure
