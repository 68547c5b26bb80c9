Imports Autodesk.Revit.DB

Public Class TextContent
    Public text As String  '表格内容
    Public colName As String '字段名称
    ''' <summary>
    ''' This stays Nothing until a placed text element is assigned.
    ''' </summary>
    Public id As ElementId '文字引用
End Class
