' Holds a name/value string pair tied to a Pid, like Cpt_Property, plus IsData and IsDele flags
' that both start False.
Namespace Model
Public Class HandComputation_Property
    Public Property Pid As Integer = 0
    Public Property Name As String = ""
    Public Property Value As String = ""
    Public Property IsData As Boolean = False
    Public Property IsDele As Boolean = False
End Class
End Namespace
