''' <summary>
''' Record pairing an id and name with any object; named class-name list.
''' </summary>
Public Structure CheckContent
    Dim id As String
    Dim name As String
    Dim obj As Object
End Structure
Public Structure Dedections
    Dim name As String
    Dim colClassname As List(Of String)
End Structure
