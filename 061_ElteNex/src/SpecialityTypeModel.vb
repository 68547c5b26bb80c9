''' <summary>
''' Holds one speciality/type-name pair together with ids, a hash id (-1 until it is set), a system
''' type and two flags. The constructor sets only the speciality and type name; the other properties
''' keep their defaults.
''' </summary>
Public Class SpecialityTypeModel

    Public Sub New(ByVal spec As String, ByVal typeName As String)
        Me.Speciality = spec
        Me.TypeName = typeName

    End Sub

    Public Property ID As Integer = 0
    Public Property ParentId As Integer = 0
    Public Property Speciality As String = ""
    Public Property TypeName As String = ""
    Public Property CptName As String = ""

    Public Property HashID As Integer = -1
    Public Property SysType As String = ""

    Public Property IsData As Boolean = False

    Public Property IsDele As Boolean = False



End Class
