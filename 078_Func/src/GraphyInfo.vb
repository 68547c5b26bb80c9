' Holds a length, an angle and two endpoints as plain public fields.
Imports CadLib

Public Structure GraphyInfo

    Public Len As Double
    Public Ang As Double
    Public pt1 As PointDouble
    Public pt2 As PointDouble

End Structure
