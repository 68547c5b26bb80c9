' Two property classes share an integer HasdId: Proj_Property holds a proName/proValue pair, and
' Proj_PropertyStr holds one valueStr.
Imports Newtonsoft.Json
''' <summary>
''' 构件属性一
''' </summary>
Public Class Proj_Property
    Public Property HasdId As Integer
    Public Property proName As String
    Public Property proValue As String
End Class

''' <summary>
''' 构件属性二
''' </summary>
Public Class Proj_PropertyStr
    Public Property HasdId As Integer

    Public Property valueStr As String
End Class
