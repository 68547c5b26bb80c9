' Fills a property grid's drop-down with SectionName values read from section_project_info through
' g_db, querying again each time the list is requested. The list is not exclusive, so typed values
' outside it are also kept.
Imports System.ComponentModel
Imports SqlDbOperating

Public Class ValueConverter_SGDLX
    Inherits StringConverter
    Public Sub New()
    End Sub
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        '从数据库中读取施工段类型
        Dim lb() As String = {}
        Dim data As New DataSet
        Dim sql = "select * from section_project_info"
        g_db.QueryInterfacePara(sql, data, Nothing)
        ' Rows with an empty SectionName are skipped, and duplicates stay in table order.
        For Each row As DataRow In data.Tables(0).Rows
            If Not row("SectionName").ToString = "" Then
                ' Append followed by ToArray builds a new array for each kept row.
                lb = lb.Append(row("SectionName").ToString).ToArray()
            End If
        Next
        Return New StandardValuesCollection(lb)
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
