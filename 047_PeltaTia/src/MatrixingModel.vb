''' <summary>
''' Data holder with names, unit, condition, two flags and a sort order; assigning Nothing to the
''' Integer properties makes them start at 0.
''' </summary>
Public Class MatrixingModel
    Public Property ClassID As Integer = Nothing

    Public Property ClassName As String = ""

    Public Property MatrixingName As String = ""

    Public Property Unit As String = ""

    Public Property Condition As String = ""

    Public Property IsSystem As Boolean = False

    Public Property IsUse As Boolean = False

    Public Property Sort As Integer = Nothing

End Class
