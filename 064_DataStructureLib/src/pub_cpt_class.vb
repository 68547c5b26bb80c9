''' <summary>
''' Plain record with two integer keys, pid and id, and three text fields.
''' </summary>
Public Class pub_cpt_class
    Public pid As Integer
    Public id As Integer
    Public typename As String
    Public prename As String
    Public descript As String
End Class
