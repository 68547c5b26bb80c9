' Holds one segment's two endpoints, an angle and a PolyLineBlock.
Imports CadLib

Public Class CableTrayLineShape

    Public id As Integer
    Public pt1 As PointDouble
    Public pt2 As PointDouble
    Public Angle As Double
    Public lineObj As PolyLineBlock


End Class
