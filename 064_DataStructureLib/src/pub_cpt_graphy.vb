''' <summary>
''' Plain record that pairs the integer keys pid and id with a name.
''' </summary>
Public Class pub_cpt_graphy

    Public pid As Integer
    Public id As Integer

    Public name As String

End Class
