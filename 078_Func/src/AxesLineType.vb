' Stores a line segment by two endpoints, labelled with an AxesNum string.
Imports CadLib

Public Structure AxesLineType

    Public pt1 As PointDouble
    Public pt2 As PointDouble
    Public AxesNum As String

End Structure
