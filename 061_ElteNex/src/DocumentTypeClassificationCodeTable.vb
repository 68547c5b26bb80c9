' Two data holders, one pairing a type name with its specialities and one pairing a speciality
' with its type names, both starting empty rather than Nothing.
Imports System.Collections.Generic
Imports RaldaZa.Az3D.Base
Imports System.Data.SqlServerCe

Public Class CPTTypeSpecialityList
    Public Property TypeName As String = ""
    Public Property SpecialityList As New List(Of String)
End Class

Public Class CPTSpecialityTypeList
    Public Property TypeNameList As New List(Of String)
    Public Property Speciality As String = ""

End Class
