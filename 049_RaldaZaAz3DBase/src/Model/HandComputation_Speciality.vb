' Carries the speciality, type and name of a component with an ID, parent id, HashID, SysType and
' two flags. The second constructor copies Speciality, TypeName, CptName and HashID from a
' HandComputation_Single and leaves the rest at their defaults.
Namespace Model
Public Class HandComputation_Speciality

    Public Property ID As Integer = 0
    Public Property ParentId As Integer = 0
    Public Property Speciality As String = ""
    Public Property TypeName As String = ""
    Public Property CptName As String = ""
    ''' <summary>
    ''' Defaults to -1, unlike the 0 default in HandComputation_Single.
    ''' </summary>
    Public Property HashID As Integer = -1
    Public Property SysType As String = ""
    Public Property IsData As Boolean = False
    Public Property IsDele As Boolean = False
    Public Sub New()

    End Sub
    Public Sub New(ByVal m As HandComputation_Single)
        Speciality = m.Speciality
        TypeName = m.TypeName
        CptName = m.CptName
        HashID = m.HashID
    End Sub
End Class
End Namespace
