' Holds a line segment as two PointDouble endpoints from CadLib.
Imports CadLib

Public Structure LineShape

    Public Pt1 As PointDouble
    Public pt2 As PointDouble

End Structure
