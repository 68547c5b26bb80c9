''' <summary>
''' Holds three string fields, each starting as an empty string rather than Nothing.
''' </summary>
Public Class JSSBLModel
    Public Variable As String = ""
    Public VarName As String = ""
    Public VarValue As String = ""
End Class
