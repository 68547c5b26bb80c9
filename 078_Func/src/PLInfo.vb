' Holds a parent point, a child point and an integer plcount.
Imports CadLib

Public Structure PLInfo

    Public ParentPt As PointDouble
    Public childPt As PointDouble
    Public plcount As Integer

End Structure
