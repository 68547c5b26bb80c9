''' <summary>
''' Plain holder for a project's name and element string, both starting empty.
''' </summary>
Public Class ProjectData
    Public ProjectName As String = ""
    Public ProjectElems As String = ""
End Class
