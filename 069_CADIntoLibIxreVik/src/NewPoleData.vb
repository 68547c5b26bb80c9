''' <summary>
''' Pairs a name, empty by default, with a CadLib graphics block reference that starts as Nothing.
''' </summary>
Public Class NewPoleData
    Public name As String = ""
    Public Obj As CadLib.GraphicsBlock = Nothing
End Class
