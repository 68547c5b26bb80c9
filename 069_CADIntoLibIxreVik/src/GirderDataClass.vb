''' <summary>
''' Holds an id, name, group number and three collections of integer ids, each created empty with
''' the object.
''' </summary>
Public Class GirderDataClass
    Public id As Integer
    Public Name As String
    Public GirderIdList As New List(Of Integer)
    Public SupportIdDic As New Dictionary(Of Integer, List(Of Integer))
    Public GirderSupportIdDic As New Dictionary(Of Integer, List(Of Integer))
    Public GroupId As Integer

End Class
