' Holds one arc's centre point, radius, angle range and an ArcBlock.
Imports CadLib

Public Class CableTrayArcShape
    Public id As Integer
    Public OriginPt As PointDouble
    Public Radius As Double
    Public StartAngle As Double
    Public EndAngle As Double
    Public arcObj As ArcBlock
End Class
