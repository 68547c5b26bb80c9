''' <summary>
''' Plain record holding an id, type name, count item and face text.
''' </summary>
Public Class CheckFace
    Public id As Integer
    Public typename As String
    Public countitem As String
    Public face As String
End Class
