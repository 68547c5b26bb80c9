''' <summary>
''' Plain field-only records that hold integer ids, a class or type name, count text and face text.
''' </summary>
Public Class CalcItem
    Public id As Integer
    Public pid As Integer
    Public classname As String
    Public countitem As String

End Class
Public Class ComputeFaceInfo
    Public id As Integer
    Public typename As String
    Public countitem As String
    Public face As String
End Class
