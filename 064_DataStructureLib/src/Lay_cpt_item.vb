''' <summary>
''' Plain data holder with five public Integer fields and no behavior.
''' </summary>
Public Class Lay_cpt_item
    Public pid As Integer
    Public id1 As Integer
    Public id2 As Integer
    Public id3 As Integer
    Public id4 As Integer
End Class
