' Keeps custom string properties in one DataStorage element named by DatabaseName, reusing the one
' already in the document or creating it. The constructor finds or creates that element and hands
' it to RevitDBOClass.AddProperty with an entity from RevitDBOClass.GetEntity. Later reads and
' writes all go through RevitDBOClass with that element and document.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
''' <summary>
''' 数据集DataStorage方式生成数据库
''' </summary>
Public Class DataSaveInDataStorage
    Private DatabaseName As String = "工匠数据集"
    Private UsedDataStorage As DataStorage = Nothing
    Private Doc As Document = Nothing

    Public Sub New(m_doc As Document)
        UsedDataStorage = GetDataStorage(m_doc, DatabaseName)
        Doc = m_doc
        ' Doc must be assigned first, since GetEntity receives it here.
        RevitDBOClass.AddProperty(UsedDataStorage, RevitDBOClass.GetEntity(DatabaseName, Doc, Nothing, ""))
    End Sub
#Region "设置属性值"
    Public Sub SetPropertyValue(name As String, value As String)
        RevitDBOClass.SetPropertyValue(UsedDataStorage, name, value, Doc)
    End Sub
#End Region
#Region "获取属性值"
    Public Function GetProperValue(name As String) As String
        Return RevitDBOClass.GetPropertyValue(UsedDataStorage, name, Doc)
    End Function
    ''' <summary>
    ''' 获取自定义属性值属性值
    ''' </summary>
    Public Function GetPropertyDic() As IDictionary(Of String, String)
        Return RevitDBOClass.GetPropertyDic(UsedDataStorage, Doc)
    End Function
    ''' <summary>
    ''' 获取自定义属性集
    ''' </summary>
    Public Function GetProperties() As List(Of PropertyData)
        Return RevitDBOClass.GetProperties(UsedDataStorage)
    End Function

#End Region
    Private Function GetDataStorage(m_doc As Document, storageName As String) As DataStorage
        ' Creating a DataStorage changes the document, so in the Revit API this needs an open
        ' transaction.
        Dim list As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(DataStorage)).ToElements
        Dim ds As DataStorage = Nothing
        If Not list Is Nothing Then
            If list.Count > 0 Then
                ' Name match is exact and case-sensitive. With duplicate names, the first one
                ' collected is reused.
                ds = list.FirstOrDefault(Function(x) x.Name.Equals(storageName))
                If ds Is Nothing Then
                    ds = DataStorage.Create(m_doc)
                    ds.Name = storageName
                End If
            Else
                ds = DataStorage.Create(m_doc)
                ds.Name = storageName
            End If
        End If
        ' Returns Nothing only if the collector gave no list.
        Return ds
    End Function
End Class
