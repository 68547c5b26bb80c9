' Holds a graphics block with holes, an id, a priority and integer heights; the four-argument
' constructor leaves holes and priority unset.
Imports CadLib
Namespace Global.CptLib

Public Class OverObjClass
    Public obj As GraphicsBlock
    Public holes() As GraphicsBlock
    Public id As Integer
    Public priority As Integer
    Public upHeight As Integer
    Public downHeight As Integer
    Public Sub New()

    End Sub
    Public Sub New(ByVal obj As GraphicsBlock, ByVal upHeight As Integer, ByVal downHeight As Integer, ByVal id As Integer)
        Me.obj = obj
        Me.upHeight = upHeight
        Me.downHeight = downHeight
        Me.id = id
    End Sub
End Class
End Namespace
