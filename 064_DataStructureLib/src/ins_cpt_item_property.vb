''' <summary>
''' Plain record of two Integer fields plus name and value strings.
''' </summary>
Public Class ins_cpt_item_property
    Public pid As Integer
    Public id As Integer
    Public name As String
    Public value As String
End Class
