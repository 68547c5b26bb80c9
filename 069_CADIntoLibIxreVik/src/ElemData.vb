''' <summary>
''' Plain record pairing a CAD graphics block with element ids and angle.
''' </summary>
Public Class ElemData
    Public TypeId As Integer
    Public Id As Integer
    Public InsertObj As Object
    Public angle As Double
    Public Obj As CadLib.GraphicsBlock
End Class
