' Holds an element ID together with two X, two Y and two Z coordinate values for a box.
Imports Autodesk.Revit.DB
''' <summary>
''' 自定义的BoundingBoxXYZ，即为了集成一些属性等
''' </summary>
Public Class CustomBox
    '构件ID
    Public ID As Integer
    Public X1 As Double
    Public X2 As Double
    Public Y1 As Double
    Public Y2 As Double
    Public Z1 As Double
    Public Z2 As Double
End Class
