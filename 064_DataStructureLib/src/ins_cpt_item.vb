''' <summary>
''' Plain record with three public Integer fields and no logic.
''' </summary>
Public Class ins_cpt_item
    Public id As Integer
    Public pid As Integer
    Public pub_id As Integer
End Class
