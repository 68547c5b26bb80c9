''' <summary>
''' Plain record holding the keys pid and id with a single-precision numeric value.
''' </summary>
Public Class pub_cpt_item_param

    Public pid As Integer
    Public id As Integer

    Public value As Single

End Class
