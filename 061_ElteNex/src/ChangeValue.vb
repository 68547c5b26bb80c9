''' <summary>
''' Holds one named value before and after an edit (OlValue and Value) with a NumTag and an IsChange
''' flag; DelFName gives Name with every " _" removed, and assignments to it are discarded.
''' </summary>
Public Class ChangeValue
    Public Property Name As String = ""
    Public Property OlValue As String = ""
    Public Property Value As String = ""
    Public Property NumTag As String = ""


    Public Property IsChange As Boolean = False


    Public Property DelFName As String
        Get
            Return Name.Replace(" _", "")
        End Get
        Set(value As String)
        End Set
    End Property

    Sub New()

    End Sub

    Sub New(n As String, olVa As String, val As String, num As String)
        Name = n
        OlValue = olVa
        Value = val
        NumTag = num
    End Sub
End Class
