''' <summary>
'''  sql语句Model
''' </summary>
Public Class SqlParamModel
    Public Property SqlStr As String = ""
    ''' <summary>
    ''' Starts empty, so pairs can be added without creating the list first.
    ''' </summary>
    Public Property SqlParamList As List(Of SqlKeyValueModel) = New List(Of SqlKeyValueModel)
End Class
