' Holds a point, an angle, text in info and the integers isjj and line.
Imports CadLib

Public Class cjObjClass
    Public pt As PointDouble
    Public isjj As Integer
    Public line As Integer
    Public info As String
    Public Angle As Double
End Class
