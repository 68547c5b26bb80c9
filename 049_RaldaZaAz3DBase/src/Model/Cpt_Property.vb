' Holds a name/value string pair tied to a Pid, all starting as 0 or empty strings.
Namespace Model
Public Class Cpt_Property
    Public Property Pid As Integer = 0
    Public Property Name As String = ""
    Public Property Value As String = ""
End Class
End Namespace
