Imports Autodesk.Revit.DB

''' <summary>
''' Finds the project's elements and element types by the class (构件类型) their stored properties give them.
''' </summary>
Public Class GetRevitElementClass
    ''' <summary>
    ''' The element types whose property 构件类型 is className.
    ''' </summary>
    Public Shared Function GetElementType(doc As Document, className As String) As List(Of Element)
        Dim list As New List(Of Element)
        For Each elem As Element In New FilteredElementCollector(doc).WhereElementIsElementType().ToElements()
            If RevitDBOClass.GetPropertyValue(elem, "构件类型", doc) = className Then list.Add(elem)
        Next
        Return list
    End Function

    ''' <summary>
    ''' The element types (into typeList) and elements (into eleList) that hold data under the schema guidStr, for
    ''' moving that data to a new schema. Data that names another class in its 构件类型 is left out.
    ''' </summary>
    Public Shared Sub GetUpdateElementType(doc As Document, guidStr As String, className As String, ByRef typeList As List(Of Element), ByRef eleList As List(Of Element))
        Dim schemaGuid As New Guid(guidStr)
        Dim schema As Autodesk.Revit.DB.ExtensibleStorage.Schema = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(schemaGuid)
        If schema Is Nothing Then Return
        For Each elem As Element In New FilteredElementCollector(doc).WherePasses(New ExtensibleStorageFilter(schemaGuid)).ToElements()
            Dim recorded As String = RecordedClass(elem.GetEntity(schema))
            If recorded <> "" AndAlso recorded <> className Then Continue For
            If TypeOf elem Is ElementType Then
                typeList.Add(elem)
            Else
                eleList.Add(elem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The 构件类型 an entity records, as a field of its own or in its "数据集合" map; "" when it records none.
    ''' </summary>
    Private Shared Function RecordedClass(entity As Autodesk.Revit.DB.ExtensibleStorage.Entity) As String
        Dim field As Autodesk.Revit.DB.ExtensibleStorage.Field = entity.Schema.GetField("构件类型")
        If field IsNot Nothing Then Return entity.Get(Of String)(field)
        field = entity.Schema.GetField("数据集合")
        If field IsNot Nothing AndAlso field.ContainerType = Autodesk.Revit.DB.ExtensibleStorage.ContainerType.Map Then
            Dim map As IDictionary(Of String, String) = entity.Get(Of IDictionary(Of String, String))(field)
            If map.ContainsKey("构件类型") Then Return map("构件类型")
        End If
        Return ""
    End Function
End Class
