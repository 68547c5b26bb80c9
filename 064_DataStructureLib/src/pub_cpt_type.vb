''' <summary>
''' Plain record with an integer id, a cpttype string and an integer offerstuff field.
''' </summary>
Public Class pub_cpt_type
    Public id As Integer
    Public cpttype As String
    Public offerstuff As Integer
End Class
