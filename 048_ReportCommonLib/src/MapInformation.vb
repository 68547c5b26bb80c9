''' <summary>
''' One mapping of a component class (pub_cpt_class.typename) to a caption of pub_cpt_class_map, as
''' GetDataClass reads them. Written from its callers (the class is not in the tree): two entries are
''' the same when type name and caption agree, so a dictionary keyed by them keeps one of each.
''' </summary>
Public Class MapInformation
    Private ReadOnly _typeName As String
    Private ReadOnly _caption As String

    Public Sub New(ByVal typeName As String, ByVal caption As String)
        _typeName = typeName
        _caption = caption
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As MapInformation = TryCast(obj, MapInformation)
        Return other IsNot Nothing AndAlso String.Equals(_typeName, other._typeName) AndAlso String.Equals(_caption, other._caption)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return If(_typeName, "").GetHashCode() Xor If(_caption, "").GetHashCode()
    End Function
End Class
