' Abstract StorageBase subclass that records a file name and the StorageInfo passed at
' construction.
Imports System.IO.Packaging

Public MustInherit Class StorageStreamBase
    Inherits StorageBase

    Sub New(fileName As String, storage As StorageInfo)
        MyBase.New(fileName)

        Me.FileName = fileName
        Me.Storage = storage
    End Sub

    Property Storage As StorageInfo
End Class
