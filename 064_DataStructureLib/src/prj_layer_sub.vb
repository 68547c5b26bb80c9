''' <summary>
''' Plain record with two Integer and two String public fields and no logic.
''' </summary>
Public Class prj_layer_sub
    Public id As Integer
    Public name As String
    Public pencode As Integer
    Public layername As String
End Class
