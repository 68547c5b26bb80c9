' Two plain data holders: DataClass ties a type name and value text to a Revit ElementId, and
' TagStteingClass pairs a tag type with a tag name.
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports Func
Imports RevitGeometryLibrary
Imports NPOI.SS.Formula.Functions
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports ProjectXmlAndImge

Public Class DataClass
    Public Property TypeName As String
    Public eleId As ElementId
    Public Property ValueStr As String
    Public Sub New(typeName As String, valueStr As String, eleId As ElementId)
        Me.TypeName = typeName
        Me.ValueStr = valueStr
        Me.eleId = eleId
    End Sub
End Class

Public Class TagStteingClass
    Public Property TagName As String
    Public Property TagType As String
    ''' <summary>
    ''' Arguments come type first, then name, the reverse of the property declaration order.
    ''' </summary>
    Public Sub New(tagType As String, tagName As String)
        Me.TagName = tagName
        Me.TagType = tagType
    End Sub

End Class
