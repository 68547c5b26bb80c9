''' <summary>
''' Both texts stay Nothing until set, and nothing checks that they differ.
''' </summary>
Public Class CharacterData
    ''' <summary>
    ''' 选中的对象
    ''' </summary>
    Public Property SelectItem As String
    ''' <summary>
    ''' 未选中的对象
    ''' </summary>
    Public Property UnSelectItem As String
End Class
