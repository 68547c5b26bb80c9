''' <summary>
''' Plain record of the keys pid and id, a name/value string pair and an integer ispublic field.
''' </summary>
Public Class pub_cpt_property

    Public pid As Integer
    Public id As Integer
    Public name As String
    Public value As String

    Public ispublic As Integer

End Class
