''' <summary>
''' Plain record of the keys pid and id, with name, value and Reid all stored as strings.
''' </summary>
Public Class pub_cpt_item_property

    Public pid As Integer
    Public id As Integer
    Public name As String
    Public value As String
    Public Reid As String
End Class
