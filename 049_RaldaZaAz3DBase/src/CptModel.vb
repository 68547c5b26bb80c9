'框架类型JSON模型
Public Class CptModel
    ''' <summary>
    ''' ElemId starts at -1 rather than 0, and both names start empty, never Nothing.
    ''' </summary>
    Public Property ElemId As Integer = -1
    Public Property CptName As String = ""
    Public Property CptTypeName As String = ""
End Class
