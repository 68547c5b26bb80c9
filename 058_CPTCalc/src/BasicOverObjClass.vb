' Pairs a graphics block, or a holed graphic, with an integer priority and id.
Imports CadLib
Namespace Global.CptLib

Public Class BasicOverObjClass
    Public obj As GraphicsBlock
    Public priority As Integer
    Public id As Integer
End Class
Public Class BasicOverObjClass1
    Public obj As GraphicsWithHole
    Public priority As Integer
    Public id As Integer
End Class
End Namespace
