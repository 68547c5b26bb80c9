''' <summary>
''' sql语句键值对
''' </summary>
Public Class SqlKeyValueModel
    Public Property ParamKey As String = ""
    Public Property ParamValue As String = ""


    ''' <summary>
    ''' Replaces the empty-string defaults with the given key and value as passed.
    ''' </summary>
    Public Sub New(key As String, value As String)
        ParamKey = key
        ParamValue = value
    End Sub
End Class
