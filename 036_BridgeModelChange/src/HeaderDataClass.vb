' Describes a grid column by its caption, bound field name and optional DevExpress repository
' editor; the constructors differ only in setting the editor.
Imports DevExpress.XtraEditors.Repository

Public Class HeaderDataClass
    Public Property Caption As String
    Public Property FieldName As String
    Public Sub New(Caption As String, FieldName As String)
        Me.Caption = Caption
        Me.FieldName = FieldName
    End Sub
    Public Property RepositoryItem As RepositoryItem

    Public Sub New(Caption As String, FieldName As String, RepositoryItem As RepositoryItem)
        Me.Caption = Caption
        Me.FieldName = FieldName
        Me.RepositoryItem = RepositoryItem
    End Sub


End Class
