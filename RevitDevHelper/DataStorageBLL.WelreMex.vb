' The model's named data storages, as 040 WelreMex and 012 DorsaTo call them (settings, replace histories, report
' trees, conduit-line layouts). A storage is a DataStorage element named after its key (a DataStorageType member's
' name, or "0"/"1" for the report trees); its data is kept as JSON in one entity of the storage.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Json
Imports Autodesk.Revit.DB.ExtensibleStorage

Public Class DataStorageBLL
    Private ReadOnly _doc As Document

    Public Sub New(doc As Document)
        _doc = doc
    End Sub

    ''' <summary>
    ''' The storage named <paramref name="name"/>; made when the model holds none (which needs an open transaction:
    ''' without one, Nothing).
    ''' </summary>
    Public Function GetDataStorage(name As String) As DataStorage
        Dim ds As DataStorage = New FilteredElementCollector(_doc).OfClass(GetType(DataStorage)).Cast(Of DataStorage)() _
            .FirstOrDefault(Function(d) d.Name = name)
        If ds IsNot Nothing Then Return ds
        Try
            ds = DataStorage.Create(_doc)
            ds.Name = name
            Return ds
        Catch ex As Autodesk.Revit.Exceptions.ModificationOutsideTransactionException
            Return Nothing
        End Try
    End Function
End Class

''' <summary>Reading and writing the data of a storage.</summary>
Public Module DataStorageExtension
    Private ReadOnly SchemaGuid As New Guid("5b0c3f5e-9d2a-4c61-8f0e-40a7e1c2d040")
    Private Const DataField As String = "Data"

    Private Function GetSchema() As Schema
        Dim schema As Schema = Schema.Lookup(SchemaGuid)
        If schema Is Nothing Then
            Dim builder As New SchemaBuilder(SchemaGuid)
            builder.SetSchemaName("DataStorageData")
            builder.AddSimpleField(DataField, GetType(String))
            schema = builder.Finish()
        End If
        Return schema
    End Function

    ''' <summary>The data stored in the storage, or Nothing when it holds none.</summary>
    <Extension>
    Public Function [Get](Of T)(ds As DataStorage) As T
        Dim entity As Entity = ds.GetEntity(GetSchema())
        If entity.Schema Is Nothing Then Return Nothing
        Dim json As String = entity.Get(Of String)(DataField)
        If String.IsNullOrEmpty(json) Then Return Nothing
        Using ms As New MemoryStream(Text.Encoding.UTF8.GetBytes(json))
            Return CType(New DataContractJsonSerializer(GetType(T)).ReadObject(ms), T)
        End Using
    End Function

    ''' <summary>Stores the data in the storage, replacing what it held (needs an open transaction).</summary>
    <Extension>
    Public Function [Set](Of T)(ds As DataStorage, data As T) As Boolean
        Dim json As String
        Using ms As New MemoryStream()
            Call New DataContractJsonSerializer(If(data Is Nothing, GetType(T), data.GetType())).WriteObject(ms, data)
            json = Text.Encoding.UTF8.GetString(ms.ToArray())
        End Using
        Dim entity As New Entity(GetSchema())
        entity.Set(Of String)(DataField, json)
        ds.SetEntity(entity)
        Return True
    End Function
End Module
