''' <summary>
''' Holds a mutable pair of public strings, name and value, both initially Nothing.
''' </summary>
Public Class ListItem
    Public name As String = Nothing '分类属性名称
    Public value As String = Nothing '分类属性值
End Class
